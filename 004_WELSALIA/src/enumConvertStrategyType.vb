''' <summary>
''' Numbers seven conversion strategies from 0 to 6: best-fit or fixed use of inflation, exchange
''' rate or both, plus an unknown value.
''' </summary>
Public Enum enumConvertStrategyType
    BESTFIT_INFLATION_CONVERT_METHOD = 0
    BESTFIT_EXCHANGERATE_CONVERT_METHOD = 1
    BESTFIT_BOTH_CONVERT_METHOD = 2
    ONLY_INFLATION_CONVERT_METHOD = 3
    ONLY_EXCHANGERATE_CONVERT_METHOD = 4
    INFLATION_AND_EXCHANGERATE_CONVERT_METHOD = 5
    UNKNOWN_CONVERT_METHOD = 6
End Enum
