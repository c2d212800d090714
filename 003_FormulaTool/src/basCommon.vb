' Shared helpers for the forms: tolerant conversions of database and text values that fall back to
' defaults instead of throwing, key filtering for numeric text boxes, Excel column letter
' conversion, tree and combo box lookups, and file logging. Logging works by attaching a
' TextWriterTraceListener to the Debug listeners. CreateDebugFile leaves its listener attached, so
' after it runs, later Debug output, including WriteDebugInformation messages, also lands in the
' daily session file. WriteDebugInformation adds and removes its own listener on each call.
' Debug.WriteLine and Debug.Flush are compiled only when the DEBUG symbol is defined.
Option Strict Off
Option Explicit On 
Imports System
Imports System.Data
Imports System.IO
Module basCommon
    ''' <summary>
    ''' Log file names are this folder, then today's date (yyyy-MM-dd), then a kind suffix, then
    ''' DEBUG_NAME.
    ''' </summary>
    Private ReadOnly DEBUG_PATH As String = Path.Combine(Path.GetTempPath(), "Test") & Path.DirectorySeparatorChar
    Private Const DEBUG_NAME As String = ".log"
    ''' <summary>
    ''' Kind suffixes are public fields, so callers can change which file each kind goes to;
    ''' WriteDebugInformation reads them on every call.
    ''' </summary>
    Public STR_DEBUG_ERROR As String = "_Error"
    Public STR_DEBUG_SUCCESS As String = "_Success"
    Public STR_DEBUG_USERCONTROL As String = "_UserControl"
    ''' <summary>
    ''' Selects the log file in WriteDebugInformation; a value outside these three leaves the file
    ''' name Nothing, so the call fails and returns -1.
    ''' </summary>
    Public Enum enumDebugInfo
        DebugError = 1
        DebugInformation
        DebugUserControl
    End Enum

    ''' <summary>
    ''' Returns Object so the result can go straight into a DataRow: DBNull passes through, and any
    ''' value CDate cannot convert, such as "abc", also becomes DBNull rather than throwing.
    ''' </summary>
    Public Function CDateTime(ByVal objDate As Object) As Object
        Try
            If IsDBNull(objDate) Then
                Return DBNull.Value
            End If
            Return CDate(objDate)
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' IsNumeric screens out text and DBNull, which yield iDefault. Numeric values are rounded by
    ''' CInt with banker's rounding, so "2.5" gives 2. Values beyond the Integer range throw inside
    ''' CInt and also yield iDefault.
    ''' </summary>
    Public Function CInteger(ByVal objNumber As Object, Optional ByVal iDefault As Integer = 0) As Integer
        Try
            Dim intRet As Integer
            If IsNumeric(objNumber) Then
                intRet = CInt(objNumber)
            Else
                intRet = iDefault
            End If
            Return intRet
        Catch ex As Exception
            Return iDefault
        End Try
    End Function

    ''' <summary>
    ''' Same fallback as CInteger but for Double: non-numeric input, DBNull or a failed conversion
    ''' returns dblDefault.
    ''' </summary>
    Public Function CDouble(ByVal objNumber As Object, Optional ByVal dblDefault As Double = 0) As Double
        Try
            Dim dblRet As Double
            If IsNumeric(objNumber) Then
                dblRet = CDbl(objNumber)
            Else
                dblRet = dblDefault
            End If
            Return dblRet
        Catch ex As Exception
            Return dblDefault
        End Try
    End Function

    ''' <summary>
    ''' Meant for a KeyPress handler: returns True when the key should be suppressed, so the box
    ''' takes only digits and backspace with no leading zero. With text "12" and the caret at 0, key
    ''' '0' is rejected unless all the text is selected. With text "0" and the caret after it, any
    ''' digit is rejected. Empty text accepts any digit, and any exception rejects the key.
    ''' </summary>
    Public Function txtNumberKeyPress(ByVal txtCheck As TextBox, ByVal checkChar As Char) As Boolean
        Dim blnHandled As Boolean
        Try
            blnHandled = False
            If Not Char.IsDigit(checkChar) Then
                ' Asc 8 is backspace, which must pass so the user can still delete.
                If Asc(checkChar) <> 8 Then
                    blnHandled = True
                End If
            ElseIf txtCheck.Text.Length >= 1 Then
                If txtCheck.SelectionStart = 0 Then
                    If checkChar = "0"c Then
                        If txtCheck.SelectionLength <> txtCheck.Text.Length Then
                            blnHandled = True
                        End If
                    End If
                ElseIf RTrim(txtCheck.Text) = "0" And Not (txtCheck.SelectionStart = 0) Then
                    blnHandled = True
                End If
            End If
            Return blnHandled
        Catch ex As Exception
            Return True
        End Try
    End Function

    Public Function GetGuidString(ByVal gGuid As Guid) As String
        Try
            Return gGuid.ToString()
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Blank or malformed text returns the default Guid (Guid.Empty) instead of throwing, because
    ''' guidRet is never assigned when the constructor fails.
    ''' </summary>
    Public Function GetGUIDByStr(ByVal strGuid As String) As Guid
        Dim guidRet As Guid
        Try
            If Trim(strGuid) <> "" Then
                guidRet = New Guid(strGuid)
            End If
            Return guidRet
        Catch ex As Exception
            Return guidRet
        End Try
    End Function

    ''' <summary>
    ''' Builds a .NET numeric format string with intNum decimals, where intGroup = 1 adds thousands
    ''' grouping: (2, 1) gives "###,###.00" and (3) gives "0.000". With grouping, a zero integer
    ''' part shows no digit before the point, so 0.5 prints ".50".
    ''' </summary>
    Public Function GetDoubleFormatStr(ByVal intNum As Integer, Optional ByVal intGroup As Integer = 0) As String
        Dim i As Integer
        Dim strFormat As String
        If intGroup = 1 Then
            strFormat = "###,###"
        Else
            strFormat = "0"
        End If
        If intNum > 0 Then
            strFormat &= "."
        End If
        For i = 0 To intNum - 1
            strFormat &= "0"
        Next
        Return strFormat
    End Function

    ''' <summary>
    ''' Takes a 1-based column number: 1 gives "A" and 26 gives "Z". For 27, intCol is 26,
    ''' Fix(26/26)-1 = 0 and 26 Mod 26 = 0, giving "AA". Only one or two letters are produced, so
    ''' 702 ("ZZ") is the largest; 0, negatives and anything past 702 index out of range and return
    ''' an empty string.
    ''' </summary>
    Public Function GetExcelColDispChar(ByVal intColNum As Integer) As String
        Dim intCol As Integer
        Dim strChars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim strRet As String
        Try
            strRet = ""
            intCol = intColNum - 1
            If intCol > 25 Then
                strRet = strChars.Chars(CInt(Fix(intCol / 26) - 1)) & strChars.Chars(intCol Mod 26)
            Else
                strRet = strChars.Chars(intCol)
            End If
            Return strRet
        Catch ex As Exception
            strRet = ""
            Return strRet
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetExcelColDispChar, this returns a 0-based index and expects uppercase letters: "A"
    ''' gives 0, "AA" gives (0+1)*26+0 = 26, "AB" gives 27. Only the first two characters are read,
    ''' and an empty string throws because nothing is caught here.
    ''' </summary>
    Public Function GetDispCharToExcelCol(ByVal strDispChar As String) As Integer
        If strDispChar.Length = 1 Then
            Return Asc(strDispChar) - 65
        Else
            Return (Asc(strDispChar.Chars(0)) - 65 + 1) * 26 + Asc(strDispChar.Chars(1)) - 65
        End If
    End Function

    ''' <summary>
    ''' strDR is a "|"-separated list matched by index to DRGuid. The first case-sensitive match
    ''' wins, and no match returns the default Guid.
    ''' </summary>
    Public Function GetDirectoryID(ByVal strDirectory As String, ByVal strDR As String, ByVal DRGuid() As Guid) As Guid
        Dim guidRet As Guid
        Dim i As Integer
        Dim strItems() As String
        ' The matching index must exist in DRGuid; if the list has more items than the array has
        ' Guids, a match past the array's end throws.
        strItems = strDR.Split(New Char() {"|"c})
        For i = 0 To strItems.Length - 1
            If strDirectory = strItems(i) Then
                Return DRGuid(i)
            End If
        Next
        Return guidRet
    End Function

    ''' <summary>
    ''' Returns 0 on success and -1 when the file cannot be opened or written; errors are never
    ''' rethrown, so callers must check the result to know a message was logged. Each call opens and
    ''' closes the file, so messages reach disk one at a time.
    ''' </summary>
    Public Function WriteDebugInformation(ByVal strMsg As String, ByVal enumKind As enumDebugInfo) As Integer
        Dim strFileName As String = Nothing
        Dim objStream As StreamWriter
        Dim myTextListener As System.Diagnostics.TextWriterTraceListener
        Try
            Select Case enumKind
                Case enumDebugInfo.DebugError
                    strFileName = DEBUG_PATH & Date.Today().ToString("yyyy-MM-dd") & STR_DEBUG_ERROR & DEBUG_NAME
                Case enumDebugInfo.DebugInformation
                    strFileName = DEBUG_PATH & Date.Today().ToString("yyyy-MM-dd") & STR_DEBUG_SUCCESS & DEBUG_NAME
                Case enumDebugInfo.DebugUserControl
                    strFileName = DEBUG_PATH & Date.Today().ToString("yyyy-MM-dd") & STR_DEBUG_USERCONTROL & DEBUG_NAME
            End Select
            ' The folder is created only when the file is missing, since an existing file implies
            ' the folder exists.
            If File.Exists(strFileName) = True Then
                objStream = File.AppendText(strFileName)
            Else
                If Directory.Exists(DEBUG_PATH) = False Then
                    Directory.CreateDirectory(DEBUG_PATH)
                End If
                objStream = File.CreateText(strFileName)
            End If
            myTextListener = New System.Diagnostics.TextWriterTraceListener(objStream)
            ' The listener is attached for this one message and removed after Flush; leaving it
            ' would send all later Debug output into this kind's file. Any other attached
            ' listener, such as the session file from CreateDebugFile, also receives the message.
            Debug.Listeners.Add(myTextListener)
            Debug.WriteLine(strMsg)
            Debug.Flush()
            Debug.Listeners.Remove(myTextListener)
            myTextListener.Close()
            objStream.Close()
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Writes a session banner with the start time to the date-only log file, which has no kind
    ''' suffix. Unlike WriteDebugInformation, it keeps its listener and stream open, so calling it
    ''' once at startup copies all later Debug output there.
    ''' </summary>
    Public Sub CreateDebugFile()
        Dim strFileName As String
        Dim objStream As StreamWriter
        ''首先判断是否存在存放日志文件的目录,如果存在，则判断是否今天已经建立了文件
        strFileName = DEBUG_PATH & Date.Today().ToString("yyyy-MM-dd") & DEBUG_NAME
        If File.Exists(strFileName) = True Then
            objStream = File.AppendText(strFileName)
        Else
            If Directory.Exists(DEBUG_PATH) = False Then
                Directory.CreateDirectory(DEBUG_PATH)
            End If
            objStream = File.CreateText(strFileName) ''file is written,not overwritten
        End If
        'Create a TextWriterTraceListener instance and add it to the Listeners collection.
        Dim myTextListener As System.Diagnostics.TextWriterTraceListener = New System.Diagnostics.TextWriterTraceListener(objStream)
        Debug.Listeners.Add(myTextListener)
        Debug.WriteLine("")
        Debug.WriteLine("")
        Debug.WriteLine("*******************************ZCPG 2.0程序开始运行：--" + Now().ToLongTimeString + "*******************************")
        Debug.WriteLine("")
        Debug.Flush()
    End Sub

    ''' <summary>
    ''' Logs the table name, then the counts of Added, Deleted and Modified rows as three separate
    ''' success-log entries; Unchanged and Detached rows are not counted. It must run before
    ''' AcceptChanges, which resets row states and would make every count zero.
    ''' </summary>
    Public Sub WriteDebugFileDBInfo(ByVal dTable As DataTable)
        If dTable Is Nothing Then
            Exit Sub
        End If
        WriteDebugInformation("更新表----" & dTable.TableName & ":", enumDebugInfo.DebugInformation)
        Dim drRow As DataRow
        Dim intAdded, intDeleted, intModified As Integer
        For Each drRow In dTable.Rows
            Select Case drRow.RowState
                Case DataRowState.Added
                    intAdded += 1
                Case DataRowState.Deleted
                    intDeleted += 1
                Case DataRowState.Modified
                    intModified += 1
            End Select
        Next
        WriteDebugInformation("添加数据:" & CStr(intAdded) & "条", enumDebugInfo.DebugInformation)
        WriteDebugInformation("删除数据:" & CStr(intDeleted) & "条", enumDebugInfo.DebugInformation)
        WriteDebugInformation("修改数据:" & CStr(intModified) & "条", enumDebugInfo.DebugInformation)
    End Sub

    ''' <summary>
    ''' Adds strAdd only if no existing item equals it, so repeated calls keep the list free of
    ''' duplicates; items are compared with late-bound = because Option Strict is off.
    ''' </summary>
    Public Sub ComboBoxAddString(ByVal cmbCheck As ComboBox, ByVal strAdd As String)
        If cmbCheck Is Nothing Then
            Exit Sub
        End If
        Dim blnFound As Boolean = False
        Dim i As Integer
        For i = 0 To cmbCheck.Items.Count - 1
            If strAdd = cmbCheck.Items(i) Then
                blnFound = True
                Exit For
            End If
        Next
        If Not blnFound Then
            cmbCheck.Items.Add(strAdd)
        End If
    End Sub

    ''' <summary>
    ''' Joins folder, name and extension, trimming each, and inserts a backslash only if the folder
    ''' lacks one. The extension is appended as given, so it must carry its dot: ("C:\data", "a",
    ''' ".xls") gives "C:\data\a.xls". Returns 0 when a name was produced.
    ''' </summary>
    Public Function SetFullFileName(ByVal strFilePath As String, ByVal strFileName As String, ByVal strExtName As String, ByRef strFullFileName As String) As Integer
        strFullFileName = ""
        If Trim(strFilePath).EndsWith("\") Then
            strFullFileName = Trim(strFilePath) & Trim(strFileName)
        Else
            strFullFileName = Trim(strFilePath) & "\" & Trim(strFileName)
        End If
        strFullFileName = strFullFileName & Trim(strExtName)
        If strFullFileName <> "" Then
            Return 0
        End If
        WriteDebugInformation("设置文件全路径名失败！", enumDebugInfo.DebugError)
        Return 1
    End Function

    ''' <summary>
    ''' Depth-first search for the node whose Tag holds guidCurTE as a boxed Guid. The loop does not
    ''' stop at a hit, so with duplicates the last match in traversal order ends up in NodeC, and a
    ''' matching node's own children are not searched. NodeC is untouched when nothing matches, so
    ''' callers should clear it first.
    ''' </summary>
    Public Sub FindChildNode(ByVal ParentNode As TreeNode, ByVal guidCurTE As Guid, ByRef NodeC As TreeNode)
        Dim objNode As TreeNode
        For Each objNode In ParentNode.Nodes
            If guidCurTE.Equals(objNode.Tag) Then
                NodeC = objNode
            ElseIf Not objNode.LastNode Is Nothing Then
                FindChildNode(objNode, guidCurTE, NodeC)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the binary digits of a positive number by repeated division by 2, then left-pads to
    ''' at least four digits. 5 gives "101", then one zero is added for "0101". 0 or a negative
    ''' gives "0000", and 18 gives "10010" unpadded.
    ''' </summary>
    Public Function DataTypeChange(ByVal intDemical As Integer) As String
        Dim i, intLen As Integer
        Dim strBinary As String = Nothing
        Try
            Do While intDemical > 0
                strBinary = CStr(intDemical Mod 2) & strBinary
                intDemical \= 2
            Loop
            If strBinary <> "" Then
                intLen = strBinary.Length
            Else
                intLen = 0
            End If
            For i = 3 To intLen Step -1
                strBinary = "0" & strBinary
            Next
            Return strBinary
        Catch ex As Exception
            WriteDebugInformation("DataTypeChange:" & ex.Message, enumDebugInfo.DebugError)
        End Try
        Return Nothing
    End Function

    Public Function getNewDecimal(ByVal dbOldDecimal As Double, ByVal intDecimal As Integer) As Double
        Dim dblRet As Double
        Dim intPos As Integer = dbOldDecimal.ToString().IndexOf(".")
        If dbOldDecimal.ToString().Length - intPos >= intDecimal Then
        End If
        Return dblRet
    End Function
End Module
