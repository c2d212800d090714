' Stand-in for the Aladdin HASP network-key API (Aladdin.HASP) that frmDogInfo calls.
' No key exists here: login and every query answer HaspNotFound.
Namespace Global.Aladdin.HASP
    Public Enum HaspStatus
        StatusOk = 0
        LocalCommErr = 6
        HaspNotFound = 7
        RemoteCommErr = 8
    End Enum

    Public Class HaspFeature
        Private m_id As Integer

        Public Shared Function FromFeature(ByVal feature As Integer) As HaspFeature
            Dim f As New HaspFeature
            f.m_id = feature
            Return f
        End Function
    End Class

    Public Class Hasp
        Public Const SessionInfo As String = "<haspformat format=""sessioninfo""/>"

        Public Sub New(ByVal feature As HaspFeature)
        End Sub

        Public Function Login(ByVal vendorCode As String) As HaspStatus
            Return HaspStatus.HaspNotFound
        End Function

        Public Function GetSessionInfo(ByVal format As String, ByRef info As String) As HaspStatus
            info = Nothing
            Return HaspStatus.HaspNotFound
        End Function
    End Class
End Namespace
