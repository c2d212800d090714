Partial Class frmReceiptsEdit
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "
    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    '
    'Windows 窗体设计器所必需
    '
    Private components As System.ComponentModel.IContainer
    '注意:
    '以下过程为 Windows 窗体设计器所必需
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents cfgTableName As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cfgStruct As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1EditMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents cmdInsertRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDelRow As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAddRow As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDeleteRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1EditMenu2 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandMenu1 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandMenu2 As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command2 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command3 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command4 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command5 As C1.Win.C1Command.C1Command
    Friend WithEvents C1cmdDelData As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUndo As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdRowInf As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdFormular As C1.Win.C1Command.C1Command
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReceiptsEdit))
        Me.cfgTableName = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cfgStruct = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.C1EditMenu = New C1.Win.C1Command.C1ContextMenu()
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdInsertRow = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDelRow = New C1.Win.C1Command.C1Command()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.cmdAddRow = New C1.Win.C1Command.C1Command()
        Me.cmdDeleteRow = New C1.Win.C1Command.C1Command()
        Me.C1EditMenu2 = New C1.Win.C1Command.C1ContextMenu()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandMenu1 = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandMenu2 = New C1.Win.C1Command.C1CommandMenu()
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink()
        Me.C1cmdSave = New C1.Win.C1Command.C1Command()
        Me.C1Command1 = New C1.Win.C1Command.C1Command()
        Me.C1Command2 = New C1.Win.C1Command.C1Command()
        Me.C1Command3 = New C1.Win.C1Command.C1Command()
        Me.C1Command4 = New C1.Win.C1Command.C1Command()
        Me.C1Command5 = New C1.Win.C1Command.C1Command()
        Me.C1cmdDelData = New C1.Win.C1Command.C1Command()
        Me.cmdUndo = New C1.Win.C1Command.C1Command()
        Me.C1cmdRowInf = New C1.Win.C1Command.C1Command()
        Me.C1cmdFormular = New C1.Win.C1Command.C1Command()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink()
        CType(Me.cfgTableName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgStruct, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cfgTableName
        '
        Me.cfgTableName.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgTableName.BackColor = System.Drawing.SystemColors.Window
        Me.cfgTableName.ColumnInfo = "5,1,0,0,0,75,Columns:0{Width:0;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width" & _
        ":35;Name:""序号"";}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.cfgTableName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgTableName.Location = New System.Drawing.Point(10, 59)
        Me.cfgTableName.Name = "cfgTableName"
        Me.cfgTableName.Size = New System.Drawing.Size(294, 365)
        Me.cfgTableName.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;For" & _
        "eColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focus{Back" & _
        "Color:Info;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea" & _
        "{BackColor:ActiveCaptionText;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal" & _
        "0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:" & _
        "ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlD" & _
        "arkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.cfgTableName.TabIndex = 0
        '
        'cfgStruct
        '
        Me.cfgStruct.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgStruct.BackColor = System.Drawing.SystemColors.Window
        Me.cfgStruct.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.cfgStruct.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgStruct.Location = New System.Drawing.Point(312, 59)
        Me.cfgStruct.Name = "cfgStruct"
        Me.cfgStruct.Size = New System.Drawing.Size(472, 365)
        Me.cfgStruct.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;For" & _
        "eColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackCo" & _
        "lor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:ControlLightLight;Bord" & _
        "er:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;" & _
        "ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeCo" & _
        "lor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{" & _
        "BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.cfgStruct.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("宋体", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(10, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 25)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "表视图"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("宋体", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(312, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 25)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "表结构视图"
        '
        'C1EditMenu
        '
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink4)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink2)
        Me.C1EditMenu.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.C1EditMenu.Name = "C1EditMenu"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdInsertRow
        '
        'cmdInsertRow
        '
        Me.cmdInsertRow.Icon = CType(resources.GetObject("cmdInsertRow.Icon"), System.Drawing.Icon)
        Me.cmdInsertRow.Name = "cmdInsertRow"
        Me.cmdInsertRow.Text = "插入表"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdDelRow
        Me.C1CommandLink2.Text = "删除表"
        '
        'cmdDelRow
        '
        Me.cmdDelRow.Icon = CType(resources.GetObject("cmdDelRow.Icon"), System.Drawing.Icon)
        Me.cmdDelRow.Name = "cmdDelRow"
        Me.cmdDelRow.Text = "删除表"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1EditMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInsertRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteRow)
        Me.C1CommandHolder1.Commands.Add(Me.C1EditMenu2)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandMenu2)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command2)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command3)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command4)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command5)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdDelData)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUndo)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdRowInf)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdFormular)
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdAddRow
        '
        Me.cmdAddRow.Icon = CType(resources.GetObject("cmdAddRow.Icon"), System.Drawing.Icon)
        Me.cmdAddRow.Name = "cmdAddRow"
        Me.cmdAddRow.Text = "插入行"
        '
        'cmdDeleteRow
        '
        Me.cmdDeleteRow.Icon = CType(resources.GetObject("cmdDeleteRow.Icon"), System.Drawing.Icon)
        Me.cmdDeleteRow.Name = "cmdDeleteRow"
        Me.cmdDeleteRow.Text = "删除行"
        '
        'C1EditMenu2
        '
        Me.C1EditMenu2.CommandLinks.Add(Me.C1CommandLink1)
        Me.C1EditMenu2.CommandLinks.Add(Me.C1CommandLink3)
        Me.C1EditMenu2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.C1EditMenu2.Name = "C1EditMenu2"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdAddRow
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdDeleteRow
        '
        'C1CommandMenu1
        '
        Me.C1CommandMenu1.CommandLinks.Add(Me.C1CommandLink6)
        Me.C1CommandMenu1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.C1CommandMenu1.Name = "C1CommandMenu1"
        Me.C1CommandMenu1.Text = "文件"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Text = "New Command"
        '
        'C1CommandMenu2
        '
        Me.C1CommandMenu2.CommandLinks.Add(Me.C1CommandLink8)
        Me.C1CommandMenu2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.C1CommandMenu2.Name = "C1CommandMenu2"
        Me.C1CommandMenu2.Text = "编辑"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Text = "New Command"
        '
        'C1cmdSave
        '
        Me.C1cmdSave.Icon = CType(resources.GetObject("C1cmdSave.Icon"), System.Drawing.Icon)
        Me.C1cmdSave.Name = "C1cmdSave"
        Me.C1cmdSave.Text = "保存"
        '
        'C1Command1
        '
        Me.C1Command1.Name = "C1Command1"
        Me.C1Command1.Text = "New Command"
        '
        'C1Command2
        '
        Me.C1Command2.Name = "C1Command2"
        Me.C1Command2.Text = "New Command"
        '
        'C1Command3
        '
        Me.C1Command3.Name = "C1Command3"
        Me.C1Command3.Text = "New Command"
        '
        'C1Command4
        '
        Me.C1Command4.Name = "C1Command4"
        Me.C1Command4.Text = "New Command"
        '
        'C1Command5
        '
        Me.C1Command5.Name = "C1Command5"
        Me.C1Command5.Text = "New Command"
        '
        'C1cmdDelData
        '
        Me.C1cmdDelData.Image = CType(resources.GetObject("C1cmdDelData.Image"), System.Drawing.Image)
        Me.C1cmdDelData.Name = "C1cmdDelData"
        Me.C1cmdDelData.Text = "删除"
        '
        'cmdUndo
        '
        Me.cmdUndo.Icon = CType(resources.GetObject("cmdUndo.Icon"), System.Drawing.Icon)
        Me.cmdUndo.Name = "cmdUndo"
        Me.cmdUndo.Text = "撤销"
        '
        'C1cmdRowInf
        '
        Me.C1cmdRowInf.Icon = CType(resources.GetObject("C1cmdRowInf.Icon"), System.Drawing.Icon)
        Me.C1cmdRowInf.Name = "C1cmdRowInf"
        Me.C1cmdRowInf.Text = "行信息"
        '
        'C1cmdFormular
        '
        Me.C1cmdFormular.Icon = CType(resources.GetObject("C1cmdFormular.Icon"), System.Drawing.Icon)
        Me.C1cmdFormular.Name = "C1cmdFormular"
        Me.C1cmdFormular.Text = "公式"
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AutoSize = False
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink7)
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink9)
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink5)
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink11)
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink10)
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink12)
        Me.C1ToolBar1.CommandLinks.Add(Me.C1CommandLink13)
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(792, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.C1cmdSave
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdInsertRow
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdDelRow
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdAddRow
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdDeleteRow
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.C1cmdRowInf
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.C1cmdFormular
        '
        'frmReceiptsEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(792, 441)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.cfgStruct)
        Me.Controls.Add(Me.cfgTableName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 468)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 468)
        Me.Name = "frmReceiptsEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "收益法表结构编辑"
        CType(Me.cfgTableName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgStruct, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
