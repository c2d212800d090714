' Shows the records of the 设备价格信息 table in a grid and lets the user add, edit, delete, search,
' replace and save them. m_grdtbl holds the records, and each change made through the dialogs is
' written both to a grid row and to the matching table row: grid column j shows table column j-1,
' grid column 0 shows row numbers, and hidden grid column 15 carries the key used with Rows.Find.
' Changes stay pending in m_grdtbl until 保存, or the prompt before a search, reload or close,
' passes the table to SavePrj and then calls AcceptChanges, so GetChanges is what tells whether
' unsaved work exists. Loading or searching rebuilds the grid from the table through ShowRecords,
' and ShowCol0Num renumbers the row captions after each change to row order.
Imports ADODB
Imports ADOX
Imports C1.Win.C1FlexGrid

Imports System.Data.DataRowCollection
Imports System.Data.DataTable

Public Class frmMain

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Const m_strQuery As String = "查询"
    Private Const m_strRowNm As String = "行号"
    Private Const m_Err_MessageDatebase As String = "从数据库中读取数据错误"
    Private Const m_Err_Message_Delete As String = "相关记录已清空"
    ''' <summary>
    ''' Header captions of grid columns 1 to 15, in the order frmMain_Load assigns them with
    ''' SetColData.
    ''' </summary>
    Private Const FLEX_ROWID As String = "行号"
    Private Const FLEX_INDUSTYID As String = "行业ID"
    Private Const FLEX_CATEGORY As String = "分类代码"
    Private Const FLEX_PRODUCTNAME As String = "产品名称"
    Private Const FLEX_TYPE As String = "规格型号"
    Private Const FLEX_PARAMETER As String = "主要参数"
    Private Const FLEX_PRICE As String = "参考价格"
    Private Const FLEX_INFO As String = "备注"
    Private Const FLEX_PRODUCEFIRM As String = "生产厂商"
    Private Const FLEX_ADDRESS As String = "通讯地址"
    Private Const FLEX_POSTNUM As String = "邮编"
    Private Const FLEX_TEL As String = "联系电话"
    Private Const FLEX_FAX As String = "传真"
    Private Const FLEX_CONTACTOR As String = "联系人"
    Private Const FLEX_TIME As String = "入库时间"
    Private Const FLEX_GUID As String = "编号"
    ''' <summary>
    ''' Compared with DataType.Name of a table column to choose how a dialog string is converted in
    ''' tbAdd_Click and EditRowInfo.
    ''' </summary>
    Private Const STR As String = "String"
    Private Const iNT As String = "Int32"

    Private m_strCrntIndustryID As String       '当前行业代码
    Private m_strCrntCategoryID As String       '当前分类代码

    '标记是在查找到记录后是否替换
    Private m_bReplace As Boolean
    '标记当前查找到第几条记录,当重置后的第一次查找从第一条记录查询
    Private m_iReplace As Integer

    ''' <summary>
    ''' Holds the records behind the grid; LoadRecords replaces this instance on form load and on
    ''' reload, and Rows.Find on it needs the table to have a primary key.
    ''' </summary>
    Private m_grdtbl As DataTable = New DataTable  '装载绑定grid控件的datatable

    Private p_strErrorMessage As String
    Private p_strDatabaseName As String

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dsTmp As DataSet = New DataSet


        'check the device information database
        '==================================

        If IO.File.Exists(strDeviceInfoDB) = False Then
            Dim cls As New clsAccessDB(strDeviceInfoDB)
            If NewDB(strDeviceInfoDB, dsTmp, True) = RET_SUCCESS Then
                Call AddBasicTables(dsTmp)
                dsTmp.AcceptChanges()
                If cls.CreateTable(dsTmp) <> RET_SUCCESS Then
                    MsgBox("创建数据表错误")
                    Exit Sub
                End If
            End If
        End If

        Call Initialize(C1FlexGrid1, C1FlexGrid1.Rows.Count, C1FlexGrid1.Cols.Count, 1, 1, 0, 0)

        ' Captions and widths for grid columns 0 to 15; ShowRecords later resizes the grid to the
        ' table's column count plus one.
        Call SetColData(C1FlexGrid1, 0, m_strRowNm, 40, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 1, FLEX_INDUSTYID, 40, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 2, FLEX_CATEGORY, 80, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 3, FLEX_PRODUCTNAME, 80, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 4, FLEX_TYPE, 120, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 5, FLEX_PARAMETER, 200, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 6, FLEX_PRICE, 80, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 7, FLEX_INFO, 80, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 8, FLEX_PRODUCEFIRM, 180, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 9, FLEX_ADDRESS, 200, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 10, FLEX_POSTNUM, 120, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 11, FLEX_TEL, 80, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 12, FLEX_FAX, 80, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 13, FLEX_CONTACTOR, 80, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 14, FLEX_TIME, 80, CELL_TEXTSTRING, "", "", False, False, False)
        Call SetColData(C1FlexGrid1, 15, FLEX_GUID, 80, CELL_TEXTSTRING, "", "", False, False, False)

        '读取数据库中表
        Call LoadRecords(m_grdtbl)
        '显示数据
        ShowRecords(m_grdtbl)

        ' Cells stay read-only, so records change only through the add, edit, delete and replace
        ' commands.
        Call button_use(True)
        C1FlexGrid1.AllowEditing = False

    End Sub

    ''' <summary>
    ''' Puts 1, 2, 3 … into the caption of every data row. It is called after inserts, deletes,
    ''' sorts and saves because grid rows move: deleting row 2 of 4 leaves rows captioned 1 to 3.
    ''' </summary>
    Sub ShowCol0Num(ByVal strTblNm As String)
        '第二步:显示第0列的行号
        '================================

        C1FlexGrid1.Cols(0).Caption = m_strRowNm
        Dim i As Integer
        For i = 1 To C1FlexGrid1.Rows.Count - 1
            C1FlexGrid1.Rows(i).Caption = CType(i, String)
        Next i

    End Sub

    Private Sub tbbDelete_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles tbbDelete.Click
        '第二步:如果grid中有记录时,删除grid中当前行
        '==================================

        Dim strTemp As String
        Try
            ' Rows.Count includes the header row, so a count of 1 means there are no records.
            If C1FlexGrid1.Rows.Count > 1 Then
                Dim i As Integer
                Dim rowFind As DataRow
                ' Walks the selection from the bottom up so that removing row i does not shift the
                ' rows still to be visited.
                For i = C1FlexGrid1.Selection.BottomRow To C1FlexGrid1.Selection.TopRow Step -1
                    '删除时按住Ctrl或Shift键可选择要删除的多行，然后调用删除函数
                    '如果指定行为空但还没删除，则跳过此次循环，否则出错
                    If C1FlexGrid1.Rows(i) Is Nothing Then

                    Else
                        '向下搜索查找且删除数据库中相应的记录
                        If C1FlexGrid1.Rows(i).Item(15).GetType().Name <> "String" Then
                            rowFind = m_grdtbl.Rows.Find(GetGuidString(CType(C1FlexGrid1.Rows(i).Item(15), Guid)))
                        Else
                            rowFind = m_grdtbl.Rows.Find(C1FlexGrid1.Rows(i).Item(15))
                        End If
                        ' Delete marks a loaded row as deleted, so GetChanges still reports it for
                        ' SavePrj; a row that was added and not yet saved is removed from the
                        ' table at once.
                        rowFind.Delete()
                        'grid删除当前行
                        C1FlexGrid1.Rows.Remove(i)
                    End If
                Next i
                Call ShowCol0Num("m_grdtbl")
            Else
                MsgBox(m_Err_Message_Delete)
            End If

        Catch excp As Exception
            strTemp = String.Format(excp.Message.ToString(), strTemp)
            MessageBox.Show(strTemp, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub tbAdd_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles tbAdd.Click
        '第二步:在grid中当前行的下面添加一行
        '======================================
        Dim rowNew As DataRow
        Dim iGridCol As Integer
        Dim aryFields(13) As String
        Dim frmInput As Frmnew = New Frmnew
        Dim iAddDBIndex As Integer = 0
        Dim strTemp As String
        frmInput.Text = "添加"

        ' Made before the dialog opens; if the dialog is not confirmed the row is never added and
        ' the table is unchanged.
        rowNew = m_grdtbl.NewRow()
        Try
            ' Any result other than OK adds nothing.
            If frmInput.ShowDialog = DialogResult.OK Then
                aryFields = frmInput.AllData
                ' Row is below 1 when no data row is current, so the record then goes to row 1.
                ' Rows.Insert places the new row at that index: with Row = 5 the new record
                ' becomes row 5 and the old row 5 becomes row 6.
                Dim iNewRow As Integer = Math.Max(C1FlexGrid1.Row, 1)
                If C1FlexGrid1.Rows.Count > 1 Then
                    C1FlexGrid1.Rows.Insert(iNewRow)
                Else
                    C1FlexGrid1.Rows.Add()
                    ' AllowAddNew is switched on only while Row is set to 2. The record goes into
                    ' iNewRow: the inserted row, or new row 1 of an empty grid.
                    C1FlexGrid1.AllowAddNew = True
                    C1FlexGrid1.Row = 2
                    C1FlexGrid1.AllowAddNew = False
                End If
                ' Example: iGridCol = 1 writes grid column 1 and table column 0. Only String,
                ' Int32 and Double columns are copied, and any other type is left empty.
                For iGridCol = 1 To aryFields.Length
                    If m_grdtbl.Columns(iGridCol - 1).DataType.Name = STR Then
                        C1FlexGrid1.Rows(iNewRow).Item(iGridCol) = CString(aryFields(iGridCol - 1), "")
                        rowNew.Item(iGridCol - 1) = CString(aryFields(iGridCol - 1), "")
                    ElseIf m_grdtbl.Columns(iGridCol - 1).DataType.Name = iNT Then
                        C1FlexGrid1.Rows(iNewRow).Item(iGridCol) = CInteger(aryFields(iGridCol - 1), 0)
                        rowNew.Item(iGridCol - 1) = CInteger(aryFields(iGridCol - 1), 0)
                    ElseIf m_grdtbl.Columns(iGridCol - 1).DataType Is GetType(Double) Then
                        C1FlexGrid1.Rows(iNewRow).Item(iGridCol) = Val(aryFields(iGridCol - 1))
                        rowNew.Item(iGridCol - 1) = Val(aryFields(iGridCol - 1))
                    End If
                Next
                '添加编号列值
                rowNew.Item(14) = System.Guid.NewGuid
                m_grdtbl.Rows.Add(rowNew)
                C1FlexGrid1.Rows(iNewRow).Item(15) = rowNew.Item(14)
                Call ShowCol0Num("m_grdtbl")
            End If
        Catch excp As Exception
            strTemp = String.Format(excp.Message.ToString(), strTemp)
            MessageBox.Show(strTemp, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub tbbSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles tbbSave.Click
        '第二步:将显示编辑的信息保存到数据库中
        '===========================================
        Dim strTemp As String
        Try

            ' GetChanges returns Nothing when no row is added, modified or deleted, so an
            ' untouched table is not saved.
            If Not m_grdtbl.GetChanges() Is Nothing Then
                ' On failure the method leaves before AcceptChanges, so the changes stay pending
                ' and a later save or the close prompt can try again.
                If SavePrj(strDeviceInfo, m_grdtbl) <> RET_SUCCESS Then
                    MsgBox("保存记录失败！", MsgBoxStyle.OkOnly, "提示！")
                    Exit Sub
                Else
                    Call ShowCol0Num("m_grdtbl")
                End If
                ' AcceptChanges makes the saved state the new baseline, so GetChanges is Nothing
                ' until the next change and the prompts before search, reload and close stay
                ' silent.
                m_grdtbl.AcceptChanges()
            End If

        Catch excp As Exception
            strTemp = String.Format(excp.Message.ToString(), strTemp)
            MessageBox.Show(strTemp, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub tbbFind_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles tbbFind.Click
        '第二步:按照指定的两个条件进行查找，用数据库的sql语句进行查询
        '=============================================================
        Dim strSql As String
        Dim dlgSearch As frmSearch
        Dim cls As clsAccessDB
        Dim strTemp As String
        Try
            dlgSearch = New frmSearch()
            cls = New clsAccessDB

            ' Unsaved changes are offered for saving first because the search below clears
            ' m_grdtbl; answering No lets those changes be dropped.
            If Not m_grdtbl.GetChanges() Is Nothing Then
                Dim result As DialogResult
                result = MessageBox.Show("数据已更改，是否保存？！", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result = DialogResult.Yes Then
                    If SavePrj(strDeviceInfo, m_grdtbl) <> RET_SUCCESS Then
                        MessageBox.Show("保存记录失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        ShowCol0Num("m_grdtbl")
                    End If
                    m_grdtbl.AcceptChanges()
                End If
            End If

            cls.DBName = strDeviceInfo
            If dlgSearch.ShowDialog(C1FlexGrid1) = Windows.Forms.DialogResult.OK Then

                strSql = dlgSearch.ExecSQLCMD

                ' An empty condition leaves the current records and the grid as they are.
                If strSql <> "" Then

                    ' Clear removes only the rows, so the table's columns stay for GetData to
                    ' refill.
                    m_grdtbl.Clear()

                    ' The dialog's text becomes the WHERE clause as it is: a condition X gives
                    ' SELECT * FROM [设备价格信息] WHERE X.
                    strSql = "SELECT * FROM [设备价格信息] WHERE " & strSql
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    cls.GetData(strSql, m_grdtbl, False)
                    '显示数据
                    ShowRecords(m_grdtbl)
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                    ' With no results, ShowRecords has left only the header row in the grid.
                    If (m_grdtbl.Rows.Count <= 0) Then
                        MessageBox.Show("搜索结果为0条记录！", "提示！")
                    End If

                    If (C1FlexGrid1.Rows.Count > 1) Then
                        Call button_use(True)
                    End If

                End If
            End If
        Catch excp As Exception
            strTemp = String.Format(excp.Message.ToString(), strTemp)
            MessageBox.Show(strTemp, "错误", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' The replace dialog works directly on the grid cells; C1FlexGrid1_CellChanged takes them into m_grdtbl.
    ''' </summary>
    Private Sub tbbReplace_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles tbbReplace.Click
        '第二步:替换命令
        '===============================

        '如果grid中有条记录可供替换时
        If (C1FlexGrid1.Rows.Count > 1) Then
            Dim dlgFind As frmFind = New frmFind
            ' The flag is true only while the modal dialog runs, so CellChanged ignores the cell
            ' writes made by ShowRecords, tbAdd_Click and EditRowInfo, which update the table
            ' themselves.
            m_bReplace = True
            Call dlgFind.ShowDialog(C1FlexGrid1, True)
            m_bReplace = False
            dlgFind.Dispose()
        Else
            MsgBox("无记录可以供替换！", MsgBoxStyle.OkOnly, "提示！")
        End If
    End Sub

    ''' <summary>
    ''' While the replace dialog is open, a cell it changes goes into its record (found by the key in
    ''' grid column 15), as 编辑 puts its values there, so 保存 and the close prompt see it.
    ''' </summary>
    Private Sub C1FlexGrid1_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid1.CellChanged
        If Not m_bReplace Then Exit Sub
        ' Looks the record up by the raw value of the key cell; e.Col - 1 below is the matching
        ' table column.
        Dim rowFind As DataRow = m_grdtbl.Rows.Find(C1FlexGrid1(e.Row, 15))
        Try
            rowFind.Item(e.Col - 1) = C1FlexGrid1(e.Row, e.Col)
        Catch excp As ArgumentException
            ' A text the record's column refuses (no number for the price, longer than the column
            ' allows) is not taken: the cell shows the record's value again.
            m_bReplace = False
            C1FlexGrid1(e.Row, e.Col) = rowFind.Item(e.Col - 1)
            m_bReplace = True
        End Try
    End Sub

    ''' <summary>
    ''' Switches five toolbar buttons together; tbbFind and tbbReLoad are not touched here.
    ''' </summary>
    Private Sub button_use(ByVal blnUse As Boolean)
        tbAdd.Enabled = blnUse
        tbbDelete.Enabled = blnUse
        tbbSave.Enabled = blnUse
        tbbReplace.Enabled = blnUse
        tbbEdit.Enabled = blnUse
    End Sub

    ''' <summary>
    ''' Replaces the caller's table with a new one filled from the whole 设备价格信息 table and returns
    ''' RET_SUCCESS or RET_FAILED. frmMain_Load and ReLoad call ShowRecords whatever the result, so
    ''' after a failed read the grid shows whatever the new table holds.
    ''' </summary>
    Private Function LoadRecords(ByRef dtflxtbl As DataTable) As Integer

        '第一步:读取数据库中表
        '============================
        Dim data As clsAccessDB = New clsAccessDB(strDeviceInfoDB)
        Dim sql As String = "SELECT * FROM [设备价格信息]"

        dtflxtbl = New DataTable(strDeviceInfo)
        If (data.GetData(sql, dtflxtbl, True) <> RET_SUCCESS) Then
            MessageBox.Show("读取" + strDeviceInfo + "出错！！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Return RET_FAILED
        End If

        dtflxtbl.TableName = "设备价格信息"
        Return RET_SUCCESS

    End Function

    ''' <summary>
    ''' Sizes the grid to the table, one header row plus one row per record and one row-number
    ''' column plus one per table column, then copies each value across. Example: 3 records of 15
    ''' columns give a 4 by 16 grid, and grid cell (1, 1) gets table row 0, column 0.
    ''' </summary>
    Private Sub ShowRecords(ByRef dttmp As DataTable)

        '显示记录
        '===============================

        Dim nc As Integer    '列数

        Dim intrCount As Integer = dttmp.Rows.Count   '行数
        nc = dttmp.Columns.Count

        C1FlexGrid1.Cols.Count = nc + 1
        C1FlexGrid1.Rows.Count = intrCount + 1

        Dim i, j As Integer
        For i = 1 To intrCount
            C1FlexGrid1.Rows(i).Item(0) = i
            For j = 1 To nc
                C1FlexGrid1.Rows(i).Item(j) = dttmp.Rows(i - 1).Item(j - 1)
            Next j

        Next i

        ' Grid column 15 holds the record key and is hidden; column 0 stays a fixed row-number
        ' column that cannot be sorted.
        C1FlexGrid1.Cols(15).Visible = False
        C1FlexGrid1.Cols(0).AllowSorting = False
        C1FlexGrid1.Cols.Fixed = 1
        C1FlexGrid1.Cols(0).TextAlignFixed = TextAlignEnum.CenterCenter
        C1FlexGrid1.Cols(0).TextAlign = TextAlignEnum.CenterCenter
        C1FlexGrid1.Rows(0).TextAlign = TextAlignEnum.CenterCenter

    End Sub

    ''' <summary>
    ''' Sorting moves rows, so the captions are renumbered to run 1 to n from the top again.
    ''' </summary>
    Private Sub C1FlexGrid1_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles C1FlexGrid1.AfterSort
        Call ShowCol0Num("m_grdtbl")
    End Sub

    Private Sub tbbEdit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles tbbEdit.Click
        ' Rows.Count counts the header row, so a count of 1 or less means there is no record to
        ' edit.
        If Me.C1FlexGrid1.Rows.Count <= 1 Then
            MessageBox.Show("无任何记录可编辑", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        EditRowInfo()
    End Sub

    Private Sub C1FlexGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGrid1.DoubleClick
        If Me.C1FlexGrid1.Rows.Count <= 1 Then
            Exit Sub
        End If

        EditRowInfo()
    End Sub

    ''' <summary>
    ''' Loads cells 1 to 14 of the current row into the dialog. On OK it writes the 14 returned
    ''' values back to both the grid row and the table row found by the key in column 15, with the
    ''' same String, Int32 and Double rules as tbAdd_Click.
    ''' </summary>
    Private Sub EditRowInfo()
        Dim rowFind As DataRow
        Dim frmInput As Frmnew = New Frmnew
        Dim iGridCol As Integer
        Dim aryFields(13) As String
        frmInput.Text = "编辑"

        For iGridCol = 1 To aryFields.Length
            aryFields(iGridCol - 1) = CStr(Me.C1FlexGrid1.Rows(Me.C1FlexGrid1.Row).Item(iGridCol))
        Next

        frmInput.AllData = aryFields

        If frmInput.ShowDialog() = DialogResult.OK Then
            aryFields = frmInput.AllData
            ' If nothing was changed in the dialog the row is left alone, so no modification is
            ' recorded and GetChanges is not affected.
            If frmInput.IsTextChanged = False Then
                Exit Sub
            End If

            ' The record is found by the value in hidden column 15, which holds the key that
            ' Rows.Find looks up.
            rowFind = m_grdtbl.Rows.Find(Me.C1FlexGrid1.Rows(Me.C1FlexGrid1.Row).Item(15))
            For iGridCol = 1 To aryFields.Length
                If m_grdtbl.Columns(iGridCol - 1).DataType.Name = STR Then
                    Me.C1FlexGrid1.Rows(Me.C1FlexGrid1.Row).Item(iGridCol) = CString(aryFields(iGridCol - 1), "")
                    rowFind.Item(iGridCol - 1) = CString(aryFields(iGridCol - 1), "")
                ElseIf m_grdtbl.Columns(iGridCol - 1).DataType.Name = iNT Then
                    Me.C1FlexGrid1.Rows(Me.C1FlexGrid1.Row).Item(iGridCol) = CInteger(aryFields(iGridCol - 1), 0)
                    rowFind.Item(iGridCol - 1) = CInteger(aryFields(iGridCol - 1), 0)
                ElseIf m_grdtbl.Columns(iGridCol - 1).DataType Is GetType(Double) Then
                    Me.C1FlexGrid1.Rows(Me.C1FlexGrid1.Row).Item(iGridCol) = Val(aryFields(iGridCol - 1))
                    rowFind.Item(iGridCol - 1) = Val(aryFields(iGridCol - 1))
                End If
            Next
        End If
    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Yes saves and commits, No lets the form close with the changes unsaved, and Cancel keeps
        ' the form open; e.Cancel is set only for Cancel.
        If Not m_grdtbl.GetChanges() Is Nothing Then
            Dim result As DialogResult
            result = MessageBox.Show("数据已更改，是否保存？！", "提示", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Cancel Then
                e.Cancel = True
            ElseIf result = DialogResult.Yes Then
                If SavePrj(strDeviceInfo, m_grdtbl) <> RET_SUCCESS Then
                    MessageBox.Show("保存记录失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    Call ShowCol0Num("m_grdtbl")
                End If
                m_grdtbl.AcceptChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the whole table and replaces m_grdtbl, so any change not saved before this call is
    ''' gone.
    ''' </summary>
    Private Sub ReLoad()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Call LoadRecords(m_grdtbl)
        '显示数据
        ShowRecords(m_grdtbl)

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub tbbReLoad_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles tbbReLoad.Click
        Dim strTemp As String

        Try
            ' Answering No here lets ReLoad drop the pending changes.
            If Not m_grdtbl.GetChanges() Is Nothing Then
                Dim result As DialogResult
                result = MessageBox.Show("数据已更改，是否保存？！", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result = DialogResult.Yes Then
                    If SavePrj(strDeviceInfo, m_grdtbl) <> RET_SUCCESS Then
                        MessageBox.Show("保存记录失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        Call ShowCol0Num("m_grdtbl")
                    End If
                    m_grdtbl.AcceptChanges()
                End If
            End If

            ReLoad()


        Catch excp As Exception
            strTemp = String.Format(excp.Message.ToString(), strTemp)
            MessageBox.Show(strTemp, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
