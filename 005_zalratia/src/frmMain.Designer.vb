Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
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
    Friend WithEvents tbbImagelist As System.Windows.Forms.ImageList
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents ctmRightMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPst As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFind As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReplace As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents C1cmdAdd As C1.Win.C1Command.C1Command
    Friend WithEvents C1cmdDel As C1.Win.C1Command.C1Command
    Friend WithEvents C1cmdCpy As C1.Win.C1Command.C1Command
    Friend WithEvents C1CmdCut As C1.Win.C1Command.C1Command
    Friend WithEvents C1CmdPst As C1.Win.C1Command.C1Command
    Friend WithEvents C1cmdFind As C1.Win.C1Command.C1Command
    Friend WithEvents C1cmdReplace As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1cmnRight As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1cmnAdd As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmnDel As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmn_split1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmnCpy As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmnCut As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmnPst As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmn_split2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmnFind As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmnReplace As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbbAdd As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tbbDelete As C1.Win.C1Command.C1Command
    Friend WithEvents tbbSave As C1.Win.C1Command.C1Command
    Friend WithEvents tbbFind As C1.Win.C1Command.C1Command
    Friend WithEvents tbbReplace As C1.Win.C1Command.C1Command
    Friend WithEvents tbAdd As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolBar As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents C1FlexGrid1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tbbEdit As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbbReLoad As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.tbbImagelist = New System.Windows.Forms.ImageList(Me.components)
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.ctmRightMenu = New System.Windows.Forms.ContextMenu
        Me.mnuAdd = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuCut = New System.Windows.Forms.MenuItem
        Me.mnuPst = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.mnuFind = New System.Windows.Forms.MenuItem
        Me.mnuReplace = New System.Windows.Forms.MenuItem
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1cmdAdd = New C1.Win.C1Command.C1Command
        Me.C1cmdDel = New C1.Win.C1Command.C1Command
        Me.C1cmdCpy = New C1.Win.C1Command.C1Command
        Me.C1CmdCut = New C1.Win.C1Command.C1Command
        Me.C1CmdPst = New C1.Win.C1Command.C1Command
        Me.C1cmdFind = New C1.Win.C1Command.C1Command
        Me.C1cmdReplace = New C1.Win.C1Command.C1Command
        Me.C1cmnRight = New C1.Win.C1Command.C1ContextMenu
        Me.C1cmnAdd = New C1.Win.C1Command.C1CommandLink
        Me.C1cmnDel = New C1.Win.C1Command.C1CommandLink
        Me.C1cmn_split1 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmnCpy = New C1.Win.C1Command.C1CommandLink
        Me.C1cmnCut = New C1.Win.C1Command.C1CommandLink
        Me.C1cmnPst = New C1.Win.C1Command.C1CommandLink
        Me.C1cmn_split2 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmnFind = New C1.Win.C1Command.C1CommandLink
        Me.C1cmnReplace = New C1.Win.C1Command.C1CommandLink
        Me.tbbDelete = New C1.Win.C1Command.C1Command
        Me.tbbSave = New C1.Win.C1Command.C1Command
        Me.tbbFind = New C1.Win.C1Command.C1Command
        Me.tbbReplace = New C1.Win.C1Command.C1Command
        Me.tbAdd = New C1.Win.C1Command.C1Command
        Me.tbbEdit = New C1.Win.C1Command.C1Command
        Me.tbbAdd = New C1.Win.C1Command.C1CommandLink
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolBar = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.C1FlexGrid1 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tbbReLoad = New C1.Win.C1Command.C1Command
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.C1FlexGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbbImagelist
        '
        Me.tbbImagelist.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.tbbImagelist.ImageSize = New System.Drawing.Size(20, 20)
        Me.tbbImagelist.ImageStream = CType(resources.GetObject("tbbImagelist.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbbImagelist.TransparentColor = System.Drawing.Color.Silver
        '
        'ctmRightMenu
        '
        Me.ctmRightMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAdd, Me.mnuDelete, Me.MenuItem7, Me.MenuItem8, Me.MenuItem9, Me.MenuItem1, Me.mnuCopy, Me.mnuCut, Me.mnuPst, Me.MenuItem13, Me.mnuFind, Me.mnuReplace})
        '
        'mnuAdd
        '
        Me.mnuAdd.Index = 0
        Me.mnuAdd.Text = "添加行&A"
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 1
        Me.mnuDelete.Text = "删除行&D"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "撤消&U"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 4
        Me.MenuItem9.Text = "重复&Y"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "-"
        '
        'mnuCopy
        '
        Me.mnuCopy.Index = 6
        Me.mnuCopy.Text = " 复制&C"
        '
        'mnuCut
        '
        Me.mnuCut.Index = 7
        Me.mnuCut.Text = " 剪切&X"
        '
        'mnuPst
        '
        Me.mnuPst.Index = 8
        Me.mnuPst.Text = " 粘贴&V"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 9
        Me.MenuItem13.Text = "-"
        '
        'mnuFind
        '
        Me.mnuFind.Index = 10
        Me.mnuFind.Text = " 查找&F"
        '
        'mnuReplace
        '
        Me.mnuReplace.Index = 11
        Me.mnuReplace.Text = " 替换&R"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdAdd)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdDel)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdCpy)
        Me.C1CommandHolder1.Commands.Add(Me.C1CmdCut)
        Me.C1CommandHolder1.Commands.Add(Me.C1CmdPst)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdFind)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdReplace)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmnRight)
        Me.C1CommandHolder1.Commands.Add(Me.tbbDelete)
        Me.C1CommandHolder1.Commands.Add(Me.tbbSave)
        Me.C1CommandHolder1.Commands.Add(Me.tbbFind)
        Me.C1CommandHolder1.Commands.Add(Me.tbbReplace)
        Me.C1CommandHolder1.Commands.Add(Me.tbAdd)
        Me.C1CommandHolder1.Commands.Add(Me.tbbEdit)
        Me.C1CommandHolder1.Commands.Add(Me.tbbReLoad)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1cmdAdd
        '
        Me.C1cmdAdd.Name = "C1cmdAdd"
        Me.C1cmdAdd.Shortcut = System.Windows.Forms.Shortcut.ShiftIns
        '
        'C1cmdDel
        '
        Me.C1cmdDel.Name = "C1cmdDel"
        Me.C1cmdDel.Shortcut = System.Windows.Forms.Shortcut.ShiftDel
        '
        'C1cmdCpy
        '
        Me.C1cmdCpy.Name = "C1cmdCpy"
        Me.C1cmdCpy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        '
        'C1CmdCut
        '
        Me.C1CmdCut.Name = "C1CmdCut"
        Me.C1CmdCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        '
        'C1CmdPst
        '
        Me.C1CmdPst.Name = "C1CmdPst"
        Me.C1CmdPst.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        '
        'C1cmdFind
        '
        Me.C1cmdFind.Name = "C1cmdFind"
        Me.C1cmdFind.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        '
        'C1cmdReplace
        '
        Me.C1cmdReplace.Name = "C1cmdReplace"
        Me.C1cmdReplace.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        '
        'C1cmnRight
        '
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmnAdd)
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmnDel)
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmn_split1)
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmnCpy)
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmnCut)
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmnPst)
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmn_split2)
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmnFind)
        Me.C1cmnRight.CommandLinks.Add(Me.C1cmnReplace)
        Me.C1cmnRight.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.C1cmnRight.Name = "C1cmnRight"
        '
        'C1cmnAdd
        '
        Me.C1cmnAdd.Command = Me.C1cmdAdd
        Me.C1cmnAdd.Text = "添加（&I）"
        '
        'C1cmnDel
        '
        Me.C1cmnDel.Command = Me.C1cmdDel
        Me.C1cmnDel.Text = "删除（&D）"
        '
        'C1cmn_split1
        '
        Me.C1cmn_split1.Text = "-----------------------------"
        '
        'C1cmnCpy
        '
        Me.C1cmnCpy.Command = Me.C1cmdCpy
        Me.C1cmnCpy.Text = "复制（&C）"
        Me.C1cmnCpy.ToolTipText = "复制"
        '
        'C1cmnCut
        '
        Me.C1cmnCut.Command = Me.C1CmdCut
        Me.C1cmnCut.Text = "剪切（&X）"
        Me.C1cmnCut.ToolTipText = "剪切"
        '
        'C1cmnPst
        '
        Me.C1cmnPst.Command = Me.C1CmdPst
        Me.C1cmnPst.Text = "粘贴（&P）"
        Me.C1cmnPst.ToolTipText = "粘贴"
        '
        'C1cmn_split2
        '
        Me.C1cmn_split2.Text = "---------------------------"
        '
        'C1cmnFind
        '
        Me.C1cmnFind.Command = Me.C1cmdFind
        Me.C1cmnFind.Text = "查找（&F）"
        Me.C1cmnFind.ToolTipText = "查找"
        '
        'C1cmnReplace
        '
        Me.C1cmnReplace.Command = Me.C1cmdReplace
        Me.C1cmnReplace.Text = "替换（&R）"
        Me.C1cmnReplace.ToolTipText = "替换"
        '
        'tbbDelete
        '
        Me.tbbDelete.Image = CType(resources.GetObject("tbbDelete.Image"), System.Drawing.Image)
        Me.tbbDelete.Name = "tbbDelete"
        Me.tbbDelete.Text = "删除"
        '
        'tbbSave
        '
        Me.tbbSave.Image = CType(resources.GetObject("tbbSave.Image"), System.Drawing.Image)
        Me.tbbSave.Name = "tbbSave"
        Me.tbbSave.Text = "保存"
        '
        'tbbFind
        '
        Me.tbbFind.Image = CType(resources.GetObject("tbbFind.Image"), System.Drawing.Image)
        Me.tbbFind.Name = "tbbFind"
        Me.tbbFind.Text = "查询"
        '
        'tbbReplace
        '
        Me.tbbReplace.Image = CType(resources.GetObject("tbbReplace.Image"), System.Drawing.Image)
        Me.tbbReplace.Name = "tbbReplace"
        Me.tbbReplace.Text = "替换"
        '
        'tbAdd
        '
        Me.tbAdd.Image = CType(resources.GetObject("tbAdd.Image"), System.Drawing.Image)
        Me.tbAdd.Name = "tbAdd"
        Me.tbAdd.Text = "添加"
        '
        'tbbEdit
        '
        Me.tbbEdit.Image = CType(resources.GetObject("tbbEdit.Image"), System.Drawing.Image)
        Me.tbbEdit.Name = "tbbEdit"
        '
        'tbbAdd
        '
        Me.tbbAdd.Text = "New Command"
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.BackColor = System.Drawing.SystemColors.Control
        Me.C1ToolBar1.CommandHolder = Nothing
        Me.C1ToolBar1.CommandLinks.Add(Me.tbbAdd)
        Me.C1ToolBar1.Horizontal = False
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ToolBar)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(794, 48)
        Me.Panel1.TabIndex = 8
        '
        'ToolBar
        '
        Me.ToolBar.AutoSize = False
        Me.ToolBar.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.ToolBar.ButtonLayoutHorz = CType(2, C1.Win.C1Command.ButtonLayoutEnum)
        Me.ToolBar.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.ToolBar.CommandHolder = Me.C1CommandHolder1
        Me.ToolBar.CommandLinks.Add(Me.C1CommandLink2)
        Me.ToolBar.CommandLinks.Add(Me.C1CommandLink3)
        Me.ToolBar.CommandLinks.Add(Me.C1CommandLink4)
        Me.ToolBar.CommandLinks.Add(Me.C1CommandLink5)
        Me.ToolBar.CommandLinks.Add(Me.C1CommandLink6)
        Me.ToolBar.CommandLinks.Add(Me.C1CommandLink7)
        Me.ToolBar.CommandLinks.Add(Me.C1CommandLink8)
        Me.ToolBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Movable = False
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(794, 47)
        Me.ToolBar.Text = "C1ToolBar2"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.ButtonLook = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1CommandLink2.Command = Me.tbAdd
        Me.C1CommandLink2.Text = "添加"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.tbbDelete
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.tbbSave
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.tbbFind
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.tbbReplace
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.tbbEdit
        Me.C1CommandLink7.Text = "编辑"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.C1FlexGrid1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 48)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(794, 527)
        Me.Panel2.TabIndex = 9
        '
        'C1FlexGrid1
        '
        Me.C1FlexGrid1.BackColor = System.Drawing.SystemColors.Window
        Me.C1FlexGrid1.ColumnInfo = "16,0,0,0,0,75,Columns:0{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "1{TextAlign:CenterCenter;TextAlignFixed:CenterCenter;ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "2{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "3{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "4{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "5{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "6{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "7{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "8{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "9{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "10{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "11{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "12{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "13{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "14{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9) & _
        "15{ImageAlign:CenterCenter;ImageAlignFixed:CenterCenter;}" & Chr(9)
        Me.C1FlexGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1FlexGrid1.ExtendLastCol = True
        Me.C1FlexGrid1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C1FlexGrid1.Location = New System.Drawing.Point(0, 0)
        Me.C1FlexGrid1.Name = "C1FlexGrid1"
        Me.C1FlexGrid1.Rows.Count = 1
        Me.C1FlexGrid1.Size = New System.Drawing.Size(794, 527)
        Me.C1FlexGrid1.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;ImageAlign:CenterCenter;}" & Chr(9) & _
        "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Chr(9) & _
        "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Chr(9) & _
        "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Chr(9) & _
        "Frozen{BackColor:Beige;}" & Chr(9) & _
        "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Chr(9) & _
        "GrandTotal{BackColor:Black;ForeColor:White;}" & Chr(9) & _
        "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & _
        "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & _
        "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & _
        "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & _
        "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & _
        "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9))
        Me.C1FlexGrid1.TabIndex = 9
        '
        'tbbReLoad
        '
        Me.tbbReLoad.Image = CType(resources.GetObject("tbbReLoad.Image"), System.Drawing.Image)
        Me.tbbReLoad.Name = "tbbReLoad"
        Me.tbbReLoad.Text = "重置"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.tbbReLoad
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.ClientSize = New System.Drawing.Size(794, 575)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "价格查询系统"
        Me.TransparencyKey = System.Drawing.Color.DodgerBlue
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.C1FlexGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
