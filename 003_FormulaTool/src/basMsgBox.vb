' Thin MsgBox wrappers returning the user's button choice: one titles the box with the message and
' bracketed error number, the other with a fixed caption.
Option Strict Off
Option Explicit On
Module basMsgBox
	Public Function doErrorInfo(ByVal nErrno As Integer, ByVal sMessage As String, ByVal Style As MsgBoxStyle, Optional ByVal sSource As String = "") As MsgBoxResult

        Return MsgBox(sMessage, Style, sMessage & "[" & CStr(nErrno) & "]")

    End Function

    Public Function doMessage(ByVal sMessage As String, ByVal Style As MsgBoxStyle) As MsgBoxResult

        Return MsgBox(sMessage, Style, "提示信息")

    End Function

End Module
