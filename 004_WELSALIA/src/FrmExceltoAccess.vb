' Lets the user match each field of a table in G_DataSet to a column of the first worksheet of an
' open Excel workbook, then replaces that table's rows with the sheet's data and saves them. The
' constructor stores the table, file path and workbook. Load fills the grid's fixed column with
' the table's field names from FieldInf (LoadAccess, ShowFldNm), then gives every field row a
' combo list built from the sheet's header row (ExcelFldDisp). While the user edits, CellChanged
' blanks any Excel column chosen twice. The import button checks that at least one field is
' mapped, then CopyDataFromXLS converts each sheet row by the target column's type and saves,
' while m_bClose decides whether the next Closing event is cancelled.
Option Strict Off
Option Explicit On 
Imports C1.Win.C1FlexGrid

Partial Public Class FrmExceltoAccess
#Region "局部常量、变量等定义"
	Private Const FLEX_COL0_CPTN As String = "{0}中的字段" ' 网格固定列0列标题"Access 中的字段"
	Private Const FLEX_COL1_CPTN As String = "Excel财务数据中的字段" ' 网格固定列0列标题"Excel 中的字段"
	Private Const FORMTEXTLABLE As String = "从'{0}'导入数据到'{1}'" '导入窗体标题栏文本
	Private Const COMBOLIST_NOIMPORT As String = "不 导 入" '下拉列表框中的'不导入'
	Private Const CELL_LOAD As Integer = 1
	Private Const CELL_EDIT As Integer = 2
	Private Const FLEX_ACCESS_COL As Integer = 0 'FLEXGRID的第1列，包括ACCESS中的字段名
	Private Const FLEX_EXCEL_COL As Integer = 1

	''' <summary>
	''' Compared with the DataType.Name of the target column in CopyDataFromXLS to choose the
	''' conversion; any other type name stores DBNull.
	''' </summary>
	Private Const FD_TYPE_INT16 As String = "Int16"
	Private Const FD_TYPE_INT32 As String = "Int32"
	Private Const FD_TYPE_DBL As String = "Double"
	Private Const FD_TYPE_STR As String = "String"
	Private Const FD_TYPE_DATE As String = "DateTime"
	''' <summary>
	''' Holds CELL_LOAD while Load writes to the grid, so CellChanged skips its duplicate check
	''' until the flag becomes CELL_EDIT.
	''' </summary>
	Private FLEX_CELLCHANGED_FLAG As Integer = 0
	Private Const LICENSE_EXL As String = "\Aspose.Excel.lic"
	Private m_strExcelFilePath As String ' X:\xxx.xls
	Private m_dtTemp As DataTable
	''' <summary>
	''' Set by ShowFldNm to the field count plus the header row, e.g. 5 fields give 6; Load forces
	''' the grid to this row count.
	''' </summary>
	Private m_iRowmax As Integer '网格的行数 = ACCESS字段数 + 1
	''' <summary>
	''' Header texts of the sheet's columns in order, so list index i is Excel column i + 1; empty
	''' headers are kept as empty strings so the positions stay aligned.
	''' </summary>
	Private m_arrColName_XLS As ArrayList
	''' <summary>
	''' Used-range row count of the first sheet, header row included; stays 0 if the file is
	''' missing, so the import then reports a format problem.
	''' </summary>
	Private m_iExcelMaxRows As Integer
	Private m_iExcelMaxCols As Integer ' Excel最大列数。
	Private m_xlbook As Excel.Workbook
	Private m_strSelectedTbl As String ' 要导入到的业务数据表名称。
	''' <summary>
	''' Read by the Closing handler: False cancels the next close, and the handler then sets it back
	''' to True.
	''' </summary>
	Private m_bClose As Boolean ' False, 防止用户按摧垮图标。
#End Region

	Public Sub New()
		MyBase.New()

		'该调用是 Windows 窗体设计器所必需的。
		InitializeComponent()
	End Sub

	Public Sub New(ByVal strTableName As String, ByVal strExcelName As String, ByVal objExcelBook As Excel.Workbook)
		Me.New()
		m_strSelectedTbl = strTableName
		m_strExcelFilePath = strExcelName
		m_xlbook = objExcelBook
        ' Nothing when G_DataSet has no table of this name; Load then throws and disables the
        ' import button.
        m_dtTemp = G_DataSet.Tables(strTableName)
		m_arrColName_XLS = New ArrayList
	End Sub

	Private Sub FrmExceltoAccess_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		Try
			If m_dtTemp Is Nothing Then Throw New Exception
			FLEX_CELLCHANGED_FLAG = CELL_LOAD
			lblText.Text = String.Format(FORMTEXTLABLE, System.IO.Path.GetFileName(m_strExcelFilePath), m_strSelectedTbl)
            Call basFlexGird.Initialize(C1FlexGrid1, (m_dtTemp.Columns.Count + 1), 2, 0, 0, 0, 0)
            Call SetColData(C1FlexGrid1, FLEX_ACCESS_COL, String.Format(FLEX_COL0_CPTN, m_strSelectedTbl), CType(Width / 2 + 50, Int32), CELL_TEXTSTRING, "", "", False, False, False)
            Call SetColData(C1FlexGrid1, FLEX_EXCEL_COL, FLEX_COL1_CPTN, CType(Width / 2 - 40, Int32), CELL_COMBO, "", "", False, False, False)
			C1FlexGrid1.Rows.Fixed = 1 '设置
			C1FlexGrid1.Cols.Fixed = 1
			C1FlexGrid1.Rows(0).TextAlign = TextAlignEnum.CenterCenter
			C1FlexGrid1.Cols(FLEX_EXCEL_COL).TextAlign = TextAlignEnum.LeftCenter
			' LoadAccess must run before ExcelFldDisp, because ExcelFldDisp applies the combo
			' style to rows 1 to m_iRowmax - 1, and m_iRowmax is set through ShowFldNm.
			Call LoadAccess() ' 初始加载access表中的所有字段名到FlexGrid中. 
			Call ExcelFldDisp() ' 加载Excel文件中第1个sheet中所有的数据列及其列头到Flexgrid中。并提供列头的下拉列表框。
            C1FlexGrid1.Rows.Count = m_iRowmax '设置
            FLEX_CELLCHANGED_FLAG = CELL_EDIT '设置.
			m_bClose = True ' 初始化可关闭状态为True.
        Catch ex As Exception
            Me.btnImportAccess.Enabled = False
            MsgBox("导入窗体装载出错！！", MsgBoxStyle.OKOnly, "启动错误")
        End Try
	End Sub

	Private Sub btnImportAccess_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnImportAccess.Click
		Try
			'检查combobox是否已选中, 选中为0,未选中=1
			If ChkCmbxIsEmpty() = 1 Then
				MsgBox("请选择Excel表中的对应的所希望导入的字段！", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "警告")
				' A False flag makes the Closing event that follows, if any, cancel, so the form
				' stays open for the user to map a field.
				m_bClose = False ' 可关闭状态 = 否
				Exit Sub
			End If
            Cursor = Cursors.WaitCursor
			' Row 1 holds headers, so at least two used rows are needed before there is any data.
			If m_iExcelMaxRows > 1 Then
				' CopyDataFromXLS returns 1 on failure and 0 on success; with Option Strict Off a
				' nonzero value reads as True, which throws into the handler below.
				If CopyDataFromXLS() Then Throw New Exception
                MsgBox("导入数据成功！", MsgBoxStyle.Information, Me.Text)
			Else
                MsgBox("请检查导入文件格式的正确性或Excel文件中是否有数据！", MsgBoxStyle.Exclamation, Me.Text)
			End If

			m_bClose = True ' 操作完毕，窗体可关闭。
		Catch ExceptionObject As Exception
			' Undoes row deletions and additions still pending in the shared table.
			If Not m_dtTemp Is Nothing Then m_dtTemp.RejectChanges()
			m_bClose = True

			MsgBox("导入数据失败！", MsgBoxStyle.Critical, Me.Text)
		Finally
			Cursor = Cursors.Default
		End Try
    End Sub
    '返回FlexColl中combox选中的字段的对应的下标,未对应到任意字段返回-1
    Private Function ComboboxStrToIndex(ByVal strName As String) As Integer
        ' Gives the zero-based position of the first match in m_arrColName_XLS, or -1 for the
        ' no-import entry or an empty string; a suffixed duplicate header makes each non-empty
        ' entry match one column only.
        Dim i As Int32
        Dim iLastPos As Integer = 0
        Try
            For i = 0 To m_arrColName_XLS.Count - 1
                ' Excel中的空列在Combobox中以空串表示。
                If strName = COMBOLIST_NOIMPORT OrElse strName = "" Then
                    iLastPos = -1
                    Exit For
                Else
                    If strName = COMBOLIST_NOIMPORT Then Exit For
                    If m_arrColName_XLS(i) = strName Then
                        iLastPos = i
                        Exit For
                    End If
                End If
            Next
            ComboboxStrToIndex = iLastPos
        Catch ExceptionObject As Exception
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Finds the table's TBUID in TableInf by its TBUName, then lists that table's FieldInf rows
    ''' sorted by FDDisplayNo and passes their trimmed FDName values to ShowFldNm; with no TableInf
    ''' match it returns without filling the grid.
    ''' </summary>
    Public Sub LoadAccess()
        Dim datView As DataView
        Try
            ' 加到m_dt的字段顺序列表显示列头名称到FlexGrid
            Dim fieldsNames() As String
            Dim fieldNo As Integer
            Dim filter As String
            Dim rows() As DataRow
            ' Single quotes are doubled so the name stays a valid filter literal, e.g. ab'c
            ' becomes TBUName='ab''c'.
            filter = "TBUName='" & Replace(m_strSelectedTbl, "'", "''") & "'"

            rows = G_DataSet.Tables("TableInf").Select(filter)
            If rows.Length < 1 Then Exit Sub
            datView = New DataView(G_DataSet.Tables("FieldInf"))
            datView.Sort = "FDDisplayNo"
            With datView
                .RowFilter = "TBUID ='" & GetGuidString(CType(rows(0)("TBUID"), Guid)) & "'"
            End With
            ' With zero matching fields this gives an empty array, and ShowFldNm leaves only the
            ' header row.
            ReDim Preserve fieldsNames(datView.Count - 1)
            For fieldNo = 0 To datView.Count - 1
                fieldsNames(fieldNo) = Trim(datView(fieldNo)("FDName"))
            Next
            Call ShowFldNm(fieldsNames, datView.Count)
            Exit Sub
        Catch ExceptionObject As Exception
            Me.btnImportAccess.Enabled = False
            MessageBox.Show("载入Access数据表出错！", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not datView Is Nothing Then
                datView.Dispose()
                datView = Nothing
            End If
        End Try
    End Sub

    Public Sub ShowFldNm(ByVal strAccessFldNm() As String, ByVal iCount As Integer)
        Try
            Dim i As Integer
            m_iRowmax = iCount + 1
            Me.C1FlexGrid1.Rows.Count = m_iRowmax
            For i = 0 To iCount - 1
                ' Field i goes to row i + 1 because row 0 is the fixed header row.
                C1FlexGrid1.Rows(i + 1)(FLEX_ACCESS_COL) = strAccessFldNm(i)
            Next
        Catch ExceptionObject As Exception
            MessageBox.Show("显示数据库的字段名出错", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads only the first worksheet: its used-range sizes set m_iExcelMaxRows and
    ''' m_iExcelMaxCols, and the cells of row 1 become the combo entries. If the file path does not
    ''' exist, nothing is read and no combo list is set.
    ''' </summary>
    Public Sub ExcelFldDisp()
        Try
            If System.IO.File.Exists(m_strExcelFilePath) Then
                m_iExcelMaxRows = m_xlbook.Worksheets(1).UsedRange.Rows.Count
                m_iExcelMaxCols = m_xlbook.Worksheets(1).UsedRange.Columns.Count
                '各列的下拉列表框定义
                Dim stritem As String
                Dim fldName As String
                stritem = COMBOLIST_NOIMPORT
                For i As Int32 = 1 To m_iExcelMaxCols
                    fldName = CString(m_xlbook.Worksheets(1).Cells(1, i).value, "")
                    ' A repeated non-empty header gets its column number appended, so each list entry names one column.
                    If fldName <> "" AndAlso m_arrColName_XLS.Contains(fldName) Then fldName = fldName & "(" & i & ")"
                    m_arrColName_XLS.Add(fldName)
                    ' Entries are joined with '|' for the grid's ComboList, the no-import entry
                    ' first, e.g. headers Name, Amount, Amount give 不 导 入|Name|Amount|Amount(3).
                    stritem = stritem & "|" & fldName
                Next
                Dim MyStyle As CellStyle = C1FlexGrid1.Styles.Add("Excel's Field List") ' 设置
                MyStyle.ComboList = stritem
                ' Row 0 is the header, so only field rows get the list.
                For i As Integer = 1 To m_iRowmax - 1
                    C1FlexGrid1.SetCellStyle(i, FLEX_EXCEL_COL, MyStyle)
                Next
            End If
        Catch ExceptionObject As Exception
            Me.btnImportAccess.Enabled = False
            MessageBox.Show("读取Excel文件出错！", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Counts the grid rows whose Excel cell equals strSelNm; more than one means the column was
    ''' picked twice, so it warns and returns 1. The no-import entry and the empty string may repeat
    ''' freely and return 0.
    ''' </summary>
    Private Function ChkIsSel(ByVal strSelNm As String) As Integer
        Dim iChkCnt As Integer = 0
        Dim rowNo As Integer
        If strSelNm <> COMBOLIST_NOIMPORT AndAlso strSelNm <> "" Then
            For rowNo = 1 To C1FlexGrid1.Rows.Count - 1
                If C1FlexGrid1.Rows(rowNo)(FLEX_EXCEL_COL) = strSelNm Then iChkCnt = iChkCnt + 1
            Next
            If iChkCnt > 1 Then
                MsgBox(strSelNm & "已选,不能复选")
                Return 1
            End If
        End If
        Return 0
    End Function
    '循环导入表的各行
    Private Function CopyDataFromXLS() As Integer
        Dim drTemp As DataRow
        Dim i As Integer
        Dim rowNo As Integer
        Dim iXlsColIdx As Integer ' Excel 中的列下标
        Dim strACCFldName As String
        Dim strXLSFldName As String
        Dim rowsCount As Integer
        Dim strColType As String


        Try
            ' Existing rows are deleted so the table holds only the sheet's data after the save;
            ' RejectChanges in the handler restores them on failure.
            rowsCount = m_dtTemp.Rows.Count
            For i = 0 To rowsCount - 1
                m_dtTemp.Rows(i).Delete()
            Next

            For rowNo = 2 To m_iExcelMaxRows
                drTemp = m_dtTemp.NewRow()
                ' 添加主键
                drTemp("COSRowID") = System.Guid.NewGuid()
                ' Excel row 2, the first data row, gets COSRowNo 1.
                drTemp("COSRowNo") = rowNo - 1
                For i = 1 To C1FlexGrid1.Rows.Count - 1
                    strACCFldName = C1FlexGrid1.Rows(i)(0)
                    strXLSFldName = C1FlexGrid1.Rows(i)(1)
                    If strXLSFldName = "" Then Continue For ' 不再导入ACCESS库的列，源列的combobox中什么也不选或选择"不导入" 
                    If strXLSFldName = COMBOLIST_NOIMPORT Then Continue For
                    ' Looks up by the grid text, which is the suffixed header when duplicates
                    ' exist.
                    iXlsColIdx = ComboboxStrToIndex(CType(C1FlexGrid1.Rows(i)(FLEX_EXCEL_COL), String))
                    If iXlsColIdx = -1 Then '在xls中找不到相应的数据列。
                        '2:存在于Combo不存在在Excel中,也就是系统中允许导入的字段没有在Excel中出现.
                        drTemp(strACCFldName) = DBNull.Value
                        Continue For
                    Else
                        '1:Excel中有，Combo未选或为不导入:在dt表中出错!
                        iXlsColIdx = iXlsColIdx + 1
                        ' The conversion follows the target column's .NET type name, not the type
                        ' of the sheet cell.
                        strColType = m_dtTemp.Columns(strACCFldName).DataType.Name
                        Select Case strColType
                            Case FD_TYPE_INT16, FD_TYPE_INT32
                                drTemp(strACCFldName) = CInteger((m_xlbook.Worksheets(1).Cells(rowNo, iXlsColIdx)).Value, 0)
                            Case FD_TYPE_DBL
                                drTemp(strACCFldName) = CDouble((m_xlbook.Worksheets(1).Cells(rowNo, iXlsColIdx)).Value, 0)
                            Case FD_TYPE_STR
                                ' Only trailing spaces are removed; leading spaces are kept.
                                drTemp(strACCFldName) = CString(RTrim(CStr((m_xlbook.Worksheets(1).Cells(rowNo, iXlsColIdx)).Value)), "")
                            Case FD_TYPE_DATE
                                ' 日期列的空值以DBNull储存可能导致SELECT时出现
                                ' System.Data.SqlTypes.SqlTypeException: SqlDateTime overflow. Must be between 1/1/1753 12:00:00 AM and 12/31/9999 11:59:59 PM.
                                Try
                                    ' Empty cells store DBNull, and cells that cannot be cast to a
                                    ' date are caught below and also stored as DBNull, so one bad
                                    ' date does not stop the import.
                                    If (m_xlbook.Worksheets(1).Cells(rowNo, iXlsColIdx)).Value Is Nothing Then
                                        drTemp(strACCFldName) = DBNull.Value
                                    Else
                                        drTemp(strACCFldName) = CDate((m_xlbook.Worksheets(1).Cells(rowNo, iXlsColIdx)).Value)
                                    End If
                                Catch ex2 As System.InvalidCastException
                                    drTemp(strACCFldName) = DBNull.Value
                                End Try
                            Case Else
                                drTemp(strACCFldName) = DBNull.Value
                        End Select
                    End If
                Next
                m_dtTemp.Rows.Add(drTemp)
            Next
            ' With no pending changes there is nothing to save.
            If m_dtTemp.GetChanges Is Nothing Then

            Else
                ' A true result from SavePrj is treated as failure; AcceptChanges runs only after
                ' a successful save, so the deletions become final only then.
                If SavePrj(G_ProjectFileName, m_dtTemp) Then Throw New Exception
                m_dtTemp.AcceptChanges()
            End If

            ' False converts to 0, the success value the caller checks.
            CopyDataFromXLS = False

        Catch ExceptionObject As Exception
            If Not m_dtTemp Is Nothing Then m_dtTemp.RejectChanges()
            ' Nothing in this form enables the button again, so another attempt needs the form
            ' reopened.
            Me.btnImportAccess.Enabled = False
            CopyDataFromXLS = 1
        End Try

    End Function

    ''' <summary>
    ''' In CELL_EDIT mode, a choice that repeats another row's Excel column is blanked. Clearing the
    ''' cell raises CellChanged again with an empty string, which ChkIsSel accepts, so the check
    ''' does not loop.
    ''' </summary>
    Private Sub C1FlexGrid1_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid1.CellChanged
        Select Case FLEX_CELLCHANGED_FLAG
            Case CELL_LOAD
                Exit Sub
            Case CELL_EDIT
                Dim strSel As String
                strSel = CType(C1FlexGrid1.Rows(C1FlexGrid1.RowSel)(C1FlexGrid1.ColSel), String)
                If ChkIsSel(strSel) Then
                    C1FlexGrid1.Rows(C1FlexGrid1.RowSel)(C1FlexGrid1.ColSel) = ""
                End If
        End Select
    End Sub
    '检测combobox是否有选中,有一个选中即返回0,全未选返回1
    Private Function ChkCmbxIsEmpty() As Integer
        Dim index As Integer
        For index = 1 To Me.C1FlexGrid1.Rows.Count - 1
            If C1FlexGrid1.Rows(index)(1) <> "" AndAlso C1FlexGrid1.Rows(index)(1) <> COMBOLIST_NOIMPORT Then ' 只要有一个选择，就可以导入。
                Return 0
            End If
        Next
        Return 1
    End Function

    Private Sub FrmExceltoAccess_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel allows closing even after a refused import set m_bClose to False.
        m_bClose = True
    End Sub

    Private Sub FrmExceltoAccess_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A False flag blocks only one close, because it is reset to True right after.
        e.Cancel = Not m_bClose
        m_bClose = True
        ' 防止用户按摧垮图标
    End Sub
End Class
