' Loads a declaration-form Excel workbook back into the tables of a DataSet through Excel
' automation. FromExcelFile starts its own hidden Excel instance, checks a marker on the cover
' sheet and that worksheet 2 carries the current template GUID, then walks worksheets 2 to
' Count-1, reading each into a two-dimensional array whose row 1 holds FieldInf GUIDs column by
' column. Each sheet is matched to a TableInf row, and its TBType chooses how cells reach the
' table: rebuild every row, refill existing rows by COSRowNo, or refill only rows that RowInf
' marks editable. A progress form reports the work, and the Finally block closes the workbook,
' quits Excel and ends the Excel process started here.
Imports System.Runtime.InteropServices
Imports CommonModule = WELSALIA.basCommon

Partial Module basExcelIO

#Region "Import DataSet From Excel File"

    '从Excel文件输入数据
    '返回值: object 0成功，-1错误，1取消
    '       frmConvertProcess (form) 进度报告窗体对象
    Public Function FromExcelFile(ByVal strXlSFileName As String, ByRef dsImport As DataSet)
        ' Filled by one Range.Value read per sheet; Excel returns a 1-based array indexed (row,
        ' column), and empty cells come back as Nothing, which the header and cell tests below
        ' rely on.
        Dim aryXLSData As Array = Nothing
        ' Snapshot of the Excel process IDs that exist before this method starts Excel, so the new
        ' one can be told apart.
        Dim aryXLSProc As ArrayList '已存在的XLS进程号
        Dim drNewData As DataRow, dcDestC As DataColumn, drField As DataRow, drOldData As DataRow
        ' Stays 0 when no new process is identified, and then the Finally block kills nothing.
        Dim intNewXLSProcID As Integer     '本程序启动的XLS进程号
        Dim XLSApp As Excel.Application = Nothing '默认: Nothing
        Dim XLSWBs As Excel.Workbook = Nothing  'XLS工作薄对象
        Dim XLSWS As Excel.Worksheet = Nothing  'XLS工作页
        Dim intRowCount As Integer
        Dim intColumnCount As Integer
        Dim intDataStartColumn As Integer
        Dim intDataStartRow As Integer
        Dim Ri As Integer, Ci As Integer, Ti As Integer
        Dim gidTableID As Guid
        Dim rowTableInf As DataRow, drYS As DataRow()
        Dim tblTableInf As DataTable
        Dim strTableName As String, strDestColumnName As String
        Dim intTableType As Integer
        ' Ordinal of the table column whose field has FDAnalysisUsed 4096; 0 means no such column
        ' and skips the CalcZL pass after a type 2 sheet.
        Dim intZeroColumn As Integer
        Dim xproTransfer As frmConvertProcess      '数据转换进度报告
        Dim intConvertPercent As Integer     '转换的总百分数
        ' Number of sheets the loop below visits, used as the total in the progress titles.
        Dim intConvertCount As Integer       '将要转换的项个数
        Dim intTemp As Integer, strTemp As String
        Dim intVersion As Integer            '版本号
        Dim guid_Curr As New Guid     '当前模版ID
        Try
            If System.IO.File.Exists(strXlSFileName) Then
                aryXLSProc = New ArrayList
                ' The snapshot must be taken before New Excel.Application and GetNewXLSProcessID
                ' called after it; swapping the order would leave no way to pick out the instance
                ' created here.
                GetXLSProcInSystem(aryXLSProc)
                XLSApp = New Excel.Application
                ' With alerts and user control off, Excel raises no prompts in the hidden instance
                ' and the workbook is closed without a save question.
                XLSApp.DisplayAlerts = False
                XLSApp.UserControl = False
                XLSApp.Visible = False
                intNewXLSProcID = GetNewXLSProcessID(aryXLSProc)
                XLSWBs = XLSApp.Workbooks.Open(strXlSFileName)
                ' Current template GUID from the global DataSet; an empty TemplateInf table throws
                ' here and ends in the -1 branch.
                guid_Curr = CType(G_DataSet.Tables("TemplateInf").Rows(0)("TEUID"), Guid)
                '验证数据文件正确性
                If XLSWBs.Worksheets.Count >= 2 Then
                    XLSWS = XLSWBs.Worksheets(XLS_COVER_NAME)
                    If XLSWS Is Nothing Then
                        Throw New Exception
                    Else
                        ' The trimmed text of the cover marker cell must equal
                        ' XLS_COVER_INFO_DENOTE_SBB; returning 1 here still runs the Finally
                        ' block, so Excel is shut down on every early return.
                        If Trim(CommonModule.CString(XLSWS.Range(ChangCell(XLS_COVER_HIDEROW0, XLS_COVER_RPTTYPECOL)).Value, "")) <> XLS_COVER_INFO_DENOTE_SBB Then
                            MsgBox("并非申报表格式的Excel文件，不允许导入！", MsgBoxStyle.Exclamation, "申报表导入")
                            Return 1
                        End If
                    End If
                    XLSWS = XLSWBs.Worksheets(2)
                    ' Guid.ToString gives the lowercase hyphenated form and String.Equals is
                    ' case-sensitive, so the cell text must match that exact form after trimming.
                    If Not guid_Curr.ToString.Equals(Trim(CommonModule.CString(XLSWS.Range(ChangCell(2, 1)).Value, ""))) Then
                        MsgBox("申报表文件导入失败：不同模版之间不允许导入 ！", MsgBoxStyle.Exclamation, "申报表导入")
                        Return 1
                    End If
                Else
                    MsgBox("并申报表文件格式的Excel文件，不允许导入！", MsgBoxStyle.Exclamation, "申报表导入")
                    Return 1
                End If
                '进度报告窗体
                intConvertCount = XLSWBs.Worksheets.Count - 2
                xproTransfer = New frmConvertProcess(intConvertCount)
                xproTransfer.ConvertTitle = "正在初始化 ......"
                xproTransfer.Show()
                xproTransfer.Refresh()
                ' The last worksheet is never read as a table sheet.
                For Ti = 2 To XLSWBs.Worksheets.Count - 1
                    XLSWS = XLSWBs.Worksheets(Ti)
                    With XLSWS
                        strTableName = ""
                        ' Cell (1, 1) of each table sheet names its TableInf row by GUID; a sheet
                        ' whose GUID has no TableInf row is skipped without any change.
                        gidTableID = CommonModule.GetGUIDByStr(Trim(CommonModule.CString(.Range(ChangCell(1, 1)).Value, "")))
                        rowTableInf = dsImport.Tables("TableInf").Rows.Find(gidTableID)
                        If rowTableInf IsNot Nothing Then
                            strTableName = Trim(CStr(rowTableInf("TBUName")))
                            intTableType = CommonModule.CInteger(rowTableInf("TBType"), 0)
                            intDataStartRow = 1
                            ' Rows to read are the larger of the used range's row count and the
                            ' number stored at (1, 255); for example 120 used rows and a stored
                            ' 100 give 120.
                            intDataStartRow = IIf(.UsedRange.Rows.Count > _
                                CommonModule.CInteger(.Range(ChangCell(1, 255)).Value, 0), _
                                .UsedRange.Rows.Count, _
                                CommonModule.CInteger(.Range(ChangCell(1, 255)).Value, 0))
                            ' Reading the whole block in one call makes every later cell access a
                            ' local array lookup instead of a COM call into Excel.
                            aryXLSData = .Range(String.Format(XLS_ARRAYRANGE_CONST, "1", intDataStartRow)).Value
                            xproTransfer.ConvertTitle = String.Format("正在作导入准备 ......" & vbCrLf & "({1}/{2}) {0} ", strTableName, Ti - 1, intConvertCount)
                            ' The main progress bar moves by sheet, the sub bar by row within the
                            ' sheet.
                            xproTransfer.ConvertPercent = Ti - 1
                            If intTableType = 2 Then    '财务
                                intZeroColumn = 0   '原始行次列
                                '//清除所有数据行内容
                                For Each drOldData In dsImport.Tables(strTableName).Select()
                                    drOldData.Delete()
                                Next
                                If CommonModule.CInteger(aryXLSData.GetValue(1, 255), 0) = 0 Then
                                    '标记指示无行数，以XLS工作页最大记录行数为准
                                    intDataStartRow = XLSWS.UsedRange.Rows.Count
                                Else
                                    '以标记指示行数为准
                                    intDataStartRow = CommonModule.CInteger(aryXLSData.GetValue(1, 255), 0) - 1
                                End If
                                ' This is the row bound the loop uses: the larger of the used row
                                ' count and the stored row number at (1, 255); for example 90 used
                                ' rows and a stored 60 give 90.
                                intDataStartRow = IIf(.UsedRange.Rows.Count > _
                                     CommonModule.CInteger(aryXLSData.GetValue(1, 255), 0), _
                                     .UsedRange.Rows.Count, _
                                     CommonModule.CInteger(aryXLSData.GetValue(1, 255), 0))       '数据行数
                                ' The column count for the blank-row test comes from (1, 256) of
                                ' the sheet.
                                intColumnCount = CommonModule.CInteger(aryXLSData.GetValue(1, 256), 0)                 '数据列数
                                xproTransfer.ConvertTitle = String.Format("正在导入数据 ......" & vbCrLf _
                                                                         & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTableName, Ti - 1, intConvertCount, 1, intDataStartRow)
                                xproTransfer.ConvertSubPercent = 10
                                intConvertPercent = 0
                                ' Data starts at sheet row 8; rows above it hold the field GUIDs
                                ' in row 1 and the header area.
                                For Ri = 8 To intDataStartRow     '原始始行, 即数据起始行
                                    strTemp = ""
                                    ' Cells from column 2 onward are concatenated so that a row is
                                    ' treated as blank only when all of them are empty after
                                    ' trimming.
                                    For Ci = 2 To intColumnCount             '原始始列，即数据起始列，默认为 -1
                                        strTemp = strTemp & CommonModule.CString(aryXLSData.GetValue(Ri, Ci), "")
                                    Next Ci
                                    If Trim(strTemp) <> "" Then
                                        ' Rows whose flag column holds XLS_ROWFLAG_NOTDATA are
                                        ' skipped and do not use up a row number.
                                        If CommonModule.CInteger(aryXLSData.GetValue(Ri, XLS_ROWFLAG_NOTDATA_SAVECOL), 0) = XLS_ROWFLAG_NOTDATA Then     '行合计
                                        Else
                                            ' The counter, not the sheet row, becomes COSRowNo, so
                                            ' numbers stay dense: data at sheet rows 8 and 10 with
                                            ' row 9 blank gives COSRowNo 1 and 2.
                                            intConvertPercent = intConvertPercent + 1
                                            ' From the next row on, the blank-row test spans the
                                            ' DataTable's column count instead of the value read
                                            ' from (1, 256).
                                            intColumnCount = dsImport.Tables(strTableName).Columns.Count
                                            ' An existing row that already has this COSRowNo is
                                            ' left untouched and no new row is added for the sheet
                                            ' row.
                                            drYS = dsImport.Tables(strTableName).Select("COSRowNo=" & intConvertPercent)
                                            If drYS Is Nothing OrElse drYS.Length < 1 Then
                                                drNewData = dsImport.Tables(strTableName).NewRow
                                                drNewData("COSRowID") = System.Guid.NewGuid
                                                drNewData("COSRowNo") = intConvertPercent
                                                Ci = 2                          '原始始列，即数据起始列
                                                ' Columns are walked from 2 until the first empty
                                                ' header cell in row 1, so a gap in the header ends
                                                ' the mapping for that row.
                                                While aryXLSData.GetValue(1, Ci) IsNot Nothing
                                                    ' Each header cell is a FieldInf primary key; a
                                                    ' header with no FieldInf row is passed over and the
                                                    ' loop moves to the next column.
                                                    drField = dsImport.Tables("FieldInf").Rows.Find(CommonModule.GetGUIDByStr(Trim(CommonModule.CString(aryXLSData.GetValue(1, Ci), ""))))
                                                    strDestColumnName = ""
                                                    If drField IsNot Nothing Then
                                                        strDestColumnName = RTrim(CStr(drField("FDName")))
                                                        ' A field flagged 4096 records its FDDisplayNo as
                                                        ' the column ordinal for the CalcZL pass after the
                                                        ' rows are loaded.
                                                        If CommonModule.CInteger(drField("FDAnalysisUsed"), 0) = 4096 Then
                                                            intZeroColumn = CommonModule.CInteger(drField("FDDisplayNo"), 0)    '原始行次列
                                                        End If
                                                        ' The destination column is matched by name with
                                                        ' trailing spaces ignored on both sides; when no
                                                        ' name matches, dcDestC ends as Nothing and the cell
                                                        ' is skipped.
                                                        For Each dcDestC In dsImport.Tables(strTableName).Columns
                                                            If RTrim(dcDestC.ColumnName) = strDestColumnName Then
                                                                dcDestC = dsImport.Tables(strTableName).Columns(strDestColumnName)
                                                                Exit For
                                                            Else
                                                                dcDestC = Nothing
                                                            End If
                                                        Next
                                                        If dcDestC IsNot Nothing Then   '有此ＤＳ列
                                                            ' An empty cell leaves the new row's column at its
                                                            ' default, since nothing is written.
                                                            If aryXLSData.GetValue(Ri, Ci) IsNot Nothing Then
                                                                If dcDestC.DataType.Name = "DateTime" Then
                                                                    Try
                                                                        ' A value Excel does not return as a date fails the
                                                                        ' cast and is dropped silently, so the column keeps
                                                                        ' its default in type 2 tables.
                                                                        drNewData(strDestColumnName) = CType(aryXLSData.GetValue(Ri, Ci), DateTime)
                                                                    Catch ex As InvalidCastException
                                                                        'System.InvalidCastException: 从类型“System.String”到类型“System.DateTime”的转换无效
                                                                    End Try
                                                                ElseIf dcDestC.DataType.Name = "Int16" OrElse dcDestC.DataType.Name = "Int32" OrElse dcDestC.DataType.Name = "Int64" OrElse dcDestC.DataType.Name = "Integer" Then
                                                                    ' Integer columns take the value through
                                                                    ' CommonModule.CInteger with 0 as the fallback
                                                                    ' argument; Double columns below use CDouble the
                                                                    ' same way, and column types not listed are not
                                                                    ' written.
                                                                    drNewData(strDestColumnName) = CommonModule.CInteger(aryXLSData.GetValue(Ri, Ci), 0)
                                                                ElseIf dcDestC.DataType.Name = "Double" Then
                                                                    drNewData(strDestColumnName) = CommonModule.CDouble(aryXLSData.GetValue(Ri, Ci), 0)
                                                                ElseIf dcDestC.DataType.Name = "String" Then
                                                                    ' An FDTextLength of 0 makes the limit 0, so any
                                                                    ' non-empty value is stored as an empty string.
                                                                    strTemp = RTrim(CommonModule.CString(aryXLSData.GetValue(Ri, Ci), ""))
                                                                    If strTemp.Length > CommonModule.CInteger(drField("FDTextLength"), 0) Then
                                                                        ' Values longer than FDTextLength are cut to
                                                                        ' FDTextLength characters, so with a length of
                                                                        ' 10 a 12-character value keeps 10.
                                                                        strTemp = strTemp.Substring(0, CommonModule.CInteger(drField("FDTextLength"), 0))
                                                                    End If
                                                                    drNewData(strDestColumnName) = strTemp
                                                                End If
                                                            End If
                                                        Else
                                                            '错误
                                                        End If
                                                    Else
                                                        '错误
                                                    End If
                                                    drField = Nothing
                                                    Ci = Ci + 1
                                                End While
                                                ' Every imported row is stamped with the Import
                                                ' source, a fixed description and state 0.
                                                drNewData("COSDataSource") = ENU_DataSource.Import
                                                drNewData("COSDataDescribe") = "xls文件导入数据"
                                                drNewData("COSRowState") = 0
                                                dsImport.Tables(strTableName).Rows.Add(drNewData)
                                                drNewData = Nothing
                                            Else
                                                '2004.6.7 : 情况很讨厌: 在Excel中删除含数据的范围时可能导致先后数据的 COSRowNo 不统一
                                            End If
                                        End If
                                    End If
                                    ' The title and sub bar are refreshed every tenth sheet row;
                                    ' the sub bar runs from 10 to 80, so row 50 of 100 gives 10 +
                                    ' 50 * 70 / 100 = 45.
                                    If Ri Mod 10 = 0 Then
                                        xproTransfer.ConvertTitle = String.Format("正在导入数据 ......" & vbCrLf _
                                                                    & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTableName, Ti - 1, intConvertCount, Ri, intDataStartRow)
                                        xproTransfer.ConvertSubPercent = 10 + (Ri * 70) / intDataStartRow
                                    End If
                                Next
                                ' Only when a 4096 field was found, the table has rows and the
                                ' project benchmark date is set, the column after intZeroColumn is
                                ' filled from CalcZL of each row's date and the benchmark.
                                If intZeroColumn > 0 Then
                                    If dsImport.Tables(strTableName).Rows.Count > 0 Then
                                        If Not IsDBNull(dsImport.Tables("INF_ProjectInf").Rows(0)("PIBenchmark")) Then
                                            Dim dtmBench As DateTime
                                            dtmBench = CType(dsImport.Tables("INF_ProjectInf").Rows(0)("PIBenchmark"), DateTime)
                                            For Each drzl As DataRow In dsImport.Tables(strTableName).Rows
                                                ' Rows deleted at the start of the sheet are still
                                                ' in the collection; reading their items would
                                                ' throw, so they are passed over.
                                                If drzl.RowState = DataRowState.Deleted Then
                                                    Continue For
                                                End If
                                                If Not IsDBNull(drzl.Item(intZeroColumn)) Then
                                                    ' Columns are addressed by ordinal, so FDDisplayNo
                                                    ' of the 4096 field must equal that column's
                                                    ' position and the result column must follow it; a
                                                    ' row with no date gets an empty string.
                                                    drzl.Item(intZeroColumn + 1) = CalcZL(CType(drzl.Item(intZeroColumn), DateTime), dtmBench)
                                                Else
                                                    drzl.Item(intZeroColumn + 1) = ""
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            ElseIf intTableType = 1 Then    '半财务
                                ' Type 1 tables keep their existing rows; the sheet only supplies
                                ' new values, located through each row's COSRowNo.
                                Dim dvwData As New DataView(dsImport.Tables(strTableName))
                                dvwData.Sort = "COSRowNo"
                                intColumnCount = dsImport.Tables(strTableName).Columns.Count
                                For Each drView As DataRowView In dvwData
                                    ' Ordinals 0 to 2 are kept and every later column is cleared
                                    ' in every row, so a value missing from the sheet ends up as
                                    ' DBNull.
                                    For Ci = 3 To intColumnCount - 1
                                        drView.Row(Ci) = DBNull.Value
                                    Next
                                Next
                                xproTransfer.ConvertTitle = String.Format("正在导入数据 ......" & vbCrLf _
                                                                         & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTableName, Ti - 1, intConvertCount, 1, dvwData.Count)
                                xproTransfer.ConvertSubPercent = 10
                                For Each drView As DataRowView In dvwData
                                    ' Rows with a COSRowNo of 0 or less are not filled and keep
                                    ' the cleared values.
                                    If CommonModule.CInteger(drView.Row("COSRowNo"), 0) > 0 Then
                                        ' Sheet row is COSRowNo + 7, so COSRowNo 1 reads sheet row
                                        ' 8, the first data row.
                                        Ri = CommonModule.CInteger(drView.Row("COSRowNo"), 0) + 7      '原始始行, 即数据起始行
                                        Ci = 2                          '原始始列，即数据起始列
                                        While aryXLSData.GetValue(1, Ci) IsNot Nothing
                                            drField = dsImport.Tables("FieldInf").Rows.Find(CommonModule.GetGUIDByStr(Trim(CommonModule.CString(aryXLSData.GetValue(1, Ci), ""))))
                                            strDestColumnName = ""
                                            If drField IsNot Nothing Then
                                                strDestColumnName = RTrim(CommonModule.CString(drField("FDName"), ""))
                                                For Each dcDestC In dsImport.Tables(strTableName).Columns
                                                    If RTrim(dcDestC.ColumnName) = strDestColumnName Then
                                                        dcDestC = dsImport.Tables(strTableName).Columns.Item(strDestColumnName)
                                                        Exit For
                                                    Else
                                                        dcDestC = Nothing
                                                    End If
                                                Next
                                                If dcDestC IsNot Nothing Then   '有此ＤＳ列
                                                    If aryXLSData.GetValue(Ri, Ci) IsNot Nothing Then
                                                        If dcDestC.DataType.Name = "DateTime" Then
                                                            Try
                                                                ' Unlike type 2, a cell that cannot be cast to a
                                                                ' date is rethrown, which aborts the import through
                                                                ' the general handler with result -1.
                                                                drView.Row(strDestColumnName) = CType(aryXLSData.GetValue(Ri, Ci), DateTime)
                                                            Catch ex As InvalidCastException
                                                                'System.InvalidCastException: 从类型“System.String”到类型“System.DateTime”的转换无效
                                                                Throw New InvalidCastException
                                                            End Try
                                                        ElseIf dcDestC.DataType.Name = "Int16" OrElse dcDestC.DataType.Name = "Int32" OrElse dcDestC.DataType.Name = "Int64" OrElse dcDestC.DataType.Name = "Integer" Then
                                                            drView.Row(strDestColumnName) = CommonModule.CInteger(aryXLSData.GetValue(Ri, Ci), 0)
                                                        ElseIf dcDestC.DataType.Name = "Double" Then
                                                            drView.Row(strDestColumnName) = CommonModule.CDouble(aryXLSData.GetValue(Ri, Ci), 0)
                                                        ElseIf dcDestC.DataType.Name = "String" Then
                                                            strTemp = RTrim(CommonModule.CString(aryXLSData.GetValue(Ri, Ci), ""))
                                                            If strTemp.Length > CommonModule.CInteger(drField("FDTextLength"), 0) Then
                                                                strTemp = strTemp.Substring(0, CommonModule.CInteger(drField("FDTextLength"), 0))
                                                            End If
                                                            drView.Row(strDestColumnName) = strTemp
                                                        End If
                                                    Else
                                                        ' An empty cell writes DBNull here, so a cleared
                                                        ' sheet cell clears the stored value.
                                                        drView.Row(strDestColumnName) = DBNull.Value
                                                    End If
                                                Else
                                                    '错误
                                                End If
                                            Else
                                                '错误
                                            End If
                                            Ci = Ci + 1
                                            drField = Nothing
                                        End While
                                    End If
                                    ' Progress counts the COSRowNo position; with 200 rows,
                                    ' COSRowNo 100 sets the sub bar to 10 + 100 * 70 / 200 = 45.
                                    If (Ri - 7) Mod 10 = 0 Then
                                        xproTransfer.ConvertTitle = String.Format("正在导入数据 ......" & vbCrLf _
                                                                & "({1}/{2}) {0} 数据转换 ({3}/{4})", strTableName, Ti - 1, intConvertCount, Ri - 7, dvwData.Count)
                                        xproTransfer.ConvertSubPercent = 10 + ((Ri - 7) * 70) / dvwData.Count
                                    End If
                                Next
                                dvwData.Dispose()
                                dvwData = Nothing
                            ElseIf intTableType = 0 Then    '平面或流水
                                '未作“COSRowNo”排序
                                '未做“非审计分析行次”的处理
                                Dim dvwFields As New DataView(dsImport.Tables("FieldInf"))
                                ' Only this table's fields, ordered by FDDisplayNo, take part in
                                ' the clearing pass.
                                dvwFields.RowFilter = "TBUID='" & gidTableID.ToString & "'"
                                dvwFields.Sort = "FDDisplayNo"
                                For Each drRow As DataRow In dsImport.Tables(strTableName).Rows
                                    For Each dvwRow As DataRowView In dvwFields
                                        ' Fields with FDDisplayNo 1 or 2, and fields with
                                        ' FDPrintFlag 256, keep their values; every other field of
                                        ' each row is cleared before refilling.
                                        If CommonModule.CInteger(dvwRow.Row("FDDisplayNo"), 0) > 2 _
                                            AndAlso CommonModule.CInteger(dvwRow.Row("FDPrintFlag"), 0) <> 256 _
                                            Then
                                            drRow(RTrim(CommonModule.CString(dvwRow.Row("FDName"), ""))) = DBNull.Value
                                        End If
                                    Next
                                Next
                                dvwFields.Dispose()
                                dvwFields = Nothing
                                Dim dvwData As New DataView(dsImport.Tables(strTableName))
                                Dim dvwRowIndex As New DataView(dsImport.Tables("RowInf"))
                                For Each drView As DataRowView In dvwData
                                    ' RowInf decides which rows may take sheet values: the filter
                                    ' asks for this table, RORowEditable 1 and the row's COSRowNo.
                                    dvwRowIndex.RowFilter = _
                                            String.Format("{0}='{1}' AND {2}={3} AND {4}={5}", _
                                            "TBUID", gidTableID.ToString, _
                                            "RORowEditable", 1, _
                                            "RORowNo", CommonModule.CInteger(drView.Row("COSRowNo"), 0))
                                    ' A row is filled only when exactly one RowInf row matches; no
                                    ' match or several matches leave it with the cleared values.
                                    If dvwRowIndex.Count = 1 Then
                                        xproTransfer.ConvertTitle = String.Format("正在导入数据 ......" & vbCrLf _
                                                          & "({1}/{2}) {0} 数据转换 ", strTableName, Ti - 1, intConvertCount)
                                        xproTransfer.ConvertSubPercent = 30
                                        ' Same sheet-row rule as type 1: COSRowNo n is read from
                                        ' sheet row n + 7.
                                        Ri = CommonModule.CInteger(drView.Row("COSRowNo"), 0) + 7      '原始始行, 即数据起始行
                                        Ci = 2                          '原始始列，即数据起始列
                                        While aryXLSData.GetValue(1, Ci) IsNot Nothing
                                            drField = dsImport.Tables("FieldInf").Rows.Find(CommonModule.GetGUIDByStr(Trim(CommonModule.CString(aryXLSData.GetValue(1, Ci), ""))))
                                            strDestColumnName = ""
                                            If drField IsNot Nothing Then
                                                strDestColumnName = RTrim(CommonModule.CString(drField("FDName"), ""))
                                                For Each dcDestC In dsImport.Tables(strTableName).Columns
                                                    If RTrim(dcDestC.ColumnName) = strDestColumnName Then
                                                        dcDestC = dsImport.Tables(strTableName).Columns.Item(strDestColumnName)
                                                        Exit For
                                                    Else
                                                        dcDestC = Nothing
                                                    End If
                                                Next
                                                If dcDestC IsNot Nothing Then   '有此ＤＳ列
                                                    If aryXLSData.GetValue(Ri, Ci) IsNot Nothing Then
                                                        If dcDestC.DataType.Name = "DateTime" Then
                                                            Try
                                                                ' As in type 1, a cell that cannot be cast to a date
                                                                ' aborts the whole import with result -1.
                                                                drView.Row(strDestColumnName) = CType(aryXLSData.GetValue(Ri, Ci), DateTime)
                                                            Catch ex As InvalidCastException
                                                                'System.InvalidCastException: 从类型“System.String”到类型“System.DateTime”的转换无效
                                                                Throw New InvalidCastException
                                                            End Try
                                                        ElseIf dcDestC.DataType.Name = "Int16" OrElse dcDestC.DataType.Name = "Int32" OrElse dcDestC.DataType.Name = "Int64" OrElse dcDestC.DataType.Name = "Integer" Then
                                                            drView.Row(strDestColumnName) = CommonModule.CInteger(aryXLSData.GetValue(Ri, Ci), 0)
                                                        ElseIf dcDestC.DataType.Name = "Double" Then
                                                            drView.Row(strDestColumnName) = CommonModule.CDouble(aryXLSData.GetValue(Ri, Ci), 0)
                                                        ElseIf dcDestC.DataType.Name = "String" Then
                                                            strTemp = RTrim(CommonModule.CString(aryXLSData.GetValue(Ri, Ci), ""))
                                                            If strTemp.Length > CommonModule.CInteger(drField("FDTextLength"), 0) Then
                                                                strTemp = strTemp.Substring(0, CommonModule.CInteger(drField("FDTextLength"), 0))
                                                            End If
                                                            drView.Row(strDestColumnName) = strTemp
                                                        End If
                                                    Else
                                                        drView.Row(strDestColumnName) = DBNull.Value
                                                    End If
                                                Else
                                                    '错误
                                                End If
                                            Else
                                                '错误
                                            End If
                                            Ci = Ci + 1
                                            drField = Nothing
                                        End While
                                    End If
                                Next
                                ' Progress for these tables jumps to 30 while rows are filled and
                                ' to 80 once they are done, with no per-row count.
                                xproTransfer.ConvertTitle = String.Format("正在导入数据 ......" & vbCrLf _
                                                          & "({1}/{2}) {0} 数据转换 ", strTableName, Ti - 1, intConvertCount)
                                xproTransfer.ConvertSubPercent = 80
                                dvwData.Dispose()
                                dvwData = Nothing
                                dvwRowIndex.Dispose()
                                dvwRowIndex = Nothing
                            End If
                            ' Each matched sheet ends at 100 on the sub bar before the loop moves
                            ' on.
                            xproTransfer.ConvertTitle = String.Format("正在完成导入 ......" & vbCrLf _
                                                      & "({1}/{2}) {0} ", strTableName, Ti - 1, intConvertCount)
                            xproTransfer.ConvertSubPercent = 100
                            aryXLSData = Nothing
                        Else
                            '错误
                        End If
                    End With
                    rowTableInf = Nothing
                Next
                ' The last title, bars and Hide run only when every sheet was processed; closing
                ' and disposing the form is left to the Finally block.
                xproTransfer.ConvertTitle = String.Format("导入完成" & vbCrLf & "'{0}'", strXlSFileName)
                xproTransfer.ConvertPercent = intConvertCount
                xproTransfer.ConvertSubPercent = 100
                xproTransfer.Hide()
                Return 0
            Else
                '不存在
                Return 1
            End If
        Catch eC As COMException
            ' Any COM failure in Excel, including ones raised while opening or reading the
            ' workbook, is reported as this single message and returns -1.
            MsgBox("在导入申报表文件时请不要试图打开任何Excel文件！", MsgBoxStyle.Critical, "错误：")
            Return -1
        Catch e As Exception
            ' Every other exception, including the rethrown date casts and a missing named cover
            ' sheet, returns -1 after this message.
            MsgBox("申报表数据导入发生错误！", MsgBoxStyle.Critical, "申报表导入")
            Return -1
        Finally
            ' Runs on every return path, including the early returns with 1, so the cleanup below
            ' always happens.
            If aryXLSData IsNot Nothing Then
                aryXLSData = Nothing
            End If
            If xproTransfer IsNot Nothing Then
                xproTransfer.Close()
                xproTransfer.Dispose()
                xproTransfer = Nothing
            End If
            ' COM objects are handed to CommonModule.NAR from the innermost outward: worksheet,
            ' then workbook, then application.
            If XLSWS IsNot Nothing Then CommonModule.NAR(XLSWS)
            If XLSWBs IsNot Nothing Then
                Try
                    ' The workbook is closed without saving, and a failure to close is ignored so
                    ' that Excel is still quit and its process still ended.
                    XLSWBs.Close(SaveChanges:=False)
                Catch ex As Exception
                End Try

                CommonModule.NAR(XLSWBs)
            End If
            If XLSApp IsNot Nothing Then
                Try
                    XLSApp.Quit()
                Catch ex As Exception

                End Try
                CommonModule.NAR(XLSApp)
            End If
            ' Only the Excel process recorded at the start is killed, so Excel windows that were
            ' already open are left running.
            If intNewXLSProcID <> 0 Then KillNewXLSProcById(intNewXLSProcID)
            If aryXLSProc IsNot Nothing Then
                aryXLSProc = Nothing
            End If
            ' A forced collection after the COM objects have been handed to NAR and dropped.
            System.GC.Collect()
        End Try
    End Function

#End Region

End Module
