' Shared helpers for the program's forms. They cover conversions that fall back to a default
' instead of throwing, file-name, GUID and number-format builders, and a key-press filter for
' numeric text boxes. There are also Win32 declarations for sending WM_COPYDATA to another window,
' and daily log writers under a fixed folder. The two formula converters rewrite parser variables
' into spreadsheet cell references by looking keys up in tables of the global G_DataSet (FieldInf,
' TableInf, RowInf and the Receipts tables), and they lean on GetFormulaShowFD, GetGuidString,
' CInteger and CString. Many functions catch their own errors and report a default value, False or
' -1, so callers must check results rather than expect exceptions.
Option Strict Off
Option Explicit On 
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports ADODB
Imports System.data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO


Module basCommon
    ''' <summary>
    ''' All logs go under this fixed folder, which WriteDebugInformation and CreateDebugFile create
    ''' on first use; DEBUG_NAME is the extension added after the date and kind suffix.
    ''' </summary>
    Private Const DEBUG_PATH As String = "c:\ZCPG_Debug\"
    Private Const DEBUG_NAME As String = ".log"
    ''' <summary>
    ''' 74 is the Win32 WM_COPYDATA message, which carries a COPYDATASTRUCT in lParam to another
    ''' process's window; WM_SEND_XML is WM_USER + 1, in the range Windows leaves to applications.
    ''' </summary>
    Public Const WM_COPYDATA As Integer = 74
    Public Const WM_USER As Integer = 1024
    Public Const WM_SEND_XML As Integer = 1025

    ''' <summary>
    ''' Mirrors the Win32 COPYDATASTRUCT layout field for field, so order and types must not change:
    ''' dwData is a caller value, cbData the byte count of the block at lpData.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Dim dwData As IntPtr
        Dim cbData As Integer
        Public lpData As IntPtr
    End Structure

    ''' <summary>
    ''' SendMessageA returns only after the target window has handled the message, so the memory
    ''' behind lpData need stay valid just for this call; ByRef makes the structure marshal as a
    ''' pointer.
    ''' </summary>
    Public Declare Ansi Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByRef lParam As COPYDATASTRUCT) As Integer
    Public Declare Ansi Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByRef lParam As IntPtr) As Integer
    ''' <summary>
    ''' Returns IntPtr.Zero when no top-level window matches the class and title, which must be
    ''' checked before sending.
    ''' </summary>
    Public Declare Ansi Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

    ''' <summary>
    ''' These suffixes are public and writable; changing them at run time changes which file later
    ''' WriteDebugInformation calls append to.
    ''' </summary>
    Public STR_DEBUG_ERROR As String = "_Error"
    Public STR_DEBUG_SUCCESS As String = "_Success"
    Public STR_DEBUG_USERCONTROL As String = "_UserControl"

    ''' <summary>
    ''' Chooses the file WriteDebugInformation writes to, one file per kind per day.
    ''' </summary>
    Public Enum enumDebugInfo
        DebugError = 1
        DebugInformation = 2
        DebugUserControl = 3
    End Enum

    '数据转换
    Public Function CInteger(ByVal objNumber As Object, Optional ByVal iDefault As Integer = 0) As Integer
        ' Non-numeric, Nothing or DBNull input falls to the default; numeric text that overflows
        ' Integer, such as "3000000000", makes CInt throw, which is swallowed and also yields the
        ' default. CInt rounds halves to even: "2.5" gives 2, "3.5" gives 4.
        Try
            If IsNumeric(objNumber) Then
                CInteger = CInt(objNumber)
                Exit Function
            End If
        Catch ex As Exception
        Finally
        End Try
        CInteger = iDefault
    End Function

    Public Function CDouble(ByVal objNumber As Object, Optional ByVal dblDefault As Double = 0.0) As Double
        ' Same scheme as CInteger for Double: IsNumeric guards the conversion and any conversion
        ' error returns dblDefault.
        Try
            If IsNumeric(objNumber) Then
                CDouble = CDbl(objNumber)
                Exit Function
            End If
        Catch ex As Exception
        Finally
        End Try
        CDouble = dblDefault
    End Function

    '文本框输入数字检查
    Public Function txtNumberKeyPress(ByVal txtCheck As TextBox, ByVal checkChar As Char) As Boolean
        Dim blTmp As Boolean
        Try
            blTmp = False
            ' Returns True to mean the key is rejected (for use as the KeyPress Handled flag);
            ' digits and backspace (code 8) pass, every other character is rejected.
            If Char.IsDigit(checkChar) = False Then
                '对BackSpace键的编码为8
                If Asc(checkChar) <> 8 Then
                    blTmp = True
                End If
            Else
                '不能输入0开头的数字
                If txtCheck.Text.Length >= 1 Then
                    If txtCheck.SelectionStart = 0 Then
                        ' Typing 0 in front of "25" would give "025", so it is refused unless the
                        ' whole text is selected and will be replaced.
                        If checkChar = CChar("0") Then
                            If txtCheck.SelectionLength <> txtCheck.Text.Length Then
                                blTmp = True
                            End If
                        End If
                    Else
                        ' With the caret after a lone "0", another digit would give "05", so it is
                        ' refused; a digit typed before the zero (caret at 0) is allowed, turning
                        ' "0" into "50".
                        If RTrim(txtCheck.Text) = "0" And (txtCheck.SelectionStart = 0) = False Then
                            blTmp = True
                        End If
                    End If
                End If
            End If
            txtNumberKeyPress = blTmp
        Catch ex As Exception
            ' Any failure while reading the box rejects the key.
            txtNumberKeyPress = True
        Finally
        End Try
    End Function

    '将object转为string
    Public Function CString(ByVal objString As Object, Optional ByVal strDefault As String = "") As String
        Try
            ' DBNull and Nothing both map to strDefault, so database fields can be read without a
            ' null check; CStr failures fall back too.
            If IsDBNull(objString) Then
                CString = strDefault
            Else
                If objString Is Nothing Then
                    CString = strDefault
                Else
                    CString = CStr(objString)
                End If
            End If
        Catch ex As Exception
            CString = strDefault
        Finally
        End Try
    End Function

    '检查输入的文件名称是否有效
    Public Function CheckFullPath(ByVal strFullPath As Object) As Boolean
        Try
            ' GetFullPath is called only to validate: it throws on null, empty or malformed paths
            ' but does not touch the disk, so a well-formed path to a missing file still returns
            ' True.
            IO.Path.GetFullPath(CStr(strFullPath))
            CheckFullPath = True
        Catch ex As Exception
            CheckFullPath = False
        Finally
        End Try
    End Function

    '获取文件中文件名称
    Public Function GetFileNameOnly(ByVal strFullFileName As String, ByRef strFileName As String) As Integer
        Dim intPos As Integer
        Dim intLen As Integer
        Dim strLeftFileName As String

        strFileName = ""
        ' This value is overwritten below, where the name is rebuilt from the trimmed input.
        strFileName = IO.Path.GetFileName(strFullFileName)

        intLen = Len(Trim(strFullFileName))

        '去掉后缀名称
        intPos = Trim(strFullFileName).LastIndexOf(".")
        ' The dot counts as an extension only if it is not the first character and lies after the
        ' last backslash, so "C:\dir.v2\file" keeps "file" whole and ".config" keeps its dot.
        If intPos > 0 AndAlso intPos > Trim(strFullFileName).LastIndexOf("\") Then
            ' Mid is 1-based, so taking intPos characters keeps everything before the dot:
            ' "C:\a\b.txt" (dot at index 8) gives "C:\a\b".
            strLeftFileName = Mid(Trim(strFullFileName), 1, intPos)
        Else
            strLeftFileName = Trim(strFullFileName)
        End If

        '去掉路径
        intPos = strLeftFileName.LastIndexOf("\")
        ' intPos + 2 steps past the backslash in 1-based terms; with no backslash LastIndexOf is
        ' -1 and Mid starts at 1, keeping the whole string. "C:\a\b" gives "b". Only backslashes
        ' count as separators.
        strFileName = Mid(strLeftFileName, intPos + 2)

        ' A path ending in a backslash leaves no name and returns 1; otherwise 0.
        If strFileName = "" Then
            GetFileNameOnly = 1
        Else
            GetFileNameOnly = 0
        End If
    End Function

    '通过文件路径，文件名称，文件后缀生成完整的文件详细路径
    Public Function SetFullFileName(ByVal strFilePath As String, ByVal strFileName As String, ByVal strExtName As String, ByRef strFullFileName As String) As Integer
        strFullFileName = ""
        ' Puts exactly one backslash between folder and name; the extension is appended as given,
        ' so it must carry its own dot: ("C:\out", "rep", ".xls") gives "C:\out\rep.xls".
        If Trim(strFilePath).EndsWith("\") Then
            strFullFileName = Trim(strFilePath) & Trim(strFileName)
        Else
            strFullFileName = Trim(strFilePath) & "\" & Trim(strFileName)
        End If

        strFullFileName = strFullFileName & Trim(strExtName)
        If strFullFileName = "" Then
            SetFullFileName = 1
        Else
            SetFullFileName = 0
        End If
    End Function

    '将GUID转换为字符串
    Public Function GetGuidString(ByVal gGuid As Guid) As String
        Try
            ' Gives the hyphenated lower-case form; the formula converters compare this with
            ' strTBUID as plain strings, so both sides must use that form.
            GetGuidString = gGuid.ToString()
        Catch ex As Exception
            GetGuidString = ""
        Finally
        End Try
    End Function

    '根据string型的GUID生成GID
    Public Function GetGUIDByStr(ByVal strGuid As String) As Guid
        Dim oGuid As Object = Nothing
        Dim gGuid As Guid

        If oGuid Is Nothing Then
            ' A boxed default Guid, returned whenever strGuid is blank or does not parse, so bad
            ' text never throws out of this function.
            oGuid = System.Activator.CreateInstance(GetType(System.Guid))
        End If
        gGuid = CType(oGuid, System.Guid)

        Try
            If Trim(strGuid) <> "" Then
                gGuid = New System.Guid(strGuid)
                GetGUIDByStr = gGuid
            Else
                GetGUIDByStr = gGuid
            End If
        Catch ex As Exception
            GetGUIDByStr = gGuid
        Finally

        End Try
    End Function

    '获得显示小数点函数
    'intGroup 是否有千分位  0不带（默认）
    Public Function GetDoubleFormatStr(ByVal intNum As Integer, Optional ByVal intGroup As Integer = 0) As String
        Dim i As Integer
        Dim strTemp As String
        ' Builds a .NET custom numeric format: intNum 2 with intGroup 1 gives "###,##0.00"; intNum
        ' 0 gives "0"; -1 gives "0.######", showing up to six decimals only when nonzero. Other
        ' negative values also give "0".
        If intGroup = 1 Then
            strTemp = "###,##0"
        Else
            strTemp = "0"
        End If
        If intNum = -1 Then strTemp += ".######"
        If intNum > 0 Then strTemp += "."
        For i = 0 To intNum - 1
            strTemp += "0"
        Next i
        GetDoubleFormatStr = strTemp
    End Function

    '获取Excel的列名称
    '通过转换得到显示列号
    Public Function GetExcelColDispChar(ByVal intColNum As Integer) As String
        Dim strColLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intLeft As Integer
        Try
            GetExcelColDispChar = ""
            ' intColNum is 1-based. Two-letter names come from quotient and remainder of the
            ' 0-based index: column 28 gives index 27, Fix(27/26) - 1 = 0 ("A") and 27 Mod 26 = 1
            ' ("B"), so "AB". Column 702 gives "ZZ"; from 703 on, or for 0 or less, the index
            ' leaves the alphabet and the catch returns "".
            intLeft = intColNum - 1
            If intLeft > 25 Then
                GetExcelColDispChar = strColLetters(Fix(intLeft / 26) - 1) + strColLetters(intLeft Mod 26)
            Else
                GetExcelColDispChar = strColLetters(intLeft)
            End If
        Catch ex As Exception
            GetExcelColDispChar = ""
        End Try
    End Function

    '共用函数，为下拉列表增加指定内容的项，基于不重复的目的，内容不能重复
    '第一个参数为要增加项的对象名称，第二参数为要增加的内容
    Public Sub ComboBoxAddString(ByVal cmbCheck As ComboBox, ByVal strAdd As String)
        Dim i As Integer
        Dim blChoose As Boolean
        ' A Nothing combo is ignored; otherwise a linear scan keeps strAdd from being added twice.
        If cmbCheck Is Nothing Then
            Exit Sub
        End If
        blChoose = False
        For i = 0 To cmbCheck.Items.Count - 1
            If strAdd = cmbCheck.Items(i) Then
                blChoose = True
                Exit For
            End If
        Next i
        If Not blChoose Then cmbCheck.Items.Add(strAdd)
    End Sub

    ''' <summary>
    ''' Rewrites strFormula in place from internal keys to display cell references. Each variable is
    ''' "fieldKey" or "fieldKey!rowKey": the column letter comes from GetFormulaShowFD, the row from
    ''' RowInf.RORowNo (0 when there is no row key), and a field of another table gets that table's
    ''' TBUName and "!" as prefix. "=[F1!R1]" with F1 at display number 2 and R1 at row 5 becomes
    ''' "=[C5]". Returns 0, or -1 on a failed lookup, with earlier replacements kept.
    ''' </summary>
    Public Function ChangeFormulaToShow(ByRef strFormula As String, ByVal strTBUID As String) As Integer
        Dim eval As New ExpressionParser.Expression.ExpressionParser '计算式解析
        Dim alstVariables As ArrayList
        Dim i As Integer, l As Integer, m As Integer, n As Integer
        Dim r As DataRow, r1 As DataRow, rowCurTB As DataRow, rowRow As DataRow
        Dim strShow As String
        Dim strRowInf As String
        Dim strVar As String
        Dim strKey As String

        Try
            ChangeFormulaToShow = 0
            n = -1
            ' Text that does not start with "=" is left as it is and reported as success (0).
            If Left(RTrim(strFormula), 1) = "=" Then
                alstVariables = eval.GetVariables(strFormula)
                If alstVariables Is Nothing Then Exit Function
                For i = 0 To alstVariables.Count - 1
                    strVar = alstVariables(i)
                    ' m > 0 needs at least one character before "!"; a variable with no "!" has no
                    ' row part.
                    m = strVar.IndexOf("!")
                    If m > 0 Then
                        strKey = Left(strVar, m)
                        strRowInf = Mid(strVar, m + 2)
                    Else
                        strKey = strVar
                    End If
                    r = G_DataSet.Tables.Item("FieldInf").Rows.Find(strKey)
                    If r Is Nothing Then    '当前表INFO表不存在的项目
                        Throw New Exception()
                    End If
                    ' The TBUID value is converted to Guid and formatted; strTBUID must match that
                    ' exact text for the same-table branch to be taken.
                    If GetGuidString(r.Item("TBUID")) = strTBUID Then
                        strShow = "[" & GetFormulaShowFD(strKey)
                    Else
                        rowCurTB = G_DataSet.Tables("TableInf").Rows.Find(r.Item("TBUID"))
                        r1 = G_DataSet.Tables("TableInf").Rows.Find(strTBUID)
                        If rowCurTB Is Nothing OrElse r1 Is Nothing Then Throw New Exception()
                        ' Tables with TBType 1 are not checked. For others, a field table whose
                        ' TBUIDUpLevel is neither strTBUID nor the current table's own
                        ' TBUIDUpLevel sets the result to -1, yet the reference is still rewritten
                        ' and the loop goes on.
                        If CInteger(rowCurTB.Item("TBType")) = 1 Then
                        Else

                            '指标表与当前表不是同一个节点或者同子表的上级节点，需要X、Y都有标识
                            If GetGuidString(rowCurTB.Item("TBUIDUpLevel")) <> strTBUID Then
                                If GetGuidString(rowCurTB.Item("TBUIDUpLevel")) <> GetGuidString(r1.Item("TBUIDUpLevel")) Then
                                    ChangeFormulaToShow = -1
                                End If
                            End If
                        End If
                        strShow = "[" & RTrim(rowCurTB.Item("TBUName")) & "!" & GetFormulaShowFD(strKey)
                    End If
                    '行信息（行从“行设置”）和列信息
                    If m > 0 Then
                        rowRow = G_DataSet.Tables("RowInf").Rows.Find(strRowInf)
                        If rowRow Is Nothing Then
                            Throw New Exception()
                        End If
                        strShow = strShow & RTrim(CString(rowRow.Item("RORowNo"), "")) & "]"
                    Else
                        strShow = strShow & "0]"
                    End If

                    strVar = "[" & strVar & "]"
                    ' InStr with CompareMethod.Text finds the first bracketed match ignoring case;
                    ' if none is found l is 0, Mid gets a length of -1 and throws, which ends in
                    ' -1.
                    l = InStr(strFormula, strVar, CompareMethod.Text)
                    strFormula = Mid(strFormula, 1, l - 1) & strShow & Mid(strFormula, l + Len(strVar)) '代入公式
                Next
            End If
        Catch ex As Exception
            ChangeFormulaToShow = -1
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Receipts variant of ChangeFormulaToShow. The part before "!" is either a key in
    ''' Receipts_RowInf, giving one cell, or otherwise a Receipts_Inf sheet key, giving a column
    ''' range from row 8; the part after "!" selects the column. References to other sheets are
    ''' allowed only when their name is in cllExportTBList. Returns 0, or -1 on any failure, with
    ''' earlier replacements already made in strFormula.
    ''' </summary>
    Public Function ChangeFormulaToShow_Income(ByRef strFormula As String, ByVal strTBUID As String, ByVal intCol As Integer, ByVal intEndRow As Integer, ByVal arrRowID As ArrayList, ByVal cllExportTBList As ArrayList, ByVal intRowsPerPage As Integer, Optional ByVal intNum As Integer = 0) As Integer

        Dim eval As New ExpressionParser.Expression.ExpressionParser '计算式解析
        Dim alstVariables As ArrayList
        Dim i As Integer, l As Integer, m As Integer, n As Integer
        Dim r As DataRow, r1 As DataRow, rowCurTB As DataRow, rowRow As DataRow
        Dim strShow As String
        Dim strRowInf As String
        Dim strVar As String
        Dim strTB As String
        Dim strKey As String
        Dim strColLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim i_row As Integer
        Dim i_col As Integer
        Dim i_ForecastYearCount As Integer
        Dim drFixRow As DataRow()

        Try
            ChangeFormulaToShow_Income = 0
            n = -1
            If Left(RTrim(strFormula), 1) = "=" Then
                alstVariables = eval.GetVariables(strFormula)
                If alstVariables Is Nothing Then Exit Function
                For i = 0 To alstVariables.Count - 1
                    strVar = alstVariables(i)
                    strShow = ""
                    m = strVar.IndexOf("!")
                    If m > 0 Then
                        strKey = Left(strVar, m)
                        strRowInf = Mid(strVar, m + 2)
                    Else
                        ' Every variable here needs a "!" part; one without it stops with -1 and
                        ' the formula partly rewritten.
                        ChangeFormulaToShow_Income = -1
                        Exit Function
                    End If
                    r = G_DataSet.Tables.Item("Receipts_RowInf").Rows.Find(strKey)
                    If r Is Nothing = False Then
                        If GetGuidString(r.Item("RSUID")) = strTBUID Then
                            ' For rows whose RWSpecialRow is 8 the row comes from the RowID's
                            ' position in arrRowID, placed after intEndRow: index 0 with intEndRow
                            ' 20 gives row 21. A RowID not in arrRowID, or no arrRowID, gives -1.
                            If CInteger(r("RWSpecialRow")) = 8 Then
                                rowRow = G_DataSet.Tables("Table_FixRow").Rows.Find(strKey)
                                If arrRowID IsNot Nothing Then
                                    If arrRowID.Contains(rowRow("RowID")) Then
                                        i_row = arrRowID.IndexOf(rowRow("RowID")) + intEndRow + 1
                                    Else
                                        Throw New Exception()
                                    End If
                                Else
                                    Throw New Exception()
                                End If
                            Else
                                ' Other rows take RowNo from the sheet's own DataTable, named by
                                ' RSName, plus 7: RowNo 3 gives row 10.
                                strTB = RTrim(CString(G_DataSet.Tables("Receipts_Inf").Rows.Find(strTBUID).Item("RSName"), ""))
                                i_row = CInteger(G_DataSet.Tables.Item(strTB).Rows.Find(strKey).Item("RowNo"), 0) + 7
                            End If

                            ' "3" is always column C; "4" uses letter intNum - 1, only when intNum
                            ' > 0; "5" and "6" use letter CSForecastYearCount + intCol - 1, so a
                            ' count of 3 with intCol 2 gives E. An index past 25 throws on the
                            ' one-letter table and yields -1.
                            Select Case strRowInf
                                Case CType(3, String)
                                    strShow = "[" & strColLetters(2) & i_row & "]"
                                Case CType(4, String) '前期
                                    If intNum > 0 Then
                                        strShow = "[" & strColLetters(intNum - 1) & i_row & "]"
                                    End If
                                Case CType(5, String), CType(6, String)
                                    i_ForecastYearCount = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount"), 0)
                                    strShow = "[" & strColLetters(i_ForecastYearCount + intCol - 1) & i_row & "]"

                            End Select
                        Else
                            rowCurTB = G_DataSet.Tables("Receipts_Inf").Rows.Find(r.Item("RSUID"))
                            r1 = G_DataSet.Tables("Receipts_Inf").Rows.Find(strTBUID)
                            If rowCurTB Is Nothing OrElse r1 Is Nothing Then Throw New Exception()

                            strTB = RTrim(CType(rowCurTB.Item("RSName"), String))

                            ' A row of another sheet is accepted only when that sheet is in the
                            ' export list, and is then prefixed with "[Sheet!".
                            If cllExportTBList.Contains(strTB) Then
                                strShow = "[" & strTB & "!"
                                If CInteger(r("RWSpecialRow")) = 8 Then
                                    ChangeFormulaToShow_Income = CInt("")
                                    Exit Function
                                End If
                                i_row = CInteger(G_DataSet.Tables.Item(strTB).Rows.Find(strKey).Item("RowNo"), 0) + 7
                                ' The row is raised to at least intRowsPerPage + 7: with 30 rows
                                ' per page, RowNo 2 (row 9) becomes row 37.
                                i_row = IIf(i_row > (intRowsPerPage + 7), i_row, intRowsPerPage + 7)

                                Select Case strRowInf
                                    Case CType(3, String)
                                        strShow += "[" & strColLetters(2) & i_row & "]"
                                    Case CType(4, String) '前期
                                        If intNum > 0 Then
                                            strShow += "[" & strColLetters(intNum - 1) & i_row & "]"
                                        End If
                                    Case CType(5, String), CType(6, String)
                                        i_ForecastYearCount = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount"), 0)
                                        strShow += "[" & strColLetters(i_ForecastYearCount + intCol - 1) & i_row & "]"

                                End Select
                            Else
                                ChangeFormulaToShow_Income = -1
                                Exit Function

                            End If
                        End If
                    Else
                        ' No row matched, so the key is read as a sheet id; an unknown key leaves
                        ' r Nothing and the next line throws, giving -1.
                        r = G_DataSet.Tables("Receipts_Inf").Rows.Find(strKey)
                        If strTBUID.ToString.Equals(r.Item("RSUID").ToString) = True Then
                            Select Case strRowInf
                                Case CType(3, String)
                                    ' On the current sheet the reference is a column range from
                                    ' row 8 down to intEndRow: kind "3" with intEndRow 20 gives
                                    ' "[C8:C20]".
                                    strShow = "[" & strColLetters(2) & "8:" & strColLetters(2) & intEndRow & "]"
                                Case CType(4, String) '前期
                                    If intNum > 0 Then
                                        strShow = "[" & strColLetters(intNum - 1) & "8:" & strColLetters(intNum - 1) & intEndRow & "]"
                                    End If
                                Case CType(5, String), CType(6, String)
                                    i_ForecastYearCount = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount"), 0)
                                    strShow = "[" & strColLetters(i_ForecastYearCount + intCol - 1) & "8:" & strColLetters(i_ForecastYearCount + intCol - 1) & intEndRow & "]"
                            End Select
                        Else
                            rowCurTB = G_DataSet.Tables("Receipts_Inf").Rows.Find(r.Item("RSUID"))
                            r1 = G_DataSet.Tables("Receipts_Inf").Rows.Find(strTBUID)
                            If rowCurTB Is Nothing OrElse r1 Is Nothing Then Throw New Exception()

                            strTB = RTrim(CType(rowCurTB.Item("RSName"), String))

                            If cllExportTBList.Contains(strTB) Then
                                strShow = "[" & strTB & "!"
                                ' On another exported sheet the range ends at that sheet's row
                                ' count + 7, again at least intRowsPerPage + 7.
                                i_row = G_DataSet.Tables.Item(strTB).Rows.Count + 7
                                i_row = IIf(i_row > (intRowsPerPage + 7), i_row, intRowsPerPage + 7)

                                Select Case strRowInf
                                    Case CType(3, String)
                                        strShow += "[" & strColLetters(2) & "8:" & strColLetters(2) & i_row & "]"
                                    Case CType(4, String) '前期
                                        If intNum > 0 Then
                                            strShow += "[" & strColLetters(intNum - 1) & "8:" & strColLetters(intNum - 1) & i_row & "]"
                                        End If
                                    Case CType(5, String), CType(6, String)
                                        i_ForecastYearCount = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount"), 0)
                                        strShow += "[" & strColLetters(i_ForecastYearCount + intCol - 1) & "8:" & strColLetters(i_ForecastYearCount + intCol - 1) & i_row & "]"
                                End Select
                            Else
                                ChangeFormulaToShow_Income = -1
                                Exit Function
                            End If
                        End If
                    End If
                    ' A column kind none of the cases above takes leaves no cell text: -1.
                    If strShow = "" OrElse strShow.EndsWith("!") Then Throw New Exception()

                    strVar = "[" & strVar & "]"
                    l = InStr(strFormula, strVar, CompareMethod.Text)
                    ' Splices the display text over the first case-insensitive "[var]" match, as
                    ' in ChangeFormulaToShow.
                    strFormula = Mid(strFormula, 1, l - 1) & strShow & Mid(strFormula, l + Len(strVar)) '代入公式
                Next
            End If
        Catch ex As Exception
            ChangeFormulaToShow_Income = -1
        Finally
        End Try
    End Function
    
    ''' <summary>
    ''' Maps a FieldInf key to a column letter, using FDDisplayNo as a 0-based index: 0 gives "A", 2
    ''' gives "C", 27 gives "AB". A missing field, a negative number or one above 701 returns "".
    ''' </summary>
    Public Function GetFormulaShowFD(ByVal strFDUID As String) As String
        Dim strColLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intNum As Integer
        Dim rowField As DataRow
        Dim rowff As DataRowView
        Try
            GetFormulaShowFD = ""
            rowField = G_DataSet.Tables.Item("FieldInf").Rows.Find(strFDUID)
            If rowField Is Nothing Then Exit Function
            intNum = CInteger(rowField.Item("FDDisplayNo"), 0)
            If intNum > 25 Then
                GetFormulaShowFD = strColLetters((Fix(intNum / 26) - 1)) + strColLetters(intNum Mod 26)
            Else
                GetFormulaShowFD = strColLetters(intNum)
            End If
        Catch ex As Exception
            GetFormulaShowFD = ""
        End Try
    End Function

    ''' <summary>
    ''' Same lookup and mapping as GetFormulaShowFD, also reading FieldInf.
    ''' </summary>
    Public Function GetFormulaShowFD_Income(ByVal strFDUID As String) As String
        Dim strColLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intNum As Integer
        Dim rowField As DataRow
        Dim rowff As DataRowView
        Try
            GetFormulaShowFD_Income = ""
            rowField = G_DataSet.Tables.Item("FieldInf").Rows.Find(strFDUID)
            If rowField Is Nothing Then Exit Function
            intNum = CInteger(rowField.Item("FDDisplayNo"), 0)
            If intNum > 25 Then
                GetFormulaShowFD_Income = strColLetters((Fix(intNum / 26) - 1)) + strColLetters(intNum Mod 26)
            Else
                GetFormulaShowFD_Income = strColLetters(intNum)
            End If
        Catch ex As Exception
            GetFormulaShowFD_Income = ""
        End Try
    End Function

    ''' <summary>
    ''' Splits on commas and converts each part with CInt: "1,2,3" gives {1, 2, 3}. An empty string
    ''' returns Nothing rather than an empty array, and a non-numeric part throws to the caller,
    ''' since nothing is caught here.
    ''' </summary>
    Public Function StringSplitToInt(ByVal objString As String) As Integer()
        Dim strPart() As String
        Dim intResult() As Integer
        Dim i As Integer
        If objString = "" Then Exit Function
        strPart = objString.Split(CType(",", Char))
        For i = 0 To strPart.Length - 1
            ' The array grows by one element per part.
            ReDim Preserve intResult(i)
            intResult(i) = CInt(strPart(i))
        Next
        StringSplitToInt = intResult
    End Function

    ''' <summary>
    ''' Decrements the runtime wrapper count of a COM interop object so the COM server can let it
    ''' go; Nothing or a non-COM object makes ReleaseComObject throw, which is swallowed.
    ''' </summary>
    Public Sub NAR(ByVal o As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Catch
        Finally
            o = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' 写出调试信息到文件
    ''' </summary>
    ''' <param name="strMsg">调试文字信息</param>
    ''' <param name="enumKind">调试级别</param>
    ''' <returns>0:没有异常。
    ''' -1:使用过程中出现异常。</returns>
    ''' <remarks></remarks>
    Public Function WriteDebugInformation(ByVal strMsg As String, ByVal enumKind As enumDebugInfo) As Integer
        Dim strFileName As String
        Dim strDate As String = (Format(Date.Today, "yyyy-MM-dd"))
        Dim sw As IO.StreamWriter
        Dim dwrite As TextWriterTraceListener
        Dim intReturn As Integer

        Try
            ' One file per kind and day: today's date as yyyy-MM-dd, the kind suffix and ".log"
            ' under DEBUG_PATH. An existing file is appended to; otherwise the folder is created
            ' if needed and a new file started. A kind outside the enum leaves no file name and
            ' ends in -1.
            Select Case enumKind
                Case enumDebugInfo.DebugError
                    strFileName = DEBUG_PATH & strDate & STR_DEBUG_ERROR & DEBUG_NAME
                Case enumDebugInfo.DebugInformation
                    strFileName = DEBUG_PATH & strDate & STR_DEBUG_SUCCESS & DEBUG_NAME
                Case enumDebugInfo.DebugUserControl
                    strFileName = DEBUG_PATH & strDate & STR_DEBUG_USERCONTROL & DEBUG_NAME
            End Select
            Dim fileExists As Boolean = IO.File.Exists(strFileName)
            If fileExists = True Then
                sw = IO.File.AppendText(strFileName)
            Else

                Dim pathExists As Boolean = IO.Directory.Exists(DEBUG_PATH)
                If pathExists = False Then
                    IO.Directory.CreateDirectory(DEBUG_PATH)
                End If
                sw = IO.File.CreateText(strFileName)

            End If

            ' Each call opens, writes one line and closes, so no file stays open between calls;
            ' any IO error, such as no write access to the folder, returns -1 instead of throwing.
            dwrite = New TextWriterTraceListener(sw)
            dwrite.WriteLine(strMsg)

            dwrite.Close()
            sw.Close()

            intReturn = 0
        Catch ex As Exception
            intReturn = -1
        End Try
        Return (intReturn)
    End Function

    ''' <summary>
    ''' Makes sure today's general log (date plus ".log", no kind suffix) and its folder exist,
    ''' writing nothing; unlike WriteDebugInformation it catches nothing, so IO errors reach the
    ''' caller.
    ''' </summary>
    Public Sub CreateDebugFile()
        Dim strFileName As String
        Dim strDate As String = (Format(Date.Today, "yyyy-MM-dd"))
        Dim sw As IO.StreamWriter
        Dim dwrite As TextWriterTraceListener

        strFileName = DEBUG_PATH & strDate & DEBUG_NAME
        Dim fileExists As Boolean = IO.File.Exists(strFileName)
        If fileExists = True Then
            sw = IO.File.AppendText(strFileName)
        Else

            Dim pathExists As Boolean = IO.Directory.Exists(DEBUG_PATH)
            If pathExists = False Then
                IO.Directory.CreateDirectory(DEBUG_PATH)
            End If
            sw = IO.File.CreateText(strFileName)

        End If

        dwrite = New TextWriterTraceListener(sw)
        dwrite.Close()
        sw.Close()

    End Sub


    ''' <summary>
    ''' Writes the table name and counts of Added, Deleted and Modified rows to the information log;
    ''' Unchanged and Detached rows are not counted. It must run before AcceptChanges or an adapter
    ''' update resets row states, or every count reads 0.
    ''' </summary>
    Public Sub WriteDebugFileDBInfo(ByVal dTable As DataTable)
        Dim dRow As DataRow
        Dim intAdd As Integer
        Dim intDel As Integer
        Dim intEdit As Integer
        If dTable Is Nothing Then
            Exit Sub
        End If
        WriteDebugInformation("更新表----" & dTable.TableName & ":", enumDebugInfo.DebugInformation)
        For Each dRow In dTable.Rows
            Select Case dRow.RowState
                Case DataRowState.Added
                    intAdd = intAdd + 1
                Case DataRowState.Deleted
                    intDel = intDel + 1
                Case DataRowState.Modified
                    intEdit = intEdit + 1
            End Select
        Next
        WriteDebugInformation("添加数据:" & intAdd & "条", enumDebugInfo.DebugInformation)
        WriteDebugInformation("删除数据:" & intDel & "条", enumDebugInfo.DebugInformation)
        WriteDebugInformation("修改数据:" & intEdit & "条", enumDebugInfo.DebugInformation)
    End Sub


    '=========判断汇总表是否有数据============

    Public Function HZtableHasData(ByVal gTbl As Guid, ByVal strName As String) As Boolean
        Dim RowView As DataRowView
        Dim tblView As DataView
        Dim i As Integer
        Dim strWhere As String
        Try

            If G_DataSet.Tables(strName).Rows.Count = 0 Then Exit Function


            tblView = New DataView(G_DataSet.Tables("FieldInf"))
            tblView.RowFilter = "TBUID='" & gTbl.ToString() & "'"
            tblView.Sort = "FDDisplayNo"

            For Each RowView In tblView
                If CInteger(RowView("FDDisplayNo"), 0) > 1 Then
                    If CInteger(RowView("FDType"), 0) = 5 Or CInteger(RowView("FDType"), 0) = 2 Then
                        For i = 0 To G_DataSet.Tables(strName).Rows.Count - 1
                            ' Null cells are skipped; a non-numeric value makes the late-bound
                            ' comparison with 0 throw, which ends in False.
                            If G_DataSet.Tables(strName).Rows(i)(Trim(RowView("FDName"))) Is DBNull.Value Then
                                Continue For
                            End If
                            If G_DataSet.Tables(strName).Rows(i)(Trim(RowView("FDName"))) = 0 Then
                                HZtableHasData = False
                            Else
                                '有一个不为0还不算全是0
                                HZtableHasData = True
                                Exit Function
                            End If
                        Next i

                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Off Windows a shell start of a document goes to xdg-open: Mono's shell start opens no document
    ''' (it looks xdg-open up but does not start it).
    ''' </summary>
    Public Sub OpenWithDesktop(ByVal psi As System.Diagnostics.ProcessStartInfo)
        ' On Unix the file becomes xdg-open's single argument, quoted so a path with spaces stays
        ' whole; on other platforms psi is left unchanged. ProcessStartInfo is a reference type,
        ' so the caller sees the change.
        If Environment.OSVersion.Platform = PlatformID.Unix Then psi.Arguments = """" & psi.FileName & """" : psi.FileName = "xdg-open"
    End Sub

End Module
