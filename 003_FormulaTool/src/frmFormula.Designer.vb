Partial Class frmFormula
    Inherits System.Windows.Forms.Form

    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents munGroup As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGroup As C1.Win.C1Command.C1Command
    Friend WithEvents mnuFormula As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFormula As C1.Win.C1Command.C1Command
    Friend WithEvents mnu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1Command
    Friend WithEvents mnuCut As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCut As C1.Win.C1Command.C1Command
    Friend WithEvents mnuCopy As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCopy As C1.Win.C1Command.C1Command
    Friend WithEvents mnuPaste As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPaste As C1.Win.C1Command.C1Command
    Friend WithEvents mnuInsert As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdInsert As C1.Win.C1Command.C1Command
    Friend WithEvents mnuDelete As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDelete As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command2 As C1.Win.C1Command.C1Command
    Friend WithEvents mnuImport As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdImport As C1.Win.C1Command.C1Command
    Friend WithEvents mnuExport As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command
    Friend WithEvents C1Command3 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClear As C1.Win.C1Command.C1Command
    Friend WithEvents c1CMenuFML As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1XLBook1 As C1.ZenraFen.C1XLBook
    Friend WithEvents mnuSave As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Panelleft As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents c1fgFormulaView As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents c1fgCompute As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents btnCompute As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFormulaName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFormula As System.Windows.Forms.TextBox
    Friend WithEvents C1Command4 As C1.Win.C1Command.C1Command
    Friend WithEvents mnuClear As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFormula))
        Me.c1CMenuFML = New C1.Win.C1Command.C1ContextMenu
        Me.munGroup = New C1.Win.C1Command.C1CommandLink
        Me.cmdGroup = New C1.Win.C1Command.C1Command
        Me.mnuFormula = New C1.Win.C1Command.C1CommandLink
        Me.cmdFormula = New C1.Win.C1Command.C1Command
        Me.mnu = New C1.Win.C1Command.C1CommandLink
        Me.C1Command1 = New C1.Win.C1Command.C1Command
        Me.mnuSave = New C1.Win.C1Command.C1CommandLink
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.mnuCut = New C1.Win.C1Command.C1CommandLink
        Me.cmdCut = New C1.Win.C1Command.C1Command
        Me.mnuCopy = New C1.Win.C1Command.C1CommandLink
        Me.cmdCopy = New C1.Win.C1Command.C1Command
        Me.mnuPaste = New C1.Win.C1Command.C1CommandLink
        Me.cmdPaste = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.mnuInsert = New C1.Win.C1Command.C1CommandLink
        Me.cmdInsert = New C1.Win.C1Command.C1Command
        Me.mnuDelete = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelete = New C1.Win.C1Command.C1Command
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.C1Command2 = New C1.Win.C1Command.C1Command
        Me.mnuImport = New C1.Win.C1Command.C1CommandLink
        Me.cmdImport = New C1.Win.C1Command.C1Command
        Me.mnuExport = New C1.Win.C1Command.C1CommandLink
        Me.cmdExport = New C1.Win.C1Command.C1Command
        Me.mnuClear = New C1.Win.C1Command.C1CommandLink
        Me.C1Command4 = New C1.Win.C1Command.C1Command
        Me.C1Command3 = New C1.Win.C1Command.C1Command
        Me.cmdClear = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1XLBook1 = New C1.ZenraFen.C1XLBook
        Me.Panelleft = New System.Windows.Forms.Panel
        Me.c1fgFormulaView = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.c1fgCompute = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.btnCompute = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtFormulaName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtFormula = New System.Windows.Forms.TextBox
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panelleft.SuspendLayout()
        CType(Me.c1fgFormulaView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.c1fgCompute, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'c1CMenuFML
        '
        Me.c1CMenuFML.CommandLinks.Add(Me.munGroup)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuFormula)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnu)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuSave)
        Me.c1CMenuFML.CommandLinks.Add(Me.C1CommandLink1)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuCut)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuCopy)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuPaste)
        Me.c1CMenuFML.CommandLinks.Add(Me.C1CommandLink2)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuInsert)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuDelete)
        Me.c1CMenuFML.CommandLinks.Add(Me.C1CommandLink9)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuImport)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuExport)
        Me.c1CMenuFML.CommandLinks.Add(Me.C1CommandLink3)
        Me.c1CMenuFML.CommandLinks.Add(Me.mnuClear)
        Me.c1CMenuFML.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.c1CMenuFML.LargeMenuDisplay = C1.Win.C1Command.LargeMenuDisplayEnum.Automatic
        Me.c1CMenuFML.Name = "c1CMenuFML"
        '
        'munGroup
        '
        Me.munGroup.Command = Me.cmdGroup
        '
        'cmdGroup
        '
        Me.cmdGroup.Image = CType(resources.GetObject("cmdGroup.Image"), System.Drawing.Image)
        Me.cmdGroup.Name = "cmdGroup"
        Me.cmdGroup.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.cmdGroup.Text = "分组标记(&G)"
        '
        'mnuFormula
        '
        Me.mnuFormula.Command = Me.cmdFormula
        '
        'cmdFormula
        '
        Me.cmdFormula.Image = CType(resources.GetObject("cmdFormula.Image"), System.Drawing.Image)
        Me.cmdFormula.Name = "cmdFormula"
        Me.cmdFormula.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.cmdFormula.Text = "公式标记(&F)"
        '
        'mnu
        '
        Me.mnu.Command = Me.C1Command1
        '
        'C1Command1
        '
        Me.C1Command1.Name = "C1Command1"
        Me.C1Command1.Text = "-"
        '
        'mnuSave
        '
        Me.mnuSave.Command = Me.cmdSave
        Me.mnuSave.Text = "保存公式(&S)"
        '
        'cmdSave
        '
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.cmdSave.Text = "cmdSave"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Text = "-"
        '
        'mnuCut
        '
        Me.mnuCut.Command = Me.cmdCut
        '
        'cmdCut
        '
        Me.cmdCut.Image = CType(resources.GetObject("cmdCut.Image"), System.Drawing.Image)
        Me.cmdCut.Name = "cmdCut"
        Me.cmdCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.cmdCut.Text = "剪切(&X)"
        '
        'mnuCopy
        '
        Me.mnuCopy.Command = Me.cmdCopy
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = CType(resources.GetObject("cmdCopy.Image"), System.Drawing.Image)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.cmdCopy.Text = "复制(&C)"
        '
        'mnuPaste
        '
        Me.mnuPaste.Command = Me.cmdPaste
        '
        'cmdPaste
        '
        Me.cmdPaste.Image = CType(resources.GetObject("cmdPaste.Image"), System.Drawing.Image)
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.cmdPaste.Text = "粘贴(&V)"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Text = "-"
        '
        'mnuInsert
        '
        Me.mnuInsert.Command = Me.cmdInsert
        Me.mnuInsert.Text = "插入(&I)"
        '
        'cmdInsert
        '
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Shortcut = System.Windows.Forms.Shortcut.Ins
        Me.cmdInsert.Text = "插入(&I)"
        '
        'mnuDelete
        '
        Me.mnuDelete.Command = Me.cmdDelete
        '
        'cmdDelete
        '
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.cmdDelete.Text = "删除(&D)"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.C1Command2
        '
        'C1Command2
        '
        Me.C1Command2.Name = "C1Command2"
        Me.C1Command2.Text = "-"
        '
        'mnuImport
        '
        Me.mnuImport.Command = Me.cmdImport
        Me.mnuImport.NewColumn = True
        Me.mnuImport.Text = "公式导入(M)"
        '
        'cmdImport
        '
        Me.cmdImport.Image = CType(resources.GetObject("cmdImport.Image"), System.Drawing.Image)
        Me.cmdImport.Name = "cmdImport"
        '
        'mnuExport
        '
        Me.mnuExport.Command = Me.cmdExport
        '
        'cmdExport
        '
        Me.cmdExport.Image = CType(resources.GetObject("cmdExport.Image"), System.Drawing.Image)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "公式导出(O)"
        '
        'mnuClear
        '
        Me.mnuClear.Command = Me.cmdClear
        Me.mnuClear.Text = "清空(&D)"
        '
        'C1Command4
        '
        Me.C1Command4.Name = "C1Command4"
        Me.C1Command4.Text = "cmdClear"
        '
        'C1Command3
        '
        Me.C1Command3.Name = "C1Command3"
        Me.C1Command3.Text = "-"
        '
        'cmdClear
        '
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Text = "清空(&D)"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.c1CMenuFML)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFormula)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCut)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCopy)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPaste)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInsert)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelete)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command3)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClear)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command4)
        Me.C1CommandHolder1.Owner = Me
        '
        'Panelleft
        '
        Me.Panelleft.Controls.Add(Me.c1fgFormulaView)
        Me.Panelleft.Controls.Add(Me.Label1)
        Me.Panelleft.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panelleft.Location = New System.Drawing.Point(0, 0)
        Me.Panelleft.Name = "Panelleft"
        Me.Panelleft.Size = New System.Drawing.Size(320, 354)
        Me.Panelleft.TabIndex = 24
        '
        'c1fgFormulaView
        '
        Me.c1fgFormulaView.AllowAddNew = True
        Me.c1fgFormulaView.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.c1fgFormulaView.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.c1fgFormulaView.BackColor = System.Drawing.SystemColors.Window
        Me.c1fgFormulaView.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.c1fgFormulaView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1fgFormulaView.ForeColor = System.Drawing.SystemColors.WindowText
        Me.c1fgFormulaView.Location = New System.Drawing.Point(10, 0)
        Me.c1fgFormulaView.Name = "c1fgFormulaView"
        Me.c1fgFormulaView.Rows.Count = 51
        Me.c1fgFormulaView.Size = New System.Drawing.Size(310, 354)
        Me.c1fgFormulaView.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColo" & _
        "r:ControlText;Border:Flat,1,ControlDark,Both;}" & Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & _
        Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColo" & _
        "r:Beige;}" & Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor" & _
        ":Black;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal1{Ba" & _
        "ckColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtot" & _
        "al3{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subt" & _
        "otal5{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "")
        Me.c1fgFormulaView.TabIndex = 26
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 354)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label2.Location = New System.Drawing.Point(624, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(10, 354)
        Me.Label2.TabIndex = 27
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(320, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 354)
        Me.Splitter1.TabIndex = 28
        Me.Splitter1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox5)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel1.Location = New System.Drawing.Point(328, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(296, 354)
        Me.Panel1.TabIndex = 30
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.c1fgCompute)
        Me.GroupBox5.Location = New System.Drawing.Point(0, 119)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(296, 171)
        Me.GroupBox5.TabIndex = 31
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "公式参数"
        '
        'c1fgCompute
        '
        Me.c1fgCompute.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.c1fgCompute.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.c1fgCompute.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.c1fgCompute.BackColor = System.Drawing.SystemColors.Window
        Me.c1fgCompute.ColumnInfo = "3,1,0,0,0,75,Columns:0{Width:40;}" & Microsoft.VisualBasic.ChrW(9) & "1{Width:124;}" & Microsoft.VisualBasic.ChrW(9) & "2{Width:107;}" & Microsoft.VisualBasic.ChrW(9) & ""
        Me.c1fgCompute.ExtendLastCol = True
        Me.c1fgCompute.ForeColor = System.Drawing.SystemColors.WindowText
        Me.c1fgCompute.Location = New System.Drawing.Point(10, 20)
        Me.c1fgCompute.Name = "c1fgCompute"
        Me.c1fgCompute.Rows.Count = 26
        Me.c1fgCompute.Size = New System.Drawing.Size(276, 139)
        Me.c1fgCompute.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColo" & _
        "r:ControlText;Border:Flat,1,ControlDark,Both;}" & Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & _
        Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColo" & _
        "r:Beige;}" & Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor" & _
        ":Black;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal1{Ba" & _
        "ckColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtot" & _
        "al3{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subt" & _
        "otal5{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "")
        Me.c1fgCompute.TabIndex = 22
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtResult)
        Me.GroupBox3.Controls.Add(Me.btnCompute)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Location = New System.Drawing.Point(0, 300)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(296, 54)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "计算结果"
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Location = New System.Drawing.Point(80, 20)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(206, 21)
        Me.txtResult.TabIndex = 19
        Me.txtResult.Text = ""
        '
        'btnCompute
        '
        Me.btnCompute.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnCompute.Location = New System.Drawing.Point(10, 20)
        Me.btnCompute.Name = "btnCompute"
        Me.btnCompute.Size = New System.Drawing.Size(60, 22)
        Me.btnCompute.TabIndex = 18
        Me.btnCompute.Text = "计算(&C)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtFormulaName)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtFormula)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(296, 109)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "公式信息"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 17)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "公式名称:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFormulaName
        '
        Me.txtFormulaName.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFormulaName.Location = New System.Drawing.Point(80, 20)
        Me.txtFormulaName.Name = "txtFormulaName"
        Me.txtFormulaName.Size = New System.Drawing.Size(206, 21)
        Me.txtFormulaName.TabIndex = 16
        Me.txtFormulaName.Text = ""
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 17)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "公式内容:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFormula
        '
        Me.txtFormula.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFormula.Location = New System.Drawing.Point(80, 51)
        Me.txtFormula.Multiline = True
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFormula.Size = New System.Drawing.Size(206, 42)
        Me.txtFormula.TabIndex = 17
        Me.txtFormula.Text = ""
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Text = "-"
        '
        'frmFormula
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(634, 354)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panelleft)
        Me.MinimumSize = New System.Drawing.Size(642, 381)
        Me.Name = "frmFormula"
        Me.Text = "专业公式工具"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panelleft.ResumeLayout(False)
        CType(Me.c1fgFormulaView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.c1fgCompute, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
