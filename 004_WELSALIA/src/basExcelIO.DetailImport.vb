' Imports one workbook into the tables of dsImport, row by row. ImportExcelFile starts a hidden
' Excel instance and checks three things: the report-type marker on the cover sheet, the template
' GUID on the second sheet, and the project number. It then offers the user the tables whose GUIDs
' appear on the sheets. After GetTableData loads the chosen tables, each sheet whose table exists
' in dsImport is read as one array and applied in one of two ways: TBType 2 rebuilds the table as
' new rows, and TBType 1 overwrites existing rows matched by COSRowNo. The Finally block closes
' the workbook, quits Excel and kills the recorded process on every exit path. The function
' returns 0 on success, 1 on refusal or cancel, and -1 on any exception.
Imports Microsoft.Office
Imports System
Imports System.Runtime.InteropServices
Imports adox
Imports adodb
Imports System.IO

Partial Module basExcelIO

#Region "转换处理函数"

#Region "从Excel表格到数据库中"

    '------------------------------------------------------------------------
    '返回值 ： 1 操作失败
    '         0 操作成功
    '         负值失败
    '------------------------------------------------------------------------
    Public Function ImportExcelFile(ByVal strXlSFileName As String, ByRef dsImport As DataSet)

        ' The three Excel references start as Nothing so that the Finally block can tell which of
        ' them exist when a failure happens part-way, and release only those.
        Dim objXlSApp As Excel.Application = Nothing
        Dim objXlsBook As Excel.Workbook = Nothing
        Dim objXlsSheet As Excel.Worksheet = Nothing

        Dim arrXlSTable As Array             '暂存EXCEL值
        Dim lngMaxTableCol As Integer        '暂存数组的最高列号 （因数组从0起止，可以通过它计算EXCEL列数）

        Dim intXlSProcessID As Integer


        Dim lngCol As Integer
        Dim lngRow As Integer
        Dim lngRow1 As Integer
        Dim intI, intJ As Integer

        Dim strTBName As String         '表名
        Dim strFieldName As String      '字段名
        Dim objRow As DataRow
        Dim insertRow As DataRow
        Dim objRows() As DataRow
        Dim objRowI As DataRow
        Dim objTable As DataTable
        Dim objDataView As DataView
        Dim objColumn As DataColumn
        Dim guidTBID As Guid            '表ID
        Dim guidFLD As Guid             '字段ID
        Dim guidTEID As Guid            '模版父亲ID
        Dim arrXlSDSProc As ArrayList   '系统中EXCEL进程ID的ArrList
        Dim alsStr As ArrayList         '相关表名的ArrList
        Dim frmSelectTable As frmTableSelect    '选择表格对话框
        Dim frmProcessForm As frmConvertProcess '转换过程提示状态框
        Dim lngCount As Integer         '明细表个数
        Dim intDisplayNo As Integer     '分析标志
        Dim blnImportFlag As Boolean    '是否可以导入标志
        Dim strTemp1 As String
        Dim strTemp2 As String
        Dim strYMD As String
        Dim dateBenchmark As Date
        Dim intMsgBoxResult As MsgBoxResult

        Try
            ' A missing file returns 1 straight away, without creating an Excel instance.
            If File.Exists(strXlSFileName) = True Then
                '激活Excel应用程序
                alsStr = New ArrayList
                ' The list of running Excel processes is filled before New Excel.Application, and
                ' GetNewXLSProcessID receives it right after that call. The ID it returns is the
                ' one that Finally later passes to KillNewXLSProcById.
                arrXlSDSProc = New ArrayList                '装入系统中XL进程
                GetXLSProcInSystem(arrXlSDSProc)

                '激活Excel进程
                objXlSApp = New Excel.Application
                ' Turning alerts off and hiding the instance lets Open and the later Close(False)
                ' run without any dialog shown by Excel itself.
                objXlSApp.DisplayAlerts = False
                objXlSApp.UserControl = False
                objXlSApp.Visible = False
                intXlSProcessID = GetNewXLSProcessID(arrXlSDSProc)
                objXlsBook = objXlSApp.Workbooks.Open(strXlSFileName)

                '比较模版是否一样
                guidTEID = G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUID")
                strYMD = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))  '项目编号
                ' A workbook with fewer than two sheets is refused with 1 before any cell is read.
                If objXlsBook.Worksheets.Count >= 2 Then
                    objXlsSheet = objXlsBook.Worksheets.Item(XLS_COVER_NAME)
                    ' This generic exception is caught by the outer handler, which shows the
                    ' general error message and returns -1.
                    If objXlsSheet Is Nothing Then Throw New Exception
                    ' The cover sheet must carry XLS_COVER_INFO_DENOTE_MXB at the cell given by
                    ' the hidden-row and report-type constants. Any other value, including an
                    ' empty cell, returns 1.
                    If Trim(CString(objXlsSheet.Range(ChangCell(XLS_COVER_HIDEROW0, XLS_COVER_RPTTYPECOL)).Value, "")) <> XLS_COVER_INFO_DENOTE_MXB Then  '是否导出明细表格式
                        MsgBox("并非明细表格式的Excel文件，不允许导入！", MsgBoxStyle.Exclamation, "明细表导入")
                        ImportExcelFile = 1
                        ' Exit Function inside Try still runs Finally, so Excel is closed and its
                        ' process handled on this and every other early exit.
                        Exit Function
                    End If
                    objXlsSheet = objXlsBook.Worksheets.Item(2)
                    If guidTEID.ToString.Equals(Trim(CString(objXlsSheet.Range(ChangCell(2, 1)).Value, ""))) = False Then       '"模版代码"和TEID的值不同
                        MsgBox("明细表文件导入失败：不同模版之间不允许导入！", MsgBoxStyle.Exclamation, "明细表导入")
                        ImportExcelFile = 1
                        Exit Function
                    End If
                    ' The default vbYes lets a matching project number go ahead with no prompt.
                    ' Only a mismatch asks the user, and any answer other than Yes reaches the
                    ' Else branch that returns 1.
                    intMsgBoxResult = vbYes
                    If strYMD.Equals(RTrim(CString(objXlsSheet.Range(ChangCell(3, 256)).Value, ""))) = False Then
                        intMsgBoxResult = MsgBox("系统检测到明细表文件中项目编号与当前项目编号不一致，是否继续导入？", vbQuestion Or vbYesNo, "明细表导入")
                    End If
                Else
                    MsgBox("并非导入格式的Excel文件，不允许导入！", MsgBoxStyle.Exclamation, "明细表导入")
                    ImportExcelFile = 1
                    Exit Function
                End If

                If intMsgBoxResult = vbYes Then

                    '<－－－－－－－－－－－－－选择相对应的表－－－－－－－－－－－－－>
                    '获取表格列表
                    For Each objXlsSheet In objXlsBook.Worksheets
                        ' A sheet is left out of the list only when it both has the cover-sheet
                        ' name and sits at position 2. Every other sheet has its cell (1, 1)
                        ' looked up as a table GUID.
                        If objXlsSheet.Name <> XLS_COVER_NAME OrElse objXlsSheet.Index <> 2 Then        '第一版 第二表
                            guidTBID = GetGUIDByStr(Trim(CString(objXlsSheet.Range(ChangCell(1, 1)).Value, "")))
                            ' Rows.Find searches TableInf by its primary key and returns Nothing
                            ' for a GUID with no table. Such sheets add no name to alsStr.
                            objRow = dsImport.Tables("TableInf").Rows.Find(guidTBID)
                            If objRow Is Nothing = False Then
                                alsStr.Add(Trim(CString(objRow.Item("TBUName"), "")))
                            End If
                            objRow = Nothing
                        End If
                    Next

                    '选择
                    frmSelectTable = New frmTableSelect(FORM_TBL_SELECT_FROM_XLSTABLES, alsStr, EVALUATE_MODE_COSTS)
                    ' Closing the dialog with anything but OK ends in the Else branch that returns
                    ' 1.
                    If frmSelectTable.ShowDialog() = DialogResult.OK Then       '用户按下OK
                        G_MainForm.Cursor = Cursors.WaitCursor
                        G_MainForm.Invalidate()
                        G_MainForm.Update()

                        ' An empty list after the dialog returns 1 before any data is read.
                        If alsStr.Count <= 0 Then Return 1

                        '从数据库中读取数据
                        If GetTableData(G_ProjectFileName, dsImport, alsStr) <> 0 Then Throw New Exception

                        '输入数据集
                        frmProcessForm = New frmConvertProcess(alsStr.Count + 2)
                        frmProcessForm.ConvertTitle = "正在初始化 ......"
                        frmProcessForm.Show()
                        frmProcessForm.Refresh()

                        lngCount = 0

                        '开始对每个明细表作数据导入
                        For Each objXlsSheet In objXlsBook.Worksheets

                            strTBName = ""
                            guidTBID = GetGUIDByStr(Trim(CString(objXlsSheet.Range(ChangCell(1, 1)).Value, "")))
                            '找到表ID所以表的存在，要输入
                            objRow = dsImport.Tables("TableInf").Rows.Find(guidTBID)
                            If objRow Is Nothing = False Then

                                strTBName = RTrim(CString(objRow.Item("TBUName"), ""))
                                ' TBType selects the layout. The value 2 rebuilds the table and 1
                                ' updates rows in place. Any other value imports nothing, but
                                ' still counts the table and advances progress.
                                intI = CInteger(objRow.Item("TBType"), 0) '表格类型

                                blnImportFlag = False
                                '判断系统中是否包含需要导入的XL
                                For Each objTable In dsImport.Tables
                                    If strTBName.Equals(RTrim(objTable.TableName)) = True Then
                                        blnImportFlag = True
                                        lngCount += 1
                                        Exit For
                                    End If
                                Next

                                If blnImportFlag = True Then

                                    intJ = 1
                                    '取得数组
                                    intJ = IIf(objXlsSheet.UsedRange.Rows.Count > CInteger(objXlsSheet.Range(ChangCell(1, 255)).Value, 0), objXlsSheet.UsedRange.Rows.Count, CInteger(objXlsSheet.Range(ChangCell(1, 255)).Value, 0))
                                    ' A multi-cell Range.Value comes back as a two-dimensional
                                    ' object array indexed from 1. Every later read uses this
                                    ' in-memory copy, not the live sheet.
                                    arrXlSTable = objXlsSheet.Range(String.Format(XLS_ARRAYRANGE_CONST, "1", intJ)).Value

                                    frmProcessForm.ConvertTitle = String.Format("正在作导入准备 ......" & vbNewLine & "({1}/{2}) {0} ", strTBName, lngCount, alsStr.Count)
                                    frmProcessForm.ConvertPercent = lngCount

                                    If intI = 2 Then '横置表格
                                        intDisplayNo = 0
                                        ' All current rows are marked deleted first, so the sheet
                                        ' replaces the table's contents. The Select below then
                                        ' matches only rows added during this loop.
                                        For Each objRowI In dsImport.Tables(strTBName).Rows
                                            objRowI.Delete()
                                        Next

                                        '取得当前最大行号
                                        If CInteger(arrXlSTable.GetValue(1, 255), 0) = 0 Then
                                            intJ = objXlsSheet.UsedRange.Rows.Count    '如果取不到，就用普通方法求值
                                        Else
                                            intJ = CInteger(arrXlSTable.GetValue(1, 255), 0) - 1
                                        End If

                                        ' This assignment overwrites the value chosen just above.
                                        ' intJ ends as the larger of the used row count and cell
                                        ' (1, 255), and it is the last sheet row scanned.
                                        intJ = IIf(objXlsSheet.UsedRange.Rows.Count > CInteger(arrXlSTable.GetValue(1, 255), 0), objXlsSheet.UsedRange.Rows.Count, CInteger(arrXlSTable.GetValue(1, 255), 0))

                                        lngRow1 = 0
                                        ' Cell (1, 256) gives the right edge for the blank-row
                                        ' test on the first data row.
                                        lngMaxTableCol = CInteger(arrXlSTable.GetValue(1, 256), 0)
                                        frmProcessForm.ConvertTitle = String.Format("正在导入数据 ......" & vbNewLine & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTBName, lngCount, alsStr.Count, 1, intJ)
                                        frmProcessForm.ConvertSubPercent = 10
                                        ' Data starts at sheet row 8. Rows 1 to 7 hold the field
                                        ' GUIDs in row 1 and the control values read above.
                                        For lngRow = 8 To intJ
                                            strTemp2 = ""
                                            For lngCol = 2 To lngMaxTableCol
                                                strTemp2 = strTemp2 & CString(arrXlSTable.GetValue(lngRow, lngCol), "")
                                            Next
                                            ' A row is blank when its columns from 2 onward join
                                            ' into only whitespace. Blank rows add no dataset row
                                            ' and do not advance lngRow1.
                                            If Trim(strTemp2) <> "" Then
                                                ' Rows flagged XLS_ROWFLAG_NOTDATA in their flag
                                                ' column are skipped in the same way as blank rows.
                                                If CInteger(arrXlSTable(lngRow, XLS_ROWFLAG_NOTDATA_SAVECOL), 0) = XLS_ROWFLAG_NOTDATA Then
                                                Else
                                                    ' lngRow1 counts only the rows that are kept, so
                                                    ' COSRowNo has no gaps. For example, if sheet rows 8
                                                    ' and 10 hold data and row 9 is blank, they get
                                                    ' COSRowNo 1 and 2.
                                                    lngRow1 += 1

                                                    ' From this point lngMaxTableCol holds the dataset
                                                    ' column count rather than the value read from row 1,
                                                    ' column 256. The blank-row test for later rows
                                                    ' therefore runs over that many sheet columns.
                                                    lngMaxTableCol = dsImport.Tables(strTBName).Columns.Count
                                                    ' Select returns only current rows by default. Rows
                                                    ' deleted above are never matched here.
                                                    objRows = dsImport.Tables(strTBName).Select("COSRowNo=" & lngRow1)
                                                    If objRows Is Nothing OrElse objRows.Length < 1 Then  '找不到,就要插入
                                                        insertRow = dsImport.Tables(strTBName).NewRow
                                                        ' Each inserted row gets a new COSRowID GUID,
                                                        ' together with the next COSRowNo.
                                                        insertRow.Item("COSRowID") = System.Guid.NewGuid()
                                                        insertRow.Item("COSRowNo") = lngRow1

                                                        '填写空间中的数据
                                                        lngCol = 2
                                                        ' Row 1 holds one field GUID per column from column
                                                        ' 2 onward. The first empty header cell ends the
                                                        ' walk across the row.
                                                        Do While Not arrXlSTable.GetValue(1, lngCol) Is Nothing
                                                            guidFLD = GetGUIDByStr(Trim(CString(arrXlSTable.GetValue(1, lngCol), "")))
                                                            ' A GUID that is missing from FieldInf leaves
                                                            ' strFieldName empty, so that sheet column is
                                                            ' skipped.
                                                            objRow = dsImport.Tables("FieldInf").Rows.Find(guidFLD)
                                                            strFieldName = ""
                                                            If objRow Is Nothing = False Then

                                                                strFieldName = RTrim(objRow.Item("FDName"))

                                                                ' The last field flagged 4096 sets intDisplayNo.
                                                                ' After the rows are loaded, that column drives the
                                                                ' CalcZL fill below.
                                                                If CInteger(objRow.Item("FDAnalysisUsed"), 0) = 4096 Then
                                                                    intDisplayNo = CInteger(objRow.Item("FDDisplayNo"), 0)
                                                                End If

                                                                ' objColumn is cleared at the end of each pass that
                                                                ' does not match. When no column name matches
                                                                ' strFieldName, it is Nothing after the loop and the
                                                                ' field is not written.
                                                                For Each objColumn In dsImport.Tables(strTBName).Columns
                                                                    If RTrim(objColumn.ColumnName) = strFieldName Then
                                                                        objColumn = dsImport.Tables(strTBName).Columns(strFieldName)
                                                                        Exit For

                                                                    End If
                                                                    objColumn = Nothing
                                                                Next
                                                                If objColumn Is Nothing = False Then
                                                                    ' An empty cell writes nothing, so the new row keeps
                                                                    ' that column's default value. The vertical branch
                                                                    ' writes DBNull instead.
                                                                    If arrXlSTable.GetValue(lngRow, lngCol) Is Nothing = False Then
                                                                        If objColumn.DataType.Name = "DateTime" Then
                                                                            Try
                                                                                ' A cell that cannot be read as a date is skipped,
                                                                                ' so the column keeps its default for the new row.
                                                                                ' The vertical branch below instead rethrows, which
                                                                                ' aborts the whole import with -1.
                                                                                insertRow(strFieldName) = CDate(arrXlSTable.GetValue(lngRow, lngCol))
                                                                            Catch exTmp As System.InvalidCastException
                                                                                '数据类型不对，所以不处理
                                                                            End Try
                                                                        ElseIf objColumn.DataType.Name = "Int16" OrElse objColumn.DataType.Name = "Int32" OrElse objColumn.DataType.Name = "Int64" OrElse objColumn.DataType.Name = "Integer" Then
                                                                            ' Integer columns go through CInteger and double
                                                                            ' columns through CDouble, each with a fallback
                                                                            ' value given as the second argument. Column types
                                                                            ' other than these four families are not written at
                                                                            ' all.
                                                                            insertRow(strFieldName) = CInteger(arrXlSTable.GetValue(lngRow, lngCol), 0)
                                                                        ElseIf objColumn.DataType.Name = "Double" Then
                                                                            insertRow(strFieldName) = CDouble((arrXlSTable.GetValue(lngRow, lngCol)), 0.0)
                                                                        ElseIf objColumn.DataType.Name = "String" Then
                                                                            strTemp1 = RTrim(CString(arrXlSTable.GetValue(lngRow, lngCol), ""))
                                                                            ' Text longer than FDTextLength is cut to
                                                                            ' FDTextLength characters. For example, a limit
                                                                            ' of 10 and a 12-character value keep 10 characters.
                                                                            If strTemp1.Length > CInteger(objRow.Item("FDTextLength"), 0) Then
                                                                                strTemp1 = strTemp1.Substring(0, CInteger(objRow.Item("FDTextLength"), 0))
                                                                            End If
                                                                            ' Text is trimmed on the right before the length
                                                                            ' check, so trailing spaces do not count toward
                                                                            ' FDTextLength.
                                                                            insertRow(strFieldName) = strTemp1
                                                                        End If
                                                                    End If
                                                                Else
                                                                End If
                                                            Else
                                                            End If
                                                            objRow = Nothing
                                                            lngCol += 1
                                                        Loop

                                                        '没有的数据自动赋值
                                                        '赋值
                                                        insertRow.Item("COSDataSource") = 0
                                                        ' These three values do not come from the sheet.
                                                        ' They mark every row inserted here as imported from
                                                        ' an xls file, with data source 0 and row state 0.
                                                        insertRow.Item("COSDataDescribe") = "xls文件导入数据"
                                                        insertRow.Item("COSRowState") = 0
                                                        ' The row is added only after all fields are filled,
                                                        ' so column constraints are checked against the
                                                        ' complete row.
                                                        dsImport.Tables(strTBName).Rows.Add(insertRow)

                                                        insertRow = Nothing
                                                    Else    ' ------------------找到,就要更新------------------
                                                        ' This branch pairs sheet column n with dataset
                                                        ' column n by position, not by field GUID. The last
                                                        ' five dataset columns are left out of the update.
                                                        For lngCol = 2 To (lngMaxTableCol - 5)
                                                            objColumn = dsImport.Tables(strTBName).Columns(lngCol)
                                                            If arrXlSTable.GetValue(lngRow, lngCol) Is Nothing = False Then
                                                                If objColumn.DataType.Name = "DateTime" Then
                                                                    Try
                                                                        objRows(0).Item(lngCol) = CDate(arrXlSTable.GetValue(lngRow, lngCol))
                                                                    Catch exTmp As System.InvalidCastException
                                                                        '数据类型不对，所以不处理
                                                                    End Try
                                                                ElseIf objColumn.DataType.Name = "Int16" OrElse objColumn.DataType.Name = "Int32" OrElse objColumn.DataType.Name = "Int64" OrElse objColumn.DataType.Name = "Integer" Then
                                                                    objRows(0).Item(lngCol) = CInteger(arrXlSTable.GetValue(lngRow, lngCol), 0)
                                                                ElseIf objColumn.DataType.Name = "Double" Then
                                                                    objRows(0).Item(lngCol) = CDouble((arrXlSTable.GetValue(lngRow, lngCol)), 0.0)
                                                                ElseIf objColumn.DataType.Name = "String" Then
                                                                    ' Unlike the insert path, text written here is
                                                                    ' neither trimmed nor cut to FDTextLength.
                                                                    objRows(0).Item(lngCol) = CString(arrXlSTable.GetValue(lngRow, lngCol), "")
                                                                Else
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If
                                            ' Progress is refreshed every tenth sheet row and runs
                                            ' from 10 to 80. For example, with intJ = 200 and
                                            ' lngRow = 100, it is 10 + 100 * 70 / 200 = 45.
                                            If (lngRow Mod 10) = 0 Then
                                                frmProcessForm.ConvertTitle = String.Format("正在导入数据 ......" & vbNewLine & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTBName, lngCount, alsStr.Count, lngRow, intJ)
                                                frmProcessForm.ConvertSubPercent = 10 + lngRow * 70 / intJ
                                            End If
                                        Next

                                        ' This runs only when some field carried FDAnalysisUsed
                                        ' 4096. FDDisplayNo is used as a zero-based column index
                                        ' in this table.
                                        If intDisplayNo > 0 Then
                                            If dsImport.Tables(strTBName).Rows.Count > 0 Then
                                                ' Without a project base date (PIBenchmark) there is
                                                ' nothing for CalcZL to compare against, so this
                                                ' whole pass is skipped.
                                                If Not IsDBNull(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIBenchmark")) Then
                                                    dateBenchmark = CDate(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIBenchmark"))   '项目基期
                                                    For Each objRow In dsImport.Tables(strTBName).Rows
                                                        ' Rows deleted at the start of this branch are still
                                                        ' in the Rows collection. Reading their fields would
                                                        ' throw, so they are passed over.
                                                        If objRow.RowState <> DataRowState.Deleted Then
                                                            ' The source column is intDisplayNo and the target
                                                            ' is the column after it. For example, FDDisplayNo 5
                                                            ' reads column 5 and writes column 6.
                                                            If IsDBNull(objRow.Item(intDisplayNo + 1 - 1)) = False AndAlso Trim(CString(objRow.Item(intDisplayNo + 1 - 1), "")) <> "" Then  '价格项
                                                                If objRow.Item(intDisplayNo + 1 - 1).GetType Is GetType(Date) Then  '日期型，要进行转换
                                                                    ' Only a Date value is converted through CalcZL
                                                                    ' against the base date. A non-empty value of any
                                                                    ' other type leaves the target column as it is.
                                                                    objRow.Item(intDisplayNo + 1) = CalcZL(CDate(objRow.Item(intDisplayNo + 1 - 1)), dateBenchmark)
                                                                End If
                                                            Else
                                                                ' An empty or null source column clears the target
                                                                ' to an empty string.
                                                                objRow.Item(intDisplayNo + 1) = ""
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If

                                    ElseIf intI = 1 Then '纵置表格
                                        ' A DataView shows only current rows by default. It is
                                        ' sorted by COSRowNo, so rows are visited in sheet order,
                                        ' and no rows are added or removed in this branch.
                                        objDataView = New DataView(dsImport.Tables(strTBName))
                                        objDataView.Sort = "COSRowNo"
                                        lngMaxTableCol = dsImport.Tables(strTBName).Columns.Count
                                        frmProcessForm.ConvertTitle = String.Format("正在导入数据 ......" & vbNewLine & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTBName, lngCount, alsStr.Count, 1, objDataView.Count)
                                        frmProcessForm.ConvertSubPercent = 10
                                        For Each objRowView As DataRowView In objDataView
                                            ' Each existing row reads sheet row COSRowNo + 7, so
                                            ' COSRowNo 1 maps to row 8, matching where the
                                            ' horizontal layout starts. Rows with COSRowNo 0 or
                                            ' less are not touched, and sheet rows with no
                                            ' matching dataset row are ignored.
                                            If CInteger(objRowView.Row.Item("COSRowNo"), 0) > 0 Then
                                                lngRow = CInteger(objRowView.Row.Item("COSRowNo"), 0) + 7
                                                lngCol = 2
                                                ' Fields are matched by the GUIDs in row 1 and then
                                                ' by column name, in the same way as the insert path
                                                ' above.
                                                Do While Not arrXlSTable.GetValue(1, lngCol) Is Nothing
                                                    objRow = dsImport.Tables("FieldInf").Rows.Find(GetGUIDByStr(Trim(CString(arrXlSTable.GetValue(1, lngCol), ""))))
                                                    strFieldName = ""
                                                    If objRow Is Nothing = False Then

                                                        strFieldName = RTrim(CString(objRow.Item("FDName"), ""))

                                                        For Each objColumn In dsImport.Tables(strTBName).Columns
                                                            If RTrim(objColumn.ColumnName) = strFieldName Then
                                                                objColumn = dsImport.Tables(strTBName).Columns(strFieldName)
                                                                Exit For

                                                            End If
                                                            objColumn = Nothing
                                                        Next
                                                        If objColumn Is Nothing = False Then
                                                            If arrXlSTable.GetValue(lngRow, lngCol) Is Nothing = False Then
                                                                If objColumn.DataType.Name = "DateTime" Then
                                                                    Try
                                                                        objRowView.Row.Item(strFieldName) = CDate(arrXlSTable.GetValue(lngRow, lngCol))
                                                                    Catch exTmp As System.InvalidCastException
                                                                        ' Rethrowing here reaches the outer handler. One
                                                                        ' unreadable date therefore stops the whole import
                                                                        ' with -1, and rows already updated keep their new
                                                                        ' values.
                                                                        Throw New System.InvalidCastException
                                                                    End Try
                                                                ElseIf objColumn.DataType.Name = "Int16" OrElse objColumn.DataType.Name = "Int32" OrElse objColumn.DataType.Name = "Int64" OrElse objColumn.DataType.Name = "Integer" Then
                                                                    objRowView.Row.Item(strFieldName) = CInteger(arrXlSTable.GetValue(lngRow, lngCol), 0)
                                                                ElseIf objColumn.DataType.Name = "Double" Then
                                                                    objRowView.Row.Item(strFieldName) = CDouble((arrXlSTable.GetValue(lngRow, lngCol)), 0.0)
                                                                ElseIf objColumn.DataType.Name = "String" Then
                                                                    strTemp1 = RTrim(CString(arrXlSTable.GetValue(lngRow, lngCol), ""))
                                                                    If strTemp1.Length > CInteger(objRow.Item("FDTextLength"), 0) Then
                                                                        strTemp1 = strTemp1.Substring(0, CInteger(objRow.Item("FDTextLength"), 0))
                                                                    End If
                                                                    objRowView.Row.Item(strFieldName) = strTemp1
                                                                End If
                                                            Else
                                                                ' An empty cell clears the field to DBNull, so this
                                                                ' layout overwrites every matched field, blanks
                                                                ' included.
                                                                objRowView.Row.Item(strFieldName) = DBNull.Value
                                                            End If
                                                        Else
                                                        End If
                                                    Else
                                                    End If
                                                    lngCol += 1
                                                    objRow = Nothing
                                                Loop
                                            End If
                                            ' Progress uses COSRowNo as the position. For example,
                                            ' 50 rows and COSRowNo 20 give 10 + 20 * 70 / 50 = 38.
                                            If ((lngRow - 7) Mod 10) = 0 Then
                                                frmProcessForm.ConvertTitle = String.Format("正在导入数据 ......" & vbNewLine & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTBName, lngCount, alsStr.Count, lngRow - 7, objDataView.Count)
                                                frmProcessForm.ConvertSubPercent = 10 + (lngRow - 7) * 70 / objDataView.Count
                                            End If
                                        Next
                                        objDataView.Dispose()
                                        objDataView = Nothing
                                    End If
                                    ' Each table ends at a sub-progress of 100 before the next
                                    ' sheet is read.
                                    frmProcessForm.ConvertTitle = String.Format("正在完成导入 ......" & vbNewLine & "({1}/{2}) {0} ", strTBName, lngCount, alsStr.Count)
                                    frmProcessForm.ConvertSubPercent = 100

                                    ' The array for this sheet is dropped before the next sheet is
                                    ' loaded, so only one sheet's values are held at a time.
                                    arrXlSTable = Nothing

                                Else
                                End If
                            Else
                            End If

                            objRow = Nothing
                        Next
                    Else
                        ' A cancelled selection returns 1 with dsImport unchanged by this
                        ' function.
                        ImportExcelFile = 1
                        Exit Function
                    End If

                    ' The form is hidden here and is closed and disposed in Finally.
                    frmProcessForm.ConvertTitle = String.Format("导入完成" & vbNewLine & "'{0}'", strXlSFileName)
                    frmProcessForm.ConvertPercent = lngCount + 2
                    frmProcessForm.ConvertSubPercent = 100
                    frmProcessForm.Hide()   '隐藏进度条
                    ' 0 is returned even when no sheet matched a table in dsImport.
                    ImportExcelFile = 0
                Else
                    ImportExcelFile = 1
                End If
            Else
                ImportExcelFile = 1
            End If
        Catch exCom As System.Runtime.InteropServices.COMException
            MsgBox("在导入明细表文件时请不要试图打开任何Excel文件！", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "错误：")
            Return -1

        Catch ex As Exception
            ' Every other failure, including the exceptions thrown above on purpose, shows one
            ' general message and returns -1.
            MsgBox("明细表导入发生错误！", MsgBoxStyle.Critical, "明细表导入")
            Return -1
        Finally
            ' Finally runs on every exit path, so each object is checked for Nothing before it is
            ' disposed or released.
            If frmSelectTable Is Nothing = False Then frmSelectTable.Dispose()
            frmSelectTable = Nothing
            arrXlSTable = Nothing
            If alsStr Is Nothing = False Then alsStr.Clear()
            alsStr = Nothing
            If frmProcessForm Is Nothing = False Then
                frmProcessForm.Close()
                frmProcessForm.Dispose()
            End If
            frmProcessForm = Nothing

            ' The release order is sheet, then workbook, then application. Close(False) discards
            ' any changes to the file, and its errors are ignored so that the release still
            ' happens.
            If objXlsSheet Is Nothing = False Then NAR(objXlsSheet)
            If objXlsBook Is Nothing = False Then
                Try
                    objXlsBook.Close(False)
                Catch exTmp As Exception
                End Try
                NAR(objXlsBook)
            End If
            '释放工作表、关闭工作薄、注销Excel应用程序

            If objXlSApp Is Nothing = False Then
                Try
                    ' Errors from Quit are ignored so that the COM release and the process kill
                    ' below still run.
                    objXlSApp.Quit()
                Catch exTmp As Exception
                End Try
                NAR(objXlSApp)
            End If

            ' intXlSProcessID stays 0 when the function leaves before Excel is created, and in
            ' that case no process is killed.
            If intXlSProcessID <> 0 Then KillNewXLSProcById(intXlSProcessID)
            If Not arrXlSDSProc Is Nothing Then arrXlSDSProc = Nothing

            ' A forced collection right after the COM references are released lets the runtime
            ' free the remaining wrappers now.
            GC.Collect()
        End Try
    End Function

#End Region

#End Region


End Module
