''' <summary>
''' Exposes one constant vendor code string through a shared read-only property, so callers need no
''' instance.
''' </summary>
Public Class VendorCode
#Region " HASP Vendor Code String "
    Private Const vendorCodeString As String = _
              "<HASP_VENDOR_CODE>"
#End Region

    Public Shared ReadOnly Property Code() As String
        Get
            Return vendorCodeString
        End Get
    End Property
End Class
