' Fills an existing Excel workbook with one formatted detail sheet per requested table, reading
' its layout from the TableInf, FieldInf and RelationInf tables of dsExport and project details
' from G_DataSet. The cover sheet is filled first. Then, for each name in cllExportTBList, a new
' sheet is added at the end and given hidden metadata rows and columns, a title block, a header
' row, the data rows, formulas and borders, with a second-page layout for "表2". Data goes through
' one 1-based object array written to Excel in a single range assignment. Excel runs hidden, and
' the workbook is saved in place. The Finally block closes the workbook, quits Excel, releases the
' COM objects and ends the Excel process started here. Option Strict Off is what lets the
' late-bound calls such as .Columns(i).Locked and the implicit Double-to-Integer conversions
' compile.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Module basExcelIO
#Region " Declare Api 区域 "
#End Region

#Region " Excel 输入输出区域 "
    ' ************************************************************
    ' * 名称: ToExcelFile                                  2005-03-28
    ' *       Excel文件生成
    ' ************************************************************
    Public Function ToExcelFile( _
       ByVal strXlSFileName As String, _
       ByRef dsExport As DataSet, _
       ByVal cllExportTBList As ArrayList, _
       Optional ByVal iTytle As Integer = 0) As Integer
        ' 重新设定程序所需要的系统资源..
        Dim objApp As Excel.Application = Nothing
        Dim objWorP As Excel.Workbook = Nothing
        Dim objSheet As Excel.Worksheet = Nothing

        Dim iColCount As Integer '--列索引
        Dim iRowCount As Integer '--行索引

        Dim arrData As Array
        Dim iColLeft As Integer = 1

        Dim iRowCol As Integer
        Dim lngTimer As Long


        Dim dstTemp As DataSet
        Dim dtrTemp(), dtrT As DataRow
        Dim drvT, drvTemp As DataRowView
        Dim dvTemp, dvT As DataView

        Dim iTmp As Integer
        Dim lngRow As Long
        '
        Dim timeStart As Date
        Dim timeStep As Date
        Dim timeNext As Date
        Dim sngSubStep As Single
        Dim iSubStep As Integer
        Dim iLeft, iTop As Integer
        Dim iTables As Integer
        Dim guiETBUID As System.Guid
        Dim strTableDescribe, strTableName, strFoot, strFieldName As String
        Dim strLR, strTableFiller, strEvaluater, strFillDate As String
        Dim iTBType As Integer
        Dim cllXLSP As ArrayList
        Dim intXLSProcID As Integer
        ' 主程序..
        ' ***********************************************************
        ' * 增加进度显示窗口..
        ' ***********************************************************
        Dim cpAllProcess As frmConvertProcess
        ' The progress window gets one step per table plus two more: after the loop iTables equals
        ' the list count, so saving reports Count+1 and finishing reports Count+2.
        cpAllProcess = New frmConvertProcess(cllExportTBList.Count + 2)

        cpAllProcess.ConvertTitle = "正在初始化 ......"
        cpAllProcess.Show()
        cpAllProcess.Refresh()

        ' *************************************************************
        ' ***  验证Excel 文件是否存在..
        Try
            Call MyDebugTime(0, timeStart, timeNext, timeStep, "开始")
            ' If the file is missing, the function returns 1 without starting Excel; an existing
            ' workbook is opened and saved back to the same path rather than created.
            If System.IO.File.Exists(strXlSFileName) Then
                ' 开始着手设定所读入的环境系统资源..
                ' ************************************************************************
                ' * 启动工作簿..
                ' ************************************************************************
                Dim dtmT As TimeSpan

                dtmT = Now.TimeOfDay
                lngTimer = dtmT.Ticks

                ' cllXLSP is filled before the Excel instance starts and is passed to
                ' GetNewXLSProcessID after it starts, so this order decides which process id ends
                ' up in intXLSProcID for KillNewXLSProcById in Finally.
                cllXLSP = New ArrayList
                ' 初始化 ArrayList

                ' Step 01
                Call GetXLSProcInSystem(cllXLSP)


                ' Alerts, user control, visibility and screen updating are turned off so the many
                ' per-cell writes below run without prompts or redraws.
                objApp = New Excel.ApplicationClass '---启动Excel 实例
                With objApp
                    .DisplayAlerts = False '---不提示
                    .UserControl = False
                    .Visible = False '---不显示
                    .ScreenUpdating = False '---不即时更新
                End With

                ' Step 02
                intXLSProcID = GetNewXLSProcessID(cllXLSP)

                objWorP = objApp.Workbooks.Open(strXlSFileName) '---打开工作簿(PMReport.Xls)
                ' *******************************************************************************

                Dim iSheet As Integer

                iColLeft = 1

                Dim iRowStart, iRowMax As Integer
                ' The rows-per-page setting is clamped to 20..40, with anything outside falling
                ' back to 20: for example, 30 stays 30 and 50 becomes 20. The result is written to
                ' cell (1,2) of the cover.
                iRowMax = G_RegInfo.intSysPageRange
                If iRowMax < 20 Or iRowMax > 40 Then iRowMax = 20
                objSheet = objWorP.Worksheets.Item(XLS_COVER_NAME)

                If Not (objSheet Is Nothing) Then
                    With objSheet
                        ' The cover is unprotected before its cells are written and protected
                        ' again straight after.
                        .Unprotect()
                        .Range(ChangCell(XLS_COVER_HIDEROW0, XLS_COVER_RPTTYPECOL)).Value = XLS_COVER_INFO_DENOTE_MXB
                        .Range(ChangCell(1, 2)).Value = iRowMax ' 每页行数
                        ' An iTytle of 4 selects the other cover title; further down, the same
                        ' value also keeps formulas off type-1 sheets.
                        If iTytle = 4 Then
                            .Range(ChangCell(XLS_COVER_TITLEROW, XLS_COVER_TTTLECOL)).Value = "资产评估1.54 上报表"
                        Else
                            .Range(ChangCell(XLS_COVER_TITLEROW, XLS_COVER_TTTLECOL)).Value = "资产评估1.54 项目导出明细表"
                        End If

                        ' Every project field is read from row 0 of INF_ProjectInf, so an empty
                        ' project table throws here and the Catch returns -1.
                        .Range(ChangCell(XLS_COVER_PRJNAMEROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectName"), ""))
                        .Range(ChangCell(XLS_COVER_PRJCLIENTROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIClient"), ""))
                        .Range(ChangCell(XLS_COVER_PRJASSETFIRMROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIAssetFirm"), ""))

                        .Range(ChangCell(XLS_COVER_PRJBENCHMARKMROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIBenchmark"), ""))
                        .Range(ChangCell(XLS_COVER_PRJINSTITUTIONROW, XLS_COVER_PRJINFCOL)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution"), ""))
                        .Protect()
                    End With
                End If

                For iTables = 0 To cllExportTBList.Count - 1
                    Dim strFilter As String = "" '
                    ' Each list entry must match exactly one TableInf row by TBUName; zero or
                    ' several matches skip that entry, so no sheet is added for it.
                    strFilter = "TBUName='" & RTrim(CString(cllExportTBList(iTables), "")) & "'"
                    dtrTemp = dsExport.Tables("TableInf").Select(strFilter)
                    If dtrTemp.Length = 1 Then
                        strTableName = RTrim(CString(dtrTemp(0)("TBUName"), ""))   ' 获取表名称.
                        strTableDescribe = Trim(CString(dtrTemp(0)("TBDescribe"), "")) ' 获取表描述..
                        guiETBUID = dtrTemp(0)("TBUID")
                        iTBType = CInteger(dtrTemp(0)("TBType"), 0)
                    Else
                        dtrTemp = Nothing
                        Continue For
                    End If  ' If dtrTemp.Length = 1 Then
                    dtrTemp = Nothing
                    ' -----------------------------------------------------------
                    ' 1.------
                    cpAllProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 数据准备", strTableName, iTables + 1, cllExportTBList.Count)
                    cpAllProcess.ConvertPercent = iTables + 1

                    ' This view, filtered to the table's fields and sorted by FDDisplayNo, fixes
                    ' the column order, and both the header loop and the data loop walk it so
                    ' their columns line up.
                    dvTemp = New DataView(dsExport.Tables("FieldInf"))
                    dvTemp.RowFilter = "TBUID='" & guiETBUID.ToString & "'"
                    dvTemp.Sort = "FDDisplayNo"

                    iRowStart = 0
                    ' iRowStart is really a column count: one column per field plus column 1 for
                    ' the row number. For example, 6 fields give 7 columns.
                    iRowStart = dvTemp.Count + 1

                    dtmT = Now.TimeOfDay
                    lngRow = dtmT.Ticks
                    ' Adding after the current last sheet puts the sheets in the same order as
                    ' cllExportTBList.
                    objSheet = objWorP.Worksheets.Add(, objWorP.Worksheets.Item(objWorP.Worksheets.Count))
                    ' 2.------
                    cpAllProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 格式设置", strTableName, iTables + 1, cllExportTBList.Count)
                    cpAllProcess.ConvertSubPercent = 5

                    With objSheet
                        .Name = strTableName '

                        ' For type-2 tables every data column is unlocked, and the title and
                        ' header block is locked again further down; other types keep Excel's
                        ' default locked cells here.
                        For iColCount = 1 To iRowStart
                            If iColCount = 1 Then
                                .Columns(iColCount).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            End If
                            If iTBType = 2 Then
                                .Columns(iColCount).Locked = False '
                            End If

                        Next iColCount
                        ' 实现真正的保护，使任何一个单元格都是隐藏的..
                        .Columns(iRowStart + 1).ColumnWidth = 0.15
                        .Columns(basCommon.GetExcelColDispChar(iRowStart + 1 + 1) & ":" & basCommon.GetExcelColDispChar(256)).Hidden = True

                        ' Rows 1 and 2 and column 256 carry hidden metadata: A1 the table GUID, A2
                        ' the template GUID, column 256 rows 1-3 the column count, table type and
                        ' subject number, and rows 4-6 the filler, evaluator and fill date when
                        ' present.
                        .Range(ChangCell(1, 1)).Value = guiETBUID.ToString  '  写入表号..

                        .Range(ChangCell(1, 256)).Value = iRowStart
                        .Range(ChangCell(2, 256)).Value = iTBType

                        '  写入科目编号..  
                        .Range(ChangCell(3, 256)).Value = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectNo"), "")
                        .Range(ChangCell(2, 1)).Value = GetGuidString(G_DataSet.Tables("TemplateInf").Rows(0)("TEUID"))

                        Dim drT As DataRow
                        ' Rows.Find searches by primary key, so INF_EvaluateInf must be keyed on
                        ' the table GUID; no matching row leaves the three footer strings empty.
                        drT = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(guiETBUID)
                        strTableFiller = "" : strEvaluater = "" : strFillDate = ""

                        If Not (drT Is Nothing) Then

                            If drT("EITableFiller") IsNot DBNull.Value Then
                                strTableFiller = CStr(drT("EITableFiller"))
                                .Range(ChangCell(4, 256)).Value = strTableFiller
                            End If
                            If drT("EIEvaluater") IsNot DBNull.Value Then
                                strEvaluater = CStr(drT("EIEvaluater"))
                                .Range(ChangCell(5, 256)).Value = strEvaluater
                            End If
                            If drT("EITableFillDate") IsNot DBNull.Value Then
                                Dim dt As DateTime
                                dt = CDate(drT("EITableFillDate"))
                                ' The fill date is formatted with the same " yyyy年 MM月 dd日"
                                ' pattern as the benchmark date below, and the string is reused in
                                ' the footer.
                                strFillDate = dt.ToString(" yyyy年 MM月 dd日")
                                .Range(ChangCell(6, 256)).Value = strFillDate
                            End If
                        End If  ' If Not (drT Is Nothing) Then

                        ' For "表2", column 256 row 4 is overwritten with the institution name
                        ' instead of the table filler.
                        If strTableName = "表2" Then
                            .Range(ChangCell(4, 256)).Value = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution"), ""))
                        End If

                        ' The two metadata rows are hidden and then locked across the report
                        ' columns.
                        .Rows(1 & ":" & 2).Hidden = True
                        Call MyDebugTime(1, timeStart, timeNext, timeStep, "隐藏列开始")

                        .Range(ChangCell(1, 1), ChangCell(2, iRowStart)).Locked = True

                        Call MyDebugTime(1, timeStart, timeNext, timeStep, "隐藏列")
                        iTop = 3 : iLeft = 1
                        ' Row 3 holds the table description as an 18-point bold title, merged
                        ' across all report columns.
                        With .Range(ChangCell(iTop, iLeft))
                            .Value = strTableDescribe '
                            .Font.Size = 18
                            .Font.Bold = True
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter  ' 水平居中
                        End With
                        .Range(ChangCell(iTop, iLeft), ChangCell(iTop, iRowStart)).Merge()
                        .Rows(iTop).RowHeight = 30

                        ' The value 255 in column 255 is written on each header row (3, 4, 5, 6
                        ' and 7), marking those rows apart from data rows.
                        .Range(ChangCell(iTop, 255)).Value = 255 '  写入行次

                        iTop = 4 : iLeft = iRowStart  ' 此段设置报表归属的表头数据. 
                        With .Range(ChangCell(iTop, iLeft))
                            .Value = strTableName
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight  ' 右对齐
                        End With
                        ' With Option Strict Off, the Double result is rounded to the even
                        ' integer: 7 columns give 3.5 + 1 = 4.5, which becomes 4, while 5 columns
                        ' give 3.5, which becomes 4.
                        iLeft = iRowStart / 2 + 1
                        With .Range(ChangCell(iTop, iLeft))
                            ' A null benchmark date leaves only the label; otherwise the string is
                            ' parsed with CDate, so a value that does not parse throws and the
                            ' function returns -1.
                            If G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIBenchmark") IsNot DBNull.Value Then
                                Dim dt As Date
                                dt = CDate(RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIBenchmark"), "")))
                                .Value = "评估基准日: " & dt.ToString(" yyyy年 MM月 dd日")
                            Else
                                .Value = "评估基准日: "
                            End If
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft '
                        End With
                        .Range(ChangCell(iTop, 255)).Value = 255   '  写入行次

                        iTop = 5 : iLeft = iRowStart  ' 此段设置页码.. 
                        With .Range(ChangCell(iTop, iLeft))
                            ' Every sheet starts with a one-page label; only "表2" is relabelled
                            ' later for two pages.
                            .Value = "共 1 页 第 1 页"
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight  ' 右对齐
                        End With
                        .Range(ChangCell(iTop, 255)).Value = 255   '  写入行次

                        iTop = 6 : iLeft = iRowStart  ' 此段设置报表归属的金额单位...
                        With .Range(ChangCell(iTop, iLeft))
                            ' "表1" takes its money unit from strMoneyTypeW and all other tables
                            ' from strMoneyType.
                            If strTableName = "表1" Then
                                .Value = "金额单位:" & G_RegInfo.strMoneyTypeW
                            Else
                                .Value = "金额单位:" & G_RegInfo.strMoneyType
                            End If
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight  ' 右对齐
                        End With

                        iTop = 6 : iLeft = iColLeft  ' 此段设置报表归属的表头数据... 
                        With .Range(ChangCell(iTop, iLeft))
                            .Value = "被评估单位：" & RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIAssetFirm"), ""))
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft  ' 左对齐
                        End With
                        .Range(ChangCell(iTop, 255)).Value = 255  '  写入行次

                        ' ---添加表头数据...
                        cpAllProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 表头转换", strTableName, iTables + 1, cllExportTBList.Count)
                        cpAllProcess.ConvertSubPercent = 10

                        iTop = 7 : iLeft = 1
                        .Range(ChangCell(iTop, iLeft)).Value = "序号"
                        iLeft = 2 : iColCount = 0
                        .Range(ChangCell(iTop, 255)).Value = 255  '  写入行次

                        For Each drvTemp In dvTemp
                            .Range(ChangCell(iTop, iLeft)).Value = Trim(drvTemp.Row("FDName"))
                            ' Row 1 gets each field's GUID above its header. Row 2 gets 2 for
                            ' tables of type below 2; for type 2 it gets the FDForSubTotal flag as
                            ' 1 or 0, or "|" plus the shown formula when FDAnalysisUsed is 4099
                            ' and exactly one relation row exists.
                            .Range(ChangCell(1, iLeft)).Value = GetGuidString(drvTemp.Row("FDUID")) '  写入字段号
                            If iTBType < 2 Then
                                .Range(ChangCell(2, iLeft)).Value = 2
                            Else
                                If CInteger(drvTemp.Row("FDForSubTotal"), 0) = 1 Then
                                    .Range(ChangCell(2, iLeft)).Value = 1
                                Else
                                    .Range(ChangCell(2, iLeft)).Value = 0
                                End If
                                If CInteger(drvTemp.Row("FDAnalysisUsed"), 0) = 4099 Then ' 公式需要展开
                                    Dim strFilter2 As String
                                    Dim dtrRelation() As DataRow
                                    strFilter2 = String.Format("{0}='{1}' AND {2}='{3}'", "TBUID", guiETBUID.ToString, "FDUID", GetGuidString(drvTemp.Row("FDUID")))
                                    dtrRelation = dsExport.Tables("RelationInf").Select(strFilter2)
                                    If dtrRelation.Length = 1 Then
                                        Dim strFormula As String
                                        strFormula = Trim(CString(dtrRelation(0)("REFormula"), ""))
                                        ' ChangeFormulaToShow is given the formula and the table
                                        ' GUID, and the value of strFormula after the call is what
                                        ' gets stored.
                                        Call ChangeFormulaToShow(strFormula, guiETBUID.ToString)
                                        .Range(ChangCell(2, iLeft)).Value = "|" & strFormula
                                    End If
                                End If
                            End If

                            Dim iDispWidth As Integer '---以字符为单位,为了保证文本格式的列为8个字符长度...
                            iDispWidth = 8 '字符
                            If strTableName = "表2" Then
                                iDispWidth = 7 '汇总表为7个字符长度
                            End If
                            ' The stored display width is divided by characters per column: a
                            ' width of 80 gives 10 in most tables and about 11.4 in "表2", which
                            ' uses 7.
                            .Columns(iLeft).ColumnWidth = CInteger(drvTemp.Row("FDDisplayWidth"), 0) / iDispWidth

                            ' Type-5 fields get a thousands-separated two-decimal format, and
                            ' their column numbers are collected in strFoot (for example, "3!5!").
                            ' Every other column is set to text "@" before any data arrives, so
                            ' later values stay text.
                            If CInteger(drvTemp.Row("FDType"), 0) = 5 Then
                                strFoot = strFoot & (iLeft) & "!"
                                .Columns(iLeft).NumberFormat = "#,##0.00"    ' 设置数据相应列的格式..
                            Else
                                .Columns(iLeft).NumberFormatLocal = "@"
                            End If

                            iLeft = iLeft + 1

                        Next
                        ' ---设置表头的属性..

                        With .Range(ChangCell(iTop, 1), ChangCell(iTop, iRowStart))
                            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter  ' 垂直居中
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter  ' 水平居中
                            .WrapText = True  ' 允许换行..
                        End With
                        ' The header row gets a fixed height, and column 1, which holds the row
                        ' number, is narrowed to width 5.
                        .Rows(iTop).RowHeight = ROWHEIGHT_COLHEAD
                        .Columns(1).ColumnWidth = 5
                        If iTBType = 2 Then
                            iTop = 3 : iLeft = 1
                            .Range(ChangCell(iTop, iLeft), ChangCell(iTop + 4, iRowStart)).Locked = True '
                        End If

                        ' 输出 SysTmp..
                        dvT = New DataView(dsExport.Tables(strTableName))
                        dvT.Sort = "COSRowNo"
                        iRowCount = dvT.Count
                        ' 设置填充行..
                        iTop = 8 : iLeft = 2 ' --开始 ROWSTART..
                        ' For type-1 tables only the data block from row 8, column 2 to the last
                        ' data row is unlocked; formula cells are locked again below.
                        If iTBType = 1 Then
                            .Range(ChangCell(iTop, iLeft), ChangCell(iRowCount + 7, iRowStart)).Locked = False  '
                        End If
                        cpAllProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTableName, _
                                                                    iTables + 1, cllExportTBList.Count, 1, dvT.Count)
                        cpAllProcess.ConvertSubPercent = 15

                        ' With no data rows or no columns, the array and range write are skipped,
                        ' and iTop stays at 8 for the footer position.
                        If iRowCount > 0 AndAlso iRowStart > 0 Then
                            Dim arrS(1), arrL(1) As Integer '
                            arrS(0) = iRowCount
                            arrS(1) = iRowStart
                            arrL(0) = 1
                            arrL(1) = 1
                            arrData = Nothing
                            ' Both lower bounds are 1, so array index (r, c) maps straight onto
                            ' sheet cell (r + 7, c) when the array is assigned to the range.
                            arrData = Array.CreateInstance(GetType(System.Object), arrS, arrL)

                            For Each drvT In dvT
                                iColCount = 1
                                ' iTop starts at 8, so iTop - 7 is the 1-based array row, and
                                ' column 1 takes COSRowNo.
                                arrData.SetValue(CInteger(drvT.Row("COSRowNo"), 0), iTop - 7, iColCount)
                                iColCount = 2
                                For Each drvTemp In dvTemp
                                    strFieldName = Trim(CString(drvTemp.Row("FDName"), ""))
                                    ' Only field types 8 (text, blanks skipped), 7 (short date
                                    ' string), 2 (integer) and 5 (double) are copied; nulls and
                                    ' any other type leave the array cell empty.
                                    Select Case CInteger(drvTemp.Row("FDType"), 0)
                                        Case 8
                                            If Trim(CString(drvT.Row(strFieldName), "")) <> "" Then
                                                arrData.SetValue(RTrim(CString(drvT.Row(strFieldName), "")), iTop - 7, iColCount)
                                            End If
                                        Case 7
                                            If Not IsDBNull(drvT.Row(strFieldName)) Then
                                                arrData.SetValue(CDate(drvT.Row(strFieldName)).ToShortDateString, iTop - 7, iColCount)
                                            End If
                                        Case 2
                                            If Not IsDBNull(drvT.Row(strFieldName)) Then
                                                arrData.SetValue(CInteger(drvT.Row(strFieldName), 0), iTop - 7, iColCount)
                                            End If
                                        Case 5
                                            If Not IsDBNull(drvT.Row(strFieldName)) Then
                                                arrData.SetValue(CDouble(drvT.Row(strFieldName), 0), iTop - 7, iColCount)
                                            End If
                                    End Select
                                    iColCount = iColCount + 1
                                Next
                                ' Every tenth row, progress moves from 15 toward 85: for example,
                                ' 50 of 200 rows gives 15 + 50 * 70 / 200 = 32.5.
                                If (iTop - 7) Mod 10 = 0 Then
                                    Call MyDebugTime(1, timeStart, timeNext, timeStep, " (" & iTop & ")行 写数据")
                                    cpAllProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTableName, _
                                                                iTables + 1, cllExportTBList.Count, iTop - 7, dvT.Count)
                                    cpAllProcess.ConvertSubPercent = 15 + ((iTop - 7) * 70 / dvT.Count)
                                End If

                                iTop = iTop + 1
                            Next
                            ' 输出数组 ..
                            .Range(ChangCell(7 + 1, 1) & ":" & ChangCell(iRowCount + 7, iRowStart)).Value = arrData
                        End If  ' If iRowCount > 0 And iRowStart > 0 Then

                        cpAllProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 公式导出", strTableName, _
                        iTables + 1, cllExportTBList.Count)
                        cpAllProcess.ConvertSubPercent = 85
                        ' 填充公式数据..
                        If iTBType = 1 AndAlso iTytle <> 4 Then
                            Dim dvR As DataView
                            dvR = New DataView(dsExport.Tables("RelationInf"))
                            dvR.RowFilter = "TBUID='" & guiETBUID.ToString & "'"

                            For Each drvTemp In dvR
                                If Left(Trim(CString(drvTemp.Row("REFormula"), "")), 1) = "=" Then
                                    If CInteger(drvTemp.Row("RECalcNull"), 0) <> 1 Then
                                        dtrT = dsExport.Tables("FieldInf").Rows.Find(drvTemp.Row("FDUID"))
                                        If Not (dtrT Is Nothing) Then '
                                            Dim strFormulaT As String
                                            Dim iColTmP, iRowTmP As Integer
                                            Dim drTmP As DataRow
                                            strFormulaT = Trim(CString(drvTemp.Row("REFormula"), ""))
                                            drTmP = dsExport.Tables("RowInf").Rows.Find(drvTemp("ROUID"))
                                            If Not (drTmP Is Nothing) Then

                                                ' Sheet positions come from the layout tables:
                                                ' RORowNo 1 maps to sheet row 8, and FDDisplayNo 1
                                                ' maps to column 2, since column 1 holds the row
                                                ' number.
                                                iRowTmP = CInteger(drTmP("RORowNo"), 0) + 7
                                                iColTmP = CInteger(dtrT("FDDisplayNo"), 0) + 1

                                                Call ChangeFormulaToShow(strFormulaT, guiETBUID.ToString)
                                                ' The formula is turned into its shown form, then
                                                ' into Excel syntax, and each formula cell is locked
                                                ' so it is not editable once the sheet is protected.
                                                strFormulaT = FormatFormulaToExcel(strFormulaT)

                                                .Range(ChangCell(iRowTmP, iColTmP)).Formula = strFormulaT
                                                .Range(ChangCell(iRowTmP, iColTmP)).Locked = True
                                            End If  ' If Not (drTmP Is Nothing) Then
                                        End If  ' If Not (dtrT Is Nothing) Then
                                    End If
                                End If
                            Next
                        End If
                        ' Type-2 borders reach at least one page: 12 data rows with a page range
                        ' of 20 give 20 + 7 = 27. Other types use UsedRange's row count, which
                        ' equals the last used row because row 1 is already filled.
                        If iTBType = 2 Then
                            iRowCount = CInt(IIf(iRowCount > G_RegInfo.intSysPageRange, iRowCount, G_RegInfo.intSysPageRange))
                            iRowCount = iRowCount + 7
                        Else
                            iRowCount = .UsedRange.Rows.Count
                        End If
                        Call MyDebugTime(1, timeStart, timeNext, timeStep, "最终 sheet格式设置")

                        ' At this point iTop is the first row after the data, so each footer
                        ' starts one row below it.
                        Select Case strTableName
                            Case "表1"
                                iLeft = 1
                                iTop = iTop + 1
                                With .Range(ChangCell(iTop, iLeft))
                                    .Value = "评估机构: " & RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution"), ""))
                                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft '
                                End With
                                iTop = iTop + 1
                                With .Range(ChangCell(iTop, iLeft))
                                    .Value = "法定代表人: " _
                                              & RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIJuridicalPerson"), "")) & _
                                              "                                  项目负责人: " & _
                                              RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIFunctionary"), ""))
                                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft '
                                End With
                            Case "表2"
                                iLeft = 1
                                iTop = iTop + 1
                                With .Range(ChangCell(iTop, iLeft))
                                    .Value = "评估机构: " & RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution"), ""))
                                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft '
                                End With
                        End Select
                        ' Sheets other than "表1" and "表2" get the filler/evaluator and fill-date
                        ' lines only when their description contains one of the three listed
                        ' words.
                        If strTableName <> "表1" And strTableName <> "表2" Then
                            If strTableDescribe.IndexOf("汇总") <> -1 _
                            Or strTableDescribe.IndexOf("所有者权益") <> -1 _
                            Or strTableDescribe.IndexOf("资产减值准备") <> -1 Then
                                iLeft = 1
                                iTop = iTop + 1
                                With .Range(ChangCell(iTop, iLeft))
                                    .Value = "被评估单位填表人: " & strTableFiller & "                                  评估人员: " & strEvaluater
                                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft  ' 左对齐
                                End With
                                iTop = iTop + 1
                                With .Range(ChangCell(iTop, iLeft))
                                    .Value = "填表日期: " & strFillDate
                                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft  ' 左对齐
                                End With
                            End If
                        End If
                        ' Borders run from the header row to iRowCount across all report columns;
                        ' inner lines are added only when the range spans more than one row or
                        ' column.
                        iTop = 7 : iLeft = 1  ' 设置边框.. 
                        With .Range(ChangCell(iTop, iLeft), ChangCell(iRowCount, iRowStart))
                            .Borders.Weight = Excel.XlBorderWeight.xlThin
                            .Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                            If iRowCount > iTop Then
                                .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                            End If

                            If iRowStart > iLeft Then
                                .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                            End If
                        End With

                        Call MyDebugTime(1, timeStart, timeNext, timeStep, "画预定义 表格线")
                        ' "表2" is split into two printed pages at a row fixed per template name;
                        ' any other template name leaves iRow and iRight at 0, so the insertions
                        ' start at row 1.
                        If strTableName = "表2" Then
                            Dim strTemplate, strTemp As String
                            Dim iRow, iLeft2, iRight As Integer

                            strTemplate = RTrim(CString(G_DataSet.Tables("TemplateInf").Rows(0)("TEUName"), ""))
                            Select Case strTemplate
                                Case "新准则中评协格式" : iRow = 38 : iRight = 6
                                Case "新准则会计制度" : iRow = 51 : iRight = 8
                                Case "新会计制度" : iRow = 45 : iRight = 8
                                Case "标准会计制度" : iRow = 46 : iRight = 8
                            End Select
                            iLeft = 3 : iLeft2 = 7
                            ' Three rows are inserted after iRow; the institution line goes in the
                            ' middle one, and borders are cleared on all three.
                            .Range(iRow + 1 & ":" & iRow + 1).Insert()
                            .Range(iRow + 1 & ":" & iRow + 1).Insert()
                            .Range(iRow + 1 & ":" & iRow + 1).Insert()

                            .Range(ChangCell(iRow + 2, 1)).Value = "评估机构: " & RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution"), ""))
                            .Range(ChangCell(iRow + 2, 1)).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            .Range(ChangCell(iRow + 2, 1)).Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                            With .Range(ChangCell(iRow + 1, 1), ChangCell(iRow + 3, iRight))
                                .Borders.LineStyle = Excel.XlLineStyle.xlLineStyleNone
                            End With

                            ' After the step past those rows, a zero-height row is inserted and
                            ' its borders are cleared.
                            iRow = iRow + 3
                            .Range(iRow + 1 & ":" & iRow + 1).Insert()
                            .Range(iRow + 1 & ":" & iRow + 1).RowHeight = 0

                            With .Range(ChangCell(iRow + 1, 1), ChangCell(iRow + 1, iRight))
                                .Borders.LineStyle = Excel.XlLineStyle.xlLineStyleNone
                            End With
                            ' The sheet is activated first because the Select and Paste calls that
                            ' follow work on the active sheet.
                            .Activate()
                            '---------
                            .Range(iRow + 2 & ":" & iRow + 2).Insert()
                            .Range(iRow + 2 & ":" & iRow + 2).Insert()
                            .Range(iRow + 2 & ":" & iRow + 2).Insert()
                            .Range(iRow + 2 & ":" & iRow + 2).Insert()
                            .Range(iRow + 2 & ":" & iRow + 2).Insert()

                            .Range(iLeft & ":" & iLeft2).Select()
                            .Range(iLeft & ":" & iLeft2).Copy()
                            .Range(iRow + 2 & ":" & iRow + 2 + 5 - 1).Select()
                            .Paste()

                            ' iRow + 4 is the copy of row 5, so both page labels sit in the same
                            ' column of their own title block.
                            .Range(ChangCell(5, iRight)).Value = "共 2 页 第 1 页"
                            .Range(ChangCell(iRow + 2 + 2, iRight)).Value = "共 2 页 第 2 页"

                        End If
                        Call MyDebugTime(1, timeStart, timeNext, timeStep, "Page 设置")
                        ' 6.----
                        cpAllProcess.ConvertTitle = String.Format("正在转换 ......" & vbCrLf & "({1}/{2}) {0} 结束转换", strTableName, iTables + 1, cllExportTBList.Count)
                        cpAllProcess.ConvertSubPercent = 100

                        Call MyDebugTime(1, timeStart, timeNext, timeStep, "工作表保护 End")
                    End With
                    ' 释放一下内存.. 
                    strFoot = ""
                    strLR = ""
                    dvTemp.Dispose() : dvTemp = Nothing
                    Call MyDebugTime(-1, timeStart, timeNext, timeStep, "添加明细表,结束 ---(" & strTableName & ")")
                Next
                cpAllProcess.ConvertTitle = String.Format("正在保存 Excel 文件 ......" & vbCrLf & "'{0}'", strXlSFileName)
                cpAllProcess.ConvertPercent = iTables + 1

                ' The workbook is saved before the Finally block runs, which then closes it
                ' without saving.
                objWorP.Save() '
                cpAllProcess.ConvertTitle = String.Format("正在完成转换" & vbCrLf & "'{0}'", strXlSFileName)
                cpAllProcess.ConvertPercent = iTables + 2
                cpAllProcess.ConvertSubPercent = 100

                Call MyDebugTime(-2, timeStart, timeNext, timeStep, "结束 导出完成 End ***")

                Return 0
            Else  ' Excel 模版文件不存在
                Return 1
            End If
            ' **************************************************************************
        Catch excConLinks As COMException
            ' Any COM failure shows this message and returns -1; any other exception returns -1
            ' with no message.
            MsgBox("在导出明细表文件时请不要试图打开任何Excel文件！", MsgBoxStyle.Critical, "错误：")
            Return -1
        Catch exc As Exception
            ' 返回错误..
            Return -1
        Finally
            ' Cleanup runs on every return path: the progress window closes first, then the sheet,
            ' workbook and Excel application COM references are released in that order.
            If Not (arrData Is Nothing) Then
                arrData = Nothing
            End If
            If Not (cpAllProcess Is Nothing) Then
                cpAllProcess.Close()
                cpAllProcess.Dispose()

                cpAllProcess = Nothing
            End If
            If Not (objSheet Is Nothing) Then
                Call NAR(objSheet)
            End If
            If Not (objWorP Is Nothing) Then
                Try
                    ' Close(False) and Quit are each wrapped in their own Try, so a failure there
                    ' does not stop the COM objects from being released.
                    objWorP.Close(False)
                Catch could_be_ignore As Exception
                End Try
                Call NAR(objWorP)
            End If
            If Not (objApp Is Nothing) Then
                Try
                    objApp.Quit()
                Catch could_be_ignore As Exception
                End Try
                Call NAR(objApp)
            End If

            ' A non-zero id means a new Excel process was recorded after startup, and that process
            ' is ended here even if Quit did not close it.
            If intXLSProcID <> 0 Then
                Call KillNewXLSProcById(intXLSProcID)
            End If
            If Not (cllXLSP Is Nothing) Then
                cllXLSP = Nothing
            End If
            ' 释放内存..
            System.GC.Collect()
        End Try
    End Function
    ' ****************************************************************************************

#End Region

End Module
