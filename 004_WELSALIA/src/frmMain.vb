' Declares the controls and private state of the application's main form. These are designer-owned
' command, menu, toolbar, timer, tree and layout fields, followed by message texts, window-state
' names, intervals, counters and form references for the rest of the class. The form carries two
' command systems side by side: C1 commands with their links, and a classic MainMenu made of
' MenuItem entries. Every control field is WithEvents, so handlers declared with Handles clauses
' attach to them automatically. Option Strict Off allows late binding and implicit narrowing
' conversions, so type mismatches involving these fields show up at run time instead of compile
' time.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Drawing.Printing
Imports C1.Win.C1Command
Imports C1.Win.C1Chart
Imports ForPrint

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码 "
    ''' <summary>
    ''' Assigning a new object to a WithEvents field detaches Handles-clause handlers from the old
    ''' object and attaches them to the new one. In the C1Command model a C1Command carries the
    ''' action and its enabled or checked state. A C1CommandLink only places a command on a
    ''' particular menu or toolbar, so several links can share one command and stay in step.
    ''' </summary>
    Friend WithEvents mnuPrintData_Cos1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrSave As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrSaveAll As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrCalcTool As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbrTplTool As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrRestoreAdj As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' A ProgressBar's Value must stay between Minimum and Maximum, or the setter throws
    ''' ArgumentOutOfRangeException. Code that steps it must reset or clamp the value first.
    ''' </summary>
    Friend WithEvents psbAddData As System.Windows.Forms.ProgressBar
    Friend WithEvents tbrNull As C1.Win.C1Command.C1CommandLink
    Friend WithEvents lblStatus1 As System.Windows.Forms.Label
    Friend WithEvents lblStatus2 As System.Windows.Forms.Label
    ''' <summary>
    ''' A name stem can appear in up to four forms: tbr-prefixed and 1-suffixed C1CommandLinks, a
    ''' cmd-prefixed C1Command and an mnu-prefixed classic MenuItem. The MenuItem is a separate
    ''' object, so disabling the C1 command leaves it enabled.
    ''' </summary>
    Friend WithEvents tbrPersonInf As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrSystemSet As C1.Win.C1Command.C1CommandLink
    Friend WithEvents pnlStb_Psb As System.Windows.Forms.Panel
    Friend WithEvents tbrEvaluateCOS As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrFormularTool As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrPriceQuery As C1.Win.C1Command.C1CommandLink
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    ''' <summary>
    ''' A C1CommandMenu owns a submenu of command links instead of performing one action, so each
    ''' C1CommandMenu field acts as a dropdown parent for other commands.
    ''' </summary>
    Friend WithEvents cmdAnnex As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdBalanceSheet As C1.Win.C1Command.C1Command
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents ulbReport As UserLabel
    Friend WithEvents ulbData As UserLabel
    ''' <summary>
    ''' A Splitter resizes the control docked on the same edge just before it in docking order.
    ''' Reordering controls in the designer changes which panel it drags.
    ''' </summary>
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents panTool As System.Windows.Forms.Panel
    Friend WithEvents picHide As System.Windows.Forms.PictureBox
    Friend WithEvents C1ToolBar As C1.Win.C1Command.C1ToolBar
    ''' <summary>
    ''' Four separate fixed-position commands, first through fourth. A fifth position would need
    ''' another declared command and its own link.
    ''' </summary>
    Friend WithEvents cmdRecFirstFile As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRecSecondFile As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRecThirdFile As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRecFourthFile As C1.Win.C1Command.C1Command
    ''' <summary>
    ''' The C1CommandHolder owns the form's C1Command objects. Commands have to belong to it before
    ''' C1 menus and toolbars can reach them.
    ''' </summary>
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSaveAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAbout As C1.Win.C1Command.C1Command
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop. Its handler can
    ''' touch controls directly, but long work inside it freezes the form until it returns.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cmdCosOut As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPromisesLetter As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDenote As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdCosIn As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDenote_ToolBar As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDenote_StatusBar As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClosePrj As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDenote_BrowseMnu As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSysPort As C1.Win.C1Command.C1Command
    Friend WithEvents tbrNewOpen As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdNull As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAffixManage As C1.Win.C1Command.C1Command
    Friend WithEvents mnuSysInfInOut As System.Windows.Forms.MenuItem
    Friend WithEvents cmdPrintData_Pft As C1.Win.C1Command.C1Command
    Friend WithEvents cmdProtectPrj As C1.Win.C1Command.C1Command
    '==================================================================
    'ZCPG.exe 启动保护
    '==================================================================
    Friend WithEvents mnuSystemSet As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNetZcpgNumInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDGDataHandle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReassessment As System.Windows.Forms.MenuItem
    '==================================================================
    Friend WithEvents mnuModelEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTblEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRestoreAdj As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintDialog As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCosAllOut As System.Windows.Forms.MenuItem
    Friend WithEvents cmdMingxiIn As C1.Win.C1Command.C1Command
    Friend WithEvents tbrMingxiIn As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdMingxiOut As C1.Win.C1Command.C1Command
    Friend WithEvents tbrMingxiOut As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShenbaoIn As C1.Win.C1Command.C1Command
    Friend WithEvents tbrShenbaoIn As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShenbaoOut As C1.Win.C1Command.C1Command
    Friend WithEvents cmdMergePrj As C1.Win.C1Command.C1Command
    Friend WithEvents tbrShenbaoOut As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrShijiafa As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbrShouyifa As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShijiafa As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDocManage As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShouyifa As C1.Win.C1Command.C1Command
    ''' <summary>
    ''' A second timer with its own Interval and Enabled state, independent of Timer1. Ticks are
    ''' delivered only when the message loop is free, so a slow handler does not get overlapping
    ''' Ticks.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer

    Friend WithEvents cmdFinanceDataIn As C1.Win.C1Command.C1Command
    Friend WithEvents mnuPromisesLetterB As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A TreeView raises BeforeSelect and then AfterSelect. The event's Node is the chosen node,
    ''' and SelectedNode stays Nothing until a node is selected.
    ''' </summary>
    Friend WithEvents trvMenuBrowse As System.Windows.Forms.TreeView

    Friend WithEvents cmdRstAutoBkData As C1.Win.C1Command.C1Command
    Friend WithEvents mnuPromisesLetterA As System.Windows.Forms.MenuItem
    Friend WithEvents mnuParaSetting As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProceed As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTableEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIncomeIn As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCostIn As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdReArrange As C1.Win.C1Command.C1Command
    Friend WithEvents mnuIncomeOut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCostOut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportGZDG As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAffixManage As System.Windows.Forms.MenuItem
    Friend WithEvents cmdDenote_ToolBarText As C1.Win.C1Command.C1Command
    Friend WithEvents mnuPriceQuery As System.Windows.Forms.MenuItem
    Friend WithEvents cmdPriceQuery As C1.Win.C1Command.C1Command
    Friend WithEvents mnuFormularTool As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTplTool As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A classic MainMenu shows only once it is assigned to the form's Menu property. Its MenuItem
    ''' entries fire their own Click events separately from any C1 command with a similar name.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents cmdWindow As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mnuCalcTool As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProject As System.Windows.Forms.MenuItem
    Friend WithEvents cmdHorizontal_Tile As C1.Win.C1Command.C1Command
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPersonInf As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProtectPrj As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetting As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuZCPGHelp1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPersonInf As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSystemSet As C1.Win.C1Command.C1Command
    Friend WithEvents mnuRestoreAdj1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuPromisesLetter As System.Windows.Forms.MenuItem
    Friend WithEvents cmdPrintData_Mar As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSysInfInOut As C1.Win.C1Command.C1Command
    Friend WithEvents cmdVertical_Tile As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTools As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mnuBalanceSheet As System.Windows.Forms.MenuItem
    Friend WithEvents cmdTplTool As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFormularTool As C1.Win.C1Command.C1Command
    Friend WithEvents mnuAnnex As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPromisesLetter1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCalcTool As C1.Win.C1Command.C1Command
    Friend WithEvents mnuUpdate1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuDocManage1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mnuBalanceSheet1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRestoreAdj As C1.Win.C1Command.C1Command
    Friend WithEvents mnuSysInfInOut1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPrintData_Cos As C1.Win.C1Command.C1Command
    Friend WithEvents mnuSystemSet1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuPersonInf1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuProtectPrj1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintData_Pft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintData_Mar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintData_Cos As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintPrjData As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAffixManage1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuPrintBlank_Pft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGoShpm1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuPrintBlank_Mar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintBlank_Cos As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem39 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPriceQuery1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCascade As C1.Win.C1Command.C1Command
    Friend WithEvents mnuGoSearch1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents MenuItem41 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintBlank As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormularTool1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuAbout1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuTplTool1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuReportsCenter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcTool1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuPrintData_Pft1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuZCPGHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCloseAllDataForm As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintData_Mar1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuUpdate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintBlank_Mar1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuPrintBlank_Pft1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPrintData As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents MenuItem44 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuArrangIco As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintPrj1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPrintBlank_Pft As C1.Win.C1Command.C1Command
    Friend WithEvents mnuGoShpm As System.Windows.Forms.MenuItem
    Friend WithEvents cmdPrintBlank_Mar As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrintBlank_Cos As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrintBlank As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mnuGoSearch As System.Windows.Forms.MenuItem
    Friend WithEvents cmdReportsCenter As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdChkAdj As C1.Win.C1Command.C1Command
    Friend WithEvents cmdEvaluatePFT As C1.Win.C1Command.C1Command
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents cmdEvaluateMAR As C1.Win.C1Command.C1Command
    Friend WithEvents mnuVertical_Tile As System.Windows.Forms.MenuItem
    Friend WithEvents cmdEvaluateCOS As C1.Win.C1Command.C1Command
    Friend WithEvents mnuSetMdiToolVis1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEvaMethod As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdSetMdiToolVis As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCorpGroup As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUnitePrj As C1.Win.C1Command.C1Command
    Friend WithEvents mnuCascade1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mnuNewOpen1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents MenuItem64 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdPreDataIn As C1.Win.C1Command.C1Command
    Friend WithEvents MenuItem80 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHorizontal_Tile1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPreDataOut As C1.Win.C1Command.C1Command
    Friend WithEvents mnuHorizontal_Tile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem74 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdDataCenter As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mnuVertical_Tile1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRecFileList As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdInfoPrj As C1.Win.C1Command.C1Command
    Friend WithEvents mnuArrangIco1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPrjRestore As C1.Win.C1Command.C1Command
    Friend WithEvents cmdArrangIco As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrjBackUp As C1.Win.C1Command.C1Command
    Friend WithEvents cmdNewOpen As C1.Win.C1Command.C1Command
    Friend WithEvents mnuCloseAllDataForm1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPrj As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mnuCascade As System.Windows.Forms.MenuItem
    Friend WithEvents cmdGoSearch As C1.Win.C1Command.C1Command

    Friend WithEvents cmdGoShpm As C1.Win.C1Command.C1Command
    Friend WithEvents mnuWindow As System.Windows.Forms.MenuItem
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents MenuItem69 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdUpdate As C1.Win.C1Command.C1Command
    Friend WithEvents mnuSetMdiToolVis As System.Windows.Forms.MenuItem
    Friend WithEvents cmdZCPGHelp As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCloseAllDataForm As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSetting As C1.Win.C1Command.C1CommandMenu

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
#End Region

    ''' <summary>
    ''' These strings equal the member names of FormWindowState. A stored value such as "Maximized"
    ''' can therefore become the enum again through [Enum].Parse(GetType(FormWindowState), value),
    ''' or be matched against WindowState.ToString(). Any other text fails that parse.
    ''' </summary>
    Private Const WINSHOWMODE_NORMAL As String = "Normal"
    Private Const WINSHOWMODE_MAXIMIZED As String = "Maximized"
    Private Const WINSHOWMODE_MINIMIZED As String = "Minimized"

    ''' <summary>
    ''' Width limit of 180. Windows Forms sizes are pixels, and automatic scaling does not enlarge a
    ''' plain constant, so high-DPI displays get the same 180 unless code scales it.
    ''' </summary>
    Private Const PANELMAIN_MAX_WIDTH As Integer = 180

    ''' <summary>
    ''' Chinese message texts: USW_ names report errors and USQ_ names ask or prompt. This one
    ''' covers a path that no longer exists, while the next covers a file that exists but whose data
    ''' cannot be read.
    ''' </summary>
    Private Const USW_FILE_NOT_EXISTED As String = "该文件已不存在，请确认文件或路径的正确性！"
    Private Const USW_OPENFILE_ERROR As String = "打开项目文件出错！读取数据错误！"
    ''' <summary>
    ''' The line continuation only splits the source. The value is one string warning that importing
    ''' declaration-form data clears the project's existing data and asking whether to continue.
    ''' </summary>
    Private Const USQ_IMPORTDATA_ISCONTINUE As String = _
                              "导入申报表数据将会清空项目中现有数据，是否继续？"

    Private Const USQ_OPEN_PRJ As String = "请先打开项目文件！"

    ''' <summary>
    ''' Chinese label meaning "Table 2". String comparison against it is exact, so a variant with an
    ''' extra space or a full-width digit would not match.
    ''' </summary>
    Private Const CONST_STR_T2 As String = "表2"

    ''' <summary>
    ''' Asks whether to update the project when its evaluating-organisation name and legal
    ''' representative differ from this machine's settings.
    ''' </summary>
    Private Const USQ_CHECKCOHERENCE_ISUPDATE_IP As String = "系统检测到项目的评估机构名称和法人代表与本机的设置不一致，是否需要更新？"


    ''' <summary>
    ''' Tells the user that the project was not made by one named firm and that edits will not be
    ''' saved. As a constant, the firm name is fixed at build time.
    ''' </summary>
    Private Const USQ_CHECKCOHERENCE_ISUPDATE_IP_LX As String = "本项目数据并非《星河顾问事务所》的评估项目，修改内容将不能被保存！"

    ''' <summary>
    ''' Joining literals with &amp; in a constant is folded at compile time into one string. The
    ''' text asks whether to renumber a project whose file name seems changed, because the project
    ''' number could otherwise stop being unique.
    ''' </summary>
    Private Const USQ_CHECKCOHERENCE_ISUPDATE_PRJNO As String = _
                  "系统检测到您可能更改了该项目的文件名，" & _
                  "这样会导致项目编号不唯一，是否需要更新项目编号以保证项目的一致性？"


    ''' <summary>
    ''' View selectors for the financial report and two evaluation-method reports. The values only
    ''' need to be distinct; a Select Case over them treats any other value, including an unset 0,
    ''' as none of the three.
    ''' </summary>
    Private Const SEE_CBF_REPORT As Integer = 1 '浏览财报
    Private Const SEE_SJF_REPORT As Integer = 2 '浏览事件法
    Private Const SEE_SYF_REPORT As Integer = 3 '浏览收益法
    ''' <summary>
    ''' Interval of 300000. Assigned to a Windows Forms Timer, whose Interval counts milliseconds,
    ''' that is 300 seconds, or five minutes.
    ''' </summary>
    Private Const TIEM_INTERVAL_DEFAULT As Integer = 300000
    ''' <summary>
    ''' Format pattern with one placeholder, {0}. String.Format with a project name "A" yields the
    ''' close-project question quoting 'A'. A format call given no argument for {0} throws
    ''' FormatException.
    ''' </summary>
    Private Const MSGINF_ISCLOSEPRJ As String = "是否关闭项目--'{0}'？"
    Private Const MSGTITLE_ZCPG As String = "资产评估系统"
    ''' <summary>
    ''' Relative path to a compiled HTML help file. A relative path resolves against the process's
    ''' current directory, not necessarily the executable's folder, so a changed working directory
    ''' can make it unreachable.
    ''' </summary>
    Private Const HELP_ZCPG As String = "help\zcpg.chm"

    ' 初始化（与树控件相关）
    ''' <summary>
    ''' A Windows Forms Timer rejects an Interval of zero or less, so this value has to stay
    ''' positive if it is assigned to one.
    ''' </summary>
    Private Const SOFTDOG_CHECK_INTERVAL As Integer = 5000        'Timer控件的间隔
    ''' <summary>
    ''' With a check every 5000 ms and a limit of 24, failures span 24 × 5 s = 120 s, two minutes.
    ''' Changing either constant scales that span proportionally.
    ''' </summary>
    Private Const SOFTDOG_CHECK_TIMES As Integer = 24              '24次检查失败就关闭程序(5秒检查一次)
    ''' <summary>
    ''' Kept as strings, so comparisons against them are text comparisons. A value such as "01" or "
    ''' 1" does not equal "1".
    ''' </summary>
    Private Const SET_CONST1 As String = "1"
    Private Const SET_CONST2 As String = "2"
    ''' <summary>
    ''' These form references start as Nothing. If one instance is reused, a closed modeless form is
    ''' disposed, so the check needs IsDisposed as well as a test for Nothing.
    ''' </summary>
    Private m_frmNewchild As FrmDataChild
    Private m_frmFindObj As frmFind
    Private m_frmGroup As frmGroupSet '系统设置
    ''' <summary>
    ''' Starts at 0, since VB zero-initialises Integer fields before any constructor code runs.
    ''' </summary>
    Private m_intActiveLabel As Integer '当前快捷工具栏按钮条目
    ' For CM EVALUATION
    Private m_iProc_FORMULID As Integer
    Private m_iProc_PRICEID As Integer
    Private m_ProcTBDSNRet As Integer '模板入库
    ''' <summary>
    ''' Protected Friend opens this field to derived classes and to any code in the assembly, unlike
    ''' the Private fields around it. A Short holds -32768 to 32767, and with VB's default overflow
    ''' checking, going past that range throws OverflowException.
    ''' </summary>
    Protected Friend m_ProgressBarRaiser As Short

    ''' <summary>
    ''' As an Integer field it starts at 0, so the mode listed as 0 is in effect until something
    ''' assigns another value.
    ''' </summary>
    Private m_Model_Type As Integer '0--函数设置;2--价格指数分析;1--BDP估价模型
    Private m_RetSoftDog As Integer
    ''' <summary>
    ''' Counter that starts at 0. The matching limit of 24 is held in SOFTDOG_CHECK_TIMES.
    ''' </summary>
    Private m_SoftDogCheckTimes As Integer
    ''' <summary>
    ''' Boolean fields default to False, so the form starts in the state this field's note describes
    ''' as closing the program after 24 failures.
    ''' </summary>
    Private m_SoftDogInCheckMode As Boolean '检测模式为真时，不进行退出，为假表示已满24次失败就关闭程序

End Class
