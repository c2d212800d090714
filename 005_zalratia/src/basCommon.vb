' Supplies helpers that convert loosely typed values to a caller-chosen fallback instead of
' throwing. Other helpers split and build file paths and report zalratia.RET_SUCCESS or
' RET_FAILED, and two more turn GUIDs into text and back. CreateDebugFile sends Debug output to a
' dated log file. The helpers keep no state between calls; CreateDebugFile is the only one that
' changes process-wide state, because it adds a listener to Debug.Listeners.
Imports C1.Win.C1FlexGrid
Imports System

Module basCommon

    ''' <summary>
    ''' Folder and suffix placed around the date text to form the log file path in CreateDebugFile.
    ''' </summary>
    Private Const DEBUG_PATH As String = "c:\Test\"
    Private Const DEBUG_NAME As String = ".log"

    Public Function CInteger(ByVal objNumber As Object, Optional ByVal iDefault As Integer = 0) As Integer

        '功能：安全地转换对象为整数

        Try
            ' IsNumeric screens out text and Nothing so they return iDefault quietly; the Catch
            ' handles numeric values CInt cannot hold, such as "3000000000", which overflow and
            ' also yield iDefault. CInt rounds halves to even, so "2.5" gives 2.
            If IsNumeric(objNumber) Then
                Return CInt(objNumber)
            Else
                Return iDefault
            End If
        Catch ex As Exception
            Return iDefault
        End Try
    End Function

    Public Function CString(ByVal objString As Object, Optional ByVal strDefault As String = "") As String

        '功能：安全地转换对象为字符串

        Try
            ' DBNull and Nothing both map to strDefault; everything else goes through CStr, and a
            ' failed conversion also returns strDefault.
            If IsDBNull(objString) Then
                Return strDefault
            ElseIf objString Is Nothing Then
                Return strDefault
            Else
                Return CStr(objString)
            End If
        Catch ex As Exception
            Return strDefault
        End Try
    End Function

    Public Function CheckFullPath(ByVal strFullPath As Object) As Boolean

        '功能:判断是否文件全路径

        Try
            Dim strPath As String
            ' Relative paths also succeed because GetFullPath resolves them against the current
            ' directory; only ArgumentException becomes False, so other path errors reach the
            ' caller.
            strPath = System.IO.Path.GetFullPath(strFullPath)
            Return True
        Catch ex As System.ArgumentException
            Return False
        End Try
    End Function
    Public Function GetFileNameOnly(ByVal strFullFileName As String, ByRef strFileName As String) As Integer
        Dim nPosA As Integer
        Dim strTrim As String
        Dim nPos As Integer
        Dim nLen As Integer
        strFileName = ""

        strFileName = System.IO.Path.GetFileName(strFullFileName)

        nLen = Len(Trim(strFullFileName))
        nPos = Trim(strFullFileName).LastIndexOf(".")
        ' The last dot counts as an extension only when it follows the last backslash and is not
        ' the first character, so in "C:\a.b\file" nothing is stripped.
        If nPos > 0 AndAlso nPos > Trim(strFullFileName).LastIndexOf("\") Then
            ' nPos is a 0-based index and Mid is 1-based, so taking nPos characters keeps
            ' everything before the dot: for "C:\d\x.mdb" the dot is at 6 and the result is
            ' "C:\d\x".
            strTrim = Mid(Trim(strFullFileName), 1, nPos)
        Else
            strTrim = Trim(strFullFileName)
        End If

        nPosA = strTrim.LastIndexOf("\")

        ' Adding 2 turns the 0-based backslash index into the 1-based position after it: in
        ' "C:\d\x" the backslash is at 4, so Mid starts at 6 and yields "x"; with no backslash, -1
        ' + 2 starts at 1 and keeps the whole text.
        strFileName = Mid(strTrim, nPosA + 2)
        If strFileName <> "" Then
            Return zalratia.RET_SUCCESS
        Else
            Return zalratia.RET_FAILED
        End If
    End Function

    Public Function SetFullFileName(ByVal strFilePath As String, ByVal strFileName As String, ByVal strExtName As String, ByRef strFullFileName As String) As Integer

        strFullFileName = ""

        ' A separator is added only when the trimmed folder lacks a trailing one, and the
        ' extension is appended as given, so it must carry its own dot: ("C:\d", "x", ".mdb")
        ' gives "C:\d\x.mdb".
        If Trim(strFilePath).EndsWith("\") Then
            strFullFileName = Trim(strFilePath) & Trim(strFileName)
        Else
            strFullFileName = Trim(strFilePath) & "\" & Trim(strFileName)
        End If

        strFullFileName = strFullFileName & Trim(strExtName)

        If strFullFileName <> "" Then
            Return zalratia.RET_SUCCESS
        Else
            Return zalratia.RET_FAILED
        End If

    End Function

    Public Function GetGuidString(ByVal gGuid As System.Guid) As String

        '功能:由GUID获取字符串

        Try
            Return gGuid.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function GetGUIDByStr(ByVal strGuid As String) As System.Guid

        '功能:由字符串获取GUID

        Dim gGuid As System.Guid = Nothing

        Try
            ' Blank text, or text the Guid constructor rejects, leaves the default Guid in place,
            ' and that value is returned instead of an error.
            If Trim(strGuid) <> "" Then
                Dim gTmp As New System.Guid(strGuid)
                gGuid = gTmp
            End If
            Return gGuid
        Catch ex As Exception
            Return gGuid
        End Try
    End Function

    Public Sub CreateDebugFile()

        '功能:创建调试文件

        Dim strDebugFile As String
        ' ToShortDateString follows the current culture, so only "/" separators are replaced;
        ' other date formats reach the file name unchanged.
        strDebugFile = DEBUG_PATH & Date.Today.ToShortDateString.Replace("/", "-") & DEBUG_NAME
        Dim swFile As System.IO.StreamWriter
        If System.IO.File.Exists(strDebugFile) Then
            swFile = System.IO.File.AppendText(strDebugFile)
        Else
            If Not System.IO.Directory.Exists(DEBUG_PATH) Then
                System.IO.Directory.CreateDirectory(DEBUG_PATH)
            End If
            swFile = System.IO.File.CreateText(strDebugFile)
        End If
        ' Every successful call wraps a new writer in a new listener, so calling this more than
        ' once sends each Debug line through several listeners.
        Dim twl As New System.Diagnostics.TextWriterTraceListener(swFile)
        Diagnostics.Debug.Listeners.Add(twl)
    End Sub

    Public Sub WriteDebugFileDBInfo(ByVal dTable As DataTable)
        '功能:写基础信息的调试信息
        '参数:DATATABLE

        If dTable Is Nothing Then
            Exit Sub
        End If

        Dim dRow As DataRow
        Dim intAdded As Integer, intModified As Integer, intDeleted As Integer
        ' Rows are tallied by RowState; Unchanged and Detached rows match no Case and are not
        ' counted, and a Nothing table returns before the loop.
        For Each dRow In dTable.Rows
            Select Case dRow.RowState
                Case DataRowState.Added
                    intAdded = intAdded + 1
                Case DataRowState.Modified
                    intModified = intModified + 1
                Case DataRowState.Deleted
                    intDeleted = intDeleted + 1
            End Select
        Next
    End Sub
End Module
