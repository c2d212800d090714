' Imports an Excel workbook of per-table worksheets into the in-memory G_DataSet.
' ImportExcelFile_Income opens the file in a hidden Excel instance and checks the cover sheet, the
' report-type marker and the project number. Each worksheet is matched to a Receipts_Inf row
' through the GUID in its cell A1, and the user chooses from the matched names. For each chosen
' sheet whose Receipts_Inf row has RSType 1, the table's rows are replaced with the sheet's rows,
' and then its Table_FixRow rows are recomputed through CalFormula. Finally the RSType 3 formulas
' are gathered by RTUID and passed to ReGatherCalculate. The function returns 0 on success, 1 when
' the import is rejected or cancelled, and -1 on error; the Finally block releases the COM objects
' and ends the Excel process this call started.
Imports JRO.JetEngine

Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports ExpressionParser
Imports ExpressionParser.Expression
Partial Friend Module basExcelIO
#Region "常量定义"

#End Region
    ''' <summary>
    ''' Has no declared return type, so it returns Object holding 0, 1 or -1. A missing file returns
    ''' 1 before the Try block, so no Excel cleanup is needed on that path.
    ''' </summary>
    Public Function ImportExcelFile_Income(ByVal strXlSFileName As String)
        If Not System.IO.File.Exists(strXlSFileName) Then Return 1
        Dim MyArray As System.Array
        Dim arrRSNames As ArrayList
        Dim tmpDataRow As System.Data.DataRow
        Dim tmpDataColumn As System.Data.DataColumn
        Dim tmpRow As DataRow
        Dim tmpRowRelative As DataRow
        Dim tmpNewRow As DataRow
        Dim dtCoverWkSheet As DataTable
        Dim RowGuid As System.Guid
        Dim frmConvert As frmConvertProcess
        Dim frmSelectTable As frmTableSelect
        Dim blnDescision As Boolean
        Dim blnSame As Boolean = True
        Dim intMatchRowCls As Integer
        Dim intRows, intCols, intSelectedRow, intSelectedCol As Integer
        Dim intTotalRows As Integer
        Dim intCurRow As Integer
        Dim k As Integer
        Dim NextAlert As MsgBoxResult
        Dim intExcelCurRow As Integer
        Dim intTotalCols As Integer
        Dim UserSelect As MsgBoxResult
        Dim newMDIChildPrompt As frmPrompt
        Dim diagResult As DialogResult
        Dim strRow, strRowTmp As String
        Dim strSubjectNo, strCurSubjectNo As String
        Dim declinfSearchRelative() As DataRow
        Dim analysisDataRows() As DataRow
        Dim strRecName As String
        Dim tmpTrueDataRow() As DataRow
        Dim tmpobjTrueDataRow As DataRow
        Dim strData As String

#Region "Excel进程处理变量"
        Dim objExcel As Excel.Application = Nothing
        Dim objWorkBook As Excel.Workbook = Nothing
        Dim objWorkSheet As Excel.Worksheet = Nothing
        Dim objArrProcInSystem As ArrayList
        Dim intXLSProcID As Integer
#End Region
        Try
            arrRSNames = New ArrayList
            objArrProcInSystem = New ArrayList
            ' The list of running Excel processes is captured before Excel is created, and the new
            ' process ID is taken right after creation. This order lets the Finally block end only
            ' the process started here, not ones the user already had open.
            GetXLSProcInSystem(objArrProcInSystem)


            objExcel = New Excel.ApplicationClass
            ' Hidden, non-interactive and without alerts, so no Excel dialog can stall the
            ' automation.
            objExcel.DisplayAlerts = False
            objExcel.UserControl = False
            objExcel.Visible = False


            intXLSProcID = GetNewXLSProcessID(objArrProcInSystem)
            objWorkBook = objExcel.Workbooks.Open(strXlSFileName)
            ' The project number comes from the first row of INF_ProjectInf. If that table is
            ' empty, this throws and the general handler returns -1.
            Dim strLocalPrjNo As String = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectNo"), ""))

            ' A valid file needs at least the cover sheet plus one data sheet.
            If objWorkBook.Worksheets.Count >= 2 Then
                ' 工作表名="报表封面"
                Try
                    ' Looking up a missing sheet name raises a COMException. It is turned into
                    ' Nothing here so the user sees the format message, not the outer COM
                    ' handler's message.
                    objWorkSheet = CType(objWorkBook.Worksheets.Item(XLS_COVER_NAME), Excel.Worksheet)
                Catch exCover As System.Runtime.InteropServices.COMException
                    objWorkSheet = Nothing
                End Try
                If objWorkSheet Is Nothing Then
                    MsgBox("并非收益法明细表格式的Excel文件，不允许导入！", MsgBoxStyle.Exclamation, "收益法明细表导入")
                    Return 1
                End If
                ' The cover sheet must carry the XLS_COVER_INFO_DENOTE_MXB_INCOME marker in its
                ' hidden row, or the file is rejected.
                If Trim(CString(objWorkSheet.Range(ChangCell(XLS_COVER_HIDEROW0, XLS_COVER_RPTTYPECOL)).Value, "")) <> XLS_COVER_INFO_DENOTE_MXB_INCOME Then
                    MsgBox("并非收益法明细表格式的Excel文件，不允许导入！", MsgBoxStyle.Exclamation, "收益法明细表导入")
                    Return 1
                End If
                objWorkSheet = CType(objWorkBook.Worksheets.Item(2), Excel.Worksheet)
                UserSelect = MsgBoxResult.Yes
                ' A project-number mismatch only asks the user. Answering No skips all the work
                ' and returns 1 from the final Else.
                If Not strLocalPrjNo.Equals(RTrim(CString(objWorkSheet.Range(ChangCell(3, 256)).Value, ""))) Then
                    UserSelect = MsgBox("系统检测到明细表文件中项目编号与当前项目编号不一致，是否继续导入？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "明细表导入")
                End If
            Else
                MsgBox("并非导入格式的Excel文件，不允许导入！", MsgBoxStyle.Exclamation, "收益法明细表导入")
                Return 1
            End If
            If UserSelect = MsgBoxResult.Yes Then
                '选择临时底稿信息表中可以导入的
                For Each objWorkSheet In objWorkBook.Worksheets
                    '工作表名="报表封面"
                    If objWorkSheet.Name = XLS_COVER_NAME AndAlso objWorkSheet.Index = 2 Then Continue For
                    ' Only sheets flagged with 1 in cell (2,256) are offered. A sheet whose A1
                    ' GUID has no Receipts_Inf row is silently left out.
                    If objWorkSheet.Range(ChangCell(2, 256)).Value = 1 Then
                        RowGuid = GetGUIDByStr(Trim(CString(objWorkSheet.Range(ChangCell(1, 1)).Value, "")))
                        '依据文件标识从模板信息表中查找单元信息
                        tmpRow = G_DataSet.Tables("Receipts_Inf").Rows.Find(RowGuid)
                        If Not tmpRow Is Nothing Then arrRSNames.Add(RTrim(CString(tmpRow("RSName"), "")))
                        tmpRow = Nothing
                    End If
                Next
                '选择单元对话框
                frmSelectTable = New frmTableSelect(FORM_TBL_SELECT_FROM_XLSTABLES, arrRSNames, EVALUATE_MODE_PROCEEDS)
                If frmSelectTable.ShowDialog = Windows.Forms.DialogResult.OK Then
                    G_MainForm.Cursor = Cursors.WaitCursor
                    G_MainForm.Invalidate()
                    G_MainForm.Update()
                    If arrRSNames.Count > 0 Then
                        ' The progress maximum is the sheet count plus 2: ConvertPercent is set to
                        ' k for each sheet, and to k+2 when done.
                        frmConvert = New frmConvertProcess(arrRSNames.Count + 2)
                        frmConvert.ConvertTitle = "正在初始化 ......"
                        frmConvert.Show()
                        frmConvert.Refresh()
                        ' Sheet rows before row 8 are headers. Row 1 holds the column names, and
                        ' cell (1,256) holds the column count.
                        Const intActionCol As Integer = 8 'RowNo列
                        k = 0
                        intSelectedCol = 2
                        ' Collects the RTUIDs of formulas to recalculate once every sheet has been
                        ' imported.
                        Dim arrCalCulate As New Collection
                        NextAlert = MsgBoxResult.Yes
                        For Each objWorkSheet In objWorkBook.Worksheets

                            '工作表名="报表封面"
                            If objWorkSheet.Name = XLS_COVER_NAME Then Continue For
                            strRecName = ""
                            ' The same A1-GUID lookup as the first pass. It runs for every
                            ' non-cover sheet, and the RSName decides whether the sheet is
                            ' imported.
                            RowGuid = GetGUIDByStr(Trim(CString(objWorkSheet.Range(ChangCell(1, 1)).Value, "")))
                            '依据文件标识从模板信息表中查找单元信息
                            tmpRow = G_DataSet.Tables("Receipts_Inf").Rows.Find(RowGuid)
                            If Not tmpRow Is Nothing Then
                                strRecName = RTrim(CString(tmpRow("RSName"), ""))
                                intMatchRowCls = CInteger(tmpRow("RSType"), 0)
                                If arrRSNames.Contains(strRecName) Then

                                    k = k + 1
                                    intExcelCurRow = 1
                                    ' Range.Value on a multi-cell range returns a 1-based
                                    ' two-dimensional array. All later GetValue(row, col) calls
                                    ' therefore use sheet row and column numbers directly.
                                    intExcelCurRow = objWorkSheet.UsedRange.Rows.Count
                                    MyArray = objWorkSheet.Range(String.Format(XLS_ARRAYRANGE_CONST, "1", intExcelCurRow)).Value
                                    intTotalCols = CInteger(MyArray.GetValue(1, 256), 0)
                                    ' The prompt appears only when the sheet declares more columns
                                    ' than the table's column count minus two.
                                    If intTotalCols > G_DataSet.Tables(strRecName).Columns.Count - 2 Then
                                        ' The first oversized sheet always shows the prompt. Later
                                        ' ones show it again only if the user cleared blnSame;
                                        ' otherwise the previous NextAlert answer is reused. A
                                        ' dialog result other than Yes or No leaves NextAlert
                                        ' unchanged.
                                        If Not (blnDescision = True) Or (blnDescision = True And blnSame = False) Then
                                            newMDIChildPrompt = New frmPrompt(strRecName)
                                            diagResult = newMDIChildPrompt.ShowDialog()
                                            If diagResult = Windows.Forms.DialogResult.Yes Then
                                                NextAlert = MsgBoxResult.Yes
                                                blnSame = newMDIChildPrompt.blnSame
                                            ElseIf diagResult = Windows.Forms.DialogResult.No Then
                                                NextAlert = MsgBoxResult.No
                                                blnSame = newMDIChildPrompt.blnSame
                                            End If
                                            blnDescision = True
                                            newMDIChildPrompt.Dispose()
                                            newMDIChildPrompt = Nothing
                                        End If
                                    Else
                                        NextAlert = MsgBoxResult.Yes
                                    End If
                                    If NextAlert = MsgBoxResult.Yes Then
                                        frmConvert.ConvertTitle = String.Format("正在作导入准备 ......" + ControlChars.CrLf + "({1}/{2}) {0} ", strRecName, k, arrRSNames.Count)
                                        frmConvert.ConvertPercent = k
                                        ' Only RSType 1 tables are loaded row by row. For other
                                        ' types the user's answer changes only the progress text.
                                        If intMatchRowCls = 1 Then
                                            intCurRow = 0
                                            '按续接处理
                                            For Each tmpRowRelative In G_DataSet.Tables(strRecName).Select()
                                                tmpRowRelative.Delete()
                                            Next

                                            intSelectedRow = 0
                                            intTotalCols = CInteger(MyArray.GetValue(1, 256), 0)
                                            frmConvert.ConvertTitle = String.Format("正在导入数据 ......" + ControlChars.CrLf + "({1}/{2}) {0} 数据转换 ({3}/{4})", strRecName, k, arrRSNames.Count, 1, intExcelCurRow)
                                            frmConvert.ConvertSubPercent = 10

                                            ' Blank rows and rows flagged XLS_ROWFLAG_NOTDATA
                                            ' produce no record. Data rows get consecutive RowNo
                                            ' values, so sheet rows 8 blank, 9 data, 10 flagged
                                            ' total and 11 data become RowNo 1 and 2.
                                            For intRows = intActionCol To intExcelCurRow
                                                strData = ""
                                                For intCols = 2 To intTotalCols
                                                    strData = strData & CString(MyArray.GetValue(intRows, intCols), "")
                                                Next
                                                If Trim(strData) <> "" Then
                                                    If CInteger(MyArray.GetValue(intRows, XLS_ROWFLAG_NOTDATA_SAVECOL), 0) = XLS_ROWFLAG_NOTDATA Then
                                                        '说明该行为金额合计行,该行DataTable表中不存在
                                                    Else
                                                        intSelectedRow = intSelectedRow + 1
                                                        ' From the first data row onward, intTotalCols holds
                                                        ' the table's column count. That count, not the
                                                        ' sheet's, then bounds the blank-row test for later
                                                        ' rows.
                                                        intTotalCols = G_DataSet.Tables(strRecName).Columns.Count
                                                        ' Because all earlier rows were marked Deleted and
                                                        ' RowNo values only increase, this lookup normally
                                                        ' finds nothing, so a new row is built.
                                                        tmpTrueDataRow = G_DataSet.Tables(strRecName).Select("RowNo=" & intSelectedRow)
                                                        If tmpTrueDataRow Is Nothing OrElse tmpTrueDataRow.Length < 1 Then
                                                            tmpNewRow = G_DataSet.Tables(strRecName).NewRow
                                                            tmpNewRow("RowID") = Guid.NewGuid()
                                                            tmpNewRow("RowNo") = intSelectedRow
                                                            intCols = 2
                                                            ' Walks the header row from column 2 up to the first
                                                            ' blank header. Each header is matched against the
                                                            ' right-trimmed column names by linear search, and a
                                                            ' header with no matching column is ignored.
                                                            Do While Trim(CString(MyArray.GetValue(1, intCols), "")) <> ""
                                                                strCurSubjectNo = Trim(CString(MyArray.GetValue(1, intCols), ""))
                                                                For Each tmpDataColumn In G_DataSet.Tables(strRecName).Columns
                                                                    If RTrim(tmpDataColumn.ColumnName) = strCurSubjectNo Then
                                                                        tmpDataColumn = G_DataSet.Tables(strRecName).Columns.Item(strCurSubjectNo)
                                                                        Exit For
                                                                    Else
                                                                        tmpDataColumn = Nothing
                                                                        Continue For
                                                                    End If
                                                                Next
                                                                If Not tmpDataColumn Is Nothing Then
                                                                    ' An empty cell leaves the new row's field at its
                                                                    ' default, not 0.
                                                                    If Not MyArray.GetValue(intRows, intCols) Is Nothing Then
                                                                        ' The 项目 column stores text. A value over 100
                                                                        ' characters keeps only its first 99, so 150
                                                                        ' characters become 99. Every other matched column
                                                                        ' is converted with CDouble, with 0 as the fallback.
                                                                        If strCurSubjectNo = "项目" Then
                                                                            strRow = RTrim(CString(MyArray.GetValue(intRows, intCols), ""))
                                                                            If strRow.Length > 100 Then
                                                                                strRow = strRow.Substring(0, 99)
                                                                            End If
                                                                            tmpNewRow.Item(strCurSubjectNo) = strRow
                                                                        Else
                                                                            tmpNewRow.Item(strCurSubjectNo) = CDouble(MyArray.GetValue(intRows, intCols), 0.0#)
                                                                        End If
                                                                    End If
                                                                End If
                                                                tmpDataRow = Nothing
                                                                intCols = intCols + 1
                                                            Loop
                                                            ' The row is added to the table as a new row,
                                                            ' alongside the rows marked Deleted above.
                                                            G_DataSet.Tables(strRecName).Rows.Add(tmpNewRow)
                                                            tmpNewRow = Nothing
                                                        Else
                                                            For intCols = 2 To intTotalCols
                                                                tmpDataColumn = G_DataSet.Tables(strRecName).Columns(intCols)
                                                                If Not MyArray.GetValue(intRows, intCols) Is Nothing Then
                                                                    If tmpDataColumn.ColumnName = "项目" Then
                                                                        strRowTmp = RTrim(CString(MyArray.GetValue(intRows, intCols), ""))
                                                                        If strRowTmp.Length > 100 Then
                                                                            strRowTmp = strRowTmp.Substring(0, 99)
                                                                        End If
                                                                        tmpNewRow.Item(strCurSubjectNo) = strRowTmp
                                                                    Else
                                                                        tmpNewRow.Item(strCurSubjectNo) = CDouble(MyArray.GetValue(intRows, intCols), 0.0#)
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                End If
                                                ' Progress refreshes every tenth sheet row and moves
                                                ' within 10 to 80 percent. For example, row 50 of
                                                ' 200 gives 10 + 3500/200 = 27.5.
                                                If intRows Mod 10 = 0 Then
                                                    frmConvert.ConvertTitle = String.Format("正在导入数据 ......" + ControlChars.CrLf + "({1}/{2}) {0} 数据转换 ({3}/{4})", strRecName, k, arrRSNames.Count, intRows, intExcelCurRow)
                                                    frmConvert.ConvertSubPercent = 10 + ((intRows * 70) / intExcelCurRow)
                                                End If
                                            Next
                                            '处理特殊行
                                            analysisDataRows = G_DataSet.Tables("Table_FixRow").Select(String.Format("{0}='{1}'", "RSUID", RowGuid), "RowNo")
                                            If analysisDataRows.Length > 0 Then
                                                '先处理求和行
                                                For Each tmpRowRelative In analysisDataRows
                                                    declinfSearchRelative = G_DataSet.Tables("Receipts_RelationInf").Select(String.Format("{0}='{1}' and {2}='{3}'", "RWUID", tmpRowRelative("RowID"), "RTFormulaUse", 1))
                                                    If declinfSearchRelative.Length > 0 Then
                                                        '该特殊行定义了合计行
                                                        For Each tmpDataColumn In G_DataSet.Tables("Table_FixRow").Columns
                                                            ' RowID, RowNo, RSUID and the 项目 text column are
                                                            ' kept; every other column is treated as a value
                                                            ' column.
                                                            If tmpDataColumn.ColumnName <> "RowID" AndAlso tmpDataColumn.ColumnName <> "RowNo" AndAlso tmpDataColumn.ColumnName <> "RSUID" _
                                                                AndAlso tmpDataColumn.ColumnName <> "项目" Then
                                                                '将主表单元格置为空值
                                                                tmpRowRelative.Item(tmpDataColumn) = DBNull.Value
                                                            End If
                                                        Next
                                                    End If
                                                Next

                                                '处理经计算行
                                                For Each tmpobjTrueDataRow In analysisDataRows
                                                    tmpTrueDataRow = G_DataSet.Tables("Receipts_RelationInf").Select(String.Format("{0}='{1}' and {2}='{3}'", "RWUID", tmpobjTrueDataRow("RowID"), "RTFormulaUse", 1))
                                                    If tmpTrueDataRow.Length > 0 Then
                                                        For Each tmpRowRelative In tmpTrueDataRow
                                                            intMatchRowCls = CInteger(tmpRowRelative("RTCol"), 0)
                                                            ' Only relations with RTCol 4 are evaluated. The
                                                            ' formula runs once per value column, with that
                                                            ' column name, so each column is aggregated
                                                            ' separately. If several relations match one row,
                                                            ' the last one's results remain.
                                                            If intMatchRowCls = 4 Then
                                                                For Each tmpDataColumn In G_DataSet.Tables("Table_FixRow").Columns
                                                                    If tmpDataColumn.ColumnName <> "RowID" AndAlso tmpDataColumn.ColumnName <> "RowNo" AndAlso tmpDataColumn.ColumnName <> "RSUID" _
                                                                        AndAlso tmpDataColumn.ColumnName <> "项目" Then
                                                                        '主表单元格赋值
                                                                        tmpobjTrueDataRow.Item(tmpDataColumn) = CalFormula((Trim(CString(tmpRowRelative("RTFormula"), ""))), tmpDataColumn.ColumnName, strRecName)
                                                                    End If
                                                                Next
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                    ' Reached for every chosen sheet, including ones skipped by a
                                    ' No answer or a type other than 1, so the progress still
                                    ' completes.
                                    frmConvert.ConvertTitle = String.Format("正在完成导入 ......" + ControlChars.CrLf + "({1}/{2}) {0} ", strRecName, k, arrRSNames.Count)
                                    frmConvert.ConvertSubPercent = 100
                                    MyArray = Nothing
                                End If
                            End If
                            tmpRow = Nothing
                        Next

                        '导入计算
                        analysisDataRows = G_DataSet.Tables("Receipts_Inf").Select(String.Format("{0}='{1}'", "RSType", 3))
                        If analysisDataRows.Length > 0 Then
                            For Each tmpNewRow In analysisDataRows
                                tmpTrueDataRow = G_DataSet.Tables("Receipts_RelationInf").Select(String.Format("{0}='{1}' and {2}='{3}' and {4}='{5}'", "RSUID", tmpNewRow("RSUID"), "RTFormulaUse", 1, "RTFormulaArea", 2))
                                If tmpTrueDataRow.Length > 0 Then
                                    For Each tmpRowRelative In tmpTrueDataRow
                                        arrCalCulate.Add(tmpRowRelative("RTUID"))
                                    Next
                                End If
                            Next
                        End If
                        ' ReGatherCalculate runs only when something was queued, and its return
                        ' value changes nothing here.
                        If arrCalCulate.Count > 0 AndAlso ReGatherCalculate(arrCalCulate, G_DataSet, 0) = 0 Then
                        End If
                    Else
                        ' Cancelling the table dialog returns 1; the Finally block still closes
                        ' the workbook and Excel.
                        Return 1  '用户取消
                    End If
                Else
                    Return 1  '用户取消
                End If
                ' Setting ConvertPercent to k+2 fills the bar to the maximum given when the
                ' progress form was created.
                frmConvert.ConvertTitle = String.Format("导入完成" + ControlChars.CrLf + "'{0}'", strXlSFileName)
                frmConvert.ConvertPercent = k + 2
                frmConvert.ConvertSubPercent = 100
                frmConvert.Hide()
                Return 0
            Else
                Return 1
            End If
#Region "异常处理代码"
        Catch com As System.Runtime.InteropServices.COMException
            ' Any COM failure during the import lands here with this message and returns -1.
            MsgBox("在导入明细表文件时请不要试图打开任何Excel文件！", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "错误：")
            Return -1
        Catch ex As Exception
            MsgBox("收益法明细表导入发生错误！", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "收益法明细表导入")
            Return -1
        Finally
            ' The Finally block runs for every return inside Try, including the early rejections.
            ' COM objects are released from worksheet to workbook to application.
            If Not frmSelectTable Is Nothing Then
                frmSelectTable.Dispose()
                frmSelectTable = Nothing
            End If
            If Not MyArray Is Nothing Then MyArray = Nothing
            If Not arrRSNames Is Nothing Then
                arrRSNames.Clear()
                arrRSNames = Nothing
            End If
            If Not frmConvert Is Nothing Then
                frmConvert.Close()
                frmConvert.Dispose()
                frmConvert = Nothing
            End If
            If Not objWorkSheet Is Nothing Then
                NAR(objWorkSheet)
            End If
            If Not objWorkBook Is Nothing Then
                Try
                    ' Closes without saving. Failures from Close and Quit are swallowed so the
                    ' release and process cleanup still run.
                    objWorkBook.Close(False)
                Catch ex As Exception

                End Try
                NAR(objWorkBook)
            End If
            If Not objExcel Is Nothing Then
                Try
                    objExcel.Quit()
                Catch ex As Exception

                End Try
                NAR(objExcel)
            End If
            ' An Integer used as a condition is True when nonzero, so when no new process ID was
            ' found, no process is ended.
            If intXLSProcID Then
                KillNewXLSProcById(intXLSProcID)
            End If
            objArrProcInSystem = Nothing
            GC.Collect()
#End Region
        End Try
    End Function
    ''' <summary>
    ''' Evaluates a formula only if it starts with "="; any other text returns 0. Each variable that
    ''' holds "!" adds one positional parameter, in the order GetVariables returns them.
    ''' </summary>
    Private Function CalFormula(ByVal strFormula As String, ByVal strColName As String, ByVal strTbName As String) As Double
        Dim exp As New ExpressionParser.Expression.ExpressionParser()
        Dim tmpTrueDataRow As DataRow
        Dim result As Double = 0.0#
        Dim tmpParameters As ArrayList
        Dim alstVariables As ArrayList
        Dim intPos As Integer
        Dim intLocationRowNo, intLocationColNo As Integer
        Dim tmpStr As String
        Dim guidRS As System.Guid
        Dim tmpObjRowRelative As DataRow
        Dim tmpFixrowRow As DataRow

        Try
            result = 0
            alstVariables = New ArrayList
            tmpParameters = New ArrayList
            If strFormula.StartsWith("=") Then
                alstVariables = exp.GetVariables(strFormula)
                If Not alstVariables Is Nothing Then
                    For intPos = 0 To alstVariables.Count - 1
                        tmpStr = CStr(alstVariables.Item(intPos))
                        ' A variable is split at "!". The text before it is a GUID, and the text
                        ' after it is read as an integer. Because IndexOf is 0-based and Mid is
                        ' 1-based, position + 2 starts right after "!", so for "X!4", IndexOf
                        ' gives 1 and Mid from 3 yields "4".
                        intLocationRowNo = tmpStr.IndexOf("!")
                        If intLocationRowNo > 0 Then
                            guidRS = GetGUIDByStr(Left(tmpStr, intLocationRowNo))
                            intLocationColNo = CInteger(Mid(tmpStr, intLocationRowNo + 2), 0)
                            tmpObjRowRelative = G_DataSet.Tables("Receipts_RowInf").Rows.Find(guidRS)
                            If Not tmpObjRowRelative Is Nothing Then
                                ' A GUID found in Receipts_RowInf adds a parameter only when
                                ' RWSpecialRow is 8. That parameter is the same-named column of
                                ' the matching Table_FixRow row, with DBNull read as 0. A row of
                                ' any other kind adds nothing.
                                Select Case CInteger(tmpObjRowRelative("RWSpecialRow"), 0)
                                    Case 8
                                        tmpFixrowRow = G_DataSet.Tables("Table_FixRow").Rows.Find(guidRS)
                                        If Not tmpFixrowRow Is Nothing Then
                                            If tmpFixrowRow(strColName) Is DBNull.Value Then
                                                tmpParameters.Add(0)
                                            Else
                                                tmpParameters.Add(tmpFixrowRow(strColName))
                                            End If
                                        End If
                                        tmpFixrowRow = Nothing
                                End Select
                                tmpObjRowRelative = Nothing
                            Else
                                Select Case intLocationColNo
                                    ' A GUID not found in Receipts_RowInf, with number 4, becomes
                                    ' the comma-joined values of strColName across the table's
                                    ' non-deleted rows. Rows holding 5, null and 7 give "5,0,7".
                                    ' An empty table gives "0".
                                    Case 4
                                        tmpStr = ""
                                        For Each tmpTrueDataRow In G_DataSet.Tables(strTbName).Rows
                                            If tmpTrueDataRow.RowState <> DataRowState.Deleted Then
                                                If tmpTrueDataRow(strColName) Is DBNull.Value Then
                                                    tmpStr = tmpStr & "," & 0
                                                Else
                                                    tmpStr = tmpStr & "," & tmpTrueDataRow(strColName)
                                                End If
                                            End If
                                        Next
                                        tmpTrueDataRow = Nothing
                                        If tmpStr <> "" Then
                                            ' Removes the leading comma added before the first
                                            ' value.
                                            tmpStr = tmpStr.Remove(0, 1)
                                        Else
                                            tmpStr = 0
                                        End If
                                        tmpParameters.Add(tmpStr)
                                End Select
                            End If
                        End If
                    Next
                    ' The expression result is converted to Double. If anything fails, the handler
                    ' below only logs the error, so the caller receives 0.
                    result = CDbl(exp.Evaluate(strFormula, tmpParameters))
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            WriteDebugInformation("CalFormula 出错！", enumDebugInfo.DebugError)
        Finally
            alstVariables = Nothing
            tmpParameters = Nothing
        End Try
        Return result
    End Function

End Module
