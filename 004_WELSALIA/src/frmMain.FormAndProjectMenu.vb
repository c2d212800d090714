' Main MDI window logic for startup, shutdown, layout and the project menu. Loading and creating
' projects follow one pattern. PromptUser_ClosePrj closes the current project first and can cancel
' the action. Then MenuNewClick_Sub or MenuOpenClick_Sub loads the project into G_DataSet and
' G_ProjectFileName. The template name read from G_DataSet sets m_Model_Type. A non-empty
' G_ProjectFileName then enables the buttons, the tree menu and the data-centre child form.
' Closing the form runs PromptUser_ClosePrj again, saves registry settings and kills the helper
' processes this form tracks.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.IO.Directory
Imports System.IO.File
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports CF = WELSALIA.ReportCommonFunc
Imports System.EventArgs
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles to external helper processes; the Closing handler kills, closes and disposes each
    ''' non-Nothing handle, then clears it.
    ''' </summary>
    Private WithEvents m_ProcessCalc As System.Diagnostics.Process
    Private WithEvents m_ProcessTBDSN As System.Diagnostics.Process
    Private WithEvents m_ProcessPrice As System.Diagnostics.Process
    Private WithEvents m_ProcessFormular As System.Diagnostics.Process

    ''' <summary>
    ''' Exposes the form's dlgPrinterSettings object so other code can print with the settings
    ''' chosen in the printer dialog.
    ''' </summary>
    Public ReadOnly Property GetPrinterSettings() As System.Drawing.Printing.PrinterSettings
        Get
            GetPrinterSettings = dlgPrinterSettings
        End Get
    End Property

#Region "窗体和菜单事件处理"

    ''' <summary>
    ''' Startup order matters. Registry settings load before anything else, and G_MainForm is
    ''' published before later steps may need the main form. With no project yet, the project panel
    ''' is hidden and buttons and tree menu start disabled.
    ''' </summary>
    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' 设置光标为等待光标
        Cursor = Cursors.AppStarting

        ReadFromReg()

        G_MainForm = Me

        ' 检查加密信息
        If CheckCurrentSystemExecute(False) Then
            ' When the check returns True, the title is marked as the demo build and G_intVersion
            ' is set to 0. Otherwise the normal title is used and Timer2 starts.
            Me.Text = "资产评估系统" & "（演示版）  "
            G_intVersion = 0
        Else
            Me.Text = "资产评估系统" & "  "
            'J.3 定时记录启动时间
            Timer2.Start()
        End If

        '初始化状态图像参数

        m_ProgressBarRaiser = PGBRAISER_NONE

        ' 重设图标颜色
        picHide.BackColor = PanelMain.BackColor

        ' Draws the arrow-shaped hide button once; its Region is set here, so later repaints keep
        ' the clipped shape.
        DrawHideBtn()

        ulbData.Text = "数据中心"
        ulbReport.Text = "报表中心"

        G_ProjectFileName = ""

        ' 设置按钮不可用
        Call Button_Use(False)

        '隐藏项目管理区域
        PanelMain.Visible = False
        Splitter1.Visible = False
        ' 设置& 提供toolbar 三维效果
        ' 设置toolbar按钮图片和button 大小

        Me.tbrNewOpen.ButtonLook = ButtonLookFlags.Image '本来是两个button，现在改为一个button
        Me.tbrSave.ButtonLook = ButtonLookFlags.Image
        Me.tbrSaveAll.ButtonLook = ButtonLookFlags.Image

        Me.tbrEvaluateCOS.ButtonLook = ButtonLookFlags.Image

        Me.tbrCalcTool.ButtonLook = ButtonLookFlags.Image
        Me.tbrPriceQuery.ButtonLook = ButtonLookFlags.Image
        Me.tbrFormularTool.ButtonLook = ButtonLookFlags.Image
        Me.tbrTplTool.ButtonLook = ButtonLookFlags.Image
        Me.tbrRestoreAdj.ButtonLook = ButtonLookFlags.Image
        Me.tbrPersonInf.ButtonLook = ButtonLookFlags.Image
        Me.tbrSystemSet.ButtonLook = ButtonLookFlags.Image
        Me.tbrShouyifa.ButtonLook = ButtonLookFlags.Image
        Me.tbrShijiafa.ButtonLook = ButtonLookFlags.Image
        Me.tbrShenbaoOut.ButtonLook = ButtonLookFlags.Image
        Me.tbrShenbaoIn.ButtonLook = ButtonLookFlags.Image
        Me.tbrMingxiOut.ButtonLook = ButtonLookFlags.Image
        Me.tbrMingxiIn.ButtonLook = ButtonLookFlags.Image


        ' Toolbar buttons show images only, at a minimum button size of 32 and width of 42;
        ' panTool is fixed at 35 pixels high to fit them.
        C1ToolBar.MinButtonSize = 32
        C1ToolBar.ButtonWidth = 42
        panTool.Height = 35

        '初始化TreeViewMenu的状态
        InitTreeViewMenuState(False)

        ' 恢复光标
        Cursor = Cursors.Default

    End Sub

    Private Sub frmMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' The progress bar tracks a quarter of the form width; for example, a 1000-pixel-wide form
        ' gives a 250-pixel bar, with CInt rounding fractional results.
        psbAddData.Width = CInt(Me.Width * 0.25)
    End Sub

    Private Sub frmMain_MdiChildActivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.MdiChildActivate
        Dim frmActive As FrmMdiChild

        ' Runs only while m_intActiveLabel is 0. Storing the child's FormStyle makes it non-zero,
        ' so later activations skip this block until m_intActiveLabel is set back to 0.
        If m_intActiveLabel = 0 Then
            frmActive = ActiveMdiChild
            If Not (frmActive Is Nothing) Then
                ' Style 1 activates the data-centre label and style 2 the report-centre label;
                ' styles 4 and 8 change no label but are still recorded.
                Select Case frmActive.FormStyle
                    Case 1
                        ulbData.SetAcTive(True)
                    Case 2
                        ulbReport.SetAcTive(True)
                    Case 4
                    Case 8
                End Select
                m_intActiveLabel = frmActive.FormStyle
            End If
        End If
    End Sub

    ' 功能说明    : 当窗体关闭时激活该事件
    ' 日    期    : 2004.8.20
    Private Sub frmMain_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim blnCancel As Boolean
        Dim blnContinueClose As Boolean
        Dim intResult As Integer

        ' blnContinueClose set to True means the form stays open. That happens if another handler
        ' already cancelled the close or the user answers Cancel to the exit prompt.
        blnContinueClose = False
        ' 判断是否要继续关闭
        If eventArgs.Cancel Then
            blnContinueClose = True
        End If
        If Not blnContinueClose Then
            intResult = MsgBox("确定要退出本系统吗？", MsgBoxStyle.OKCancel Or MsgBoxStyle.Question, MSGTITLE_ZCPG)
            If intResult = MsgBoxResult.Cancel Then
                blnContinueClose = True
            End If
        End If

        ' Staying open: data child forms that report IsNeedClose are closed individually, and
        ' Cancel keeps the main window alive.
        If blnContinueClose Then
            Dim frmChild As FrmMdiChild
            For Each frmChild In MdiChildren
                Select Case frmChild.FormStyle
                    Case GetMdiChildFormStyle.FrmDataChild
                        If CType(frmChild, FrmDataChild).IsNeedClose Then
                            CType(frmChild, FrmDataChild).Close()
                        End If
                    Case GetMdiChildFormStyle.frmPersonInfo
                End Select

            Next frmChild
            eventArgs.Cancel = True
        Else
            '析构当前类的对象
            If Not (m_frmGroup Is Nothing) Then
                ' The group form is closed and released before the project is closed, so it does
                ' not outlive the main window.
                m_frmGroup.Close()
                m_frmGroup = Nothing
            End If

            '关闭当前项目
            blnCancel = False
            ' PromptUser_ClosePrj can set blnCancel, for example when the user backs out of
            ' closing the project; exiting is then abandoned and nothing below runs.
            Call PromptUser_ClosePrj(blnCancel, False)
            If blnCancel Then
                eventArgs.Cancel = True
            Else
                Dim proc As System.Diagnostics.Process
                '设置光标为等待光标
                Cursor = Cursors.WaitCursor

                '删除数据库中的记录
                Try
                    ' Deletes this project's records, keyed by the project file's trimmed base
                    ' name, for example "abc" for a path ending "\abc" plus extension. Any
                    ' exception is ignored so exiting continues.
                    Call DelBKDBRecords(Trim(System.IO.Path.GetFileNameWithoutExtension(G_ProjectFileName)), 0)
                Catch ex As Exception
                End Try

                ' Registry settings are written back only after the project closes successfully,
                ' mirroring ReadFromReg at load.
                WriteToReg()


                If Not m_ProcessCalc Is Nothing Then
                    m_ProcessCalc.Kill()
                    m_ProcessCalc.Close()
                    m_ProcessCalc.Dispose()
                    m_ProcessCalc = Nothing
                End If

                If Not m_ProcessFormular Is Nothing Then
                    m_ProcessFormular.Kill()
                    m_ProcessFormular.Close()
                    m_ProcessFormular.Dispose()
                    m_ProcessFormular = Nothing
                End If

                If Not m_ProcessPrice Is Nothing Then
                    m_ProcessPrice.Kill()
                    m_ProcessPrice.Close()
                    m_ProcessPrice.Dispose()
                    m_ProcessPrice = Nothing
                End If

                If Not m_ProcessTBDSN Is Nothing Then
                    m_ProcessTBDSN.Kill()
                    m_ProcessTBDSN.Close()
                    m_ProcessTBDSN.Dispose()
                    m_ProcessTBDSN = Nothing
                End If


                Try
                    ' Processes tracked only by stored process IDs are killed here, and only on
                    ' the Win32Windows platform. An ID that no longer maps to a running process
                    ' throws ArgumentException, which resets the stored ID to 0.
                    If System.Environment.OSVersion.Platform = PlatformID.Win32Windows Then
                        '关闭计算器窗口，解决内存泄漏
                        If m_iProc_FORMULID <> 0 Then
                            Try
                                proc = System.Diagnostics.Process.GetProcessById(m_iProc_FORMULID)

                            Catch ArgEx As ArgumentException
                                m_iProc_FORMULID = 0
                            End Try
                            If Not (proc Is Nothing) Then
                                proc.Kill()
                                proc.Close()
                                proc.Dispose()
                                proc = Nothing
                            End If
                        End If
                        '价格查询
                        If m_iProc_PRICEID <> 0 Then
                            Try
                                proc = System.Diagnostics.Process.GetProcessById(m_iProc_PRICEID)

                            Catch ArgEx As ArgumentException
                                m_iProc_PRICEID = 0
                            End Try
                            If Not (proc Is Nothing) Then
                                proc.Kill()
                                proc.Close()
                                proc.Dispose()
                                proc = Nothing
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

                '关闭帮助窗口
                Try
                    ' The help window's process is looked up by ID; on any failure the ID and
                    ' m_blnZero are reset so the kill below is skipped.
                    proc = System.Diagnostics.Process.GetProcessById(m_iProc_HelpID)

                Catch ex As Exception
                    m_iProc_HelpID = 0
                    m_blnZero = False
                End Try

                If Not (proc Is Nothing) Then
                    ' Kills when a non-zero help ID was found, or when the ID is 0 but m_blnZero
                    ' is True.
                    If Not m_iProc_HelpID = 0 Or (m_iProc_HelpID = 0 And m_blnZero = True) Then
                        proc.Kill()
                        proc.Close()
                        proc.Dispose()
                        proc = Nothing
                    End If
                End If


                ' 恢复光标
                Cursor = Cursors.Default
            End If
        End If

    End Sub

    Private Sub PanelMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PanelMain.Resize
        ' Keeps the project panel no wider than PANELMAIN_MAX_WIDTH, even when the user drags the
        ' splitter further.
        If PanelMain.Width > PANELMAIN_MAX_WIDTH Then
            PanelMain.Width = PANELMAIN_MAX_WIDTH
        End If
    End Sub

    Private Sub Splitter1_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Splitter1.Paint
        Dim objGp As Graphics
        Dim objPen As Pen

        objGp = eventArgs.Graphics
        objPen = New Pen(Color.Brown)
        objPen.Width = 2

        objGp.DrawLine(objPen, Splitter1.Width - 3, panTool.Height, Splitter1.Width - 3, Splitter1.Height - 1)
        objPen.Dispose()
    End Sub

    Private Sub panTool_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles panTool.Resize
        ' Keeps the hide button pinned to the bottom-left corner of the tool panel whenever the
        ' panel resizes.
        picHide.Left = 0
        picHide.Top = panTool.Height - picHide.Height
    End Sub

    Private Sub DrawHideBtn()
        ' The array has five elements but only four are set; the fifth stays at (0,0), the same as
        ' the first point, so the polygon closes at the origin.
        Dim pntPoint(4) As PointF
        Dim objGp As Graphics
        Dim objGraph As System.Drawing.Drawing2D.GraphicsPath
        Dim objRegion As System.Drawing.Region

        objGp = picHide.CreateGraphics

        '设置多边形的区域
        pntPoint(0).X = 0
        pntPoint(0).Y = 0

        pntPoint(1).X = picHide.Width - 1
        ' Points form a right-pointing tapered shape. For a 16x40 box they are (0,0), (15,9),
        ' (15,29), (0,39), since 40/4-1 = 9 and 40*3/4-1 = 29.
        pntPoint(1).Y = picHide.Height / 4 - 1

        pntPoint(2).X = picHide.Width - 1
        pntPoint(2).Y = picHide.Height * 3 / 4 - 1

        pntPoint(3).X = 0
        pntPoint(3).Y = picHide.Height - 1

        '根据所设置的多边形的区域生成GraphicsPath路径
        objGraph = New System.Drawing.Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        objGraph.AddPolygon(pntPoint)

        objRegion = New System.Drawing.Region(objGraph)

        '将PictureBox的可见区域设置为objRegion
        picHide.Region = objRegion

        '画轮廓
        objGp.DrawPath(Pens.Black, objGraph)
    End Sub

    Private Sub picHide_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picHide.MouseUp
        ' Each mouse release on the arrow toggles the project panel between shown and hidden.
        If PanelMain.Visible Then
            PanelMain.Hide()
        Else
            PanelMain.Show()
        End If
    End Sub

    ''' <summary>
    ''' With no project open, every MDI child is closed first, so stray windows do not survive into
    ''' the new project. With a project open, closing is left to NewProject through
    ''' PromptUser_ClosePrj.
    ''' </summary>
    Private Sub mnuNewOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNewOpen.Click
        '新建项目工程
        If G_ProjectFileName = "" Then
            Dim frmChild As FrmMdiChild
            For Each frmChild In MdiChildren
                frmChild.Close()
                frmChild = Nothing
            Next frmChild
        End If
        NewProject()
    End Sub

#Region "新建和打开项目"
    Private Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click
        Dim frmActive As FrmMdiChild

        '检测是否加密
        If CheckCurrentSystemExecute(True) Then Exit Sub

        ' 设置光标为等待光标
        Cursor = Cursors.WaitCursor

        ' Saves only the active child. When no child is active, ActiveMdiChild is Nothing and that
        ' Nothing is passed to SaveOneChildData.
        frmActive = ActiveMdiChild
        Call SaveOneChildData(frmActive, False)

        ' 恢复光标
        Cursor = Cursors.Default
    End Sub

    Private Sub mnuSaveAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveAll.Click
        ' 设置光标为等待光标
        Cursor = Cursors.WaitCursor

        Call SaveAllChildData()

        ' 恢复光标
        Cursor = Cursors.Default
    End Sub

    Private Sub mnuClosePrj_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuClosePrj.Click
        Dim intReturn As Integer
        Dim blnCancel As Boolean
        Dim strMsg As String

        ' The current project file name is inserted into the confirmation message; only a Yes
        ' answer goes on to close the project.
        strMsg = String.Format(MSGINF_ISCLOSEPRJ, G_ProjectFileName)
        intReturn = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSGTITLE_ZCPG)
        If intReturn = MsgBoxResult.Yes Then
            blnCancel = False
            PromptUser_ClosePrj(blnCancel, False)
        End If
    End Sub

    '数据数据--滚动备份自动数据管理
    Private Sub mnuRstAutoBkData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRstAutoBkData.Click
        Dim frmRenewAutoBack As FrmRenewAutoBackPrj

        '设置光标为等待光标
        Cursor = Cursors.WaitCursor

        frmRenewAutoBack = New FrmRenewAutoBackPrj
        frmRenewAutoBack.ShowDialog()

        '恢复光标
        Cursor = Cursors.Default
    End Sub

    '数据数据--手工备份管理
    Private Sub mnuPrjBakManage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrjBackUp.Click, mnuPrjRestore.Click
        Dim menuItem As System.Windows.Forms.MenuItem
        Dim strParam As String
        Dim strText As String
        Dim frmManualBackUp As frmManualBackUp


        menuItem = CType(eventSender, System.Windows.Forms.MenuItem)
        strText = menuItem.Text
        ' The clicked menu caption decides the mode passed to the backup form: backup or restore.
        ' Any other caption leaves strParam as Nothing.
        If strText = "数据备份(&B)" Then
            strParam = "数据备份"
        ElseIf strText = "数据恢复(&R)" Then
            strParam = "数据恢复"
        End If

        '设置光标为等待光标
        Cursor = Cursors.WaitCursor

        frmManualBackUp = New frmManualBackUp(strParam)
        frmManualBackUp.ShowDialog()

        '恢复光标
        Cursor = Cursors.Default
    End Sub

    Private Sub mnuInfoPrj_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInfoPrj.Click
        '数据中心－工程信息
        Dim strTableNames() As String
        Dim frmInfoPrj As frmPrjInfo

        ' The project-info dialog edits G_DataSet directly. After OK, only the info tables with
        ' pending changes are collected to be saved.
        frmInfoPrj = New frmPrjInfo(G_DataSet)

        If frmInfoPrj.ShowDialog() = DialogResult.OK Then
            If G_DataSet.Tables("INF_AssetFirmInf").GetChanges() Is Nothing = False Then
                ' The array grows in change order. If only project info changed it is
                ' {"INF_ProjectInf"}; if both changed it is {"INF_AssetFirmInf",
                ' "INF_ProjectInf"}. SavePrj is called only when at least one name was collected.
                ReDim strTableNames(0)
                strTableNames(0) = "INF_AssetFirmInf"
            End If
            If G_DataSet.Tables("INF_ProjectInf").GetChanges() Is Nothing = False Then
                If strTableNames Is Nothing OrElse strTableNames.Length() = 0 Then
                    ReDim strTableNames(0)
                    strTableNames(0) = "INF_ProjectInf"
                Else
                    ReDim Preserve strTableNames(1)
                    strTableNames(1) = "INF_ProjectInf"
                End If
            End If
            If Not strTableNames Is Nothing AndAlso strTableNames.Length() > 0 Then
                If SavePrj(G_ProjectFileName, G_DataSet, strTableNames) = False Then
                    G_DataSet.Tables("INF_ProjectInf").AcceptChanges()
                    G_DataSet.Tables("INF_AssetFirmInf").AcceptChanges()
                Else
                    G_DataSet.Tables("INF_ProjectInf").RejectChanges()
                    G_DataSet.Tables("INF_AssetFirmInf").RejectChanges()
                End If
            End If
        End If
    End Sub

    'History菜单项
    Private Sub mnuRecFirstFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecFirstFile.Click, mnuRecSecondFile.Click, mnuRecThirdFile.Click, mnuRecFourthFile.Click
        Dim menuItem As System.Windows.Forms.MenuItem
        Dim strPrjId As String
        Dim blnCancel As Boolean

        menuItem = CType(eventSender, System.Windows.Forms.MenuItem)
        ' Recent-file captions carry a two-character prefix before the path. Mid from position 3
        ' plus Trim leaves just the path, so "1 " followed by a path yields the path alone.
        strPrjId = Trim(Mid(menuItem.Text, 3))

        '保存当前工程文件名
        If strPrjId.Equals(G_ProjectFileName) Then
            MsgBox("该项目文件已经打开！", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, MSGTITLE_ZCPG)
            Exit Sub
        End If


        '判断项目文件是否存在
        If System.IO.File.Exists(strPrjId) = False Then
            MsgBox(USW_FILE_NOT_EXISTED, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
            Exit Sub
        End If

        '关闭当前项目
        blnCancel = False
        Call PromptUser_ClosePrj(blnCancel, False)
        If blnCancel Then
            Exit Sub
        End If

        '显示返回的信息
        Me.Invalidate()
        Me.Update()

        Call MenuOpenClick_Sub(strPrjId, "", "")

        ' MenuOpenClick_Sub leaves G_ProjectFileName empty when opening fails. UI enabling
        ' therefore runs only after a successful load.
        If Not (G_ProjectFileName = "") Then

            '初始化TreeView中的Menu显示状态
            SetActiveLabel(1)

            ' Opens the data-centre child form (style 1) for the loaded project, matching
            ' SetActiveLabel(1) and the data label activation that follows.
            Call CreateChildForm(1, Nothing, 0, 0, 0, False, False, True)

            ulbData.SetAcTive(True) '将激活Label置为数据中心汇总Label

            ' 将状态信息和加载条置为空
            lblStatus2.ResetText()

            ' 设置按钮可用
            Call Button_Use(True)

            '初始化TreeViewMenu的状态
            InitTreeViewMenuState(True)
        End If

    End Sub

    '退出
    Private Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

#End Region

#End Region

#Region "对数据的处理"

    ' 新建项目
    Private Sub NewProject()
        Dim blnCancel As Boolean
        Dim strTemplateName As String

        ' 设置光标为等待光标
        Cursor = Cursors.WaitCursor

        ' Only an OK result from the dialog closes the current project and loads another.
        ' Cancelling keeps the current state, and buttons are disabled only when no project is
        ' open.
        Dim frmNewPrj As New frmNewPrj(3)
        If frmNewPrj.ShowDialog(Me) = MsgBoxResult.Ok Then
            '如果当前有已打开的工程需要先关闭
            blnCancel = False
            Call PromptUser_ClosePrj(blnCancel, False)
            If blnCancel Then
                Cursor = Cursors.Default
                Exit Sub
            End If

            '显示返回的信息
            Me.Invalidate()
            Me.Update()


            '从帮助中调入老工程文件
            If frmNewPrj.GetTransfedOldPrjFlag = "" Then
            End If



            '调入模板工程文件
            If frmNewPrj.GetOpenedPrjName = "" Then
                ' An empty opened-project name means the dialog asked for a new project from the
                ' chosen project number; otherwise the named file is opened.
                Call MenuNewClick_Sub(frmNewPrj.GetPrjNo)
            Else
                Call MenuOpenClick_Sub(frmNewPrj.GetOpenedPrjName, frmNewPrj.GetTransfedOldPrjFlag, "")
            End If

            '获取模板名称
            Try
                ' The template name comes from the first TemplateInf row. A missing table or row
                ' lands in the Catch and yields an empty name.
                strTemplateName = Trim(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUName"))
            Catch ex As Exception
                strTemplateName = ""
            End Try

            '判断模板类型
            If Not G_ProjectFileName = "" AndAlso strTemplateName = "新准则中评协格式" Then
                m_Model_Type = 3
            Else
                m_Model_Type = 0
            End If

            If Not G_ProjectFileName = "" Then

                TimerInitialize()

                '初始化TreeView中的Menu显示状态
                SetActiveLabel(1)

                Call CreateChildForm(1, Nothing, 0, 0, 0, False, False, True)

                ulbData.SetAcTive(True) '将激活Label置为数据中心汇总Label

                ' 将状态信息和加载条置为空
                lblStatus2.ResetText()

                ' 设置按钮可用
                Call Button_Use(True)

                '初始化TreeViewMenu的状态
                InitTreeViewMenuState(True)
            End If


            ' The status bar shows the template name even when loading failed, in which case it is
            ' blank.
            lblStatus1.Text = strTemplateName
        Else
            If G_ProjectFileName = "" Then
                '设置按钮不可用
                Call Button_Use(False)

                '初始化TreeViewMenu的状态
                InitTreeViewMenuState(False)
            End If
        End If

        ' 恢复光标
        Cursor = Cursors.Default
    End Sub

    Private Sub DelProject()
        Dim blnCancel As Boolean
        Dim strTemplateName As String

        ' 设置光标为等待光标
        Cursor = Cursors.WaitCursor

        ' Follows the same close, load, template and UI steps as NewProject, but its choices come
        ' from the frmDelPrj dialog.
        Dim frmDelVarPrj As New frmDelPrj(0)
        If frmDelVarPrj.ShowDialog(Me) = MsgBoxResult.Ok Then
            '如果当前有已打开的工程需要先关闭
            blnCancel = False
            Call PromptUser_ClosePrj(blnCancel, False)
            If blnCancel Then
                Cursor = Cursors.Default
                Exit Sub
            End If

            '显示返回的信息
            Me.Invalidate()
            Me.Update()


            '从帮助中调入老工程文件
            If frmDelVarPrj.GetTransfedOldPrjFlag = "" Then
            End If


            '调入模板工程文件
            If frmDelVarPrj.GetOpenedPrjName = "" Then
                Call MenuNewClick_Sub(frmDelVarPrj.GetPrjNo)
            Else
                Call MenuOpenClick_Sub(frmDelVarPrj.GetOpenedPrjName, frmDelVarPrj.GetTransfedOldPrjFlag, "")
            End If

            '获取模板名称
            Try
                strTemplateName = Trim(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUName"))
            Catch ex As Exception
                strTemplateName = ""
            End Try

            '判断模板类型
            If Not G_ProjectFileName = "" AndAlso strTemplateName = "新准则中评协格式" Then
                m_Model_Type = 3
            Else
                m_Model_Type = 0
            End If

            If Not G_ProjectFileName = "" Then

                TimerInitialize()

                '初始化TreeView中的Menu显示状态
                SetActiveLabel(1)

                Call CreateChildForm(1, Nothing, 0, 0, 0, False, False, True)

                ulbData.SetAcTive(True) '将激活Label置为数据中心汇总Label

                ' 将状态信息和加载条置为空
                lblStatus2.ResetText()

                ' 设置按钮可用
                Call Button_Use(True)

                '初始化TreeViewMenu的状态
                InitTreeViewMenuState(True)
            End If

            lblStatus1.Text = strTemplateName
        Else
            If G_ProjectFileName = "" Then
                ' 设置按钮不可用
                Call Button_Use(False)

                '初始化TreeViewMenu的状态
                InitTreeViewMenuState(False)
            End If
        End If

        ' 恢复光标
        Cursor = Cursors.Default
    End Sub

    Private Sub OpenProjectNew()
        Dim blnCancel As Boolean
        Dim frmOpenPrj As frmOpenPrjNew
        Dim strTemplateName As String

        ' 设置光标为等待光标
        Cursor = Cursors.WaitCursor


        ' Same flow as NewProject. It also passes the dialog's template name to MenuOpenClick_Sub
        ' and reads the project currency labels.
        frmOpenPrj = New frmOpenPrjNew(0)
        If frmOpenPrj.ShowDialog(Me) = MsgBoxResult.Ok Then
            '如果当前有已打开的工程需要先关闭
            blnCancel = False
            Call PromptUser_ClosePrj(blnCancel, False)
            If blnCancel Then
                Cursor = Cursors.Default
                Exit Sub
            End If

            '显示返回的信息
            Me.Invalidate()
            Me.Update()


            '从帮助中调入老工程文件
            If frmOpenPrj.GetTransfedOldPrjFlag = "" Then
            End If


            '调入模板工程文件
            If frmOpenPrj.GetOpenedPrjName = "" Then
                Call MenuNewClick_Sub(frmOpenPrj.GetPrjNo)
            Else
                Call MenuOpenClick_Sub(frmOpenPrj.GetOpenedPrjName, frmOpenPrj.GetTransfedOldPrjFlag, frmOpenPrj.GetTemplateName)
            End If

            '获取模板名称
            Try
                strTemplateName = Trim(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUName"))
                ' Currency labels come from the first INF_ProjectInf row. If that read or the
                ' template read throws, both currency labels fall back to the fixed yuan and
                ' ten-thousand-yuan defaults.
                G_RegInfo.strMoneyType = G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PICoin")
                G_RegInfo.strMoneyTypeW = G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIWCoin")
            Catch ex As Exception
                strTemplateName = ""
                G_RegInfo.strMoneyType = "人民币元"
                G_RegInfo.strMoneyTypeW = "人民币万元"
            End Try

            '判断模板类型
            If Not G_ProjectFileName = "" AndAlso strTemplateName = "新准则中评协格式" Then
                m_Model_Type = 3
            Else
                m_Model_Type = 0
            End If

            If Not G_ProjectFileName = "" Then

                TimerInitialize()

                '初始化TreeView中的Menu显示状态
                SetActiveLabel(1)

                ' The auto-run setting decides the last argument to CreateChildForm: 0 passes
                ' True, any other value passes False.
                If G_RegInfo.intChkAutoRunFrmData = 0 Then
                    Call CreateChildForm(1, Nothing, 0, 0, 0, False, False, True)
                Else
                    Call CreateChildForm(1, Nothing, 0, 0, 0, False, False, False)
                End If

                ulbData.SetAcTive(True) '将激活Label置为数据中心汇总Label

                ' 将状态信息和加载条置为空
                lblStatus2.ResetText()

                ' 设置按钮可用
                Call Button_Use(True)

                '初始化TreeViewMenu的状态
                InitTreeViewMenuState(True)
            End If

            lblStatus1.Text = strTemplateName
        Else
            If G_ProjectFileName = "" Then
                ' 设置按钮不可用
                Call Button_Use(False)

                '初始化TreeViewMenu的状态
                InitTreeViewMenuState(False)
            End If
        End If

        ' 恢复光标
        Cursor = Cursors.Default
    End Sub


    ' 打开项目(帮助中输入)
    Public Sub OpenProjectNewEx(ByVal strFileName As String)
        Dim blnCancel As Boolean
        Dim strTemplateName As String

        ' 设置光标为等待光标
        Cursor = Cursors.WaitCursor

        ' 如果当前有已打开的工程需要先关闭
        blnCancel = False
        ' Unlike the menu paths, this opens a file given by the caller with no dialog, and passes
        ' True to PromptUser_ClosePrj.
        Call PromptUser_ClosePrj(blnCancel, True)
        If blnCancel Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        '显示返回的信息
        Me.Invalidate()
        Me.Update()

        '调入模板工程文件

        Call MenuOpenClick_Sub(strFileName, "", "")

        '获取模板名称
        Try
            strTemplateName = Trim(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUName"))
        Catch ex As Exception
            strTemplateName = ""

        End Try

        '判断模板类型
        If Not G_ProjectFileName = "" AndAlso strTemplateName = "新准则中评协格式" Then
            m_Model_Type = 3
        Else
            m_Model_Type = 0
        End If

        ' No child form is created here. After a successful load only labels, buttons and the tree
        ' menu are initialised, and the caller can open forms afterwards.
        If Not G_ProjectFileName = "" Then

            TimerInitialize()

            '初始化TreeView中的Menu显示状态
            SetActiveLabel(1)


            ulbData.SetAcTive(True) '将激活Label置为数据中心汇总Label

            ' 将状态信息和加载条置为空
            lblStatus2.ResetText()

            ' 设置按钮可用
            Call Button_Use(True)

            '初始化TreeViewMenu的状态
            InitTreeViewMenuState(True)
        End If
        lblStatus1.Text = strTemplateName

        ' 恢复光标
        Cursor = Cursors.Default
    End Sub
#End Region

End Class
