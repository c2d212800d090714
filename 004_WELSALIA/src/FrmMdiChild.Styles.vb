Partial Class FrmMdiChild
    ''' <summary>FormStyle numbers of the data windows (FORM_* constants).</summary>
    Public Enum EnumFormStyle
        MARK = FORM_TABLE_DATA
        RCPTDATA = FORM_RECEIPT_DATA
    End Enum

    Public Enum enumFromStyle
        frmData = FORM_DATA
    End Enum
End Class
