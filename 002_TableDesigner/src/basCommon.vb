' Shared helpers for the designer: lenient conversions of loosely typed values to Integer or
' String that fall back to a caller-supplied default, a path-syntax check, a key filter that keeps
' numbers from gaining a leading zero, and a daily debug log. Once CreateDebugFile has attached
' its file listener to Debug, later Debug.WriteLine calls anywhere in the program, including
' WriteDebugFileDBInfo and the database module, are written to that file.
Option Strict Off
Option Explicit On 

Imports System.IO

Module basCommon
    ''' <summary>
    ''' Computed once when the module is first used; the trailing separator lets CreateDebugFile
    ''' append a file name by plain concatenation.
    ''' </summary>
    Private ReadOnly DEBUG_PATH As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "ZcpgTools") & System.IO.Path.DirectorySeparatorChar
    Private Const DEBUG_NAME As String = ".log"

    ''' <summary>
    ''' 测试字符串是否数字，是数字则返回整数值，不是则返回缺省值
    ''' </summary>
    ''' <param name="objNumber">要测试的字符串</param>
    ''' <param name="iDefault">缺省值</param>
    ''' <returns>测试后的结果</returns>
    ''' <remarks></remarks>
    Public Function CInteger(ByVal objNumber As Object, Optional ByVal iDefault As Integer = 0)

        Try
            ' The function has no declared type, so under Option Strict Off it returns Object.
            ' CInt rounds to even, so "2.5" gives 2 and "3.5" gives 4. A numeric string beyond
            ' Integer range, such as "99999999999", passes IsNumeric but overflows in CInt, and
            ' the Catch returns iDefault.
            Return If(IsNumeric(objNumber), CInt(objNumber), iDefault)
        Catch ex As Exception
            Return iDefault
        End Try

    End Function

    ''' <summary>
    ''' 测试传入的对象，若空则返回缺省字符串，否则返回字符串
    ''' </summary>
    ''' <param name="objString">要测试的字符串</param>
    ''' <param name="strDefault">缺省值</param>
    ''' <returns>测试后的结果</returns>
    ''' <remarks></remarks>
    Public Function CString(ByVal objString As Object, Optional ByVal strDefault As String = "") As String
        Try
            ' DBNull and Nothing both map to strDefault, and a value that CStr cannot convert is
            ' caught and also mapped to strDefault.
            Return If(IsDBNull(objString) OrElse objString Is Nothing, strDefault, CStr(objString))
        Catch ex As Exception
            Return strDefault
        End Try
    End Function

    '''<summary>
    '''检查路径
    '''</summary>
    '''<param name="strFullPath">需要检查的文件（全）路径</param>
    '''<returns>路径格式不合法性返回false，否则返回true</returns>
    ''' <remarks></remarks>
    Public Function CheckFullPath(ByVal strFullPath As Object) As Boolean
        ' Only ArgumentException and its subclasses are caught, so a Nothing or empty path gives
        ' False. Other GetFullPath errors, such as PathTooLongException, propagate to the caller.
        Dim errPath As ArgumentException

        Try
            Path.GetFullPath(CStr(strFullPath))
            Return True
        Catch errPath
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 检查文本框内容不能以零开头
    ''' </summary>
    ''' <param name="txtCheck">文本框</param>
    ''' <param name="checkChar">文本内容</param>
    ''' <returns>返回True,False</returns>
    ''' <remarks></remarks>
    Public Function txtNumberKeyPress(ByVal txtCheck As TextBox, ByVal checkChar As Char) As Boolean
        Try
            ' True marks the key as not allowed. A '0' typed at position 0 ahead of existing text
            ' is refused unless the whole text is selected, and any digit typed after a lone "0"
            ' is refused. So "5" cannot become "05" and "0" cannot become "03", while empty text
            ' accepts every digit.
            Dim chChek As Boolean = False
            If Char.IsDigit(checkChar) Then
                If txtCheck.Text.Length >= 1 Then
                    If txtCheck.SelectionStart = 0 Then
                        If checkChar = "0"c Then
                            If txtCheck.SelectionLength <> txtCheck.Text.Length Then
                                chChek = True
                            End If
                        End If
                    Else
                        If RTrim(txtCheck.Text) = "0" And txtCheck.SelectionStart <> 0 Then
                            chChek = True
                        End If
                    End If
                End If
            Else
                ' Backspace, character code 8, is the only non-digit key let through.
                If Asc(checkChar) <> 8 Then
                    chChek = True
                End If
            End If
            Return chChek
        Catch ex As Exception
            Return True
        End Try
    End Function 'txtNumberKeyPress

    ''' <summary>
    ''' 创建调试日志文件，根据日期
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateDebugFile()
        Dim strFile As String
        ' The file is named by the culture's short date format, with slashes replaced because they
        ' cannot appear in a file name, so each day has one log and later runs on the same day
        ' append to it.
        strFile = DEBUG_PATH & System.DateTime.Today.ToShortDateString.Replace("/", "-") & DEBUG_NAME
        Dim objWriter As StreamWriter
        Dim objListener As TextWriterTraceListener
        If File.Exists(strFile) Then
            objWriter = File.AppendText(strFile)
        Else
            If Not Directory.Exists(DEBUG_PATH) Then
                Directory.CreateDirectory(DEBUG_PATH)
            End If
            objWriter = File.CreateText(strFile)
        End If

        objListener = New TextWriterTraceListener(objWriter)
        ' Removing the Default listener stops debug output from going to an attached debugger,
        ' which leaves the log file as the target; Debug.WriteLine and Flush are compiled only in
        ' DEBUG builds.
        System.Diagnostics.Debug.Listeners.Remove("Default")
        System.Diagnostics.Debug.Listeners.Add(objListener)
        '标记开始调试
        System.Diagnostics.Debug.WriteLine("")
        System.Diagnostics.Debug.WriteLine("")
        System.Diagnostics.Debug.WriteLine("*******************************程序开始运行--" & Now.ToLongTimeString & "*******************************")
        System.Diagnostics.Debug.Flush()
    End Sub
    ''' <summary>
    ''' 写入更新记录到Debug文件
    ''' </summary>
    ''' <param name="dTable"></param>
    ''' <remarks></remarks>
    Public Sub WriteDebugFileDBInfo(ByVal dTable As DataTable)
        ' The counts come from pending RowState values, so they are only meaningful before
        ' AcceptChanges resets them. Unchanged and Detached rows are not counted, and a Nothing
        ' table writes nothing.
        If dTable Is Nothing Then Exit Sub
        Dim eachRow As DataRow
        Dim i_Added As Integer = 0
        Dim i_Deleted As Integer = 0
        Dim i_Modified As Integer = 0
        System.Diagnostics.Debug.WriteLine("更新表----" & dTable.TableName & ":")

        For Each eachRow In dTable.Rows
            Select Case eachRow.RowState
                Case DataRowState.Added
                    i_Added = i_Added + 1
                Case DataRowState.Deleted
                    i_Deleted = i_Deleted + 1
                Case DataRowState.Modified
                    i_Modified = i_Modified + 1
            End Select
        Next

        System.Diagnostics.Debug.WriteLine("添加数据:" & i_Added & "条")
        System.Diagnostics.Debug.WriteLine("删除数据:" & i_Deleted & "条")
        System.Diagnostics.Debug.WriteLine("修改数据:" & i_Modified & "条")

        System.Diagnostics.Debug.Flush()


    End Sub
End Module
