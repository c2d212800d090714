Partial Public Class FrmReceiptData
    Inherits WELSALIA.FrmMdiChild

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmReceiptData))
        Me.C1EditMenu = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowToolHead = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.C1Command1 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdUndo = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdRedo = New C1.Win.C1Command.C1Command
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1Split = New C1.Win.C1Command.C1Command
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdCopy = New C1.Win.C1Command.C1Command
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdCut = New C1.Win.C1Command.C1Command
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdPaste = New C1.Win.C1Command.C1Command
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.C1Split1 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdFind = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdReplace = New C1.Win.C1Command.C1Command
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.C1Add = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.C1AddData = New C1.Win.C1Command.C1Command
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.C1AddSubtotal = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdDelRow = New C1.Win.C1Command.C1Command
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdAddChildRow = New C1.Win.C1Command.C1Command
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.C1cmdDelChildRow = New C1.Win.C1Command.C1Command
        Me.cmdReCalcCol = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.PanelData = New System.Windows.Forms.Panel
        Me.cfgTableData = New WELSALIA.ExtFlexGrid
        Me.cfgDataTotal = New WELSALIA.ExtFlexGrid
        Me.PanelManulAdjust = New System.Windows.Forms.Panel
        Me.pnltblEI_Info = New System.Windows.Forms.Panel
        Me.txtFillPerson = New System.Windows.Forms.TextBox
        Me.lblFillPerson = New System.Windows.Forms.Label
        Me.dtpFillDate = New System.Windows.Forms.DateTimePicker
        Me.txtEvaPerson = New System.Windows.Forms.TextBox
        Me.lblFillDate = New System.Windows.Forms.Label
        Me.lblEvaPerson = New System.Windows.Forms.Label
        Me.PanelAnalysis = New System.Windows.Forms.Panel
        Me.PanelAnalysisTool = New System.Windows.Forms.Panel
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelData.SuspendLayout()
        CType(Me.cfgTableData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgDataTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnltblEI_Info.SuspendLayout()
        Me.PanelAnalysis.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        '
        'PanelTool
        '
        Me.PanelTool.BackColor = System.Drawing.Color.White
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        '
        'C1EditMenu
        '
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink13)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink11)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink2)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink3)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink4)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink5)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink6)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink7)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink8)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink9)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink10)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink12)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink14)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink1)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink16)
        Me.C1EditMenu.CommandLinks.Add(Me.C1CommandLink17)
        Me.C1EditMenu.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.C1EditMenu.Name = "C1EditMenu"
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdShowToolHead
        '
        'cmdShowToolHead
        '
        Me.cmdShowToolHead.Name = "cmdShowToolHead"
        Me.cmdShowToolHead.Text = "功能工具栏"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.C1Command1
        '
        'C1Command1
        '
        Me.C1Command1.Name = "C1Command1"
        Me.C1Command1.Text = "-"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.C1cmdUndo
        '
        'C1cmdUndo
        '
        Me.C1cmdUndo.Name = "C1cmdUndo"
        Me.C1cmdUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.C1cmdUndo.Text = UNDO_TEXT_ENABLE_TRUE
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.C1cmdRedo
        '
        'C1cmdRedo
        '
        Me.C1cmdRedo.Name = "C1cmdRedo"
        Me.C1cmdRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftZ
        Me.C1cmdRedo.Text = REDO_TEXT_ENABLE_TRUE
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.C1Split
        '
        'C1Split
        '
        Me.C1Split.Name = "C1Split"
        Me.C1Split.Text = "-"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.C1cmdCopy
        '
        'C1cmdCopy
        '
        Me.C1cmdCopy.Name = "C1cmdCopy"
        Me.C1cmdCopy.Text = "复制"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.C1cmdCut
        '
        'C1cmdCut
        '
        Me.C1cmdCut.Name = "C1cmdCut"
        Me.C1cmdCut.Text = "剪切"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.C1cmdPaste
        '
        'C1cmdPaste
        '
        Me.C1cmdPaste.Name = "C1cmdPaste"
        Me.C1cmdPaste.Text = "粘贴"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.C1Split1
        '
        'C1Split1
        '
        Me.C1Split1.Name = "C1Split1"
        Me.C1Split1.Text = "-"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.C1cmdFind
        '
        'C1cmdFind
        '
        Me.C1cmdFind.Name = "C1cmdFind"
        Me.C1cmdFind.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.C1cmdFind.Text = "查找"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.C1cmdReplace
        '
        'C1cmdReplace
        '
        Me.C1cmdReplace.Name = "C1cmdReplace"
        Me.C1cmdReplace.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.C1cmdReplace.Text = "替换"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.C1Split1
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.C1Add
        '
        'C1Add
        '
        Me.C1Add.CommandLinks.Add(Me.C1CommandLink15)
        Me.C1Add.CommandLinks.Add(Me.C1CommandLink18)
        Me.C1Add.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.C1Add.Name = "C1Add"
        Me.C1Add.Text = "添加"
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.C1AddData
        '
        'C1AddData
        '
        Me.C1AddData.Name = "C1AddData"
        Me.C1AddData.Text = "数据行"
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.C1AddSubtotal
        '
        'C1AddSubtotal
        '
        Me.C1AddSubtotal.Name = "C1AddSubtotal"
        Me.C1AddSubtotal.Text = "小计行"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.C1cmdDelRow
        '
        'C1cmdDelRow
        '
        Me.C1cmdDelRow.Name = "C1cmdDelRow"
        Me.C1cmdDelRow.Text = "删除行"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.C1cmdAddChildRow
        '
        'C1cmdAddChildRow
        '
        Me.C1cmdAddChildRow.Name = "C1cmdAddChildRow"
        Me.C1cmdAddChildRow.Text = "添加子项目"
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.C1cmdDelChildRow
        '
        'C1cmdDelChildRow
        '
        Me.C1cmdDelChildRow.Name = "C1cmdDelChildRow"
        Me.C1cmdDelChildRow.Text = "删除子项目"
        '
        'cmdReCalcCol
        '
        Me.cmdReCalcCol.Name = "cmdReCalcCol"
        Me.cmdReCalcCol.Text = "以列计算"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1EditMenu)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdUndo)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdRedo)
        Me.C1CommandHolder1.Commands.Add(Me.C1Split)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdCopy)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdCut)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdPaste)
        Me.C1CommandHolder1.Commands.Add(Me.C1Split1)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdFind)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdReplace)
        Me.C1CommandHolder1.Commands.Add(Me.C1Add)
        Me.C1CommandHolder1.Commands.Add(Me.C1AddData)
        Me.C1CommandHolder1.Commands.Add(Me.C1AddSubtotal)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdDelRow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReCalcCol)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowToolHead)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdAddChildRow)
        Me.C1CommandHolder1.Commands.Add(Me.C1cmdDelChildRow)
        Me.C1CommandHolder1.Owner = Nothing
        '
        'PanelData
        '
        Me.PanelData.Controls.Add(Me.cfgTableData)
        Me.PanelData.Controls.Add(Me.cfgDataTotal)
        Me.PanelData.Controls.Add(Me.PanelManulAdjust)
        Me.PanelData.Controls.Add(Me.pnltblEI_Info)
        Me.PanelData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelData.Location = New System.Drawing.Point(0, 40)
        Me.PanelData.Name = "PanelData"
        Me.PanelData.Size = New System.Drawing.Size(616, 325)
        Me.PanelData.TabIndex = 13
        '
        'cfgTableData
        '
        Me.cfgTableData.AllowAddNew = True
        Me.cfgTableData.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgTableData.BackColor = System.Drawing.SystemColors.Window
        Me.cfgTableData.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgTableData.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.cfgTableData.Dock = System.Windows.Forms.DockStyle.Top
        Me.cfgTableData.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgTableData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgTableData.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.cfgTableData.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.cfgTableData.Location = New System.Drawing.Point(0, 0)
        Me.cfgTableData.Name = "cfgTableData"
        Me.cfgTableData.Rows.Count = 51
        Me.cfgTableData.Size = New System.Drawing.Size(616, 248)
        Me.cfgTableData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;" & _
                "ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & _
                Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor" & _
                ":Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Gr" & _
                "andTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal" & _
                "0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:Con" & _
                "trolDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{Back" & _
                "Color:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subto" & _
                "tal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkD" & _
                "ark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:Control" & _
                "DarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.cfgTableData.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.cfgTableData.TabIndex = 26
        '
        'cfgDataTotal
        '
        Me.cfgDataTotal.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgDataTotal.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.cfgDataTotal.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgDataTotal.BackColor = System.Drawing.SystemColors.Window
        Me.cfgDataTotal.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgDataTotal.ColumnInfo = "10,1,0,0,500,75,Columns:"
        Me.cfgDataTotal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cfgDataTotal.ExtendLastCol = True
        Me.cfgDataTotal.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgDataTotal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgDataTotal.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.cfgDataTotal.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.cfgDataTotal.Location = New System.Drawing.Point(0, 245)
        Me.cfgDataTotal.Name = "cfgDataTotal"
        Me.cfgDataTotal.Rows.Count = 1
        Me.cfgDataTotal.Rows.Fixed = 0
        Me.cfgDataTotal.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.cfgDataTotal.Size = New System.Drawing.Size(616, 20)
        Me.cfgDataTotal.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;" & _
                "ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & _
                Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor" & _
                ":Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Gr" & _
                "andTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal" & _
                "0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:Con" & _
                "trolDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{Back" & _
                "Color:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subto" & _
                "tal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkD" & _
                "ark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:Control" & _
                "DarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.cfgDataTotal.TabIndex = 25
        Me.cfgDataTotal.TabStop = False
        '
        'PanelManulAdjust
        '
        Me.PanelManulAdjust.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelManulAdjust.Location = New System.Drawing.Point(0, 265)
        Me.PanelManulAdjust.Name = "PanelManulAdjust"
        Me.PanelManulAdjust.Size = New System.Drawing.Size(616, 20)
        Me.PanelManulAdjust.TabIndex = 24
        '
        'pnltblEI_Info
        '
        Me.pnltblEI_Info.Controls.Add(Me.txtFillPerson)
        Me.pnltblEI_Info.Controls.Add(Me.lblFillPerson)
        Me.pnltblEI_Info.Controls.Add(Me.dtpFillDate)
        Me.pnltblEI_Info.Controls.Add(Me.txtEvaPerson)
        Me.pnltblEI_Info.Controls.Add(Me.lblFillDate)
        Me.pnltblEI_Info.Controls.Add(Me.lblEvaPerson)
        Me.pnltblEI_Info.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnltblEI_Info.Location = New System.Drawing.Point(0, 285)
        Me.pnltblEI_Info.Name = "pnltblEI_Info"
        Me.pnltblEI_Info.Size = New System.Drawing.Size(616, 40)
        Me.pnltblEI_Info.TabIndex = 14
        '
        'txtFillPerson
        '
        Me.txtFillPerson.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtFillPerson.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFillPerson.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFillPerson.Location = New System.Drawing.Point(66, 10)
        Me.txtFillPerson.Name = "txtFillPerson"
        Me.txtFillPerson.ReadOnly = True
        Me.txtFillPerson.Size = New System.Drawing.Size(60, 18)
        Me.txtFillPerson.TabIndex = 3
        Me.txtFillPerson.Text = ""
        '
        'lblFillPerson
        '
        Me.lblFillPerson.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFillPerson.AutoSize = True
        Me.lblFillPerson.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFillPerson.Location = New System.Drawing.Point(8, 14)
        Me.lblFillPerson.Name = "lblFillPerson"
        Me.lblFillPerson.Size = New System.Drawing.Size(54, 17)
        Me.lblFillPerson.TabIndex = 0
        Me.lblFillPerson.Text = "填表人员"
        Me.lblFillPerson.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtpFillDate
        '
        Me.dtpFillDate.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.dtpFillDate.Checked = False
        Me.dtpFillDate.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.dtpFillDate.Location = New System.Drawing.Point(488, 10)
        Me.dtpFillDate.Name = "dtpFillDate"
        Me.dtpFillDate.Size = New System.Drawing.Size(115, 21)
        Me.dtpFillDate.TabIndex = 5
        Me.dtpFillDate.Value = New Date(2005, 11, 30, 0, 0, 0, 0)
        '
        'txtEvaPerson
        '
        Me.txtEvaPerson.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtEvaPerson.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEvaPerson.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtEvaPerson.Location = New System.Drawing.Point(277, 10)
        Me.txtEvaPerson.Name = "txtEvaPerson"
        Me.txtEvaPerson.ReadOnly = True
        Me.txtEvaPerson.Size = New System.Drawing.Size(60, 18)
        Me.txtEvaPerson.TabIndex = 4
        Me.txtEvaPerson.Text = ""
        '
        'lblFillDate
        '
        Me.lblFillDate.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblFillDate.AutoSize = True
        Me.lblFillDate.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFillDate.Location = New System.Drawing.Point(427, 14)
        Me.lblFillDate.Name = "lblFillDate"
        Me.lblFillDate.Size = New System.Drawing.Size(54, 17)
        Me.lblFillDate.TabIndex = 2
        Me.lblFillDate.Text = "填表日期"
        Me.lblFillDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEvaPerson
        '
        Me.lblEvaPerson.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblEvaPerson.AutoSize = True
        Me.lblEvaPerson.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblEvaPerson.Location = New System.Drawing.Point(217, 14)
        Me.lblEvaPerson.Name = "lblEvaPerson"
        Me.lblEvaPerson.Size = New System.Drawing.Size(54, 17)
        Me.lblEvaPerson.TabIndex = 1
        Me.lblEvaPerson.Text = "评估人员"
        Me.lblEvaPerson.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelAnalysis
        '
        Me.PanelAnalysis.Controls.Add(Me.PanelAnalysisTool)
        Me.PanelAnalysis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelAnalysis.Location = New System.Drawing.Point(0, 40)
        Me.PanelAnalysis.Name = "PanelAnalysis"
        Me.PanelAnalysis.Size = New System.Drawing.Size(616, 325)
        Me.PanelAnalysis.TabIndex = 14
        '
        'PanelAnalysisTool
        '
        Me.PanelAnalysisTool.BackColor = System.Drawing.Color.White
        Me.PanelAnalysisTool.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelAnalysisTool.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAnalysisTool.DockPadding.Bottom = 1
        Me.PanelAnalysisTool.DockPadding.Left = 4
        Me.PanelAnalysisTool.DockPadding.Right = 4
        Me.PanelAnalysisTool.DockPadding.Top = 1
        Me.PanelAnalysisTool.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PanelAnalysisTool.Location = New System.Drawing.Point(0, 0)
        Me.PanelAnalysisTool.Name = "PanelAnalysisTool"
        Me.PanelAnalysisTool.Size = New System.Drawing.Size(616, 26)
        Me.PanelAnalysisTool.TabIndex = 2
        '
        'FrmReceiptData
        '
        Me.AutoScale = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(616, 365)
        Me.Controls.Add(Me.PanelAnalysis)
        Me.Controls.Add(Me.PanelData)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmReceiptData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.PanelData, 0)
        Me.Controls.SetChildIndex(Me.PanelAnalysis, 0)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelData.ResumeLayout(False)
        CType(Me.cfgTableData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgDataTotal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnltblEI_Info.ResumeLayout(False)
        Me.PanelAnalysis.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
