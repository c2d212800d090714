' Runs the main form's help-menu and toolbar commands: it opens or brings forward the help
' document and the calculator, opens, saves and evaluates projects, starts external tools, and
' shows the settings, about and readjustment dialogs. The help and calculator launches keep
' process state in form fields (m_iProc_HelpID, m_blnZero, m_ProcessCalc), so a later click tries
' to activate the running window before starting another one. Several commands call
' basProtect.CheckCurrentSystemExecute first and stop when it returns nonzero. Commands that close
' child forms first call IsCosDataTablesChanged and offer to save through SaveAllChildData.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports C1.Win.C1Command
Imports ADODB
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "私有常量"

#End Region

#Region "私有变量"

#End Region

#Region "窗体事件"
    Private Sub mnuZCPGHelp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuZCPGHelp.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' A new help process starts directly only when no ID is recorded and the last start did
        ' not return an empty result. Otherwise the recorded ID is activated first, and if
        ' AppActivate throws, for example because the help window was closed, the help is started
        ' again.
        If m_iProc_HelpID = 0 And Not m_blnZero Then
            runHelp()
        Else
            Try
                AppActivate(m_iProc_HelpID)
            Catch ex As Exception
                runHelp()
            End Try
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub runHelp()
        Dim strFilePath As String
        Dim psi As System.Diagnostics.ProcessStartInfo

        ' Backslashes in HELP_ZCPG become the platform separator before the name is joined to the
        ' registered help folder.
        strFilePath = Path.Combine(G_RegInfo.strHelpPath, HELP_ZCPG.Replace("\"c, Path.DirectorySeparatorChar))

        psi = New System.Diagnostics.ProcessStartInfo()

        If File.Exists(strFilePath) Then
            psi.FileName = strFilePath
            psi.WindowStyle = System.Diagnostics.ProcessWindowStyle.Maximized
            psi.UseShellExecute = True
            ' The start info is passed to OpenWithDesktop before Process.Start, so any change it
            ' makes to psi applies to this launch.
            OpenWithDesktop(psi)

            Dim procHelp As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
            ' With shell execute, Process.Start can return Nothing when no new process is created.
            ' The ID is then stored as 0 and m_blnZero becomes True, which sends the next click in
            ' mnuZCPGHelp_Click to the activation branch.
            If procHelp Is Nothing Then m_iProc_HelpID = 0 Else m_iProc_HelpID = procHelp.Id
            If m_iProc_HelpID = 0 Then
                m_blnZero = True
            Else
                m_blnZero = False
            End If
        Else
            ' A missing help file only shows a warning, and m_iProc_HelpID and m_blnZero keep
            ' their previous values.
            MessageBox.Show("指定路径下没有找到资产评估的帮助文档！路径：" & strFilePath, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        psi = Nothing
    End Sub

    Private Sub mnuUpdate_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuUpdate.Click
    End Sub

    Private Sub mnuGoShpm_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuGoShpm.Click
        ' Opens the fixed web address through url.dll's FileProtocolHandler, so the system's
        ' default URL handler does the work.
        Shell("rundll32 url.dll FileProtocolHandler www.softwarevendor.example", AppWinStyle.MinimizedFocus)
    End Sub

    Private Sub mnuGoSearch_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuGoSearch.Click
    End Sub

    Private Sub mnuAbout_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mnuAbout.Click

        Dim frmAboutDlg As frmAbout

        frmAboutDlg = New frmAbout
        frmAboutDlg.ShowDialog()
        ' ShowDialog does not dispose a modal form when it closes, so the dialog is disposed here
        ' by hand.
        frmAboutDlg.Dispose()

    End Sub


    Private Sub cmdNewOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdNewOpen.Click

        Dim tframChildForm As FrmMdiChild

        ' All MDI children are closed only when no project file name is set. Otherwise
        ' OpenProjectNew runs with the current children still open.
        If G_ProjectFileName = "" Then
            For Each tframChildForm In Me.MdiChildren
                tframChildForm.Close()
                tframChildForm = Nothing
            Next
        End If

        OpenProjectNew()

    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click

        Dim tframChildForm As FrmMdiChild

        ' A nonzero result from the protection check cancels the save before the cursor changes.
        If basProtect.CheckCurrentSystemExecute(True) <> 0 Then Return

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        tframChildForm = Me.ActiveMdiChild
        ' Only the active child is saved, with False passed as the second argument.
        ' SaveAllChildData handles every child.
        SaveOneChildData(tframChildForm, False)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdSaveAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAll.Click

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        SaveAllChildData()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdEvaluateCOS_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdEvaluateCOS.Click

        If IsCosDataTablesChanged() Then
            Dim iResult As System.Windows.Forms.DialogResult
            ' Yes saves all children, No goes on without saving, and Cancel leaves before any form
            ' is closed.
            iResult = MsgBox("是否需要先保存当前项目数据？", MsgBoxStyle.YesNoCancel, "成本法")
            If iResult = MsgBoxResult.Yes Then
                SaveAllChildData()
            ElseIf iResult = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        ' CloseAllFormEX(5) runs before the cost-evaluation child form is created.
        CloseAllFormEX(5)
        CreateChildForm(FORM_EVALUATE_COST, Nothing)
    End Sub

    Private Sub cmdCalcTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdCalcTool.Click

        Dim strCalcFilePath As String
        Dim strSysDir As String


        ' The button stays disabled while the launch runs, and the Finally block re-enables it on
        ' every path, including errors.
        cmdCalcTool.Enabled = False
        Try

            strSysDir = Environment.SystemDirectory

            ' On Windows 9x the parent of the system directory is used, so C:\Windows\System gives
            ' C:\Windows. On NT the system directory itself is used.
            If Environment.OSVersion.Platform = PlatformID.Win32Windows Then
                strSysDir = Directory.GetParent(System.Environment.SystemDirectory).FullName
            ElseIf Environment.OSVersion.Platform = PlatformID.Win32NT Then

            End If

            strCalcFilePath = Path.Combine(strSysDir, "calc.exe")

            ' The first click creates and starts the process, and later clicks activate it by ID.
            ' If that ID no longer has a window, AppActivate's ArgumentException is ignored and
            ' m_ProcessCalc is kept.
            If m_ProcessCalc Is Nothing Then
                m_ProcessCalc = New System.Diagnostics.Process()
                m_ProcessCalc.EnableRaisingEvents = True
                m_ProcessCalc.StartInfo.FileName = strCalcFilePath
                m_ProcessCalc.StartInfo.UseShellExecute = False
                m_ProcessCalc.StartInfo.ErrorDialog = False
                m_ProcessCalc.Start()

            Else
                Try
                    AppActivate(m_ProcessCalc.Id)
                Catch ex As System.ArgumentException
                    '未找到
                End Try
            End If

        Catch ex As System.IO.FileNotFoundException
            ' On a start failure the message is shown and m_ProcessCalc is disposed and cleared,
            ' so the next click builds a new process.
            MessageBox.Show(ex.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)

            If Not m_ProcessCalc Is Nothing Then
                m_ProcessCalc.Dispose()
                m_ProcessCalc = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)

            If Not m_ProcessCalc Is Nothing Then
                m_ProcessCalc.Dispose()
                m_ProcessCalc = Nothing
            End If

        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            cmdCalcTool.Enabled = True
        End Try

    End Sub


    Private Sub cmdPriceQuery_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdPriceQuery.Click

        Dim intOSPlatform As Integer

        ' The platform code is 1 for Windows 9x, 2 for NT and 0 for any other platform, and it is
        ' passed to StartProcPrice.
        If System.Environment.OSVersion.Platform = PlatformID.Win32Windows Then
            'windows 95/98/ME
            intOSPlatform = 1

        ElseIf System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            'this OS support win16 so we can use the OpenProcess
            intOSPlatform = 2
        End If
        StartProcPrice(intOSPlatform)

    End Sub

    Private Sub cmdFormularTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdFormularTool.Click

        Dim intOSPlatform As Integer

        ' The same platform mapping as the price query is used here, with the code passed to
        ' StartFormular.
        If System.Environment.OSVersion.Platform = PlatformID.Win32Windows Then
            'windows 95/98/ME
            intOSPlatform = 1

        ElseIf System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            'this OS support win16 so we can use the OpenProcess
            intOSPlatform = 2
        End If
        StartFormular(intOSPlatform)

    End Sub

    Private Sub cmdTplTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdTplTool.Click

        Dim tfrmChildForm As FrmMdiChild
        Dim iResult As System.Windows.Forms.DialogResult

        If basProtect.CheckCurrentSystemExecute(True) <> 0 Then Return

        cmdTplTool.Enabled = False

        If System.Environment.OSVersion.Platform = PlatformID.Win32Windows Then
            'windows 95/98/ME
            Microsoft.VisualBasic.MsgBox("系统检测到您使用的操作系统可能是Windows 98，在Win9x系统下本软件不支持此功能！", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
            Exit Sub
        ElseIf System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            ' Yes saves all children and No discards table changes through
            ' RejectAllTableDataChanges. Cancel goes on without doing either.
            If IsCosDataTablesChanged() Then
                iResult = MsgBox("是否需要先保存当前项目数据的更改？ 是--保存；否--不保存；", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
                If iResult = MsgBoxResult.Yes Then
                    SaveAllChildData()
                ElseIf iResult = MsgBoxResult.No Then
                    RejectAllTableDataChanges()
                End If
            End If
            'this OS support win16 so we can use the OpenProcess
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            For Each tfrmChildForm In Me.MdiChildren
                ' Formula-definition and bill-making child forms are closed before the template
                ' designer process starts.
                If tfrmChildForm.FormStyle = FORM_DEFINE_FORMULA Or tfrmChildForm.FormStyle = FORM_MAKE_BILL Then
                    tfrmChildForm.Close()
                    tfrmChildForm = Nothing
                End If
            Next
            StartProcTblDesign()
        End If
        cmdTplTool.Enabled = True
    End Sub

    Private Sub cmdRestoreAdj_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdRestoreAdj.Click
        Dim frmReArrangeDlg As frmReArrange

        If basProtect.CheckCurrentSystemExecute(True) <> 0 Then Return

        frmReArrangeDlg = New frmReArrange
        Try
            ' Any exception from showing the readjustment dialog is replaced by a generic message,
            ' and the dialog is disposed after it either way.
            frmReArrangeDlg.ShowDialog()
        Catch ex As Exception
            MessageBox.Show("显示恢复调整界面出错！")
        End Try
        frmReArrangeDlg.Dispose()
    End Sub


    Private Sub cmdPersonInf_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdPersonInf.Click

        CreateChildForm(4, Nothing, 0, 0, 0, False, False, True)

    End Sub

    Private Sub cmdSystemSet_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdSystemSet.Click

        Dim frmSet As frmSystemSetting

        frmSet = New frmSystemSetting
        If frmSet.ShowDialog() = DialogResult.OK Then
            If G_ProjectFileName <> "" Then
                ' After OK with a project open, FieldInf is saved only if it has pending changes.
                ' AcceptChanges runs only when SavePrj returns 0, so a failed save leaves the
                ' changes pending.
                If Not G_DataSet.Tables("FieldInf").GetChanges Is Nothing Then '捕捉数据更改
                    If SavePrj(G_ProjectFileName, G_DataSet.Tables("FieldInf")) = 0 Then G_DataSet.Tables("FieldInf").AcceptChanges()
                End If
            End If
        Else
            ' Any result other than OK rejects pending FieldInf changes, so the in-memory settings
            ' go back to their last accepted state.
            If G_ProjectFileName <> "" Then G_DataSet.Tables("FieldInf").RejectChanges() '放弃更改
        End If
        frmSet.Dispose()
        frmSet = Nothing

    End Sub
#End Region
End Class
