Imports System.ComponentModel
Imports C1.Win
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.IO

Partial Public Class frmTableDsnMain
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTableDsnMain))
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdmnuFile = New C1.Win.C1Command.C1CommandMenu
        Me.menuFileNew = New C1.Win.C1Command.C1CommandLink
        Me.cmdFileNew = New C1.Win.C1Command.C1Command
        Me.menuFileOpen = New C1.Win.C1Command.C1CommandLink
        Me.cmdFileOpen = New C1.Win.C1Command.C1Command
        Me.menuFileClose = New C1.Win.C1Command.C1CommandLink
        Me.cmdFileClose = New C1.Win.C1Command.C1Command
        Me.menu_Split1 = New C1.Win.C1Command.C1CommandLink
        Me.cmd_Split = New C1.Win.C1Command.C1Command
        Me.menuFileSave = New C1.Win.C1Command.C1CommandLink
        Me.cmdFileSave = New C1.Win.C1Command.C1Command
        Me.menuFileDel = New C1.Win.C1Command.C1CommandLink
        Me.cmdFileDel = New C1.Win.C1Command.C1Command
        Me.menuFileSaveAs = New C1.Win.C1Command.C1CommandLink
        Me.cmdFileSaveAs = New C1.Win.C1Command.C1Command
        Me.menu_Split2 = New C1.Win.C1Command.C1CommandLink
        Me.menuPageSet = New C1.Win.C1Command.C1CommandLink
        Me.cmdPageSet = New C1.Win.C1Command.C1Command
        Me.menuPrintView = New C1.Win.C1Command.C1CommandLink
        Me.cmdPrintView = New C1.Win.C1Command.C1Command
        Me.menuPrint = New C1.Win.C1Command.C1CommandLink
        Me.cmdPrint = New C1.Win.C1Command.C1Command
        Me.menu_Split3 = New C1.Win.C1Command.C1CommandLink
        Me.menuTEInfo = New C1.Win.C1Command.C1CommandLink
        Me.cmdTEInfo = New C1.Win.C1Command.C1Command
        Me.menu_Split4 = New C1.Win.C1Command.C1CommandLink
        Me.chdmenuRecFile = New C1.Win.C1Command.C1CommandLink
        Me.cmdmnuRecFile = New C1.Win.C1Command.C1CommandMenu
        Me.menuRecFile1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRecFile1 = New C1.Win.C1Command.C1Command
        Me.menuRecFile2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRecFile2 = New C1.Win.C1Command.C1Command
        Me.menuRecFile3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRecFile3 = New C1.Win.C1Command.C1Command
        Me.menuRecFile4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRecFile4 = New C1.Win.C1Command.C1Command
        Me.menu_Split5 = New C1.Win.C1Command.C1CommandLink
        Me.menuExit = New C1.Win.C1Command.C1CommandLink
        Me.cmdExit = New C1.Win.C1Command.C1Command
        Me.cmdmnuEdit = New C1.Win.C1Command.C1CommandMenu
        Me.menuUndo = New C1.Win.C1Command.C1CommandLink
        Me.cmdUndo = New C1.Win.C1Command.C1Command
        Me.menu_Split6 = New C1.Win.C1Command.C1CommandLink
        Me.menuCut = New C1.Win.C1Command.C1CommandLink
        Me.cmdCut = New C1.Win.C1Command.C1Command
        Me.menuCopy = New C1.Win.C1Command.C1CommandLink
        Me.cmdCopy = New C1.Win.C1Command.C1Command
        Me.menuPaste = New C1.Win.C1Command.C1CommandLink
        Me.cmdPaste = New C1.Win.C1Command.C1Command
        Me.menu_Split7 = New C1.Win.C1Command.C1CommandLink
        Me.menuFind = New C1.Win.C1Command.C1CommandLink
        Me.cmdFind = New C1.Win.C1Command.C1Command
        Me.menuReplace = New C1.Win.C1Command.C1CommandLink
        Me.cmdReplace = New C1.Win.C1Command.C1Command
        Me.cmdmnuTable = New C1.Win.C1Command.C1CommandMenu
        Me.menuNewTbl = New C1.Win.C1Command.C1CommandLink
        Me.cmdNewTbl = New C1.Win.C1Command.C1Command
        Me.menuDelTbl = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelTbl = New C1.Win.C1Command.C1Command
        Me.menu_Split = New C1.Win.C1Command.C1CommandLink
        Me.menuShowSub = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowSub = New C1.Win.C1Command.C1Command
        Me.menuHideSub = New C1.Win.C1Command.C1CommandLink
        Me.cmdHideSub = New C1.Win.C1Command.C1Command
        Me.menu_Split8 = New C1.Win.C1Command.C1CommandLink
        Me.menuUpgrd = New C1.Win.C1Command.C1CommandLink
        Me.cmdUpgrd = New C1.Win.C1Command.C1Command
        Me.menuDowngrd = New C1.Win.C1Command.C1CommandLink
        Me.cmdDowngrd = New C1.Win.C1Command.C1Command
        Me.menu_Split9 = New C1.Win.C1Command.C1CommandLink
        Me.menuTBInfo = New C1.Win.C1Command.C1CommandLink
        Me.cmdTBInfo = New C1.Win.C1Command.C1Command
        Me.cmdmnuFields = New C1.Win.C1Command.C1CommandMenu
        Me.menuNewFld = New C1.Win.C1Command.C1CommandLink
        Me.cmdNewFld = New C1.Win.C1Command.C1Command
        Me.menuDelFld = New C1.Win.C1Command.C1CommandLink
        Me.cmdDelFld = New C1.Win.C1Command.C1Command
        Me.menu_Split10 = New C1.Win.C1Command.C1CommandLink
        Me.menuFDInfo = New C1.Win.C1Command.C1CommandLink
        Me.cmdFDInfo = New C1.Win.C1Command.C1Command
        Me.cmdmnuTools = New C1.Win.C1Command.C1CommandMenu
        Me.menuOption = New C1.Win.C1Command.C1CommandLink
        Me.cmdOption = New C1.Win.C1Command.C1Command
        Me.cmdmnuHelp = New C1.Win.C1Command.C1CommandMenu
        Me.menuHelpInfo = New C1.Win.C1Command.C1CommandLink
        Me.cmdHelpInfo = New C1.Win.C1Command.C1Command
        Me.menu_Split11 = New C1.Win.C1Command.C1CommandLink
        Me.menuAbout = New C1.Win.C1Command.C1CommandLink
        Me.cmdAbout = New C1.Win.C1Command.C1Command
        Me.cmdFx = New C1.Win.C1Command.C1Command
        Me.C1CommandControl1 = New C1.Win.C1Command.C1CommandControl
        Me.C1CMenuEdit = New C1.Win.C1Command.C1ContextMenu
        Me.editmnuCut = New C1.Win.C1Command.C1CommandLink
        Me.editmnuCopy = New C1.Win.C1Command.C1CommandLink
        Me.editmnuPaste = New C1.Win.C1Command.C1CommandLink
        Me.editmnuAddRow = New C1.Win.C1Command.C1CommandLink
        Me.cmdDataAddRow = New C1.Win.C1Command.C1Command
        Me.editmnuDelRow = New C1.Win.C1Command.C1CommandLink
        Me.cmdDataDelRow = New C1.Win.C1Command.C1Command
        Me.C1CMenuFld = New C1.Win.C1Command.C1ContextMenu
        Me.fldmnuCut = New C1.Win.C1Command.C1CommandLink
        Me.fldmnuCopy = New C1.Win.C1Command.C1CommandLink
        Me.fldmnuPaste = New C1.Win.C1Command.C1CommandLink
        Me.fldmnu_Spl1 = New C1.Win.C1Command.C1CommandLink
        Me.fldmnuNewFld = New C1.Win.C1Command.C1CommandLink
        Me.fldmnuDelFld = New C1.Win.C1Command.C1CommandLink
        Me.fldmnu_Spl2 = New C1.Win.C1Command.C1CommandLink
        Me.fldmnuFDInfo = New C1.Win.C1Command.C1CommandLink
        Me.C1CMenuTbl = New C1.Win.C1Command.C1ContextMenu
        Me.tblmnuCut = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuCopy = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuPaste = New C1.Win.C1Command.C1CommandLink
        Me.tblmnu_Spl1 = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuNewTbl = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuDelTbl = New C1.Win.C1Command.C1CommandLink
        Me.tblmnu_Spl2 = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuShowSub = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuHideSub = New C1.Win.C1Command.C1CommandLink
        Me.tblmnu_Spl3 = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuUpgrd = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuDowngrd = New C1.Win.C1Command.C1CommandLink
        Me.tblmnu_Spl4 = New C1.Win.C1Command.C1CommandLink
        Me.tblmnuTBInfo = New C1.Win.C1Command.C1CommandLink
        Me.menuFile = New C1.Win.C1Command.C1CommandLink
        Me.menuEdit = New C1.Win.C1Command.C1CommandLink
        Me.menuTable = New C1.Win.C1Command.C1CommandLink
        Me.menuFields = New C1.Win.C1Command.C1CommandLink
        Me.menuTools = New C1.Win.C1Command.C1CommandLink
        Me.menuHelp = New C1.Win.C1Command.C1CommandLink
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.tbFileNew = New C1.Win.C1Command.C1CommandLink
        Me.tbFileOpen = New C1.Win.C1Command.C1CommandLink
        Me.tbFileSave = New C1.Win.C1Command.C1CommandLink
        Me.tb_Split1 = New C1.Win.C1Command.C1CommandLink
        Me.tbPrintView = New C1.Win.C1Command.C1CommandLink
        Me.tbTEInfo = New C1.Win.C1Command.C1CommandLink
        Me.tb_Split2 = New C1.Win.C1Command.C1CommandLink
        Me.tbUndo = New C1.Win.C1Command.C1CommandLink
        Me.tbCut = New C1.Win.C1Command.C1CommandLink
        Me.tbCopy = New C1.Win.C1Command.C1CommandLink
        Me.tbPaste = New C1.Win.C1Command.C1CommandLink
        Me.tb_Split3 = New C1.Win.C1Command.C1CommandLink
        Me.tbHelpInfo = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar2 = New C1.Win.C1Command.C1ToolBar
        Me.tbNewTbl = New C1.Win.C1Command.C1CommandLink
        Me.tbDelTbl = New C1.Win.C1Command.C1CommandLink
        Me.tb_Split4 = New C1.Win.C1Command.C1CommandLink
        Me.tbShowSub = New C1.Win.C1Command.C1CommandLink
        Me.tbHideSub = New C1.Win.C1Command.C1CommandLink
        Me.tb_Split5 = New C1.Win.C1Command.C1CommandLink
        Me.tbUpgrd = New C1.Win.C1Command.C1CommandLink
        Me.tbDowngrd = New C1.Win.C1Command.C1CommandLink
        Me.tb_Split6 = New C1.Win.C1Command.C1CommandLink
        Me.tbTBInfo = New C1.Win.C1Command.C1CommandLink
        Me.C1ToolBar3 = New C1.Win.C1Command.C1ToolBar
        Me.tbNewFld = New C1.Win.C1Command.C1CommandLink
        Me.tbDelFld = New C1.Win.C1Command.C1CommandLink
        Me.tb_Split8 = New C1.Win.C1Command.C1CommandLink
        Me.tbFDInfo = New C1.Win.C1Command.C1CommandLink
        Me.StatusBar_frmmain = New System.Windows.Forms.StatusBar
        Me.StatusBarPanelTBName = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanelErrInfo = New System.Windows.Forms.StatusBarPanel
        Me.txtFormula = New System.Windows.Forms.TextBox
        Me.pnlFX = New System.Windows.Forms.Panel
        Me.btnFxFor = New System.Windows.Forms.Button
        Me.lblLeftNull = New System.Windows.Forms.Label
        Me.btnFx = New System.Windows.Forms.Button
        Me.pnlView = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpgStruct = New System.Windows.Forms.TabPage
        Me.c1fgFldView = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblFldView = New System.Windows.Forms.Label
        Me.tpgData = New System.Windows.Forms.TabPage
        Me.c1fgDataView = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblDatView = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.c1fgTblView = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lbltblview = New System.Windows.Forms.Label
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.StatusBarPanelTBName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanelErrInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFX.SuspendLayout()
        Me.pnlView.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpgStruct.SuspendLayout()
        CType(Me.c1fgFldView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgData.SuspendLayout()
        CType(Me.c1fgDataView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1fgTblView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.menuFile, Me.menuEdit, Me.menuTable, Me.menuFields, Me.menuTools, Me.menuHelp})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(702, 19)
        Me.C1MainMenu1.Text = "C1MainMenu1"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.AddRange(New C1.Win.C1Command.C1Command() {Me.cmdmnuFile, Me.cmdFileNew, Me.cmdFileOpen, Me.cmdFileClose, Me.cmd_Split, Me.cmdFileSave, Me.cmdFileDel, Me.cmdFileSaveAs, Me.cmdPageSet, Me.cmdPrintView, Me.cmdPrint, Me.cmdTEInfo, Me.cmdmnuRecFile, Me.cmdRecFile1, Me.cmdRecFile2, Me.cmdRecFile3, Me.cmdRecFile4, Me.cmdExit, Me.cmdmnuEdit, Me.cmdUndo, Me.cmdCut, Me.cmdCopy, Me.cmdPaste, Me.cmdFind, Me.cmdReplace, Me.cmdmnuTable, Me.cmdNewTbl, Me.cmdDelTbl, Me.cmdShowSub, Me.cmdHideSub, Me.cmdUpgrd, Me.cmdDowngrd, Me.cmdTBInfo, Me.cmdmnuFields, Me.cmdNewFld, Me.cmdDelFld, Me.cmdFDInfo, Me.cmdmnuTools, Me.cmdOption, Me.cmdmnuHelp, Me.cmdHelpInfo, Me.cmdAbout, Me.cmdFx, Me.C1CommandControl1, Me.C1CMenuEdit, Me.C1CMenuFld, Me.C1CMenuTbl, Me.cmdDataAddRow, Me.cmdDataDelRow})
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdmnuFile
        '
        Me.cmdmnuFile.Category = "File"
        Me.cmdmnuFile.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.menuFileNew, Me.menuFileOpen, Me.menuFileClose, Me.menu_Split1, Me.menuFileSave, Me.menuFileDel, Me.menuFileSaveAs, Me.menu_Split2, Me.menuPageSet, Me.menuPrintView, Me.menuPrint, Me.menu_Split3, Me.menuTEInfo, Me.menu_Split4, Me.chdmenuRecFile, Me.menu_Split5, Me.menuExit})
        Me.cmdmnuFile.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdmnuFile.ImageIndex = 0
        Me.cmdmnuFile.Name = "cmdmnuFile"
        Me.cmdmnuFile.Text = "文件(&F)"
        '
        'menuFileNew
        '
        Me.menuFileNew.Command = Me.cmdFileNew
        Me.menuFileNew.Text = "新建(&N)"
        '
        'cmdFileNew
        '
        Me.cmdFileNew.Category = "File"
        Me.cmdFileNew.Icon = CType(resources.GetObject("cmdFileNew.Icon"), System.Drawing.Icon)
        Me.cmdFileNew.Name = "cmdFileNew"
        Me.cmdFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.cmdFileNew.Text = "新建(&N)"
        Me.cmdFileNew.ToolTipText = "新建模版文件"
        '
        'menuFileOpen
        '
        Me.menuFileOpen.Command = Me.cmdFileOpen
        '
        'cmdFileOpen
        '
        Me.cmdFileOpen.Category = "File"
        Me.cmdFileOpen.Icon = CType(resources.GetObject("cmdFileOpen.Icon"), System.Drawing.Icon)
        Me.cmdFileOpen.Name = "cmdFileOpen"
        Me.cmdFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.cmdFileOpen.Text = "打开(&O)"
        '
        'menuFileClose
        '
        Me.menuFileClose.Command = Me.cmdFileClose
        '
        'cmdFileClose
        '
        Me.cmdFileClose.Category = "File"
        Me.cmdFileClose.Name = "cmdFileClose"
        Me.cmdFileClose.Text = "关闭(&C)"
        '
        'menu_Split1
        '
        Me.menu_Split1.Command = Me.cmd_Split
        '
        'cmd_Split
        '
        Me.cmd_Split.Category = "File"
        Me.cmd_Split.Enabled = False
        Me.cmd_Split.Name = "cmd_Split"
        Me.cmd_Split.ShowTextAsToolTip = False
        Me.cmd_Split.Text = "-"
        '
        'menuFileSave
        '
        Me.menuFileSave.Command = Me.cmdFileSave
        '
        'cmdFileSave
        '
        Me.cmdFileSave.Category = "File"
        Me.cmdFileSave.Icon = CType(resources.GetObject("cmdFileSave.Icon"), System.Drawing.Icon)
        Me.cmdFileSave.Name = "cmdFileSave"
        Me.cmdFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.cmdFileSave.Text = "保存(&S)"
        '
        'menuFileDel
        '
        Me.menuFileDel.Command = Me.cmdFileDel
        '
        'cmdFileDel
        '
        Me.cmdFileDel.Category = "File"
        Me.cmdFileDel.Name = "cmdFileDel"
        Me.cmdFileDel.Text = "删除(&D)"
        '
        'menuFileSaveAs
        '
        Me.menuFileSaveAs.Command = Me.cmdFileSaveAs
        '
        'cmdFileSaveAs
        '
        Me.cmdFileSaveAs.Category = "File"
        Me.cmdFileSaveAs.Name = "cmdFileSaveAs"
        Me.cmdFileSaveAs.Text = "另存为(&A)"
        '
        'menu_Split2
        '
        Me.menu_Split2.Command = Me.cmd_Split
        '
        'menuPageSet
        '
        Me.menuPageSet.Command = Me.cmdPageSet
        '
        'cmdPageSet
        '
        Me.cmdPageSet.Category = "File"
        Me.cmdPageSet.Name = "cmdPageSet"
        Me.cmdPageSet.Text = "页面设置(&U)"
        '
        'menuPrintView
        '
        Me.menuPrintView.Command = Me.cmdPrintView
        '
        'cmdPrintView
        '
        Me.cmdPrintView.Category = "File"
        Me.cmdPrintView.Icon = CType(resources.GetObject("cmdPrintView.Icon"), System.Drawing.Icon)
        Me.cmdPrintView.Name = "cmdPrintView"
        Me.cmdPrintView.Text = "打印预览(&V)"
        '
        'menuPrint
        '
        Me.menuPrint.Command = Me.cmdPrint
        '
        'cmdPrint
        '
        Me.cmdPrint.Category = "File"
        Me.cmdPrint.Icon = CType(resources.GetObject("cmdPrint.Icon"), System.Drawing.Icon)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.cmdPrint.Text = "打印(&P)"
        '
        'menu_Split3
        '
        Me.menu_Split3.Command = Me.cmd_Split
        '
        'menuTEInfo
        '
        Me.menuTEInfo.Command = Me.cmdTEInfo
        '
        'cmdTEInfo
        '
        Me.cmdTEInfo.Category = "File"
        Me.cmdTEInfo.Icon = CType(resources.GetObject("cmdTEInfo.Icon"), System.Drawing.Icon)
        Me.cmdTEInfo.Name = "cmdTEInfo"
        Me.cmdTEInfo.Shortcut = System.Windows.Forms.Shortcut.ShiftF2
        Me.cmdTEInfo.Text = "模版信息(&T)"
        '
        'menu_Split4
        '
        Me.menu_Split4.Command = Me.cmd_Split
        '
        'chdmenuRecFile
        '
        Me.chdmenuRecFile.Command = Me.cmdmnuRecFile
        '
        'cmdmnuRecFile
        '
        Me.cmdmnuRecFile.Category = "File"
        Me.cmdmnuRecFile.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.menuRecFile1, Me.menuRecFile2, Me.menuRecFile3, Me.menuRecFile4})
        Me.cmdmnuRecFile.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.cmdmnuRecFile.Name = "cmdmnuRecFile"
        Me.cmdmnuRecFile.Text = "最近文件列表(&F)"
        '
        'menuRecFile1
        '
        Me.menuRecFile1.Command = Me.cmdRecFile1
        '
        'cmdRecFile1
        '
        Me.cmdRecFile1.Category = "File"
        Me.cmdRecFile1.Enabled = False
        Me.cmdRecFile1.Name = "cmdRecFile1"
        Me.cmdRecFile1.Text = "&1 "
        '
        'menuRecFile2
        '
        Me.menuRecFile2.Command = Me.cmdRecFile2
        '
        'cmdRecFile2
        '
        Me.cmdRecFile2.Category = "File"
        Me.cmdRecFile2.Enabled = False
        Me.cmdRecFile2.Name = "cmdRecFile2"
        Me.cmdRecFile2.Text = "&2 "
        '
        'menuRecFile3
        '
        Me.menuRecFile3.Command = Me.cmdRecFile3
        '
        'cmdRecFile3
        '
        Me.cmdRecFile3.Category = "File"
        Me.cmdRecFile3.Enabled = False
        Me.cmdRecFile3.Name = "cmdRecFile3"
        Me.cmdRecFile3.Text = "&3 "
        '
        'menuRecFile4
        '
        Me.menuRecFile4.Command = Me.cmdRecFile4
        '
        'cmdRecFile4
        '
        Me.cmdRecFile4.Category = "File"
        Me.cmdRecFile4.Enabled = False
        Me.cmdRecFile4.Name = "cmdRecFile4"
        Me.cmdRecFile4.Text = "&4 "
        '
        'menu_Split5
        '
        Me.menu_Split5.Command = Me.cmd_Split
        '
        'menuExit
        '
        Me.menuExit.Command = Me.cmdExit
        '
        'cmdExit
        '
        Me.cmdExit.Category = "File"
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Text = "退出(&X)"
        '
        'cmdmnuEdit
        '
        Me.cmdmnuEdit.Category = "Edit"
        Me.cmdmnuEdit.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.menuUndo, Me.menu_Split6, Me.menuCut, Me.menuCopy, Me.menuPaste, Me.menu_Split7, Me.menuFind, Me.menuReplace})
        Me.cmdmnuEdit.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.cmdmnuEdit.Name = "cmdmnuEdit"
        Me.cmdmnuEdit.Text = "编辑(&E)"
        '
        'menuUndo
        '
        Me.menuUndo.Command = Me.cmdUndo
        '
        'cmdUndo
        '
        Me.cmdUndo.Category = "Edit"
        Me.cmdUndo.Icon = CType(resources.GetObject("cmdUndo.Icon"), System.Drawing.Icon)
        Me.cmdUndo.Name = "cmdUndo"
        Me.cmdUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.cmdUndo.Text = "撤销(&U)/无法撤销"
        Me.cmdUndo.ToolTipText = "单元格操作"
        '
        'menu_Split6
        '
        Me.menu_Split6.Command = Me.cmd_Split
        '
        'menuCut
        '
        Me.menuCut.Command = Me.cmdCut
        '
        'cmdCut
        '
        Me.cmdCut.Category = "Edit"
        Me.cmdCut.Icon = CType(resources.GetObject("cmdCut.Icon"), System.Drawing.Icon)
        Me.cmdCut.Name = "cmdCut"
        Me.cmdCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.cmdCut.Text = "剪切(&X)"
        '
        'menuCopy
        '
        Me.menuCopy.Command = Me.cmdCopy
        '
        'cmdCopy
        '
        Me.cmdCopy.Category = "Edit"
        Me.cmdCopy.Icon = CType(resources.GetObject("cmdCopy.Icon"), System.Drawing.Icon)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.cmdCopy.Text = "复制(&C)"
        '
        'menuPaste
        '
        Me.menuPaste.Command = Me.cmdPaste
        '
        'cmdPaste
        '
        Me.cmdPaste.Category = "Edit"
        Me.cmdPaste.Icon = CType(resources.GetObject("cmdPaste.Icon"), System.Drawing.Icon)
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.cmdPaste.Text = "粘贴(&P)"
        '
        'menu_Split7
        '
        Me.menu_Split7.Command = Me.cmd_Split
        '
        'menuFind
        '
        Me.menuFind.Command = Me.cmdFind
        '
        'cmdFind
        '
        Me.cmdFind.Category = "Edit"
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.cmdFind.Text = "查找(&F)"
        '
        'menuReplace
        '
        Me.menuReplace.Command = Me.cmdReplace
        '
        'cmdReplace
        '
        Me.cmdReplace.Category = "Edit"
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.Shortcut = System.Windows.Forms.Shortcut.CtrlH
        Me.cmdReplace.Text = "替换(&E)"
        '
        'cmdmnuTable
        '
        Me.cmdmnuTable.Category = "Table"
        Me.cmdmnuTable.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.menuNewTbl, Me.menuDelTbl, Me.menu_Split, Me.menuShowSub, Me.menuHideSub, Me.menu_Split8, Me.menuUpgrd, Me.menuDowngrd, Me.menu_Split9, Me.menuTBInfo})
        Me.cmdmnuTable.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.cmdmnuTable.Name = "cmdmnuTable"
        Me.cmdmnuTable.Text = "表格(&T)"
        '
        'menuNewTbl
        '
        Me.menuNewTbl.Command = Me.cmdNewTbl
        '
        'cmdNewTbl
        '
        Me.cmdNewTbl.Category = "Table"
        Me.cmdNewTbl.Icon = CType(resources.GetObject("cmdNewTbl.Icon"), System.Drawing.Icon)
        Me.cmdNewTbl.Name = "cmdNewTbl"
        Me.cmdNewTbl.Shortcut = System.Windows.Forms.Shortcut.Ins
        Me.cmdNewTbl.Text = "新建表(&N)"
        '
        'menuDelTbl
        '
        Me.menuDelTbl.Command = Me.cmdDelTbl
        '
        'cmdDelTbl
        '
        Me.cmdDelTbl.Category = "Table"
        Me.cmdDelTbl.Icon = CType(resources.GetObject("cmdDelTbl.Icon"), System.Drawing.Icon)
        Me.cmdDelTbl.Name = "cmdDelTbl"
        Me.cmdDelTbl.Text = "删除表(&D)"
        '
        'menu_Split
        '
        Me.menu_Split.Command = Me.cmd_Split
        '
        'menuShowSub
        '
        Me.menuShowSub.Command = Me.cmdShowSub
        '
        'cmdShowSub
        '
        Me.cmdShowSub.Category = "Table"
        Me.cmdShowSub.Icon = CType(resources.GetObject("cmdShowSub.Icon"), System.Drawing.Icon)
        Me.cmdShowSub.Name = "cmdShowSub"
        Me.cmdShowSub.Text = "显示子表(&S)"
        '
        'menuHideSub
        '
        Me.menuHideSub.Command = Me.cmdHideSub
        '
        'cmdHideSub
        '
        Me.cmdHideSub.Category = "Table"
        Me.cmdHideSub.Icon = CType(resources.GetObject("cmdHideSub.Icon"), System.Drawing.Icon)
        Me.cmdHideSub.Name = "cmdHideSub"
        Me.cmdHideSub.Text = "隐藏子表(&H)"
        '
        'menu_Split8
        '
        Me.menu_Split8.Command = Me.cmd_Split
        '
        'menuUpgrd
        '
        Me.menuUpgrd.Command = Me.cmdUpgrd
        '
        'cmdUpgrd
        '
        Me.cmdUpgrd.Category = "Table"
        Me.cmdUpgrd.Icon = CType(resources.GetObject("cmdUpgrd.Icon"), System.Drawing.Icon)
        Me.cmdUpgrd.Name = "cmdUpgrd"
        Me.cmdUpgrd.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.cmdUpgrd.Text = "升级(&O)"
        '
        'menuDowngrd
        '
        Me.menuDowngrd.Command = Me.cmdDowngrd
        '
        'cmdDowngrd
        '
        Me.cmdDowngrd.Category = "Table"
        Me.cmdDowngrd.Icon = CType(resources.GetObject("cmdDowngrd.Icon"), System.Drawing.Icon)
        Me.cmdDowngrd.Name = "cmdDowngrd"
        Me.cmdDowngrd.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.cmdDowngrd.Text = "降级(&I)"
        '
        'menu_Split9
        '
        Me.menu_Split9.Command = Me.cmd_Split
        '
        'menuTBInfo
        '
        Me.menuTBInfo.Command = Me.cmdTBInfo
        '
        'cmdTBInfo
        '
        Me.cmdTBInfo.Category = "Table"
        Me.cmdTBInfo.Icon = CType(resources.GetObject("cmdTBInfo.Icon"), System.Drawing.Icon)
        Me.cmdTBInfo.Name = "cmdTBInfo"
        Me.cmdTBInfo.Shortcut = System.Windows.Forms.Shortcut.ShiftF3
        Me.cmdTBInfo.Text = "表信息(&T)"
        '
        'cmdmnuFields
        '
        Me.cmdmnuFields.Category = "Fields"
        Me.cmdmnuFields.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.menuNewFld, Me.menuDelFld, Me.menu_Split10, Me.menuFDInfo})
        Me.cmdmnuFields.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.cmdmnuFields.Name = "cmdmnuFields"
        Me.cmdmnuFields.Text = "字段(&D)"
        '
        'menuNewFld
        '
        Me.menuNewFld.Command = Me.cmdNewFld
        '
        'cmdNewFld
        '
        Me.cmdNewFld.Category = "Fields"
        Me.cmdNewFld.Icon = CType(resources.GetObject("cmdNewFld.Icon"), System.Drawing.Icon)
        Me.cmdNewFld.Name = "cmdNewFld"
        Me.cmdNewFld.Shortcut = System.Windows.Forms.Shortcut.ShiftIns
        Me.cmdNewFld.Text = "插入字段(&N)"
        '
        'menuDelFld
        '
        Me.menuDelFld.Command = Me.cmdDelFld
        '
        'cmdDelFld
        '
        Me.cmdDelFld.Category = "Fields"
        Me.cmdDelFld.Icon = CType(resources.GetObject("cmdDelFld.Icon"), System.Drawing.Icon)
        Me.cmdDelFld.Name = "cmdDelFld"
        Me.cmdDelFld.Text = "删除字段(&D)"
        '
        'menu_Split10
        '
        Me.menu_Split10.Command = Me.cmd_Split
        '
        'menuFDInfo
        '
        Me.menuFDInfo.Command = Me.cmdFDInfo
        '
        'cmdFDInfo
        '
        Me.cmdFDInfo.Category = "Fields"
        Me.cmdFDInfo.Icon = CType(resources.GetObject("cmdFDInfo.Icon"), System.Drawing.Icon)
        Me.cmdFDInfo.Name = "cmdFDInfo"
        Me.cmdFDInfo.Shortcut = System.Windows.Forms.Shortcut.ShiftF4
        Me.cmdFDInfo.Text = "字段信息(&I)"
        '
        'cmdmnuTools
        '
        Me.cmdmnuTools.Category = "Tools"
        Me.cmdmnuTools.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.menuOption})
        Me.cmdmnuTools.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.cmdmnuTools.Name = "cmdmnuTools"
        Me.cmdmnuTools.Text = "工具(&T)"
        '
        'menuOption
        '
        Me.menuOption.Command = Me.cmdOption
        '
        'cmdOption
        '
        Me.cmdOption.Category = "Tools"
        Me.cmdOption.Name = "cmdOption"
        Me.cmdOption.Text = "选项(&O)"
        '
        'cmdmnuHelp
        '
        Me.cmdmnuHelp.Category = "Help"
        Me.cmdmnuHelp.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.menuHelpInfo, Me.menu_Split11, Me.menuAbout})
        Me.cmdmnuHelp.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.cmdmnuHelp.Name = "cmdmnuHelp"
        Me.cmdmnuHelp.Text = "帮助(&H)"
        '
        'menuHelpInfo
        '
        Me.menuHelpInfo.Command = Me.cmdHelpInfo
        Me.menuHelpInfo.Text = "表结构管理工具帮助(&H)"
        '
        'cmdHelpInfo
        '
        Me.cmdHelpInfo.Category = "Help"
        Me.cmdHelpInfo.Icon = CType(resources.GetObject("cmdHelpInfo.Icon"), System.Drawing.Icon)
        Me.cmdHelpInfo.Name = "cmdHelpInfo"
        Me.cmdHelpInfo.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdHelpInfo.Text = "表结构管理器帮助(&H)"
        '
        'menu_Split11
        '
        Me.menu_Split11.Command = Me.cmd_Split
        '
        'menuAbout
        '
        Me.menuAbout.Command = Me.cmdAbout
        '
        'cmdAbout
        '
        Me.cmdAbout.Category = "Help"
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Text = "关于(&A)"
        '
        'cmdFx
        '
        Me.cmdFx.Name = "cmdFx"
        Me.cmdFx.Text = "fx"
        '
        'C1CommandControl1
        '
        Me.C1CommandControl1.Name = "C1CommandControl1"
        '
        'C1CMenuEdit
        '
        Me.C1CMenuEdit.Category = "pEdit"
        Me.C1CMenuEdit.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.editmnuCut, Me.editmnuCopy, Me.editmnuPaste, Me.editmnuAddRow, Me.editmnuDelRow})
        Me.C1CMenuEdit.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.C1CMenuEdit.Name = "C1CMenuEdit"
        '
        'editmnuCut
        '
        Me.editmnuCut.Command = Me.cmdCut
        '
        'editmnuCopy
        '
        Me.editmnuCopy.Command = Me.cmdCopy
        '
        'editmnuPaste
        '
        Me.editmnuPaste.Command = Me.cmdPaste
        '
        'editmnuAddRow
        '
        Me.editmnuAddRow.Command = Me.cmdDataAddRow
        Me.editmnuAddRow.Text = "插入行"
        '
        'cmdDataAddRow
        '
        Me.cmdDataAddRow.Name = "cmdDataAddRow"
        Me.cmdDataAddRow.Text = "插入行"
        '
        'editmnuDelRow
        '
        Me.editmnuDelRow.Command = Me.cmdDataDelRow
        Me.editmnuDelRow.Text = "删除行"
        '
        'cmdDataDelRow
        '
        Me.cmdDataDelRow.Name = "cmdDataDelRow"
        Me.cmdDataDelRow.Text = "删除行"
        '
        'C1CMenuFld
        '
        Me.C1CMenuFld.Category = "pFld"
        Me.C1CMenuFld.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.fldmnuCut, Me.fldmnuCopy, Me.fldmnuPaste, Me.fldmnu_Spl1, Me.fldmnuNewFld, Me.fldmnuDelFld, Me.fldmnu_Spl2, Me.fldmnuFDInfo, Me.C1CommandLink1})
        Me.C1CMenuFld.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.C1CMenuFld.Name = "C1CMenuFld"
        '
        'fldmnuCut
        '
        Me.fldmnuCut.Command = Me.cmdCut
        '
        'fldmnuCopy
        '
        Me.fldmnuCopy.Command = Me.cmdCopy
        '
        'fldmnuPaste
        '
        Me.fldmnuPaste.Command = Me.cmdPaste
        '
        'fldmnu_Spl1
        '
        Me.fldmnu_Spl1.Command = Me.cmd_Split
        '
        'fldmnuNewFld
        '
        Me.fldmnuNewFld.Command = Me.cmdNewFld
        Me.fldmnuNewFld.Text = "插入字段(&N)"
        '
        'fldmnuDelFld
        '
        Me.fldmnuDelFld.Command = Me.cmdDelFld
        '
        'fldmnu_Spl2
        '
        Me.fldmnu_Spl2.Command = Me.cmd_Split
        '
        'fldmnuFDInfo
        '
        Me.fldmnuFDInfo.Command = Me.cmdFDInfo
        '
        'C1CMenuTbl
        '
        Me.C1CMenuTbl.Category = "pTbl"
        Me.C1CMenuTbl.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.tblmnuCut, Me.tblmnuCopy, Me.tblmnuPaste, Me.tblmnu_Spl1, Me.tblmnuNewTbl, Me.tblmnuDelTbl, Me.tblmnu_Spl2, Me.tblmnuShowSub, Me.tblmnuHideSub, Me.tblmnu_Spl3, Me.tblmnuUpgrd, Me.tblmnuDowngrd, Me.tblmnu_Spl4, Me.tblmnuTBInfo})
        Me.C1CMenuTbl.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.C1CMenuTbl.Name = "C1CMenuTbl"
        '
        'tblmnuCut
        '
        Me.tblmnuCut.Command = Me.cmdCut
        '
        'tblmnuCopy
        '
        Me.tblmnuCopy.Command = Me.cmdCopy
        '
        'tblmnuPaste
        '
        Me.tblmnuPaste.Command = Me.cmdPaste
        '
        'tblmnu_Spl1
        '
        Me.tblmnu_Spl1.Command = Me.cmd_Split
        '
        'tblmnuNewTbl
        '
        Me.tblmnuNewTbl.Command = Me.cmdNewTbl
        '
        'tblmnuDelTbl
        '
        Me.tblmnuDelTbl.Command = Me.cmdDelTbl
        '
        'tblmnu_Spl2
        '
        Me.tblmnu_Spl2.Command = Me.cmd_Split
        '
        'tblmnuShowSub
        '
        Me.tblmnuShowSub.Command = Me.cmdShowSub
        '
        'tblmnuHideSub
        '
        Me.tblmnuHideSub.Command = Me.cmdHideSub
        '
        'tblmnu_Spl3
        '
        Me.tblmnu_Spl3.Command = Me.cmd_Split
        '
        'tblmnuUpgrd
        '
        Me.tblmnuUpgrd.Command = Me.cmdUpgrd
        '
        'tblmnuDowngrd
        '
        Me.tblmnuDowngrd.Command = Me.cmdDowngrd
        '
        'tblmnu_Spl4
        '
        Me.tblmnu_Spl4.Command = Me.cmd_Split
        '
        'tblmnuTBInfo
        '
        Me.tblmnuTBInfo.Command = Me.cmdTBInfo
        '
        'menuFile
        '
        Me.menuFile.Command = Me.cmdmnuFile
        Me.menuFile.Text = "文件(&F)"
        '
        'menuEdit
        '
        Me.menuEdit.Command = Me.cmdmnuEdit
        Me.menuEdit.Text = "编辑(&E)"
        '
        'menuTable
        '
        Me.menuTable.Command = Me.cmdmnuTable
        '
        'menuFields
        '
        Me.menuFields.Command = Me.cmdmnuFields
        '
        'menuTools
        '
        Me.menuTools.Command = Me.cmdmnuTools
        '
        'menuHelp
        '
        Me.menuHelp.Command = Me.cmdmnuHelp
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.tbFileNew, Me.tbFileOpen, Me.tbFileSave, Me.tb_Split1, Me.tbPrintView, Me.tbTEInfo, Me.tb_Split2, Me.tbUndo, Me.tbCut, Me.tbCopy, Me.tbPaste, Me.tb_Split3, Me.tbHelpInfo})
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(254, 24)
        Me.C1ToolBar1.Text = "主栏"
        '
        'tbFileNew
        '
        Me.tbFileNew.Command = Me.cmdFileNew
        '
        'tbFileOpen
        '
        Me.tbFileOpen.Command = Me.cmdFileOpen
        '
        'tbFileSave
        '
        Me.tbFileSave.Command = Me.cmdFileSave
        '
        'tb_Split1
        '
        Me.tb_Split1.Command = Me.cmd_Split
        '
        'tbPrintView
        '
        Me.tbPrintView.Command = Me.cmdPrintView
        '
        'tbTEInfo
        '
        Me.tbTEInfo.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
        Me.tbTEInfo.Command = Me.cmdTEInfo
        '
        'tb_Split2
        '
        Me.tb_Split2.Command = Me.cmd_Split
        '
        'tbUndo
        '
        Me.tbUndo.Command = Me.cmdUndo
        '
        'tbCut
        '
        Me.tbCut.Command = Me.cmdCut
        '
        'tbCopy
        '
        Me.tbCopy.Command = Me.cmdCopy
        '
        'tbPaste
        '
        Me.tbPaste.Command = Me.cmdPaste
        '
        'tb_Split3
        '
        Me.tb_Split3.Command = Me.cmd_Split
        '
        'tbHelpInfo
        '
        Me.tbHelpInfo.Command = Me.cmdHelpInfo
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.AllowFloat = False
        Me.C1CommandDock1.AutoDockBottom = False
        Me.C1CommandDock1.AutoDockLeft = False
        Me.C1CommandDock1.AutoDockRight = False
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar2)
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar3)
        Me.C1CommandDock1.DockPadding.Top = 20
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 19)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(702, 24)
        '
        'C1ToolBar2
        '
        Me.C1ToolBar2.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.tbNewTbl, Me.tbDelTbl, Me.tb_Split4, Me.tbShowSub, Me.tbHideSub, Me.tb_Split5, Me.tbUpgrd, Me.tbDowngrd, Me.tb_Split6, Me.tbTBInfo})
        Me.C1ToolBar2.Location = New System.Drawing.Point(264, 0)
        Me.C1ToolBar2.Name = "C1ToolBar2"
        Me.C1ToolBar2.Size = New System.Drawing.Size(182, 24)
        Me.C1ToolBar2.Text = "表相关"
        '
        'tbNewTbl
        '
        Me.tbNewTbl.Command = Me.cmdNewTbl
        '
        'tbDelTbl
        '
        Me.tbDelTbl.Command = Me.cmdDelTbl
        '
        'tb_Split4
        '
        Me.tb_Split4.Command = Me.cmd_Split
        '
        'tbShowSub
        '
        Me.tbShowSub.Command = Me.cmdShowSub
        '
        'tbHideSub
        '
        Me.tbHideSub.Command = Me.cmdHideSub
        '
        'tb_Split5
        '
        Me.tb_Split5.Command = Me.cmd_Split
        '
        'tbUpgrd
        '
        Me.tbUpgrd.Command = Me.cmdUpgrd
        '
        'tbDowngrd
        '
        Me.tbDowngrd.Command = Me.cmdDowngrd
        '
        'tb_Split6
        '
        Me.tb_Split6.Command = Me.cmd_Split
        '
        'tbTBInfo
        '
        Me.tbTBInfo.Command = Me.cmdTBInfo
        '
        'C1ToolBar3
        '
        Me.C1ToolBar3.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar3.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLinkBase() {Me.tbNewFld, Me.tbDelFld, Me.tb_Split8, Me.tbFDInfo})
        Me.C1ToolBar3.Location = New System.Drawing.Point(456, 0)
        Me.C1ToolBar3.Name = "C1ToolBar3"
        Me.C1ToolBar3.Size = New System.Drawing.Size(80, 24)
        Me.C1ToolBar3.Text = "字段相关"
        '
        'tbNewFld
        '
        Me.tbNewFld.Command = Me.cmdNewFld
        '
        'tbDelFld
        '
        Me.tbDelFld.Command = Me.cmdDelFld
        '
        'tb_Split8
        '
        Me.tb_Split8.Command = Me.cmd_Split
        '
        'tbFDInfo
        '
        Me.tbFDInfo.Command = Me.cmdFDInfo
        '
        'StatusBar_frmmain
        '
        Me.StatusBar_frmmain.Location = New System.Drawing.Point(0, 373)
        Me.StatusBar_frmmain.Name = "StatusBar_frmmain"
        Me.StatusBar_frmmain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanelTBName, Me.StatusBarPanelErrInfo})
        Me.StatusBar_frmmain.ShowPanels = True
        Me.StatusBar_frmmain.Size = New System.Drawing.Size(702, 20)
        Me.StatusBar_frmmain.TabIndex = 8
        '
        'StatusBarPanelTBName
        '
        Me.StatusBarPanelTBName.Width = 343
        '
        'StatusBarPanelErrInfo
        '
        Me.StatusBarPanelErrInfo.Width = 343
        '
        'txtFormula
        '
        Me.txtFormula.AutoSize = False
        Me.txtFormula.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFormula.Location = New System.Drawing.Point(32, 5)
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.Size = New System.Drawing.Size(688, 21)
        Me.txtFormula.TabIndex = 0
        Me.txtFormula.Text = ""
        '
        'pnlFX
        '
        Me.pnlFX.Controls.Add(Me.btnFxFor)
        Me.pnlFX.Controls.Add(Me.txtFormula)
        Me.pnlFX.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFX.Location = New System.Drawing.Point(0, 43)
        Me.pnlFX.Name = "pnlFX"
        Me.pnlFX.Size = New System.Drawing.Size(702, 29)
        Me.pnlFX.TabIndex = 13
        '
        'btnFxFor
        '
        Me.btnFxFor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnFxFor.Font = New System.Drawing.Font("Perpetua", 10.5!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFxFor.Location = New System.Drawing.Point(5, 3)
        Me.btnFxFor.Name = "btnFxFor"
        Me.btnFxFor.Size = New System.Drawing.Size(24, 22)
        Me.btnFxFor.TabIndex = 1
        Me.btnFxFor.Text = "fx"
        '
        'lblLeftNull
        '
        Me.lblLeftNull.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLeftNull.Location = New System.Drawing.Point(0, 72)
        Me.lblLeftNull.Name = "lblLeftNull"
        Me.lblLeftNull.Size = New System.Drawing.Size(5, 301)
        Me.lblLeftNull.TabIndex = 17
        '
        'btnFx
        '
        Me.btnFx.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFx.Location = New System.Drawing.Point(10, 10)
        Me.btnFx.Name = "btnFx"
        Me.btnFx.TabIndex = 0
        Me.btnFx.Text = "111111"
        '
        'pnlView
        '
        Me.pnlView.Controls.Add(Me.TabControl1)
        Me.pnlView.Controls.Add(Me.Splitter1)
        Me.pnlView.Controls.Add(Me.c1fgTblView)
        Me.pnlView.Controls.Add(Me.lbltblview)
        Me.pnlView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlView.Location = New System.Drawing.Point(5, 72)
        Me.pnlView.Name = "pnlView"
        Me.pnlView.Size = New System.Drawing.Size(697, 301)
        Me.pnlView.TabIndex = 22
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControl1.Controls.Add(Me.tpgStruct)
        Me.TabControl1.Controls.Add(Me.tpgData)
        Me.TabControl1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TabControl1.HotTrack = True
        Me.TabControl1.ImageList = Me.ImageList1
        Me.TabControl1.ItemSize = New System.Drawing.Size(100, 20)
        Me.TabControl1.Location = New System.Drawing.Point(253, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(444, 301)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 3
        '
        'tpgStruct
        '
        Me.tpgStruct.BackColor = System.Drawing.SystemColors.Control
        Me.tpgStruct.Controls.Add(Me.c1fgFldView)
        Me.tpgStruct.Controls.Add(Me.lblFldView)
        Me.tpgStruct.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tpgStruct.ImageIndex = 2
        Me.tpgStruct.Location = New System.Drawing.Point(4, 4)
        Me.tpgStruct.Name = "tpgStruct"
        Me.tpgStruct.Size = New System.Drawing.Size(436, 273)
        Me.tpgStruct.TabIndex = 0
        Me.tpgStruct.Text = "结构"
        '
        'c1fgFldView
        '
        Me.c1fgFldView.AllowAddNew = True
        Me.c1fgFldView.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.c1fgFldView.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.c1fgFldView.BackColor = System.Drawing.SystemColors.Window
        Me.c1fgFldView.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.c1fgFldView.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.c1fgFldView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1fgFldView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.c1fgFldView.ForeColor = System.Drawing.SystemColors.WindowText
        Me.c1fgFldView.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.c1fgFldView.Location = New System.Drawing.Point(18, 0)
        Me.c1fgFldView.Name = "c1fgFldView"
        Me.c1fgFldView.Rows.Count = 51
        Me.c1fgFldView.Size = New System.Drawing.Size(418, 273)
        Me.c1fgFldView.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,B" & _
        "oth;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.c1fgFldView.TabIndex = 4
        '
        'lblFldView
        '
        Me.lblFldView.BackColor = System.Drawing.SystemColors.Desktop
        Me.lblFldView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFldView.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFldView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFldView.ForeColor = System.Drawing.SystemColors.Window
        Me.lblFldView.Location = New System.Drawing.Point(0, 0)
        Me.lblFldView.Name = "lblFldView"
        Me.lblFldView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFldView.Size = New System.Drawing.Size(18, 273)
        Me.lblFldView.TabIndex = 0
        Me.lblFldView.Text = "字段视图"
        Me.lblFldView.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tpgData
        '
        Me.tpgData.Controls.Add(Me.c1fgDataView)
        Me.tpgData.Controls.Add(Me.lblDatView)
        Me.tpgData.ImageIndex = 4
        Me.tpgData.Location = New System.Drawing.Point(4, 4)
        Me.tpgData.Name = "tpgData"
        Me.tpgData.Size = New System.Drawing.Size(436, 273)
        Me.tpgData.TabIndex = 1
        Me.tpgData.Text = "数据"
        Me.tpgData.Visible = False
        '
        'c1fgDataView
        '
        Me.c1fgDataView.AllowAddNew = True
        Me.c1fgDataView.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.c1fgDataView.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.c1fgDataView.BackColor = System.Drawing.SystemColors.Window
        Me.c1fgDataView.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.c1fgDataView.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.c1fgDataView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1fgDataView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.c1fgDataView.ForeColor = System.Drawing.SystemColors.WindowText
        Me.c1fgDataView.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.c1fgDataView.Location = New System.Drawing.Point(18, 0)
        Me.c1fgDataView.Name = "c1fgDataView"
        Me.c1fgDataView.Rows.Count = 1000
        Me.c1fgDataView.Size = New System.Drawing.Size(418, 273)
        Me.c1fgDataView.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,B" & _
        "oth;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.c1fgDataView.TabIndex = 27
        '
        'lblDatView
        '
        Me.lblDatView.BackColor = System.Drawing.SystemColors.Desktop
        Me.lblDatView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDatView.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblDatView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblDatView.ForeColor = System.Drawing.SystemColors.Window
        Me.lblDatView.Location = New System.Drawing.Point(0, 0)
        Me.lblDatView.Name = "lblDatView"
        Me.lblDatView.Size = New System.Drawing.Size(18, 273)
        Me.lblDatView.TabIndex = 26
        Me.lblDatView.Text = "数据视图"
        Me.lblDatView.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(248, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 301)
        Me.Splitter1.TabIndex = 24
        Me.Splitter1.TabStop = False
        '
        'c1fgTblView
        '
        Me.c1fgTblView.AllowAddNew = True
        Me.c1fgTblView.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.c1fgTblView.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.c1fgTblView.BackColor = System.Drawing.SystemColors.Window
        Me.c1fgTblView.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.c1fgTblView.ColumnInfo = "5,1,0,0,0,75,Columns:"
        Me.c1fgTblView.Dock = System.Windows.Forms.DockStyle.Left
        Me.c1fgTblView.ForeColor = System.Drawing.SystemColors.WindowText
        Me.c1fgTblView.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.c1fgTblView.Location = New System.Drawing.Point(18, 0)
        Me.c1fgTblView.Name = "c1fgTblView"
        Me.c1fgTblView.Rows.Count = 51
        Me.c1fgTblView.Size = New System.Drawing.Size(230, 301)
        Me.c1fgTblView.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,B" & _
        "oth;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.c1fgTblView.TabIndex = 2
        '
        'lbltblview
        '
        Me.lbltblview.BackColor = System.Drawing.Color.CornflowerBlue
        Me.lbltblview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbltblview.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbltblview.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbltblview.ForeColor = System.Drawing.SystemColors.Window
        Me.lbltblview.Location = New System.Drawing.Point(0, 0)
        Me.lbltblview.Name = "lbltblview"
        Me.lbltblview.Size = New System.Drawing.Size(18, 301)
        Me.lbltblview.TabIndex = 0
        Me.lbltblview.Text = "表视图"
        Me.lbltblview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdTBInfo
        '
        'frmTableDsnMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(702, 393)
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.lblLeftNull)
        Me.Controls.Add(Me.pnlFX)
        Me.Controls.Add(Me.StatusBar_frmmain)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.MinimumSize = New System.Drawing.Size(550, 100)
        Me.Name = "frmTableDsnMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = FORM_TEXT
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.StatusBarPanelTBName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanelErrInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFX.ResumeLayout(False)
        Me.pnlView.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tpgStruct.ResumeLayout(False)
        CType(Me.c1fgFldView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgData.ResumeLayout(False)
        CType(Me.c1fgDataView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1fgTblView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
