' Keeps the main form's menus and toolbar in line with the open project and runs the data-center
' menu commands: checking project coherence, toggling view panels, and moving declaration
' spreadsheets and cost data in and out. Most commands first pass CheckCurrentSystemExecute(True)
' and then work on the shared G_DataSet and G_ProjectFileName. SetPrepare and PreDataIn set
' m_ProgressBarRaiser while they run and always set it back to PGBRAISER_NONE. Every save goes
' through SavePrj, where 0 means success, and is then followed by AcceptChanges or RejectChanges
' so the in-memory tables match the file.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Compares the first row of INF_ProjectInf with the registration info and with the project
    ''' file name. It prompts once per mismatch group and, if any prompt was accepted, saves only
    ''' that table back to strFileName. It requires INF_ProjectInf to have at least one row, because
    ''' Rows(0) is read unconditionally.
    ''' </summary>
    Private Sub CheckPrjCoherence(ByVal strFileName As String)
        Dim blnNeedUpdate As Boolean = False
        Dim msgResult As MsgBoxResult
        Dim strCurrInstitution, strCurrJuridicalPerson As String
        ' RTrim drops trailing blanks, so a stored "Co  " equals a registered "Co" and raises no
        ' prompt; the registration values are trimmed the same way before comparing and before
        ' writing back.
        strCurrInstitution = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution"), ""))
        strCurrJuridicalPerson = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIJuridicalPerson"), ""))
        ' A single question covers both fields, so answering Yes overwrites institution and
        ' juridical person together, even when only one of them differed.
        If Not strCurrInstitution.Equals(RTrim(G_RegInfo.strPIInstitution)) _
            OrElse Not strCurrJuridicalPerson.Equals(RTrim(G_RegInfo.strPIJuridicalPerson)) Then
            msgResult = MsgBox(USQ_CHECKCOHERENCE_ISUPDATE_IP, MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSGTITLE_ZCPG)
            If msgResult = MsgBoxResult.Yes Then
                G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution") = RTrim(G_RegInfo.strPIInstitution)
                G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIJuridicalPerson") = RTrim(G_RegInfo.strPIJuridicalPerson)
                blnNeedUpdate = True
            End If
        End If

        Dim strCurrSubjectNo As String = ""
        strCurrSubjectNo = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))
        ' The subject number must equal the bare file name, compared case-sensitively: for
        ' "D:\p\P001.prj" the name is "P001", so a stored "p001" or "P002" triggers the prompt.
        If Not Path.GetFileNameWithoutExtension(strFileName).Equals(strCurrSubjectNo) Then
            msgResult = MsgBox(USQ_CHECKCOHERENCE_ISUPDATE_PRJNO, MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSGTITLE_ZCPG)
            If msgResult = MsgBoxResult.Yes Then
                G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo") = Path.GetFileNameWithoutExtension(strFileName)
                blnNeedUpdate = True
            End If
        End If

        ' Declining every prompt leaves the row unmodified and skips the save entirely.
        If blnNeedUpdate = True Then
            Me.Cursor = Cursors.WaitCursor
            ' On success AcceptChanges marks the edited row as unchanged; on failure RejectChanges
            ' restores the original values, so memory never holds field values the file lacks.
            If SavePrj(strFileName, G_DataSet.Tables("INF_ProjectInf")) = 0 Then
                G_DataSet.Tables("INF_ProjectInf").AcceptChanges()
            Else
                G_DataSet.Tables("INF_ProjectInf").RejectChanges()
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub
#End Region

#Region " 控件状态使用定义类 "
    '*************************************************************************************************************************
    '**说明：定义控件状态控制
    '**参数：
    '**     blnUse：菜单及工具栏是否可用
    '**返回值：
    '*************************************************************************************************************************
    Private Sub Button_Use(ByVal blnUse As Boolean) ' 设置工具栏按钮、菜单及对应的快捷键是否可用
        ' 工具栏按钮设置
        If m_Model_Type = 3 Then ' 企业信用模版时不允许记录调整
            ' Under m_Model_Type 3 these four adjustment commands stay disabled whatever blnUse
            ' is, so Button_Use(True) cannot re-enable them.
            cmdChkAdj.Enabled = False
            cmdRestoreAdj.Enabled = False
            mnuChkAdj.Enabled = False
            mnuRestoreAdj.Enabled = False
        Else
            cmdChkAdj.Enabled = blnUse
            cmdRestoreAdj.Enabled = blnUse
            mnuChkAdj.Enabled = blnUse
            mnuRestoreAdj.Enabled = blnUse
        End If
        ' From here on most commands simply mirror blnUse, both toolbar buttons and their matching
        ' menu items.
        cmdSave.Enabled = blnUse
        cmdSaveAll.Enabled = blnUse

        cmdInfoPrj.Enabled = blnUse
        cmdClosePrj.Enabled = blnUse

        cmdEvaMethod.Enabled = blnUse
        cmdPreDataIn.Enabled = blnUse
        cmdPreDataOut.Enabled = blnUse
        cmdCosIn.Enabled = blnUse
        cmdCosOut.Enabled = blnUse
        cmdFinanceDataIn.Enabled = blnUse
        cmdCorpGroup.Enabled = blnUse

        cmdReportsCenter.Enabled = blnUse
        cmdTplTool.Enabled = blnUse
        cmdAffixManage.Enabled = blnUse
        cmdProtectPrj.Enabled = blnUse
        cmdAnnex.Enabled = blnUse

        cmdEvaluateCOS.Enabled = blnUse
        cmdWindow.Enabled = blnUse

        cmdShouyifa.Enabled = blnUse
        cmdShijiafa.Enabled = blnUse
        cmdShenbaoOut.Enabled = blnUse
        cmdShenbaoIn.Enabled = blnUse
        cmdMingxiOut.Enabled = blnUse
        cmdMingxiIn.Enabled = blnUse
        ' 菜单项设置
        mnuSave.Enabled = blnUse
        mnuSaveAll.Enabled = blnUse
        mnuInfoPrj.Enabled = blnUse
        mnuClosePrj.Enabled = blnUse

        mnuEvaMethod.Enabled = blnUse
        mnuPreDataIn.Enabled = blnUse
        mnuPreDataOut.Enabled = blnUse
        mnuCosIn.Enabled = blnUse
        mnuCosOut.Enabled = blnUse
        mnuFinanceDataIn.Enabled = blnUse
        mnuCorpGroup.Enabled = blnUse
        mnuImportGZDG.Enabled = blnUse '1.5.4.5

        '设置参数。如果参数设置成功的话，会放开两个年度结转的功能
        mnuParaSetting.Enabled = blnUse

        '--起码得先放在这里吧，如果进程结构严谨的话，这句以后好放到DATAHANDLER里面
        '--Start
        '1.5.4.5 
        mnuDGDataHandle.Enabled = False
        ' mnuDGDataHandle is disabled and hidden on every call; doDGDataHandle can enable it again
        ' but never makes it visible, so it must run after Button_Use to take effect.
        mnuDGDataHandle.Visible = False
        ' Restoring the auto backup depends on whether a project is open, not on blnUse: enabled
        ' only while G_ProjectFileName is empty.
        If Not G_ProjectFileName = "" Then
            mnuRstAutoBkData.Enabled = False
        Else
            mnuRstAutoBkData.Enabled = True
        End If
        '--end

        mnuReportsCenter.Enabled = blnUse
        mnuTplTool.Enabled = blnUse
        mnuTblEdit.Enabled = blnUse
        mnuProtectPrj.Enabled = blnUse
        mnuAnnex.Enabled = blnUse

        mnuEvaluateCOS.Enabled = blnUse
        mnuWindow.Enabled = blnUse

        mnuCosAllOut.Enabled = blnUse

        ' These two items follow blnUse through Visible rather than Enabled, so they vanish
        ' instead of greying out.
        mnuReassessment.Visible = blnUse	    '菜单项----重新评估交互表
        mnuModelEdit.Visible = blnUse
        ' The items below are hidden on every call, including some enabled above such as
        ' mnuFinanceDataIn, mnuCorpGroup and mnuTplTool, so their Enabled state does not make them
        ' reachable here.
        MenuItem2.Visible = False
        MenuItem41.Visible = False
        mnuFinanceDataIn.Visible = False
        mnuCorpGroup.Visible = False
        mnuSysInfInOut.Visible = False
        mnuFormularTool.Visible = False
        mnuPriceQuery.Visible = False
        mnuTableEdit.Visible = False
        mnuTplTool.Visible = False

        cmdCorpGroup.Visible = False
        cmdPriceQuery.Visible = False
        cmdFormularTool.Visible = False
        cmdTplTool.Visible = False
        mnuImportGZDG.Visible = False
    End Sub

    '--更新初始化数据按钮与打开项目后的控制权，现授权与使用初值相同，只与某属性有关
    Private Sub doDGDataHandle(ByVal blnUse As Boolean)
        '--起码得先放在这里吧，如果进程结构严谨的话，这句以后好放到DATAHANDLER里面
        mnuDGDataHandle.Enabled = blnUse
        '--end
    End Sub

#End Region

#Region " 菜单与工具栏定义 "
    '*************************************************************************************************************************
    '**说明：定义菜单及工具栏
    '**参数：
    '**
    '**返回值：
    '*************************************************************************************************************************
    Private Sub mnuDenote_View_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDenote_ToolBar.Click, mnuDenote_StatusBar.Click, mnuDenote_BrowseMnu.Click
        ' One handler serves three view items: it flips the check mark and then dispatches on the
        ' caption text. If a caption changes, even its &-accelerator, no case matches and only the
        ' check mark toggles.
        Dim mnuTmp As MenuItem, blnTemp As Boolean
        mnuTmp = sender
        blnTemp = mnuTmp.Checked
        mnuTmp.Checked = Not blnTemp

        Dim strKey As String
        strKey = mnuTmp.Text

        Select Case strKey
            Case "工具栏(&T)"
                panTool.Visible = mnuTmp.Checked
                ' The toolbar-text option is hidden along with the toolbar, since it has no effect
                ' while the toolbar is invisible.
                mnuDenote_ToolBarText.Visible = mnuTmp.Checked
            Case "状态栏(&S)"
                pnlStb_Psb.Visible = mnuTmp.Checked
            Case "菜单浏览(&B)"
                ' Splitter1 is shown and hidden together with PanelMain.
                PanelMain.Visible = mnuTmp.Checked
                Splitter1.Visible = mnuTmp.Checked
        End Select
    End Sub

    Private Sub mnuDenote_ToolBarText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDenote_ToolBarText.Click
        Dim blnTemp As Boolean
        blnTemp = mnuDenote_ToolBarText.Checked
        mnuDenote_ToolBarText.Checked = Not blnTemp

        ' Checked switches every listed button to text plus image; unchecked goes back to image
        ' only. A new toolbar button needs an entry in both lists, or it keeps its old look.
        If mnuDenote_ToolBarText.Checked Then
            tbrNewOpen.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrSave.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrSaveAll.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrEvaluateCOS.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrCalcTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrPriceQuery.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrFormularTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrTplTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrRestoreAdj.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrPersonInf.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrSystemSet.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrShouyifa.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrShijiafa.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrShenbaoOut.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrShenbaoIn.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrMingxiOut.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            tbrMingxiIn.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
            ' Text mode uses smaller minimum buttons (25) but wider ones (55) and a taller panel
            ' (40), against 32, 42 and 35 in image-only mode, to make room for the captions.
            C1ToolBar.MinButtonSize = 25
            C1ToolBar.ButtonWidth = 55
            panTool.Height = 40
        Else
            tbrNewOpen.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrSave.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrSaveAll.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrEvaluateCOS.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrCalcTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrPriceQuery.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrFormularTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrTplTool.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrRestoreAdj.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrPersonInf.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrSystemSet.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrShouyifa.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrShijiafa.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrShenbaoOut.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrShenbaoIn.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrMingxiOut.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            tbrMingxiIn.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Image
            C1ToolBar.MinButtonSize = 32
            C1ToolBar.ButtonWidth = 42
            panTool.Height = 35
        End If
    End Sub

    Private Sub mnuEvaluateCOS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEvaluateCOS.Click
        ' Clears existing child forms through CloseAllFormEX before opening the new child form,
        ' while mnuEvaluateMAR_Click below uses CloseAllForm instead.
        CloseAllFormEX(5)
        CreateChildForm(1, Nothing, 0, 0, 0, False, False, True)
    End Sub

    Private Sub mnuEvaluateMAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEvaluateMAR.Click
        CloseAllForm()
        CreateChildForm(7, Nothing, 0, 0, 0, False, False, True)
    End Sub

    Private Sub mnuEvaluatePFT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEvaluatePFT.Click

    End Sub

    ''' <summary>
    ''' SetPrepare resets the cursor itself in its Finally block; the status label is cleared
    ''' afterwards so no leftover progress text stays visible.
    ''' </summary>
    Private Sub mnuPreDataOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreDataOut.Click
        Me.Cursor = Cursors.WaitCursor
        SetPrepare()
        ' Refresh repaints the label at once, because the UI thread is still busy inside the
        ' handler and would not otherwise redraw it.
        lblStatus2.Text = "" : lblStatus2.Refresh() : lblStatus2.ResetText()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuPreDataIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreDataIn.Click
        PreDataIn()
        lblStatus2.Text = "" : lblStatus2.Refresh() : lblStatus2.ResetText()
    End Sub

    Private Sub mnuCostOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCostOut.Click
        ' Cost and income exports share ExportCosData; this handler passes 0 and
        ' mnuIncomeOut_Click passes 1. The import handlers below pair up the same way.
        ExportCosData(0)
        lblStatus2.Text = "" : lblStatus2.Refresh() : lblStatus2.ResetText()
    End Sub

    Private Sub mnuIncomeOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIncomeOut.Click
        ExportCosData(1)
        lblStatus2.Text = "" : lblStatus2.Refresh() : lblStatus2.ResetText()
    End Sub

    Private Sub mnuCostIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCostIn.Click
        ImportCosData(0)
        lblStatus2.Text = "" : lblStatus2.Refresh() : lblStatus2.ResetText()
    End Sub

    Private Sub mnuIncomeIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIncomeIn.Click
        ImportCosData(1)
        lblStatus2.Text = "" : lblStatus2.Refresh() : lblStatus2.ResetText()
    End Sub

    Private Sub mnuFinanceDataIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFinanceDataIn.Click
        FinanceDataIn()
    End Sub

    '--为了界面效果所作的修改
    Private Sub mnuImportGZDG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuImportGZDG.Click
        Me.Cursor = Cursors.WaitCursor

        Dim f As New frmImpZCPG
        ' ShowDialog is modal, so the cursor and status reset below run only after the import
        ' dialog closes.
        f.ShowDialog()
        f = Nothing


        Me.Cursor = Cursors.Default

        lblStatus2.Text = "" : lblStatus2.Refresh() : lblStatus2.ResetText()
    End Sub

    Private Sub mnuUnitePrj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnitePrj.Click
        Me.Cursor = Cursors.WaitCursor
        UnitePrj()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuCorpGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCorpGroup.Click
        ' A nonzero result from CheckCurrentSystemExecute(True) cancels the command; mnuChkAdj,
        ' SetPrepare and PreDataIn use the same guard.
        If CheckCurrentSystemExecute(True) <> 0 Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        CreateChildForm(20, Nothing, 0, 0, 0, False, False, True)
        ' Repaints the main form before restoring the cursor, so the new child form appears before
        ' the user can act again.
        Me.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuChkAdj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChkAdj.Click
        If CheckCurrentSystemExecute(True) <> 0 Then
            Exit Sub
        End If

        CheckAdjustCollect()
    End Sub
#End Region

#Region " 数据 "
#End Region

    '*************************************************************************************************************************
    '**说明：准备导出的申报表文件
    '**参数：无
    '**返回值：无
    '*************************************************************************************************************************
    Private Sub SetPrepare()
        ' Asks which declaration tables to export, asks where to save, copies the spreadsheet
        ' template there and fills it through ToExcelDeclare. Nothing happens when no project is
        ' open. Every failure ends in the outer Catch with one generic message.
        Dim objFrmSel As frmSelDeclareTbs
        Dim objSaveDlg As SaveFileDialog

        If CheckCurrentSystemExecute(True) <> 0 Then
            Exit Sub
        End If

        Try
            Dim strFileName As String

            If G_ProjectFileName <> "" Then


                objFrmSel = New frmSelDeclareTbs
                If objFrmSel.ShowDialog() = DialogResult.OK Then
                    ' The suggested name is a fixed prefix plus the project name without
                    ' extension, for example project "D:\p\A01.prj" gives "申报表文件_A01".
                    strFileName = "申报表文件_" & Path.GetFileNameWithoutExtension(G_ProjectFileName)
                    objSaveDlg = New SaveFileDialog
                    objSaveDlg.FileName = strFileName
                    objSaveDlg.Title = "保存申报表文件"
                    objSaveDlg.Filter = "申报表文件 (*.xls)|*.xls"
                    objSaveDlg.RestoreDirectory = True

                    If objSaveDlg.ShowDialog() = DialogResult.OK Then
                        strFileName = objSaveDlg.FileName

                        Me.Cursor = Cursors.WaitCursor
                        ' Invalidate followed by Update forces the form to repaint now, clearing
                        ' the closed dialogs before the long export starts.
                        Me.Invalidate()
                        Me.Update()

                        lblStatus2.Text = "开始准备申报表文件，请稍候..." : lblStatus2.Refresh()
                        ' Marks progress reports as belonging to the Excel export; Finally sets it
                        ' back to PGBRAISER_NONE on every path.
                        m_ProgressBarRaiser = PGBRAISER_TOEXCEL

                        Try
                            ' The template is resolved against the process's current directory,
                            ' and an existing target file is overwritten.
                            File.Copy(Path.Combine(Environment.CurrentDirectory, "申报表---宏模版.xls"), strFileName, True)
                        Catch ex As FileNotFoundException
                            ' FileNotFoundException must be caught before IOException, which it
                            ' derives from. A missing template goes straight to the generic
                            ' message, while a locked target shows a specific message and then the
                            ' generic one as well.
                            Throw
                        Catch ex As IOException
                            MsgBox(String.Format("请检查文件'{0}'是否已经打开或正在使用中！", Path.GetFileName(strFileName)), MsgBoxStyle.Critical, Me.Text)
                            Throw New Exception
                        End Try
                        ' The selection dialog has already closed, but its object is not disposed
                        ' yet, so GetSelTables can still read the chosen tables.
                        If ToExcelDeclare(strFileName, G_DataSet, objFrmSel.GetSelTables) = 0 Then
                            lblStatus2.Text = "申报表文件准备完成！" : lblStatus2.Refresh()
                            MsgBox("导出申报表成功！", MsgBoxStyle.Information, MSGTITLE_ZCPG)
                        Else
                            Throw New Exception
                        End If
                    End If

                    objSaveDlg.Dispose()
                    objSaveDlg = Nothing

                Else

                End If
                ' Disposing and clearing the reference here keeps the Finally block from touching
                ' it a second time on the normal path.
                objFrmSel.Dispose()
                objFrmSel = Nothing
            End If
        Catch exp As Exception
            MsgBox("有错误发生。导出申报表文件失败！", MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
        Finally
            ' These checks handle the paths that skip the explicit disposals above, such as an
            ' exception thrown during the export.
            If Not objFrmSel Is Nothing Then objFrmSel.Dispose()
            If Not objSaveDlg Is Nothing Then objSaveDlg.Dispose()
            Me.Cursor = Cursors.Default
            m_ProgressBarRaiser = PGBRAISER_NONE
        End Try


    End Sub
    '*************************************************************************************************************************
    '**说明：申报表数据导入
    '**参数：无
    '**返回值：无
    '*************************************************************************************************************************
    Private Sub PreDataIn()
        ' Imports a declaration spreadsheet into G_DataSet, saves it, recalculates every table,
        ' saves again and then refreshes the table list. The user must confirm first, because
        ' pending edits are discarded and the data forms are closed.
        Dim objOpenDlg As OpenFileDialog

        If CheckCurrentSystemExecute(True) <> 0 Then
            Exit Sub
        End If

        Try
            Dim objFrmChild As FrmMdiChild
            If G_ProjectFileName <> "" Then

                objOpenDlg = New OpenFileDialog

                objOpenDlg.Filter = "申报表文件 (*.xls)|*.xls|所有文件 (*.*)|*.*"
                objOpenDlg.RestoreDirectory = True

                If objOpenDlg.ShowDialog() = DialogResult.OK Then
                    If MsgBox(USQ_IMPORTDATA_ISCONTINUE, MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSGTITLE_ZCPG) = MsgBoxResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor
                        ' Pending grid edits are discarded first, so they cannot be saved into the
                        ' project together with the imported data.
                        RejectAllTableDataChanges()

                        ' MdiChildren returns an array, so closing forms inside the loop is fine.
                        ' If a data form is still not disposed after Close, for example because
                        ' its closing was cancelled, the import is abandoned and Finally resets
                        ' the cursor.
                        For Each objFrmChild In Me.MdiChildren
                            If objFrmChild.FormStyle = GetMdiChildFormStyle.FrmDataChild Then
                                objFrmChild.Close()
                                If Not objFrmChild.IsDisposed Then
                                    Me.Cursor = Cursors.Default
                                    Exit Sub
                                End If
                                objFrmChild = Nothing
                            End If
                        Next

                        lblStatus2.Text = "开始导入申报表数据，请稍候..." : lblStatus2.Refresh()
                        m_ProgressBarRaiser = PGBRAISER_FROMEXCEL
                        Me.Cursor = Cursors.WaitCursor
                        Me.Invalidate()
                        Me.Update()
                        ' On a failed read, RejectChanges discards whatever FromExcelFile had
                        ' already written into the tables, before the generic error message
                        ' appears.
                        If FromExcelFile(objOpenDlg.FileName, G_DataSet) = 0 Then
                            ' The raw import is saved and accepted before recalculation, so if
                            ' CaculateAllTable or the second save fails, the file still holds the
                            ' imported but unrecalculated data.
                            If SavePrj(G_ProjectFileName, G_DataSet, Nothing) = 0 Then

                                lblStatus2.Text = "数据导入完成！" : lblStatus2.Refresh()
                                G_DataSet.AcceptChanges()

                                lblStatus2.Text = "数据导入完成--正在重新计算汇总数据..." : lblStatus2.Refresh()
                                m_ProgressBarRaiser = PGBRAISER_CALCALL

                                '--从导入后的第二步开始重新计算数据
                                CaculateAllTable(basCalculate.CACULATE_MENTHOD_SB, "")

                                ' The second save persists the recalculated totals; a nonzero
                                ' result falls through to the generic error message.
                                If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then Throw New Exception

                                G_DataSet.AcceptChanges()

                                ' Looks for the open child form of kind 1 and, if one exists,
                                ' treats it as frmData to refresh its table list with the new
                                ' data.
                                objFrmChild = SearchMDIChild(1, Nothing)
                                If Not objFrmChild Is Nothing Then
                                    DirectCast(objFrmChild, frmData).RefreshTableList()
                                End If
                                MsgBox("导入申报表数据成功！", MsgBoxStyle.Information, MSGTITLE_ZCPG)
                            Else
                                G_DataSet.RejectChanges()
                                Throw New Exception
                            End If
                        Else
                            G_DataSet.RejectChanges()
                            Throw New Exception
                        End If
                    End If

                    ' The normal path disposes the dialog here; the Finally block covers
                    ' cancellation by an exception or by the early exit above.
                    objOpenDlg.Dispose()
                    objOpenDlg = Nothing
                End If
            End If
        Catch exp As Exception
            MsgBox("有错误发生。导入申报表数据失败！", MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
        Finally
            ' Failures show a message box before reaching this point. The cursor and the progress value
            ' are reset on every path.
            If Not objOpenDlg Is Nothing Then objOpenDlg.Dispose()
            Me.Cursor = Cursors.Default
            m_ProgressBarRaiser = PGBRAISER_NONE
        End Try
    End Sub

End Class
