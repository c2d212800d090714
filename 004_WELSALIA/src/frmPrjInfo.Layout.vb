Partial Public Class frmPrjInfo
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPrjInfo))
        Me.tbpPI = New System.Windows.Forms.TabPage
        Me.dtpPI_Benchmark = New System.Windows.Forms.DateTimePicker
        Me.cbxPI_EvaluateMode = New System.Windows.Forms.ComboBox
        Me.txtPI_Evaluater = New System.Windows.Forms.TextBox
        Me.txtPI_Functionary = New System.Windows.Forms.TextBox
        Me.txtPI_Client = New System.Windows.Forms.TextBox
        Me.txtPI_AssetFirm = New System.Windows.Forms.TextBox
        Me.txtPI_SubjectName = New System.Windows.Forms.TextBox
        Me.txtPI_SubjectNo = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtmoban_info = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.tbpPI_AF = New System.Windows.Forms.TabPage
        Me.txtAF_ZCZB = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.txtAF_Remark = New System.Windows.Forms.TextBox
        Me.txtAF_EvaluateScope = New System.Windows.Forms.TextBox
        Me.txtAF_EvaluatePurpose = New System.Windows.Forms.TextBox
        Me.txtAF_MainProblem = New System.Windows.Forms.TextBox
        Me.txtAF_Special = New System.Windows.Forms.TextBox
        Me.txtAF_StatusBrief = New System.Windows.Forms.TextBox
        Me.txtAF_GuildBrief = New System.Windows.Forms.TextBox
        Me.cbxAF_GuildKind = New System.Windows.Forms.ComboBox
        Me.cbxAF_FirmKind = New System.Windows.Forms.ComboBox
        Me.txtAF_WorkScope = New System.Windows.Forms.TextBox
        Me.txtAF_ContractPerson = New System.Windows.Forms.TextBox
        Me.txtAF_UpLevel = New System.Windows.Forms.TextBox
        Me.txtAF_Functionary = New System.Windows.Forms.TextBox
        Me.txtAF_Phone = New System.Windows.Forms.TextBox
        Me.txtAF_ArtificialPerson = New System.Windows.Forms.TextBox
        Me.txtAF_Address = New System.Windows.Forms.TextBox
        Me.txtAF_Name = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbcPrjInfo = New System.Windows.Forms.TabControl
        Me.tbpPI_WT = New System.Windows.Forms.TabPage
        Me.txtWT_Address = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.txtWT_ZCZB = New System.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.txtWT_Remark = New System.Windows.Forms.TextBox
        Me.txtWT_EvaluateScope = New System.Windows.Forms.TextBox
        Me.txtWT_EvaluatePurpose = New System.Windows.Forms.TextBox
        Me.txtWT_MainProblem = New System.Windows.Forms.TextBox
        Me.txtWT_Special = New System.Windows.Forms.TextBox
        Me.txtWT_StatusBrief = New System.Windows.Forms.TextBox
        Me.txtWT_GuildBrief = New System.Windows.Forms.TextBox
        Me.cbxWT_GuildKind = New System.Windows.Forms.ComboBox
        Me.cbxWT_FirmKind = New System.Windows.Forms.ComboBox
        Me.txtWT_WorkScope = New System.Windows.Forms.TextBox
        Me.txtWT_ContractPerson = New System.Windows.Forms.TextBox
        Me.txtWT_UpLevel = New System.Windows.Forms.TextBox
        Me.txtWT_Functionary = New System.Windows.Forms.TextBox
        Me.txtWT_Phone = New System.Windows.Forms.TextBox
        Me.txtWT_ArtificialPerson = New System.Windows.Forms.TextBox
        Me.txtWT_Name = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label44 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.Label49 = New System.Windows.Forms.Label
        Me.tbpPI_OTHER = New System.Windows.Forms.TabPage
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.txtAF_PGjigou = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtAF_Frdaibiao = New System.Windows.Forms.TextBox
        Me.btnDef = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.txtCionTypeW = New System.Windows.Forms.TextBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.txtCionType = New System.Windows.Forms.TextBox
        Me.tbpPI.SuspendLayout()
        Me.tbpPI_AF.SuspendLayout()
        Me.tbcPrjInfo.SuspendLayout()
        Me.tbpPI_WT.SuspendLayout()
        Me.tbpPI_OTHER.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbpPI
        '
        Me.tbpPI.BackColor = System.Drawing.SystemColors.Control
        Me.tbpPI.Controls.Add(Me.dtpPI_Benchmark)
        Me.tbpPI.Controls.Add(Me.cbxPI_EvaluateMode)
        Me.tbpPI.Controls.Add(Me.txtPI_Evaluater)
        Me.tbpPI.Controls.Add(Me.txtPI_Functionary)
        Me.tbpPI.Controls.Add(Me.txtPI_Client)
        Me.tbpPI.Controls.Add(Me.txtPI_AssetFirm)
        Me.tbpPI.Controls.Add(Me.txtPI_SubjectName)
        Me.tbpPI.Controls.Add(Me.txtPI_SubjectNo)
        Me.tbpPI.Controls.Add(Me.Label8)
        Me.tbpPI.Controls.Add(Me.Label7)
        Me.tbpPI.Controls.Add(Me.Label6)
        Me.tbpPI.Controls.Add(Me.Label5)
        Me.tbpPI.Controls.Add(Me.Label4)
        Me.tbpPI.Controls.Add(Me.Label3)
        Me.tbpPI.Controls.Add(Me.Label2)
        Me.tbpPI.Controls.Add(Me.Label1)
        Me.tbpPI.Location = New System.Drawing.Point(4, 21)
        Me.tbpPI.Name = "tbpPI"
        Me.tbpPI.Size = New System.Drawing.Size(599, 351)
        Me.tbpPI.TabIndex = 0
        Me.tbpPI.Text = "项目信息"
        '
        'dtpPI_Benchmark
        '
        Me.dtpPI_Benchmark.Enabled = False
        Me.dtpPI_Benchmark.Location = New System.Drawing.Point(168, 272)
        Me.dtpPI_Benchmark.MinDate = New Date(1890, 1, 1, 0, 0, 0, 0)
        Me.dtpPI_Benchmark.Name = "dtpPI_Benchmark"
        Me.dtpPI_Benchmark.Size = New System.Drawing.Size(112, 21)
        Me.dtpPI_Benchmark.TabIndex = 6
        Me.dtpPI_Benchmark.Value = New Date(2005, 5, 31, 0, 0, 0, 0)
        '
        'cbxPI_EvaluateMode
        '
        Me.cbxPI_EvaluateMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPI_EvaluateMode.Enabled = False
        Me.cbxPI_EvaluateMode.Items.AddRange(New Object() {"成本法", "收益法", "市价法"})
        Me.cbxPI_EvaluateMode.Location = New System.Drawing.Point(168, 312)
        Me.cbxPI_EvaluateMode.Name = "cbxPI_EvaluateMode"
        Me.cbxPI_EvaluateMode.Size = New System.Drawing.Size(112, 20)
        Me.cbxPI_EvaluateMode.TabIndex = 7
        '
        'txtPI_Evaluater
        '
        Me.txtPI_Evaluater.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_Evaluater.Enabled = False
        Me.txtPI_Evaluater.Location = New System.Drawing.Point(168, 192)
        Me.txtPI_Evaluater.Name = "txtPI_Evaluater"
        Me.txtPI_Evaluater.Size = New System.Drawing.Size(200, 21)
        Me.txtPI_Evaluater.TabIndex = 4
        Me.txtPI_Evaluater.Text = ""
        '
        'txtPI_Functionary
        '
        Me.txtPI_Functionary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_Functionary.Enabled = False
        Me.txtPI_Functionary.Location = New System.Drawing.Point(168, 152)
        Me.txtPI_Functionary.Name = "txtPI_Functionary"
        Me.txtPI_Functionary.Size = New System.Drawing.Size(200, 21)
        Me.txtPI_Functionary.TabIndex = 3
        Me.txtPI_Functionary.Text = ""
        '
        'txtPI_Client
        '
        Me.txtPI_Client.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_Client.Enabled = False
        Me.txtPI_Client.Location = New System.Drawing.Point(168, 232)
        Me.txtPI_Client.Name = "txtPI_Client"
        Me.txtPI_Client.Size = New System.Drawing.Size(296, 21)
        Me.txtPI_Client.TabIndex = 5
        Me.txtPI_Client.Text = ""
        '
        'txtPI_AssetFirm
        '
        Me.txtPI_AssetFirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_AssetFirm.Enabled = False
        Me.txtPI_AssetFirm.Location = New System.Drawing.Point(168, 112)
        Me.txtPI_AssetFirm.Name = "txtPI_AssetFirm"
        Me.txtPI_AssetFirm.Size = New System.Drawing.Size(296, 21)
        Me.txtPI_AssetFirm.TabIndex = 2
        Me.txtPI_AssetFirm.Text = ""
        '
        'txtPI_SubjectName
        '
        Me.txtPI_SubjectName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_SubjectName.Enabled = False
        Me.txtPI_SubjectName.Location = New System.Drawing.Point(168, 72)
        Me.txtPI_SubjectName.Name = "txtPI_SubjectName"
        Me.txtPI_SubjectName.Size = New System.Drawing.Size(296, 21)
        Me.txtPI_SubjectName.TabIndex = 1
        Me.txtPI_SubjectName.Text = ""
        '
        'txtPI_SubjectNo
        '
        Me.txtPI_SubjectNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_SubjectNo.Location = New System.Drawing.Point(168, 28)
        Me.txtPI_SubjectNo.Name = "txtPI_SubjectNo"
        Me.txtPI_SubjectNo.Size = New System.Drawing.Size(168, 21)
        Me.txtPI_SubjectNo.TabIndex = 0
        Me.txtPI_SubjectNo.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 312)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 21)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "评估方法"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 272)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 21)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "评估基准日"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 192)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 21)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "签字注册资产评估师"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 22)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "项目负责人"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 232)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 21)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "委托方"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 21)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "资产占有单位"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 21)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "项目名称"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 21)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "项目编号"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtmoban_info
        '
        Me.txtmoban_info.AutoSize = False
        Me.txtmoban_info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtmoban_info.Location = New System.Drawing.Point(80, 400)
        Me.txtmoban_info.Name = "txtmoban_info"
        Me.txtmoban_info.ReadOnly = True
        Me.txtmoban_info.Size = New System.Drawing.Size(168, 18)
        Me.txtmoban_info.TabIndex = 16
        Me.txtmoban_info.Text = ""
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(24, 400)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(70, 21)
        Me.Label26.TabIndex = 16
        Me.Label26.Text = "模版信息"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbpPI_AF
        '
        Me.tbpPI_AF.BackColor = System.Drawing.SystemColors.Control
        Me.tbpPI_AF.Controls.Add(Me.txtAF_ZCZB)
        Me.tbpPI_AF.Controls.Add(Me.Label30)
        Me.tbpPI_AF.Controls.Add(Me.Label29)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_Remark)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_EvaluateScope)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_EvaluatePurpose)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_MainProblem)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_Special)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_StatusBrief)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_GuildBrief)
        Me.tbpPI_AF.Controls.Add(Me.cbxAF_GuildKind)
        Me.tbpPI_AF.Controls.Add(Me.cbxAF_FirmKind)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_WorkScope)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_ContractPerson)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_UpLevel)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_Functionary)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_Phone)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_ArtificialPerson)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_Address)
        Me.tbpPI_AF.Controls.Add(Me.txtAF_Name)
        Me.tbpPI_AF.Controls.Add(Me.Label25)
        Me.tbpPI_AF.Controls.Add(Me.Label24)
        Me.tbpPI_AF.Controls.Add(Me.Label23)
        Me.tbpPI_AF.Controls.Add(Me.Label22)
        Me.tbpPI_AF.Controls.Add(Me.Label21)
        Me.tbpPI_AF.Controls.Add(Me.Label20)
        Me.tbpPI_AF.Controls.Add(Me.Label19)
        Me.tbpPI_AF.Controls.Add(Me.Label18)
        Me.tbpPI_AF.Controls.Add(Me.Label17)
        Me.tbpPI_AF.Controls.Add(Me.Label16)
        Me.tbpPI_AF.Controls.Add(Me.Label15)
        Me.tbpPI_AF.Controls.Add(Me.Label14)
        Me.tbpPI_AF.Controls.Add(Me.Label13)
        Me.tbpPI_AF.Controls.Add(Me.Label12)
        Me.tbpPI_AF.Controls.Add(Me.Label11)
        Me.tbpPI_AF.Controls.Add(Me.Label10)
        Me.tbpPI_AF.Controls.Add(Me.Label9)
        Me.tbpPI_AF.Location = New System.Drawing.Point(4, 21)
        Me.tbpPI_AF.Name = "tbpPI_AF"
        Me.tbpPI_AF.Size = New System.Drawing.Size(599, 351)
        Me.tbpPI_AF.TabIndex = 1
        Me.tbpPI_AF.Text = "资产占有方基本信息"
        '
        'txtAF_ZCZB
        '
        Me.txtAF_ZCZB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_ZCZB.Location = New System.Drawing.Point(111, 296)
        Me.txtAF_ZCZB.Multiline = True
        Me.txtAF_ZCZB.Name = "txtAF_ZCZB"
        Me.txtAF_ZCZB.Size = New System.Drawing.Size(144, 21)
        Me.txtAF_ZCZB.TabIndex = 37
        Me.txtAF_ZCZB.Text = ""
        Me.txtAF_ZCZB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(264, 296)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(16, 21)
        Me.Label30.TabIndex = 19
        Me.Label30.Text = "元"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(10, 296)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(86, 21)
        Me.Label29.TabIndex = 17
        Me.Label29.Text = "注册资本"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAF_Remark
        '
        Me.txtAF_Remark.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_Remark.Enabled = False
        Me.txtAF_Remark.Location = New System.Drawing.Point(394, 288)
        Me.txtAF_Remark.Multiline = True
        Me.txtAF_Remark.Name = "txtAF_Remark"
        Me.txtAF_Remark.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAF_Remark.Size = New System.Drawing.Size(200, 48)
        Me.txtAF_Remark.TabIndex = 17
        Me.txtAF_Remark.Text = ""
        '
        'txtAF_EvaluateScope
        '
        Me.txtAF_EvaluateScope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_EvaluateScope.Enabled = False
        Me.txtAF_EvaluateScope.Location = New System.Drawing.Point(394, 196)
        Me.txtAF_EvaluateScope.Multiline = True
        Me.txtAF_EvaluateScope.Name = "txtAF_EvaluateScope"
        Me.txtAF_EvaluateScope.Size = New System.Drawing.Size(196, 21)
        Me.txtAF_EvaluateScope.TabIndex = 13
        Me.txtAF_EvaluateScope.Text = ""
        '
        'txtAF_EvaluatePurpose
        '
        Me.txtAF_EvaluatePurpose.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_EvaluatePurpose.Enabled = False
        Me.txtAF_EvaluatePurpose.Location = New System.Drawing.Point(394, 165)
        Me.txtAF_EvaluatePurpose.Multiline = True
        Me.txtAF_EvaluatePurpose.Name = "txtAF_EvaluatePurpose"
        Me.txtAF_EvaluatePurpose.Size = New System.Drawing.Size(196, 21)
        Me.txtAF_EvaluatePurpose.TabIndex = 11
        Me.txtAF_EvaluatePurpose.Text = ""
        '
        'txtAF_MainProblem
        '
        Me.txtAF_MainProblem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_MainProblem.Enabled = False
        Me.txtAF_MainProblem.Location = New System.Drawing.Point(394, 224)
        Me.txtAF_MainProblem.Multiline = True
        Me.txtAF_MainProblem.Name = "txtAF_MainProblem"
        Me.txtAF_MainProblem.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAF_MainProblem.Size = New System.Drawing.Size(200, 56)
        Me.txtAF_MainProblem.TabIndex = 15
        Me.txtAF_MainProblem.Text = ""
        '
        'txtAF_Special
        '
        Me.txtAF_Special.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_Special.Enabled = False
        Me.txtAF_Special.Location = New System.Drawing.Point(111, 196)
        Me.txtAF_Special.Multiline = True
        Me.txtAF_Special.Name = "txtAF_Special"
        Me.txtAF_Special.Size = New System.Drawing.Size(184, 21)
        Me.txtAF_Special.TabIndex = 12
        Me.txtAF_Special.Text = ""
        '
        'txtAF_StatusBrief
        '
        Me.txtAF_StatusBrief.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_StatusBrief.Enabled = False
        Me.txtAF_StatusBrief.Location = New System.Drawing.Point(111, 224)
        Me.txtAF_StatusBrief.Multiline = True
        Me.txtAF_StatusBrief.Name = "txtAF_StatusBrief"
        Me.txtAF_StatusBrief.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAF_StatusBrief.Size = New System.Drawing.Size(184, 56)
        Me.txtAF_StatusBrief.TabIndex = 14
        Me.txtAF_StatusBrief.Text = ""
        '
        'txtAF_GuildBrief
        '
        Me.txtAF_GuildBrief.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_GuildBrief.Enabled = False
        Me.txtAF_GuildBrief.Location = New System.Drawing.Point(111, 165)
        Me.txtAF_GuildBrief.Multiline = True
        Me.txtAF_GuildBrief.Name = "txtAF_GuildBrief"
        Me.txtAF_GuildBrief.Size = New System.Drawing.Size(184, 21)
        Me.txtAF_GuildBrief.TabIndex = 10
        Me.txtAF_GuildBrief.Text = ""
        '
        'cbxAF_GuildKind
        '
        Me.cbxAF_GuildKind.Enabled = False
        Me.cbxAF_GuildKind.Items.AddRange(New Object() {"工业", "农业", "服务业"})
        Me.cbxAF_GuildKind.Location = New System.Drawing.Point(394, 41)
        Me.cbxAF_GuildKind.Name = "cbxAF_GuildKind"
        Me.cbxAF_GuildKind.Size = New System.Drawing.Size(196, 20)
        Me.cbxAF_GuildKind.TabIndex = 3
        '
        'cbxAF_FirmKind
        '
        Me.cbxAF_FirmKind.Enabled = False
        Me.cbxAF_FirmKind.Items.AddRange(New Object() {"国有", "企事业", "私营", "外资"})
        Me.cbxAF_FirmKind.Location = New System.Drawing.Point(394, 10)
        Me.cbxAF_FirmKind.Name = "cbxAF_FirmKind"
        Me.cbxAF_FirmKind.Size = New System.Drawing.Size(196, 20)
        Me.cbxAF_FirmKind.TabIndex = 1
        '
        'txtAF_WorkScope
        '
        Me.txtAF_WorkScope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_WorkScope.Enabled = False
        Me.txtAF_WorkScope.Location = New System.Drawing.Point(394, 134)
        Me.txtAF_WorkScope.Name = "txtAF_WorkScope"
        Me.txtAF_WorkScope.Size = New System.Drawing.Size(196, 21)
        Me.txtAF_WorkScope.TabIndex = 9
        Me.txtAF_WorkScope.Text = ""
        '
        'txtAF_ContractPerson
        '
        Me.txtAF_ContractPerson.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_ContractPerson.Enabled = False
        Me.txtAF_ContractPerson.Location = New System.Drawing.Point(394, 103)
        Me.txtAF_ContractPerson.Name = "txtAF_ContractPerson"
        Me.txtAF_ContractPerson.Size = New System.Drawing.Size(196, 21)
        Me.txtAF_ContractPerson.TabIndex = 7
        Me.txtAF_ContractPerson.Text = ""
        '
        'txtAF_UpLevel
        '
        Me.txtAF_UpLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_UpLevel.Enabled = False
        Me.txtAF_UpLevel.Location = New System.Drawing.Point(394, 72)
        Me.txtAF_UpLevel.Name = "txtAF_UpLevel"
        Me.txtAF_UpLevel.Size = New System.Drawing.Size(196, 21)
        Me.txtAF_UpLevel.TabIndex = 5
        Me.txtAF_UpLevel.Text = ""
        '
        'txtAF_Functionary
        '
        Me.txtAF_Functionary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_Functionary.Enabled = False
        Me.txtAF_Functionary.Location = New System.Drawing.Point(111, 134)
        Me.txtAF_Functionary.Name = "txtAF_Functionary"
        Me.txtAF_Functionary.Size = New System.Drawing.Size(184, 21)
        Me.txtAF_Functionary.TabIndex = 8
        Me.txtAF_Functionary.Text = ""
        '
        'txtAF_Phone
        '
        Me.txtAF_Phone.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_Phone.Enabled = False
        Me.txtAF_Phone.Location = New System.Drawing.Point(111, 103)
        Me.txtAF_Phone.Name = "txtAF_Phone"
        Me.txtAF_Phone.Size = New System.Drawing.Size(184, 21)
        Me.txtAF_Phone.TabIndex = 6
        Me.txtAF_Phone.Text = ""
        '
        'txtAF_ArtificialPerson
        '
        Me.txtAF_ArtificialPerson.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_ArtificialPerson.Enabled = False
        Me.txtAF_ArtificialPerson.Location = New System.Drawing.Point(111, 72)
        Me.txtAF_ArtificialPerson.Name = "txtAF_ArtificialPerson"
        Me.txtAF_ArtificialPerson.Size = New System.Drawing.Size(184, 21)
        Me.txtAF_ArtificialPerson.TabIndex = 4
        Me.txtAF_ArtificialPerson.Text = ""
        '
        'txtAF_Address
        '
        Me.txtAF_Address.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_Address.Enabled = False
        Me.txtAF_Address.Location = New System.Drawing.Point(111, 41)
        Me.txtAF_Address.Name = "txtAF_Address"
        Me.txtAF_Address.Size = New System.Drawing.Size(184, 21)
        Me.txtAF_Address.TabIndex = 2
        Me.txtAF_Address.Text = ""
        '
        'txtAF_Name
        '
        Me.txtAF_Name.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAF_Name.Enabled = False
        Me.txtAF_Name.Location = New System.Drawing.Point(111, 10)
        Me.txtAF_Name.Name = "txtAF_Name"
        Me.txtAF_Name.Size = New System.Drawing.Size(184, 21)
        Me.txtAF_Name.TabIndex = 0
        Me.txtAF_Name.Text = ""
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(305, 296)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(78, 21)
        Me.Label25.TabIndex = 16
        Me.Label25.Text = "备注"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(305, 196)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(103, 21)
        Me.Label24.TabIndex = 15
        Me.Label24.Text = "评估范围"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(305, 165)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(111, 21)
        Me.Label23.TabIndex = 14
        Me.Label23.Text = "评估目的"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(305, 232)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(88, 21)
        Me.Label22.TabIndex = 13
        Me.Label22.Text = "重大问题揭示"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(10, 196)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(86, 21)
        Me.Label21.TabIndex = 12
        Me.Label21.Text = "资产特殊性"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(10, 232)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(94, 21)
        Me.Label20.TabIndex = 11
        Me.Label20.Text = "前三年经营状况"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(10, 165)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(94, 21)
        Me.Label19.TabIndex = 10
        Me.Label19.Text = "所属行业简介"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(305, 134)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(95, 21)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "经营范围"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(305, 103)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(95, 21)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "联系人"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(305, 72)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(79, 21)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "上级主管部门"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(305, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(87, 21)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "所属行业"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(305, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(87, 21)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "企业性质"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(10, 134)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(78, 21)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "项目负责人"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(10, 103)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(78, 21)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "电话"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(10, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 21)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "法人代表"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(10, 41)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 21)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "地址"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(10, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(70, 21)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "企业名称"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbcPrjInfo
        '
        Me.tbcPrjInfo.Controls.Add(Me.tbpPI)
        Me.tbcPrjInfo.Controls.Add(Me.tbpPI_AF)
        Me.tbcPrjInfo.Controls.Add(Me.tbpPI_WT)
        Me.tbcPrjInfo.Controls.Add(Me.tbpPI_OTHER)
        Me.tbcPrjInfo.ItemSize = New System.Drawing.Size(0, 17)
        Me.tbcPrjInfo.Location = New System.Drawing.Point(8, 11)
        Me.tbcPrjInfo.Name = "tbcPrjInfo"
        Me.tbcPrjInfo.SelectedIndex = 0
        Me.tbcPrjInfo.Size = New System.Drawing.Size(607, 376)
        Me.tbcPrjInfo.TabIndex = 1
        '
        'tbpPI_WT
        '
        Me.tbpPI_WT.Controls.Add(Me.txtWT_Address)
        Me.tbpPI_WT.Controls.Add(Me.Label31)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_ZCZB)
        Me.tbpPI_WT.Controls.Add(Me.Label32)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_Remark)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_EvaluateScope)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_EvaluatePurpose)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_MainProblem)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_Special)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_StatusBrief)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_GuildBrief)
        Me.tbpPI_WT.Controls.Add(Me.cbxWT_GuildKind)
        Me.tbpPI_WT.Controls.Add(Me.cbxWT_FirmKind)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_WorkScope)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_ContractPerson)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_UpLevel)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_Functionary)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_Phone)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_ArtificialPerson)
        Me.tbpPI_WT.Controls.Add(Me.txtWT_Name)
        Me.tbpPI_WT.Controls.Add(Me.Label33)
        Me.tbpPI_WT.Controls.Add(Me.Label34)
        Me.tbpPI_WT.Controls.Add(Me.Label35)
        Me.tbpPI_WT.Controls.Add(Me.Label36)
        Me.tbpPI_WT.Controls.Add(Me.Label37)
        Me.tbpPI_WT.Controls.Add(Me.Label38)
        Me.tbpPI_WT.Controls.Add(Me.Label39)
        Me.tbpPI_WT.Controls.Add(Me.Label40)
        Me.tbpPI_WT.Controls.Add(Me.Label41)
        Me.tbpPI_WT.Controls.Add(Me.Label42)
        Me.tbpPI_WT.Controls.Add(Me.Label43)
        Me.tbpPI_WT.Controls.Add(Me.Label44)
        Me.tbpPI_WT.Controls.Add(Me.Label45)
        Me.tbpPI_WT.Controls.Add(Me.Label46)
        Me.tbpPI_WT.Controls.Add(Me.Label47)
        Me.tbpPI_WT.Controls.Add(Me.Label48)
        Me.tbpPI_WT.Controls.Add(Me.Label49)
        Me.tbpPI_WT.Location = New System.Drawing.Point(4, 21)
        Me.tbpPI_WT.Name = "tbpPI_WT"
        Me.tbpPI_WT.Size = New System.Drawing.Size(599, 351)
        Me.tbpPI_WT.TabIndex = 3
        Me.tbpPI_WT.Text = "委托方基本信息"
        '
        'txtWT_Address
        '
        Me.txtWT_Address.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_Address.Location = New System.Drawing.Point(111, 41)
        Me.txtWT_Address.Name = "txtWT_Address"
        Me.txtWT_Address.Size = New System.Drawing.Size(184, 21)
        Me.txtWT_Address.TabIndex = 22
        Me.txtWT_Address.Text = ""
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(264, 296)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(16, 21)
        Me.Label31.TabIndex = 55
        Me.Label31.Text = "元"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWT_ZCZB
        '
        Me.txtWT_ZCZB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_ZCZB.Location = New System.Drawing.Point(111, 296)
        Me.txtWT_ZCZB.Multiline = True
        Me.txtWT_ZCZB.Name = "txtWT_ZCZB"
        Me.txtWT_ZCZB.Size = New System.Drawing.Size(144, 21)
        Me.txtWT_ZCZB.TabIndex = 36
        Me.txtWT_ZCZB.Text = ""
        Me.txtWT_ZCZB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(10, 296)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(86, 21)
        Me.Label32.TabIndex = 53
        Me.Label32.Text = "注册资本"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWT_Remark
        '
        Me.txtWT_Remark.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_Remark.Location = New System.Drawing.Point(394, 288)
        Me.txtWT_Remark.Multiline = True
        Me.txtWT_Remark.Name = "txtWT_Remark"
        Me.txtWT_Remark.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtWT_Remark.Size = New System.Drawing.Size(200, 48)
        Me.txtWT_Remark.TabIndex = 37
        Me.txtWT_Remark.Text = ""
        '
        'txtWT_EvaluateScope
        '
        Me.txtWT_EvaluateScope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_EvaluateScope.Location = New System.Drawing.Point(394, 196)
        Me.txtWT_EvaluateScope.Multiline = True
        Me.txtWT_EvaluateScope.Name = "txtWT_EvaluateScope"
        Me.txtWT_EvaluateScope.Size = New System.Drawing.Size(196, 21)
        Me.txtWT_EvaluateScope.TabIndex = 33
        Me.txtWT_EvaluateScope.Text = ""
        '
        'txtWT_EvaluatePurpose
        '
        Me.txtWT_EvaluatePurpose.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_EvaluatePurpose.Location = New System.Drawing.Point(394, 165)
        Me.txtWT_EvaluatePurpose.Multiline = True
        Me.txtWT_EvaluatePurpose.Name = "txtWT_EvaluatePurpose"
        Me.txtWT_EvaluatePurpose.Size = New System.Drawing.Size(196, 21)
        Me.txtWT_EvaluatePurpose.TabIndex = 31
        Me.txtWT_EvaluatePurpose.Text = ""
        '
        'txtWT_MainProblem
        '
        Me.txtWT_MainProblem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_MainProblem.Location = New System.Drawing.Point(394, 224)
        Me.txtWT_MainProblem.Multiline = True
        Me.txtWT_MainProblem.Name = "txtWT_MainProblem"
        Me.txtWT_MainProblem.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtWT_MainProblem.Size = New System.Drawing.Size(200, 56)
        Me.txtWT_MainProblem.TabIndex = 35
        Me.txtWT_MainProblem.Text = ""
        '
        'txtWT_Special
        '
        Me.txtWT_Special.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_Special.Location = New System.Drawing.Point(111, 196)
        Me.txtWT_Special.Multiline = True
        Me.txtWT_Special.Name = "txtWT_Special"
        Me.txtWT_Special.Size = New System.Drawing.Size(184, 21)
        Me.txtWT_Special.TabIndex = 32
        Me.txtWT_Special.Text = ""
        '
        'txtWT_StatusBrief
        '
        Me.txtWT_StatusBrief.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_StatusBrief.Location = New System.Drawing.Point(111, 224)
        Me.txtWT_StatusBrief.Multiline = True
        Me.txtWT_StatusBrief.Name = "txtWT_StatusBrief"
        Me.txtWT_StatusBrief.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtWT_StatusBrief.Size = New System.Drawing.Size(184, 56)
        Me.txtWT_StatusBrief.TabIndex = 34
        Me.txtWT_StatusBrief.Text = ""
        '
        'txtWT_GuildBrief
        '
        Me.txtWT_GuildBrief.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_GuildBrief.Location = New System.Drawing.Point(111, 165)
        Me.txtWT_GuildBrief.Multiline = True
        Me.txtWT_GuildBrief.Name = "txtWT_GuildBrief"
        Me.txtWT_GuildBrief.Size = New System.Drawing.Size(184, 21)
        Me.txtWT_GuildBrief.TabIndex = 30
        Me.txtWT_GuildBrief.Text = ""
        '
        'cbxWT_GuildKind
        '
        Me.cbxWT_GuildKind.Items.AddRange(New Object() {"工业", "农业", "服务业"})
        Me.cbxWT_GuildKind.Location = New System.Drawing.Point(394, 41)
        Me.cbxWT_GuildKind.Name = "cbxWT_GuildKind"
        Me.cbxWT_GuildKind.Size = New System.Drawing.Size(196, 20)
        Me.cbxWT_GuildKind.TabIndex = 23
        '
        'cbxWT_FirmKind
        '
        Me.cbxWT_FirmKind.Items.AddRange(New Object() {"国有", "企事业", "私营", "外资"})
        Me.cbxWT_FirmKind.Location = New System.Drawing.Point(394, 10)
        Me.cbxWT_FirmKind.Name = "cbxWT_FirmKind"
        Me.cbxWT_FirmKind.Size = New System.Drawing.Size(196, 20)
        Me.cbxWT_FirmKind.TabIndex = 21
        '
        'txtWT_WorkScope
        '
        Me.txtWT_WorkScope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_WorkScope.Location = New System.Drawing.Point(394, 134)
        Me.txtWT_WorkScope.Name = "txtWT_WorkScope"
        Me.txtWT_WorkScope.Size = New System.Drawing.Size(196, 21)
        Me.txtWT_WorkScope.TabIndex = 29
        Me.txtWT_WorkScope.Text = ""
        '
        'txtWT_ContractPerson
        '
        Me.txtWT_ContractPerson.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_ContractPerson.Location = New System.Drawing.Point(394, 103)
        Me.txtWT_ContractPerson.Name = "txtWT_ContractPerson"
        Me.txtWT_ContractPerson.Size = New System.Drawing.Size(196, 21)
        Me.txtWT_ContractPerson.TabIndex = 27
        Me.txtWT_ContractPerson.Text = ""
        '
        'txtWT_UpLevel
        '
        Me.txtWT_UpLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_UpLevel.Location = New System.Drawing.Point(394, 72)
        Me.txtWT_UpLevel.Name = "txtWT_UpLevel"
        Me.txtWT_UpLevel.Size = New System.Drawing.Size(196, 21)
        Me.txtWT_UpLevel.TabIndex = 25
        Me.txtWT_UpLevel.Text = ""
        '
        'txtWT_Functionary
        '
        Me.txtWT_Functionary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_Functionary.Location = New System.Drawing.Point(111, 134)
        Me.txtWT_Functionary.Name = "txtWT_Functionary"
        Me.txtWT_Functionary.Size = New System.Drawing.Size(184, 21)
        Me.txtWT_Functionary.TabIndex = 28
        Me.txtWT_Functionary.Text = ""
        '
        'txtWT_Phone
        '
        Me.txtWT_Phone.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_Phone.Location = New System.Drawing.Point(111, 103)
        Me.txtWT_Phone.Name = "txtWT_Phone"
        Me.txtWT_Phone.Size = New System.Drawing.Size(184, 21)
        Me.txtWT_Phone.TabIndex = 26
        Me.txtWT_Phone.Text = ""
        '
        'txtWT_ArtificialPerson
        '
        Me.txtWT_ArtificialPerson.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_ArtificialPerson.Location = New System.Drawing.Point(111, 72)
        Me.txtWT_ArtificialPerson.Name = "txtWT_ArtificialPerson"
        Me.txtWT_ArtificialPerson.Size = New System.Drawing.Size(184, 21)
        Me.txtWT_ArtificialPerson.TabIndex = 24
        Me.txtWT_ArtificialPerson.Text = ""
        '
        'txtWT_Name
        '
        Me.txtWT_Name.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWT_Name.Location = New System.Drawing.Point(111, 10)
        Me.txtWT_Name.Name = "txtWT_Name"
        Me.txtWT_Name.Size = New System.Drawing.Size(184, 21)
        Me.txtWT_Name.TabIndex = 20
        Me.txtWT_Name.Text = ""
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(305, 296)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(78, 21)
        Me.Label33.TabIndex = 52
        Me.Label33.Text = "备注"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(305, 196)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(103, 21)
        Me.Label34.TabIndex = 50
        Me.Label34.Text = "评估范围"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(305, 165)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(111, 21)
        Me.Label35.TabIndex = 48
        Me.Label35.Text = "评估目的"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(305, 232)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(88, 21)
        Me.Label36.TabIndex = 46
        Me.Label36.Text = "重大问题揭示"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(10, 196)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(86, 21)
        Me.Label37.TabIndex = 44
        Me.Label37.Text = "资产特殊性"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(10, 232)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(94, 21)
        Me.Label38.TabIndex = 41
        Me.Label38.Text = "前三年经营状况"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(10, 165)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(94, 21)
        Me.Label39.TabIndex = 39
        Me.Label39.Text = "所属行业简介"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(305, 134)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(95, 21)
        Me.Label40.TabIndex = 37
        Me.Label40.Text = "经营范围"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(305, 103)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(95, 21)
        Me.Label41.TabIndex = 36
        Me.Label41.Text = "联系人"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(305, 72)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(87, 21)
        Me.Label42.TabIndex = 33
        Me.Label42.Text = "上级主管部门"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(305, 41)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(87, 21)
        Me.Label43.TabIndex = 32
        Me.Label43.Text = "所属行业"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(305, 10)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(87, 21)
        Me.Label44.TabIndex = 30
        Me.Label44.Text = "企业性质"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(10, 134)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(78, 21)
        Me.Label45.TabIndex = 27
        Me.Label45.Text = "项目负责人"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(10, 103)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(78, 21)
        Me.Label46.TabIndex = 25
        Me.Label46.Text = "电话"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(10, 72)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(70, 21)
        Me.Label47.TabIndex = 24
        Me.Label47.Text = "法人代表"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(10, 41)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(70, 21)
        Me.Label48.TabIndex = 23
        Me.Label48.Text = "地址"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(10, 10)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(70, 21)
        Me.Label49.TabIndex = 21
        Me.Label49.Text = "企业名称"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbpPI_OTHER
        '
        Me.tbpPI_OTHER.Controls.Add(Me.GroupBox1)
        Me.tbpPI_OTHER.Controls.Add(Me.GroupBox9)
        Me.tbpPI_OTHER.Location = New System.Drawing.Point(4, 21)
        Me.tbpPI_OTHER.Name = "tbpPI_OTHER"
        Me.tbpPI_OTHER.Size = New System.Drawing.Size(599, 351)
        Me.tbpPI_OTHER.TabIndex = 2
        Me.tbpPI_OTHER.Text = "其它"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label27)
        Me.GroupBox9.Controls.Add(Me.txtAF_PGjigou)
        Me.GroupBox9.Controls.Add(Me.Label28)
        Me.GroupBox9.Controls.Add(Me.txtAF_Frdaibiao)
        Me.GroupBox9.Controls.Add(Me.btnDef)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(288, 80)
        Me.GroupBox9.TabIndex = 18
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "项目法定代表人和评估机构"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(8, 48)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(88, 20)
        Me.Label27.TabIndex = 6
        Me.Label27.Text = "项目评估机构"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAF_PGjigou
        '
        Me.txtAF_PGjigou.Location = New System.Drawing.Point(104, 48)
        Me.txtAF_PGjigou.MaxLength = 500
        Me.txtAF_PGjigou.Name = "txtAF_PGjigou"
        Me.txtAF_PGjigou.Size = New System.Drawing.Size(176, 21)
        Me.txtAF_PGjigou.TabIndex = 5
        Me.txtAF_PGjigou.Text = ""
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(8, 16)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(96, 20)
        Me.Label28.TabIndex = 4
        Me.Label28.Text = "项目法定代表人"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAF_Frdaibiao
        '
        Me.txtAF_Frdaibiao.Location = New System.Drawing.Point(104, 16)
        Me.txtAF_Frdaibiao.MaxLength = 100
        Me.txtAF_Frdaibiao.Name = "txtAF_Frdaibiao"
        Me.txtAF_Frdaibiao.Size = New System.Drawing.Size(120, 21)
        Me.txtAF_Frdaibiao.TabIndex = 4
        Me.txtAF_Frdaibiao.Text = ""
        '
        'btnDef
        '
        Me.btnDef.Location = New System.Drawing.Point(232, 16)
        Me.btnDef.Name = "btnDef"
        Me.btnDef.Size = New System.Drawing.Size(48, 22)
        Me.btnDef.TabIndex = 6
        Me.btnDef.Text = "默认"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(444, 397)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 22)
        Me.btnOk.TabIndex = 17
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(534, 397)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "取消(&C)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label50)
        Me.GroupBox1.Controls.Add(Me.txtCionTypeW)
        Me.GroupBox1.Controls.Add(Me.Label51)
        Me.GroupBox1.Controls.Add(Me.txtCionType)
        Me.GroupBox1.Location = New System.Drawing.Point(304, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 80)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "货币种类"
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(192, 48)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(88, 20)
        Me.Label50.TabIndex = 6
        Me.Label50.Text = "万元"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCionTypeW
        '
        Me.txtCionTypeW.Location = New System.Drawing.Point(24, 48)
        Me.txtCionTypeW.MaxLength = 32
        Me.txtCionTypeW.Name = "txtCionTypeW"
        Me.txtCionTypeW.Size = New System.Drawing.Size(136, 21)
        Me.txtCionTypeW.TabIndex = 5
        Me.txtCionTypeW.Text = ""
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(192, 16)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(88, 20)
        Me.Label51.TabIndex = 4
        Me.Label51.Text = "元"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCionType
        '
        Me.txtCionType.Location = New System.Drawing.Point(24, 16)
        Me.txtCionType.MaxLength = 32
        Me.txtCionType.Name = "txtCionType"
        Me.txtCionType.Size = New System.Drawing.Size(136, 21)
        Me.txtCionType.TabIndex = 4
        Me.txtCionType.Text = ""
        '
        'frmPrjInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(626, 429)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.tbcPrjInfo)
        Me.Controls.Add(Me.txtmoban_info)
        Me.Controls.Add(Me.Label26)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrjInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "项目信息"
        Me.tbpPI.ResumeLayout(False)
        Me.tbpPI_AF.ResumeLayout(False)
        Me.tbcPrjInfo.ResumeLayout(False)
        Me.tbpPI_WT.ResumeLayout(False)
        Me.tbpPI_OTHER.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
