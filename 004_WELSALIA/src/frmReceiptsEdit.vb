''' <summary>
''' Lets the user edit a set of receipt tables kept in one DataSet, which is read from and saved to
''' SysCommon.dat in the current directory. The upper grid cfgTableName lists the Receipts_Inf rows.
''' The lower grid cfgStruct lists the Receipts_RowInf lines of the selected table, together with
''' their Receipts_RelationInf cell texts. Each CellChanged handler writes an edit straight into the
''' DataSet and then rebuilds its grid through ShowTblView or ShowDataView. While code itself fills
''' a grid, m_CauseChange is held at CHANGED_CAUSE_LOADDATA so the handlers ignore those writes.
''' Column-4 formulas are stored with references rewritten by AnalyseFormula into [rowId!colNo]
''' form, and ChangeFormulaToShow turns them back into letter-and-row form for display.
''' </summary>
Public Class frmReceiptsEdit

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

#Region " Const "

    '表头信息控件的const
    Private Const FLEXGRID_ZERO_CELL As Integer = 0
    ''' <summary>
    ''' Column 1 of both grids has zero width and holds the row's GUID (RSUID or RWUID). Nothing in
    ''' this column marks a grid row that has no data row behind it.
    ''' </summary>
    Private Const FLEXGRID_ONE_CELL As Integer = 1
    '表名称
    Private Const FLEXGRID_TWO_CELL As Integer = 2
    '表类型
    Private Const FLEXGRID_THREE_CELL As Integer = 3
    ''' <summary>
    ''' Column 4 of cfgStruct holds the value or formula text. Its relation rows carry RTCol = 4,
    ''' and it is the only column whose text goes through AnalyseFormula.
    ''' </summary>
    Private Const FLEXGRID_FOUR_CELL As Integer = 4
    Private Const FLEXGRID_FIVE_CELL As Integer = 5
    Private Const FLEXGRID_SIX_CELL As Integer = 6

    '表结构控件const
    '序号
    Private Const CELL_FIELD_NO As String = "序号"
    '表名称
    Private Const CELL_FIELD_NAME As String = "表名称"
    '表类型
    Private Const CELL_FIELD_TYPE As String = "表类型"
    '表描述
    Private Const CELL_FIELD_DESCRIBE As String = "表描述"

    '用户最多可以插入多少行
    Private Const FLEXGRID_MAX_ROWS As Integer = 20
    '明细表的const
    Private Const TABLE_TYPE_MXB As String = "明细表"
    '直接计算表的const
    Private Const TABLE_TYPE_ZJJS As String = "直接计算表"
    '汇总计算表的const
    Private Const TABLE_TYPE_HZJS As String = "汇总计算表"

    '引起改变的原因
    '装载数据
    Private Const CHANGED_CAUSE_LOADDATA As Integer = 0
    '编辑数据
    Private Const CHANGED_CAUSE_EDITDATA As Integer = 1

    '新建表const
    Private Const NEW_TABLE As String = "新建表"

    '撤消命令的文本
    Private Const CMD_UNDO_TEXT As String = "撤消(&U)"
    '无法撤消命令的文本
    Private Const CMD_CANNOT_UNDO_TEXT As String = "无法撤消"
#End Region
#Region " Structure "
#End Region
#Region " Member Variable "
    ''' <summary>
    ''' Holds the three tables Receipts_Inf, Receipts_RowInf and Receipts_RelationInf. LoadDataSet
    ''' creates it, and it is disposed and set to Nothing when the form closes.
    ''' </summary>
    Private m_ReceiptsDataSet As DataSet
    ''' <summary>
    ''' While this is CHANGED_CAUSE_LOADDATA, both CellChanged handlers return at once, so cell
    ''' writes made by the fill routines create no data rows.
    ''' </summary>
    Private m_CauseChange As Integer

    '记录转化后的表名
    Private m_strTableName As String
    ''' <summary>
    ''' GetRowNo sets this together with m_strTableName, and GetColNoToChar reads it. For each
    ''' reference, GetRowNo must therefore run before GetColNoToChar.
    ''' </summary>
    Private m_guidTable As Guid
#End Region

    ''' <summary>
    ''' The DataSet must be loaded before LoadFlexGrid, because LoadFlexGrid calls ShowTblView,
    ''' which reads Receipts_Inf.
    ''' </summary>
    Private Sub frmReceiptsEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_CauseChange = CHANGED_CAUSE_LOADDATA
        '载入DataSet
        LoadDataSet()
        '载入FlexGrid
        LoadFlexGrid()

        ' Only from here on do user edits in either grid reach the DataSet.
        m_CauseChange = CHANGED_CAUSE_EDITDATA
    End Sub

    ''' <summary>
    ''' Editing is allowed only when the grid row above the entered row has a table name. As a
    ''' result, new tables can be typed only directly below the last filled row.
    ''' </summary>
    Private Sub cfgTableName_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgTableName.EnterCell
        '如果选择了无效的行,则不能编辑
        If cfgTableName.Item(cfgTableName.Row - 1, FLEXGRID_TWO_CELL) Is Nothing Then
            cfgTableName.AllowEditing = False
        Else
            cfgTableName.AllowEditing = True
        End If

        ' The insert and delete table commands need a table GUID in the current row.
        If cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL) Is Nothing Then
            cmdInsertRow.Enabled = False
            cmdDelRow.Enabled = False
        Else
            cmdInsertRow.Enabled = True
            cmdDelRow.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' No line can be edited while the selected table row has no name, since new lines would have
    ''' no RSUID to belong to.
    ''' </summary>
    Private Sub cfgStruct_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgStruct.EnterCell
        If cfgTableName.Item(cfgTableName.Row, FLEXGRID_TWO_CELL) Is Nothing Then
            cfgStruct.AllowEditing = False
            Exit Sub
        End If
        cfgStruct.AllowEditing = True

        ' A struct row without a GUID has no Receipts_RowInf row, so every line command is
        ' disabled for it.
        If cfgStruct.Item(cfgStruct.Row, FLEXGRID_ONE_CELL) Is Nothing Then
            cmdAddRow.Enabled = False
            cmdDeleteRow.Enabled = False
            C1cmdRowInf.Enabled = False
            C1cmdFormular.Enabled = False

            Exit Sub
        Else
            cmdAddRow.Enabled = True
            cmdDeleteRow.Enabled = True

            ' The row-info dialog applies only to the item column (2), and the formula dialog only
            ' to column 4. This mirrors the column tests in ClickButton.
            If cfgStruct.Col = FLEXGRID_TWO_CELL Then
                C1cmdRowInf.Enabled = True
                C1cmdFormular.Enabled = False
            ElseIf cfgStruct.Col = FLEXGRID_FOUR_CELL Then
                C1cmdRowInf.Enabled = False
                C1cmdFormular.Enabled = True
            Else
                C1cmdRowInf.Enabled = False
                C1cmdFormular.Enabled = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Stores a name or type edit from cfgTableName into Receipts_Inf, creating the data row the
    ''' first time a name is typed into an empty grid row.
    ''' </summary>
    Private Sub cfgTableName_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgTableName.CellChanged
        Dim newRow, selectRow As DataRow
        Dim tableName As String
        Dim strSearch As String

        '初始化时不自动生成命令
        If m_CauseChange = CHANGED_CAUSE_LOADDATA Then
            Exit Sub
        ElseIf e.Col = FLEXGRID_ONE_CELL Then
            Exit Sub
        End If

        '如果控件改变的列是表类型
        If e.Col = FLEXGRID_THREE_CELL Then
            If cfgTableName.Item(e.Row, FLEXGRID_ONE_CELL) Is Nothing Then
                MessageBox.Show("表名不能为空！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                ShowTblView()
                Exit Sub
            End If
        End If
        ' The column-2 text is right-trimmed, so a name made only of spaces becomes "" and is
        ' refused below.
        tableName = RTrim(cfgTableName.Item(e.Row, FLEXGRID_TWO_CELL))

        '如果字符串是空串
        If tableName = "" Then
            MessageBox.Show("表名不能为空！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

            ShowTblView()
            Exit Sub
        End If

        ' Checks for a duplicate name among the other tables; excluding the row's own RSUID lets a
        ' table keep its current name. Quotes are doubled for the filter, so O'Neil becomes
        ' 'O''Neil'. For a new row, column 1 is Nothing and formats as empty, so every existing
        ' table with that name counts.
        strSearch = String.Format("{0} = '{1}' And {2} <> '{3}'", "RSName", tableName.Replace("'", "''"), "RSUID", cfgTableName.Item(e.Row, FLEXGRID_ONE_CELL))
        If m_ReceiptsDataSet.Tables("Receipts_Inf").Select(strSearch).Length > 0 Then
            '如果表中已经有了该表名
            MessageBox.Show("此表名已存在！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            ShowTblView()
        Else
            ' New table: the GUID goes into the grid first and is then copied into the data row.
            ' RSNo takes the grid row index, and the type defaults to 1.
            If cfgTableName.Item(e.Row, FLEXGRID_ONE_CELL) Is Nothing Then
                cfgTableName.Item(e.Row, FLEXGRID_ONE_CELL) = System.Guid.NewGuid
                newRow = m_ReceiptsDataSet.Tables("Receipts_Inf").NewRow()
                newRow("RSUID") = cfgTableName.Item(e.Row, FLEXGRID_ONE_CELL)
                newRow("RSNo") = e.Row
                newRow("RSName") = tableName
                newRow("RSType") = 1

                m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Add(newRow)
            Else
                ' Rows.Find looks the GUID up through the primary key of Receipts_Inf, so that key
                ' must be RSUID.
                selectRow = m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Find(cfgTableName.Item(e.Row, FLEXGRID_ONE_CELL))
                If Not selectRow Is Nothing Then
                    selectRow("RSName") = tableName
                    ' Types are mapped TABLE_TYPE_MXB → 1 and TABLE_TYPE_ZJJS → 2; any other text,
                    ' including an empty cell, becomes 3. ShowTblView applies the reverse mapping.
                    If cfgTableName.Item(e.Row, FLEXGRID_THREE_CELL) = TABLE_TYPE_MXB Then
                        selectRow("RSType") = 1
                    ElseIf cfgTableName.Item(e.Row, FLEXGRID_THREE_CELL) = TABLE_TYPE_ZJJS Then
                        selectRow("RSType") = 2
                    Else
                        selectRow("RSType") = 3
                    End If
                End If
            End If
            ' Redraws from the DataSet, so the grid always shows what was stored, in RSNo order.
            ShowTblView()
        End If
    End Sub

    ''' <summary>
    ''' The menu opens only when the current row (not the row under the mouse) holds a table GUID.
    ''' </summary>
    Private Sub cfgTableName_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgTableName.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim mPos As Point
            mPos = New Point(e.X, e.Y)

            If cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL) Is Nothing Then
            Else
                '显示弹出使菜单
                C1EditMenu.ShowContextMenu(cfgTableName, mPos)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores an edit from cfgStruct into Receipts_RowInf and Receipts_RelationInf. Column 2 holds
    ''' an item text, and column 4 holds a value or formula.
    ''' </summary>
    Private Sub cfgStruct_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgStruct.CellChanged
        Dim rowFormula As DataRow
        Dim arrRowSelect() As DataRow
        Dim rowInfo As DataRow
        Dim rowStruct As DataRow
        Dim tableInfo As DataView
        Dim tableGuid As Guid
        Dim i As Integer
        Dim strTemp As String
        Dim strFormula As String
        Dim strSelect As String

        ' Any exception ends the handler with a warning, and the grid is then redrawn from the
        ' data set.
        Try
            '如果自动生成命令
            If m_CauseChange = CHANGED_CAUSE_LOADDATA Then
                Exit Sub
            End If

            '是标识列
            If e.Col = FLEXGRID_ONE_CELL Then
                Exit Sub
            End If

            '获取当前选中的表名称
            tableGuid = cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL)


            ' A row without a GUID is a new line; a row with a GUID updates the relation row of
            ' the edited column.
            If cfgStruct.Item(e.Row, FLEXGRID_ONE_CELL) Is Nothing Then
                '此时为添加行
                tableInfo = New DataView(m_ReceiptsDataSet.Tables("Receipts_RowInf"))
                tableInfo.RowFilter = String.Format("{0} = '{1}'", "RSUID", tableGuid)

                ' Creates lines for every empty grid row from the edited row down to just after
                ' the existing lines, so RWNo stays contiguous. Example: with 3 lines and an edit
                ' in grid row 6, i runs 6, 5, 4, and three lines with RWNo 6, 5 and 4 are added,
                ' each with one relation row for e.Col.
                For i = e.Row To tableInfo.Count + 1 Step -1
                    cfgStruct.Item(i, FLEXGRID_ONE_CELL) = System.Guid.NewGuid

                    '添加行信息
                    rowInfo = m_ReceiptsDataSet.Tables("Receipts_RowInf").NewRow
                    rowInfo("RWUID") = cfgStruct.Item(i, FLEXGRID_ONE_CELL)
                    rowInfo("RWNo") = i
                    ' New lines start with RWSpecialRow 0, RWIsAddChildRow 0 and RWAfterPoint 2,
                    ' the values ClickButton later offers in frmRowInf.
                    rowInfo("RWSpecialRow") = 0
                    rowInfo("RWIsAddChildRow") = 0
                    rowInfo("RWAfterPoint") = 2
                    rowInfo("RSUID") = tableGuid

                    m_ReceiptsDataSet.Tables("Receipts_RowInf").Rows.Add(rowInfo)

                    '添加公式
                    rowFormula = m_ReceiptsDataSet.Tables("Receipts_RelationInf").NewRow()
                    rowFormula("RTUID") = System.Guid.NewGuid
                    rowFormula("RWUID") = cfgStruct.Item(i, FLEXGRID_ONE_CELL)
                    rowFormula("RSUID") = tableGuid
                    ' For columns other than 2 and 4, the new relation row gets no RTCol or
                    ' RTFormula.
                    If e.Col = FLEXGRID_TWO_CELL Then
                        rowFormula("RTCol") = FLEXGRID_TWO_CELL
                        rowFormula("RTFormula") = cfgStruct.Item(i, FLEXGRID_TWO_CELL)
                        rowFormula("RTFormulaUse") = 0
                    ElseIf e.Col = FLEXGRID_FOUR_CELL Then
                        rowFormula("RTCol") = FLEXGRID_FOUR_CELL
                        ' RTFormulaUse is 1 when AnalyseFormula converted the references, 2 for
                        ' text starting with "=" that it could not convert (shown red by
                        ' ShowDataView), and 0 for a plain value.
                        strFormula = AnalyseFormula(RTrim(cfgStruct.Item(i, FLEXGRID_FOUR_CELL)))
                        If strFormula = Nothing Then
                            rowFormula("RTFormula") = RTrim(cfgStruct.Item(i, FLEXGRID_FOUR_CELL))
                            If RTrim(cfgStruct.Item(i, FLEXGRID_FOUR_CELL)).StartsWith("=") = True Then
                                rowFormula("RTFormulaUse") = 2
                            Else
                                rowFormula("RTFormulaUse") = 0
                            End If
                        Else
                            rowFormula("RTFormula") = strFormula
                            ' RTFormulaArea is 2 when a "!" appears after the first character,
                            ' meaning the text names another table, and 1 otherwise.
                            ' cmdDelRow_Click re-checks only the area-2 formulas.
                            If RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL)).IndexOf("!") > 0 Then
                                rowFormula("RTFormulaArea") = 2
                            Else
                                rowFormula("RTFormulaArea") = 1
                            End If
                            rowFormula("RTFormulaUse") = 1
                        End If
                    End If
                    m_ReceiptsDataSet.Tables("Receipts_RelationInf").Rows.Add(rowFormula)
                Next
            Else
                ' An existing line has at most one relation row per column, found by RWUID and the
                ' numeric RTCol.
                strSelect = String.Format("{0} = '{1}' And {2} = {3}", "RWUID", cfgStruct.Item(e.Row, FLEXGRID_ONE_CELL), "RTCol", e.Col)
                arrRowSelect = m_ReceiptsDataSet.Tables("Receipts_RelationInf").Select(strSelect)

                If arrRowSelect.Length > 0 Then
                    ' A column-4 row is classified again exactly as on creation, because the user
                    ' may have switched between a plain value and a formula.
                    If arrRowSelect(0)("RTCol") = FLEXGRID_FOUR_CELL Then
                        strFormula = AnalyseFormula(RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL)))
                        If strFormula = Nothing Then
                            arrRowSelect(0)("RTFormula") = RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL))
                            If RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL)).StartsWith("=") = True Then
                                arrRowSelect(0)("RTFormulaUse") = 2
                            Else
                                arrRowSelect(0)("RTFormulaUse") = 0
                            End If
                        Else
                            arrRowSelect(0)("RTFormula") = strFormula
                            If RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL)).IndexOf("!") > 0 Then
                                arrRowSelect(0)("RTFormulaArea") = 2
                            Else
                                arrRowSelect(0)("RTFormulaArea") = 1
                            End If
                            arrRowSelect(0)("RTFormulaUse") = 1
                        End If
                    Else
                        ' Column 2 and any other column store the trimmed text as a plain value.
                        arrRowSelect(0)("RTFormula") = RTrim(cfgStruct.Item(e.Row, e.Col))
                        arrRowSelect(0)("RTFormulaUse") = 0
                    End If
                Else
                    '添加公式
                    rowFormula = m_ReceiptsDataSet.Tables("Receipts_RelationInf").NewRow()
                    rowFormula("RTUID") = System.Guid.NewGuid
                    rowFormula("RWUID") = cfgStruct.Item(e.Row, FLEXGRID_ONE_CELL)
                    rowFormula("RSUID") = tableGuid
                    If e.Col = FLEXGRID_TWO_CELL Then
                        rowFormula("RTCol") = FLEXGRID_TWO_CELL
                        rowFormula("RTFormula") = cfgStruct.Item(e.Row, FLEXGRID_TWO_CELL)
                        rowFormula("RTFormulaUse") = 0
                    ElseIf e.Col = FLEXGRID_FOUR_CELL Then
                        rowFormula("RTCol") = FLEXGRID_FOUR_CELL
                        strFormula = AnalyseFormula(RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL)))
                        If strFormula = Nothing Then
                            rowFormula("RTFormula") = RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL))
                            If RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL)).StartsWith("=") = True Then
                                rowFormula("RTFormulaUse") = 2
                            Else
                                rowFormula("RTFormulaUse") = 0
                            End If
                        Else
                            rowFormula("RTFormula") = strFormula
                            If RTrim(cfgStruct.Item(e.Row, FLEXGRID_FOUR_CELL)).IndexOf("!") > 0 Then
                                rowFormula("RTFormulaArea") = 2
                            Else
                                rowFormula("RTFormulaArea") = 1
                            End If
                            rowFormula("RTFormulaUse") = 1
                        End If
                    End If
                    m_ReceiptsDataSet.Tables("Receipts_RelationInf").Rows.Add(rowFormula)
                End If
            End If

            ' Redrawing shows the formulas converted back into display form and recolours column
            ' 4.
            ShowDataView()
        Catch ex As Exception
            ' Any exception ends the handler with a warning, and the grid is then redrawn from the
            ' data set.
            MessageBox.Show(ex.Message, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            ShowDataView()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as cfgTableName_MouseDown, with the line menu C1EditMenu2.
    ''' </summary>
    Private Sub cfgStruct_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgStruct.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim mPos As Point
            mPos = New Point(e.X, e.Y)

            If cfgStruct.Item(cfgStruct.Row, FLEXGRID_ONE_CELL) Is Nothing Then
            Else
                '显示弹出使菜单
                C1EditMenu2.ShowContextMenu(cfgStruct, mPos)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking opens the same dialog as the row-info or formula command, chosen by the
    ''' current column inside ClickButton.
    ''' </summary>
    Private Sub cfgStruct_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgStruct.DoubleClick
        ClickButton()
    End Sub

    ''' <summary>
    ''' Deletes the selected table, its lines, and every cross-table formula that no longer resolves
    ''' once the table is gone.
    ''' </summary>
    Private Sub cmdDelRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelRow.Click
        Dim delRow, updateRow As DataRow
        Dim dataRowChangedFormula As DataRowView
        Dim arrRowUpdate() As DataRow
        Dim formulaView As DataView
        Dim arrRowSearch As DataRow()
        Dim intRowCount As Integer
        Dim strSearch As String
        Dim intNo As Integer
        Dim arrDeleteFormular As ArrayList

        '获取删除的序号
        delRow = m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Find(cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL))
        If Not delRow Is Nothing Then
            '删除表Receipts_Inf
            intNo = delRow("RSNo")
            delRow.Delete()
        Else
            Exit Sub
        End If

        '更新大于删除行的行号
        strSearch = String.Format("{0} > {1}", "RSNo", intNo)
        arrRowUpdate = m_ReceiptsDataSet.Tables("Receipts_Inf").Select(strSearch)
        For Each updateRow In arrRowUpdate
            updateRow("RSNo") = updateRow("RSNo") - 1
        Next

        '删除表Receipts_RowInf
        strSearch = String.Format("{0} = '{1}'", "RSUID", cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL))
        arrRowSearch = m_ReceiptsDataSet.Tables("Receipts_RowInf").Select(strSearch)
        For Each delRow In arrRowSearch
            delRow.Delete()
        Next

        '删除所有表达式被修改的
        formulaView = New DataView(m_ReceiptsDataSet.Tables("Receipts_RelationInf"))
        formulaView.RowFilter = String.Format("{0} = {1} And {2} = {3}", "RTFormulaUse", 1, "RTFormulaArea", 2)
        arrDeleteFormular = New ArrayList()
        ' The RTUIDs are collected first and deleted afterwards, because deleting rows would
        ' change the DataView while it is being enumerated.
        For Each dataRowChangedFormula In formulaView
            If ChangeFormulaToShow(dataRowChangedFormula("RTFormula")) = Nothing Then
                arrDeleteFormular.Add(dataRowChangedFormula("RTUID"))
            End If
        Next

        '删除公式中用到的单元
        For intRowCount = 0 To arrDeleteFormular.Count - 1
            delRow = m_ReceiptsDataSet.Tables("Receipts_RelationInf").Rows.Find(arrDeleteFormular(intRowCount))
            If Not delRow Is Nothing Then
                delRow.Delete()
            End If
        Next

        ' Redraws the table list; the lower grid is not refreshed here.
        ShowTblView()
    End Sub

    ''' <summary>
    ''' GetChanges is Nothing when nothing changed since loading or since the last AcceptChanges, so
    ''' closing then needs no prompt.
    ''' </summary>
    Private Sub frmReceiptsEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not m_ReceiptsDataSet.GetChanges Is Nothing Then

            Select Case MessageBox.Show("是否保存对表的修改？", "提示", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' After Yes, the data set is released only when the save succeeded; otherwise
                ' closing is cancelled.
                Case DialogResult.Yes
                    ' After Yes the data set is released only when the save succeeded; otherwise
                    ' closing is cancelled.
                    If SavePrj(Environment.CurrentDirectory + "\SysCommon.dat", m_ReceiptsDataSet, Nothing) <> 0 Then
                        MsgBox("保存数据失败！", , "警告")
                        e.Cancel = True
                        Exit Sub
                    End If
                    m_ReceiptsDataSet.Dispose()
                    m_ReceiptsDataSet = Nothing
                ' No rolls back every change since the last AcceptChanges before releasing the
                ' data set.
                Case DialogResult.No
                    m_ReceiptsDataSet.RejectChanges()
                    m_ReceiptsDataSet.Dispose()
                    m_ReceiptsDataSet = Nothing
                ' Cancel keeps the form open with all edits intact.
                Case DialogResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        Else
            m_ReceiptsDataSet.Dispose()
            m_ReceiptsDataSet = Nothing
        End If
    End Sub

    Private Sub cmdAddRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddRow.Click
        Dim searchUpdate As DataRow
        Dim arrSearchUpdate As DataRow()
        Dim searchString As String
        Dim row As Integer
        Dim infRow As DataRow

        row = cfgStruct.Row

        searchString = String.Format("{0} = '{1}' And {2} >= {3}", "RSUID", _
            cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL), _
            "RWNo", row)
        ' The shift covers only the selected table's lines. The grid row equals RWNo because
        ' ShowDataView places each line at row RWNo.
        arrSearchUpdate = m_ReceiptsDataSet.Tables("Receipts_RowInf").Select(searchString, "RWNo")
        '更新行结构信息
        For Each searchUpdate In arrSearchUpdate
            searchUpdate("RWNo") = searchUpdate("RWNo") + 1
        Next

        '添加新行的结构信息
        infRow = m_ReceiptsDataSet.Tables("Receipts_RowInf").NewRow()
        infRow("RWUID") = System.Guid.NewGuid
        infRow("RSUID") = cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL)
        infRow("RWNo") = row
        infRow("RWIsAddChildRow") = 0
        infRow("RWAfterPoint") = 2
        infRow("RWSpecialRow") = 0
        m_ReceiptsDataSet.Tables("Receipts_RowInf").Rows.Add(infRow)

        ShowDataView()
    End Sub


    ''' <summary>
    ''' Deletes the line at the current struct row, closes the gap in RWNo, and removes converted
    ''' formulas that no longer resolve.
    ''' </summary>
    Private Sub cmdDeleteRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteRow.Click
        Dim row As Integer
        Dim infRow, searchUpdate, delFormuraId As DataRow
        Dim searchString As String
        Dim arrSearchUpdate As DataRow()
        Dim intFormulaIndex As Integer
        Dim formulaView As DataView
        Dim tableFormulaChanged As DataRowView
        Dim arrDeleteFormular As ArrayList

        row = cfgStruct.Row

        ' The line is found by its RWUID from column 1. An empty grid row finds nothing, but
        ' renumbering still runs for the rows below it.
        infRow = m_ReceiptsDataSet.Tables("Receipts_RowInf").Rows.Find(cfgStruct.Item(cfgStruct.Row, FLEXGRID_ONE_CELL))
        If Not infRow Is Nothing Then
            infRow.Delete()
        End If


        searchString = String.Format("{0} = '{1}' And {2} > {3}", "RSUID", _
            cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL), _
            "RWNo", row)
        arrSearchUpdate = m_ReceiptsDataSet.Tables("Receipts_RowInf").Select(searchString, "RWNo")
        For Each searchUpdate In arrSearchUpdate
            searchUpdate("RWNo") = searchUpdate("RWNo") - 1
        Next

        ' Every converted formula of every table is rendered again, since any of them may
        ' reference the deleted line's id. Those that no longer resolve are collected and then
        ' deleted by RTUID.
        formulaView = New DataView(m_ReceiptsDataSet.Tables("Receipts_RelationInf"))
        formulaView.RowFilter = String.Format("{0} = {1}", "RTFormulaUse", 1)

        arrDeleteFormular = New ArrayList()
        For Each tableFormulaChanged In formulaView
            If ChangeFormulaToShow(tableFormulaChanged("RTFormula")) = Nothing Then
                arrDeleteFormular.Add(tableFormulaChanged("RTUID"))
            End If
        Next

        For intFormulaIndex = 0 To arrDeleteFormular.Count - 1
            delFormuraId = m_ReceiptsDataSet.Tables("Receipts_RelationInf").Rows.Find(arrDeleteFormular(intFormulaIndex))
            If Not delFormuraId Is Nothing Then
                delFormuraId.Delete()
            End If
        Next

        ShowDataView()
    End Sub

    ''' <summary>
    ''' Rewrites display references such as [B3] or [Other!A2] into stored [rowId!colNo] form. It
    ''' returns Nothing when basDBio.CheckFormula rejects the text, when a reference cannot be
    ''' resolved, or on any exception. Text outside brackets is copied unchanged.
    ''' </summary>
    Public Function AnalyseFormula(ByVal strFormula As String) As String
        Dim reg As System.Text.RegularExpressions.Regex
        Dim m As System.Text.RegularExpressions.Match
        Dim mc As System.Text.RegularExpressions.MatchCollection

        Dim arrtagStr As ArrayList
        Dim arrTag As ArrayList

        Dim strFormulaWithoutTable As String

        Dim intPos As Integer
        Dim intTemp As Integer
        Dim intColno As Integer
        Dim nIndex As Integer
        Dim strRowID As String
        Dim strTableName As String
        Dim strFilter As String

        Dim dataRowTable() As DataRow

        Try
            If basDBio.CheckFormula(strFormula) Then

                ' The group v captures the text between one pair of brackets that contains no
                ' bracket itself.
                reg = New System.Text.RegularExpressions.Regex("\[(?<v>[^\[\]]*)\]")

                arrtagStr = New ArrayList()
                arrTag = New ArrayList()

                mc = reg.Matches(strFormula)
                For Each m In mc
                    '如果找不到该元素，将他添加到arraylist中
                    If arrtagStr.IndexOf(m.Groups("v").Value) < 0 Then
                        arrtagStr.Add(m.Groups("v").Value)

                        Dim i As Integer
                        ' Without "!", the reference is to the selected table. The letters before
                        ' the first digit give the column and the remaining digits give the row.
                        ' Example: for "B3", i stops at 1, so "B" goes to GetDispCharToColNo and 3
                        ' to GetRowID.
                        If m.Groups("v").Value.IndexOf("!") < 0 Then
                            For i = 0 To m.Groups("v").Value.Length - 1
                                If IsNumeric(m.Groups("v").Value.Chars(i)) Then
                                    Exit For
                                End If
                            Next

                            intColno = GetDispCharToColNo(CType(cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL), Guid), m.Groups("v").Value.Substring(0, i))
                            ' GetDispCharToColNo returns 0 for letters that are not valid for this
                            ' table type, so the whole formula is refused.
                            If intColno = 0 Then
                                AnalyseFormula = Nothing
                                Exit Function
                            End If

                            ' When no digit follows the letters, Substring(i) is "" and CInt
                            ' throws, and the catch below makes the result Nothing. Row 0 stands
                            ' for the whole table.
                            strRowID = GetRowID(CType(cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL), Guid), CInt(m.Groups("v").Value.Substring(i)))
                            If strRowID = Nothing Then
                                AnalyseFormula = Nothing
                                Exit Function
                            End If
                            arrTag.Add("[" & strRowID & "!" & intColno & "]")
                        Else
                            ' With "!", the text before it is a table name looked up by RSName.
                            ' Example: for "Cost!A2", intPos is 4, the scan stops at i = 6, and
                            ' Substring(5, 1) yields "A".
                            intPos = m.Groups("v").Value.IndexOf("!")
                            strTableName = m.Groups("v").Value.Substring(0, intPos)

                            '根据表名获取Table表中的信息
                            strFilter = String.Format("{0} = '{1}'", "RSName", strTableName.Replace("'", "''"))
                            dataRowTable = m_ReceiptsDataSet.Tables("Receipts_Inf").Select(strFilter)

                            If dataRowTable.Length > 0 Then
                                For i = intPos To m.Groups("v").Value.Length - 1
                                    If IsNumeric(m.Groups("v").Value.Chars(i)) Then
                                        Exit For
                                    End If
                                Next

                                ' The column letters are resolved against the named table's own
                                ' type, not the selected table's.
                                intColno = GetDispCharToColNo(CType(dataRowTable(0)("RSUID"), Guid), m.Groups("v").Value.Substring(intPos + 1, i - intPos - 1))
                                If intColno = 0 Then
                                    AnalyseFormula = Nothing
                                    Exit Function
                                End If

                                strRowID = GetRowID(CType(dataRowTable(0)("RSUID"), Guid), CInt(m.Groups("v").Value.Substring(i)))
                                If strRowID = Nothing Then
                                    AnalyseFormula = Nothing
                                    Exit Function
                                End If
                                arrTag.Add("[" & strRowID & "!" & intColno & "]")
                            End If

                        End If
                    End If
                Next

                ' Second pass: the result is rebuilt from the text before each match, followed by
                ' that match's converted tag, and finally any text after the last match.
                intTemp = 0
                strFormulaWithoutTable = Nothing
                For Each m In mc
                    '把公式加上
                    strFormulaWithoutTable = strFormulaWithoutTable + strFormula.Substring(intTemp, m.Index - intTemp)
                    For nIndex = arrtagStr.Count - 1 To 0 Step -1
                        If m.Groups("v").Value = arrtagStr(nIndex) Then
                            strFormulaWithoutTable = strFormulaWithoutTable & arrTag(nIndex)
                        End If
                    Next
                    intTemp = m.Length + m.Index
                    m = m.NextMatch
                Next
                If intTemp <> strFormula.Length Then
                    strFormulaWithoutTable = strFormulaWithoutTable + strFormula.Substring(intTemp, strFormula.Length - intTemp)
                End If
            End If

            ' When CheckFormula rejects the text, strFormulaWithoutTable was never assigned, so
            ' Nothing is returned.
            AnalyseFormula = strFormulaWithoutTable
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Turns a stored formula back into display form: the id in each [id!col] becomes a row number,
    ''' col becomes letters, and references to other tables get a "TableName!" prefix. It returns
    ''' Nothing as soon as an id matches neither a table nor a line.
    ''' </summary>
    Private Function ChangeFormulaToShow(ByVal strFormula As String) As String
        Dim reg As System.Text.RegularExpressions.Regex
        Dim m As System.Text.RegularExpressions.Match
        Dim mc As System.Text.RegularExpressions.MatchCollection

        Dim arrtagStr As ArrayList
        Dim arrTag As ArrayList

        Dim strFormulaWithoutTable As String

        Dim strValue As String
        Dim intPos As Integer
        Dim intTemp As Integer
        Dim nIndex As Integer
        Dim intRowNo As Integer

        reg = New System.Text.RegularExpressions.Regex("\[(?<v>[^\[\]]*)\]")

        arrtagStr = New ArrayList()
        arrTag = New ArrayList()

        mc = reg.Matches(strFormula)
        For Each m In mc
            '如果找不到该元素，将他添加到arraylist中
            If arrtagStr.IndexOf(m.Groups("v").Value) < 0 Then
                arrtagStr.Add(m.Groups("v").Value)

                intPos = m.Groups("v").Value.IndexOf("!")

                ' Cleared before each lookup, because GetRowNo leaves it unchanged when a line's
                ' table cannot be found.
                m_strTableName = ""
                ' GetRowNo must run before GetColNoToChar, since it sets the m_guidTable that the
                ' column lookup uses.
                intRowNo = GetRowNo(basCommon.GetGUIDByStr(m.Groups("v").Value.Substring(0, intPos)))
                If intRowNo = -1 Then
                    Exit Function
                End If

                strValue = GetColNoToChar(CInt(m.Groups("v").Value.Substring(intPos + 1)))
                If m_strTableName = "" Then
                    arrTag.Add("[" & strValue & intRowNo & "]")
                Else
                    arrTag.Add("[" & m_strTableName & "!" & strValue & intRowNo & "]")
                End If
            End If
        Next

        ' The text is rebuilt exactly as in AnalyseFormula, here with display tags in place of
        ' stored ones.
        intTemp = 0
        strFormulaWithoutTable = Nothing
        For Each m In mc
            '把公式加上
            strFormulaWithoutTable = strFormulaWithoutTable + strFormula.Substring(intTemp, m.Index - intTemp)
            For nIndex = arrtagStr.Count - 1 To 0 Step -1
                If m.Groups("v").Value = arrtagStr(nIndex) Then
                    strFormulaWithoutTable = strFormulaWithoutTable & arrTag(nIndex)
                End If
            Next
            intTemp = m.Length + m.Index
            m = m.NextMatch
        Next
        If intTemp <> strFormula.Length Then
            strFormulaWithoutTable = strFormulaWithoutTable + strFormula.Substring(intTemp, strFormula.Length - intTemp)
        End If

        ChangeFormulaToShow = strFormulaWithoutTable

    End Function

    ''' <summary>
    ''' Maps display column letters to the stored cfgStruct column for the table's type. Type 1 has
    ''' A=2 and B=4; type 2 has A–E = 2, 3, 4, 5, 6; type 3 has A=2, B=4, C=5, D=7. For types 1 and
    ''' 2 the letters match the header captions set in cfgTableName_SelChange.
    ''' </summary>
    Public Function GetDispCharToColNo(ByVal guidTable As Guid, ByVal strDispChar As String) As Integer
        Dim infRow As DataRow
        Dim listTableValid As ArrayList
        Dim intTableType As Object
        Dim intColNo As Integer

        infRow = m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Find(guidTable)

        If Not infRow Is Nothing Then
            listTableValid = New ArrayList
            intTableType = infRow("RSType")
            Select Case intTableType
                Case 1
                    listTableValid.Add(2)
                    listTableValid.Add(4)
                Case 2
                    listTableValid.Add(2)
                    listTableValid.Add(3)
                    listTableValid.Add(4)
                    listTableValid.Add(5)
                    listTableValid.Add(6)
                Case 3
                    listTableValid.Add(2)
                    listTableValid.Add(4)
                    listTableValid.Add(5)
                    listTableValid.Add(7)
            End Select

            ' It returns 0 (the Integer default) when the table is unknown, its type is not 1–3,
            ' or the letters lie beyond the type's list. Example: "C" in a type-1 table gives
            ' index 2, which is past the last index 1.
            intColNo = GetDispCharToExcelCol(strDispChar)
            If intColNo <= listTableValid.Count - 1 Then
                Return CInt(listTableValid(intColNo))
            End If
        End If
    End Function

    ' 功能：将显示的列字母转化为列序号
    ' 参数：strDispChar   显示的列字母
    ' 返回：列序号(A为0)
    Public Function GetDispCharToExcelCol(ByVal strDispChar As String) As Integer
        ' Single letters count from A = 0. Two letters give (first + 1) × 26 + second, so "AA" is
        ' 26 and "AB" is (0 + 1) × 26 + 1 = 27. The letters must be uppercase, since 65 is the
        ' code of "A".
        If strDispChar.Length = 1 Then
            GetDispCharToExcelCol = Asc(strDispChar) - 65
        Else
            GetDispCharToExcelCol = (Asc(strDispChar.Chars(0)) - 65 + 1) * 26 + Asc(strDispChar.Chars(1)) - 65
        End If
    End Function

    ''' <summary>
    ''' Row 0 refers to the whole table, so the table's own GUID is returned. Otherwise the RWUID of
    ''' the line with that RWNo is returned, or Nothing if the table has no such line.
    ''' </summary>
    Public Function GetRowID(ByVal guidTable As Guid, ByVal intRow As Integer) As String
        Dim arrstrSearch() As DataRow
        Dim strSearch As String

        If intRow = 0 Then
            GetRowID = guidTable.ToString()
            Exit Function
        End If

        strSearch = String.Format("{0} = '{1}' And {2} = {3}", "RSUID", guidTable, "RWNo", intRow)
        arrstrSearch = m_ReceiptsDataSet.Tables("Receipts_RowInf").Select(strSearch)

        If arrstrSearch.Length > 0 Then
            GetRowID = GetGuidString(CType(arrstrSearch(0)("RWUID"), Guid))
        Else
            GetRowID = Nothing
        End If
    End Function

    '参数：guidRowID   表名、行号 根据guidRowID获取行号
    Public Function GetRowNo(ByVal guidRowID As Guid) As Integer
        ' Resolves a stored reference id, first as a table (giving row 0) and then as a line
        ' (giving its RWNo). It also sets m_guidTable to the owning table, and sets m_strTableName
        ' to that table's name only when it is not the selected table. It returns -1 when the id
        ' is neither.
        Dim infSearch As DataRow
        Dim infRowSearch As DataRow

        '如果guidRowID指向表名，则返回0行，否则由行号得出相应行的信息
        infSearch = m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Find(guidRowID)
        If Not infSearch Is Nothing Then
            m_guidTable = guidRowID

            GetRowNo = 0
            ' A reference to the selected table itself needs no name prefix in the display.
            If Not m_guidTable.Equals(cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL)) Then
                m_strTableName = RTrim(infSearch("RSName"))
            Else
                m_strTableName = ""
            End If
            Exit Function
        End If

        infRowSearch = m_ReceiptsDataSet.Tables("Receipts_RowInf").Rows.Find(guidRowID)
        If Not infRowSearch Is Nothing Then
            GetRowNo = infRowSearch("RWNo")

            '获取表名
            If Not infRowSearch("RSUID").Equals(cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL)) Then
                infSearch = m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Find(infRowSearch("RSUID"))
                If Not infSearch Is Nothing Then
                    m_guidTable = CType(infSearch("RSUID"), Guid)
                    m_strTableName = RTrim(infSearch("RSName"))
                End If
            Else
                m_guidTable = CType(cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL), Guid)
                m_strTableName = ""
            End If
        Else
            GetRowNo = -1
        End If
    End Function

    ''' <summary>
    ''' Reverses GetDispCharToColNo for the table in m_guidTable. Example: in a type-2 table, column
    ''' 5 sits at index 3, which gives "D". A column missing from the list gives index -1, and
    ''' ChangColNoToChar turns that into "".
    ''' </summary>
    Private Function GetColNoToChar(ByVal intColNo As Integer) As String
        Dim dataRowInfo As DataRow
        Dim listTableValid As ArrayList
        Dim intTableType As Object
        Dim intDataColNo As Integer

        dataRowInfo = m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Find(m_guidTable)
        If Not dataRowInfo Is Nothing Then
            listTableValid = New ArrayList
            intTableType = dataRowInfo("RSType")
            Select Case intTableType
                Case 1
                    listTableValid.Add(2)
                    listTableValid.Add(4)
                Case 2
                    listTableValid.Add(2)
                    listTableValid.Add(3)
                    listTableValid.Add(4)
                    listTableValid.Add(5)
                    listTableValid.Add(6)
                Case 3
                    listTableValid.Add(2)
                    listTableValid.Add(4)
                    listTableValid.Add(5)
                    listTableValid.Add(7)
            End Select

            intDataColNo = listTableValid.IndexOf(intColNo)

            Return ChangColNoToChar(intDataColNo)
        Else
            Return Nothing
        End If
    End Function



    ' 功能：将列序号转化为列字母
    ' 参数：intColNo   列序号
    ' 返回：列字母
    Private Function ChangColNoToChar(ByVal intColNo As Integer) As String
        ' Index 0 gives "A" and 25 gives "Z". From 26 on the result has two letters: 26 gives
        ' "AA", 27 gives "AB", and 701 gives "ZZ". An index below 0 or above 701 falls outside the
        ' alphabet string and is caught, giving "".
        Dim tableValid As String
        Dim rowInfo As DataRowView
        Dim dataRowInfo As DataRow

        tableValid = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        Try
            If intColNo > 25 Then
                ChangColNoToChar = tableValid.Chars(CInt(Fix(intColNo / 26) - 1)).ToString & tableValid.Chars(intColNo Mod 26).ToString
            Else
                ChangColNoToChar = tableValid.Chars(intColNo).ToString
            End If
        Catch ex As Exception
            ChangColNoToChar = ""
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' cfgTableName gets four columns and cfgStruct gets seven. In both grids column 1 has width 0
    ''' and holds the GUID.
    ''' </summary>
    Private Sub LoadFlexGrid()
        Initialize(cfgTableName, FLEXGRID_MAX_ROWS, 4, 1, 1, 0, 0)
        SetColData(cfgTableName, FLEXGRID_ZERO_CELL, CELL_FIELD_NO, 30, CELL_NUMBER, "", "", False, True, False)
        SetColData(cfgTableName, FLEXGRID_ONE_CELL, "", 0, CELL_OBJECT, "", "", False, False, False)
        SetColData(cfgTableName, FLEXGRID_TWO_CELL, CELL_FIELD_NAME, 180, CELL_TEXTSTRING, "", "", False, False, False)
        SetColData(cfgTableName, FLEXGRID_THREE_CELL, CELL_FIELD_TYPE, 80, CELL_COMBO, "明细表|直接计算表|汇总计算表", "", False, False, False)

        ShowTblView()

        ' ShowTblView ends by setting CHANGED_CAUSE_EDITDATA, so the guard has to be raised again
        ' while cfgStruct is set up.
        m_CauseChange = CHANGED_CAUSE_LOADDATA
        Initialize(cfgStruct, FLEXGRID_MAX_ROWS, 7, 1, 1, 0, 0)
        SetColData(cfgStruct, FLEXGRID_ZERO_CELL, CELL_FIELD_NO, 30, CELL_NUMBER, "", "", False, True, False)
        SetColData(cfgStruct, FLEXGRID_ONE_CELL, "", 0, CELL_OBJECT, "", "", False, False, False)
        SetColData(cfgStruct, FLEXGRID_TWO_CELL, "项目(A)", 150, CELL_TEXTSTRING, "", "", False, False, False)
        ' Columns 3, 5 and 6 start with width 0. cfgTableName_SelChange widens them according to
        ' the selected table's type.
        SetColData(cfgStruct, FLEXGRID_THREE_CELL, "各年相等参数设置", 0, CELL_NUMBER, "", "", False, False, True)
        SetColData(cfgStruct, FLEXGRID_FOUR_CELL, "第N年(B)", 150, CELL_TEXTSTRING, "", "", False, False, False)
        SetColData(cfgStruct, FLEXGRID_FIVE_CELL, "以后年度", 0, CELL_NUMBER, "", "", False, False, True)
        SetColData(cfgStruct, FLEXGRID_SIX_CELL, "", 0, CELL_NUMBER, "", "", False, False, True)
        m_CauseChange = CHANGED_CAUSE_EDITDATA
    End Sub

    ''' <summary>
    ''' Always starts from a new, empty DataSet. When GetTableData reports a nonzero result, only a
    ''' message is shown and the form opens with whatever was loaded.
    ''' </summary>
    Private Sub LoadDataSet()
        Dim arrTableName As ArrayList

        m_ReceiptsDataSet = New DataSet()

        arrTableName = New ArrayList()
        arrTableName.Add("Receipts_Inf")
        arrTableName.Add("Receipts_RowInf")
        arrTableName.Add("Receipts_RelationInf")

        If GetTableData(Environment.CurrentDirectory + "\SysCommon.dat", m_ReceiptsDataSet, arrTableName) <> 0 Then
            MsgBox("获取收益法数据集失败")
        End If
    End Sub

    ''' <summary>
    ''' Redraws the table list from Receipts_Inf, placing each table at grid row RSNo, so RSNo
    ''' values must be unique and start at 1.
    ''' </summary>
    Private Sub ShowTblView()
        Dim tableInfo As DataRowView
        Dim tableView As DataView

        m_CauseChange = CHANGED_CAUSE_LOADDATA

        '这边显示表的信息
        cfgTableName.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, FLEXGRID_ZERO_CELL, cfgTableName.Rows.Count - 1, FLEXGRID_THREE_CELL)

        tableView = New DataView(m_ReceiptsDataSet.Tables("Receipts_Inf"))
        tableView.Sort = "RSNo"

        ' The grid keeps at least 20 rows and always has an empty row after the last table.
        ' Example: 25 tables give 27 rows, with rows 1–25 filled and row 26 free for a new name.
        If tableView.Count + 1 >= FLEXGRID_MAX_ROWS Then
            cfgTableName.Rows.Count = tableView.Count + 2
        Else
            cfgTableName.Rows.Count = FLEXGRID_MAX_ROWS
        End If

        For Each tableInfo In tableView
            cfgTableName.Item(tableInfo("RSNo"), FLEXGRID_ZERO_CELL) = tableInfo("RSNo")
            cfgTableName.Item(tableInfo("RSNo"), FLEXGRID_ONE_CELL) = tableInfo("RSUID")
            cfgTableName.Item(tableInfo("RSNo"), FLEXGRID_TWO_CELL) = tableInfo("RSName")

            If tableInfo("RSType") = 1 Then
                cfgTableName.Item(tableInfo("RSNo"), FLEXGRID_THREE_CELL) = TABLE_TYPE_MXB
            ElseIf tableInfo("RSType") = 2 Then
                cfgTableName.Item(tableInfo("RSNo"), FLEXGRID_THREE_CELL) = TABLE_TYPE_ZJJS
            Else
                cfgTableName.Item(tableInfo("RSNo"), FLEXGRID_THREE_CELL) = TABLE_TYPE_HZJS
            End If
        Next

        m_CauseChange = CHANGED_CAUSE_EDITDATA
    End Sub

    ''' <summary>
    ''' Redraws the lines of the table selected in cfgTableName, placing each at grid row RWNo and
    ''' filling columns 2 and 4 from its relation rows.
    ''' </summary>
    Private Sub ShowDataView()
        Dim rowInfo, rowFormula As DataRow
        Dim rowInfos() As DataRow
        Dim tableGuid As Guid
        Dim strFilter As String
        Dim formulaName As Object

        m_CauseChange = CHANGED_CAUSE_LOADDATA

        cfgStruct.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, FLEXGRID_ZERO_CELL, _
        cfgStruct.Rows.Count - 1, FLEXGRID_SIX_CELL)

        '获取当前选中的表名称
        tableGuid = cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL)
        strFilter = String.Format("{0} = '{1}'", "RSUID", tableGuid)

        rowInfos = m_ReceiptsDataSet.Tables("Receipts_RowInf").Select(strFilter, "RWNo")

        ' Uses the same sizing rule as ShowTblView: at least 20 rows, plus one empty row after the
        ' last line.
        If rowInfos.Length + 1 >= FLEXGRID_MAX_ROWS Then
            cfgStruct.Rows.Count = rowInfos.Length + 2
        Else
            cfgStruct.Rows.Count = FLEXGRID_MAX_ROWS
        End If

        Dim style As C1.Win.C1FlexGrid.CellStyle = cfgStruct.Styles.Add("Red")
        style.ForeColor = Color.Red

        For Each rowInfo In rowInfos
            cfgStruct.Item(rowInfo("RWNo"), FLEXGRID_ZERO_CELL) = rowInfo("RWNo")
            cfgStruct.Item(rowInfo("RWNo"), FLEXGRID_ONE_CELL) = rowInfo("RWUID")
            strFilter = String.Format("{0} = '{1}'", "RWUID", rowInfo("RWUID"))
            Dim formulas() As DataRow
            formulas = m_ReceiptsDataSet.Tables("Receipts_RelationInf").Select(strFilter, "RTCol")
            For Each rowFormula In formulas
                formulaName = rowFormula("RTCol")
                If formulaName = 2 Then
                    cfgStruct.Item(rowInfo("RWNo"), FLEXGRID_TWO_CELL) = rowFormula("RTFormula")
                ElseIf formulaName = 4 Then
                    Dim formula As String

                    ' Use 2 marks "=" text that AnalyseFormula could not convert. It is shown as
                    ' stored and in red, while other texts reset column 4 to the default style.
                    If CInteger(rowFormula("RTFormulaUse"), 0) = 2 Then
                        formula = RTrim(rowFormula("RTFormula"))
                        cfgStruct.SetCellStyle(rowInfo("RWNo"), 4, style)
                    Else
                        cfgStruct.SetCellStyle(rowInfo("RWNo"), 4, Nothing)
                        ' Only text that starts with "=" holds stored references to convert back.
                        ' Plain values are shown as stored.
                        If RTrim(rowFormula("RTFormula")).StartsWith("=") = True Then
                            formula = ChangeFormulaToShow(RTrim(rowFormula("RTFormula")))
                        Else
                            formula = RTrim(rowFormula("RTFormula"))
                        End If
                    End If

                    cfgStruct.Item(rowInfo("RWNo"), FLEXGRID_FOUR_CELL) = formula
                End If
            Next
        Next

        m_CauseChange = CHANGED_CAUSE_EDITDATA
    End Sub

    Private Sub cfgStruct_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgStruct.KeyDown
        If e.KeyCode = Keys.Delete Then

        End If
        ' Ctrl+S saves the whole data set. AcceptChanges after a successful save means the close
        ' prompt asks only about later edits.
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.S
                    If SavePrj(Environment.CurrentDirectory + "\SysCommon.dat", m_ReceiptsDataSet, Nothing) = 0 Then
                        m_ReceiptsDataSet.AcceptChanges()
                    Else
                        MsgBox("保存数据失败！", , "警告")
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same save shortcut as cfgStruct_KeyDown, so it works in whichever grid has focus.
    ''' </summary>
    Private Sub cfgTableName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgTableName.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.S
                    If SavePrj(Environment.CurrentDirectory + "\SysCommon.dat", m_ReceiptsDataSet, Nothing) = 0 Then
                        m_ReceiptsDataSet.AcceptChanges()
                    Else
                        MsgBox("保存数据失败！", , "警告")
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Shows the cfgStruct columns that apply to the selected table's type and sets their header
    ''' letters, then redraws the lines. A type of TABLE_TYPE_MXB hides 3, 5 and 6, TABLE_TYPE_ZJJS
    ''' shows all of them, and TABLE_TYPE_HZJS hides only 3.
    ''' </summary>
    Private Sub cfgTableName_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgTableName.SelChange
        ' Header captions are written into row 0 of cfgStruct, so the guard keeps
        ' cfgStruct_CellChanged from storing them.
        m_CauseChange = CHANGED_CAUSE_LOADDATA
        If cfgTableName.Item(cfgTableName.Row, FLEXGRID_THREE_CELL) = TABLE_TYPE_MXB Then
            cfgStruct.Cols(FLEXGRID_THREE_CELL).Width = 0
            cfgStruct.Cols(FLEXGRID_FIVE_CELL).Width = 0
            cfgStruct.Cols(FLEXGRID_SIX_CELL).Width = 0
            cfgStruct.Item(0, FLEXGRID_FOUR_CELL) = "第N年(B)"
        ElseIf cfgTableName.Item(cfgTableName.Row, FLEXGRID_THREE_CELL) = TABLE_TYPE_ZJJS Then
            cfgStruct.Cols(FLEXGRID_THREE_CELL).Width = 150
            cfgStruct.Cols(FLEXGRID_FIVE_CELL).Width = 100
            cfgStruct.Cols(FLEXGRID_SIX_CELL).Width = 100
            cfgStruct.Item(0, FLEXGRID_THREE_CELL) = "各年相等参数设置(B)"
            cfgStruct.Item(0, FLEXGRID_FOUR_CELL) = "第N年(C)"
            cfgStruct.Item(0, FLEXGRID_FIVE_CELL) = "以后年度(D)"
            cfgStruct.Item(0, FLEXGRID_SIX_CELL) = "期末残余价值(E)"

        ElseIf cfgTableName.Item(cfgTableName.Row, FLEXGRID_THREE_CELL) = TABLE_TYPE_HZJS Then
            cfgStruct.Cols(FLEXGRID_THREE_CELL).Width = 0
            cfgStruct.Cols(FLEXGRID_FIVE_CELL).Width = 100
            cfgStruct.Cols(FLEXGRID_SIX_CELL).Width = 100

            cfgStruct.Item(0, FLEXGRID_FOUR_CELL) = "第N年(B)"
            cfgStruct.Item(0, FLEXGRID_FIVE_CELL) = "以后年度(C)"
            cfgStruct.Item(0, FLEXGRID_SIX_CELL) = "直接变现价值(D)"
        End If
        m_CauseChange = CHANGED_CAUSE_EDITDATA

        ShowDataView()
    End Sub

    ''' <summary>
    ''' Inserts a new table above the current one and shifts that table and every later one down by
    ''' one RSNo.
    ''' </summary>
    Private Sub cmdInsertRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInsertRow.Click
        Dim updateRow As DataRow
        Dim arrUpdateRows As DataRow()
        Dim strSearch As String
        Dim rowNo As Integer
        Dim newRow As DataRow
        Dim intDefaultNo As Integer

        rowNo = cfgTableName.Row
        If cfgTableName.Item(rowNo, FLEXGRID_ONE_CELL) Is Nothing Then
            Exit Sub
        End If
        strSearch = String.Format("{0} >= {1}", "RSNo", rowNo)
        arrUpdateRows = m_ReceiptsDataSet.Tables("Receipts_Inf").Select(strSearch, "RSNo")
        ' Select sorts by RSNo, so after the loop updateRow is the last table, which now has the
        ' highest RSNo. Example: with tables 1–4 and the cursor on 2, they become 3, 4 and 5, and
        ' the new table takes RSNo 2 and is named NEW_TABLE & "5".
        For Each updateRow In arrUpdateRows
            updateRow("RSNo") = updateRow("RSNo") + 1
        Next

        intDefaultNo = updateRow("RSNo")

        newRow = m_ReceiptsDataSet.Tables("Receipts_Inf").NewRow()
        newRow("RSUID") = System.Guid.NewGuid
        newRow("RSNo") = rowNo
        newRow("RSName") = NEW_TABLE & intDefaultNo
        ' A new table always starts as type 1 (TABLE_TYPE_MXB).
        newRow("RSType") = 1

        m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Add(newRow)

        ShowTblView()
    End Sub

    ''' <summary>
    ''' When the table list has focus, only the table commands apply.
    ''' </summary>
    Private Sub cfgTableName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgTableName.GotFocus
        cmdInsertRow.Enabled = True
        cmdDelRow.Enabled = True

        cmdAddRow.Enabled = False
        cmdDeleteRow.Enabled = False
        C1cmdRowInf.Enabled = False
        C1cmdFormular.Enabled = False
    End Sub

    ''' <summary>
    ''' When the line grid has focus, the line commands apply. The row-info and formula commands are
    ''' left for cfgStruct_EnterCell to decide by column.
    ''' </summary>
    Private Sub cfgStruct_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgStruct.GotFocus
        cmdInsertRow.Enabled = False
        cmdDelRow.Enabled = False

        cmdAddRow.Enabled = True
        cmdDeleteRow.Enabled = True
    End Sub


    ''' <summary>
    ''' Same save as the Ctrl+S handlers.
    ''' </summary>
    Private Sub C1cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdSave.Click
        If SavePrj(Environment.CurrentDirectory + "\SysCommon.dat", m_ReceiptsDataSet, Nothing) = 0 Then
            m_ReceiptsDataSet.AcceptChanges()
        Else
            MsgBox("保存数据失败！", , "警告")
        End If
    End Sub

    Private Sub AddUndo()
    End Sub

    ''' <summary>
    ''' Switches the undo command between its active caption and the disabled "cannot undo" caption.
    ''' </summary>
    Public Sub SetUndoCom(ByVal bUndo As Boolean)
        If bUndo = True Then
            cmdUndo.Text = CMD_UNDO_TEXT
            cmdUndo.Enabled = True
        Else
            cmdUndo.Text = CMD_CANNOT_UNDO_TEXT
            cmdUndo.Enabled = False
        End If
    End Sub

    Private Sub C1cmdRowInf_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdRowInf.Click
        ClickButton()
    End Sub

    ''' <summary>
    ''' Opens the dialog that fits the current cfgStruct column. In column 2, frmRowInf edits the
    ''' line's settings; in column 4, frmFormula edits the formula.
    ''' </summary>
    Private Sub ClickButton()
        Dim rowFormular As DataRow
        Dim rowInfo As DataRow
        Dim rowGuid As Guid
        Dim arrFormularRows() As DataRow
        Dim strSearch As String

        If cfgStruct.Col = FLEXGRID_TWO_CELL Then
            rowGuid = cfgStruct.Item(cfgStruct.Row, FLEXGRID_ONE_CELL)
            rowInfo = m_ReceiptsDataSet.Tables("Receipts_RowInf").Rows.Find(rowGuid)
            If Not rowInfo Is Nothing Then
                ' Settings missing from the row are passed as 0 through CInteger. The table type
                ' is passed as its display text from column 3.
                Dim frmRowInf As New frmRowInf(cfgTableName.Item(cfgTableName.Row, FLEXGRID_THREE_CELL), RTrim(cfgStruct.Item(cfgStruct.Row, FLEXGRID_TWO_CELL)), CInteger(rowInfo("RWAfterPoint"), 0), CInteger(rowInfo("RWSpecialRow"), 0), CInteger(rowInfo("RWIsAddChildRow"), 0))
                If frmRowInf.ShowDialog() = DialogResult.OK Then
                    rowInfo("RWAfterPoint") = frmRowInf.GetDotAfter
                    rowInfo("RWSpecialRow") = frmRowInf.GetSpecialRow
                    rowInfo("RWIsAddChildRow") = frmRowInf.GetIsAddChildRow
                    ' Writing the item name into the cell goes through cfgStruct_CellChanged,
                    ' which stores it in the column-2 relation row.
                    cfgStruct.Item(cfgStruct.Row, FLEXGRID_TWO_CELL) = frmRowInf.GetItemName
                End If
            End If
        End If

        If cfgStruct.Col = FLEXGRID_FOUR_CELL Then
            Dim strFormula, strExcelFormula As String
            rowGuid = cfgStruct.Item(cfgStruct.Row, FLEXGRID_ONE_CELL)
            ' Looks up the existing column-4 relation row of this line, so the dialog works on
            ' that row's RSUID and RTUID.
            strSearch = String.Format("{0} = '{1}' And {2} = {3}", "RWUID", rowGuid, "RTCol", cfgStruct.Col)
            arrFormularRows = m_ReceiptsDataSet.Tables("Receipts_RelationInf").Select(strSearch)
            If arrFormularRows.Length > 0 Then
                Dim frmFormularEdit As New frmFormula(m_ReceiptsDataSet, arrFormularRows(0)("RSUID"), cfgStruct.Item(cfgStruct.Row, cfgStruct.Col), arrFormularRows(0)("RTUID"))
                If frmFormularEdit.ShowDialog() = DialogResult.OK Then
                    strFormula = frmFormularEdit.GetFormula
                    strExcelFormula = frmFormularEdit.GetChangedFormula
                    ' The cell is updated only when GetChangedFormula returns Nothing. Writing the
                    ' cell then passes the text through cfgStruct_CellChanged and AnalyseFormula.
                    If strExcelFormula = Nothing Then
                        cfgStruct.Item(cfgStruct.Row, cfgStruct.Col) = strFormula
                    End If
                End If
            Else
                ' No relation row exists yet, so fresh RTUID and RSUID values are prepared for the
                ' dialog. The row is not added to the table here; the cell write below creates the
                ' stored row.
                rowFormular = m_ReceiptsDataSet.Tables("Receipts_RelationInf").NewRow()
                rowFormular("RTUID") = System.Guid.NewGuid
                rowFormular("RSUID") = cfgTableName.Item(cfgTableName.Row, FLEXGRID_ONE_CELL)

                Dim frmFormularEdit As New frmFormula(m_ReceiptsDataSet, rowFormular("RSUID"), cfgStruct.Item(cfgStruct.Row, cfgStruct.Col), rowFormular("RTUID"))
                If frmFormularEdit.ShowDialog() = DialogResult.OK Then
                    strFormula = frmFormularEdit.GetFormula
                    strExcelFormula = frmFormularEdit.GetChangedFormula
                    If strExcelFormula = Nothing Then
                        cfgStruct.Item(cfgStruct.Row, cfgStruct.Col) = strFormula
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same entry point as the double-click and row-info command; ClickButton picks the dialog by
    ''' column.
    ''' </summary>
    Private Sub C1cmdFormular_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdFormular.Click
        ClickButton()
    End Sub
End Class
