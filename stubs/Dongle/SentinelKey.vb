' Stand-in for the Sentinel USB key wrapper classes (SentinelKey, SentinelKeysLicense) that
' basProtect.checkSNTdog calls. No dongle exists here: every call answers that no key is present.
Public Class SentinelKey
    ''' <summary>Status the Sentinel API gives when no key answers.</summary>
    Public Const SP_UNIT_NOT_FOUND As Integer = 14

    Public Class FeatureInfo
    End Class

    Public Function SFNTGetLicense(ByVal developerId As UInt32, ByVal softwareKey As Byte(), ByVal licenseId As Integer, ByVal flags As Integer) As Integer
        Return SP_UNIT_NOT_FOUND
    End Function

    Public Function SFNTReadString(ByVal address As Integer, ByVal buffer As Byte(), ByVal length As Integer) As Integer
        Return SP_UNIT_NOT_FOUND
    End Function
End Class

Public Class SentinelKeysLicense
    Public SOFTWARE_KEY As Byte()

    Public Sub Initialize_SOFTWARE_KEY()
        SOFTWARE_KEY = New Byte(111) {}
    End Sub
End Class
