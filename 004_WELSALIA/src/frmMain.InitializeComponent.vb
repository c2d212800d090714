Option Strict Off
Option Explicit On

Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports WELSALIA.ZCPG_CHECK
Imports WELSALIA.RUN_DATA

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

	'注意: 以下过程是 Windows 窗体设计器所必需的
	'可以使用 Windows 窗体设计器修改它。
	'不要使用代码编辑器修改它。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.pnlStb_Psb = New System.Windows.Forms.Panel()
        Me.lblStatus2 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStatus1 = New System.Windows.Forms.Label()
        Me.psbAddData = New System.Windows.Forms.ProgressBar()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.cmdPrj = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuNewOpen1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdNewOpen = New C1.Win.C1Command.C1Command()
        Me.mnuSave1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSave = New C1.Win.C1Command.C1Command()
        Me.mnuSaveAll1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSaveAll = New C1.Win.C1Command.C1Command()
        Me.mnuClosePrj1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdClosePrj = New C1.Win.C1Command.C1Command()
        Me.mnuRstAutoBkData1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdRstAutoBkData = New C1.Win.C1Command.C1Command()
        Me.mnuPrjBackUp1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrjBackUp = New C1.Win.C1Command.C1Command()
        Me.mnuPrjRestore1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrjRestore = New C1.Win.C1Command.C1Command()
        Me.mnuInfoPrj1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdInfoPrj = New C1.Win.C1Command.C1Command()
        Me.mnuRecFileList1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdRecFileList = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuRecFirstFile11 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdRecFirstFile = New C1.Win.C1Command.C1Command()
        Me.mnuRecSecondFile22 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdRecSecondFile = New C1.Win.C1Command.C1Command()
        Me.mnuRecThirdFile33 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdRecThirdFile = New C1.Win.C1Command.C1Command()
        Me.mnuRecFourthFile44 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdRecFourthFile = New C1.Win.C1Command.C1Command()
        Me.mnuExit1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdExit = New C1.Win.C1Command.C1Command()
        Me.cmdDataCenter = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuPreDataOut1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPreDataOut = New C1.Win.C1Command.C1Command()
        Me.mnuPreDataIn1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPreDataIn = New C1.Win.C1Command.C1Command()
        Me.mnuCosOut1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdCosOut = New C1.Win.C1Command.C1Command()
        Me.mnuCosIn1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdCosIn = New C1.Win.C1Command.C1Command()
        Me.mnuFinanceDataIn1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdFinanceDataIn = New C1.Win.C1Command.C1Command()
        Me.mnuUnitePrj1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdUnitePrj = New C1.Win.C1Command.C1Command()
        Me.mnuCorpGroup1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdCorpGroup = New C1.Win.C1Command.C1Command()
        Me.mnuChkAdj1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdChkAdj = New C1.Win.C1Command.C1Command()
        Me.cmdTools = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuCalcTool1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdCalcTool = New C1.Win.C1Command.C1Command()
        Me.mnuTplTool1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdTplTool = New C1.Win.C1Command.C1Command()
        Me.mnuFormularTool1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdFormularTool = New C1.Win.C1Command.C1Command()
        Me.mnuPriceQuery1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPriceQuery = New C1.Win.C1Command.C1Command()
        Me.mnuAffixManage1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdAffixManage = New C1.Win.C1Command.C1Command()
        Me.mnuDocManage1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDocManage = New C1.Win.C1Command.C1Command()
        Me.mnuRestoreAdj1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdRestoreAdj = New C1.Win.C1Command.C1Command()
        Me.cmdHelp = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuZCPGHelp1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdZCPGHelp = New C1.Win.C1Command.C1Command()
        Me.mnuUpdate1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdUpdate = New C1.Win.C1Command.C1Command()
        Me.mnuGoShpm1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdGoShpm = New C1.Win.C1Command.C1Command()
        Me.mnuGoSearch1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdGoSearch = New C1.Win.C1Command.C1Command()
        Me.mnuAbout1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdAbout = New C1.Win.C1Command.C1Command()
        Me.cmdWindow = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuSetMdiToolVis1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSetMdiToolVis = New C1.Win.C1Command.C1Command()
        Me.mnuCascade1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdCascade = New C1.Win.C1Command.C1Command()
        Me.mnuHorizontal_Tile1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdHorizontal_Tile = New C1.Win.C1Command.C1Command()
        Me.mnuVertical_Tile1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdVertical_Tile = New C1.Win.C1Command.C1Command()
        Me.mnuArrangIco1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdArrangIco = New C1.Win.C1Command.C1Command()
        Me.mnuCloseAllDataForm1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdCloseAllDataForm = New C1.Win.C1Command.C1Command()
        Me.cmdSysPort = New C1.Win.C1Command.C1Command()
        Me.cmdMergePrj = New C1.Win.C1Command.C1Command()
        Me.cmdReArrange = New C1.Win.C1Command.C1Command()
        Me.cmdEvaMethod = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuEvaluateCOS1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdEvaluateCOS = New C1.Win.C1Command.C1Command()
        Me.mnuEvaluateMAR1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdEvaluateMAR = New C1.Win.C1Command.C1Command()
        Me.mnuEvaluatePFT1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdEvaluatePFT = New C1.Win.C1Command.C1Command()
        Me.cmdReportsCenter = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuPrintBlank1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrintBlank = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuPrintBlank_Cos1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrintBlank_Cos = New C1.Win.C1Command.C1Command()
        Me.mnuPrintBlank_Mar1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrintBlank_Mar = New C1.Win.C1Command.C1Command()
        Me.mnuPrintBlank_Pft1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrintBlank_Pft = New C1.Win.C1Command.C1Command()
        Me.mnuPrintPrj1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrintData = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuPrintData_Cos1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrintData_Cos = New C1.Win.C1Command.C1Command()
        Me.mnuPrintData_Mar1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrintData_Mar = New C1.Win.C1Command.C1Command()
        Me.mnuPrintData_Pft1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPrintData_Pft = New C1.Win.C1Command.C1Command()
        Me.cmdSetting = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuProtectPrj1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdProtectPrj = New C1.Win.C1Command.C1Command()
        Me.mnuPersonInf1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPersonInf = New C1.Win.C1Command.C1Command()
        Me.mnuSystemSet1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSystemSet = New C1.Win.C1Command.C1Command()
        Me.mnuSysInfInOut1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSysInfInOut = New C1.Win.C1Command.C1Command()
        Me.cmdAnnex = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuBalanceSheet1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdBalanceSheet = New C1.Win.C1Command.C1Command()
        Me.mnuPromisesLetter1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdPromisesLetter = New C1.Win.C1Command.C1Command()
        Me.cmdDenote = New C1.Win.C1Command.C1CommandMenu()
        Me.mnuDenote_ToolBar1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDenote_ToolBar = New C1.Win.C1Command.C1Command()
        Me.mnuDenote_ToolBarText1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDenote_ToolBarText = New C1.Win.C1Command.C1Command()
        Me.mnuDenote_StatusBar1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDenote_StatusBar = New C1.Win.C1Command.C1Command()
        Me.mnuDenote_BrowseMnu1 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdDenote_BrowseMnu = New C1.Win.C1Command.C1Command()
        Me.cmdNull = New C1.Win.C1Command.C1Command()
        Me.cmdShouyifa = New C1.Win.C1Command.C1Command()
        Me.cmdShijiafa = New C1.Win.C1Command.C1Command()
        Me.cmdShenbaoOut = New C1.Win.C1Command.C1Command()
        Me.cmdShenbaoIn = New C1.Win.C1Command.C1Command()
        Me.cmdMingxiOut = New C1.Win.C1Command.C1Command()
        Me.cmdMingxiIn = New C1.Win.C1Command.C1Command()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.trvMenuBrowse = New System.Windows.Forms.TreeView()
        Me.ulbReport = New WELSALIA.UserLabel()
        Me.ulbData = New WELSALIA.UserLabel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.panTool = New System.Windows.Forms.Panel()
        Me.picHide = New System.Windows.Forms.PictureBox()
        Me.C1ToolBar = New C1.Win.C1Command.C1ToolBar()
        Me.tbrNull = New C1.Win.C1Command.C1CommandLink()
        Me.tbrNewOpen = New C1.Win.C1Command.C1CommandLink()
        Me.tbrSave = New C1.Win.C1Command.C1CommandLink()
        Me.tbrSaveAll = New C1.Win.C1Command.C1CommandLink()
        Me.tbrEvaluateCOS = New C1.Win.C1Command.C1CommandLink()
        Me.tbrShouyifa = New C1.Win.C1Command.C1CommandLink()
        Me.tbrShijiafa = New C1.Win.C1Command.C1CommandLink()
        Me.tbrShenbaoOut = New C1.Win.C1Command.C1CommandLink()
        Me.tbrShenbaoIn = New C1.Win.C1Command.C1CommandLink()
        Me.tbrMingxiOut = New C1.Win.C1Command.C1CommandLink()
        Me.tbrMingxiIn = New C1.Win.C1Command.C1CommandLink()
        Me.tbrCalcTool = New C1.Win.C1Command.C1CommandLink()
        Me.tbrPriceQuery = New C1.Win.C1Command.C1CommandLink()
        Me.tbrFormularTool = New C1.Win.C1Command.C1CommandLink()
        Me.tbrTplTool = New C1.Win.C1Command.C1CommandLink()
        Me.tbrRestoreAdj = New C1.Win.C1Command.C1CommandLink()
        Me.tbrPersonInf = New C1.Win.C1Command.C1CommandLink()
        Me.tbrSystemSet = New C1.Win.C1Command.C1CommandLink()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuProject = New System.Windows.Forms.MenuItem()
        Me.mnuNewOpen = New System.Windows.Forms.MenuItem()
        Me.mnuOpen = New System.Windows.Forms.MenuItem()
        Me.mnuDel = New System.Windows.Forms.MenuItem()
        Me.mnuSave = New System.Windows.Forms.MenuItem()
        Me.mnuSaveAll = New System.Windows.Forms.MenuItem()
        Me.mnuClosePrj = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuPrjBackUp = New System.Windows.Forms.MenuItem()
        Me.mnuPrjRestore = New System.Windows.Forms.MenuItem()
        Me.mnuInfoPrj = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.mnuRecFileList = New System.Windows.Forms.MenuItem()
        Me.mnuRecFirstFile = New System.Windows.Forms.MenuItem()
        Me.mnuRecSecondFile = New System.Windows.Forms.MenuItem()
        Me.mnuRecThirdFile = New System.Windows.Forms.MenuItem()
        Me.mnuRecFourthFile = New System.Windows.Forms.MenuItem()
        Me.mnuRstAutoBkData = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.mnuEvaMethod = New System.Windows.Forms.MenuItem()
        Me.mnuEvaluateCOS = New System.Windows.Forms.MenuItem()
        Me.mnuEvaluateMAR = New System.Windows.Forms.MenuItem()
        Me.mnuEvaluatePFT = New System.Windows.Forms.MenuItem()
        Me.mnuParaSetting = New System.Windows.Forms.MenuItem()
        Me.mnuProceed = New System.Windows.Forms.MenuItem()
        Me.mnuDataCenter = New System.Windows.Forms.MenuItem()
        Me.mnuPreDataOut = New System.Windows.Forms.MenuItem()
        Me.mnuPreDataIn = New System.Windows.Forms.MenuItem()
        Me.MenuItem36 = New System.Windows.Forms.MenuItem()
        Me.mnuCosOut = New System.Windows.Forms.MenuItem()
        Me.mnuCostOut = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.mnuIncomeOut = New System.Windows.Forms.MenuItem()
        Me.mnuCosIn = New System.Windows.Forms.MenuItem()
        Me.mnuCostIn = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuIncomeIn = New System.Windows.Forms.MenuItem()
        Me.MenuItem39 = New System.Windows.Forms.MenuItem()
        Me.mnuCosAllOut = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuFinanceDataIn = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuImportGZDG = New System.Windows.Forms.MenuItem()
        Me.MenuItem41 = New System.Windows.Forms.MenuItem()
        Me.mnuUnitePrj = New System.Windows.Forms.MenuItem()
        Me.mnuCorpGroup = New System.Windows.Forms.MenuItem()
        Me.MenuItem44 = New System.Windows.Forms.MenuItem()
        Me.mnuChkAdj = New System.Windows.Forms.MenuItem()
        Me.mnuReportsCenter = New System.Windows.Forms.MenuItem()
        Me.mnuPrintBlank = New System.Windows.Forms.MenuItem()
        Me.mnuPrintBlank_Cos = New System.Windows.Forms.MenuItem()
        Me.mnuPrintBlank_Mar = New System.Windows.Forms.MenuItem()
        Me.mnuPrintBlank_Pft = New System.Windows.Forms.MenuItem()
        Me.mnuPrintPrjData = New System.Windows.Forms.MenuItem()
        Me.mnuPrintData_Cos = New System.Windows.Forms.MenuItem()
        Me.mnuPrintData_Mar = New System.Windows.Forms.MenuItem()
        Me.mnuPrintData_Pft = New System.Windows.Forms.MenuItem()
        Me.mnuPrintDialog = New System.Windows.Forms.MenuItem()
        Me.mnuDGDataHandle = New System.Windows.Forms.MenuItem()
        Me.mnuAnnex = New System.Windows.Forms.MenuItem()
        Me.mnuBalanceSheet = New System.Windows.Forms.MenuItem()
        Me.mnuPromisesLetter = New System.Windows.Forms.MenuItem()
        Me.mnuPromisesLetterA = New System.Windows.Forms.MenuItem()
        Me.mnuPromisesLetterB = New System.Windows.Forms.MenuItem()
        Me.mnuSetting = New System.Windows.Forms.MenuItem()
        Me.mnuProtectPrj = New System.Windows.Forms.MenuItem()
        Me.mnuPersonInf = New System.Windows.Forms.MenuItem()
        Me.mnuSystemSet = New System.Windows.Forms.MenuItem()
        Me.mnuSysInfInOut = New System.Windows.Forms.MenuItem()
        Me.mnuTools = New System.Windows.Forms.MenuItem()
        Me.mnuCalcTool = New System.Windows.Forms.MenuItem()
        Me.mnuTplTool = New System.Windows.Forms.MenuItem()
        Me.mnuFormularTool = New System.Windows.Forms.MenuItem()
        Me.mnuPriceQuery = New System.Windows.Forms.MenuItem()
        Me.mnuTableEdit = New System.Windows.Forms.MenuItem()
        Me.MenuItem64 = New System.Windows.Forms.MenuItem()
        Me.mnuAffixManage = New System.Windows.Forms.MenuItem()
        Me.mnuReassessment = New System.Windows.Forms.MenuItem()
        Me.mnuModelEdit = New System.Windows.Forms.MenuItem()
        Me.mnuRestoreAdj = New System.Windows.Forms.MenuItem()
        Me.mnuTblEdit = New System.Windows.Forms.MenuItem()
        Me.mnuDenote = New System.Windows.Forms.MenuItem()
        Me.mnuDenote_ToolBar = New System.Windows.Forms.MenuItem()
        Me.mnuDenote_ToolBarText = New System.Windows.Forms.MenuItem()
        Me.mnuDenote_StatusBar = New System.Windows.Forms.MenuItem()
        Me.mnuDenote_BrowseMnu = New System.Windows.Forms.MenuItem()
        Me.mnuWindow = New System.Windows.Forms.MenuItem()
        Me.mnuSetMdiToolVis = New System.Windows.Forms.MenuItem()
        Me.MenuItem69 = New System.Windows.Forms.MenuItem()
        Me.mnuCascade = New System.Windows.Forms.MenuItem()
        Me.mnuHorizontal_Tile = New System.Windows.Forms.MenuItem()
        Me.mnuVertical_Tile = New System.Windows.Forms.MenuItem()
        Me.mnuArrangIco = New System.Windows.Forms.MenuItem()
        Me.MenuItem74 = New System.Windows.Forms.MenuItem()
        Me.mnuCloseAllDataForm = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuZCPGHelp = New System.Windows.Forms.MenuItem()
        Me.mnuUpdate = New System.Windows.Forms.MenuItem()
        Me.mnuGoShpm = New System.Windows.Forms.MenuItem()
        Me.mnuNetZcpgNumInfo = New System.Windows.Forms.MenuItem()
        Me.mnuGoSearch = New System.Windows.Forms.MenuItem()
        Me.MenuItem80 = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlStb_Psb.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelMain.SuspendLayout()
        Me.panTool.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStb_Psb
        '
        Me.pnlStb_Psb.Controls.Add(Me.lblStatus2)
        Me.pnlStb_Psb.Controls.Add(Me.Label2)
        Me.pnlStb_Psb.Controls.Add(Me.Label1)
        Me.pnlStb_Psb.Controls.Add(Me.lblStatus1)
        Me.pnlStb_Psb.Controls.Add(Me.psbAddData)
        Me.pnlStb_Psb.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStb_Psb.DockPadding.Left = 2
        Me.pnlStb_Psb.DockPadding.Right = 2
        Me.pnlStb_Psb.DockPadding.Top = 2
        Me.pnlStb_Psb.Location = New System.Drawing.Point(0, 166)
        Me.pnlStb_Psb.Name = "pnlStb_Psb"
        Me.pnlStb_Psb.Size = New System.Drawing.Size(864, 20)
        Me.pnlStb_Psb.TabIndex = 15
        '
        'lblStatus2
        '
        Me.lblStatus2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblStatus2.Location = New System.Drawing.Point(254, 2)
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(426, 18)
        Me.lblStatus2.TabIndex = 19
        Me.lblStatus2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label2.Location = New System.Drawing.Point(680, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 18)
        Me.Label2.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(252, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 18)
        Me.Label1.TabIndex = 17
        '
        'lblStatus1
        '
        Me.lblStatus1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus1.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblStatus1.Location = New System.Drawing.Point(2, 2)
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.Size = New System.Drawing.Size(250, 18)
        Me.lblStatus1.TabIndex = 15
        '
        'psbAddData
        '
        Me.psbAddData.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.psbAddData.Dock = System.Windows.Forms.DockStyle.Right
        Me.psbAddData.Location = New System.Drawing.Point(682, 2)
        Me.psbAddData.Name = "psbAddData"
        Me.psbAddData.Size = New System.Drawing.Size(PANELMAIN_MAX_WIDTH, 18)
        Me.psbAddData.Step = 1
        Me.psbAddData.TabIndex = 14
        Me.psbAddData.Visible = False
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNewOpen)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrjBackUp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrjRestore)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInfoPrj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRecFirstFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRecFileList)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRecSecondFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRecThirdFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRecFourthFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDataCenter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreDataOut)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreDataIn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnitePrj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCorpGroup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTools)
        Me.C1CommandHolder1.Commands.Add(Me.cmdTplTool)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPriceQuery)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCalcTool)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZCPGHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUpdate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAbout)
        Me.C1CommandHolder1.Commands.Add(Me.cmdWindow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFormularTool)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCosOut)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCosIn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClosePrj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSysPort)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMergePrj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReArrange)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCascade)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHorizontal_Tile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdVertical_Tile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdArrangIco)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetMdiToolVis)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCloseAllDataForm)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGoShpm)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGoSearch)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEvaMethod)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEvaluateCOS)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEvaluateMAR)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEvaluatePFT)
        Me.C1CommandHolder1.Commands.Add(Me.cmdChkAdj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReportsCenter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintBlank)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintBlank_Cos)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintBlank_Mar)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintBlank_Pft)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintData)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintData_Cos)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintData_Mar)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrintData_Pft)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetting)
        Me.C1CommandHolder1.Commands.Add(Me.cmdProtectPrj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPersonInf)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSystemSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSysInfInOut)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAffixManage)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRestoreAdj)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAnnex)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBalanceSheet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPromisesLetter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDenote)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDenote_ToolBar)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDenote_StatusBar)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDenote_BrowseMnu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNull)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDocManage)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFinanceDataIn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRstAutoBkData)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDenote_ToolBarText)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShouyifa)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShijiafa)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShenbaoOut)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShenbaoIn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMingxiOut)
        Me.C1CommandHolder1.Commands.Add(Me.cmdMingxiIn)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdPrj
        '
        Me.cmdPrj.CommandLinks.Add(Me.mnuNewOpen1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuSave1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuSaveAll1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuClosePrj1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuRstAutoBkData1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuPrjBackUp1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuPrjRestore1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuInfoPrj1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuRecFileList1)
        Me.cmdPrj.CommandLinks.Add(Me.mnuExit1)
        Me.cmdPrj.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdPrj.Name = "cmdPrj"
        Me.cmdPrj.Text = "项目(&F)"
        '
        'mnuNewOpen1
        '
        Me.mnuNewOpen1.Command = Me.cmdNewOpen
        Me.mnuNewOpen1.Text = "新建/打开(&N)"
        '
        'cmdNewOpen
        '
        Me.cmdNewOpen.Image = CType(resources.GetObject("cmdNewOpen.Image"), System.Drawing.Image)
        Me.cmdNewOpen.Name = "cmdNewOpen"
        Me.cmdNewOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.cmdNewOpen.ShowShortcut = False
        Me.cmdNewOpen.Text = "新建/打开(&N)"
        '
        'mnuSave1
        '
        Me.mnuSave1.Command = Me.cmdSave
        '
        'cmdSave
        '
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.cmdSave.ShowShortcut = False
        Me.cmdSave.Text = "保存(&S)"
        '
        'mnuSaveAll1
        '
        Me.mnuSaveAll1.Command = Me.cmdSaveAll
        '
        'cmdSaveAll
        '
        Me.cmdSaveAll.Image = CType(resources.GetObject("cmdSaveAll.Image"), System.Drawing.Image)
        Me.cmdSaveAll.Name = "cmdSaveAll"
        Me.cmdSaveAll.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftS
        Me.cmdSaveAll.ShowShortcut = False
        Me.cmdSaveAll.Text = "全部保存(&L)"
        '
        'mnuClosePrj1
        '
        Me.mnuClosePrj1.Command = Me.cmdClosePrj
        '
        'cmdClosePrj
        '
        Me.cmdClosePrj.Name = "cmdClosePrj"
        Me.cmdClosePrj.Text = "关闭项目(&C)"
        '
        'mnuRstAutoBkData1
        '
        Me.mnuRstAutoBkData1.Command = Me.cmdRstAutoBkData
        Me.mnuRstAutoBkData1.Delimiter = True
        '
        'cmdRstAutoBkData
        '
        Me.cmdRstAutoBkData.Name = "cmdRstAutoBkData"
        Me.cmdRstAutoBkData.Text = "自动备份数据恢复(&O)"
        '
        'mnuPrjBackUp1
        '
        Me.mnuPrjBackUp1.Command = Me.cmdPrjBackUp
        '
        'cmdPrjBackUp
        '
        Me.cmdPrjBackUp.Image = CType(resources.GetObject("cmdPrjBackUp.Image"), System.Drawing.Image)
        Me.cmdPrjBackUp.Name = "cmdPrjBackUp"
        Me.cmdPrjBackUp.Text = "数据备份(&B)"
        '
        'mnuPrjRestore1
        '
        Me.mnuPrjRestore1.Command = Me.cmdPrjRestore
        '
        'cmdPrjRestore
        '
        Me.cmdPrjRestore.Name = "cmdPrjRestore"
        Me.cmdPrjRestore.Text = "数据恢复(&R)"
        '
        'mnuInfoPrj1
        '
        Me.mnuInfoPrj1.Command = Me.cmdInfoPrj
        '
        'cmdInfoPrj
        '
        Me.cmdInfoPrj.Image = CType(resources.GetObject("cmdInfoPrj.Image"), System.Drawing.Image)
        Me.cmdInfoPrj.Name = "cmdInfoPrj"
        Me.cmdInfoPrj.Text = "项目信息(&P)"
        '
        'mnuRecFileList1
        '
        Me.mnuRecFileList1.Command = Me.cmdRecFileList
        Me.mnuRecFileList1.Delimiter = True
        '
        'cmdRecFileList
        '
        Me.cmdRecFileList.CommandLinks.Add(Me.mnuRecFirstFile11)
        Me.cmdRecFileList.CommandLinks.Add(Me.mnuRecSecondFile22)
        Me.cmdRecFileList.CommandLinks.Add(Me.mnuRecThirdFile33)
        Me.cmdRecFileList.CommandLinks.Add(Me.mnuRecFourthFile44)
        Me.cmdRecFileList.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdRecFileList.Name = "cmdRecFileList"
        Me.cmdRecFileList.Text = "最近项目列表(&F)"
        '
        'mnuRecFirstFile11
        '
        Me.mnuRecFirstFile11.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.mnuRecFirstFile11.Command = Me.cmdRecFirstFile
        Me.mnuRecFirstFile11.Text = "&1 "
        '
        'cmdRecFirstFile
        '
        Me.cmdRecFirstFile.Enabled = False
        Me.cmdRecFirstFile.Name = "cmdRecFirstFile"
        Me.cmdRecFirstFile.Text = "&1 "
        '
        'mnuRecSecondFile22
        '
        Me.mnuRecSecondFile22.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.mnuRecSecondFile22.Command = Me.cmdRecSecondFile
        '
        'cmdRecSecondFile
        '
        Me.cmdRecSecondFile.Enabled = False
        Me.cmdRecSecondFile.Name = "cmdRecSecondFile"
        Me.cmdRecSecondFile.Text = "&2 "
        '
        'mnuRecThirdFile33
        '
        Me.mnuRecThirdFile33.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.mnuRecThirdFile33.Command = Me.cmdRecThirdFile
        '
        'cmdRecThirdFile
        '
        Me.cmdRecThirdFile.Enabled = False
        Me.cmdRecThirdFile.Name = "cmdRecThirdFile"
        Me.cmdRecThirdFile.Text = "&3 "
        '
        'mnuRecFourthFile44
        '
        Me.mnuRecFourthFile44.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.mnuRecFourthFile44.Command = Me.cmdRecFourthFile
        '
        'cmdRecFourthFile
        '
        Me.cmdRecFourthFile.Enabled = False
        Me.cmdRecFourthFile.Name = "cmdRecFourthFile"
        Me.cmdRecFourthFile.Text = "&4 "
        '
        'mnuExit1
        '
        Me.mnuExit1.Command = Me.cmdExit
        Me.mnuExit1.Delimiter = True
        Me.mnuExit1.Text = "退出(&X)"
        '
        'cmdExit
        '
        Me.cmdExit.Image = CType(resources.GetObject("cmdExit.Image"), System.Drawing.Image)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Text = "退出"
        '
        'cmdDataCenter
        '
        Me.cmdDataCenter.CommandLinks.Add(Me.mnuPreDataOut1)
        Me.cmdDataCenter.CommandLinks.Add(Me.mnuPreDataIn1)
        Me.cmdDataCenter.CommandLinks.Add(Me.mnuCosOut1)
        Me.cmdDataCenter.CommandLinks.Add(Me.mnuCosIn1)
        Me.cmdDataCenter.CommandLinks.Add(Me.mnuFinanceDataIn1)
        Me.cmdDataCenter.CommandLinks.Add(Me.mnuUnitePrj1)
        Me.cmdDataCenter.CommandLinks.Add(Me.mnuCorpGroup1)
        Me.cmdDataCenter.CommandLinks.Add(Me.mnuChkAdj1)
        Me.cmdDataCenter.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdDataCenter.Name = "cmdDataCenter"
        Me.cmdDataCenter.Text = "New Command"
        '
        'mnuPreDataOut1
        '
        Me.mnuPreDataOut1.Command = Me.cmdPreDataOut
        Me.mnuPreDataOut1.Text = "申报表导出..."
        '
        'cmdPreDataOut
        '
        Me.cmdPreDataOut.Name = "cmdPreDataOut"
        Me.cmdPreDataOut.Text = "申报表导出..."
        '
        'mnuPreDataIn1
        '
        Me.mnuPreDataIn1.Command = Me.cmdPreDataIn
        '
        'cmdPreDataIn
        '
        Me.cmdPreDataIn.Image = CType(resources.GetObject("cmdPreDataIn.Image"), System.Drawing.Image)
        Me.cmdPreDataIn.Name = "cmdPreDataIn"
        Me.cmdPreDataIn.Text = "申报表导入..."
        '
        'mnuCosOut1
        '
        Me.mnuCosOut1.Command = Me.cmdCosOut
        Me.mnuCosOut1.Delimiter = True
        Me.mnuCosOut1.Text = "数据导出..."
        '
        'cmdCosOut
        '
        Me.cmdCosOut.Name = "cmdCosOut"
        Me.cmdCosOut.Text = "数据导出"
        '
        'mnuCosIn1
        '
        Me.mnuCosIn1.Command = Me.cmdCosIn
        '
        'cmdCosIn
        '
        Me.cmdCosIn.Name = "cmdCosIn"
        Me.cmdCosIn.Text = "数据导入..."
        '
        'mnuFinanceDataIn1
        '
        Me.mnuFinanceDataIn1.Command = Me.cmdFinanceDataIn
        Me.mnuFinanceDataIn1.Delimiter = True
        '
        'cmdFinanceDataIn
        '
        Me.cmdFinanceDataIn.Name = "cmdFinanceDataIn"
        Me.cmdFinanceDataIn.Text = "财务软件数据导入..."
        '
        'mnuUnitePrj1
        '
        Me.mnuUnitePrj1.Command = Me.cmdUnitePrj
        Me.mnuUnitePrj1.Delimiter = True
        '
        'cmdUnitePrj
        '
        Me.cmdUnitePrj.Name = "cmdUnitePrj"
        Me.cmdUnitePrj.Text = "项目合并..."
        '
        'mnuCorpGroup1
        '
        Me.mnuCorpGroup1.Command = Me.cmdCorpGroup
        Me.mnuCorpGroup1.Text = "集团公司分析..."
        '
        'cmdCorpGroup
        '
        Me.cmdCorpGroup.Name = "cmdCorpGroup"
        Me.cmdCorpGroup.Text = "集团公司..."
        '
        'mnuChkAdj1
        '
        Me.mnuChkAdj1.Command = Me.cmdChkAdj
        Me.mnuChkAdj1.Delimiter = True
        '
        'cmdChkAdj
        '
        Me.cmdChkAdj.Name = "cmdChkAdj"
        Me.cmdChkAdj.Text = "清查调整汇总..."
        '
        'cmdTools
        '
        Me.cmdTools.CommandLinks.Add(Me.mnuCalcTool1)
        Me.cmdTools.CommandLinks.Add(Me.mnuTplTool1)
        Me.cmdTools.CommandLinks.Add(Me.mnuFormularTool1)
        Me.cmdTools.CommandLinks.Add(Me.mnuPriceQuery1)
        Me.cmdTools.CommandLinks.Add(Me.mnuAffixManage1)
        Me.cmdTools.CommandLinks.Add(Me.mnuDocManage1)
        Me.cmdTools.CommandLinks.Add(Me.mnuRestoreAdj1)
        Me.cmdTools.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdTools.Name = "cmdTools"
        Me.cmdTools.Text = "工具(&T)"
        '
        'mnuCalcTool1
        '
        Me.mnuCalcTool1.Command = Me.cmdCalcTool
        '
        'cmdCalcTool
        '
        Me.cmdCalcTool.Image = CType(resources.GetObject("cmdCalcTool.Image"), System.Drawing.Image)
        Me.cmdCalcTool.Name = "cmdCalcTool"
        Me.cmdCalcTool.Text = "计算器(&C)"
        '
        'mnuTplTool1
        '
        Me.mnuTplTool1.Command = Me.cmdTplTool
        '
        'cmdTplTool
        '
        Me.cmdTplTool.Image = CType(resources.GetObject("cmdTplTool.Image"), System.Drawing.Image)
        Me.cmdTplTool.Name = "cmdTplTool"
        Me.cmdTplTool.Text = "修改科目(&S)"
        '
        'mnuFormularTool1
        '
        Me.mnuFormularTool1.Command = Me.cmdFormularTool
        '
        'cmdFormularTool
        '
        Me.cmdFormularTool.Image = CType(resources.GetObject("cmdFormularTool.Image"), System.Drawing.Image)
        Me.cmdFormularTool.Name = "cmdFormularTool"
        Me.cmdFormularTool.Text = "专业公式(&F)"
        '
        'mnuPriceQuery1
        '
        Me.mnuPriceQuery1.Command = Me.cmdPriceQuery
        '
        'cmdPriceQuery
        '
        Me.cmdPriceQuery.Image = CType(resources.GetObject("cmdPriceQuery.Image"), System.Drawing.Image)
        Me.cmdPriceQuery.Name = "cmdPriceQuery"
        Me.cmdPriceQuery.Text = "报价查询(&Q)"
        Me.cmdPriceQuery.Visible = False
        '
        'mnuAffixManage1
        '
        Me.mnuAffixManage1.Command = Me.cmdAffixManage
        Me.mnuAffixManage1.Delimiter = True
        Me.mnuAffixManage1.Text = "附件管理(&A)"
        '
        'cmdAffixManage
        '
        Me.cmdAffixManage.Name = "cmdAffixManage"
        Me.cmdAffixManage.Text = "附件及文档(&D)"
        '
        'mnuDocManage1
        '
        Me.mnuDocManage1.Command = Me.cmdDocManage
        '
        'cmdDocManage
        '
        Me.cmdDocManage.Name = "cmdDocManage"
        Me.cmdDocManage.Text = "文档管理(&D)"
        '
        'mnuRestoreAdj1
        '
        Me.mnuRestoreAdj1.Command = Me.cmdRestoreAdj
        '
        'cmdRestoreAdj
        '
        Me.cmdRestoreAdj.Image = CType(resources.GetObject("cmdRestoreAdj.Image"), System.Drawing.Image)
        Me.cmdRestoreAdj.Name = "cmdRestoreAdj"
        Me.cmdRestoreAdj.Text = "调整恢复(&R)"
        '
        'cmdHelp
        '
        Me.cmdHelp.CommandLinks.Add(Me.mnuZCPGHelp1)
        Me.cmdHelp.CommandLinks.Add(Me.mnuUpdate1)
        Me.cmdHelp.CommandLinks.Add(Me.mnuGoShpm1)
        Me.cmdHelp.CommandLinks.Add(Me.mnuGoSearch1)
        Me.cmdHelp.CommandLinks.Add(Me.mnuAbout1)
        Me.cmdHelp.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Text = "帮助(&H)"
        '
        'mnuZCPGHelp1
        '
        Me.mnuZCPGHelp1.Command = Me.cmdZCPGHelp
        '
        'cmdZCPGHelp
        '
        Me.cmdZCPGHelp.Image = CType(resources.GetObject("cmdZCPGHelp.Image"), System.Drawing.Image)
        Me.cmdZCPGHelp.Name = "cmdZCPGHelp"
        Me.cmdZCPGHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdZCPGHelp.Text = "资产评估系统帮助(&H)"
        '
        'mnuUpdate1
        '
        Me.mnuUpdate1.Command = Me.cmdUpdate
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Image = CType(resources.GetObject("cmdUpdate.Image"), System.Drawing.Image)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Text = "在线升级(&U)"
        '
        'mnuGoShpm1
        '
        Me.mnuGoShpm1.Command = Me.cmdGoShpm
        Me.mnuGoShpm1.Text = "本公司网站(&W)"
        '
        'cmdGoShpm
        '
        Me.cmdGoShpm.Name = "cmdGoShpm"
        Me.cmdGoShpm.Text = "本公司网站"
        '
        'mnuGoSearch1
        '
        Me.mnuGoSearch1.Command = Me.cmdGoSearch
        Me.mnuGoSearch1.Text = "网上搜索(&S)"
        '
        'cmdGoSearch
        '
        Me.cmdGoSearch.Image = CType(resources.GetObject("cmdGoSearch.Image"), System.Drawing.Image)
        Me.cmdGoSearch.Name = "cmdGoSearch"
        Me.cmdGoSearch.Text = "网上搜索"
        '
        'mnuAbout1
        '
        Me.mnuAbout1.Command = Me.cmdAbout
        Me.mnuAbout1.Delimiter = True
        '
        'cmdAbout
        '
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Text = "关于(&A)"
        '
        'cmdWindow
        '
        Me.cmdWindow.CommandLinks.Add(Me.mnuSetMdiToolVis1)
        Me.cmdWindow.CommandLinks.Add(Me.mnuCascade1)
        Me.cmdWindow.CommandLinks.Add(Me.mnuHorizontal_Tile1)
        Me.cmdWindow.CommandLinks.Add(Me.mnuVertical_Tile1)
        Me.cmdWindow.CommandLinks.Add(Me.mnuArrangIco1)
        Me.cmdWindow.CommandLinks.Add(Me.mnuCloseAllDataForm1)
        Me.cmdWindow.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdWindow.Name = "cmdWindow"
        Me.cmdWindow.Text = "窗口(&W)"
        '
        'mnuSetMdiToolVis1
        '
        Me.mnuSetMdiToolVis1.Command = Me.cmdSetMdiToolVis
        '
        'cmdSetMdiToolVis
        '
        Me.cmdSetMdiToolVis.Name = "cmdSetMdiToolVis"
        Me.cmdSetMdiToolVis.Text = "隐藏子窗体工具栏(&S)"
        '
        'mnuCascade1
        '
        Me.mnuCascade1.Command = Me.cmdCascade
        Me.mnuCascade1.Delimiter = True
        '
        'cmdCascade
        '
        Me.cmdCascade.Name = "cmdCascade"
        Me.cmdCascade.Text = "层叠(&C)"
        '
        'mnuHorizontal_Tile1
        '
        Me.mnuHorizontal_Tile1.Command = Me.cmdHorizontal_Tile
        Me.mnuHorizontal_Tile1.Text = "横向平铺(&H)"
        '
        'cmdHorizontal_Tile
        '
        Me.cmdHorizontal_Tile.Name = "cmdHorizontal_Tile"
        Me.cmdHorizontal_Tile.Text = "横向平铺(&H)"
        '
        'mnuVertical_Tile1
        '
        Me.mnuVertical_Tile1.Command = Me.cmdVertical_Tile
        Me.mnuVertical_Tile1.Text = "纵向平铺(&V)"
        '
        'cmdVertical_Tile
        '
        Me.cmdVertical_Tile.Name = "cmdVertical_Tile"
        Me.cmdVertical_Tile.Text = "纵向平铺(&V)"
        '
        'mnuArrangIco1
        '
        Me.mnuArrangIco1.Command = Me.cmdArrangIco
        '
        'cmdArrangIco
        '
        Me.cmdArrangIco.Name = "cmdArrangIco"
        Me.cmdArrangIco.Text = "排列图标(&I)"
        '
        'mnuCloseAllDataForm1
        '
        Me.mnuCloseAllDataForm1.Command = Me.cmdCloseAllDataForm
        Me.mnuCloseAllDataForm1.Delimiter = True
        '
        'cmdCloseAllDataForm
        '
        Me.cmdCloseAllDataForm.Name = "cmdCloseAllDataForm"
        Me.cmdCloseAllDataForm.Text = "全部关闭(&A)"
        '
        'cmdSysPort
        '
        Me.cmdSysPort.Name = "cmdSysPort"
        Me.cmdSysPort.Text = "系统信息导入导出"
        '
        'cmdMergePrj
        '
        Me.cmdMergePrj.Name = "cmdMergePrj"
        Me.cmdMergePrj.Text = "项目合并(&G)"
        Me.cmdMergePrj.Visible = False
        '
        'cmdReArrange
        '
        Me.cmdReArrange.Image = CType(resources.GetObject("cmdReArrange.Image"), System.Drawing.Image)
        Me.cmdReArrange.Name = "cmdReArrange"
        Me.cmdReArrange.Text = "恢复调整"
        Me.cmdReArrange.ToolTipText = "恢复调整"
        '
        'cmdEvaMethod
        '
        Me.cmdEvaMethod.CommandLinks.Add(Me.mnuEvaluateCOS1)
        Me.cmdEvaMethod.CommandLinks.Add(Me.mnuEvaluateMAR1)
        Me.cmdEvaMethod.CommandLinks.Add(Me.mnuEvaluatePFT1)
        Me.cmdEvaMethod.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdEvaMethod.Name = "cmdEvaMethod"
        Me.cmdEvaMethod.Text = "评估方法(&M)"
        '
        'mnuEvaluateCOS1
        '
        Me.mnuEvaluateCOS1.Command = Me.cmdEvaluateCOS
        Me.mnuEvaluateCOS1.Text = "成本法(&C)"
        '
        'cmdEvaluateCOS
        '
        Me.cmdEvaluateCOS.Image = CType(resources.GetObject("cmdEvaluateCOS.Image"), System.Drawing.Image)
        Me.cmdEvaluateCOS.Name = "cmdEvaluateCOS"
        Me.cmdEvaluateCOS.ShowShortcut = False
        Me.cmdEvaluateCOS.Text = "成本法(&C)"
        '
        'mnuEvaluateMAR1
        '
        Me.mnuEvaluateMAR1.Command = Me.cmdEvaluateMAR
        Me.mnuEvaluateMAR1.Text = "市价法(&M)"
        '
        'cmdEvaluateMAR
        '
        Me.cmdEvaluateMAR.Name = "cmdEvaluateMAR"
        Me.cmdEvaluateMAR.Text = "市价法(&M)"
        '
        'mnuEvaluatePFT1
        '
        Me.mnuEvaluatePFT1.Command = Me.cmdEvaluatePFT
        '
        'cmdEvaluatePFT
        '
        Me.cmdEvaluatePFT.Name = "cmdEvaluatePFT"
        Me.cmdEvaluatePFT.Text = "收益法(&P)"
        '
        'cmdReportsCenter
        '
        Me.cmdReportsCenter.CommandLinks.Add(Me.mnuPrintBlank1)
        Me.cmdReportsCenter.CommandLinks.Add(Me.mnuPrintPrj1)
        Me.cmdReportsCenter.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdReportsCenter.Name = "cmdReportsCenter"
        Me.cmdReportsCenter.Text = "报表打印(&P)"
        '
        'mnuPrintBlank1
        '
        Me.mnuPrintBlank1.Command = Me.cmdPrintBlank
        '
        'cmdPrintBlank
        '
        Me.cmdPrintBlank.CommandLinks.Add(Me.mnuPrintBlank_Cos1)
        Me.cmdPrintBlank.CommandLinks.Add(Me.mnuPrintBlank_Mar1)
        Me.cmdPrintBlank.CommandLinks.Add(Me.mnuPrintBlank_Pft1)
        Me.cmdPrintBlank.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.cmdPrintBlank.Name = "cmdPrintBlank"
        Me.cmdPrintBlank.Text = "空表打印(&B)"
        '
        'mnuPrintBlank_Cos1
        '
        Me.mnuPrintBlank_Cos1.Command = Me.cmdPrintBlank_Cos
        '
        'cmdPrintBlank_Cos
        '
        Me.cmdPrintBlank_Cos.Name = "cmdPrintBlank_Cos"
        Me.cmdPrintBlank_Cos.Text = "成本法(&C)"
        '
        'mnuPrintBlank_Mar1
        '
        Me.mnuPrintBlank_Mar1.Command = Me.cmdPrintBlank_Mar
        '
        'cmdPrintBlank_Mar
        '
        Me.cmdPrintBlank_Mar.Name = "cmdPrintBlank_Mar"
        Me.cmdPrintBlank_Mar.Text = "市价法(&M)"
        '
        'mnuPrintBlank_Pft1
        '
        Me.mnuPrintBlank_Pft1.Command = Me.cmdPrintBlank_Pft
        '
        'cmdPrintBlank_Pft
        '
        Me.cmdPrintBlank_Pft.Name = "cmdPrintBlank_Pft"
        Me.cmdPrintBlank_Pft.Text = "收益法(&P)"
        '
        'mnuPrintPrj1
        '
        Me.mnuPrintPrj1.Command = Me.cmdPrintData
        '
        'cmdPrintData
        '
        Me.cmdPrintData.CommandLinks.Add(Me.mnuPrintData_Cos1)
        Me.cmdPrintData.CommandLinks.Add(Me.mnuPrintData_Mar1)
        Me.cmdPrintData.CommandLinks.Add(Me.mnuPrintData_Pft1)
        Me.cmdPrintData.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.cmdPrintData.Name = "cmdPrintData"
        Me.cmdPrintData.Text = "项目打印(&D)"
        '
        'mnuPrintData_Cos1
        '
        Me.mnuPrintData_Cos1.Command = Me.cmdPrintData_Cos
        '
        'cmdPrintData_Cos
        '
        Me.cmdPrintData_Cos.Name = "cmdPrintData_Cos"
        Me.cmdPrintData_Cos.Text = "成本法(&C)"
        '
        'mnuPrintData_Mar1
        '
        Me.mnuPrintData_Mar1.Command = Me.cmdPrintData_Mar
        '
        'cmdPrintData_Mar
        '
        Me.cmdPrintData_Mar.Name = "cmdPrintData_Mar"
        Me.cmdPrintData_Mar.Text = "市价法(&M)"
        '
        'mnuPrintData_Pft1
        '
        Me.mnuPrintData_Pft1.Command = Me.cmdPrintData_Pft
        '
        'cmdPrintData_Pft
        '
        Me.cmdPrintData_Pft.Name = "cmdPrintData_Pft"
        Me.cmdPrintData_Pft.Text = "收益法(&P)"
        '
        'cmdSetting
        '
        Me.cmdSetting.CommandLinks.Add(Me.mnuProtectPrj1)
        Me.cmdSetting.CommandLinks.Add(Me.mnuPersonInf1)
        Me.cmdSetting.CommandLinks.Add(Me.mnuSystemSet1)
        Me.cmdSetting.CommandLinks.Add(Me.mnuSysInfInOut1)
        Me.cmdSetting.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdSetting.Name = "cmdSetting"
        Me.cmdSetting.Text = "设置(&S)"
        '
        'mnuProtectPrj1
        '
        Me.mnuProtectPrj1.Command = Me.cmdProtectPrj
        Me.mnuProtectPrj1.Text = "项目保护(&L)"
        '
        'cmdProtectPrj
        '
        Me.cmdProtectPrj.Name = "cmdProtectPrj"
        Me.cmdProtectPrj.Text = "项目保护(&L)"
        '
        'mnuPersonInf1
        '
        Me.mnuPersonInf1.Command = Me.cmdPersonInf
        '
        'cmdPersonInf
        '
        Me.cmdPersonInf.Image = CType(resources.GetObject("cmdPersonInf.Image"), System.Drawing.Image)
        Me.cmdPersonInf.Name = "cmdPersonInf"
        Me.cmdPersonInf.Text = "人员信息(&P)"
        '
        'mnuSystemSet1
        '
        Me.mnuSystemSet1.Command = Me.cmdSystemSet
        '
        'cmdSystemSet
        '
        Me.cmdSystemSet.Image = CType(resources.GetObject("cmdSystemSet.Image"), System.Drawing.Image)
        Me.cmdSystemSet.Name = "cmdSystemSet"
        Me.cmdSystemSet.Text = "系统设置(S)"
        '
        'mnuSysInfInOut1
        '
        Me.mnuSysInfInOut1.Command = Me.cmdSysInfInOut
        '
        'cmdSysInfInOut
        '
        Me.cmdSysInfInOut.Name = "cmdSysInfInOut"
        Me.cmdSysInfInOut.Text = "系统信息导入导出(&O)"
        '
        'cmdAnnex
        '
        Me.cmdAnnex.CommandLinks.Add(Me.mnuBalanceSheet1)
        Me.cmdAnnex.CommandLinks.Add(Me.mnuPromisesLetter1)
        Me.cmdAnnex.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdAnnex.Name = "cmdAnnex"
        Me.cmdAnnex.Text = "附件(&A)"
        '
        'mnuBalanceSheet1
        '
        Me.mnuBalanceSheet1.Command = Me.cmdBalanceSheet
        '
        'cmdBalanceSheet
        '
        Me.cmdBalanceSheet.Name = "cmdBalanceSheet"
        Me.cmdBalanceSheet.Text = "资产负债表(&B)"
        '
        'mnuPromisesLetter1
        '
        Me.mnuPromisesLetter1.Command = Me.cmdPromisesLetter
        '
        'cmdPromisesLetter
        '
        Me.cmdPromisesLetter.Name = "cmdPromisesLetter"
        Me.cmdPromisesLetter.Text = "承诺函(&P)"
        '
        'cmdDenote
        '
        Me.cmdDenote.CheckAutoToggle = True
        Me.cmdDenote.CommandLinks.Add(Me.mnuDenote_ToolBar1)
        Me.cmdDenote.CommandLinks.Add(Me.mnuDenote_ToolBarText1)
        Me.cmdDenote.CommandLinks.Add(Me.mnuDenote_StatusBar1)
        Me.cmdDenote.CommandLinks.Add(Me.mnuDenote_BrowseMnu1)
        Me.cmdDenote.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.cmdDenote.Name = "cmdDenote"
        Me.cmdDenote.Text = "表示(&N)"
        '
        'mnuDenote_ToolBar1
        '
        Me.mnuDenote_ToolBar1.Command = Me.cmdDenote_ToolBar
        '
        'cmdDenote_ToolBar
        '
        Me.cmdDenote_ToolBar.CheckAutoToggle = True
        Me.cmdDenote_ToolBar.Checked = True
        Me.cmdDenote_ToolBar.Name = "cmdDenote_ToolBar"
        Me.cmdDenote_ToolBar.Text = "工具栏(&T)"
        '
        'mnuDenote_ToolBarText1
        '
        Me.mnuDenote_ToolBarText1.Command = Me.cmdDenote_ToolBarText
        '
        'cmdDenote_ToolBarText
        '
        Me.cmdDenote_ToolBarText.CheckAutoToggle = True
        Me.cmdDenote_ToolBarText.Checked = True
        Me.cmdDenote_ToolBarText.Name = "cmdDenote_ToolBarText"
        Me.cmdDenote_ToolBarText.Text = "工具栏文字(&F)"
        '
        'mnuDenote_StatusBar1
        '
        Me.mnuDenote_StatusBar1.Command = Me.cmdDenote_StatusBar
        '
        'cmdDenote_StatusBar
        '
        Me.cmdDenote_StatusBar.CheckAutoToggle = True
        Me.cmdDenote_StatusBar.Checked = True
        Me.cmdDenote_StatusBar.Name = "cmdDenote_StatusBar"
        Me.cmdDenote_StatusBar.Text = "状态栏(&S)"
        '
        'mnuDenote_BrowseMnu1
        '
        Me.mnuDenote_BrowseMnu1.Command = Me.cmdDenote_BrowseMnu
        '
        'cmdDenote_BrowseMnu
        '
        Me.cmdDenote_BrowseMnu.CheckAutoToggle = True
        Me.cmdDenote_BrowseMnu.Checked = True
        Me.cmdDenote_BrowseMnu.Name = "cmdDenote_BrowseMnu"
        Me.cmdDenote_BrowseMnu.Text = "菜单浏览(&B)"
        '
        'cmdNull
        '
        Me.cmdNull.Enabled = False
        Me.cmdNull.Name = "cmdNull"
        Me.cmdNull.ShowShortcut = False
        Me.cmdNull.ShowTextAsToolTip = False
        Me.cmdNull.Visible = False
        '
        'cmdShouyifa
        '
        Me.cmdShouyifa.Image = CType(resources.GetObject("cmdShouyifa.Image"), System.Drawing.Image)
        Me.cmdShouyifa.Name = "cmdShouyifa"
        Me.cmdShouyifa.ShowShortcut = False
        Me.cmdShouyifa.Text = "收益法(&M)"
        '
        'cmdShijiafa
        '
        Me.cmdShijiafa.Image = CType(resources.GetObject("cmdShijiafa.Image"), System.Drawing.Image)
        Me.cmdShijiafa.Name = "cmdShijiafa"
        Me.cmdShijiafa.ShowShortcut = False
        Me.cmdShijiafa.Text = "市价法(&P)"
        '
        'cmdShenbaoOut
        '
        Me.cmdShenbaoOut.Image = CType(resources.GetObject("cmdShenbaoOut.Image"), System.Drawing.Image)
        Me.cmdShenbaoOut.Name = "cmdShenbaoOut"
        Me.cmdShenbaoOut.ShowShortcut = False
        Me.cmdShenbaoOut.Text = "申报导出"
        '
        'cmdShenbaoIn
        '
        Me.cmdShenbaoIn.Image = CType(resources.GetObject("cmdShenbaoIn.Image"), System.Drawing.Image)
        Me.cmdShenbaoIn.Name = "cmdShenbaoIn"
        Me.cmdShenbaoIn.ShowShortcut = False
        Me.cmdShenbaoIn.Text = "申报导入"
        '
        'cmdMingxiOut
        '
        Me.cmdMingxiOut.Image = CType(resources.GetObject("cmdMingxiOut.Image"), System.Drawing.Image)
        Me.cmdMingxiOut.Name = "cmdMingxiOut"
        Me.cmdMingxiOut.ShowShortcut = False
        Me.cmdMingxiOut.Text = "明细导出"
        '
        'cmdMingxiIn
        '
        Me.cmdMingxiIn.Image = CType(resources.GetObject("cmdMingxiIn.Image"), System.Drawing.Image)
        Me.cmdMingxiIn.Name = "cmdMingxiIn"
        Me.cmdMingxiIn.ShowShortcut = False
        Me.cmdMingxiIn.Text = "明细导入"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'PanelMain
        '
        Me.PanelMain.AllowDrop = True
        Me.PanelMain.BackColor = System.Drawing.SystemColors.HighlightText
        Me.PanelMain.Controls.Add(Me.trvMenuBrowse)
        Me.PanelMain.Controls.Add(Me.ulbReport)
        Me.PanelMain.Controls.Add(Me.ulbData)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelMain.Location = New System.Drawing.Point(0, 0)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(PANELMAIN_MAX_WIDTH, 166)
        Me.PanelMain.TabIndex = 29
        '
        'trvMenuBrowse
        '
        Me.trvMenuBrowse.BackColor = System.Drawing.Color.White
        Me.trvMenuBrowse.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trvMenuBrowse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvMenuBrowse.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.trvMenuBrowse.ForeColor = System.Drawing.Color.Black
        Me.trvMenuBrowse.HideSelection = False
        Me.trvMenuBrowse.ImageIndex = -1
        Me.trvMenuBrowse.Indent = 20
        Me.trvMenuBrowse.ItemHeight = 22
        Me.trvMenuBrowse.Location = New System.Drawing.Point(0, 0)
        Me.trvMenuBrowse.Name = "trvMenuBrowse"
        Me.trvMenuBrowse.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode(MSGTITLE_ZCPG, 41, 41), New System.Windows.Forms.TreeNode("项目", 22, 22, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("新建项目"), New System.Windows.Forms.TreeNode("打开项目"), New System.Windows.Forms.TreeNode("删除项目"), New System.Windows.Forms.TreeNode("全部保存"), New System.Windows.Forms.TreeNode("数据备份"), New System.Windows.Forms.TreeNode("数据恢复"), New System.Windows.Forms.TreeNode("项目关闭")}), New System.Windows.Forms.TreeNode("评估方法", 48, 48, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("成本法", 44, 44), New System.Windows.Forms.TreeNode("市价法", 45, 45), New System.Windows.Forms.TreeNode("收益法", 46, 46)}), New System.Windows.Forms.TreeNode("数据导入/导出", 47, 47, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("申报表导入", 38, 38), New System.Windows.Forms.TreeNode("申报表导出", 37, 37), New System.Windows.Forms.TreeNode("明细表导入", 40, 40, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("成本法导入", 40, 40), New System.Windows.Forms.TreeNode("收益法导入", 40, 40)}), New System.Windows.Forms.TreeNode("明细表导出", 39, 39, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("成本法导出", 39, 39), New System.Windows.Forms.TreeNode("收益法导出", 39, 39)})}), New System.Windows.Forms.TreeNode("项目合并", 51, 51), New System.Windows.Forms.TreeNode("清查调整汇总", 25, 25), New System.Windows.Forms.TreeNode("打印", 31, 31, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("空表打印", 32, 32, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("成本法", 44, 44), New System.Windows.Forms.TreeNode("市价法", 45, 45), New System.Windows.Forms.TreeNode("收益法", 46, 46)}), New System.Windows.Forms.TreeNode("项目打印", 33, 33, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("成本法", 44, 44), New System.Windows.Forms.TreeNode("市价法", 45, 45), New System.Windows.Forms.TreeNode("收益法", 46, 46)}), New System.Windows.Forms.TreeNode("打印机设置")})})
        Me.trvMenuBrowse.SelectedImageIndex = -1
        Me.trvMenuBrowse.Size = New System.Drawing.Size(PANELMAIN_MAX_WIDTH, 166)
        Me.trvMenuBrowse.TabIndex = 3
        '
        'ulbReport
        '
        Me.ulbReport.ActiveColor = System.Drawing.Color.DarkGray
        Me.ulbReport.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ulbReport.Location = New System.Drawing.Point(0, 168)
        Me.ulbReport.Name = "ulbReport"
        Me.ulbReport.SelectColor = System.Drawing.Color.RosyBrown
        Me.ulbReport.Size = New System.Drawing.Size(144, SOFTDOG_CHECK_TIMES)
        Me.ulbReport.TabIndex = 2
        '
        'ulbData
        '
        Me.ulbData.ActiveColor = System.Drawing.Color.DarkGray
        Me.ulbData.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ulbData.Location = New System.Drawing.Point(0, 144)
        Me.ulbData.Name = "ulbData"
        Me.ulbData.SelectColor = System.Drawing.Color.RosyBrown
        Me.ulbData.Size = New System.Drawing.Size(144, SOFTDOG_CHECK_TIMES)
        Me.ulbData.TabIndex = 1
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.Black
        Me.Splitter1.Location = New System.Drawing.Point(PANELMAIN_MAX_WIDTH, 0)
        Me.Splitter1.MinSize = 120
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 166)
        Me.Splitter1.TabIndex = 33
        Me.Splitter1.TabStop = False
        '
        'panTool
        '
        Me.panTool.BackColor = System.Drawing.Color.LightGray
        Me.panTool.Controls.Add(Me.picHide)
        Me.panTool.Controls.Add(Me.C1ToolBar)
        Me.panTool.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTool.Location = New System.Drawing.Point(183, 0)
        Me.panTool.Name = "panTool"
        Me.panTool.Size = New System.Drawing.Size(681, 40)
        Me.panTool.TabIndex = 36
        '
        'picHide
        '
        Me.picHide.BackColor = System.Drawing.Color.LavenderBlush
        Me.picHide.Image = CType(resources.GetObject("picHide.Image"), System.Drawing.Image)
        Me.picHide.Location = New System.Drawing.Point(0, 8)
        Me.picHide.Name = "picHide"
        Me.picHide.Size = New System.Drawing.Size(8, 32)
        Me.picHide.TabIndex = 1
        Me.picHide.TabStop = False
        Me.picHide.Visible = False
        '
        'C1ToolBar
        '
        Me.C1ToolBar.AutoSize = False
        Me.C1ToolBar.BackColor = System.Drawing.Color.Silver
        Me.C1ToolBar.Border.Width = 15
        Me.C1ToolBar.ButtonLayoutHorz = CType(2, C1.Win.C1Command.ButtonLayoutEnum)
        Me.C1ToolBar.ButtonWidth = 55
        Me.C1ToolBar.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar.CommandLinks.Add(Me.tbrNull)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrNewOpen)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrSave)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrSaveAll)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrEvaluateCOS)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrShouyifa)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrShijiafa)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrShenbaoOut)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrShenbaoIn)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrMingxiOut)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrMingxiIn)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrCalcTool)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrPriceQuery)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrFormularTool)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrTplTool)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrRestoreAdj)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrPersonInf)
        Me.C1ToolBar.CommandLinks.Add(Me.tbrSystemSet)
        Me.C1ToolBar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.C1ToolBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar.MinButtonSize = 25
        Me.C1ToolBar.Movable = False
        Me.C1ToolBar.Name = "C1ToolBar"
        Me.C1ToolBar.Size = New System.Drawing.Size(681, 40)
        Me.C1ToolBar.Text = "工具栏"
        '
        'tbrNull
        '
        Me.tbrNull.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.tbrNull.Command = Me.cmdNull
        '
        'tbrNewOpen
        '
        Me.tbrNewOpen.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrNewOpen.Command = Me.cmdNewOpen
        Me.tbrNewOpen.Text = "打开"
        Me.tbrNewOpen.ToolTipText = "新建/打开"
        '
        'tbrSave
        '
        Me.tbrSave.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrSave.Command = Me.cmdSave
        Me.tbrSave.Text = "保存    "
        Me.tbrSave.ToolTipText = "保存"
        '
        'tbrSaveAll
        '
        Me.tbrSaveAll.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrSaveAll.Command = Me.cmdSaveAll
        Me.tbrSaveAll.Text = "全部保存"
        Me.tbrSaveAll.ToolTipText = "全部保存"
        '
        'tbrEvaluateCOS
        '
        Me.tbrEvaluateCOS.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrEvaluateCOS.Command = Me.cmdEvaluateCOS
        Me.tbrEvaluateCOS.Text = "成本法"
        Me.tbrEvaluateCOS.ToolTipText = "成本法"
        '
        'tbrShouyifa
        '
        Me.tbrShouyifa.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrShouyifa.Command = Me.cmdShouyifa
        Me.tbrShouyifa.Text = "收益法"
        Me.tbrShouyifa.ToolTipText = "收益法"
        '
        'tbrShijiafa
        '
        Me.tbrShijiafa.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrShijiafa.Command = Me.cmdShijiafa
        Me.tbrShijiafa.Text = "市价法"
        Me.tbrShijiafa.ToolTipText = "市价法"
        '
        'tbrShenbaoOut
        '
        Me.tbrShenbaoOut.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrShenbaoOut.Command = Me.cmdShenbaoOut
        Me.tbrShenbaoOut.Text = "申报导出"
        Me.tbrShenbaoOut.ToolTipText = "申报表导出"
        '
        'tbrShenbaoIn
        '
        Me.tbrShenbaoIn.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrShenbaoIn.Command = Me.cmdShenbaoIn
        Me.tbrShenbaoIn.Text = "申报导入"
        Me.tbrShenbaoIn.ToolTipText = "申报表导入"
        '
        'tbrMingxiOut
        '
        Me.tbrMingxiOut.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrMingxiOut.Command = Me.cmdMingxiOut
        Me.tbrMingxiOut.ToolTipText = "明细表导出"
        '
        'tbrMingxiIn
        '
        Me.tbrMingxiIn.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrMingxiIn.Command = Me.cmdMingxiIn
        Me.tbrMingxiIn.ToolTipText = "明细表导入"
        '
        'tbrCalcTool
        '
        Me.tbrCalcTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrCalcTool.Command = Me.cmdCalcTool
        Me.tbrCalcTool.Text = "计算器"
        Me.tbrCalcTool.ToolTipText = "计算器"
        '
        'tbrPriceQuery
        '
        Me.tbrPriceQuery.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrPriceQuery.Command = Me.cmdPriceQuery
        Me.tbrPriceQuery.Text = "报价查询"
        Me.tbrPriceQuery.ToolTipText = "报价查询"
        '
        'tbrFormularTool
        '
        Me.tbrFormularTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrFormularTool.Command = Me.cmdFormularTool
        Me.tbrFormularTool.Text = "专业公式"
        Me.tbrFormularTool.ToolTipText = "专业公式"
        '
        'tbrTplTool
        '
        Me.tbrTplTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrTplTool.Command = Me.cmdTplTool
        Me.tbrTplTool.Text = "修改科目"
        Me.tbrTplTool.ToolTipText = "修改科目"
        '
        'tbrRestoreAdj
        '
        Me.tbrRestoreAdj.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrRestoreAdj.Command = Me.cmdRestoreAdj
        Me.tbrRestoreAdj.Text = "调整恢复"
        Me.tbrRestoreAdj.ToolTipText = "调整恢复"
        '
        'tbrPersonInf
        '
        Me.tbrPersonInf.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrPersonInf.Command = Me.cmdPersonInf
        Me.tbrPersonInf.Text = "人员信息"
        Me.tbrPersonInf.ToolTipText = "人员信息"
        '
        'tbrSystemSet
        '
        Me.tbrSystemSet.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.tbrSystemSet.Command = Me.cmdSystemSet
        Me.tbrSystemSet.Text = "系统设置"
        Me.tbrSystemSet.ToolTipText = "系统设置"
        '
        'Timer1
        '
        Me.Timer1.Interval = 3000
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuProject, Me.mnuEvaMethod, Me.mnuDataCenter, Me.mnuReportsCenter, Me.mnuDGDataHandle, Me.mnuAnnex, Me.mnuSetting, Me.mnuTools, Me.mnuDenote, Me.mnuWindow, Me.mnuHelp})
        '
        'mnuProject
        '
        Me.mnuProject.Index = 0
        Me.mnuProject.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewOpen, Me.mnuOpen, Me.mnuDel, Me.mnuSave, Me.mnuSaveAll, Me.mnuClosePrj, Me.MenuItem5, Me.mnuPrjBackUp, Me.mnuPrjRestore, Me.mnuInfoPrj, Me.MenuItem19, Me.mnuRecFileList, Me.mnuRstAutoBkData, Me.MenuItem21, Me.mnuExit})
        Me.mnuProject.Text = "项目(&F)"
        '
        'mnuNewOpen
        '
        Me.mnuNewOpen.Index = 0
        Me.mnuNewOpen.Text = "新建项目(&N)"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 1
        Me.mnuOpen.Text = "打开项目(&O)"
        '
        'mnuDel
        '
        Me.mnuDel.Index = 2
        Me.mnuDel.Text = "删除项目(&D)"
        '
        'mnuSave
        '
        Me.mnuSave.Index = 3
        Me.mnuSave.Text = "保存(&S)"
        '
        'mnuSaveAll
        '
        Me.mnuSaveAll.Index = 4
        Me.mnuSaveAll.Text = "全部保存(&L)"
        '
        'mnuClosePrj
        '
        Me.mnuClosePrj.Index = 5
        Me.mnuClosePrj.Text = "关闭项目(&C)"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 6
        Me.MenuItem5.Text = "-"
        '
        'mnuPrjBackUp
        '
        Me.mnuPrjBackUp.Index = 7
        Me.mnuPrjBackUp.Text = "数据备份(&B)"
        '
        'mnuPrjRestore
        '
        Me.mnuPrjRestore.Index = 8
        Me.mnuPrjRestore.Text = "数据恢复(&R)"
        '
        'mnuInfoPrj
        '
        Me.mnuInfoPrj.Index = 9
        Me.mnuInfoPrj.Text = "项目信息(&P)"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 10
        Me.MenuItem19.Text = "-"
        '
        'mnuRecFileList
        '
        Me.mnuRecFileList.Index = 11
        Me.mnuRecFileList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRecFirstFile, Me.mnuRecSecondFile, Me.mnuRecThirdFile, Me.mnuRecFourthFile})
        Me.mnuRecFileList.Text = "最近项目列表(&F)"
        '
        'mnuRecFirstFile
        '
        Me.mnuRecFirstFile.Index = 0
        Me.mnuRecFirstFile.Text = "&1 "
        '
        'mnuRecSecondFile
        '
        Me.mnuRecSecondFile.Index = 1
        Me.mnuRecSecondFile.Text = "&2 "
        '
        'mnuRecThirdFile
        '
        Me.mnuRecThirdFile.Index = 2
        Me.mnuRecThirdFile.Text = "&3 "
        '
        'mnuRecFourthFile
        '
        Me.mnuRecFourthFile.Index = 3
        Me.mnuRecFourthFile.Text = "&4 "
        '
        'mnuRstAutoBkData
        '
        Me.mnuRstAutoBkData.Index = 12
        Me.mnuRstAutoBkData.Text = "自动备份数据恢复(&O)"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 13
        Me.MenuItem21.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 14
        Me.mnuExit.Text = "退出(&X)"
        '
        'mnuEvaMethod
        '
        Me.mnuEvaMethod.Index = 1
        Me.mnuEvaMethod.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEvaluateCOS, Me.mnuEvaluateMAR, Me.mnuEvaluatePFT})
        Me.mnuEvaMethod.Text = "评估方法(&E)"
        '
        'mnuEvaluateCOS
        '
        Me.mnuEvaluateCOS.Index = 0
        Me.mnuEvaluateCOS.Text = "成本法(&C)"
        '
        'mnuEvaluateMAR
        '
        Me.mnuEvaluateMAR.Index = 1
        Me.mnuEvaluateMAR.Text = "市价法(&M)"
        '
        'mnuEvaluatePFT
        '
        Me.mnuEvaluatePFT.Index = 2
        Me.mnuEvaluatePFT.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuParaSetting, Me.mnuProceed})
        Me.mnuEvaluatePFT.Text = "收益法"
        '
        'mnuParaSetting
        '
        Me.mnuParaSetting.Index = 0
        Me.mnuParaSetting.Text = "收益法参数设置"
        '
        'mnuProceed
        '
        Me.mnuProceed.Index = 1
        Me.mnuProceed.Text = "收益法表(&P)"
        '
        'mnuDataCenter
        '
        Me.mnuDataCenter.Index = 2
        Me.mnuDataCenter.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPreDataOut, Me.mnuPreDataIn, Me.MenuItem36, Me.mnuCosOut, Me.mnuCosIn, Me.MenuItem39, Me.mnuCosAllOut, Me.MenuItem3, Me.mnuFinanceDataIn, Me.MenuItem2, Me.mnuImportGZDG, Me.MenuItem41, Me.mnuUnitePrj, Me.mnuCorpGroup, Me.MenuItem44, Me.mnuChkAdj})
        Me.mnuDataCenter.Text = "数据处理(&D)"
        '
        'mnuPreDataOut
        '
        Me.mnuPreDataOut.Index = 0
        Me.mnuPreDataOut.Text = "申报表导出..."
        '
        'mnuPreDataIn
        '
        Me.mnuPreDataIn.Index = 1
        Me.mnuPreDataIn.Text = "申报表导入..."
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 2
        Me.MenuItem36.Text = "-"
        '
        'mnuCosOut
        '
        Me.mnuCosOut.Index = 3
        Me.mnuCosOut.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCostOut, Me.MenuItem6, Me.mnuIncomeOut})
        Me.mnuCosOut.Text = "明细表导出..."
        '
        'mnuCostOut
        '
        Me.mnuCostOut.Index = 0
        Me.mnuCostOut.Text = "成本法"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "-"
        '
        'mnuIncomeOut
        '
        Me.mnuIncomeOut.Index = 2
        Me.mnuIncomeOut.Text = "收益法"
        '
        'mnuCosIn
        '
        Me.mnuCosIn.Index = 4
        Me.mnuCosIn.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCostIn, Me.MenuItem4, Me.mnuIncomeIn})
        Me.mnuCosIn.Text = "明细表导入..."
        '
        'mnuCostIn
        '
        Me.mnuCostIn.Index = 0
        Me.mnuCostIn.Text = "成本法"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.Text = "-"
        '
        'mnuIncomeIn
        '
        Me.mnuIncomeIn.Index = 2
        Me.mnuIncomeIn.Text = "收益法"
        '
        'MenuItem39
        '
        Me.MenuItem39.Index = 5
        Me.MenuItem39.Text = "-"
        '
        'mnuCosAllOut
        '
        Me.mnuCosAllOut.Index = 6
        Me.mnuCosAllOut.Text = "上报表导出"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 7
        Me.MenuItem3.Text = "-"
        '
        'mnuFinanceDataIn
        '
        Me.mnuFinanceDataIn.Index = 8
        Me.mnuFinanceDataIn.Text = "财务软件数据导入..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 9
        Me.MenuItem2.Text = "-"
        '
        'mnuImportGZDG
        '
        Me.mnuImportGZDG.Index = 10
        Me.mnuImportGZDG.Text = "工作底稿数据导入..."
        '
        'MenuItem41
        '
        Me.MenuItem41.Index = 11
        Me.MenuItem41.Text = "-"
        '
        'mnuUnitePrj
        '
        Me.mnuUnitePrj.Index = 12
        Me.mnuUnitePrj.Text = "项目合并..."
        '
        'mnuCorpGroup
        '
        Me.mnuCorpGroup.Index = 13
        Me.mnuCorpGroup.Text = "集团公司分析..."
        '
        'MenuItem44
        '
        Me.MenuItem44.Index = 14
        Me.MenuItem44.Text = "-"
        '
        'mnuChkAdj
        '
        Me.mnuChkAdj.Index = 15
        Me.mnuChkAdj.Text = "清查调整汇总..."
        '
        'mnuReportsCenter
        '
        Me.mnuReportsCenter.Index = 3
        Me.mnuReportsCenter.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPrintBlank, Me.mnuPrintPrjData, Me.mnuPrintDialog})
        Me.mnuReportsCenter.Text = "报表打印(&P)"
        '
        'mnuPrintBlank
        '
        Me.mnuPrintBlank.Index = 0
        Me.mnuPrintBlank.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPrintBlank_Cos, Me.mnuPrintBlank_Mar, Me.mnuPrintBlank_Pft})
        Me.mnuPrintBlank.Text = "空表打印(&B)"
        '
        'mnuPrintBlank_Cos
        '
        Me.mnuPrintBlank_Cos.Index = 0
        Me.mnuPrintBlank_Cos.Text = "成本法(&C)"
        '
        'mnuPrintBlank_Mar
        '
        Me.mnuPrintBlank_Mar.Index = 1
        Me.mnuPrintBlank_Mar.Text = "市价法(&M)"
        '
        'mnuPrintBlank_Pft
        '
        Me.mnuPrintBlank_Pft.Index = 2
        Me.mnuPrintBlank_Pft.Text = "收益法(&P)"
        '
        'mnuPrintPrjData
        '
        Me.mnuPrintPrjData.Index = 1
        Me.mnuPrintPrjData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPrintData_Cos, Me.mnuPrintData_Mar, Me.mnuPrintData_Pft})
        Me.mnuPrintPrjData.Text = "项目打印(&D)"
        '
        'mnuPrintData_Cos
        '
        Me.mnuPrintData_Cos.Index = 0
        Me.mnuPrintData_Cos.Text = "成本法(&C)"
        '
        'mnuPrintData_Mar
        '
        Me.mnuPrintData_Mar.Index = 1
        Me.mnuPrintData_Mar.Text = "市价法(&M)"
        '
        'mnuPrintData_Pft
        '
        Me.mnuPrintData_Pft.Index = 2
        Me.mnuPrintData_Pft.Text = "收益法(&P)"
        '
        'mnuPrintDialog
        '
        Me.mnuPrintDialog.Index = 2
        Me.mnuPrintDialog.Text = "打印机设置(&O)"
        '
        'mnuDGDataHandle
        '
        Me.mnuDGDataHandle.Index = 4
        Me.mnuDGDataHandle.Text = "工作底稿(&G)"
        '
        'mnuAnnex
        '
        Me.mnuAnnex.Index = 5
        Me.mnuAnnex.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBalanceSheet, Me.mnuPromisesLetter})
        Me.mnuAnnex.Text = "附件(&A)"
        '
        'mnuBalanceSheet
        '
        Me.mnuBalanceSheet.Index = 0
        Me.mnuBalanceSheet.Text = "资产负债表(&B)"
        '
        'mnuPromisesLetter
        '
        Me.mnuPromisesLetter.Index = 1
        Me.mnuPromisesLetter.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPromisesLetterA, Me.mnuPromisesLetterB})
        Me.mnuPromisesLetter.Text = "承诺函(&P)"
        '
        'mnuPromisesLetterA
        '
        Me.mnuPromisesLetterA.Index = 0
        Me.mnuPromisesLetterA.Text = "资产评估机构及注册资产评估师承诺函"
        '
        'mnuPromisesLetterB
        '
        Me.mnuPromisesLetterB.Index = 1
        Me.mnuPromisesLetterB.Text = "资产评估委托方承诺函"
        '
        'mnuSetting
        '
        Me.mnuSetting.Index = 6
        Me.mnuSetting.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuProtectPrj, Me.mnuPersonInf, Me.mnuSystemSet, Me.mnuSysInfInOut})
        Me.mnuSetting.Text = "设置(&S)"
        '
        'mnuProtectPrj
        '
        Me.mnuProtectPrj.Index = 0
        Me.mnuProtectPrj.Text = "项目保护(&L)"
        '
        'mnuPersonInf
        '
        Me.mnuPersonInf.Index = 1
        Me.mnuPersonInf.Text = "人员信息(&P)"
        '
        'mnuSystemSet
        '
        Me.mnuSystemSet.Index = 2
        Me.mnuSystemSet.Text = "系统设置(S)"
        '
        'mnuSysInfInOut
        '
        Me.mnuSysInfInOut.Index = 3
        Me.mnuSysInfInOut.Text = "系统信息导入导出(&O)"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 7
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCalcTool, Me.mnuTplTool, Me.mnuFormularTool, Me.mnuPriceQuery, Me.mnuTableEdit, Me.MenuItem64, Me.mnuAffixManage, Me.mnuReassessment, Me.mnuModelEdit, Me.mnuRestoreAdj, Me.mnuTblEdit})
        Me.mnuTools.Text = "工具(&T)"
        '
        'mnuCalcTool
        '
        Me.mnuCalcTool.Index = 0
        Me.mnuCalcTool.Text = "计算器(&C)"
        '
        'mnuTplTool
        '
        Me.mnuTplTool.Index = 1
        Me.mnuTplTool.Text = "修改科目(&S)"
        '
        'mnuFormularTool
        '
        Me.mnuFormularTool.Index = 2
        Me.mnuFormularTool.Text = "专业公式(&F)"
        '
        'mnuPriceQuery
        '
        Me.mnuPriceQuery.Index = 3
        Me.mnuPriceQuery.Text = "报价查询(&Q)"
        '
        'mnuTableEdit
        '
        Me.mnuTableEdit.Index = 4
        Me.mnuTableEdit.Text = "收益法表结构编辑"
        '
        'MenuItem64
        '
        Me.MenuItem64.Index = 5
        Me.MenuItem64.Text = "-"
        '
        'mnuAffixManage
        '
        Me.mnuAffixManage.Index = 6
        Me.mnuAffixManage.Text = "附件管理(&A)"
        Me.mnuAffixManage.Visible = False
        '
        'mnuReassessment
        '
        Me.mnuReassessment.Index = 7
        Me.mnuReassessment.Text = "评估报告生成"
        '
        'mnuModelEdit
        '
        Me.mnuModelEdit.Index = 8
        Me.mnuModelEdit.Text = "报告模板编辑"
        '
        'mnuRestoreAdj
        '
        Me.mnuRestoreAdj.Index = 9
        Me.mnuRestoreAdj.Text = "调整恢复(&R)"
        '
        'mnuTblEdit
        '
        Me.mnuTblEdit.Index = 10
        Me.mnuTblEdit.Text = "科目编辑(&E)"
        '
        'mnuDenote
        '
        Me.mnuDenote.Index = 8
        Me.mnuDenote.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDenote_ToolBar, Me.mnuDenote_ToolBarText, Me.mnuDenote_StatusBar, Me.mnuDenote_BrowseMnu})
        Me.mnuDenote.Text = "表示(&N)"
        '
        'mnuDenote_ToolBar
        '
        Me.mnuDenote_ToolBar.Checked = True
        Me.mnuDenote_ToolBar.Index = 0
        Me.mnuDenote_ToolBar.Text = "工具栏(&T)"
        '
        'mnuDenote_ToolBarText
        '
        Me.mnuDenote_ToolBarText.Index = 1
        Me.mnuDenote_ToolBarText.Text = "工具栏文字(&F)"
        '
        'mnuDenote_StatusBar
        '
        Me.mnuDenote_StatusBar.Checked = True
        Me.mnuDenote_StatusBar.Index = 2
        Me.mnuDenote_StatusBar.Text = "状态栏(&S)"
        '
        'mnuDenote_BrowseMnu
        '
        Me.mnuDenote_BrowseMnu.Index = 3
        Me.mnuDenote_BrowseMnu.Text = "菜单浏览(&B)"
        '
        'mnuWindow
        '
        Me.mnuWindow.Index = 9
        Me.mnuWindow.MdiList = True
        Me.mnuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSetMdiToolVis, Me.MenuItem69, Me.mnuCascade, Me.mnuHorizontal_Tile, Me.mnuVertical_Tile, Me.mnuArrangIco, Me.MenuItem74, Me.mnuCloseAllDataForm})
        Me.mnuWindow.Text = "窗口(&W)"
        '
        'mnuSetMdiToolVis
        '
        Me.mnuSetMdiToolVis.Index = 0
        Me.mnuSetMdiToolVis.Text = "隐藏子窗体工具栏(&S)"
        '
        'MenuItem69
        '
        Me.MenuItem69.Index = 1
        Me.MenuItem69.Text = "-"
        '
        'mnuCascade
        '
        Me.mnuCascade.Index = 2
        Me.mnuCascade.Text = "层叠(&C)"
        '
        'mnuHorizontal_Tile
        '
        Me.mnuHorizontal_Tile.Index = 3
        Me.mnuHorizontal_Tile.Text = "横向平铺(&H)"
        '
        'mnuVertical_Tile
        '
        Me.mnuVertical_Tile.Index = 4
        Me.mnuVertical_Tile.Text = "纵向平铺(&V)"
        '
        'mnuArrangIco
        '
        Me.mnuArrangIco.Index = 5
        Me.mnuArrangIco.Text = "排列图标(&I)"
        '
        'MenuItem74
        '
        Me.MenuItem74.Index = 6
        Me.MenuItem74.Text = "-"
        '
        'mnuCloseAllDataForm
        '
        Me.mnuCloseAllDataForm.Index = 7
        Me.mnuCloseAllDataForm.Text = "全部关闭(&A)"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 10
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuZCPGHelp, Me.mnuUpdate, Me.mnuGoShpm, Me.mnuNetZcpgNumInfo, Me.mnuGoSearch, Me.MenuItem80, Me.mnuAbout})
        Me.mnuHelp.Text = "帮助(&H)"
        '
        'mnuZCPGHelp
        '
        Me.mnuZCPGHelp.Index = 0
        Me.mnuZCPGHelp.Text = "资产评估系统帮助(&H)"
        '
        'mnuUpdate
        '
        Me.mnuUpdate.Index = 1
        Me.mnuUpdate.Text = "在线升级(&U)"
        Me.mnuUpdate.Visible = False
        '
        'mnuGoShpm
        '
        Me.mnuGoShpm.Index = 2
        Me.mnuGoShpm.Text = "本公司网站(&W)"
        '
        'mnuNetZcpgNumInfo
        '
        Me.mnuNetZcpgNumInfo.Index = 3
        Me.mnuNetZcpgNumInfo.Text = "登录人数(&D)"
        Me.mnuNetZcpgNumInfo.Visible = False
        '
        'mnuGoSearch
        '
        Me.mnuGoSearch.Index = 4
        Me.mnuGoSearch.Text = "网上搜索(&S)"
        Me.mnuGoSearch.Visible = False
        '
        'MenuItem80
        '
        Me.MenuItem80.Index = 5
        Me.MenuItem80.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 6
        Me.mnuAbout.Text = "关于(&A)"
        '
        'Timer2
        '
        Me.Timer2.Interval = 3000
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(864, 186)
        Me.Controls.Add(Me.panTool)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.pnlStb_Psb)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = MSGTITLE_ZCPG
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlStb_Psb.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMain.ResumeLayout(False)
        Me.panTool.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
