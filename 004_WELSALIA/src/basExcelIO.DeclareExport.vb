' Writes one prepared Excel workbook into a declaration form. It opens an existing workbook and
' fills the cover sheet with project details. For each table name in the export list it adds a
' worksheet, built from the TableInf, FieldInf, RelationInf and RowInf tables of the passed
' DataSet, with hidden rows that identify the table and its fields. Every formula cell is also
' recorded in a hidden backup sheet before the workbook is protected and saved. A progress form
' and a private Excel instance live only for the call, and the Finally block closes the form,
' releases Excel and ends the Excel process it started.
Imports System.IO

Partial Module basExcelIO

    ''' <summary>
    ''' Returns 1 when strXlSFileName does not exist, 0 after the workbook is saved, and -1 on any
    ''' exception. The workbook is edited in place, so the file must already exist and hold the
    ''' cover sheet layout. dsExport must contain TableInf, FieldInf, RelationInf and RowInf. For
    ''' type-1 tables it must also contain a table named after each exported table.
    ''' </summary>
    Public Function ToExcelDeclare(ByVal strXlSFileName As String, ByRef dsExport As DataSet, ByVal cllExportTBList As ArrayList) As Integer

        ' Holds the Excel process IDs seen before this call creates its own Excel instance; it is
        ' filled before the instance exists.
        Dim aryListXLSProcessIDBak As ArrayList         'Process ID Collection
        Dim blnISFZWTBL As Boolean

        ' Collects one StructFormulaBak_Xls per formula cell across all sheets; it is written out
        ' to the hidden backup sheet once every table has been exported.
        Dim colFormulasBak1 As Collection
        Dim timeStart As DateTime
        Dim timeNext As DateTime
        Dim timeStep As DateTime

        Dim drCurr As DataRow()
        Dim rowRowCurr As DataRow
        Dim rowCurr As DataRowView
        Dim rowRelaCurr As DataRowView
        Dim dvFieldInf As DataView
        Dim dvRelationInf As DataView
        Dim frmProcess As frmConvertProcess

        Dim intRow As Integer
        Dim intCol As Integer
        Dim intColNums As Integer
        Dim intRowNums As Integer
        Dim intColWidth As Integer
        Dim intXlsProcessID As Integer
        Dim gdTBUID As Guid
        Dim intTBType As Integer
        Dim intTBPreDefWXHkm As Integer
        Dim intTotalWidth As Integer
        Dim intSerialNo As Integer
        Dim intNumInformationX As Integer
        Dim intSheetRows As Integer
        Dim intWidthIndex As Integer
        Dim intItem As Integer
        ' intLengths and intLowerBounds size the 1-based two-dimensional array that is assigned to
        ' the backup sheet range in a single write.
        Dim intLengths() As Integer
        Dim intLowerBounds() As Integer
        Dim structFormulaBak As StructFormulaBak_Xls

        Dim xlApp As Excel.Application = Nothing
        Dim xlBook As Excel.Workbook = Nothing
        Dim xlSheet As Excel.Worksheet = Nothing

        Dim lngTimerStartT As Long
        Dim lngTimerEndDeclareT As Long
        Dim intSheetSums As Integer
        Dim aryHZBContent As Array
        Dim strTBUIDandName As String
        Dim strTBName As String
        Dim strTBDescribe As String
        Dim strFDDisplayWidth As String
        Dim strHZB As String
        Dim strFDFormula As String
        ' Number of data rows drawn on a page-style (type 2) sheet; it is also stored on the cover
        ' sheet.
        Dim intPageRows As Integer

        '********* 开始转换 Excel Process *********
        frmProcess = New frmConvertProcess(cllExportTBList.Count + 2)
        ' The progress form is sized to the table count plus 2: one step per table, one for saving
        ' and one for finishing.
        frmProcess.ConvertTitle = "正在初始化 ......"
        frmProcess.Show()
        frmProcess.Refresh()

        Try
            Call MyDebugTime(0, timeStart, timeNext, timeStep, "Start ToExcelDeclare")
            '------------------------------------------------------------------------------------
            If Not File.Exists(strXlSFileName) Then
                ' A missing file is reported with its own return code (1), separate from the -1
                ' returned for exceptions, and no Excel instance is started.
                Return 1
            End If

            lngTimerStartT = Now.TimeOfDay.Ticks

            colFormulasBak1 = New Collection
            aryListXLSProcessIDBak = New ArrayList
            ' The snapshot is taken before New Excel.Application so that GetNewXLSProcessID can
            ' find the process this call started; that ID is later passed to KillNewXLSProcById in
            ' Finally.
            Call GetXLSProcInSystem(aryListXLSProcessIDBak)
            xlApp = New Excel.Application
            ' Alerts, user control, visibility and screen updating are all switched off, so the
            ' instance runs hidden and does not stop on dialogs while cells are written one by
            ' one.
            xlApp.DisplayAlerts = False
            xlApp.UserControl = False
            xlApp.Visible = False
            xlApp.ScreenUpdating = False

            intXlsProcessID = GetNewXLSProcessID(aryListXLSProcessIDBak)        'Get new XLS Process ID
            Call MyDebugTime(1, timeStart, timeNext, timeStep, "Create Excel File")
            '------------------------------------------------------------------------------------
            xlApp.StandardFontSize = 10
            Call MyDebugTime(1, timeStart, timeNext, timeStep, "Default font set")
            '------------------------------------------------------------------------------------
            xlBook = xlApp.Workbooks.Open(strXlSFileName)
            xlBook.UpdateRemoteReferences = False
            xlBook.SaveLinkValues = False
            xlBook.KeepChangeHistory = False
            Call MyDebugTime(1, timeStart, timeNext, timeStep, "Open Book")
            '------------------------------------------------------------------------------------
            Call MyDebugTime(1, timeStart, timeNext, timeStep, "Unprotect")
            '------------------------------------------------------------------------------------
            intPageRows = G_RegInfo.intSysPageRange
            ' Any configured page size outside 20..40 falls back to 20; for example 15 becomes 20,
            ' while 30 is kept.
            If intPageRows < 20 Or intPageRows > 40 Then
                intPageRows = 20
            End If
            ' The cover sheet is unprotected, filled with project fields from the first row of
            ' INF_ProjectInf plus the page-row count in cell (1,2), and then protected again. Null
            ' fields are written as empty strings.
            xlSheet = xlBook.Worksheets.Item(XLS_COVER_NAME)
            If Not xlSheet Is Nothing Then
                With xlSheet
                    .Unprotect()
                    '******* 写 Cover.  *******
                    .Range(ChangCell(XLS_COVER_HIDEROW0, XLS_COVER_RPTTYPECOL)).Value = XLS_COVER_INFO_DENOTE_SBB
                    .Range(ChangCell(1, 2)).Value = intPageRows
                    .Range(ChangCell(XLS_COVER_TITLEROW, XLS_COVER_TTTLECOL)).Value = "资产评估1.54 申报表"
                    .Range(ChangCell(XLS_COVER_PRJNAMEROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectName"), ""))
                    .Range(ChangCell(XLS_COVER_PRJCLIENTROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIClient"), ""))
                    .Range(ChangCell(XLS_COVER_PRJASSETFIRMROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIAssetFirm"), ""))
                    .Range(ChangCell(XLS_COVER_PRJBENCHMARKMROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIBenchmark"), ""))
                    .Range(ChangCell(XLS_COVER_PRJINSTITUTIONROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution"), ""))
                    .Protect()
                End With
            End If
            Call MyDebugTime(1, timeStart, timeNext, timeStep, "写excel工作表 封面 项目信息")
            '------------------------------------------------------------------------------------
            Call MyDebugTime(-1, timeStart, timeNext, timeStep, "开始转换 !!!")
            '----------------------------------------------------------------  循环 单表导出
            For intSheetSums = 0 To cllExportTBList.Count - 1
                '明细表 计算
                strTBUIDandName = ""
                ' Single quotes in the table name are doubled so the DataTable.Select filter stays
                ' valid; for example O'K becomes TBUName='O''K'.
                strTBUIDandName = "TBUName='" & Replace(RTrim(CString(cllExportTBList(intSheetSums), "")), "'", "''") & "'"
                drCurr = dsExport.Tables("TableInf").Select(strTBUIDandName)
                ' The table's attributes are read only when the name matches exactly one TableInf
                ' row.
                If drCurr.Length = 1 Then
                    strTBName = RTrim(CString(drCurr(0)("TBUName"), ""))
                    strTBDescribe = Trim(CString(drCurr(0)("TBDescribe"), ""))
                    gdTBUID = CType(drCurr(0)("TBUID"), Guid)
                    intTBType = CInteger(drCurr(0)("TBType"), 0)
                    intTBPreDefWXHkm = CInteger(drCurr(0)("TBPreDefineWXHkm"), 0)
                    ' A table counts as top level when TBLevel is 0 and it has no upper-level UID;
                    ' only such tables take the strMoneyTypeW unit text in row 6.
                    If CInteger(drCurr(0)("TBLevel"), 0) = 0 AndAlso IsDBNull(drCurr(0)("TBUIDUpLevel")) Then
                        blnISFZWTBL = True
                    Else
                        blnISFZWTBL = False
                    End If
                End If
                Erase drCurr
                frmProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 数据准备", strTBName, intSheetSums + 1, cllExportTBList.Count)
                frmProcess.ConvertPercent = intSheetSums + 1
                '--------------------生成DataView
                dvFieldInf = New DataView(dsExport.Tables("FieldInf"))
                ' Only fields marked FDForDeclare = 1 are taken, in display order. Column 1 is
                ' reserved for the serial number, so the column count is the field count plus one.
                dvFieldInf.RowFilter = "TBUID='" & gdTBUID.ToString & "' AND FDForDeclare=" & 1
                dvFieldInf.Sort = "FDDisplayNo"
                intColNums = dvFieldInf.Count + 1
                ' For tables of type below 2, the filter is widened to every field of the table up
                ' to the highest declared display number. Undeclared fields in that span still get
                ' a column but are hidden in the header loop. For example, declared display
                ' numbers 1, 2 and 4 give fields 1–4, with column 4 (field 3) hidden and
                ' intColNums = 5.
                If intTBType < 2 Then
                    dvFieldInf.Sort = "FDDisplayNo DESC"
                    If dvFieldInf.Count > 0 Then
                        dvFieldInf.RowFilter = "TBUID='" & gdTBUID.ToString & "' AND FDDisplayNo<=" & CInteger(dvFieldInf(0).Row("FDDisplayNo"), 0)
                        dvFieldInf.Sort = "FDDisplayNo"
                        intColNums = dvFieldInf.Count + 1
                    End If
                End If

                lngTimerEndDeclareT = Now.TimeOfDay.Ticks
                Call MyDebugTime(1, timeStart, timeNext, timeStep, "添加明细表,开始 ---(" & strTBName & ")")

                ' Adding after the current last sheet keeps the exported sheets in list order,
                ' behind the cover and any sheets already in the file.
                xlSheet = xlBook.Worksheets.Add(, xlBook.Worksheets.Item(xlBook.Worksheets.Count))
                Call MyDebugTime(1, timeStart, timeNext, timeStep, "添加 Sheet")
                frmProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 格式设置", strTBName, intSheetSums + 1, cllExportTBList.Count)
                frmProcess.ConvertSubPercent = 5
                '******* 添加Sheet并移在最后一个 *******
                With xlSheet
                    .Name = strTBName
                    ' Column 1 is centred for the serial numbers. On type-2 sheets every used
                    ' column starts unlocked, and selected header rows are locked again later.
                    For intCol = 1 To intColNums
                        If intCol = 1 Then
                            .Columns(intCol).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        End If
                        If intTBType = 2 Then
                            .Columns(intCol).Locked = False
                        End If
                    Next
                    ' The column just after the last used one is shrunk to a thin spacer. All
                    ' columns from the one after it up to column 256 are hidden; with intColNums =
                    ' 7, column 8 is the spacer and columns 9 through 256 are hidden.
                    .Columns(intColNums + 1).ColumnWidth = 0.15

                    .Columns(GetExcelColDispChar(intColNums + 2) & ":" & GetExcelColDispChar(256)).Hidden = True
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "Excel 列Style设置)")
                    '******* 输出 原始信息行1-2 列 1-XX *******
                    .Range(ChangCell(1, 1)).Value = gdTBUID.ToString
                    .Range(ChangCell(1, 256)).Value = intColNums
                    .Range(ChangCell(2, 256)).Value = intTBType
                    .Range(ChangCell(2, 1)).Value = GetGuidString(CType(G_DataSet.Tables("TemplateInf").Rows(0)("TEUID"), Guid))
                    .Rows(1 & ":" & 2).Hidden = True
                    .Range(ChangCell(1, 1), ChangCell(2, intColNums)).Locked = True
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "隐藏信息 1-2行")
                    '******* 表头标题 *******
                    intRow = 3
                    intCol = 1
                    ' The table description becomes an 18-point bold title merged across all used
                    ' columns of row 3.
                    With .Range(ChangCell(intRow, intCol))
                        .Value = strTBDescribe
                        .Font.Size = 18
                        .Font.Bold = True
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    End With
                    .Range(ChangCell(intRow, intCol), ChangCell(intRow, intColNums)).Merge()
                    .Rows(intRow).RowHeight = 30
                    ' The flag column marks rows 3–7 as non-data rows, so anything that reads them
                    ' can tell headers from table rows.
                    .Range(ChangCell(intRow, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "表头标题")
                    '******* 表名称 *******
                    intRow = 4
                    intCol = intColNums
                    With .Range(ChangCell(intRow, intCol))
                        .Value = strTBName
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With
                    .Range(ChangCell(intRow, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA
                    '******* 页数 *******
                    intRow = 5
                    intCol = intColNums
                    With .Range(ChangCell(intRow, intCol))
                        .Value = "第 页"
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With
                    .Range(ChangCell(intRow, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA
                    '******* 金额单位 *******
                    intRow = 6
                    intCol = intColNums
                    With .Range(ChangCell(intRow, intCol))
                        ' Row 6 holds the money unit at the right edge and the seal caption at
                        ' column 1. Because the two share a row, the row flag is written once
                        ' after both.
                        If blnISFZWTBL Then
                            .Value = "金额单位:" & G_RegInfo.strMoneyTypeW
                        Else
                            .Value = "金额单位:" & G_RegInfo.strMoneyType
                        End If
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End With
                    '******* 公章 *******
                    intRow = 6
                    intCol = 1
                    With .Range(ChangCell(intRow, intCol))
                        .Value = "资产占有单位（公章）"
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    End With
                    .Range(ChangCell(intRow, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "表名称 页数 金额单位 公章")
                    frmProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 表头转换", strTBName, intSheetSums + 1, cllExportTBList.Count)
                    frmProcess.ConvertSubPercent = 10
                    intRow = 7
                    intCol = 1
                    .Range(ChangCell(intRow, intCol)).Value = "序号"
                    intCol = 2
                    intTotalWidth = 0
                    '-----------------------开始填每列-----循环开始----------------
                    .Range(ChangCell(intRow, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA
                    ' Field columns start at 2. intCol advances for every field in the view,
                    ' hidden ones included, so column positions follow the display order.
                    For Each rowCurr In dvFieldInf
                        If CInteger(rowCurr.Row("FDForDeclare"), 0) = 1 Then
                            .Range(ChangCell(intRow, intCol)).Value = Trim(CStr(rowCurr.Row("FDName")))
                            .Range(ChangCell(1, intCol)).Value = GetGuidString(CType(rowCurr.Row("FDUID"), Guid))

                            ' The row-2 marker is 2 for every field of a type 0/1 table. On other
                            ' types it is 1 for subtotal fields and 0 otherwise.
                            If intTBType < 2 Then
                                .Range(ChangCell(2, intCol)).Value = 2
                            Else
                                If CInteger(rowCurr.Row("FDForSubTotal"), 0) = 1 Then
                                    .Range(ChangCell(2, intCol)).Value = 1
                                Else
                                    .Range(ChangCell(2, intCol)).Value = 0
                                End If
                            End If

                            ' Fields with type code 5 get a two-decimal thousands number format,
                            ' and their column numbers are appended to strHZB as "n!". All other
                            ' columns are formatted as text, so codes keep their leading zeros.
                            If CInteger(rowCurr.Row("FDType"), 0) = 5 Then
                                strHZB = strHZB & intCol & "!"
                                .Columns(intCol).NumberFormat = "#,##0.00"
                            Else
                                .Columns(intCol).NumberFormatLocal = "@"
                            End If

                            ' Display widths are kept only for declared fields, as a "!"-separated
                            ' list in the same order as the visible columns. The width pass pairs
                            ' the two by position.
                            strFDDisplayWidth = strFDDisplayWidth & CInteger(rowCurr.Row("FDDisplayWidth"), 0) & "!"
                            intTotalWidth = intTotalWidth + CInteger(rowCurr.Row("FDDisplayWidth"), 0)
                        Else
                            .Columns(intCol).Hidden = True
                        End If
                        intCol = intCol + 1
                    Next
                    rowCurr = Nothing
                    '-----------------------开始填每列-----循环 结束----------------
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "格式字段 表头")
                    '***************************************
                    With .Range(ChangCell(intRow, 1), ChangCell(intRow, intColNums))
                        .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .WrapText = True
                    End With
                    .Rows(intRow).RowHeight = ROWHEIGHT_COLHEAD
                    .Columns(1).ColumnWidth = 5
                    ' On type-2 sheets, rows 3 through 7 (title, name, page, unit/seal and column
                    ' header rows) are locked again after the whole columns were unlocked.
                    If intTBType = 2 Then
                        intRow = 3
                        intCol = 1
                        .Range(ChangCell(intRow, intCol), ChangCell(intRow + 4, intColNums)).Locked = True
                    End If
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "表头字段 行格式设置")
                    ' For type-1 sheets, data rows 8 through row-count + 7 are unlocked from
                    ' column 3 to the last column. Columns 1–2 stay locked; for example, 12 source
                    ' rows unlock C8 through the last column of row 19.
                    If intTBType = 1 Then
                        intRowNums = dsExport.Tables(strTBName).Rows.Count()    '行数
                        intRow = 8
                        intCol = 3
                        .Range(ChangCell(intRow, intCol), ChangCell(intRowNums + 7, intColNums)).Locked = False
                    End If

                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "明细表 数据导出，赋值给单元格 明细表 数据导出")

                    frmProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 数据转换 ", strTBName, intSheetSums + 1, cllExportTBList.Count)

                    intRow = 8
                    intCol = 2
                    ' Cell contents come from RelationInf, filtered by table and field, with
                    ' intCol kept in step with the header loop. intNumInformationX tracks the
                    ' highest row number written.
                    If intTBType <= 2 Then
                        intSheetRows = 0
                        intNumInformationX = 0
                        For Each rowCurr In dvFieldInf
                            If CInteger(rowCurr.Row("FDForDeclare"), 0) = 1 Then
                                dvRelationInf = New DataView(dsExport.Tables("RelationInf"))
                                dvRelationInf.RowFilter = "TBUID='" & gdTBUID.ToString & "' AND FDUID='" & GetGuidString(CType(rowCurr.Row("FDUID"), Guid)) & "'"
                                '-------------第一步开始遍历所有的公式和格式信息，放到集合----colFormulasBak1 中-------FormulasStruct type-----
                                For Each rowRelaCurr In dvRelationInf
                                    ' A relation value that does not start with "=" is treated as
                                    ' a constant; one that does is treated as a formula.
                                    If Mid(Trim(CStr(rowRelaCurr("REFormula"))), 1, 1) <> "=" Then
                                        ' Constants are written on type 0/1 sheets and, for type
                                        ' 2, only when TBPreDefineWXHkm is 1.
                                        If intTBType <> 2 OrElse intTBPreDefWXHkm = 1 Then
                                            rowRowCurr = dsExport.Tables("RowInf").Rows.Find(rowRelaCurr("ROUID"))
                                            If Not rowRowCurr Is Nothing Then
                                                ' Sheet row = 7 + RORowNo, so RORowNo 1 lands on row
                                                ' 8, just below the column headers. Column 1 of that
                                                ' row receives the row number, and the constant cell
                                                ' itself is locked.
                                                .Range(ChangCell(7 + CInteger(rowRowCurr("RORowNo"), 0), 1)).Value = CInteger(rowRowCurr("RORowNo"), 0)
                                                intNumInformationX = IIf(intNumInformationX > CInteger(rowRowCurr("RORowNo"), 0), intNumInformationX, CInteger(rowRowCurr("RORowNo"), 0))
                                                .Range(ChangCell(7 + CInteger(rowRowCurr("RORowNo"), 0), intCol)).Value = Trim(CString(rowRelaCurr.Row("REFormula"), ""))
                                                .Range(ChangCell(7 + CInteger(rowRowCurr("RORowNo"), 0), intCol)).Locked = True
                                                ' On type-0 sheets, a row marked RORowEditable = 1
                                                ' is unlocked from the current field column to the
                                                ' last column. Later constants in the same row are
                                                ' locked again as they are written.
                                                If intTBType = 0 Then
                                                    If CInteger(rowRowCurr("RORowEditable"), 0) = 1 Then
                                                        .Range(ChangCell(7 + CInteger(rowRowCurr("RORowNo"), 0), intCol), ChangCell(7 + CInteger(rowRowCurr("RORowNo"), 0), intColNums)).Locked = False
                                                    End If
                                                End If
                                            End If
                                            rowRowCurr = Nothing
                                        End If
                                    Else
                                        '有公式
                                        If intTBType < 2 Then
                                            ' Formulas are handled only on type 0/1 sheets. The
                                            ' text, after ChangeFormulaToShow is given it together
                                            ' with the table UID, is what gets written.
                                            strFDFormula = Trim(CString(rowRelaCurr.Row("REFormula"), ""))
                                            Call ChangeFormulaToShow(strFDFormula, gdTBUID.ToString)
                                            rowRowCurr = dsExport.Tables("RowInf").Rows.Find(rowRelaCurr("ROUID"))
                                            If Not rowRowCurr Is Nothing Then
                                                ' The leading "|" keeps Excel from evaluating the
                                                ' text as a formula, so the cell stores it as a
                                                ' string. The same prefixed text goes into the
                                                ' backup record.
                                                .Range(ChangCell(7 + CInteger(rowRowCurr("RORowNo"), 0), intCol)).Value = "|" & strFDFormula
                                                If intTBType = 1 Then
                                                    .Range(ChangCell(7 + CInteger(rowRowCurr("RORowNo"), 0), intCol)).Locked = True
                                                End If
                                                ' intSerialNo is not reset between sheets, so serial
                                                ' numbers run across the whole workbook. Each record
                                                ' stores the sheet name, the row (RORowNo + 7), the
                                                ' column and the text.
                                                intSerialNo = intSerialNo + 1
                                                structFormulaBak.intSerialNo = intSerialNo
                                                structFormulaBak.strSheetName = strTBName
                                                structFormulaBak.intSheetRowPos = CInteger(rowRowCurr("RORowNo"), 0) + 7
                                                structFormulaBak.intSheetColPos = intCol
                                                structFormulaBak.strFormulaText = "|" & strFDFormula
                                                colFormulasBak1.Add(structFormulaBak)
                                            End If
                                            rowRowCurr = Nothing
                                        End If
                                    End If
                                Next
                                '-------------第一步结束遍历所有的公式和格式信息，放到集合----colFormulasBak1-------
                                dvRelationInf.Dispose()
                                dvRelationInf = Nothing
                            End If
                            intCol = intCol + 1
                        Next
                        If intTBType < 2 Then
                            '*** 写行信息 ***
                            .Range(ChangCell(2, 3)).Value = intNumInformationX
                        End If
                    End If
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "写常量/公式")
                    frmProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 公式导出", strTBName, intSheetSums + 1, cllExportTBList.Count)
                    frmProcess.ConvertSubPercent = 85
                    intWidthIndex = 0
                    ' Visible field columns share a total width of 105, in proportion to their
                    ' display widths. For example, widths 10, 20 and 30 (total 60) become 17.5, 35
                    ' and 52.5. Hidden columns are skipped without consuming a width entry.
                    For intCol = 2 To intColNums
                        If .Columns(intCol).Hidden = False Then
                            intColWidth = CInteger(strFDDisplayWidth.Split("!"c)(intWidthIndex), 0)
                            .Columns(intCol).ColumnWidth = intColWidth / intTotalWidth * 105
                            intWidthIndex = intWidthIndex + 1
                        End If
                    Next
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "最终 sheet格式设置:列宽设定")
                    intSheetRows = 0
                    ' Type-2 sheets draw a fixed page of intPageRows data rows, for example 20 + 7
                    ' = 27. Other types use UsedRange's row count, which is the last used row
                    ' because row 1 always holds the table GUID.
                    If intTBType = 2 Then
                        intSheetRows = intPageRows + 7
                    Else
                        intSheetRows = .UsedRange.Rows.Count
                    End If
                    intRow = 7
                    intCol = 1
                    ' Borders are drawn from the header row 7 down to that last row, across all
                    ' used columns. Inside borders are set only when the range has more than one
                    ' row or column, since a single row or column has no inside edge.
                    With .Range(ChangCell(intRow, intCol), ChangCell(intSheetRows, intColNums))
                        .Borders.Weight = Excel.XlBorderWeight.xlThin
                        .Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                        If intSheetRows > intRow Then
                            .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                        End If
                        If intColNums > intCol Then
                            .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                        End If
                    End With
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "画预定义 表格线")
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "Page 设置")
                    frmProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 结束转换", strTBName, intSheetSums + 1, cllExportTBList.Count)
                    frmProcess.ConvertSubPercent = 100
                    ' Protection makes the locked/unlocked choices above take effect for anyone
                    ' editing the saved sheet.
                    .Protect()
                    Call MyDebugTime(1, timeStart, timeNext, timeStep, "工作表保护 End")
                End With
                Call MyDebugTime(-1, timeStart, timeNext, timeStep, "添加申报表,结束 ---(" & strTBName & ")")
                ' Both lists are cleared before the next table so its widths and column numbers
                ' start empty; otherwise the width indexes would point into the previous sheet's
                ' list.
                strFDDisplayWidth = ""
                strHZB = ""
                dvFieldInf.Dispose()
                dvFieldInf = Nothing
            Next
            frmProcess.ConvertTitle = "正在转换公式表 ......"
            Call MyDebugTime(1, timeStart, timeNext, timeStep, "***写公式备份表数据")
            ' The backup sheet is only created when at least one formula was recorded, and it is
            ' added after the last exported sheet.
            If colFormulasBak1.Count > 0 Then
                xlSheet = xlBook.Worksheets.Add(, xlBook.Worksheets.Item(xlBook.Worksheets.Count))
                With xlSheet
                    ' Excel expects a range value assigned from an array to have 1-based bounds.
                    ' The array is created with rows 1..count and columns 1..5, and the whole
                    ' range is filled in one COM call instead of cell by cell.
                    intLengths = New Integer() {colFormulasBak1.Count, 5}
                    intLowerBounds = New Integer() {1, 1}
                    aryHZBContent = Nothing
                    aryHZBContent = Array.CreateInstance(GetType(Object), intLengths, intLowerBounds)
                    .Name = FORMULABAK_SHEET_NAME
                    intRow = 1
                    ' The collection is read backwards, so the last recorded formula lands in row
                    ' 1. For example, serials 1, 2 and 3 fill rows 1–3 as 3, 2, 1, and column 1
                    ' still keeps each serial for matching.
                    For intItem = colFormulasBak1.Count To 1 Step -1
                        aryHZBContent.SetValue(CType(colFormulasBak1(intItem), StructFormulaBak_Xls).intSerialNo, intRow, 1)
                        aryHZBContent.SetValue(CType(colFormulasBak1(intItem), StructFormulaBak_Xls).strSheetName, intRow, 2)
                        aryHZBContent.SetValue(CType(colFormulasBak1(intItem), StructFormulaBak_Xls).intSheetRowPos, intRow, 3)
                        aryHZBContent.SetValue(CType(colFormulasBak1(intItem), StructFormulaBak_Xls).intSheetColPos, intRow, 4)
                        aryHZBContent.SetValue(CType(colFormulasBak1(intItem), StructFormulaBak_Xls).strFormulaText, intRow, 5)
                        intRow = intRow + 1
                    Next
                    .Range(ChangCell(1, 1) & ":" & ChangCell(colFormulasBak1.Count, 5)).Value = aryHZBContent
                    .Range(ChangCell(1, 5), ChangCell(intRow, 5)).Locked = True
                    ' The backup sheet is hidden and protected so the stored formula texts are not
                    ' edited by hand.
                    .Visible = Excel.XlSheetVisibility.xlSheetHidden
                    .Protect()
                End With
                If Not aryHZBContent Is Nothing Then
                    aryHZBContent = Nothing
                End If
            End If
            ' The second argument protects the workbook structure, so sheets cannot be added,
            ' removed or renamed in the saved file.
            xlBook.Protect(, True)
            Call MyDebugTime(-1, timeStart, timeNext, timeStep, "***写公式备份表数据结束")
            frmProcess.ConvertTitle = String.Format("正在保存 Excel 文件 ......" & vbCrLf & "'{0}'", strXlSFileName)
            frmProcess.ConvertPercent = cllExportTBList.Count + 1
            ' Save writes back to the file that was opened; a failure here ends up in one of the
            ' Catch blocks and returns -1.
            xlBook.Save()
            Call MyDebugTime(-2, timeStart, timeNext, timeStep, "End ToExcelFile")
            frmProcess.ConvertTitle = String.Format("正在完成变换" & vbCrLf & "'{0}'", strXlSFileName)
            frmProcess.ConvertPercent = cllExportTBList.Count + 2
            frmProcess.Hide()
            Return 0
        Catch exCom As System.Runtime.InteropServices.COMException
            ' Every COM error gets the same message, which asks the user not to open any Excel
            ' file while the export runs.
            MsgBox("在导出申报表文件时请不要试图打开任何Excel文件！", MsgBoxStyle.Critical, "错误：")
            Return -1
        Catch ex As Exception
            Return -1
        Finally
            ' Cleanup runs on every path, including the early return for a missing file: the form
            ' is closed, and the COM objects are released sheet, then book, then application.
            If Not frmProcess Is Nothing Then
                frmProcess.Close()
                frmProcess.Dispose()
                frmProcess = Nothing
            End If
            If Not colFormulasBak1 Is Nothing Then
                colFormulasBak1 = Nothing
            End If
            If Not xlSheet Is Nothing Then
                NAR(xlSheet)
            End If
            If Not xlBook Is Nothing Then
                Try
                    ' Close and Quit are each wrapped in their own Try so a failure in one does
                    ' not skip the releases and the process kill that follow.
                    xlBook.Close(False)
                Catch ex As Exception
                End Try
                NAR(xlBook)
            End If
            If Not xlApp Is Nothing Then
                Try
                    xlApp.Quit()
                Catch ex As Exception
                End Try
                NAR(xlApp)
            End If
            ' A zero ID means no process was identified (or creation never happened), so nothing
            ' is killed.
            If intXlsProcessID <> 0 Then
                KillNewXLSProcById(intXlsProcessID)
            End If
            If Not aryListXLSProcessIDBak Is Nothing Then
                aryListXLSProcessIDBak = Nothing
            End If
            ' Forcing a collection lets the released COM wrappers be finalized now instead of at
            ' some later collection.
            GC.Collect()
        End Try

    End Function
End Module
