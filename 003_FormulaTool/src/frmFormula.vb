' Keeps a two-level list of formula groups and formulas in the DataSet m_dsFormula, shows it in
' the tree grid c1fgFormulaView, and evaluates the selected formula using parameter values typed
' into c1fgCompute. Load reads both tables from Formula.mdb in the current directory, or creates
' that database. Every editing handler (cell edit, insert, delete, group/formula conversion, cut,
' copy, paste, clear, import) first changes DataSet rows and their Order values, then calls
' ShowDBFML_Group_Formula to rebuild the grid from the DataSet. The grid is only a view: handlers
' find DataSet rows through the IDs it keeps in hidden columns 0 and 5. The m_sign flag is raised
' while code writes cells, so the CellChanged handlers ignore those writes. Edits stay pending
' until Save or the close prompt passes them to SaveToDataBase.
Imports C1.Win.C1FlexGrid
Imports C1.ZenraFen
Imports System.IO

Public Class frmFormula

#Region "变量定义"
    ''' <summary>
    ''' Maximum name length. It is the MaxLength of GTGroupName and FTFormulaName when
    ''' CreateDBFormula builds a new schema, and the cap at which PasteGrid stops lengthening a
    ''' duplicate group name.
    ''' </summary>
    Private Const DEF_FDSTR_MAXLEN64 As Integer = 64
    ''' <summary>
    ''' MaxLength given by CreateDBFormula to the group remark, the formula definition and the
    ''' formula remark columns.
    ''' </summary>
    Private Const DEF_FDSTR_MAXLEN255 As Integer = 255
    Private Const DEF_FDINT_GTID As Integer = 1         '分组ID在Order表格中所在的列号
    Private Const DEF_FDINT_FTID As Integer = 2         '公式ID在Order表格中所在的列号

    Private m_InitWidth As Integer
    ''' <summary>
    ''' Holds 'FML_GroupingTable(GT)', whose rows are found by GTUID, and 'FML_FormulaTable(FT)',
    ''' found by FTUID, whose GTUID names the owning group. Order numbers groups among themselves
    ''' and formulas within their group. Every handler edits these rows and the grid is redrawn from
    ''' them, so this DataSet, not the grid, is what gets saved or exported.
    ''' </summary>
    Private m_dsFormula As DataSet                      '保存数据库中的公式
    Private m_CopyRow As Integer                        '保存复制的行数
    ''' <summary>
    ''' Set to 1 around code that writes grid cells, so both CellChanged handlers return at once. It
    ''' is a plain flag, not a counter: any called routine that sets it back to 0
    ''' (ShowDBFML_Group_Formula always does at its end) re-enables the handlers for the rest of the
    ''' caller's block.
    ''' </summary>
    Private m_sign As Integer
    ''' <summary>
    ''' One counter shared by both kinds of insert. cmdInsert_Click appends it to a default formula
    ''' or group name and then adds 1, so numbering runs on across kinds: a new formula gets 1, a
    ''' group inserted next gets 2. Load resets it to 1.
    ''' </summary>
    Private m_AddFTNum As Integer                       '有增加新公式时自动加1
    ''' <summary>
    ''' Variable names that the parser's GetVariables returned for the formula shown on the right.
    ''' It is replaced on every click or double-click of a formula row, and btnCompute_Click builds
    ''' its value list in exactly this order.
    ''' </summary>
    Private m_alsVariables As ArrayList = New ArrayList    '保存计算所需参数
    ''' <summary>
    ''' Last known form width and left-panel width. frmFormula_SizeChanged rescales the panel by
    ''' their ratio. Both stay 0 until Load sets them, which keeps that handler idle during
    ''' construction.
    ''' </summary>
    Dim intWindowWidth As Integer                      '窗口宽度
    Dim intPanelWidth As Integer                       '面板宽度
    ''' <summary>
    ''' Number of distinct parameter rows written to c1fgCompute (rows 1..m_Row). btnCompute_Click
    ''' never moves its row pointer past this value.
    ''' </summary>
    Dim m_Row As Integer                                '公式所包含的参数个数
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "窗体加载事件"
    '窗体加载事件
    Private Sub frmFormula_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oDB As clsAccessDB
        Dim dbTable As DataTable

        ' Default-name numbering starts at 1 for each opening of the form.
        m_AddFTNum = 1
        m_InitWidth = Me.Width              '保存窗体初始宽度
        m_dsFormula = New DataSet

        '对Panelleft的宽度进行初始化，为窗体宽度的一半
        Panelleft.Width = Me.Width / 2
        ' Records both widths after the half split, so later SizeChanged events keep the panel at
        ' this share of the form. For an 800-wide form the panel is 400 and the ratio is 1/2.
        intWindowWidth = Me.Width
        intPanelWidth = Panelleft.Width

        '对公式列表进行格式化
        Initialize(c1fgFormulaView, 50, 8, 1, 2, HEAD_CELL_HEIGHT, 0)
        ' Held at 1 while both grids are set up and filled, so CellChanged raised by these writes
        ' is ignored. ShowDBFML_Group_Formula sets it back to 0 at its end.
        m_sign = 1
        ' Column layout read by every handler: 0 group ID, 1 marker, 2 name, 3 definition, 4
        ' remark, 5 formula ID, 6 kind (1 group, 2 formula), 7 position. Columns 0, 5, 6 and 7 are
        ' hidden but carry the keys used to find DataSet rows.
        SetColData(c1fgFormulaView, 0, "GTUID", HIDE_COLUMN_WIDTH, CELL_OBJECT, "", "", False, False, False)           'Order表格默认的行号
        SetColData(c1fgFormulaView, 1, "", 20, CELL_OBJECT, "", "", False, True, True)                           '标识列
        SetColData(c1fgFormulaView, 2, "名称", 100, CELL_TEXTSTRING, "", "", True, False, False)            '名称列
        SetColData(c1fgFormulaView, 3, "定义", 100, CELL_TEXTSTRING, "", "", False, False, False)           '定义列
        SetColData(c1fgFormulaView, 4, "说明", 120, CELL_TEXTSTRING, "", "", False, False, False)          '说明列
        SetColData(c1fgFormulaView, 5, "FTUID", HIDE_COLUMN_WIDTH, CELL_OBJECT, "", "", False, False, False)           'Order表格默认的行号
        SetColData(c1fgFormulaView, 6, "标识", HIDE_COLUMN_WIDTH, CELL_NUMBER, "", "", False, False, False)           '标识列（1表示分组，2表示公式）
        SetColData(c1fgFormulaView, 7, "序号", HIDE_COLUMN_WIDTH, CELL_NUMBER, "", "", False, False, False)           '序号列（指示一个分组或公式在同组中的排列位置）

        '对公式计算表格进行格式化
        Initialize(c1fgCompute, 30, 3, 1, 1, HEAD_CELL_HEIGHT, 0)
        ' Parameter grid: column 0 is a running number, 1 the parameter name, 2 the value the user
        ' types. The click handlers fill rows from row 1 down; row 0 is the header.
        SetColData(c1fgCompute, 0, "序号", 30, CELL_TEXTSTRING, "", "", False, True, True)              '编号列
        SetColData(c1fgCompute, 1, "参数名称", 100, CELL_TEXTSTRING, "", "", False, True, True)                 '参数名称列
        SetColData(c1fgCompute, 2, "参数设定值", 100, CELL_TEXTSTRING, "", "", False, False, False)             '参数设定值列

        '加载财务数据库中所有的公式，保存在dsFormula数据集中
        If File.Exists(Directory.GetCurrentDirectory + "\Formula.mdb") = True Then
            ' The database path is built from the current working directory, which need not be the
            ' program's folder. SaveToDataBase and CreateDBFormula build the same path, so all
            ' three must agree on it.
            oDB = New clsAccessDB
            oDB.DBName = Directory.GetCurrentDirectory + "\Formula.mdb"
            ' Each table is added under the exact name the rest of the form looks up,
            ' parenthesised suffix included, and its SELECT names the database table of the same
            ' name.
            dbTable = m_dsFormula.Tables.Add("FML_GroupingTable(GT)")
            oDB.GetData("SELECT * FROM [FML_GroupingTable(GT)]", dbTable, True)

            dbTable = m_dsFormula.Tables.Add("FML_FormulaTable(FT)")
            oDB.GetData("SELECT * FROM [FML_FormulaTable(FT)]", dbTable, True)

            ' Marks the loaded rows as unchanged, so HasChanges reports only later edits and the
            ' close prompt does not appear for a form that was only opened.
            m_dsFormula.AcceptChanges()
        Else                                                    '如果不存在数据库，则创建它
            ' On a first run the schema is built in memory and the database file is created from
            ' it. Both tables start empty, so the grid shows only blank rows.
            CreateDBFormula()
        End If

        ' Must run before the first rebuild, because ShowDBFML_Group_Formula looks up the style
        ' named "3333" by name for every group row.
        AddFlexCellType()                   '在代码中为c1fgFormulaView加入新的类型
        ShowDBFML_Group_Formula()           '显示c1fgFormulaView的值

        '不高亮显示行被选中的单元
        c1fgCompute.HighLight = HighLightEnum.Never
        ' Tints the parameter-name column with the same MintCream colour that group rows get from
        ' style "3333".
        c1fgCompute.Cols(1).Style.BackColor = Color.MintCream

        txtFormulaName.ReadOnly = True      '设置只读属性，不允许对公式进行编辑
        txtFormula.ReadOnly = True
        txtResult.ReadOnly = True

        ' The compute button and the parameter grid stay off until a formula row is clicked. After
        ' that, txtFormula_TextChanged turns the button on whenever the formula text is not empty.
        btnCompute.Enabled = False
        c1fgCompute.Enabled = False     '禁用公式参数列表的可用属性
        c1fgFormulaView.Cols(1).AllowResizing = False           '不允许对第二列的大小进行修改

        m_sign = 0

        ' Registers the white style "33". cmdFormula_Click applies it to a group row that it turns
        ' into a formula.
        AddFlexCellType1()                  '在代码中为c1fgFormulaView加入新的类型
        ' New groups are typed into the blank rows the rebuild leaves under the list, not into
        ' appended rows. CellChanged treats any row with no ID in column 0 as new.
        c1fgFormulaView.AllowAddNew = False     '不允许增加新行
    End Sub
#End Region

    '修改窗体的大小
    Private Sub frmFormula_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Resizes the left panel in proportion to the form. A 400-wide panel in an 800-wide form,
        ' widened to 1000, becomes 400 × 1000 / 800 = 500. Both widths are then stored for the
        ' next change. The zero test keeps this idle before Load runs and avoids a division by
        ' zero.
        If intWindowWidth <> 0 And intPanelWidth <> 0 Then
            Panelleft.Width = intPanelWidth * Me.Width / intWindowWidth
            intPanelWidth = Me.Panelleft.Width
            intWindowWidth = Me.Width
        End If
    End Sub

    Private Sub frmFormula_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim result As Windows.Forms.DialogResult
        ' Asks only when the DataSet holds pending edits. Yes saves and then closes, No closes and
        ' drops the edits, Cancel keeps the form open.
        If m_dsFormula.HasChanges = True Then
            result = MsgBox("公式已修改，是否保存？", MsgBoxStyle.YesNoCancel, "提示：")
            Select Case result
                Case MsgBoxResult.Yes
                    SaveToDataBase()
                Case MsgBoxResult.No

                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        e.Cancel = False
    End Sub

#Region "第一窗口公式计算、按钮"
    Private Sub btnCompute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompute.Click
        Dim expr As ExpressionParser.Expression.ExpressionParser
        ' i walks m_alsVariables and n walks parameter rows. n starts at 1 because row 0 of
        ' c1fgCompute is the header.
        Dim i As Integer = 0
        Dim n As Integer = 1
        Dim values As ArrayList

        expr = New ExpressionParser.Expression.ExpressionParser
        values = New ArrayList

        ' Evaluate receives values as a plain list, so its order must follow m_alsVariables. A name
        ' that occurs twice takes its value from the first parameter row with that name.
        While i <= m_alsVariables.Count - 1
            Try
                ' A variable is consumed only when the value at row n is numeric.
                ' c1fgCompute_CellChanged replaces non-numeric input with 0, and the click
                ' handlers seed each row with 0, so filled rows hold numbers.
                If (IsNumeric(c1fgCompute.Item(n, 2))) Then
                    Dim m As Integer = 1
                    ' No search is needed for row 1, which holds the first variable; from row 2
                    ' on, rows 1..n are searched by name. Example: variables a, b, a with rows 1 =
                    ' a, 2 = b and m_Row 2. i=0 takes row 1; i=1 finds b at row 2; i=2, with n
                    ' held at 2, finds a at row 1. Values are a, b, a.
                    If m < n Then
                        For m = 1 To n
                            If m_alsVariables(i) = c1fgCompute.Item(m, 1) Then
                                values.Add(c1fgCompute.Item(m, 2))   '保存计算所需的值
                                GoTo except
                            End If
                        Next
                    End If
                    ' Reached when the name is not found in rows 1..n: the value at row n is taken
                    ' as is.
                    values.Add(c1fgCompute.Item(n, 2))    '保存计算所需的值
except:
                    ' n stops at m_Row. Once the distinct rows run out, later repeated names are
                    ' resolved only by the search above.
                    If n < m_Row Then
                        n = n + 1
                    Else
                        n = m_Row
                    End If
                    i = i + 1
                End If
            Catch ex As ArithmeticException
                MsgBox(ex.Message, vbExclamation, Me.Text)

            End Try
        End While

        Try
            ' Evaluates the text in the read-only txtFormula, which holds the formula loaded by
            ' the last click. The parser reports problems through ErrorMessage, and a non-empty
            ' message blanks the result box before it is shown.
            txtResult.Text = expr.Evaluate(txtFormula.Text, values) '计算值
            If expr.ErrorMessage = "" Then
            Else
                txtResult.Text = ""
                MsgBox(expr.ErrorMessage, vbExclamation, Me.Text)
            End If
        Catch
            ' Any exception from Evaluate is reported with the parser's ErrorMessage text;
            ' txtResult keeps what it held before.
            MsgBox(expr.ErrorMessage, vbExclamation, Me.Text)
        End Try
    End Sub
#End Region

#Region "分隔条的修改事件"
    '分隔条的修改事件
    Private Sub Splitter1_SplitterMoving(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoving
        '为Splitter1设置一个固定值
        Splitter1.MinExtra = 160
        ' MinSize keeps the left panel at least 180 pixels wide and MinExtra keeps at least 160
        ' pixels for the area to its right. The values are reapplied on each drag.
        Splitter1.MinSize = 180
    End Sub
#End Region

#Region "第一个窗口DoubleClick事件"
    '第一个窗口DoubleClick事件
    Private Sub c1fgFormulaView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgFormulaView.DoubleClick
        Dim CurrentRow As Integer
        Dim FTUID As Guid
        Dim dlg As frmDefineDialog
        Dim expr As ExpressionParser.Expression.ExpressionParser

        Dim i As Integer
        Dim j As Integer

        ' Only formula rows (kind 2) open the definition dialog. The dialog receives the shared
        ' DataSet and the formula's FTUID from column 5, so any changes it makes land directly in
        ' m_dsFormula.
        If c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 2 Then
            ' The row number is kept because the grid is rebuilt below. The code assumes the
            ' formula is still at the same grid row after the rebuild.
            CurrentRow = c1fgFormulaView.Row

            FTUID = c1fgFormulaView.Item(c1fgFormulaView.Row, 5)
            dlg = New frmDefineDialog(m_dsFormula, FTUID)
            ' Both dialog outcomes run the same steps: rebuild the grid from the DataSet, load the
            ' row's name and definition into the side panel, blank the result, and refill the
            ' parameter grid from the formula's variables.
            If dlg.ShowDialog() = DialogResult.OK Then
                ShowDBFML_Group_Formula()       '重新显示弹出窗体的值
                txtFormulaName.Text = Trim(c1fgFormulaView.Item(CurrentRow, 2))
                txtFormula.Text = Trim(c1fgFormulaView.Item(CurrentRow, 3))     '加载公式的内容
                txtResult.Text = ""
                c1fgCompute.Enabled = True      '使用公式计算表格可用
                m_sign = 1
                ' Clears from row 1, keeping the header row. The flag keeps
                ' c1fgCompute_CellChanged from reacting to the cleared cells.
                c1fgCompute.Clear(ClearFlags.Content, 1, 0, c1fgCompute.Rows.Count - 1, c1fgCompute.Cols.Count - 1)     '清空表格值
                m_sign = 0

                expr = New ExpressionParser.Expression.ExpressionParser
                ' The variables are read from the text box just filled, so they match the
                ' definition shown in the side panel.
                m_alsVariables = expr.GetVariables(txtFormula.Text)            '加载公式所包含的参数，保存在m_alsVariables中

                '控制对Compute表格的修改不触发事件
                If m_alsVariables.Count > 0 Then
                    ' j is the next free parameter row. Each variable is first compared with rows
                    ' 1..j-1; a name already present jumps past the write and gets no row. Rows
                    ' therefore hold distinct names in first-seen order: variables x, y, x give
                    ' rows 1 = x, 2 = y and m_Row = 2.
                    j = 1
                    For i = 0 To m_alsVariables.Count - 1
                        m_sign = 1
                        Dim n As Integer = 1
                        If n < j Then
                            For n = 1 To j - 1
                                If c1fgCompute.Item(n, 1) = m_alsVariables(i) Then
                                    GoTo err
                                End If
                            Next
                        End If
                        ' Each new row starts at value 0, so btnCompute_Click finds a number in
                        ' every filled row even if the user types nothing.
                        c1fgCompute.Item(j, 0) = j
                        c1fgCompute.Item(j, 1) = m_alsVariables(i)
                        c1fgCompute.Item(j, 2) = 0
                        j = j + 1
err:
                    Next
                    ' Number of distinct parameter rows. This is the bound that btnCompute_Click
                    ' keeps its row pointer within.
                    m_Row = j - 1
                    m_sign = 0
                End If
            Else
                ' Runs the same refresh when the dialog is closed without OK, so the side panel
                ' still matches the DataSet.
                ShowDBFML_Group_Formula()       '重新显示弹出窗体的值
                txtFormulaName.Text = Trim(c1fgFormulaView.Item(CurrentRow, 2))
                txtFormula.Text = Trim(c1fgFormulaView.Item(CurrentRow, 3))     '加载公式的内容
                txtResult.Text = ""
                c1fgCompute.Enabled = True      '使用公式计算表格可用
                m_sign = 1
                c1fgCompute.Clear(ClearFlags.Content, 1, 0, c1fgCompute.Rows.Count - 1, c1fgCompute.Cols.Count - 1)     '清空表格值
                m_sign = 0

                expr = New ExpressionParser.Expression.ExpressionParser
                m_alsVariables = expr.GetVariables(txtFormula.Text)            '加载公式所包含的参数，保存在m_alsVariables中

                '控制对Compute表格的修改不触发事件
                If m_alsVariables.Count > 0 Then
                    j = 1
                    For i = 0 To m_alsVariables.Count - 1
                        m_sign = 1
                        Dim n As Integer = 1
                        If n < j Then
                            For n = 1 To j - 1
                                If c1fgCompute.Item(n, 1) = m_alsVariables(i) Then
                                    GoTo err1
                                End If
                            Next
                        End If
                        c1fgCompute.Item(j, 0) = j
                        c1fgCompute.Item(j, 1) = m_alsVariables(i)
                        c1fgCompute.Item(j, 2) = 0
                        j = j + 1
err1:
                    Next
                    m_Row = j - 1
                    m_sign = 0
                End If

            End If
        End If
    End Sub
#End Region

#Region "第一个窗口单元格修改事件"
    '第一个窗口单元格修改事件
    Private Sub c1fgFormulaView_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgFormulaView.CellChanged
        ' The flag is up whenever code writes cells, so only edits typed by the user get past this
        ' point.
        If m_sign = 1 Then Exit Sub         '在代码中进行修改，不执行此事件

        '当用户加入新行时进行的处理，处理对象可能是分组或公式
        If c1fgFormulaView.Item(e.Row, 0) Is Nothing Then         '如果是新行
            ' A row without an ID in column 0 is one of the blank rows below the list, and a name
            ' typed there creates a new group. A blank name abandons it: columns 3 and 4 are
            ' emptied so no half-entered row remains.
            If Trim(c1fgFormulaView.Item(e.Row, 2)) = "" Then
                m_sign = 1
                c1fgFormulaView.SetData(e.Row, 3, Nothing)
                c1fgFormulaView.SetData(e.Row, 4, Nothing)
                m_sign = 0
                Exit Sub
                '验证分组名称是否重名
            ElseIf c1fgFormulaView.Col = 2 AndAlso IsGTNameExist(Trim(c1fgFormulaView.Item(e.Row, 2))) = True Then
                MsgBox("该分组名称已存在！", vbExclamation, Me.Text)
                m_sign = 1
                c1fgFormulaView.SetData(e.Row, 2, Nothing)
                c1fgFormulaView.SetData(e.Row, 3, Nothing)
                c1fgFormulaView.SetData(e.Row, 4, Nothing)
                m_sign = 0
                Exit Sub
            Else
                ' The new group goes to the end: its Order is the number of groups with Order
                ' above 0, plus 1. With groups ordered 1, 2, 3, the new one gets 4.
                Dim tmpView As New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
                tmpView.RowFilter = "Order>0"
                Dim tmpOrder As Integer = tmpView.Count

                Dim tmpRow As DataRow = m_dsFormula.Tables("FML_GroupingTable(GT)").NewRow
                tmpRow("GTUID") = Guid.NewGuid()                                '分组ID      
                tmpRow("GTGroupName") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 2), ""))           '分组名称
                tmpRow("GTGroupRemark") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 4), ""))         '分组说明
                tmpRow("Order") = tmpOrder + 1                  '分组序号
                m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Add(tmpRow)

                ' The ID, kind 1 and Order are written back under the flag. The row now has an ID,
                ' so later edits take the existing-group branch instead of creating another group.
                m_sign = 1
                c1fgFormulaView.Item(e.Row, 0) = (tmpRow("GTUID"))
                c1fgFormulaView.Item(e.Row, 6) = 1
                c1fgFormulaView.Item(e.Row, 7) = tmpRow("Order")
                m_sign = 0
            End If
        ElseIf c1fgFormulaView.Item(e.Row, 6) = 1 Then      '如果修改的是分组
            ' Existing group, found by the GTUID in column 0. A blank or duplicate name puts the
            ' stored name back; otherwise the name and remark are copied into the DataSet row.
            Dim tmpRow As DataRow = m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Find(c1fgFormulaView.Item(e.Row, 0))
            If Trim(c1fgFormulaView.Item(e.Row, 2)) = "" Then
                m_sign = 1
                c1fgFormulaView.SetData(e.Row, 2, Trim(DataOperate.CString(tmpRow("GTGroupName"), "")))     '分组名称
                c1fgFormulaView.SetData(e.Row, 3, Nothing)
                c1fgFormulaView.SetData(e.Row, 4, Nothing)
                m_sign = 0
                Exit Sub
            ElseIf c1fgFormulaView.Col = 2 AndAlso IsGTNameExist(Trim(c1fgFormulaView.Item(e.Row, 2))) = True Then
                MsgBox("该分组名称已存在！", vbExclamation, Me.Text)
                m_sign = 1
                c1fgFormulaView.SetData(e.Row, 2, Trim(DataOperate.CString(tmpRow("GTGroupName"), "")))     '分组名称
                c1fgFormulaView.SetData(e.Row, 3, Nothing)
                c1fgFormulaView.SetData(e.Row, 4, Nothing)
                m_sign = 0

                Exit Sub
            Else
                tmpRow("GTGroupName") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 2), ""))           '分组名称
                tmpRow("GTGroupRemark") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 4), ""))         '分组说明
                m_sign = 1
                ' Column 3 is kept empty on group rows, because groups carry no definition.
                c1fgFormulaView.SetData(e.Row, 3, Nothing)
                m_sign = 0

            End If

            '如果修改的是公式
        Else
            ' Formula row, found by the FTUID in column 5. A blank name is refused and the stored
            ' name written back under the flag.
            Dim tmpRow As DataRow = m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(c1fgFormulaView.Item(e.Row, 5))
            If Trim(c1fgFormulaView.Item(e.Row, 2)) = "" Then
                MsgBox("公式名称不能为空！", vbExclamation, Me.Text)
                m_sign = 1
                c1fgFormulaView.Item(e.Row, 2) = tmpRow("FTFormulaName")
                m_sign = 0
                Exit Sub
            ElseIf Trim(c1fgFormulaView.Item(e.Row, 3)) <> Trim(DataOperate.CString(tmpRow("FTFormula"), "")) Then
                If DataOperate.CheckFormula(c1fgFormulaView.Item(e.Row, 3)) = True Then
                    tmpRow("FTFormulaName") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 2), ""))             '公式名称
                    tmpRow("FTFormula") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 3), ""))                 '公式定义
                    tmpRow("FTFormulaRemark") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 4), ""))           '公式说明
                Else
                    Dim style As CellStyle = c1fgFormulaView.Styles.Item("333")
                    c1fgFormulaView.SetCellStyle(e.Row, 3, style)
                    MsgBox("输入的公式无效!", vbExclamation, "公式检验")
                End If
            Else
                ' Definition unchanged: only the name and remark are copied into the DataSet.
                tmpRow("FTFormulaName") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 2), ""))             '公式名称
                tmpRow("FTFormulaRemark") = Trim(DataOperate.CString(c1fgFormulaView.Item(e.Row, 4), ""))           '公式说明
            End If
        End If

        '如果修改的是分组，并且分组名称或说明有改动
        If c1fgFormulaView.Item(e.Row, 6) = 1 Then
            Dim FontColor As CellStyle = c1fgFormulaView.Styles.Item("3333")
            c1fgFormulaView.SetCellStyle(e.Row, 3, FontColor)
            c1fgFormulaView.SetCellStyle(e.Row, 4, FontColor)
        End If

        ' The rebuild rewrites every cell from the DataSet, so anything not stored above
        ' disappears from the grid.
        ShowDBFML_Group_Formula()       '重新显示弹出窗体的值
    End Sub
#End Region

#Region "第一窗口MouseDown事件"
    '第一窗口MouseDown事件
    Private Sub c1fgFormulaView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles c1fgFormulaView.MouseDown
        Dim p As Point
        ' Right button only. Enables the context-menu commands that fit the selected row, then
        ' shows the menu at the click point.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            p.X = e.X
            p.Y = e.Y
            ' Making this grid the active control lets cmdCut, cmdCopy and cmdPaste pass their
            ' TypeOf ActiveControl test.
            Me.ActiveControl = c1fgFormulaView                          '在菜单之前得到活动的表格，以方便下面的程序判断
            If c1fgFormulaView.Item(c1fgFormulaView.Row, 0) Is Nothing Then    '如果该行的GTUID为空，则插入键、剪切键、复制键、删除键均不可用
                cmdInsert.Enabled = False
                cmdDelete.Enabled = False
                cmdCut.Enabled = False
                cmdCopy.Enabled = False
                cmdGroup.Enabled = False
                cmdFormula.Enabled = False
            Else            '如果不为空，则插入键、剪切键、复制键、删除键均可用
                cmdInsert.Enabled = True
                cmdDelete.Enabled = True
                cmdCut.Enabled = True
                cmdCopy.Enabled = True
            End If

            '如果鼠标右键选中的是分组，使分组标记(&G)菜单禁用
            If c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 1 Then      '如果选择的行为分组，则分组标记(&G)键不可用
                cmdGroup.Enabled = False
                cmdFormula.Enabled = True
            ElseIf c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 2 Then
                cmdFormula.Enabled = False
                cmdGroup.Enabled = True
            End If

            c1CMenuFML.ShowContextMenu(c1fgFormulaView, p)                    '显示菜单
        End If

    End Sub
#End Region

#Region "Panelleft改变事件"
    '第一面板、第二面板改变大小事件事件
    Private Sub Panelleft_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panelleft.SizeChanged
        ' Keeps the stored panel width current, so a splitter drag changes the ratio that
        ' frmFormula_SizeChanged later preserves.
        intPanelWidth = Panelleft.Width


        ' The three visible columns take 25 %, 30 % and 40 % of the panel width. A 400-wide panel
        ' gives 100, 120 and 160.
        c1fgFormulaView.Cols(2).WidthDisplay = Panelleft.Width * 0.25
        c1fgFormulaView.Cols(3).WidthDisplay = Panelleft.Width * 0.3
        c1fgFormulaView.Cols(4).WidthDisplay = Panelleft.Width * 0.4
        ' Parameter columns are sized from a share of the form width minus the panel width. A
        ' 1000-wide form with a 300-wide panel gives column 1 600 − 300 = 300 and column 2 400 −
        ' 300 = 100.
        c1fgCompute.Cols(1).WidthDisplay = Me.Width * 0.6 - Panelleft.Width      '为快速计算第二列设置宽度 
        c1fgCompute.Cols(2).WidthDisplay = Me.Width * 0.4 - Panelleft.Width      '为快速计算第三列设置宽度
    End Sub
#End Region

#Region "第一窗口的单击事件"
    '第一窗口的单击事件
    Private Sub c1fgFormulaView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgFormulaView.Click
        Dim formula As String       '保存公式内容
        Dim formulaName As String   '保存公式名称
        Dim i As Integer
        Dim j As Integer
        Dim FTRow As DataRow

        c1fgFormulaView.SelectionMode = SelectionModeEnum.Cell

        ' Formula rows load the side panel and the parameter grid. Any other row, group or blank,
        ' empties the side panel and disables the parameter grid.
        If c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 2 Then
            formula = c1fgFormulaView.Item(c1fgFormulaView.Row, 3)
            formulaName = c1fgFormulaView.Item(c1fgFormulaView.Row, 2)

            txtFormulaName.Text = Trim(formulaName)               '加载公式名称
            txtFormula.Text = Trim(formula)                 '加载公式
            txtResult.Text = ""
            c1fgCompute.Enabled = True          '使公式计算表格可用
            m_sign = 1
            c1fgCompute.Clear(ClearFlags.Content, 1, 0, c1fgCompute.Rows.Count - 1, c1fgCompute.Cols.Count - 1)     '清空表格值
            m_sign = 0

            Dim expr As ExpressionParser.Expression.ExpressionParser
            expr = New ExpressionParser.Expression.ExpressionParser
            m_alsVariables = expr.GetVariables(txtFormula.Text)            '加载公式所包含的参数，保存在m_alsVariables中

            '如果m_alsVariables是空，则清除在Formula.mdb中相应的公式定义
            If m_alsVariables Is Nothing Then
                MsgBox("该公式无效！", MsgBoxStyle.Information, "公式错误")
                FTRow = m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(c1fgFormulaView.Item(c1fgFormulaView.Row, 5))
                If FTRow IsNot Nothing Then
                    FTRow("FTFormula") = ""
                End If
                m_sign = 1
                c1fgFormulaView.Item(c1fgFormulaView.Row, 3) = ""
                m_sign = 0
                Exit Sub
            End If

            '控制对Compute表格的修改不触发事件
            If m_alsVariables.Count > 0 Then
                ' Fills the parameter rows with distinct names, as in the double-click handler,
                ' and sets m_Row to their count.
                j = 1
                For i = 0 To m_alsVariables.Count - 1
                    m_sign = 1
                    Dim n As Integer = 1
                    If n < j Then
                        For n = 1 To j - 1
                            If c1fgCompute.Item(n, 1) = m_alsVariables(i) Then
                                GoTo err
                            End If
                        Next
                    End If
                    c1fgCompute.Item(j, 0) = j
                    c1fgCompute.Item(j, 1) = m_alsVariables(i)
                    c1fgCompute.Item(j, 2) = 0
                    j = j + 1
err:
                Next
                m_Row = j - 1
                m_sign = 0
            End If
        Else
            txtFormulaName.Text = ""
            txtFormula.Text = ""
            txtResult.Text = ""
            '控制对Compute表格的修改不触发事件
            m_sign = 1
            c1fgCompute.Clear(ClearFlags.Content, 1, 0, c1fgCompute.Rows.Count - 1, c1fgCompute.Cols.Count - 1)     '清空表格值
            m_sign = 0
            c1fgCompute.Enabled = False     '不使公式计算表格可用
        End If

    End Sub

#End Region

#Region "第一窗口的BeforeEdit事件"
    '第一窗口的BeforeEdit事件
    Private Sub c1fgFormulaView_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgFormulaView.BeforeEdit
        ' Blank rows accept input in every column; this is how new groups are typed. On rows that
        ' already have an ID, definition and remark (columns 3 and 4) cannot be edited in place,
        ' but the name column can.
        If c1fgFormulaView.Item(c1fgFormulaView.Row, 0) Is Nothing Then
        Else
            If c1fgFormulaView.ColSel = 3 Or c1fgFormulaView.ColSel = 4 Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

#Region "第二窗口的BeforeEdit事件"
    '第二窗口的BeforeEdit事件
    Private Sub c1fgCompute_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgCompute.BeforeEdit
        ' Rows without a parameter name are locked, so only rows 1..m_Row, filled from the
        ' formula, accept values.
        If c1fgCompute.Item(c1fgCompute.Row, 1) Is Nothing Then
            e.Cancel = True
        End If
    End Sub
#End Region

#Region "第二窗口Click事件"
    '第二公式窗体单击事件
    Private Sub c1fgCompute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgCompute.Click
        ' Reapplied on each click, so clicks keep selecting single cells without the row
        ' highlight.
        c1fgCompute.SelectionMode = SelectionModeEnum.Cell
        c1fgCompute.HighLight = HighLightEnum.Never
    End Sub
#End Region

#Region "输入公式时触发事件"
    '输入公式时触发事件
    Private Sub txtFormula_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormula.TextChanged
        ' The compute button follows the formula text. Empty text, as after clicking a group row
        ' or clearing, disables it.
        If DataOperate.CString(txtFormula.Text, "") = "" Then
            btnCompute.Enabled = False
        Else
            btnCompute.Enabled = True
        End If
    End Sub
#End Region

#Region "第二窗口的单元格改变事件"
    '第二窗口的单元格改变事件
    Private Sub c1fgCompute_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgCompute.CellChanged
        ' Only user edits are checked, and only on rows that have a parameter name. A value that
        ' IsNumeric rejects becomes 0 under the flag. format1 is never assigned, so it keeps the
        ' value 0, which is MsgBoxStyle.OkOnly.
        If m_sign = 1 Then Exit Sub
        If c1fgCompute.Item(e.Row, 1) <> "" Then
            If IsNumeric(c1fgCompute.Item(e.Row, 2)) = False Then
                Dim format1 As MsgBoxStyle
                MsgBox("输入数据无效，请输入有效数字!", format1, Me.Text)
                m_sign = 1
                c1fgCompute.Item(e.Row, 2) = 0
                m_sign = 0
                Exit Sub
            End If
        End If
    End Sub
#End Region

#Region "cmdGroup事件"

    '将所选一行公式所在行添加为组
    Private Sub cmdGroup_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGroup.Click
        Dim tmpRowView As DataView
        Dim tmpDataRowView As DataRowView
        Dim tmpGT As DataRow
        Dim tmpFT As DataRow
        Dim tmpRow As DataRow
        Dim tmpOrder As Integer
        Dim tmpGUID As Guid
        Dim FormulaName As String
        Dim FontColor As CellStyle
        Dim i As Integer
        Dim j As Integer

        ' Only formula rows qualify. The formula becomes a new group, placed directly after its
        ' current group and named after the formula; its definition and remark are not kept.
        ' Formula rows that follow it in the grid move into the new group.
        If c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 2 Then     '如果点击的是公式
            '添加新组，并把原公式加入该组
            m_sign = 1
            tmpGUID = Guid.NewGuid
            FormulaName = c1fgFormulaView.Item(c1fgFormulaView.Row, 2)
            tmpFT = m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(c1fgFormulaView.Item(c1fgFormulaView.Row, 5))
            ' The FT row is marked deleted, and its grid row is reused below as the new group's
            ' row.
            tmpFT.Delete()

            tmpGT = m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Find(c1fgFormulaView.Item(c1fgFormulaView.Row, 0))
            tmpOrder = tmpGT("Order")

            tmpRowView = New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
            ' Groups after the current one move up by one to free Order tmpOrder + 1. With the
            ' current group at 2, groups 3 and 4 become 4 and 5, and the new group takes 3.
            tmpRowView.RowFilter = "Order>" & tmpOrder
            tmpRowView.Sort = "order desc"
            If tmpRowView.Count > 0 Then
                For Each tmpDataRowView In tmpRowView
                    tmpDataRowView("Order") += 1
                Next
            End If

            tmpRow = m_dsFormula.Tables("FML_GroupingTable(GT)").NewRow
            tmpRow("GTUID") = tmpGUID
            tmpRow("GTGroupName") = FormulaName
            tmpRow("Order") = tmpOrder + 1
            m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Add(tmpRow)

            c1fgFormulaView.Item(c1fgFormulaView.Row, 0) = tmpRow("GTUID")
            c1fgFormulaView.Item(c1fgFormulaView.Row, 3) = ""
            c1fgFormulaView.Item(c1fgFormulaView.Row, 5) = ""
            c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 1
            c1fgFormulaView.Item(c1fgFormulaView.Row, 7) = tmpRow("Order")
            c1fgFormulaView.Rows(c1fgFormulaView.Row).Node.Level = 0

            FontColor = c1fgFormulaView.Styles.Item("3333")
            c1fgFormulaView.SetCellStyle(c1fgFormulaView.Row, 3, FontColor)
            c1fgFormulaView.SetCellStyle(c1fgFormulaView.Row, 4, FontColor)

            '把原组后面的公式加入该组
            j = 1
            ' Walks the rows below until the first row whose kind is not 2, that is the next group
            ' or a blank row. Each formula there is reassigned to the new group and renumbered 1,
            ' 2, 3 in grid order. This keeps their old relative order, because the rebuild lists
            ' each group's formulas sorted.
            i = c1fgFormulaView.Row + 1
            Do While c1fgFormulaView.Item(i, 6) = 2          '当前行为公式时，执行下面的程序
                tmpFT = m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(c1fgFormulaView.Item(i, 5))
                tmpFT("GTUID") = tmpGUID
                tmpFT("Order") = j
                c1fgFormulaView.Item(i, 0) = tmpFT("GTUID")
                c1fgFormulaView.Item(i, 7) = tmpFT("Order")
                c1fgFormulaView.Rows(i).Node.Level = 1      '把该行的级别设置为1
                j = j + 1
                i = i + 1
            Loop
            m_sign = 0
        End If

        ' The rebuild runs for every row kind; on a row that is not a formula, it only redraws the
        ' list.
        ShowDBFML_Group_Formula()       '重新显示弹出窗体的值
    End Sub
#End Region

#Region "cmdFormula click事件"

    '将所选一行标记为公式，加入到其上一行的组中
    Private Sub cmdFormula_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFormula.Click
        Dim tmpGUID As Guid             '用于保存公式所属组的ID号
        Dim tmpOldGUID As Guid          '用于保存原组的ID号
        Dim tmpGT As DataRow
        Dim tmpFT As DataRow
        Dim objTmpRow As DataRow() '用于保存所选一行所在组的公式
        Dim tmpRow As DataRow
        Dim Style As CellStyle
        Dim tmpDataRowView As DataRowView
        Dim tmpRowView As DataView
        Dim intGTOrder As Integer
        Dim tmpOrder As Integer
        Dim tmpDataView As DataView
        Dim intRowFT As Integer

        ' Turns a group row into a formula of the group that owns the row above, hands the group's
        ' own formulas to that same group, and then deletes the group. The first row, and a row
        ' directly below a blank row, are refused.
        If c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 1 Then     '如果点击的是分组
            If c1fgFormulaView.Row = 1 Then
                MsgBox("这是第一个分组，不可修改为公式！")
                Exit Sub
            Else
                If c1fgFormulaView.Item(c1fgFormulaView.Row - 1, 0) Is Nothing Then
                    MsgBox("所属分组为空，公式标记无效！请重新选择分组。")
                    Exit Sub
                Else
                    ' Column 0 of the row above holds a group ID for either kind of row: a group
                    ' row's own ID, or a formula row's owning group. tmpGUID is therefore the
                    ' group the converted row joins.
                    tmpGUID = c1fgFormulaView.Item(c1fgFormulaView.Row - 1, 0)      '存储上一行的值，它是一个公式所属的组
                End If
                tmpGT = m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Find(c1fgFormulaView.Item(c1fgFormulaView.Row, 0))
                If Not tmpGT Is Nothing Then
                    ' Groups after this one move down by one to close the gap this group leaves.
                    ' The position is read from column 7, as the rebuild wrote it.
                    intGTOrder = c1fgFormulaView.Item(c1fgFormulaView.Row, 7)

                    tmpRowView = New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
                    tmpRowView.RowFilter = "Order>" & intGTOrder
                    tmpRowView.Sort = "order desc"
                    If tmpRowView.Count > 0 Then
                        For Each tmpDataRowView In tmpRowView
                            tmpDataRowView("Order") -= 1
                        Next
                    End If

                    objTmpRow = m_dsFormula.Tables("FML_FormulaTable(FT)").Select("GTUID='" & tmpGUID.ToString & "'")       '查找组下面所有公式，保存在数组中    
                    ' The converted row is appended to the target group: if that group has 2
                    ' formulas, the new one gets Order 3. It takes the group's name and has no
                    ' definition.
                    tmpOrder = objTmpRow.Length     '获取上一行所在组中公式的个数

                    m_sign = 1

                    tmpRow = m_dsFormula.Tables("FML_FormulaTable(FT)").NewRow
                    tmpRow("FTUID") = Guid.NewGuid()                        '公式ID
                    tmpRow("GTUID") = tmpGUID                               '分组ID
                    tmpRow("FTFormulaName") = tmpGT("GTGroupName")          '公式名称
                    tmpRow("Order") = tmpOrder + 1                   '分组序号
                    m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Add(tmpRow)

                    c1fgFormulaView.Item(c1fgFormulaView.Row, 0) = tmpGUID
                    c1fgFormulaView.Item(c1fgFormulaView.Row, 5) = tmpRow("FTUID")
                    c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 2
                    c1fgFormulaView.Item(c1fgFormulaView.Row, 7) = tmpRow("Order")
                    c1fgFormulaView.Rows(c1fgFormulaView.Row).Node.Level = 1

                    Style = c1fgFormulaView.Styles.Item("33")
                    c1fgFormulaView.SetCellStyle(c1fgFormulaView.Row, 3, Style)
                    c1fgFormulaView.SetCellStyle(c1fgFormulaView.Row, 4, Style)

                    '把原组后面的行加入上一组下
                    tmpOldGUID = tmpGT("GTUID")
                    tmpDataView = New DataView(m_dsFormula.Tables("FML_FormulaTable(FT)"))
                    tmpDataView.RowFilter = "GTUID='" & tmpOldGUID.ToString & "'"
                    tmpDataView.Sort = "order"
                    If tmpDataView.Count > 0 Then
                        tmpOrder = tmpOrder + 1
                        For Each tmpDataRowView In tmpDataView
                            tmpOrder = tmpOrder + 1
                            tmpDataRowView("Order") = tmpOrder
                        Next
                    End If

                    ' Each old formula is copied into a new FT row under the target group, with a
                    ' fresh FTUID and the Order just given, and the original is deleted. The grid
                    ' cells below the converted row take the new IDs until the rebuild at the end
                    ' rewrites them.
                    objTmpRow = m_dsFormula.Tables("FML_FormulaTable(FT)").Select("GTUID='" & tmpOldGUID.ToString & "'")   '重新获取原组的所有公式
                    intRowFT = c1fgFormulaView.Row + 1                                                           '设置记录位置为后移动一行
                    For Each tmpRow In objTmpRow
                        tmpFT = m_dsFormula.Tables("FML_FormulaTable(FT)").NewRow
                        tmpFT("FTUID") = Guid.NewGuid()                                                         '公式ID
                        tmpFT("FTFormulaName") = tmpRow("FTFormulaName")                                        '公式名称
                        tmpFT("FTFormula") = tmpRow("FTFormula")                                                '公式定义
                        tmpFT("FTFormulaRemark") = tmpRow("FTFormulaRemark")                                    '公式说明
                        tmpFT("GTUID") = tmpGUID                                                                '分组ID
                        tmpFT("Order") = tmpRow("Order")                                                        '分组序号
                        m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Add(tmpFT)

                        c1fgFormulaView.Item(intRowFT, 0) = tmpGUID
                        c1fgFormulaView.Item(intRowFT, 5) = tmpFT("FTUID")
                        intRowFT = intRowFT + 1
                        tmpRow.Delete()
                    Next
                    m_sign = 0
                    ' The group row is deleted only after all of its formulas have been moved
                    ' away.
                    tmpGT.Delete()
                End If
            End If
        End If

        m_sign = 0
        ShowDBFML_Group_Formula()       '重新显示弹出窗体的值
    End Sub
#End Region

#Region "cmdCut click事件"
    Private Sub cmdCut_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCut.Click
        '用于在没有选择到组或公式时,不执行此操作
        If TypeOf Me.ActiveControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
            ' Row 1 holds the first group. It cannot be cut, because cutting a group merges its
            ' formulas into the group above, and the first group has none.
            If c1fgFormulaView.Row = 1 Then
                MsgBox("第一个分组不能剪切！", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            CopyAndPaste(Keys.X)       '执行剪切操作
        End If
    End Sub
#End Region

#Region "cmdCopy click事件"
    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopy.Click
        '用于在没有选择到组或公式时,不执行此操作
        If TypeOf Me.ActiveControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
            ' Copy only puts the selection on the clipboard; the DataSet does not change until a
            ' paste registers a row.
            CopyAndPaste(Keys.C)       '执行复制操作
        End If
    End Sub
#End Region

#Region "cmdPaste click事件"
    Private Sub cmdPaste_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPaste.Click
        '用于在没有选择到组或公式时,不执行此操作
        If TypeOf Me.ActiveControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
            ' Paste goes only into blank rows. When the selection runs downward or is a single row
            ' and its first row already has an ID, the paste is refused.
            If c1fgFormulaView.Row <= c1fgFormulaView.RowSel Then               '要粘贴的行与要剪切的行是同一行或多行
                If Not c1fgFormulaView.Item(c1fgFormulaView.Row, 0) Is Nothing Then     '该行不为空
                    MsgBox("不支持此功能，请在空行进行粘贴！", MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
            End If
            CopyAndPaste(Keys.V)       '执行粘贴操作
        End If
    End Sub
#End Region

#Region "cmdInsert        事件"
    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInsert.Click
        Dim guidGroupID As Guid         '保存组的ID号
        Dim guidFormulaID As Guid       '保存公式的ID号
        Dim intRowView As Integer
        Dim intCurGTOrder As Integer    '保存当前组的Order值
        Dim tmpDataView As DataView
        Dim tmpDataRow As DataRow
        Dim tmpRowView As DataView
        Dim tmpDataRowView As DataRowView

        ' On a formula row, a new formula is inserted before it in the same group. Formulas of the
        ' group at this Order or later move up by one, and the new one takes this Order. Inserting
        ' at 2 in a group of three turns the old 2 and 3 into 3 and 4.
        If c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 2 Then     '选中的是公式，插入新的公式
            '先把排在后面的组或公式顺序加1
            guidGroupID = c1fgFormulaView.Item(c1fgFormulaView.Row, 0)
            tmpDataView = New DataView(m_dsFormula.Tables("FML_FormulaTable(FT)"))
            intCurGTOrder = c1fgFormulaView.Item(c1fgFormulaView.Row, 7)
            tmpDataView.RowFilter = "GTUID='" & guidGroupID.ToString & "' and Order>=" & intCurGTOrder
            tmpDataView.Sort = "order desc"
            If tmpDataView.Count > 0 Then
                For Each tmpDataRowView In tmpDataView
                    tmpDataRowView("Order") += 1
                Next
            End If

            tmpDataRow = m_dsFormula.Tables("FML_FormulaTable(FT)").NewRow
            guidFormulaID = Guid.NewGuid
            tmpDataRow("FTUID") = guidFormulaID
            ' The default name is a fixed prefix followed by the shared counter, which then
            ' advances for the next insert of either kind.
            tmpDataRow("FTFormulaName") = "新建公式" & m_AddFTNum.ToString
            m_AddFTNum += 1
            tmpDataRow("FTFormula") = ""
            tmpDataRow("FTFormulaRemark") = ""
            tmpDataRow("GTUID") = guidGroupID
            tmpDataRow("Order") = intCurGTOrder
            m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Add(tmpDataRow)

            m_sign = 1
            intRowView = c1fgFormulaView.Row
            ' InsertNode adds a level-1 grid row at the current position, so the new formula
            ' appears under its group and its name cell opens for editing.
            c1fgFormulaView.Rows.InsertNode(intRowView, 1)
            c1fgFormulaView.Item(intRowView, 0) = guidGroupID
            c1fgFormulaView.Item(intRowView, 2) = tmpDataRow("FTFormulaName")
            c1fgFormulaView.Item(intRowView, 5) = guidFormulaID
            c1fgFormulaView.Item(intRowView, 2) = tmpDataRow("FTFormulaName")
            c1fgFormulaView.Item(intRowView, 6) = 2
            c1fgFormulaView.Item(intRowView, 7) = tmpDataRow("Order")
            c1fgFormulaView.StartEditing(intRowView, 2)
            m_sign = 0
        ElseIf c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 1 Then
            Dim Style As CellStyle
            intCurGTOrder = c1fgFormulaView.Item(c1fgFormulaView.Row, 7)

            tmpRowView = New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
            tmpRowView.RowFilter = "Order>=" & intCurGTOrder
            tmpRowView.Sort = "order desc"
            If tmpRowView.Count > 0 Then
                For Each tmpDataRowView In tmpRowView
                    tmpDataRowView("Order") += 1
                Next
            End If

            tmpDataRow = m_dsFormula.Tables("FML_GroupingTable(GT)").NewRow
            guidGroupID = Guid.NewGuid
            tmpDataRow("GTGroupName") = "分组" & m_AddFTNum.ToString
            tmpDataRow("GTGroupRemark") = ""
            tmpDataRow("GTUID") = guidGroupID
            tmpDataRow("Order") = intCurGTOrder
            m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Add(tmpDataRow)
            m_AddFTNum += 1

            m_sign = 1
            intRowView = c1fgFormulaView.Row
            c1fgFormulaView.Rows.InsertNode(intRowView, 0)
            c1fgFormulaView.Item(intRowView, 0) = guidGroupID
            c1fgFormulaView.Item(intRowView, 5) = ""
            c1fgFormulaView.Item(intRowView, 2) = tmpDataRow("GTGroupName")
            c1fgFormulaView.Item(intRowView, 6) = 1
            c1fgFormulaView.Item(intRowView, 7) = tmpDataRow("Order")
            c1fgFormulaView.StartEditing(intRowView, 2)
            Style = c1fgFormulaView.Styles.Item("3333")
            c1fgFormulaView.SetCellStyle(intRowView, 3, Style)
            c1fgFormulaView.SetCellStyle(intRowView, 4, Style)
            m_sign = 0

        End If

        ShowDBFML_Group_Formula()                 '显示c1fgFormulaView的值
    End Sub
#End Region

#Region "cmdDelete        事件"
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click

        ' Blank rows have nothing to delete; only the rebuild at the end runs.
        If c1fgFormulaView.Item(c1fgFormulaView.Row, 0) Is Nothing Then
        ElseIf c1fgFormulaView.Item(c1fgFormulaView.Row, 6) = 2 Then
            If MessageBox.Show("确实要删除该公式吗?", "删除确认", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                Dim FTrow As DataRow
                Dim tmpDataView As DataView
                Dim tmpDataRowView As DataRowView

                ' After confirmation, later formulas of the same group move down by one, so the
                ' group's Orders stay 1, 2, 3 without a gap. The grid row is then removed under
                ' the flag and the FT row is marked deleted.
                FTrow = m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(c1fgFormulaView.Item(c1fgFormulaView.Row, 5))     '“公式表格”中选中公式的列表
                If Not FTrow Is Nothing Then
                    '把同组中排在其后面的公式的排序减1
                    tmpDataView = New DataView(m_dsFormula.Tables("FML_FormulaTable(FT)"))
                    tmpDataView.RowFilter = "GTUID='" & CType(FTrow("GTUID"), Guid).ToString & "' and Order>" & CInt(FTrow("Order"))
                    tmpDataView.Sort = "order desc"
                    If tmpDataView.Count > 0 Then
                        For Each tmpDataRowView In tmpDataView
                            tmpDataRowView("Order") -= 1
                        Next
                    End If

                    m_sign = 1
                    c1fgFormulaView.Rows.Remove(c1fgFormulaView.Row)
                    m_sign = 0
                    FTrow.Delete()
                End If
            End If
        Else
            Dim prevGUID As Guid

            ' The first group cannot be deleted, because deleting a group merges its formulas into
            ' the group above.
            If c1fgFormulaView.Row = 1 Then
                MsgBox("第一个分组不允许删除！", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            ' Read before the confirmation box. Column 0 of the row above is the ID of the group
            ' that owns that row, and this group receives the deleted group's formulas.
            prevGUID = c1fgFormulaView.Item(c1fgFormulaView.Row - 1, 0)     '记录下上一行所在组的ID号
            If MessageBox.Show("确实要删除该分组吗?", "删除确认", MessageBoxButtons.OKCancel) = DialogResult.OK Then

                Dim GTrow As DataRow
                Dim intCount As Integer = 0
                Dim FTrow As DataRow
                Dim intRowView As Integer
                Dim tmpRowView As DataView
                Dim tmpDataRowView As DataRowView
                Dim objTmpRow As DataRow()
                Dim groupID As Guid
                Dim ftView As DataView

                GTrow = m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Find(c1fgFormulaView.Item(c1fgFormulaView.Row, 0))
                If Not GTrow Is Nothing Then

                    tmpRowView = New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))        '在TBGroupTable中先把排在其后面的组的排序减去
                    ' Later groups move down by one to close the gap.
                    tmpRowView.RowFilter = "Order>" & GTrow("Order")
                    tmpRowView.Sort = "order desc"
                    If tmpRowView.Count > 0 Then
                        For Each tmpDataRowView In tmpRowView
                            tmpDataRowView("Order") -= 1
                        Next
                    End If

                    '查找上一组在公式表中的公式个数
                    objTmpRow = m_dsFormula.Tables("FML_FormulaTable(FT)").Select("GTUID='" & prevGUID.ToString & "'")
                    intCount = objTmpRow.Length

                    groupID = GTrow("GTUID")

                    ftView = New DataView(m_dsFormula.Tables("FML_FormulaTable(FT)"))
                    ftView.RowFilter = "GTUID='" & groupID.ToString & "'"
                    ftView.Sort = "order "
                    If ftView.Count > 0 Then
                        intRowView = c1fgFormulaView.Row + 1
                        m_sign = 1
                        For Each tmpDataRowView In ftView
                            intCount = intCount + 1
                            FTrow = m_dsFormula.Tables("FML_FormulaTable(FT)").NewRow
                            FTrow("FTUID") = Guid.NewGuid()                                            '公式ID
                            FTrow("FTFormulaName") = tmpDataRowView.Item("FTFormulaName")               '公式名称
                            FTrow("FTFormula") = tmpDataRowView.Item("FTFormula")                       '公式定义
                            FTrow("FTFormulaRemark") = tmpDataRowView.Item("FTFormulaRemark")           '公式说明
                            FTrow("GTUID") = prevGUID                                                   '分组ID
                            FTrow("Order") = intCount                                                   '分组序号
                            m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Add(FTrow)

                            c1fgFormulaView.Item(intRowView, 0) = prevGUID
                            c1fgFormulaView.Item(intRowView, 5) = FTrow("FTUID")
                            intRowView = intRowView + 1
                        Next
                    End If

                    c1fgFormulaView.Rows.Remove(c1fgFormulaView.Row)
                    m_sign = 0
                    GTrow.Delete()
                End If
            End If

        End If

        ShowDBFML_Group_Formula()
    End Sub
#End Region

#Region "cmdClear事件"
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClear.Click
        Dim tmpRow As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim Style As CellStyle

        ' The loops run over a copy of the rows (Select), since Delete removes Added rows from
        ' Rows. Pending edits stay pending, so a Save deletes the rows as they are in the file.
        For Each tmpRow In m_dsFormula.Tables("FML_GroupingTable(GT)").Select()
            tmpRow.Delete()
        Next

        For Each tmpRow In m_dsFormula.Tables("FML_FormulaTable(FT)").Select()
            tmpRow.Delete()
        Next

        ' Returns columns 3 and 4 of every row to the normal style. The rebuild then tints only
        ' rows that are still groups.
        m_sign = 1
        '将flexGrid中所有的公式样式设置为默认值
        For i = 1 To c1fgFormulaView.Rows.Count - 1
            For j = 3 To 4
                Style = c1fgFormulaView.Styles.Normal
                c1fgFormulaView.SetCellStyle(i, j, Style)
            Next
        Next
        m_sign = 0

        ' The rebuild shows an empty list, because a DataView leaves out rows marked deleted by
        ' default. Those deletions stay pending until the next save.
        ShowDBFML_Group_Formula()
        txtFormulaName.Text = ""
        txtFormula.Text = ""
        txtResult.Text = ""
        c1fgCompute.Enabled = False
    End Sub
#End Region

#Region "cmdImport事件"
    Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImport.Click
        Dim openFileDlg As System.Windows.Forms.OpenFileDialog
        Dim tmpRow As DataRow
        Dim strFileName As String
        Dim intResult As Integer

        openFileDlg = New Windows.Forms.OpenFileDialog
        openFileDlg.RestoreDirectory = True
        openFileDlg.Title = "导入公式"
        openFileDlg.Filter = "公式文件 (*.xls)|*.xls"
        openFileDlg.InitialDirectory = Directory.GetCurrentDirectory

        If openFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Existing rows are removed only after the user confirms. The imported rows are then
            ' added to the same DataSet as new rows, and nothing reaches Formula.mdb until a save.
            intResult = MsgBox("导入公式将清除现有公式，确定要导入？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示：")
            If intResult = MsgBoxResult.Yes Then
                strFileName = openFileDlg.FileName
                ' As in cmdClear, the loops run over a copy of the rows and pending edits stay
                ' pending.
                For Each tmpRow In m_dsFormula.Tables("FML_GroupingTable(GT)").Select()
                    tmpRow.Delete()
                Next

                For Each tmpRow In m_dsFormula.Tables("FML_FormulaTable(FT)").Select()
                    tmpRow.Delete()
                Next

                ImportFromExcel(strFileName, m_dsFormula)   '导入文件
                ShowDBFML_Group_Formula()
            End If
        End If

    End Sub
#End Region

#Region "cmdExport事件"
    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        Dim saveFileDlg As System.Windows.Forms.SaveFileDialog
        Dim strFileName As String
        saveFileDlg = New Windows.Forms.SaveFileDialog

        '设置Dialog对话框的属性
        saveFileDlg.RestoreDirectory = True
        saveFileDlg.Title = "导出公式"
        saveFileDlg.Filter = "公式文件 (*.xls)|*.xls"
        saveFileDlg.InitialDirectory = Directory.GetCurrentDirectory

        If saveFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then        '输出Excel文件
            strFileName = saveFileDlg.FileName

            ' Exports what the DataSet currently holds, including edits that are not yet saved.
            ExportToExcel(strFileName, m_dsFormula)    '导出文件
        End If
    End Sub
#End Region

#Region "cmdSave click事件"
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        ' Answering Yes when there are no pending changes does nothing.
        If MsgBox("是否保存对公式的修改?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "保存对话框") = MsgBoxResult.Yes Then
            If m_dsFormula.HasChanges = True Then SaveToDataBase()
        End If
    End Sub
#End Region

#Region "SavetoDataBase"
    Private Sub SaveToDataBase()
        Dim oDB As New clsAccessDB

        oDB.DBName = Directory.GetCurrentDirectory + "\Formula.mdb"
        ' Pending changes are accepted only when SetData returns 0. Any other result leaves them
        ' pending, so HasChanges stays true and the close prompt asks again.
        If oDB.SetData(m_dsFormula) = 0 Then
            m_dsFormula.AcceptChanges()
        End If
    End Sub
#End Region

#Region "剪切和复制函数"
    '本函数拷贝和粘贴只适用于Formula.mdb
    Private Sub CopyAndPaste(ByVal KeyCode As Keys)
        Dim ido As IDataObject             '用于接收从Clipboard中提取的信息

        ' Copy and cut place columns 2 to 6 of the selected rows (name, definition, remark,
        ' formula ID, kind) on the clipboard as the grid's Clip text. Paste writes that text back
        ' starting at column 2, so the kind lands in column 6 again and PasteGrid can branch on
        ' it.
        Select Case KeyCode
            Case Keys.C
                c1fgFormulaView.Select(c1fgFormulaView.Row, 2, c1fgFormulaView.RowSel, 6, True)       '仅拷贝名称、公式定义、公式说明、FTUID和标识列
                Clipboard.SetDataObject(c1fgFormulaView.Clip, True)            '复制到缓冲区
                m_CopyRow = c1fgFormulaView.RowSel - c1fgFormulaView.Row + 1    '保存当前组所占的行数
            Case Keys.X
                c1fgFormulaView.Select(c1fgFormulaView.Row, 2, c1fgFormulaView.RowSel, 6, True)       '仅拷贝名称、公式定义、公式说明、FTUID和标识列
                Clipboard.SetDataObject(c1fgFormulaView.Clip, True)             '复制到缓冲区
                m_CopyRow = c1fgFormulaView.RowSel - c1fgFormulaView.Row + 1    '保存所在行数
                ' Cut then removes the selected rows from both the grid and the DataSet at once.
                ' The clipboard keeps their text for a later paste.
                DelFTRows()     '删除所选节点
            Case Keys.V
                ido = Clipboard.GetDataObject()
                ' Only text on the clipboard is pasted; any other format is ignored.
                If ido.GetDataPresent(Type.GetType("System.String")) Then
                    m_sign = 1
                    ' The target range runs from the current row to the last row and last column,
                    ' so the clip text fills as many rows as it holds. All of this is written
                    ' under the flag.
                    c1fgFormulaView.Select(c1fgFormulaView.Row, 2, c1fgFormulaView.Rows.Count - 1, c1fgFormulaView.Cols.Count - 1, False)      '覆盖原选中区域
                    c1fgFormulaView.Clip = ido.GetData(DataFormats.UnicodeText)         '粘贴所选数据到选中区域
                    c1fgFormulaView.Select(c1fgFormulaView.Row, 2, False)           '将选中区域取消
                    Dim i As Integer
                    ' The loop runs once, so PasteGrid registers only the row at the paste
                    ' position, and only if its name is not blank.
                    For i = 1 To 1
                        If RTrim(c1fgFormulaView.Item(c1fgFormulaView.Row + i - 1, 2)) <> "" Then
                            Me.PasteGrid(c1fgFormulaView.Row + i - 1)
                        End If
                    Next
                    m_sign = 0
                    ShowDBFML_Group_Formula()
                End If
        End Select
    End Sub
#End Region

#Region "粘贴函数"
    ''' <summary>
    ''' Registers one pasted grid row as a new DataSet row with a fresh ID, according to the kind in
    ''' column 6. Kind 1 becomes a group at the end of the group list, kind 2 a formula at the end
    ''' of the group found above it, and anything else a group.
    ''' </summary>
    Private Sub PasteGrid(ByVal intEditRow As Integer)
        Dim strGTName As String             '粘贴公式名称
        Dim tmpPasteRow As DataRow          '粘贴的数据行
        Dim tmpGUID As Guid
        Dim tmpGTID As Guid

        '对类型为分组的行进行粘贴处理
        If c1fgFormulaView.Rows(intEditRow)(6) = 1 Then
            '仅把原组名称加到组表中，公式可以在弹出窗体中根据需要进行添加
            strGTName = Trim(c1fgFormulaView.Rows(intEditRow)(2))

            ' A name already in use gets "1" appended until it is free: "Tax", with "Tax" and
            ' "Tax1" taken, becomes "Tax11". Once the name reaches 64 characters the paste stops
            ' with a message and nothing is added.
            Do While IsGTNameExist(strGTName) = True
                If strGTName.Length < DEF_FDSTR_MAXLEN64 Then
                    strGTName = strGTName + "1"
                Else
                    MsgBox("您复制的分组名称太长了!", vbExclamation, Me.Text)
                    Exit Sub
                End If
            Loop

            ' Appended at the end of the group list: Order is the count of groups with Order above
            ' 0, plus 1.
            Dim tmpDataView As New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
            tmpDataView.RowFilter = "Order>0"
            Dim tmpOrder As Integer = tmpDataView.Count

            tmpPasteRow = m_dsFormula.Tables("FML_GroupingTable(GT)").NewRow
            tmpGTID = Guid.NewGuid()
            tmpPasteRow("GTUID") = tmpGTID                                                  '分组ID 
            tmpPasteRow("GTGroupName") = strGTName                                         '分组名称
            tmpPasteRow("GTGroupRemark") = Trim(DataOperate.CString(c1fgFormulaView.Item(intEditRow, 4), ""))     '分组说明
            tmpPasteRow("Order") = tmpOrder + 1
            m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Add(tmpPasteRow)

            c1fgFormulaView.Item(intEditRow, 0) = tmpGTID
            c1fgFormulaView.Item(intEditRow, 2) = strGTName
            c1fgFormulaView.Item(intEditRow, 7) = tmpPasteRow("Order")
            tmpPasteRow = Nothing

            '对类型为公式的行进行粘贴
        ElseIf c1fgFormulaView.Rows(intEditRow)(6) = 2 Then               '类型为1时表示为组
            '获取所在组的ID
            Dim k As Integer
            ' The owning group is the nearest row above with an ID in column 0, searched upward
            ' but not beyond row 2.
            For k = intEditRow - 1 To 2 Step -1
                If Not c1fgFormulaView.Item(k, 0) Is Nothing Then
                    tmpGTID = c1fgFormulaView.Item(k, 0)
                    Exit For
                End If
            Next

            Dim tmpData As DataRow()
            tmpData = m_dsFormula.Tables("FML_FormulaTable(FT)").Select("GTUID='" & tmpGTID.ToString & "'")      '查找组下面的公式，保存在数组中    
            ' Appended to that group: if it already has 4 formulas, the pasted one gets Order 5.
            Dim tmpOrder As Integer = tmpData.Length

            tmpPasteRow = m_dsFormula.Tables("FML_FormulaTable(FT)").NewRow
            tmpGUID = Guid.NewGuid()
            tmpPasteRow("FTUID") = tmpGUID                                                               '公式ID
            tmpPasteRow("FTFormulaName") = Trim(DataOperate.CString(c1fgFormulaView.Item(intEditRow, 2), ""))       '公式名称
            tmpPasteRow("FTFormula") = Trim(DataOperate.CString(c1fgFormulaView.Item(intEditRow, 3), ""))           '公式定义
            tmpPasteRow("FTFormulaRemark") = Trim(DataOperate.CString(c1fgFormulaView.Item(intEditRow, 4), ""))     '公式说明
            tmpPasteRow("GTUID") = tmpGTID                                                               '分组ID
            tmpPasteRow("Order") = tmpOrder + 1                                                          '分组序号
            m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Add(tmpPasteRow)

            c1fgFormulaView.Item(intEditRow, 0) = tmpGTID
            c1fgFormulaView.Item(intEditRow, 5) = tmpGUID
            c1fgFormulaView.Item(intEditRow, 7) = tmpPasteRow("Order")
            c1fgFormulaView.Rows(intEditRow).Node.Level = 1
        Else
            ' Text whose kind column is neither 1 nor 2 is registered as a group, exactly as kind
            ' 1.
            strGTName = Trim(c1fgFormulaView.Rows(intEditRow)(2))

            Do While IsGTNameExist(strGTName) = True
                If strGTName.Length < DEF_FDSTR_MAXLEN64 Then
                    strGTName = strGTName + "1"
                Else
                    MsgBox("您复制的分组名称太长了!", vbExclamation, Me.Text)
                    Exit Sub
                End If
            Loop

            Dim tmpDataView As New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
            tmpDataView.RowFilter = "Order>0"
            Dim tmpOrder As Integer = tmpDataView.Count

            tmpPasteRow = m_dsFormula.Tables("FML_GroupingTable(GT)").NewRow
            tmpGTID = Guid.NewGuid()
            tmpPasteRow("GTUID") = tmpGTID                                                  '分组ID 
            tmpPasteRow("GTGroupName") = strGTName                                         '分组名称
            tmpPasteRow("GTGroupRemark") = Trim(DataOperate.CString(c1fgFormulaView.Item(intEditRow, 4), ""))     '分组说明
            tmpPasteRow("Order") = tmpOrder + 1                  '分组序号
            m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Add(tmpPasteRow)

            c1fgFormulaView.Item(intEditRow, 0) = tmpGTID
            c1fgFormulaView.Item(intEditRow, 2) = strGTName
            c1fgFormulaView.Item(intEditRow, 7) = tmpPasteRow("Order")
            tmpPasteRow = Nothing


        End If
    End Sub
#End Region

#Region "删除节点函数"
    ''' <summary>
    ''' Removes the selected rows from the DataSet and the grid while keeping Order numbers
    ''' contiguous. The loop runs once per selected row but always works on the current row, because
    ''' each removal moves the next row up into that position.
    ''' </summary>
    Private Sub DelFTRows()
        Dim i As Integer
        Dim intCurRowView, intRowFT As Integer
        Dim ftView As DataView
        Dim tmpRow As DataRow
        Dim tmpNewRow As DataRow
        Dim tmpDataRowView As DataRowView
        Dim intPrevGTOrder As Integer
        Dim objTmpRow As DataRow()
        Dim prevGUID As Guid
        Dim groupID As Guid
        Dim intOrder As Integer
        Dim intCount As Integer
        Dim tmpRowView As DataView
        Dim tmpGTUID As Guid
        Dim tmpOrder As Integer

        intCurRowView = c1fgFormulaView.Row       '保存原所选行的开始行号

        '先把其后面编号的顺序号前移，只对公式起作用，组名称编号重排序
        For i = intCurRowView To c1fgFormulaView.RowSel
            If c1fgFormulaView.Rows(c1fgFormulaView.Row).Item(6) = 1 Then       '选择的行为分组时执行的操作   
                ' A cut group hands its formulas to the group above. Their new owner, prevGUID, is
                ' taken from column 0 of the row above.
                prevGUID = c1fgFormulaView.Item(c1fgFormulaView.Row - 1, 0)             '记录下上一行所在组的ID号
                tmpRow = m_dsFormula.Tables("FML_GroupingTable(GT)").Rows.Find(c1fgFormulaView.Item(c1fgFormulaView.Row, 0))
                If Not tmpRow Is Nothing Then
                    ' Later groups move down by one to close the gap this group leaves.
                    tmpRowView = New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))        '在TBGroupTable中先把排在组后面的Order值前移
                    tmpRowView.RowFilter = "Order>" & tmpRow("Order")     '仅对后面的组编号重排
                    tmpRowView.Sort = "order desc"
                    If tmpRowView.Count > 0 Then
                        For Each tmpDataRowView In tmpRowView
                            tmpOrder = tmpDataRowView("Order")
                            tmpDataRowView("Order") = tmpOrder - 1
                        Next
                    End If

                    '查找被删除组的前一组在公式表中的公式个数
                    tmpRowView = New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
                    ' The previous group is found as the one whose Order is one less than this
                    ' group's. Unless exactly one group has that Order, the cut stops here with a
                    ' message. For a group at Order 3 the group at 2 is used, and if it holds 2
                    ' formulas, the moved ones get Order 3, 4 and so on.
                    intPrevGTOrder = CInt(tmpRow("Order")) - 1                     '获取被删除组的前一组的Order值
                    tmpRowView.RowFilter = "Order=" & intPrevGTOrder
                    intCount = 0
                    If tmpRowView.Count = 1 Then
                        tmpGTUID = tmpRowView(0).Item("GTUID")
                        objTmpRow = m_dsFormula.Tables("FML_FormulaTable(FT)").Select("GTUID='" & tmpGTUID.ToString & "'")       '查找前一组中的公式，保存在数组中
                        intCount = objTmpRow.Length
                    Else
                        MsgBox("剪切失败!", vbExclamation, Me.Text)
                        Exit Sub
                    End If

                    groupID = tmpRow("GTUID")

                    ' The moved formulas are copied in their old order with fresh FTUIDs. The grid
                    ' rows below also take the new group ID, formula ID and Order until the
                    ' rebuild.
                    ftView = New DataView(m_dsFormula.Tables("FML_FormulaTable(FT)"))
                    ftView.RowFilter = "GTUID='" & groupID.ToString & "'"
                    ftView.Sort = "order "
                    If ftView.Count > 0 Then
                        intRowFT = c1fgFormulaView.Row + 1
                        m_sign = 1
                        For Each tmpDataRowView In ftView
                            intCount = intCount + 1
                            tmpNewRow = m_dsFormula.Tables("FML_FormulaTable(FT)").NewRow
                            tmpNewRow("FTUID") = Guid.NewGuid()                                            '公式ID
                            tmpNewRow("FTFormulaName") = tmpDataRowView.Item("FTFormulaName")               '公式名称
                            tmpNewRow("FTFormula") = tmpDataRowView.Item("FTFormula")                       '公式定义
                            tmpNewRow("FTFormulaRemark") = tmpDataRowView.Item("FTFormulaRemark")           '公式说明
                            tmpNewRow("GTUID") = prevGUID                                                   '分组ID
                            tmpNewRow("Order") = intCount                                                   '分组序号
                            m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Add(tmpNewRow)

                            c1fgFormulaView.Item(intRowFT, 0) = prevGUID
                            c1fgFormulaView.Item(intRowFT, 5) = tmpNewRow("FTUID")
                            c1fgFormulaView.Item(intRowFT, 7) = tmpNewRow("Order")
                            intRowFT = intRowFT + 1
                        Next
                    End If

                    c1fgFormulaView.Rows.Remove(c1fgFormulaView.Row)
                    m_sign = 0
                    tmpRow.Delete()
                End If
            Else                        '选择的行为公式时执行的操作
                ' Formula row: later formulas of its group move down by one, then the grid row is
                ' removed under the flag and the FT row is marked deleted.
                tmpRow = m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(c1fgFormulaView.Item(c1fgFormulaView.Row, 5))
                If Not tmpRow Is Nothing Then
                    groupID = tmpRow("GTUID")
                    intOrder = tmpRow("Order")                      '获取公式的Order值


                    ftView = New DataView(m_dsFormula.Tables("FML_FormulaTable(FT)"))
                    ftView.RowFilter = "GTUID='" & groupID.ToString & "' And Order>" & intOrder
                    ftView.Sort = "order desc"

                    If ftView.Count > 0 Then
                        For Each tmpDataRowView In ftView
                            tmpDataRowView("Order") -= 1
                        Next
                    End If

                    m_sign = 1
                    c1fgFormulaView.Rows.Remove(c1fgFormulaView.Row)
                    m_sign = 0
                    tmpRow.Delete()
                End If
            End If
        Next

        ShowDBFML_Group_Formula()           '显示公式值
    End Sub
#End Region

#Region "ShowDBFML-Group-Formula函数"
    ''' <summary>
    ''' Rebuilds the whole grid from the DataSet: groups sorted by Order, each followed by its
    ''' formulas sorted by Order. Rows below the list are left blank. The flag stays 1 throughout
    ''' and is set to 0 at the end, even when a caller had raised it.
    ''' </summary>
    Private Sub ShowDBFML_Group_Formula()

        Dim tmpGUID As Guid             '保存当前组所在的ID的编号
        Dim RowView As DataView
        Dim FormulaView As DataView
        Dim tmpDataRow As DataRowView
        Dim tmpRow As DataRowView
        Dim intCol As Integer
        Dim FontColor As CellStyle

        Dim intRowGroup As Integer = 0      '控制组所在行
        Dim intRowCount As Integer = 0      '作为节点的编号

        m_sign = 1

        ' Content is cleared from row 1, keeping the header. Every row is reset to an expanded
        ' level-0 node with the normal style in columns 3 and 4, so nothing from the previous
        ' layout remains.
        c1fgFormulaView.Clear(ClearFlags.Content, 1, 0, c1fgFormulaView.Rows.Count - 1, c1fgFormulaView.Cols.Count - 1)         '清空值

        For intRowGroup = 1 To c1fgFormulaView.Rows.Count - 1   '设置为非分组
            c1fgFormulaView.Rows(intRowGroup).Node.Expanded = True
            c1fgFormulaView.Rows(intRowGroup).Node.Level = 0

            '行号为c1fgFormulaView.Row列设置默认的格式
            For intCol = 3 To 4
                Dim Style As CellStyle = c1fgFormulaView.Styles.Normal
                c1fgFormulaView.SetCellStyle(intRowGroup, intCol, Style)
            Next
        Next

        intRowGroup = 1
        ' The DataView leaves out rows marked deleted, so deletions disappear from the grid at
        ' once while they are still pending for the save.
        RowView = New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
        RowView.Sort = "Order"

        Dim j As Integer = 0

        For Each tmpRow In RowView
            tmpRow = RowView(j)
            tmpGUID = tmpRow("GTUID")            '获取当前组所在的ID号 

            c1fgFormulaView.Item(intRowGroup, 0) = tmpGUID      '条件中加入获取组名称
            c1fgFormulaView.Item(intRowGroup, 1) = ""           '图片
            c1fgFormulaView.Item(intRowGroup, 2) = RTrim(DataOperate.CString(tmpRow("GTGroupName"), ""))          '显示组名称
            c1fgFormulaView.Item(intRowGroup, 3) = ""                                                             '公式定义
            c1fgFormulaView.Item(intRowGroup, 4) = ""                                                             '公式说明
            c1fgFormulaView.Item(intRowGroup, 5) = ""                                                             '公式ID
            c1fgFormulaView.Item(intRowGroup, 6) = 1                                                              '标识1表示分组
            ' Column 7 gets the 1-based position in the sorted view, not the stored Order.
            ' Handlers such as cmdInsert read it back as the Order, so the two agree while stored
            ' values run 1, 2, 3 without gaps; stored 1, 2, 5 would show as 1, 2, 3.
            c1fgFormulaView.Item(intRowGroup, 7) = j + 1                                                          '设置序号

            FontColor = c1fgFormulaView.Styles.Item("3333")
            c1fgFormulaView.SetCellStyle(intRowGroup, 3, FontColor)
            c1fgFormulaView.SetCellStyle(intRowGroup, 4, FontColor)
            c1fgFormulaView.Rows(intRowGroup).Node.Level = 0

            intRowGroup = intRowGroup + 1

            FormulaView = New DataView(m_dsFormula.Tables("FML_FormulaTable(FT)"))
            ' Formulas are matched to the group through the text form of its GUID and listed in
            ' their stored order.
            FormulaView.RowFilter = "GTUID='" & tmpGUID.ToString & "'"
            FormulaView.Sort = "order"
            Dim k As Integer = 0
            '将该分组所属的公式依次列出
            For Each tmpDataRow In FormulaView
                tmpDataRow = FormulaView(k)

                c1fgFormulaView.Item(intRowGroup, 0) = tmpGUID
                c1fgFormulaView.Item(intRowGroup, 1) = ""
                c1fgFormulaView.Item(intRowGroup, 7) = k + 1


                '获取公式名称
                If tmpDataRow("FTFormulaName") Is Nothing Then
                    c1fgFormulaView.Item(intRowGroup, 2) = ""
                Else
                    c1fgFormulaView.Item(intRowGroup, 2) = RTrim(DataOperate.CString(tmpDataRow("FTFormulaName"), ""))
                End If

                '获取公式定义
                If tmpDataRow("FTFormula") Is Nothing Then
                    c1fgFormulaView.Item(intRowGroup, 3) = ""
                Else
                    c1fgFormulaView.Item(intRowGroup, 3) = RTrim(DataOperate.CString(tmpDataRow("FTFormula"), ""))
                End If

                '获取公式说明
                If tmpDataRow("FTFormulaRemark") Is Nothing Then
                    c1fgFormulaView.Item(intRowGroup, 4) = ""
                Else
                    c1fgFormulaView.Item(intRowGroup, 4) = RTrim(DataOperate.CString(tmpDataRow("FTFormulaRemark"), ""))
                End If

                c1fgFormulaView.Item(intRowGroup, 5) = tmpDataRow("FTUID")                          '写入FTUID值
                c1fgFormulaView.Item(intRowGroup, 6) = 2                                       '值为2，表示是公式
                c1fgFormulaView.Rows(intRowGroup).Node.Level = 1                                '把行号为intRowGroup的行的级别设置为1
                intRowGroup = intRowGroup + 1
                k = k + 1
            Next

            j = j + 1
        Next
        c1fgFormulaView.Refresh()
        c1fgFormulaView.Update()
        m_sign = 0
    End Sub
#End Region

#Region "导出Excel文件"
    '将分组表和公式表导出到EXCEL文件strExportFileName
    '参数说明:strExportFileName导出的文件名,dsFormulas公式数据集
    Public Function ExportToExcel(ByVal strExportFileName As String, ByVal dsFormulas As DataSet) As Integer
        Dim xlBook As C1.ZenraFen.C1XLBook
        Dim sheet As C1.ZenraFen.XLSheet
        Dim intRowSheet As Integer
        Dim RowView As DataView
        Dim RowGroup As DataRowView
        Dim RowFormula As DataRowView
        Dim headStyle As XLStyle

        ' Builds two sheets: "分组数据表", with one row per group, and "公式数据表", with one row per
        ' formula, each under a bold, centred header row. IDs and Order sit in zero-width columns.
        xlBook = New C1.ZenraFen.C1XLBook()
        headStyle = New XLStyle(xlBook)
        headStyle.Font = New Font("宋体", 10, FontStyle.Bold)
        headStyle.ForeColor = Color.Black
        headStyle.AlignVert = XLAlignVertEnum.Center
        headStyle.AlignHorz = XLAlignHorzEnum.Center
        xlBook.Sheets.Clear()

        '组名称表
        sheet = xlBook.Sheets.Add("分组数据表")
        sheet.Rows(0).Style = headStyle
        '定义第一行
        sheet(0, 0).Value = "序号"
        sheet(0, 1).Value = "分组ID"
        sheet(0, 2).Value = "分组名称"
        sheet(0, 3).Value = "分组说明"
        sheet(0, 4).Value = "order"

        sheet.Columns(0).Width = 600
        sheet.Columns(1).Width = 0
        sheet.Columns(2).Width = 2000
        sheet.Columns(3).Width = 4000
        sheet.Columns(4).Width = 0

        intRowSheet = 1
        RowView = New DataView(dsFormulas.Tables("FML_GroupingTable(GT)"))
        RowView.RowFilter = "Order>0"
        RowView.Sort = "order"
        For Each RowGroup In RowView
            ' Column 0 is a running number from 1. ImportFromExcel reads a group's Order from this
            ' column, not from column 4, so groups come back numbered 1, 2, 3 in exported order.
            sheet(intRowSheet, 0).Value = intRowSheet     '设置显示的序号
            sheet(intRowSheet, 1).Value = CType(RowGroup("GTUID"), Guid).ToString       '设置分组ID
            sheet(intRowSheet, 2).Value = Trim(DataOperate.CString(RowGroup("GTGroupName"), ""))         '设置分组名称
            sheet(intRowSheet, 3).Value = Trim(DataOperate.CString(RowGroup("GTGroupRemark"), ""))       '设置分组说明
            sheet(intRowSheet, 4).Value = Trim(DataOperate.CString(RowGroup("Order"), ""))               '设置分组Order

            intRowSheet = intRowSheet + 1
        Next

        '公式表
        sheet = xlBook.Sheets.Add("公式数据表")
        sheet.Rows(0).Style = headStyle
        '定义第一行
        sheet(0, 0).Value = "序号"
        sheet(0, 1).Value = "公式ID"
        sheet(0, 2).Value = "公式名称"
        sheet(0, 3).Value = "公式定义"
        sheet(0, 4).Value = "公式说明"
        sheet(0, 5).Value = "GTUID"
        sheet(0, 6).Value = "Order"
        sheet.Columns(0).Width = 600
        sheet.Columns(1).Width = 0
        sheet.Columns(2).Width = 2000
        sheet.Columns(3).Width = 4000
        sheet.Columns(4).Width = 4000
        sheet.Columns(5).Width = 0
        sheet.Columns(6).Width = 0

        intRowSheet = 1
        ' Formulas of all groups form one list sorted only by their Order within group, so groups
        ' interleave: every Order-1 formula comes first, then every Order-2 formula. The GTUID in
        ' column 5 keeps each formula tied to its group.
        RowView = New DataView(dsFormulas.Tables("FML_FormulaTable(FT)"))
        RowView.RowFilter = "Order>0"
        RowView.Sort = "order"
        For Each RowFormula In RowView
            sheet(intRowSheet, 0).Value = intRowSheet         '设置显示的序号
            sheet(intRowSheet, 1).Value = CType(RowFormula("FTUID"), Guid).ToString             '设置公式ID
            sheet(intRowSheet, 2).Value = Trim(DataOperate.CString(RowFormula("FTFormulaName"), ""))    '设置公式名称
            sheet(intRowSheet, 3).Value = Trim(DataOperate.CString(RowFormula("FTFormula"), ""))        '设置公式定义
            sheet(intRowSheet, 4).Value = Trim(DataOperate.CString(RowFormula("FTFormulaRemark"), ""))    '设置公式说明
            sheet(intRowSheet, 5).Value = CType(RowFormula("GTUID"), Guid).ToString     '设置分组ID
            sheet(intRowSheet, 6).Value = Trim(DataOperate.CString(RowFormula("Order"), ""))             '设置公式Order

            intRowSheet = intRowSheet + 1
        Next

        xlBook.Save(strExportFileName)
        xlBook.Dispose()
        xlBook = Nothing

        ' Always returns 0.
        Return 0
    End Function
#End Region

#Region "导入Excel文件到m_dsFormula中"
    ''' <summary>
    ''' Adds the rows of both sheets of an exported workbook to dsFormulas as new rows. It removes
    ''' nothing itself; cmdImport_Click deletes the old rows first. Each sheet is read from row 1
    ''' until the first row whose column 0 is empty.
    ''' </summary>
    Public Function ImportFromExcel(ByVal strImportFileName As String, ByRef dsFormulas As DataSet) As Integer

        Dim xlBook As New C1.ZenraFen.C1XLBook()              '创建C1XLBook的新实例
        Dim sheet As C1.ZenraFen.XLSheet
        Dim tmpRow As DataRow
        Dim intGrid As Integer
        xlBook.Load(strImportFileName)
        sheet = xlBook.Sheets.Item("分组数据表")


        intGrid = 1
        Do While Not sheet(intGrid, 0).Value Is Nothing
            tmpRow = dsFormulas.Tables("FML_GroupingTable(GT)").NewRow
            ' IDs are parsed from their text with New Guid, which throws on text that is not a
            ' GUID. Keeping the exported IDs preserves the links between groups and formulas.
            tmpRow("GTUID") = New Guid(Trim(CStr(sheet(intGrid, 1).Value)))         '设置分组ID
            tmpRow("GTGroupName") = Trim(CStr(sheet(intGrid, 2).Value))            '设置分组名称
            tmpRow("GTGroupRemark") = Trim(CStr(sheet(intGrid, 3).Value))         '设置分组说明
            ' A group's Order is taken from the running number in column 0; the number is
            ' converted to text before it is stored in the Integer column.
            tmpRow("Order") = Trim(CStr(CInt(sheet(intGrid, 0).Value)))                          '设置分组Order
            dsFormulas.Tables("FML_GroupingTable(GT)").Rows.Add(tmpRow)
            intGrid = intGrid + 1
        Loop

        sheet = xlBook.Sheets.Item("公式数据表")
        intGrid = 1
        Do While Not sheet(intGrid, 0).Value Is Nothing
            tmpRow = dsFormulas.Tables("FML_FormulaTable(FT)").NewRow
            tmpRow("FTUID") = New Guid(Trim(CStr(sheet(intGrid, 1).Value)))         '设置公式ID
            tmpRow("FTFormulaName") = Trim(CStr(sheet(intGrid, 2).Value))          '设置公式名称
            tmpRow("FTFormula") = Trim(CStr(sheet(intGrid, 3).Value))              '设置公式定义
            tmpRow("FTFormulaRemark") = Trim(CStr(sheet(intGrid, 4).Value))         '设置公式说明
            tmpRow("GTUID") = New Guid(Trim(CStr(sheet(intGrid, 5).Value)))         '设置分组ID
            ' A formula's Order comes from column 6, which holds the stored value.
            tmpRow("Order") = Trim(CStr(CInt(sheet(intGrid, 6).Value)))              '设置分组Order
            dsFormulas.Tables("FML_FormulaTable(FT)").Rows.Add(tmpRow)

            intGrid = intGrid + 1
        Loop

        xlBook.Dispose()
        xlBook = Nothing
        Return 0
    End Function
#End Region

#Region "新建FINFML数据库的函数"
    ''' <summary>
    ''' Builds the empty two-table schema in the DataSet, then has clsAccessDB create Formula.mdb
    ''' and its tables from it.
    ''' </summary>
    Private Sub CreateDBFormula()
        Dim pModelTable As DataTable
        Dim pModelCol As DataColumn
        Dim pModelCst As ForeignKeyConstraint
        Dim dbModel As clsAccessDB

        '创建GroupTable数据表
        pModelTable = m_dsFormula.Tables.Add("FML_GroupingTable(GT)")                '在数据集中创建数据表
        pModelTable.Columns.Add("GTUID", GetType(Guid))       '组ID

        pModelCol = pModelTable.Columns.Add("GTGroupName", GetType(String))    '组名称
        pModelCol.MaxLength = DEF_FDSTR_MAXLEN64

        pModelCol = pModelTable.Columns.Add("GTGroupRemark", GetType(String))  '组说明
        pModelCol.MaxLength = DEF_FDSTR_MAXLEN255

        pModelTable.Columns.Add("Order", GetType(Integer))  '组排序

        ' GTUID becomes the primary key. The form's many Rows.Find calls depend on it.
        pModelTable.PrimaryKey = New DataColumn() {pModelTable.Columns("GTUID")}            '建立主键
        pModelTable = Nothing

        '创建FormulaTable表
        pModelTable = m_dsFormula.Tables.Add("FML_FormulaTable(FT)")                '在数据集中创建数据表
        pModelTable.Columns.Add("FTUID", GetType(Guid))    '公式ID

        pModelCol = pModelTable.Columns.Add("FTFormulaName", GetType(String))    '公式名称列
        pModelCol.MaxLength = DEF_FDSTR_MAXLEN64

        pModelCol = pModelTable.Columns.Add("FTFormula", GetType(String))      '公式定义
        pModelCol.MaxLength = DEF_FDSTR_MAXLEN255

        pModelCol = pModelTable.Columns.Add("FTFormulaRemark", GetType(String))      '公式说明
        pModelCol.MaxLength = DEF_FDSTR_MAXLEN255

        pModelTable.Columns.Add("GTUID", GetType(Guid))    '公式分组ID
        pModelTable.Columns.Add("Order", GetType(Integer))  '公式排序

        pModelTable.PrimaryKey = New DataColumn() {pModelTable.Columns("FTUID")}            '建立主键
        pModelTable = Nothing

        '设置主从表的级联删除
        pModelCst = New ForeignKeyConstraint(m_dsFormula.Tables("FML_GroupingTable(GT)").Columns("GTUID"), _
                                            m_dsFormula.Tables("FML_FormulaTable(FT)").Columns("GTUID"))

        ' Links each formula's GTUID to a group's GTUID. With the constructor's default rules,
        ' deleting or changing a group cascades to its formulas in the DataSet, and adding a
        ' formula whose GTUID has no group raises an error.
        m_dsFormula.Tables("FML_FormulaTable(FT)").Constraints.Add(pModelCst)


        dbModel = New clsAccessDB
        dbModel.DBName = Directory.GetCurrentDirectory + "\Formula.mdb"
        dbModel.CreateDatabase()
        dbModel.CreateTable(m_dsFormula)                                   '创建模型表
        ' Accepts the empty schema so that HasChanges starts out false.
        m_dsFormula.AcceptChanges()
    End Sub
#End Region

#Region "判断分组名称是否已经存在的函数"
    ''' <summary>
    ''' Checks the name against groups not marked deleted, doubling single quotes for the filter:
    ''' O'Brien becomes 'O''Brien'. The comparison follows the table's CaseSensitive setting, false
    ''' by default, so "Tax" and "tax" count as the same name.
    ''' </summary>
    Public Function IsGTNameExist(ByVal strGTName As String) As Boolean
        Dim tmpView As DataView

        tmpView = New DataView(m_dsFormula.Tables("FML_GroupingTable(GT)"))
        tmpView.RowFilter = "GTGroupName='" & Replace(strGTName, "'", "''") & "'"

        If tmpView.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region "代码中对FlxCell添加样式的函数"
    ''' <summary>
    ''' Creates the MintCream style "3333", which marks the empty definition and remark cells of
    ''' group rows.
    ''' </summary>
    Private Sub AddFlexCellType()
        Dim CellStyleFont As CellStyle
        CellStyleFont = c1fgFormulaView.Styles.Add("3333")
        CellStyleFont.BackColor = Color.MintCream
        CellStyleFont.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Creates the white style "33", which cmdFormula_Click applies to a group row it turns into a
    ''' formula.
    ''' </summary>
    Private Sub AddFlexCellType1()
        Dim CellStyleFont As CellStyle
        CellStyleFont = c1fgFormulaView.Styles.Add("33")
        CellStyleFont.BackColor = Color.White
        CellStyleFont.ForeColor = Color.Black
    End Sub
#End Region
End Class
