' Exports selected income-method tables into an existing Excel workbook. It runs Excel hidden
' through COM, fills the cover sheet with project details, then adds one protected worksheet for
' each table name in the list. Each worksheet holds hidden metadata, title and header rows, and
' the data rows, which are written in one bulk array assignment. Type 3 tables also get formulas:
' those stored in Receipts_RelationInf and those chosen by each row's RWSpecialRow code, such as
' discount factors and totals. Progress goes to a frmConvertProcess window throughout. The Finally
' block closes Excel and kills the process this call started, whether the export succeeded or
' failed.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Module basExcelIO

#Region "EXCEL EXPORT  金额计算表"


    ''' <summary>
    ''' Requires strXlSFileName to name a workbook that already exists and contains the cover sheet;
    ''' it is filled in and saved in place, never created. The progress form is created before the
    ''' Try so that Finally can always close it.
    ''' </summary>
    Function ToExcelFile_Income(ByVal strXlSFileName As String, ByVal cllExportTBList As ArrayList) As Integer
        '*********************
        '函数名称：Public Function ToExcelFile_Income(ByVal strXlSFileName As String, ByVal cllExportTBList As ArrayList) As Integer
        '参变说明：strXlSFileName       指定Excel文件名
        '参变说明：cllExportTBList      导出的表单名称
        '返 回 值：0导出成功,1文件不存在,-1发生异常

        Const XLSHEADSPACE As Integer = 2   '增加 表头 (明细表名称,单位,空白)
        ' Progress is refreshed when the count of rows written so far is a multiple of this value,
        ' so a 35-row table updates after rows 10, 20 and 30.
        Const XLSROWSPACE As Integer = 10   '刷新进度的行间隔

        '行序号列号转为字母
        Dim strLetter As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        '0 调试时间
        Dim timeNext As DateTime, timeStart As DateTime, timeStep As DateTime

        Dim drReceipts_Inf() As DataRow, drReceipts_Inf1 As DataRow
        Dim drReceipts_RowInf() As DataRow, drReceipts_RowInf1 As DataRow
        Dim lngStart As Int64
        Dim lngEnd As Int64
        Dim dcTemp As DataColumn

        Dim drTemp As DataRow

        Dim frmCP As frmConvertProcess
        Dim intPos As Integer, intSysPercent As Integer
        ' Set to the sheet row of the RWSpecialRow 2 (discount factor) row and used as the end of
        ' the final 以后年度 fill loop.
        Dim intIncomeBeginPos As Integer '收益年开始 行号
        Dim intXLSMonthCol As Integer '第一个月所在的 xls列号

        Dim intColUBound As Integer '列上标
        Dim intXSLTitleRow As Integer 'excel 标题所在的 行号
        Dim intXSLOverIncomeRowProp As Integer '超额收益的行号属性
        Dim strShowFormula As String '公式
        Dim arrFormulaArr As ArrayList '所有行的公式集合


        ' Sheet column of the 第1年 header, found while headers are written. Every first-year-based
        ' formula below starts from this column.
        Dim intXLSYear As Integer   '第一个月所在的 xls列号 预测期 合计
        ' Sheet column of the 以后年度 header, or 0 when no such column exists. The "> 0" checks below
        ' switch the discount-factor and copy-left logic on this value.
        Dim intXLSMonth As Integer   '第一个月所在的 xls列号--月
        Dim intXSLEndRow As Integer
        Dim intYearForcast As Integer 'cs_ForecastYearCount 预测期年度

        Dim intXLSSpyROERow As Integer '谁被合并过了

        Dim X As Integer, H As Integer, i As Integer, j As Integer

        ' Dimension and lower-bound arrays for Array.CreateInstance, so the data array is 1-based.
        ' Element (r, c) then maps straight to sheet row 7 + r, column c.
        Dim arrDIM() As Integer
        Dim arrLBound() As Integer
        Dim arrData As Array = Nothing

        Dim RSFormula As String
        Dim drRsRelation As DataRowView
        Dim drcRsRelation As DataView

        Dim dr As Data.DataRow

        Dim strTableName As String, RSTableName As String
        Dim RSUid As Guid
        ' Table layout code from Receipts_Inf.RSType; only 1 and 3 receive layout-specific
        ' handling below.
        Dim RSStruct As Integer

        Dim aryXLSProc As ArrayList
        Dim intXLSProcID As Integer                     '导出明细表线程序号 XLS
        ' These start as Nothing so Finally can tell which COM objects were actually obtained
        ' before a failure.
        Dim xlsapp As Excel.Application = Nothing
        Dim BookXls As Excel.Workbook = Nothing
        Dim SheetXls As Excel.Worksheet = Nothing

        ' 0 means no 以后年度 column has been seen yet.
        intXLSMonth = 0

        Dim strRoWFormula As String
        Dim enumRSStruct As basStructDefine.StructIncomeGDH
        ' First holds the number of data rows. From the formula stage onward it is reused as the
        ' last sheet row for formula conversion and borders.
        Dim RowNums As Integer

        ' The range is tables + 2, and the extra steps are saving and finishing. With 3 tables the
        ' bar reads 1 to 3 per table, then 4 while saving and 5 at the end.
        frmCP = New frmConvertProcess(cllExportTBList.Count + XLSHEADSPACE)
        frmCP.ConvertTitle = "正在初始化 ......"
        frmCP.Show()
        frmCP.Refresh()

        Try

            MyDebugTime(0, timeStart, timeNext, timeStep, "开始")

            ' A missing file returns 1 before Excel is started; Finally still closes the progress
            ' form.
            If File.Exists(strXlSFileName) Then

                lngStart = Now.TimeOfDay.Ticks

                '同时打开多个excel文件时避免将原excel进程误杀
                aryXLSProc = New ArrayList
                ' The process list is filled before Excel is started and handed to
                ' GetNewXLSProcessID afterwards. The id it returns is what KillNewXLSProcById
                ' receives in Finally.
                Call GetXLSProcInSystem(aryXLSProc)

                xlsapp = New Excel.ApplicationClass()

                ' No alerts, no user control, hidden and no screen updating, so Save and other
                ' calls run without dialogs and many cell writes run faster.
                xlsapp.DisplayAlerts = False
                xlsapp.UserControl = False
                xlsapp.Visible = False
                xlsapp.ScreenUpdating = False

                '获取新开进程号
                intXLSProcID = GetNewXLSProcessID(aryXLSProc)

                If xlsapp Is Nothing Then
                End If

                BookXls = xlsapp.Workbooks.Open(strXlSFileName)

                ' Values outside 20 to 40 fall back to 20, so 15 becomes 20 and 30 stays 30. The
                ' result is written into cover cell B1 and passed to every formula conversion.
                intSysPercent = G_RegInfo.intSysPageRange  '读取注册表设置

                '根据经验值错误改正
                If intSysPercent < 20 Or intSysPercent > 40 Then intSysPercent = 20

                SheetXls = BookXls.Worksheets.Item(XLS_COVER_NAME)

                If Not SheetXls Is Nothing Then

                    With SheetXls
                        ' Writing to a protected sheet's locked cells raises an error, so the
                        ' cover is unprotected first and protected again after the project fields
                        ' are filled.
                        .Unprotect()
                        .Range(ChangCell(XLS_COVER_HIDEROW0, XLS_COVER_RPTTYPECOL)).Value = XLS_COVER_INFO_DENOTE_MXB_INCOME
                        .Range(ChangCell(1, 2)).Value = intSysPercent
                        .Range(ChangCell(XLS_COVER_TITLEROW, XLS_COVER_TTTLECOL)).Value = "资产评估1.54 项目导出收益法数据表"
                        ' Project details come from the first row of INF_ProjectInf, and a null
                        ' becomes "". An empty table throws here, and the exception makes the
                        ' function return -1.
                        .Range(ChangCell(XLS_COVER_PRJNAMEROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
                        .Range(ChangCell(XLS_COVER_PRJCLIENTROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIClient"), ""))
                        .Range(ChangCell(XLS_COVER_PRJASSETFIRMROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), ""))
                        .Range(ChangCell(XLS_COVER_PRJBENCHMARKMROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIBenchmark"), ""))
                        .Range(ChangCell(XLS_COVER_PRJINSTITUTIONROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution"), ""))
                        .Protect()


                    End With

                End If

                For H = 0 To cllExportTBList.Count - 1

                    RSFormula = ""
                    ' Finds the Receipts_Inf row whose RSName equals the requested table name.
                    RSFormula = "RSName='" + RTrim(CString(cllExportTBList(H), "")) + "'"

                    drReceipts_Inf = G_DataSet.Tables("Receipts_Inf").Select(RSFormula)

                    ' Name, UID and type are only updated on exactly one match. With zero or
                    ' several matches the values from the previous iteration are kept.
                    If drReceipts_Inf.Length = 1 Then
                        strTableName = RTrim(CString(drReceipts_Inf(0).Item("RSName"), ""))
                        RSTableName = RTrim(CString(drReceipts_Inf(0).Item("RSName"), ""))
                        ' The UID is stored in A1 of the new sheet and filters both the relation
                        ' formulas and the row-info rows used below.
                        RSUid = drReceipts_Inf(0).Item("RSUID")
                        RSStruct = CInteger(drReceipts_Inf(0).Item("RSType"), 0)
                    End If
                    drReceipts_Inf = Nothing


                    '0 填充百分比进度
                    frmCP.ConvertTitle = String.Format("正在转换 ......" + vbCrLf + "({1}/{2}) {0} 数据准备", strTableName, H + 1, cllExportTBList.Count)
                    ' Outer progress moves one step per table; ConvertSubPercent tracks 5 to 100
                    ' within a table.
                    frmCP.ConvertPercent = H + 1

                    ' Number of sheet columns. The header loop skips RowID, RowNo and ReSubTotal
                    ' and adds 序号 in column 1. A type 3 table of 9 columns, including RowID and
                    ' RowNo, therefore gives 8: 序号 plus seven columns. Other types keep 0, which
                    ' skips the data array.
                    intColUBound = 0
                    If RSStruct = 1 Then
                        intColUBound = G_DataSet.Tables(strTableName).Columns.Count - 2
                    ElseIf RSStruct = 3 Then
                        intColUBound = G_DataSet.Tables(strTableName).Columns.Count - 1
                    End If

                    '第一步 准备数据

                    lngEnd = Now.TimeOfDay.Ticks

                    '2 添加一个工作表
                    SheetXls = BookXls.Worksheets.Add(After:=BookXls.Worksheets.Item(BookXls.Worksheets.Count()))

                    '0 填充百分比进度
                    frmCP.ConvertTitle = String.Format("正在转换 ......" + vbCrLf + "({1}/{2}) {0} 格式设置", strTableName, H + 1, cllExportTBList.Count)
                    ' Starts the within-table progress scale: 5 after the sheet is added, 10 for
                    ' headers, 15 to 85 while rows are converted, then 85 and 100.
                    frmCP.ConvertSubPercent = 5

                    ' The new sheet is appended after the last sheet and named after the table, so
                    ' table names must be usable as Excel sheet names.
                    With SheetXls

                        '3 名称 (新sheet名称 和项目名称一致)

                        .Name = strTableName

                        '1 设置列宽
                        For i = 1 To intColUBound

                            ' Column 1 holds serial numbers and is centred; its width is set to 5
                            ' later. For type 1 every column is unlocked so input is possible
                            ' after protection, and the title and metadata rows are locked again
                            ' explicitly.
                            If i = 1 Then .Columns(i).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                            If i <> 1 Then
                                .Columns(i).ColumnWidth = 20
                            End If

                            If RSStruct = 1 Then
                                .Columns(i).Locked = False
                            End If

                        Next
                        ' The column right after the last one is made almost invisible, and
                        ' everything from the next column up to the 256th is hidden. Column 256
                        ' holds the metadata written next: bound in row 1, type in row 2, subject
                        ' code in row 3.
                        .Columns(intColUBound + 1).ColumnWidth = 0.15
                        .Columns(basCommon.GetExcelColDispChar(intColUBound + 2) & ":" & basCommon.GetExcelColDispChar(256)).Hidden = True
                        '1 单元ID
                        .Range(ChangCell(1, 1)).Value = RSUid.ToString
                        '2 列上标
                        .Range(ChangCell(1, 256)).Value = intColUBound
                        '3 类型
                        .Range(ChangCell(2, 256)).Value = RSStruct

                        '科目编码
                        .Range(ChangCell(3, 256)).Value = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), "")

                        '5 隐藏科目 和 行类型 行
                        .Rows(1 & ":" & 2).Hidden = True

                        MyDebugTime(1, timeStart, timeNext, timeStep, "隐藏列开始")

                        ' Hidden rows 1 and 2 carry metadata: A1 the UID, row 1 the column names,
                        ' row 2 per-column type codes. They stay locked even where type 1 unlocked
                        ' whole columns.
                        .Range(ChangCell(1, 1), ChangCell(2, intColUBound)).Locked = True

                        MyDebugTime(1, timeStart, timeNext, timeStep, "隐藏列")

                        '*****1 标题表头-----------------------------------------------------------------
                        intPos = 3
                        ' The title goes in row 3, column 1, and is merged across all data
                        ' columns.
                        i = 1
                        ' 标题
                        With .Range(ChangCell(intPos, i))
                            .Value = RSTableName
                            .Font.Size = 18
                            .Font.Bold = True
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        End With
                        .Range(ChangCell(intPos, i), ChangCell(intPos, intColUBound)).Merge()
                        .Rows(intPos).RowHeight = 30

                        'RF 行
                        .Range(ChangCell(intPos, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA


                        '2 页码
                        intPos = 5
                        i = intColUBound
                        With .Range(ChangCell(intPos, i))
                            .Value = "第 页"
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        End With
                        ' Rows 3, 5, 6 and 7 get the not-data marker in column
                        ' XLS_ROWFLAG_NOTDATA_SAVECOL, which separates heading rows from data
                        ' rows.
                        .Range(ChangCell(intPos, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA

                        '2 金额单位
                        intPos = 6
                        i = intColUBound
                        With .Range(ChangCell(intPos, i))

                            ' CSCashUnit 0 selects strMoneyType and 1 selects strMoneyTypeW; any
                            ' other value leaves the unit cell empty.
                            If CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSCashUnit"), 0) = 0 Then
                                .Value = "金额单位:" + G_RegInfo.strMoneyType
                            ElseIf CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSCashUnit"), 0) = 1 Then
                                .Value = "金额单位:" + G_RegInfo.strMoneyTypeW
                            End If

                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        End With

                        '3 资产占有单位（公章）
                        intPos = 6
                        i = 1
                        With .Range(ChangCell(intPos, i))
                            .Value = "资产占有单位（公章）"
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        End With
                        .Range(ChangCell(intPos, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA


                        '0 填充百分比进度
                        frmCP.ConvertTitle = String.Format("正在转换 ......" + vbCrLf + "({1}/{2}) {0} 表头转换", strTableName, H + 1, cllExportTBList.Count)
                        frmCP.ConvertSubPercent = 10

                        '*****2 列表头-----------------------------------------------------------------
                        intPos = 7
                        i = 1

                        ' Row 7 is the column header row. 序号 sits in column 1, and table columns
                        ' start at column 2.
                        .Range(ChangCell(intPos, i)).Value = "序号"

                        i = 2

                        X = 0

                        .Range(ChangCell(intPos, XLS_ROWFLAG_NOTDATA_SAVECOL)).Value = XLS_ROWFLAG_NOTDATA


                        ' For type 3 each row's number format comes from its Receipts_RowInf
                        ' entry, found through that table's primary key on RowID. A row whose
                        ' RowNo is n is formatted at sheet row 7 + n, so RowNo 1 is row 8.
                        If RSStruct = 3 Then
                            '序号 与 数字格式 begin
                            intPos = 7

                            drReceipts_Inf = G_DataSet.Tables(strTableName).Select("", "RowNo")
                            If drReceipts_Inf.Length > 0 Then
                                For Each drTemp In drReceipts_Inf
                                    intPos = 7 + CInteger(drTemp("RowNo"), 0)
                                    drReceipts_Inf1 = G_DataSet.Tables("Receipts_RowInf").Rows.Find(drTemp("RowID"))

                                    '数字格式
                                    If Not drReceipts_Inf1 Is Nothing Then
                                        .Rows(intPos).Select()
                                        .Rows(intPos).numberformatlocal = GetNmFormat(drReceipts_Inf1)
                                    End If
                                Next
                            End If
                            ' Set after the row formats, so serial numbers in column 1 show as
                            ' integers whatever their row's format is.
                            .Columns(1).NumberFormat = "0" '数字格式
                        End If

                        intPos = 7


                        ' Columns are visited in table order with the same three exclusions as the
                        ' data loop below, so header column i and data column i always refer to
                        ' the same field.
                        For Each dcTemp In G_DataSet.Tables(strTableName).Columns
                            If dcTemp.ColumnName <> "RowID" _
                                AndAlso dcTemp.ColumnName <> "RowNo" _
                                AndAlso dcTemp.ColumnName <> "ReSubTotal" Then

                                .Range(ChangCell(intPos, i)).Value = dcTemp.ColumnName
                                ' Records where the first forecast year and the 以后年度 column
                                ' landed; the formula stage depends on both positions.
                                If dcTemp.ColumnName = "第1年" Then
                                    intXLSYear = i
                                ElseIf dcTemp.ColumnName = "以后年度" Then
                                    intXLSMonth = i
                                End If

                                ' i starts at 2, so A1 keeps the UID. Row 2 gets a code: 0 for 项目
                                ' in type 1, 1 for other type 1 columns and 2 for every type 3
                                ' column.
                                .Range(ChangCell(1, i)).Value = dcTemp.ColumnName

                                '列头 标题
                                If dcTemp.ColumnName = "项目" Then
                                    '第一列 字符格式
                                    .Columns(i).NumberFormatLocal = "@"

                                    If RSStruct = 1 Then '键盘输入 等于0
                                        .Range(ChangCell(2, i)).Value = 0
                                    ElseIf RSStruct = 3 Then '等于2
                                        .Range(ChangCell(2, i)).Value = 2
                                    End If

                                Else
                                    '设置列数据类型

                                    If RSStruct = 1 Then '键盘输入 等于1
                                        .Columns(i).NumberFormat = "#,##0.00"
                                        .Range(ChangCell(2, i)).Value = 1
                                    ElseIf RSStruct = 3 Then '等于2
                                        .Range(ChangCell(2, i)).Value = 2
                                    End If
                                End If

                                ' The column advances only for exported fields, so skipped fields
                                ' leave no gaps.
                                i = i + 1
                            End If
                        Next dcTemp

                        dcTemp = Nothing

                        With .Range(ChangCell(intPos, 1), ChangCell(intPos, intColUBound))
                            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            .WrapText = True
                        End With
                        .Rows(intPos).RowHeight = ROWHEIGHT_COLHEAD

                        ' Only column 1 is narrowed here; the earlier loop widened columns 2
                        ' onward to 20.
                        .Columns(1).ColumnWidth = 5

                        ' Type 1 unlocked whole columns, so rows 3 to 6 (title, page and unit
                        ' rows) are locked again across the data columns.
                        If RSStruct = 1 Then

                            intPos = 3
                            i = 1
                            .Range(ChangCell(intPos, i), ChangCell(intPos + 3, intColUBound)).Locked = True
                        End If

                        '数据填充
                        '1 一行一行写入 表数据

                        drReceipts_RowInf = G_DataSet.Tables(strTableName).Select("", "RowNo")
                        RowNums = drReceipts_RowInf.Length
                        intPos = 8
                        i = 2

                        ' For other types the data block from column 2 is unlocked, so after
                        ' protection only cells later given formulas, which are locked explicitly,
                        ' stay read-only. Five rows with bound 8 unlock B8:H12.
                        If RSStruct <> 1 Then
                            .Range(ChangCell(intPos, i), ChangCell(7 + RowNums, intColUBound)).Locked = False
                        End If

                        frmCP.ConvertTitle = String.Format("正在转换 ......" + vbCrLf + "({1}/{2}) {0} 数据转换 ({3}/{4})", strTableName, H + 1, cllExportTBList.Count, 1, drReceipts_RowInf.Length)
                        frmCP.ConvertSubPercent = 15

                        ' Values are collected into one array and written to rows 8 to 7 + RowNums
                        ' in a single Range assignment, not one COM call per cell. With no rows or
                        ' no columns nothing is written.
                        If RowNums > 0 AndAlso intColUBound > 0 Then

                            arrDIM = {RowNums, intColUBound}
                            arrLBound = {1, 1}

                            arrData = Nothing
                            arrData = Array.CreateInstance(GetType(Object), arrDIM, arrLBound)

                            ' The array row is the row's position in RowNo order, so the k-th
                            ' sorted row lands on sheet row 7 + k. The number formats above used 7
                            ' + RowNo, and the two agree when RowNo runs 1, 2, 3 without gaps.
                            For Each dr In drReceipts_RowInf
                                'column1
                                i = 1

                                arrData.SetValue(CInteger(dr("RowNo"), 0), intPos - 7, i)

                                i = 2

                                For Each dcTemp In G_DataSet.Tables(strTableName).Columns

                                    ' Blank 项目 text and DBNull numbers leave the array element
                                    ' empty, so the cell stays blank. The column index still
                                    ' advances, so later values stay under their headers.
                                    If dcTemp.ColumnName = "项目" Then

                                        If RTrim(CString(dr(dcTemp.ColumnName), "")) <> "" Then

                                            arrData.SetValue(RTrim(CString(dr(dcTemp.ColumnName), "")), intPos - 7, i)

                                        End If

                                        i = i + 1

                                    ElseIf dcTemp.ColumnName <> "RowID" _
                                        And dcTemp.ColumnName <> "RowNo" _
                                        And dcTemp.ColumnName <> "ReSubTotal" Then
                                        If Not IsDBNull(dr(dcTemp.ColumnName)) Then

                                            arrData.SetValue(CDouble(dr(dcTemp.ColumnName), 0.0), intPos - 7, i)

                                        End If
                                        i = i + 1
                                    End If

                                Next dcTemp

                                ' The sub-progress runs from 15 to 85 across the rows. For row 10
                                ' of 35 it is 15 + 10 * 70 / 35 = 35.
                                If (intPos - 7) Mod XLSROWSPACE = 0 Then '当行数被XLSROWSPACE除尽后，显示

                                    MyDebugTime(1, timeStart, timeNext, timeStep, " (" & intPos & ")行 写数据")

                                    frmCP.ConvertTitle = String.Format("正在转换 ......" + vbCrLf + "({1}/{2}) {0} 数据转换 ({3}/{4})", strTableName, H + 1, cllExportTBList.Count _
                                                                       , intPos - 7, drReceipts_RowInf.Length)
                                    frmCP.ConvertSubPercent = CInt(15 + ((intPos - 7) * 70) / drReceipts_RowInf.Length)

                                End If

                                intPos = intPos + 1

                            Next 'RowInfo

                            '注入数据  RowNums
                            .Range(ChangCell(8, 1) & ":" & ChangCell(7 + RowNums, intColUBound)).Value = arrData

                        End If  'row>0 col>0

                        ' Number of forecast years, used as the column count for relation formulas
                        ' and as the discount exponent for the 以后年度 factor.
                        intYearForcast = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"), 0)

                        '数据公式填充--------------------------------------------------------------------------------
                        frmCP.ConvertTitle = String.Format("正在转换 ......" + vbCrLf + "({1}/{2}) {0} 公式导出", strTableName, H + 1, cllExportTBList.Count)
                        frmCP.ConvertSubPercent = 85

                        ' Type 1 reserves at least the configured page range of rows. With 12 rows
                        ' and a range of 20 the end row is 27; with 25 rows it is 32.
                        If RSStruct = 1 Then

                            RowNums = IIf(RowNums > G_RegInfo.intSysPageRange, RowNums, G_RegInfo.intSysPageRange)
                            RowNums = RowNums + 7
                        Else

                            ' A1 holds the UID, so the used range starts at row 1 and its row
                            ' count equals the last used row.
                            RowNums = .UsedRange.Rows.Count

                        End If

                        '设置公式
                        intXSLEndRow = RowNums

                        drReceipts_RowInf = Nothing
                        dcTemp = Nothing
                        drReceipts_RowInf1 = Nothing

                        ' Only relation rows for this table with RTFormulaUse = 1 are applied, and
                        ' only those whose text starts with "=".
                        If RSStruct = 3 Then

                            drcRsRelation = New DataView(G_DataSet.Tables("Receipts_RelationInf"))

                            With drcRsRelation
                                .RowFilter = String.Format("{0}='{1}' and {2}='{3}'", "RSUID", RSUid, "RTFormulaUse", 1)

                                For Each drRsRelation In drcRsRelation

                                    If Left(Trim(CString(drRsRelation.Row("RTFormula"), "")), 1) = "=" Then
                                        strShowFormula = Trim(CString(drRsRelation.Row("RTFormula"), ""))

                                        drReceipts_RowInf1 = G_DataSet.Tables("Receipts_RowInf").Rows.Find(drRsRelation("RWUID"))


                                        If Not (drReceipts_RowInf1 Is Nothing) Then
                                            Dim lngRWNo As Integer '变量声明提前

                                            If RSStruct = 3 Then
                                                ' The target sheet row is the row-info RWNo plus the
                                                ' 7 heading rows, so RWNo 3 is row 10.
                                                lngRWNo = CInteger(drReceipts_RowInf1("RWNo"), 0) + 7
                                            End If

                                            Dim lngRTCol As Integer

                                            lngRTCol = CInteger(drRsRelation("RTCol"), 0)

                                            ' Only RTCol 4 is handled. Its formula is written into
                                            ' every forecast year column from intXLSYear, so
                                            ' intXLSYear 3 with 5 forecast years gives columns 3
                                            ' to 7.
                                            If lngRTCol = 4 Then

                                                intXLSMonthCol = intXLSYear

                                                Dim lngRTMonth As Integer  '单元格所对应的月份

                                                For lngRTMonth = 0 To intYearForcast - 1
                                                    ' The stored formula is re-read for each column, so
                                                    ' each column's conversion starts from the stored
                                                    ' text. A result of -1 from the converter leaves
                                                    ' that cell untouched.
                                                    strShowFormula = Trim(CString(drRsRelation.Row("RTFormula"), ""))

                                                    If basCommon.ChangeFormulaToShow_Income(strShowFormula, RSUid.ToString, intXLSYear, intXSLEndRow, arrFormulaArr, cllExportTBList, intSysPercent, intXLSMonthCol + lngRTMonth) <> -1 Then

                                                        SheetXls.Range(ChangCell(lngRWNo, intXLSMonthCol + lngRTMonth)).Formula = FormatFormulaToExcel_Income(strShowFormula)

                                                        SheetXls.Range(ChangCell(lngRWNo, intXLSMonthCol + lngRTMonth)).Locked = True
                                                    End If

                                                Next

                                            Else

                                            End If

                                        End If
                                    End If
                                Next

                            End With

                        End If

                        If RSStruct = 3 Then
                            intIncomeBeginPos = 0
                            ' Second formula pass: every row-info row of this table in RWNo order,
                            ' each handled by its RWSpecialRow code.
                            drReceipts_RowInf = G_DataSet.Tables("Receipts_RowInf").Select(String.Format("{0}='{1}'", "RSUID", RSUid), "RWNo")
                            '以行为主  公式

                            For Each drReceipts_RowInf1 In drReceipts_RowInf

                                intPos = CInteger(drReceipts_RowInf1("RWNo"), 0) + 7

                                Select Case CInteger(drReceipts_RowInf1("RWSpecialRow"), 0)

                                    Case 4, 5, 6
                                        ' Codes 4 to 6 become one merged, locked cell from the
                                        ' first-year column to the column before the last.
                                        .Range(ChangCell(intPos, intXLSYear), ChangCell(intPos, intColUBound - 1)).Merge()
                                        .Range(ChangCell(intPos, intXLSYear), ChangCell(intPos, intColUBound - 1)).Locked = True

                                    Case 7 '合计行

                                        ' Examples use intXLSYear 3, intColUBound 8 and a total on
                                        ' row 20. Column n's letter is strLetter(n - 1), so only
                                        ' columns A to Z can be addressed. The result is
                                        ' =C16+D16+E16+F16+G16+H17+H18+H19: four rows up across
                                        ' the year columns plus the last column of the three rows
                                        ' above.
                                        strRoWFormula = "="

                                        For i = intXLSYear To intColUBound - 1
                                            strRoWFormula = strRoWFormula & strLetter(i - 1) & (intPos - 4) & "+"
                                        Next i

                                        strRoWFormula = strRoWFormula & strLetter(intColUBound - 1) _
                                        & (intPos - 3) & "+" _
                                        & strLetter(intColUBound - 1) & (intPos - 2) _
                                        & "+" & strLetter(intColUBound - 1) & (intPos - 1)

                                        .Range(ChangCell(intPos, intXLSYear)).Formula = strRoWFormula

                                        .Range(ChangCell(intPos, intXLSYear), ChangCell(intPos, intColUBound)).Merge()
                                        .Range(ChangCell(intPos, intXLSYear), ChangCell(intPos, intColUBound)).Locked = True

                                    Case 1 '设置行的公式

                                        ' Every column after the first year, up to the one before
                                        ' the last, refers back to the first-year cell of the same
                                        ' row. On row 10 that writes =C10 into D10:G10.
                                        strRoWFormula = "=" & strLetter(intXLSYear - 1) & intPos


                                        For i = intXLSYear + 1 To intColUBound - 1

                                            .Range(ChangCell(intPos, i)).Formula = strRoWFormula
                                            .Range(ChangCell(intPos, i)).Locked = True

                                        Next  '设置行的公式

                                    Case 2 '折现率的计算

                                        ' The rate is a percentage in the first-year cell one row
                                        ' up, multiplied by 0.01. On row 15, C15 gets
                                        ' =ROUND(1/POWER(1+C14*0.01,1),p) and the exponent rises
                                        ' by one per column, where p is RWAfterPoint. A rate of 8
                                        ' gives 1/1.08 in year 1.
                                        intIncomeBeginPos = intPos

                                        strRoWFormula = strLetter(intXLSYear - 1) _
                                        & (intPos - 1)

                                        Dim lngCount As Integer

                                        lngCount = 1

                                        If intXLSMonth > 0 Then
                                            For i = intXLSYear To intColUBound - 2
                                                .Range(ChangCell(intPos, i)).Formula = String.Format("=ROUND(1/POWER(1+{0}*0.01,{1}),{2})", strRoWFormula, lngCount, CInteger(drReceipts_RowInf1("RWAfterPoint"), 0))
                                                .Range(ChangCell(intPos, i)).Locked = True

                                                lngCount = lngCount + 1
                                            Next

                                            ' With a 以后年度 column, the year factors stop two
                                            ' columns before the bound, and column bound - 1 gets
                                            ' the later-years factor chosen by CSIncomeYear.
                                            i = intColUBound - 1

                                            If CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSIncomeYear"), 0) = 0 Then
                                                '合计

                                                Dim strFormula As String
                                                Dim intCalMon As Integer

                                                strFormula = "="
                                                ' Sums the yearly factors from forecast year + 1
                                                ' through CSIncomeYearCount. With 5 forecast years
                                                ' and a count of 8 it adds three ROUND terms, for
                                                ' years 6 to 7 to 8. If the count does not exceed
                                                ' the forecast years the text stays "=" and no
                                                ' formula is written.
                                                intCalMon = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSIncomeYearCount"), 0)

                                                For j = intYearForcast + 1 To intCalMon
                                                    strFormula = strFormula + String.Format("ROUND(1/POWER(1+{0}*0.01,{1}),{2})", strRoWFormula, j, CInteger(drReceipts_RowInf1("RWAfterPoint"), 0)) + "+"
                                                Next j

                                                If strFormula.Length > 1 Then

                                                    strFormula = strFormula.Substring(0, Len(strFormula) - 1)


                                                    .Range(ChangCell(intPos, i)).Formula = strFormula
                                                    .Range(ChangCell(intPos, i)).Locked = True

                                                End If

                                            ElseIf CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSIncomeYear"), 0) = 1 Then
                                                ' CSIncomeYear 1 uses 1 / ((1 + r)^n * r), with r =
                                                ' rate * 0.01 and n = forecast years: the present
                                                ' value of 1 per year forever, starting after year
                                                ' n. Other CSIncomeYear values write nothing.
                                                .Range(ChangCell(intPos, i)).Formula = String.Format("=ROUND(1/(POWER(1+{0}*0.01,{1})*{0}*0.01),{2})", strRoWFormula, intYearForcast, CInteger(drReceipts_RowInf1("RWAfterPoint"), 0))
                                                .Range(ChangCell(intPos, i)).Locked = True

                                            End If

                                        Else

                                            ' Without a 以后年度 column, all columns from the first
                                            ' year to bound - 1 get plain yearly factors.
                                            For i = intXLSYear To intColUBound - 1

                                                .Range(ChangCell(intPos, i)).Formula = String.Format("=ROUND(1/POWER(1+{0}*0.01,{1}),{2})", strRoWFormula, lngCount, CInteger(drReceipts_RowInf1("RWAfterPoint"), 0))
                                                .Range(ChangCell(intPos, i)).Locked = True

                                                lngCount = lngCount + 1
                                            Next

                                        End If

                                    Case 3

                                        If intXLSMonth > 0 Then
                                            ' Copies the formula of the column left of 以后年度 into
                                            ' 以后年度 and shifts references to that left column one
                                            ' column right, keeping any $. With 以后年度 in H,
                                            ' "=G12*G15" becomes "=H12*H15". The lookbehind stops
                                            ' matches inside names such as AG12 or LOG10.
                                            strRoWFormula = .Range(ChangCell(intPos, intXLSMonth - 1)).Formula

                                            strRoWFormula = Regex.Replace(strRoWFormula, "(?<![A-Za-z0-9_.$])(\$?)" & strLetter(intXLSMonth - 2) & "(?=\$?\d)", "$1" & strLetter(intXLSMonth - 1))
                                            .Range(ChangCell(intPos, intXLSMonth)).Formula = strRoWFormula
                                            .Range(ChangCell(intPos, intXLSMonth)).Locked = True

                                        End If

                                    Case Else

                                End Select

                            Next drReceipts_RowInf1

                            ' Data rows above the discount-rate row take their 以后年度 value from the
                            ' column to their left. intIncomeBeginPos comes from a type 2 row. If
                            ' this table has none, it stays 0, and then the loop writes nothing.
                            If intXLSMonth > 0 Then
                                '合并
                                For intPos = 8 To intIncomeBeginPos - 1
                                    ' With 以后年度 in column 8, row 9 gets =G9. This replaces the
                                    ' value the data array wrote there.
                                    .Range(ChangCell(intPos, intXLSMonth)).Formula = "=" & strLetter(intXLSMonth - 2) & intPos
                                    .Range(ChangCell(intPos, intXLSMonth)).Locked = True
                                Next

                            End If

                        End If

                        MyDebugTime(1, timeStart, timeNext, timeStep, "最终 sheet格式设置")

                        '画线 8
                        intPos = 8
                        i = 1
                        ' Borders cover the data area from row 8 to the end row. Inside edges are
                        ' only styled when the range has more than one row or column.
                        With .Range(ChangCell(intPos, i), ChangCell(RowNums, intColUBound))
                            .Borders.Weight = Excel.XlBorderWeight.xlThin
                            .Borders.LineStyle = Excel.XlLineStyle.xlContinuous

                            If RowNums > intPos Then
                                .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                            End If
                            If intColUBound > i Then
                                .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                            End If

                        End With

                        MyDebugTime(1, timeStart, timeNext, timeStep, "画预定义 表格线")
                        MyDebugTime(1, timeStart, timeNext, timeStep, "Page 设置")

                        '0 填充百分比进度
                        frmCP.ConvertTitle = String.Format("正在转换 ......" + vbCrLf + "({1}/{2}) {0} 结束转换", strTableName, H + 1, cllExportTBList.Count)
                        frmCP.ConvertSubPercent = 100

                        ' After protection, locked cells (headings, metadata and formula cells)
                        ' are read-only, and the unlocked data cells stay editable.
                        .Protect()
                        MyDebugTime(1, timeStart, timeNext, timeStep, "工作表保护 End")

                    End With

                    MyDebugTime(-1, timeStart, timeNext, timeStep, "添加明细表,结束 ---(" + strTableName + ")")

                Next 'tableName

                '加密 & 保存

                BookXls.Protect(structure:=True)
                '0 填充百分比进度
                frmCP.ConvertTitle = String.Format("正在保存 Excel 文件 ......" + vbCrLf + "'{0}'", strXlSFileName)
                ' After the loop H equals the table count, so this is step count + 1 of the count
                ' + 2 range.
                frmCP.ConvertPercent = H + 1

                ' The workbook is saved to the same path it was opened from.
                BookXls.Save()

                '0 填充百分比进度
                frmCP.ConvertTitle = String.Format("正在完成转换" + vbCrLf + "'{0}'", strXlSFileName)
                ' The last step of the range.
                frmCP.ConvertPercent = H + 2
                frmCP.ConvertSubPercent = 100

                MyDebugTime(-2, timeStart, timeNext, timeStep, "结束 导出完成 End ***")

                ' Finally still runs after this return and closes Excel.
                Return 0
            Else
                Return 1
            End If
        Catch excepCOM As COMException
            ' Any COMException from Excel ends the export with this message and -1; the workbook
            ' is not saved.
            MsgBox("在导出明细表文件时请不要试图打开任何Excel文件！", MsgBoxStyle.Critical, "错误：")
            Return -1
        Catch exp As Exception
            ' Other exceptions also return -1, without a message.
            Return -1
        Finally

            If Not arrData Is Nothing Then arrData = Nothing

            ' The progress form is closed on every path, including the missing-file return.
            If frmCP IsNot Nothing Then
                frmCP.Close()
                frmCP.Dispose()
                frmCP = Nothing
            End If

            '2 NAR
            If Not SheetXls Is Nothing Then basCommon.NAR(SheetXls)
            ' Close(False) discards unsaved changes. After a successful Save nothing is lost, and
            ' after a failure the file keeps its last saved state. Close errors are swallowed so
            ' the remaining cleanup still runs.
            If Not BookXls Is Nothing Then
                Try
                    BookXls.Close(False)
                Catch exp3 As Exception
                End Try
                basCommon.NAR(BookXls)
            End If

            If Not xlsapp Is Nothing Then
                Try
                    ' Quit errors are swallowed so the process kill below still runs.
                    xlsapp.IgnoreRemoteRequests = False
                    xlsapp.Quit()
                Catch exp2 As Exception
                End Try
                basCommon.NAR(xlsapp)
            End If

            ' Kills the Excel process recorded at start-up, in case Quit left it running. An id of
            ' 0 means none was recorded and nothing is killed.
            If intXLSProcID <> 0 Then
                Call KillNewXLSProcById(intXLSProcID)
            End If
            If Not aryXLSProc Is Nothing Then aryXLSProc = Nothing

            ' Forces a collection so COM wrappers released above are finalized before returning.
            GC.Collect()
        End Try

    End Function

#End Region

End Module
