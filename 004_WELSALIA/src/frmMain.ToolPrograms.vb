' Launches the external table designer, formula tool and price tool from the MDI main window, and
' handles the commands that arrange, show or close child windows. Each tool is held in a Process
' field that is created only when null, brought to the front instead of relaunched while it
' exists, and set back to Nothing by its Exited handler or after a failed start. On the Win9x
' platform the formula and price tools are tracked only by the process id that Shell returns.
' Starting the table designer disables and minimizes the main window and clears m_bActiveNow, so
' the Activated and Deactivate handlers keep the window minimized. Once the designer exits,
' m_ProcessTBDSN_Exited records its exit code, restores the saved layout and sets m_bActiveNow
' again; an exit code of 1 makes the next activation reload the project through AdjustCurrentPrj.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts the table designer only on NT-family platforms and just warns on Win9x. Pending
    ''' project edits are saved or discarded first, and table windows are closed before the designer
    ''' starts. If the user answers Cancel, the edits are neither saved nor rejected, but the
    ''' handler still closes the table windows and starts the designer.
    ''' </summary>
    Private Sub mnuTplTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTplTool.Click
        If CheckCurrentSystemExecute(True) Then Exit Sub
        If System.Environment.OSVersion.Platform = PlatformID.Win32Windows Then
            MsgBox("系统检测到您使用的操作系统可能是Windows 98，在Win9x系统下本软件不支持此功能！", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, MSGTITLE_ZCPG)
        ElseIf System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            '关闭所有表格设计窗口
            Dim mdiChild As FrmMdiChild, msgRet As MsgBoxResult
            '或者已修改的项目文件，也应该提示保存或放弃修改
            If IsCosDataTablesChanged() Then
                ' Yes saves every child's data and No rejects all table changes. Any other answer
                ' falls through with the edits untouched.
                msgRet = MsgBox("是否需要先保存当前项目数据的更改？ 是--保存；否--不保存；", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, MSGTITLE_ZCPG)
                If msgRet = MsgBoxResult.Yes Then
                    SaveAllChildData()
                ElseIf msgRet = MsgBoxResult.No Then
                    RejectAllTableDataChanges()
                End If
            End If
            ' The wait cursor set here is reset to Default by the Finally block in
            ' StartProcTblDesign.
            Me.Cursor = Cursors.WaitCursor
            ' Only children of style TABLE are closed; every other MDI child stays open while the
            ' designer runs.
            For Each mdiChild In Me.MdiChildren
                If mdiChild.FormStyle = FORMSTYLE.TABLE Then
                    mdiChild.Close()
                    mdiChild = Nothing
                End If
            Next
            ' If m_ProcessTBDSN is still held from an earlier launch, this only activates that
            ' instance instead of starting a second one.
            StartProcTblDesign()
        End If
    End Sub

    ''' <summary>
    ''' Maps the platform to the code StartFormular expects: 1 for Win9x and 2 for NT. On any other
    ''' platform the Integer keeps its default of 0, which matches neither branch in StartFormular,
    ''' so nothing is launched.
    ''' </summary>
    Private Sub mnuFormularTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormularTool.Click
        Dim intOSPlatform As Integer
        If System.Environment.OSVersion.Platform = PlatformID.Win32Windows Then
            intOSPlatform = 1
        ElseIf System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            intOSPlatform = 2
        End If
        StartFormular(intOSPlatform)
    End Sub

    ''' <summary>
    ''' Uses the same platform mapping as the formula tool; a value of 0 makes StartProcPrice do
    ''' nothing.
    ''' </summary>
    Private Sub mnuPriceQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPriceQuery.Click
        Dim intOSPlatform As Integer
        If System.Environment.OSVersion.Platform = PlatformID.Win32Windows Then
            intOSPlatform = 1
        ElseIf System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            intOSPlatform = 2
        End If
        StartProcPrice(intOSPlatform)
    End Sub

    Private Sub mnuAffixManage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAffixManage.Click
        ' A True result from CheckCurrentSystemExecute cancels the command before any child form
        ' is created.
        If CheckCurrentSystemExecute(True) Then Exit Sub
        CreateChildForm(FORMSTYLE.AFFIXMANAGE, Nothing, 0, 0, 0, False, False, True)
    End Sub

    ''' <summary>
    ''' Does nothing if a Reassessment child is already open. Otherwise it closes the other children
    ''' through CloseAllFormEX and opens the form only when no winword process is running.
    ''' </summary>
    Private Sub mnuReassessment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReassessment.Click
        If CheckCurrentSystemExecute(True) Then Exit Sub
        Dim mdiChild As FrmMdiChild
        Dim oWordApp As Diagnostics.Process()
        For Each mdiChild In Me.MdiChildren
            If mdiChild.FormStyle = FORMSTYLE.Reassessment Then Exit Sub
        Next
        '实现自动关闭系统中打开的其他子窗体，保持当前操作流程
        Call CloseAllFormEX(FORMSTYLE.Reassessment)

        ' GetProcessesByName matches the process name without its extension, so any running
        ' instance blocks the form. CloseAllFormEX has already run by this point, so the other
        ' children stay closed even when the form is refused.
        oWordApp = System.Diagnostics.Process.GetProcessesByName("winword")
        If oWordApp.Length <> 0 Then
            MessageBox.Show("请关闭打开中Word文件。注意在操作评估报告过程中，请不要打开其他Word文件。")
        Else
            MessageBox.Show("注意在操作评估报告过程中，请不要打开其他Word文件。")
            CreateChildForm(FORMSTYLE.Reassessment, Nothing, 0, 0, 0, False, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same guard sequence as mnuReassessment_Click, but for the MODELEDIT child form.
    ''' </summary>
    Private Sub mnuModelEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuModelEdit.Click
        If CheckCurrentSystemExecute(True) Then Exit Sub
        Dim mdiChild As FrmMdiChild
        Dim oWordApp As Diagnostics.Process()
        For Each mdiChild In Me.MdiChildren
            If mdiChild.FormStyle = FORMSTYLE.MODELEDIT Then Exit Sub
        Next

        '实现自动关闭系统中打开的其他子窗体，保持当前操作流程
        Call CloseAllFormEX(FORMSTYLE.MODELEDIT)
        oWordApp = System.Diagnostics.Process.GetProcessesByName("winword")
        If oWordApp.Length <> 0 Then
            MessageBox.Show("请关闭打开中Word文件。注意在操作模板编辑过程中，请不要打开其他Word文件。")
        Else
            MessageBox.Show("注意在操作模板编辑过程中，请不要打开其他Word文件。")
            CreateChildForm(FORMSTYLE.MODELEDIT, Nothing, 0, 0, 0, False, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Platform 2 tracks the price tool through m_ProcessPrice: the process is created only when
    ''' the field is null, started directly without the shell, and activated by its id while the
    ''' field is held. Platform 1 keeps only the id that Shell returns, in m_iProc_PRICEID. A
    ''' Win32Exception from Start disposes and clears the field without showing a message, so the
    ''' next click tries a fresh start.
    ''' </summary>
    Private Sub StartProcPrice(Optional ByVal intOSVerPlatForm As Integer = 2)
        Dim strPricePath As String
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The path is resolved against the program's folder, where the build puts the tools;
            ' a file dialog may have moved the working directory.
            strPricePath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Price.exe")
            If (intOSVerPlatForm = 2) Then
                'professional os's accessible
                If (m_ProcessPrice Is Nothing) Then
                    ' EnableRaisingEvents is what lets m_ProcessPrice_Exited fire. That handler
                    ' clears the field after the tool closes; without it, later clicks would keep
                    ' trying to activate an id that has already exited.
                    m_ProcessPrice = New Process
                    'Grant Permission
                    m_ProcessPrice.EnableRaisingEvents = True
                    m_ProcessPrice.StartInfo.FileName = strPricePath
                    m_ProcessPrice.StartInfo.UseShellExecute = False
                    Try
                        m_ProcessPrice.Start()
                    Catch ex As System.ComponentModel.Win32Exception
                        If (Not m_ProcessPrice Is Nothing) Then
                            m_ProcessPrice.Dispose()
                            m_ProcessPrice = Nothing
                        End If
                    End Try
                    ' End of Try
                Else
                    Try
                        ' An ArgumentException here is ignored and the field is left as it is, so
                        ' clearing a stale process depends on the Exited handler.
                        AppActivate(m_ProcessPrice.Id)
                    Catch ex As ArgumentException
                    End Try
                    ' End of Try 
                End If
            ElseIf (intOSVerPlatForm = 1) Then
                Try
                    ' If no window matches the stored id, AppActivate throws ArgumentException.
                    ' The id is then reset to 0, which makes the Shell call below relaunch the
                    ' tool.
                    AppActivate(m_iProc_PRICEID)
                Catch ex2 As ArgumentException
                    m_iProc_PRICEID = 0
                End Try
                If (m_iProc_PRICEID = 0) Then
                    ' With Wait set to False, Shell returns the new process id at once, and later
                    ' clicks pass that id to AppActivate.
                    m_iProc_PRICEID = Shell(strPricePath, AppWinStyle.NormalFocus, False)
                End If
            End If
        Catch ex3 As Exception
            ' Other failures, such as Shell not finding the file, are shown to the user. The
            ' Finally block restores the cursor on every path.
            MessageBox.Show(ex3.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same launch-or-activate scheme as StartProcPrice, for FormulaTool.exe and the
    ''' fields m_ProcessFormular and m_iProc_FORMULID.
    ''' </summary>
    Private Sub StartFormular(Optional ByVal intOSVerPlatForm As Integer = 2)
        Dim strFormularPath As String
        Try
            Me.Cursor = Cursors.WaitCursor
            strFormularPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FormulaTool.exe")
            If (intOSVerPlatForm = 2) Then
                'professional os's accessible
                If (m_ProcessFormular Is Nothing) Then
                    m_ProcessFormular = New Process
                    'Grant Permission
                    m_ProcessFormular.EnableRaisingEvents = True
                    m_ProcessFormular.StartInfo.FileName = strFormularPath
                    m_ProcessFormular.StartInfo.UseShellExecute = False
                    Try
                        m_ProcessFormular.Start()
                    Catch ex As ComponentModel.Win32Exception
                        If (Not m_ProcessFormular Is Nothing) Then
                            m_ProcessFormular.Dispose()
                            m_ProcessFormular = Nothing
                        End If
                        ' Unlike the price tool, a failed start is reported to the user after the
                        ' field has been disposed and cleared.
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MSGTITLE_ZCPG)
                    End Try
                    ' End of Try
                Else
                    Try
                        AppActivate(m_ProcessFormular.Id)
                    Catch ex As ArgumentException
                    End Try
                    ' End of Try
                End If
            ElseIf (intOSVerPlatForm = 1) Then
                Try
                    AppActivate(m_iProc_FORMULID)
                Catch ex2 As ArgumentException
                    m_iProc_FORMULID = 0
                End Try
                If (m_iProc_FORMULID = 0) Then
                    m_iProc_FORMULID = Shell(strFormularPath, AppWinStyle.NormalFocus, False)
                End If
            End If
        Catch ex3 As IO.FileNotFoundException
            MessageBox.Show(ex3.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex4 As Exception
            MessageBox.Show(ex4.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Releases and clears the process field so that the next request starts a new instance instead
    ''' of activating one that has exited.
    ''' </summary>
    Private Sub m_ProcessCalc_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ProcessCalc.Exited
        m_ProcessCalc.Close()
        m_ProcessCalc.Dispose()
        m_ProcessCalc = Nothing
    End Sub

    ''' <summary>
    ''' Once the field is Nothing, StartFormular takes its create-and-start path on the next click.
    ''' </summary>
    Private Sub m_ProcessFormular_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ProcessFormular.Exited
        m_ProcessFormular.Close()
        m_ProcessFormular.Dispose()
        m_ProcessFormular = Nothing
    End Sub

    ''' <summary>
    ''' Once the field is Nothing, StartProcPrice takes its create-and-start path on the next click.
    ''' </summary>
    Private Sub m_ProcessPrice_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ProcessPrice.Exited
        m_ProcessPrice.Close()
        m_ProcessPrice.Dispose()
        m_ProcessPrice = Nothing
    End Sub

    ''' <summary>
    ''' The Exited event can arrive on a thread other than the form's, so the handler posts itself
    ''' back with BeginInvoke before it touches the form. It reads ExitCode before calling Close,
    ''' because the exit code is no longer available after the process object is closed. Setting
    ''' m_bActiveNow stops Activated and Deactivate from forcing the window to stay minimized.
    ''' </summary>
    Private Sub m_ProcessTBDSN_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ProcessTBDSN.Exited
        If Me.InvokeRequired Then
            Me.BeginInvoke(New EventHandler(AddressOf m_ProcessTBDSN_Exited), sender, e)
            Exit Sub
        End If
        m_ProcTBDSNRet = m_ProcessTBDSN.ExitCode
        m_ProcessTBDSN.Close()
        m_ProcessTBDSN.Dispose()
        m_ProcessTBDSN = Nothing
        m_bActiveNow = True
        ' The window is minimized first and then set from the mode saved in G_RegInfo. A mode that
        ' matches none of the three constants falls back to maximized and centered.
        Me.WindowState = FormWindowState.Minimized
        If Trim(G_RegInfo.strWindowShowMode) = WINSHOWMODE_NORMAL Then
            ' Normal mode also restores the saved position and size.
            Me.WindowState = FormWindowState.Normal
            Me.Left = G_RegInfo.intWindowLeft
            Me.Top = G_RegInfo.intWindowTop
            Me.Height = G_RegInfo.intWindowHeight
            Me.Width = G_RegInfo.intWindowWidth
        ElseIf Trim(G_RegInfo.strWindowShowMode) = WINSHOWMODE_MAXIMIZED Then
            Me.WindowState = FormWindowState.Maximized
        ElseIf Trim(G_RegInfo.strWindowShowMode) = WINSHOWMODE_MINIMIZED Then
            Me.WindowState = FormWindowState.Minimized
        Else
            Me.WindowState = FormWindowState.Maximized
            Me.StartPosition = FormStartPosition.CenterScreen
        End If
        ' The form is not re-enabled here; frmMain_Activated sets Enabled and carries out the
        ' reload when the exit code is 1.
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Launches TableDesigner.exe with the project file as its only argument. Before Start, the
    ''' main window is disabled and minimized and m_bActiveNow is cleared. Each catch block undoes
    ''' those three steps and disposes the process field, so a failed launch leaves the main window
    ''' usable and the next attempt starts fresh.
    ''' </summary>
    Private Sub StartProcTblDesign()
        Dim strTBDSNPath As String, eArgExp As ArgumentException, eFNFE2 As IO.FileNotFoundException, eWin32Exp As System.ComponentModel.Win32Exception, exp As Exception
        Try
            strTBDSNPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TableDesigner.exe")
            If m_ProcessTBDSN Is Nothing Then
                m_ProcessTBDSN = New Process
                m_ProcessTBDSN.EnableRaisingEvents = True
                m_ProcessTBDSN.StartInfo.FileName = strTBDSNPath
                ' When no project is open, the designer starts with no arguments.
                If G_ProjectFileName <> "" Then
                    Dim strProjectNameEX As String
                    ' Example: D:\Data Files\p.mdb contains a space, so it is passed wrapped in
                    ' double quotes, while D:\p.mdb is passed unchanged. A path whose only space
                    ' is at index 0 is not quoted, because the test is greater than 0.
                    If G_ProjectFileName.IndexOf(" ") > 0 Then
                        strProjectNameEX = """" & G_ProjectFileName & """"
                    Else
                        strProjectNameEX = G_ProjectFileName
                    End If
                    m_ProcessTBDSN.StartInfo.Arguments = strProjectNameEX
                End If
                m_ProcessTBDSN.StartInfo.UseShellExecute = False
                m_ProcessTBDSN.StartInfo.ErrorDialog = False

                ' m_bActiveNow is cleared before the window is minimized, so any Activated or
                ' Deactivate event raised during the change keeps it minimized.
                m_bActiveNow = False
                Me.Enabled = False
                Me.WindowState = FormWindowState.Minimized
                Me.Cursor = Cursors.AppStarting

                ' Start throws Win32Exception when the file cannot be run, and the catch blocks
                ' below then restore the window.
                m_ProcessTBDSN.Start()
            Else
                Try
                    AppActivate(m_ProcessTBDSN.Id)
                Catch eArgExp
                End Try
            End If

        Catch eFNFE2
            m_bActiveNow = True
            Me.Enabled = True
            Me.WindowState = FormWindowState.Normal
            MessageBox.Show(eFNFE2.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not m_ProcessTBDSN Is Nothing Then
                m_ProcessTBDSN.Dispose()
                m_ProcessTBDSN = Nothing
            End If
        Catch eWin32Exp
            m_bActiveNow = True
            Me.Enabled = True
            Me.WindowState = FormWindowState.Normal
            MessageBox.Show(eWin32Exp.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not m_ProcessTBDSN Is Nothing Then
                m_ProcessTBDSN.Dispose()
                m_ProcessTBDSN = Nothing
            End If

        Catch exp
            m_bActiveNow = True
            Me.Enabled = True
            Me.WindowState = FormWindowState.Normal
            MessageBox.Show(exp.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not m_ProcessTBDSN Is Nothing Then
                m_ProcessTBDSN.Dispose()
                m_ProcessTBDSN = Nothing
            End If
        Finally
            ' The cursor is reset even when the launch succeeds, so the AppStarting cursor lasts
            ' only until Start returns.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Works like StartProcTblDesign but adds -tID= and -tNM= switches after the project argument.
    ''' Example: project D:\p.mdb, strId 01 and strName X give the argument string D:\p.mdb -tID=01
    ''' -tNM=X. The switches are added only when G_ProjectFileName is not empty, and strName is not
    ''' quoted.
    ''' </summary>
    Function StartProcTblDesignEX(ByVal strId As String, ByVal strName As String)
        '定单结构！结聚符
        '-tID=01 -tNM=订单
        '当前进程启动参数数值化
        Dim strTBDSNPath As String
        Try
            strTBDSNPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TableDesigner.exe")
            If m_ProcessTBDSN Is Nothing Then
                m_ProcessTBDSN = New Process
                m_ProcessTBDSN.EnableRaisingEvents = True
                m_ProcessTBDSN.StartInfo.FileName = strTBDSNPath
                If G_ProjectFileName <> "" Then
                    Dim strProjectNameEX As String
                    If G_ProjectFileName.IndexOf(" ") > 0 Then
                        strProjectNameEX = """" & G_ProjectFileName & """"
                    Else
                        strProjectNameEX = G_ProjectFileName
                    End If
                    strProjectNameEX = strProjectNameEX & " -tID=" & strId
                    strProjectNameEX = strProjectNameEX & " -tNM=" & strName
                    m_ProcessTBDSN.StartInfo.Arguments = strProjectNameEX
                End If
                m_ProcessTBDSN.StartInfo.UseShellExecute = False
                m_ProcessTBDSN.StartInfo.ErrorDialog = False

                m_bActiveNow = False
                Me.Enabled = False
                Me.WindowState = FormWindowState.Minimized
                Me.Cursor = Cursors.AppStarting

                m_ProcessTBDSN.Start()
            Else
                Try
                    AppActivate(m_ProcessTBDSN.Id)
                Catch eArgExp As ArgumentException
                End Try
            End If

        Catch eFNFE2 As IO.FileNotFoundException
            m_bActiveNow = True
            Me.Enabled = True
            Me.WindowState = FormWindowState.Normal
            MessageBox.Show(eFNFE2.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not m_ProcessTBDSN Is Nothing Then
                m_ProcessTBDSN.Dispose()
                m_ProcessTBDSN = Nothing
            End If
        Catch eWin32Exp As ComponentModel.Win32Exception
            m_bActiveNow = True
            Me.Enabled = True
            Me.WindowState = FormWindowState.Normal
            MessageBox.Show(eWin32Exp.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not m_ProcessTBDSN Is Nothing Then
                m_ProcessTBDSN.Dispose()
                m_ProcessTBDSN = Nothing
            End If
        Catch eEx As Exception
            m_bActiveNow = True
            Me.Enabled = True
            Me.WindowState = FormWindowState.Normal
            MessageBox.Show(eEx.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not m_ProcessTBDSN Is Nothing Then
                m_ProcessTBDSN.Dispose()
                m_ProcessTBDSN = Nothing
            End If
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Sends str to the window hWnd as a WM_COPYDATA message. The text is encoded as UTF-8 and
    ''' copied into unmanaged memory, and that memory's pointer and byte count go into
    ''' COPYDATASTRUCT, with dwData set to 1000. Example: "abc" gives a cbData of 3, and a single
    ''' CJK character also gives 3, because it takes three bytes in UTF-8. No terminating null is
    ''' sent.
    ''' </summary>
    Private Function CopyDataToWindow(ByVal hWnd As IntPtr, ByVal str As String)
        Dim ichar As Byte
        Dim cds As COPYDATASTRUCT
        Dim by As Byte()

        '数据包数据获取，UNICODE编码效果最准！
        by = System.Text.Encoding.UTF8.GetBytes(str)

        '头标记设置
        cds.dwData = New IntPtr(1000)
        '数据内容大小设置
        cds.cbData = Runtime.InteropServices.Marshal.SizeOf(ichar) * by.Length
        '数据指针设置
        cds.lpData = Runtime.InteropServices.Marshal.AllocHGlobal(cds.cbData)
        ' SendMessage returns only after the receiving window has handled the message, so the
        ' buffer is still valid while that window reads it.
        Try
            '拷贝设置
            Runtime.InteropServices.Marshal.Copy(by, 0, cds.lpData, by.Length)
            '发送数据
            SendMessage(hWnd, WM_COPYDATA, 0, cds)
        Catch ex As Exception
            'Can Ignore this operation! Example:When use
            'modal dislog form when an mdi child form is loaded!
        Finally
            ' The buffer is freed on every path, including when SendMessage throws and the
            ' exception is ignored.
            Runtime.InteropServices.Marshal.FreeHGlobal(cds.lpData)
        End Try
    End Function

    ''' <summary>
    ''' While the designer runs, m_bActiveNow is False, so every activation re-minimizes
    ''' the main window. Exit code 1 reloads the project. AdjustCurrentPrj resets m_ProcTBDSNRet to
    ''' 0, so the reload runs only once per designer exit.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Returning here also skips the Enabled assignment below, so the form stays disabled until
        ' the Exited handler sets m_bActiveNow.
        If Not m_bActiveNow Then
            Me.WindowState = FormWindowState.Minimized
            Exit Sub
        End If
        If m_ProcTBDSNRet = 1 Then
            ' Invalidate followed by Update repaints the window before the long reload blocks the
            ' UI thread.
            Me.Cursor = Cursors.WaitCursor
            Me.Invalidate()
            Me.Update()
            AdjustCurrentPrj()
            Me.lblStatus2.ResetText()
        End If

        ' Exit code 11 re-enables the form without a reload and is reset to 0. Any other code
        ' except 1 is left as it is and causes no extra work.
        If m_ProcTBDSNRet = 11 Then
            m_ProcTBDSNRet = 0
            Me.Enabled = True
        End If

        Me.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Together with Activated, this keeps the main window minimized whenever focus changes while
    ''' the designer runs.
    ''' </summary>
    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        If Not m_bActiveNow Then Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Rebuilds G_DataSet from the project file in two passes. The first pass loads a fixed list of
    ''' structure tables. When GetTableData returns 0, it also builds the formula index table and
    ''' accepts the changes. After AdjustCosTbls, the second pass loads the data tables named in the
    ''' TableInf and Receipts_Inf rows, so those two tables must exist from the first pass.
    ''' </summary>
    Public Sub AdjustCurrentPrj()
        Dim collTblNameOrder As ArrayList
        m_ProcTBDSNRet = 0
        Me.lblStatus2.Text = "开始刷新当前项目数据，请稍候..."
        Me.lblStatus2.Refresh()
        m_ProgressBarRaiser = PGBRAISER_REFRESHDATAFROMTBDSN
        ' Clear followed by Reset drops both the rows and the table definitions, so every table is
        ' recreated from the file instead of being merged into old schemas.
        G_DataSet.Clear()
        G_DataSet.Reset()
        Dim drTmp As DataRow
        collTblNameOrder = New ArrayList
        collTblNameOrder.Add("RowInf")
        collTblNameOrder.Add("RelationInf")
        collTblNameOrder.Add("FieldInf")
        collTblNameOrder.Add("TableInf")
        collTblNameOrder.Add("TemplateInf")
        collTblNameOrder.Add("PrintGroupInf")
        collTblNameOrder.Add("INF_ProjectInf")
        collTblNameOrder.Add("INF_AssetFirmInf")
        collTblNameOrder.Add("INF_EvaluateInf")
        collTblNameOrder.Add("INF_GroupInf")
        collTblNameOrder.Add("TMP_FormZCPGModified")
        collTblNameOrder.Add("TabCNHInf")
        collTblNameOrder.Add("Receipts_CS")
        collTblNameOrder.Add("Receipts_Inf")
        collTblNameOrder.Add("Receipts_RowInf")
        collTblNameOrder.Add("Receipts_RelationInf")
        '固定行信息表
        collTblNameOrder.Add("Table_FixRow")
        If GetTableData(G_ProjectFileName, G_DataSet, collTblNameOrder) = 0 Then
            CreateFormularIndexTable(G_DataSet)
            G_DataSet.AcceptChanges()
        End If
        AdjustCosTbls()
        collTblNameOrder.Clear()
        ' TMP_FormZCPGModified is needed only up to AdjustCosTbls. Removing it throws if the first
        ' load did not create it.
        G_DataSet.Tables.Remove("TMP_FormZCPGModified")
        For Each drTmp In G_DataSet.Tables("TableInf").Rows
            ' CString with an empty default turns a null TBUName into an empty name, and trailing
            ' spaces are trimmed before the name is used as a table name in the second load.
            collTblNameOrder.Add(RTrim(CString(drTmp("TBUName"), "")))
        Next
        For Each drTmp In G_DataSet.Tables("Receipts_Inf").Rows
            collTblNameOrder.Add(RTrim(drTmp("RSName")))
        Next
        ' The return value of the second load is not checked. AcceptChanges marks the freshly
        ' loaded rows as unchanged, so the reload itself does not count as an edit.
        GetTableData(G_ProjectFileName, G_DataSet, collTblNameOrder)
        G_DataSet.AcceptChanges()
        '设置处理中状态为完成状态
        Me.lblStatus2.Text = "刷新当前项目数据完成！"
        Me.lblStatus2.Refresh()
        m_ProgressBarRaiser = PGBRAISER_NONE
    End Sub

    Private Sub mnuSetMdiToolVis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetMdiToolVis.Click
        Me.Cursor = Cursors.WaitCursor
        ChangeMdiFormToolVisible()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Menu-type children are minimized first, so the cascade applies to the remaining windows.
    ''' </summary>
    Private Sub mnuCascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCascade.Click
        Me.Cursor = Cursors.WaitCursor
        MinimizedAllMDI_FunMenuForm()
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.Cascade)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuHorizontal_Tile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHorizontal_Tile.Click
        Me.Cursor = Cursors.WaitCursor
        MinimizedAllMDI_FunMenuForm()
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.TileHorizontal)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuVertical_Tile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVertical_Tile.Click
        Me.Cursor = Cursors.WaitCursor
        MinimizedAllMDI_FunMenuForm()
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.TileVertical)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Every child is minimized first, so ArrangeIcons lines up all of them.
    ''' </summary>
    Private Sub mnuArrangIco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuArrangIco.Click
        Dim mdi As System.Windows.Forms.Form
        Me.Cursor = Cursors.WaitCursor
        For Each mdi In Me.MdiChildren
            mdi.WindowState = FormWindowState.Minimized
        Next
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.ArrangeIcons)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Closes TABLE and QUERY children in turn. If a child is not disposed after Close, which means
    ''' its closing was cancelled, the loop stops and the remaining windows stay open.
    ''' </summary>
    Private Sub mnuCloseAllDataForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCloseAllDataForm.Click
        Dim MledInst As FrmMdiChild
        Me.Cursor = Cursors.WaitCursor
        For Each MledInst In Me.MdiChildren
            If MledInst.FormStyle = FORMSTYLE.TABLE OrElse MledInst.FormStyle = FORMSTYLE.QUERY Then
                MledInst.Close()
                If Not MledInst.IsDisposed Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                Else
                    MledInst = Nothing
                End If
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Toggles the shared visibility flag and applies it only to children whose style is in the
    ''' listed set; other styles jump to LoopGoOn. The new state is returned through the ByRef
    ''' argument, and the menu text is changed to offer the opposite action.
    ''' </summary>
    Public Sub ChangeMdiFormToolVisible(Optional ByRef blnIsVisibleAfterChange As Boolean = False)
        Dim MledInst As FrmMdiChild, mdiCh As System.Windows.Forms.Form
        m_bIsMdiFormHeadToolVisible = Not m_bIsMdiFormHeadToolVisible
        For Each mdiCh In Me.MdiChildren
            ' CType throws if an MDI child is not a FrmMdiChild, so every child is expected to be
            ' one.
            MledInst = CType(mdiCh, FrmMdiChild)
            Select Case MledInst.FormStyle
                Case FORMSTYLE.TABLE, FORMSTYLE.GROUPUNITS, FORMSTYLE.RELATION, FORMSTYLE.AFFIXMANAGE, FORMSTYLE.Reassessment, FORMSTYLE.CALCULATE, FORMSTYLE.TEMPLATE, FORMSTYLE.QUERY, FORMSTYLE.CALCULATE2
                Case Else : GoTo LoopGoOn
            End Select
            MledInst.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
LoopGoOn:
        Next
        blnIsVisibleAfterChange = m_bIsMdiFormHeadToolVisible
        If blnIsVisibleAfterChange Then
            mnuSetMdiToolVis.Text = "隐藏子窗体工具栏(&S)"
        Else
            mnuSetMdiToolVis.Text = "显示子窗体工具栏(&S)"
        End If
    End Sub

    ''' <summary>
    ''' Read-only view of the flag that ChangeMdiFormToolVisible toggles.
    ''' </summary>
    Public ReadOnly Property IsMdiToolVisible() As Boolean
        Get
            Return m_bIsMdiFormHeadToolVisible
        End Get
    End Property

    ''' <summary>
    ''' Minimizes only SHORTCUTMENU, MAINMENU and FORMULARTOOL children; every other style jumps to
    ''' LoopGoOn and is left as it is.
    ''' </summary>
    Private Sub MinimizedAllMDI_FunMenuForm()
        Dim MledInst As FrmMdiChild, mdiCh As System.Windows.Forms.Form
        For Each mdiCh In Me.MdiChildren
            MledInst = CType(mdiCh, FrmMdiChild)
            Select Case MledInst.FormStyle
                Case FORMSTYLE.SHORTCUTMENU, FORMSTYLE.MAINMENU, FORMSTYLE.FORMULARTOOL
                Case Else : GoTo LoopGoOn
            End Select
            MledInst.WindowState = FormWindowState.Minimized
LoopGoOn:
        Next
    End Sub

End Class
