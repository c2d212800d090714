<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTrial_Market
    Inherits FrmMdiChild

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlSJ_Data As System.Windows.Forms.Panel
    Friend WithEvents pnlSJ_Setting As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents gbxSJ_SpeciesSet As System.Windows.Forms.GroupBox
    Friend WithEvents cfgSJ_SpeciesList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gbxSJ_ObjectsSet As System.Windows.Forms.GroupBox
    Friend WithEvents cfgSJ_ObjectsList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlSJ_SettingToolBar As System.Windows.Forms.Panel
    Friend WithEvents ubnAddGuide As UserButton
    Friend WithEvents txtSJ_EvaCount As System.Windows.Forms.TextBox
    Friend WithEvents txtSJ_PrjName As System.Windows.Forms.TextBox
    Friend WithEvents lblSJ_PrjName As System.Windows.Forms.Label
    Friend WithEvents lblSJ_Name As System.Windows.Forms.Label
    Friend WithEvents lblSJ_EvaCount As System.Windows.Forms.Label
    Friend WithEvents txtSJ_EvaTotPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtSJ_EvaUnitPrice As System.Windows.Forms.TextBox
    Friend WithEvents lblSJ_EvaUnitPrice As System.Windows.Forms.Label
    Friend WithEvents lblSJ_EvaTotPrice As System.Windows.Forms.Label
    Friend WithEvents ubnShowCalcData As UserButton
    Friend WithEvents gbxSJ_CalcInf As System.Windows.Forms.GroupBox
    Friend WithEvents cbxSJ_ObjName As System.Windows.Forms.ComboBox
    Friend WithEvents ubnDelObj As UserButton
    Friend WithEvents ubnElementsSet As UserButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cfgSJ_CalcData As C1.Win.C1FlexGrid.C1FlexGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTrial_Market))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlSJ_Data = New System.Windows.Forms.Panel
        Me.cfgSJ_CalcData = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.gbxSJ_CalcInf = New System.Windows.Forms.GroupBox
        Me.lblSJ_EvaTotPrice = New System.Windows.Forms.Label
        Me.lblSJ_EvaCount = New System.Windows.Forms.Label
        Me.lblSJ_Name = New System.Windows.Forms.Label
        Me.txtSJ_EvaTotPrice = New System.Windows.Forms.TextBox
        Me.txtSJ_EvaCount = New System.Windows.Forms.TextBox
        Me.txtSJ_EvaUnitPrice = New System.Windows.Forms.TextBox
        Me.txtSJ_PrjName = New System.Windows.Forms.TextBox
        Me.lblSJ_EvaUnitPrice = New System.Windows.Forms.Label
        Me.lblSJ_PrjName = New System.Windows.Forms.Label
        Me.cbxSJ_ObjName = New System.Windows.Forms.ComboBox
        Me.pnlSJ_Setting = New System.Windows.Forms.Panel
        Me.gbxSJ_ObjectsSet = New System.Windows.Forms.GroupBox
        Me.cfgSJ_ObjectsList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.gbxSJ_SpeciesSet = New System.Windows.Forms.GroupBox
        Me.cfgSJ_SpeciesList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnlSJ_SettingToolBar = New System.Windows.Forms.Panel
        Me.ubnElementsSet = New UserButton
        Me.ubnDelObj = New UserButton
        Me.ubnShowCalcData = New UserButton
        Me.ubnAddGuide = New UserButton
        Me.pnlSJ_Data.SuspendLayout()
        CType(Me.cfgSJ_CalcData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxSJ_CalcInf.SuspendLayout()
        Me.pnlSJ_Setting.SuspendLayout()
        Me.gbxSJ_ObjectsSet.SuspendLayout()
        CType(Me.cfgSJ_ObjectsList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxSJ_SpeciesSet.SuspendLayout()
        CType(Me.cfgSJ_SpeciesList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSJ_SettingToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(660, 20)
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(660, 20)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(660, 1)
        Me.Panel1.TabIndex = 7
        '
        'pnlSJ_Data
        '
        Me.pnlSJ_Data.Controls.Add(Me.cfgSJ_CalcData)
        Me.pnlSJ_Data.Controls.Add(Me.Label1)
        Me.pnlSJ_Data.Controls.Add(Me.gbxSJ_CalcInf)
        Me.pnlSJ_Data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSJ_Data.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.pnlSJ_Data.Location = New System.Drawing.Point(0, 41)
        Me.pnlSJ_Data.Name = "pnlSJ_Data"
        Me.pnlSJ_Data.Size = New System.Drawing.Size(660, 418)
        Me.pnlSJ_Data.TabIndex = 8
        '
        'cfgSJ_CalcData
        '
        Me.cfgSJ_CalcData.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgSJ_CalcData.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgSJ_CalcData.BackColor = System.Drawing.SystemColors.Window
        Me.cfgSJ_CalcData.ColumnInfo = "1,1,0,0,0,75,Columns:"
        Me.cfgSJ_CalcData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSJ_CalcData.Enabled = False
        Me.cfgSJ_CalcData.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgSJ_CalcData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgSJ_CalcData.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
        Me.cfgSJ_CalcData.Location = New System.Drawing.Point(0, 0)
        Me.cfgSJ_CalcData.Name = "cfgSJ_CalcData"
        Me.cfgSJ_CalcData.Rows.Count = 1
        Me.cfgSJ_CalcData.Size = New System.Drawing.Size(660, 324)
        Me.cfgSJ_CalcData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & vbTab & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & vbTab & "Highlight{BackColor:Info;Display:Stack;}" & vbTab & "Focus{BackColor:Info;}" & vbTab & "Editor{ForeColor:RoyalBlue;}" & vbTab & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & "Frozen{BackColor:Beige;}" & vbTab & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab & "GrandTotal{BackColor:Black;ForeColor:White;}" & vbTab & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab)
        Me.cfgSJ_CalcData.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.Location = New System.Drawing.Point(0, 324)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(660, 6)
        Me.Label1.TabIndex = 10
        '
        'gbxSJ_CalcInf
        '
        Me.gbxSJ_CalcInf.Controls.Add(Me.lblSJ_EvaTotPrice)
        Me.gbxSJ_CalcInf.Controls.Add(Me.lblSJ_EvaCount)
        Me.gbxSJ_CalcInf.Controls.Add(Me.lblSJ_Name)
        Me.gbxSJ_CalcInf.Controls.Add(Me.txtSJ_EvaTotPrice)
        Me.gbxSJ_CalcInf.Controls.Add(Me.txtSJ_EvaCount)
        Me.gbxSJ_CalcInf.Controls.Add(Me.txtSJ_EvaUnitPrice)
        Me.gbxSJ_CalcInf.Controls.Add(Me.txtSJ_PrjName)
        Me.gbxSJ_CalcInf.Controls.Add(Me.lblSJ_EvaUnitPrice)
        Me.gbxSJ_CalcInf.Controls.Add(Me.lblSJ_PrjName)
        Me.gbxSJ_CalcInf.Controls.Add(Me.cbxSJ_ObjName)
        Me.gbxSJ_CalcInf.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbxSJ_CalcInf.Location = New System.Drawing.Point(0, 330)
        Me.gbxSJ_CalcInf.Name = "gbxSJ_CalcInf"
        Me.gbxSJ_CalcInf.Size = New System.Drawing.Size(660, 88)
        Me.gbxSJ_CalcInf.TabIndex = 9
        Me.gbxSJ_CalcInf.TabStop = False
        Me.gbxSJ_CalcInf.Text = "评估预测计算(金额单位:" & basGlobalVar.G_RegInfo.strMoneyType & ")"
        '
        'lblSJ_EvaTotPrice
        '
        Me.lblSJ_EvaTotPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSJ_EvaTotPrice.AutoSize = True
        Me.lblSJ_EvaTotPrice.Location = New System.Drawing.Point(442, 56)
        Me.lblSJ_EvaTotPrice.Name = "lblSJ_EvaTotPrice"
        Me.lblSJ_EvaTotPrice.Size = New System.Drawing.Size(54, 17)
        Me.lblSJ_EvaTotPrice.TabIndex = 9
        Me.lblSJ_EvaTotPrice.Text = "评估价值"
        Me.lblSJ_EvaTotPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSJ_EvaCount
        '
        Me.lblSJ_EvaCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSJ_EvaCount.AutoSize = True
        Me.lblSJ_EvaCount.Location = New System.Drawing.Point(256, 56)
        Me.lblSJ_EvaCount.Name = "lblSJ_EvaCount"
        Me.lblSJ_EvaCount.Size = New System.Drawing.Size(66, 17)
        Me.lblSJ_EvaCount.TabIndex = 8
        Me.lblSJ_EvaCount.Text = "数量或面积"
        Me.lblSJ_EvaCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSJ_Name
        '
        Me.lblSJ_Name.AutoSize = True
        Me.lblSJ_Name.Location = New System.Drawing.Point(256, 24)
        Me.lblSJ_Name.Name = "lblSJ_Name"
        Me.lblSJ_Name.Size = New System.Drawing.Size(79, 17)
        Me.lblSJ_Name.TabIndex = 7
        Me.lblSJ_Name.Text = "评估对象名称"
        Me.lblSJ_Name.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSJ_EvaTotPrice
        '
        Me.txtSJ_EvaTotPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSJ_EvaTotPrice.Location = New System.Drawing.Point(507, 52)
        Me.txtSJ_EvaTotPrice.Name = "txtSJ_EvaTotPrice"
        Me.txtSJ_EvaTotPrice.ReadOnly = True
        Me.txtSJ_EvaTotPrice.Size = New System.Drawing.Size(132, 21)
        Me.txtSJ_EvaTotPrice.TabIndex = 6
        Me.txtSJ_EvaTotPrice.Text = ""
        Me.txtSJ_EvaTotPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSJ_EvaCount
        '
        Me.txtSJ_EvaCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSJ_EvaCount.Location = New System.Drawing.Point(352, 52)
        Me.txtSJ_EvaCount.MaxLength = 7
        Me.txtSJ_EvaCount.Name = "txtSJ_EvaCount"
        Me.txtSJ_EvaCount.ReadOnly = True
        Me.txtSJ_EvaCount.Size = New System.Drawing.Size(61, 21)
        Me.txtSJ_EvaCount.TabIndex = 5
        Me.txtSJ_EvaCount.Text = ""
        Me.txtSJ_EvaCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSJ_EvaUnitPrice
        '
        Me.txtSJ_EvaUnitPrice.Location = New System.Drawing.Point(105, 52)
        Me.txtSJ_EvaUnitPrice.Name = "txtSJ_EvaUnitPrice"
        Me.txtSJ_EvaUnitPrice.ReadOnly = True
        Me.txtSJ_EvaUnitPrice.Size = New System.Drawing.Size(132, 21)
        Me.txtSJ_EvaUnitPrice.TabIndex = 4
        Me.txtSJ_EvaUnitPrice.Text = ""
        Me.txtSJ_EvaUnitPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSJ_PrjName
        '
        Me.txtSJ_PrjName.Location = New System.Drawing.Point(105, 20)
        Me.txtSJ_PrjName.Name = "txtSJ_PrjName"
        Me.txtSJ_PrjName.ReadOnly = True
        Me.txtSJ_PrjName.Size = New System.Drawing.Size(132, 21)
        Me.txtSJ_PrjName.TabIndex = 3
        Me.txtSJ_PrjName.Text = ""
        '
        'lblSJ_EvaUnitPrice
        '
        Me.lblSJ_EvaUnitPrice.AutoSize = True
        Me.lblSJ_EvaUnitPrice.Location = New System.Drawing.Point(32, 56)
        Me.lblSJ_EvaUnitPrice.Name = "lblSJ_EvaUnitPrice"
        Me.lblSJ_EvaUnitPrice.Size = New System.Drawing.Size(54, 17)
        Me.lblSJ_EvaUnitPrice.TabIndex = 2
        Me.lblSJ_EvaUnitPrice.Text = "评估单价"
        Me.lblSJ_EvaUnitPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSJ_PrjName
        '
        Me.lblSJ_PrjName.AutoSize = True
        Me.lblSJ_PrjName.Location = New System.Drawing.Point(32, 24)
        Me.lblSJ_PrjName.Name = "lblSJ_PrjName"
        Me.lblSJ_PrjName.Size = New System.Drawing.Size(54, 17)
        Me.lblSJ_PrjName.TabIndex = 1
        Me.lblSJ_PrjName.Text = "项目名称"
        Me.lblSJ_PrjName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxSJ_ObjName
        '
        Me.cbxSJ_ObjName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSJ_ObjName.Location = New System.Drawing.Point(352, 21)
        Me.cbxSJ_ObjName.Name = "cbxSJ_ObjName"
        Me.cbxSJ_ObjName.Size = New System.Drawing.Size(100, 20)
        Me.cbxSJ_ObjName.TabIndex = 0
        '
        'pnlSJ_Setting
        '
        Me.pnlSJ_Setting.Controls.Add(Me.gbxSJ_ObjectsSet)
        Me.pnlSJ_Setting.Controls.Add(Me.Splitter1)
        Me.pnlSJ_Setting.Controls.Add(Me.gbxSJ_SpeciesSet)
        Me.pnlSJ_Setting.Controls.Add(Me.pnlSJ_SettingToolBar)
        Me.pnlSJ_Setting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSJ_Setting.Location = New System.Drawing.Point(0, 41)
        Me.pnlSJ_Setting.Name = "pnlSJ_Setting"
        Me.pnlSJ_Setting.Size = New System.Drawing.Size(660, 418)
        Me.pnlSJ_Setting.TabIndex = 9
        '
        'gbxSJ_ObjectsSet
        '
        Me.gbxSJ_ObjectsSet.Controls.Add(Me.cfgSJ_ObjectsList)
        Me.gbxSJ_ObjectsSet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxSJ_ObjectsSet.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gbxSJ_ObjectsSet.Location = New System.Drawing.Point(117, 0)
        Me.gbxSJ_ObjectsSet.Name = "gbxSJ_ObjectsSet"
        Me.gbxSJ_ObjectsSet.Size = New System.Drawing.Size(543, 418)
        Me.gbxSJ_ObjectsSet.TabIndex = 15
        Me.gbxSJ_ObjectsSet.TabStop = False
        Me.gbxSJ_ObjectsSet.Text = "评估对象列表"
        '
        'cfgSJ_ObjectsList
        '
        Me.cfgSJ_ObjectsList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgSJ_ObjectsList.AllowEditing = False
        Me.cfgSJ_ObjectsList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgSJ_ObjectsList.BackColor = System.Drawing.SystemColors.Window
        Me.cfgSJ_ObjectsList.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.cfgSJ_ObjectsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSJ_ObjectsList.ForeColor = System.Drawing.Color.Black
        Me.cfgSJ_ObjectsList.Location = New System.Drawing.Point(3, 17)
        Me.cfgSJ_ObjectsList.Name = "cfgSJ_ObjectsList"
        Me.cfgSJ_ObjectsList.Size = New System.Drawing.Size(537, 398)
        Me.cfgSJ_ObjectsList.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;ForeColor:Black;}" & vbTab & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & vbTab & "Highlight{BackColor:Info;ForeColor:WindowText;}" & vbTab & "Focus{BackColor:Info;ForeColor:WindowText;}" & vbTab & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & "Frozen{BackColor:Beige;}" & vbTab & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab & "GrandTotal{BackColor:Black;ForeColor:White;}" & vbTab & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab)
        Me.cfgSJ_ObjectsList.TabIndex = 8
        '
        'Splitter1
        '
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(112, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 418)
        Me.Splitter1.TabIndex = 13
        Me.Splitter1.TabStop = False
        '
        'gbxSJ_SpeciesSet
        '
        Me.gbxSJ_SpeciesSet.Controls.Add(Me.cfgSJ_SpeciesList)
        Me.gbxSJ_SpeciesSet.Dock = System.Windows.Forms.DockStyle.Left
        Me.gbxSJ_SpeciesSet.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gbxSJ_SpeciesSet.Location = New System.Drawing.Point(0, 0)
        Me.gbxSJ_SpeciesSet.Name = "gbxSJ_SpeciesSet"
        Me.gbxSJ_SpeciesSet.Size = New System.Drawing.Size(112, 418)
        Me.gbxSJ_SpeciesSet.TabIndex = 12
        Me.gbxSJ_SpeciesSet.TabStop = False
        Me.gbxSJ_SpeciesSet.Text = "特性种类"
        '
        'cfgSJ_SpeciesList
        '
        Me.cfgSJ_SpeciesList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgSJ_SpeciesList.AllowEditing = False
        Me.cfgSJ_SpeciesList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.cfgSJ_SpeciesList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgSJ_SpeciesList.BackColor = System.Drawing.SystemColors.Window
        Me.cfgSJ_SpeciesList.ColumnInfo = "1,0,0,0,0,75,Columns:"
        Me.cfgSJ_SpeciesList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSJ_SpeciesList.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgSJ_SpeciesList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgSJ_SpeciesList.Location = New System.Drawing.Point(3, 17)
        Me.cfgSJ_SpeciesList.Name = "cfgSJ_SpeciesList"
        Me.cfgSJ_SpeciesList.Rows.Fixed = 0
        Me.cfgSJ_SpeciesList.Size = New System.Drawing.Size(106, 398)
        Me.cfgSJ_SpeciesList.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & vbTab & "Fixed{BackColor:LightGoldenrodYellow;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & vbTab & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & "Focus{BackColor:Info;ForeColor:HotTrack;}" & vbTab & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & "Frozen{BackColor:Beige;}" & vbTab & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab & "GrandTotal{BackColor:Black;ForeColor:White;}" & vbTab & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab)
        Me.cfgSJ_SpeciesList.TabIndex = 6
        '
        'pnlSJ_SettingToolBar
        '
        Me.pnlSJ_SettingToolBar.BackColor = System.Drawing.Color.LightSkyBlue
        Me.pnlSJ_SettingToolBar.Controls.Add(Me.ubnElementsSet)
        Me.pnlSJ_SettingToolBar.Controls.Add(Me.ubnDelObj)
        Me.pnlSJ_SettingToolBar.Controls.Add(Me.ubnShowCalcData)
        Me.pnlSJ_SettingToolBar.Controls.Add(Me.ubnAddGuide)
        Me.pnlSJ_SettingToolBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSJ_SettingToolBar.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.pnlSJ_SettingToolBar.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlSJ_SettingToolBar.Location = New System.Drawing.Point(0, 0)
        Me.pnlSJ_SettingToolBar.Name = "pnlSJ_SettingToolBar"
        Me.pnlSJ_SettingToolBar.Size = New System.Drawing.Size(660, 0)
        Me.pnlSJ_SettingToolBar.TabIndex = 11
        '
        'ubnElementsSet
        '
        Me.ubnElementsSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ubnElementsSet.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ubnElementsSet.Image = Nothing
        Me.ubnElementsSet.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ubnElementsSet.LabelText = "因素设定"
        Me.ubnElementsSet.Location = New System.Drawing.Point(580, 1)
        Me.ubnElementsSet.Name = "ubnElementsSet"
        Me.ubnElementsSet.Size = New System.Drawing.Size(65, 20)
        Me.ubnElementsSet.TabIndex = 3
        '
        'ubnDelObj
        '
        Me.ubnDelObj.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ubnDelObj.Image = Nothing
        Me.ubnDelObj.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ubnDelObj.LabelText = "删除评估对象"
        Me.ubnDelObj.Location = New System.Drawing.Point(220, 1)
        Me.ubnDelObj.Name = "ubnDelObj"
        Me.ubnDelObj.Size = New System.Drawing.Size(85, 20)
        Me.ubnDelObj.TabIndex = 2
        '
        'ubnShowCalcData
        '
        Me.ubnShowCalcData.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ubnShowCalcData.Image = Nothing
        Me.ubnShowCalcData.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ubnShowCalcData.LabelText = "显示计算表"
        Me.ubnShowCalcData.Location = New System.Drawing.Point(132, 1)
        Me.ubnShowCalcData.Name = "ubnShowCalcData"
        Me.ubnShowCalcData.Size = New System.Drawing.Size(77, 20)
        Me.ubnShowCalcData.TabIndex = 1
        '
        'ubnAddGuide
        '
        Me.ubnAddGuide.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ubnAddGuide.Image = Nothing
        Me.ubnAddGuide.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ubnAddGuide.LabelText = "添加评估对象向导"
        Me.ubnAddGuide.Location = New System.Drawing.Point(12, 1)
        Me.ubnAddGuide.Name = "ubnAddGuide"
        Me.ubnAddGuide.Size = New System.Drawing.Size(112, 20)
        Me.ubnAddGuide.TabIndex = 0
        '
        'frmTrial_Market
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(660, 459)
        Me.Controls.Add(Me.pnlSJ_Setting)
        Me.Controls.Add(Me.pnlSJ_Data)
        Me.Controls.Add(Me.Panel1)
        Me.HeadName = "市价法试算"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTrial_Market"
        Me.Text = "市价法评估计算"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.pnlSJ_Data, 0)
        Me.Controls.SetChildIndex(Me.pnlSJ_Setting, 0)
        Me.pnlSJ_Data.ResumeLayout(False)
        CType(Me.cfgSJ_CalcData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxSJ_CalcInf.ResumeLayout(False)
        Me.pnlSJ_Setting.ResumeLayout(False)
        Me.gbxSJ_ObjectsSet.ResumeLayout(False)
        CType(Me.cfgSJ_ObjectsList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxSJ_SpeciesSet.ResumeLayout(False)
        CType(Me.cfgSJ_SpeciesList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSJ_SettingToolBar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
