' Runs the main form's detail and finance data import, detail export, project merge, adjustment
' window, print and balance-sheet preview actions against the open project. Most entry points
' first call CheckCurrentSystemExecute and stop on a nonzero result. They then change the shared
' G_DataSet, recompute totals with CaculateAllTable, write the file with SavePrj and call
' AcceptChanges only after SavePrj returns 0. During long steps the form shows a wait cursor, a
' status text in lblStatus2 and a phase value in m_ProgressBarRaiser, and each Finally block puts
' the cursor and m_ProgressBarRaiser back to idle. The balance-sheet preview shares m_Model_Type
' with RederColWidthRate, which turns fixed column widths into fractions for the report form.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "数据导出导入"
    ''' <summary>
    ''' 明细数据导入
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ImportCosData(ByVal intEvaMode As Integer)

        ' A nonzero result from the system check stops the import before any dialog opens; the
        ' other menu handlers here use the same gate.
        If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        Dim arrTableName As ArrayList
        Dim tmpDs As DataSet
        Dim sDlg As OpenFileDialog

        Try
            Dim tmpTbl As DataTable
            Dim tmpForm As FrmMdiChild
            Dim ret As DialogResult

            ' With no project file open there is nowhere to load from or save to, so the import
            ' ends without a message.
            If G_ProjectFileName = "" Then Exit Sub

            tmpDs = New DataSet
            sDlg = New OpenFileDialog
            sDlg.Filter = "申报表文件 (*.xls)|*.xls|所有文件 (*.*)|*.*"

            sDlg.RestoreDirectory = True

            ' Cancelling the file dialog or the overwrite question leaves the project and its
            ' windows untouched, because nothing has been closed or changed yet.
            If sDlg.ShowDialog() <> DialogResult.OK Then Exit Sub

            If MsgBox("导入明细表数据将会清空当前项目中现有数据，是否继续？", _
            MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSGTITLE_ZCPG) <> MsgBoxResult.Yes Then Exit Sub

            '显示是否保存对话框.
            If IsCosDataTablesChanged() Then
                ' Pending edits are settled before importing: Yes writes them through
                ' SaveAllChildData and No rolls them back with RejectAllTableDataChanges.
                ret = MsgBox("是否需要先保存当前项目数据的更改？ " & _
                "是--保存；否--不保存；", _
                MsgBoxStyle.YesNo + _
                MsgBoxStyle.Question, "明细数据导入")

                Select Case ret
                    Case DialogResult.Yes
                        '保存所有的数据
                        Me.Cursor = Cursors.WaitCursor
                        ' Invalidate followed by Update repaints at once, so the wait cursor is
                        ' visible before the save blocks the UI thread.
                        Me.Invalidate()
                        Me.Update()
                        SaveAllChildData()

                    Case DialogResult.No
                        '数据放弃更改
                        RejectAllTableDataChanges()
                End Select
            End If

            Me.Cursor = Cursors.WaitCursor '改变鼠标形状

            '为了防止刷新数据时导致的随机错误，将当前所有的数据窗体全部
            '关闭
            For Each tmpForm In Me.MdiChildren
                ' Only balance-sheet and detail-table windows are closed, because the tables they
                ' show are about to be taken out of G_DataSet and reloaded.
                If tmpForm.FormStyle = FORMSTYLE.Asset_BalSht Or _
                tmpForm.FormStyle = FORMSTYLE.TB_PkHs Then

                    tmpForm.Close()
                    tmpForm = Nothing

                End If
            Next
            Me.Invalidate()
            Me.Update()

            lblStatus2.Text = "准备导入明细表数据，请稍候..."
            lblStatus2.Refresh()

            ' m_ProgressBarRaiser marks the Excel reading phase; it becomes PGBRAISER_CALCALL for
            ' recalculation and PGBRAISER_NONE when the import ends.
            m_ProgressBarRaiser = PGBRAISER_FROMEXCEL

            ' Mode 0 imports cost-method detail tables through the scratch tmpDs, and mode 1
            ' imports income-method data straight into G_DataSet; any other mode skips to the
            ' cleanup with nothing done.
            If intEvaMode = 0 Then

                ' tmpDs starts with only the TableInf and FieldInf tables from the project file,
                ' and ImportExcelFile adds the workbook's detail tables next to them.
                arrTableName = New ArrayList
                arrTableName.Add("TableInf")
                arrTableName.Add("FieldInf")

                ' If these two tables cannot be loaded, the nested Ifs fall through with no
                ' message and no change to the project.
                If GetTableData(G_ProjectFileName, tmpDs, arrTableName) = 0 Then
                    If ImportExcelFile(sDlg.FileName, tmpDs) = 0 Then
                        ' tmpDs is saved to the project file first, so the imported tables are on
                        ' disk before G_DataSet is refreshed from that file.
                        If SavePrj(G_ProjectFileName, tmpDs, Nothing) = 0 Then
                            lblStatus2.Text = "明细表数据导入完成！"
                            lblStatus2.Refresh()
                            tmpDs.AcceptChanges()


                            '- 仅重新缓存明细表的数据
                            arrTableName.Clear()
                            Dim arrRemovedTbl As New ArrayList
                            For Each tmpTbl In tmpDs.Tables
                                If tmpTbl.TableName <> "TableInf" And _
                                tmpTbl.TableName <> "FieldInf" Then
                                    ' Only tables that G_DataSet already holds are removed; they
                                    ' are kept so they can be put back if the reload fails.
                                    If G_DataSet.Tables.Contains(tmpTbl.TableName) Then
                                        arrRemovedTbl.Add(G_DataSet.Tables(tmpTbl.TableName))
                                        G_DataSet.Tables.Remove(tmpTbl.TableName)
                                    End If

                                    arrTableName.Add(tmpTbl.TableName)
                                End If
                            Next
                            ' Reads the just-saved detail tables from the project file into
                            ' G_DataSet, in place of the copies removed above.
                            If GetTableData(G_ProjectFileName, G_DataSet, arrTableName) <> 0 Then
                                ' Save and reload failures throw a bare exception. The Catch shows a
                                ' message; Finally restores the cursor and progress state.
                                For Each tblOld As DataTable In arrRemovedTbl
                                    If G_DataSet.Tables.Contains(tblOld.TableName) Then
                                        G_DataSet.Tables.Remove(tblOld.TableName)
                                    End If
                                    G_DataSet.Tables.Add(tblOld)
                                Next
                                Throw New Exception
                            End If
                            ' Accepting here makes the reloaded rows the baseline, so the later
                            ' save and HasChanges checks only see changes made after this point.
                            G_DataSet.AcceptChanges()

                            lblStatus2.Text = "数据导入完成--正在重新计算汇总数据..."
                            lblStatus2.Refresh()

                            ' Recalculation has to follow the reload because CalcWXHImportZZLCol
                            ' and CaculateAllTable work on the detail tables now in G_DataSet; a
                            ' second SavePrj then stores the new totals.
                            m_ProgressBarRaiser = PGBRAISER_CALCALL

                            '明细表税金调用价税分离工具专用
                            CalcWXHImportZZLCol(arrTableName)
                            '2009年12月4日修改，重计算所有数据，
                            CaculateAllTable(CACULATE_MENTHOD_HB, "")

                            '保存汇总后的数据
                            If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                                Throw New Exception
                            End If
                            G_DataSet.AcceptChanges()


                            '重新刷新表列表.
                            Dim dForm As FrmMdiChild
                            ' SearchMDIChild(1, ...) returns the data window if it is open, and
                            ' its table list is refreshed so the imported tables appear.
                            dForm = SearchMDIChild(1, Nothing)
                            If Not dForm Is Nothing Then
                                CType(dForm, frmData).RefreshTableList()
                            End If

                            MsgBox("明细表数据导入成功！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MSGTITLE_ZCPG)
                        Else
                            ' A failed save of tmpDs throws into the Catch, and G_DataSet has not
                            ' been changed at that point.
                            Throw New Exception
                        End If
                    Else
                        ' Only G_DataSet is rolled back. tmpDs is simply discarded. ImportExcelFile
                        ' has already told the user why, and 1 is also a cancel, so no second
                        ' message follows.
                        G_DataSet.RejectChanges()
                        Exit Try
                    End If
                End If
            ElseIf intEvaMode = 1 Then
                '收益法
                If ImportExcelFile_Income(sDlg.FileName) = 0 Then
                    ' The income import writes directly into G_DataSet, so the whole set is saved
                    ' and accepted only after SavePrj returns 0.
                    If SavePrj(G_ProjectFileName, G_DataSet, Nothing) = 0 Then
                        lblStatus2.Text = "明细表数据导入完成！"
                        lblStatus2.Refresh()
                        G_DataSet.AcceptChanges()
                        MsgBox("收益法明细表数据导入成功！", _
                        MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MSGTITLE_ZCPG)
                    Else
                        Throw New Exception
                    End If
                Else
                    ' On a failed income import G_DataSet is rolled back, and Exit Try skips the
                    ' success cleanup while Finally still resets the cursor and progress state.
                    G_DataSet.RejectChanges()
                    Exit Try
                End If
            End If

            ' Dispose is called only on the success path; on failure the Finally block only clears
            ' the references.
            Me.Cursor = Cursors.Default
            m_ProgressBarRaiser = PGBRAISER_NONE

            tmpDs.Dispose()
            tmpDs = Nothing
            sDlg.Dispose()
            sDlg = Nothing
            If Not arrTableName Is Nothing Then
                arrTableName.Clear()
            End If
            arrTableName = Nothing

        Catch ex As Exception
            MsgBox("明细表数据导入失败！" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MSGTITLE_ZCPG)
        Finally
            If Not tmpDs Is Nothing Then tmpDs = Nothing
            If Not sDlg Is Nothing Then sDlg = Nothing
            If Not arrTableName Is Nothing Then arrTableName = Nothing
            Me.Cursor = Cursors.Default
            m_ProgressBarRaiser = PGBRAISER_NONE
        End Try
    End Sub

    ''' <summary>
    ''' 明细数据导出
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExportCosData(ByVal intEvaMode As Integer)

        If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        ' Yes saves the child windows first, No exports the data as it stands, and Cancel stops
        ' the export; the export itself is left to frmTableSelect.
        If IsCosDataTablesChanged() Then
            Dim ret As DialogResult
            ret = MsgBox("是否需要先保存当前项目数据？", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "明细数据导出")

            Select Case ret
                Case DialogResult.Yes
                    '保存所有的窗体数据
                    SaveAllChildData()
                Case DialogResult.Cancel
                    Exit Sub
            End Select
        End If

        Dim frmTmp As frmTableSelect

        ' Mode 0 lists cost-method tables, 1 income-method tables and 4 the SHANGBAO set, each in
        ' a multi-select or SHANGBAO frmTableSelect dialog.
        If intEvaMode = 0 Then
            frmTmp = New frmTableSelect(FORM_TBL_SELECT_MUL, EVALUATE_MODE_COSTS, 0)
        ElseIf intEvaMode = 1 Then
            frmTmp = New frmTableSelect(FORM_TBL_SELECT_MUL, EVALUATE_MODE_PROCEEDS, 0)
        ElseIf intEvaMode = 4 Then
            frmTmp = New frmTableSelect(FORM_TBL_SELECT_SHANGBAO, EVALUATE_MODE_SHANGBAO, 0)
        End If

        ' The dialog is modal, so the cursor reset runs only after the selection form closes.
        frmTmp.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' 财务表数据导入
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FinanceDataIn()

        Try

            '系统状态检查
            If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

            ' xlsDataImport returns 0 on success; any other value skips recalculation and saving,
            ' and only the Finally reset runs.
            If DataImprt.xlsDataImport() = 0 Then
                Me.Cursor = Cursors.WaitCursor

                lblStatus2.Text = "财务数据导入完成--正在重新计算汇总数据..."
                lblStatus2.Refresh()

                m_ProgressBarRaiser = PGBRAISER_CALCALL

                ' Totals are recomputed from the imported finance data, and the project is written
                ' only if the import or the recalculation left pending changes.
                CaculateAllTable(CACULATE_MENTHOD_HB, "")

                If G_DataSet.HasChanges() Then
                    ' Throwing sends the failure to the Catch, whose message says the project was
                    ' not saved, and G_DataSet keeps its unaccepted changes.
                    If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                        Throw New Exception
                    End If
                    G_DataSet.AcceptChanges()
                End If
            End If
        Catch ex As Exception
            MsgBox("财务数据导入处理失败，项目数据未保存！" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MSGTITLE_ZCPG)
        Finally
            lblStatus2.ResetText()
            m_ProgressBarRaiser = PGBRAISER_NONE
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region


#Region "移动到编辑菜单的处理函数"
    ''' <summary>
    ''' 项目合并
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UnitePrj()
        Try

            '系统状态检查
            If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

            ' blnIsProcess decides whether the merge dialog opens: it is set when no project is
            ' open, or when the user agreed to close the current one and the close was not
            ' cancelled.
            Dim blnCancel As Boolean = False
            Dim blnIsProcess As Boolean = False

            '是否已经打开/创建项目文件
            If G_ProjectFileName = "" Then
                blnIsProcess = True
            Else
                ' Answering No leaves blnIsProcess False, so the method ends without merging.
                If MsgBox("建议关闭项目后进入项目合并，按'是'将关闭当前项目，是否继续？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSGTITLE_ZCPG) = MsgBoxResult.Yes Then

                    PromptUser_ClosePrj(blnCancel, False)

                    If blnCancel = True Then
                        Exit Sub
                    Else
                        blnIsProcess = True
                    End If
                End If
            End If

            '创建新的项目文件
            If blnIsProcess = True Then

                ' After OK, the merge result is processed only if both a project file name and
                ' G_DataSet are present; otherwise nothing further happens.
                Dim frmTmp As New frmUnionPrj(2)

                Dim dr As DialogResult
                dr = frmTmp.ShowDialog()
                If dr = DialogResult.OK Then
                    If G_ProjectFileName <> "" And Not G_DataSet Is Nothing Then

                        Me.Cursor = Cursors.WaitCursor
                        Me.Invalidate()
                        Me.Update()

                        '生成公式索引表
                        CreateFormularIndexTable(G_DataSet)
                        ' Both formula index tables are built from the merged G_DataSet before
                        ' recalculation and saving.
                        CreateReFormularIndexTable(G_DataSet)

                        lblStatus2.Text = "项目合并完成--正在重新计算汇总数据..."
                        lblStatus2.Refresh()
                        m_ProgressBarRaiser = PGBRAISER_CALCALL

                        ' Accepting before recalculation makes the merged data the baseline, so
                        ' the changes pending at save time are the ones CaculateAllTable made.
                        G_DataSet.AcceptChanges()

                        '数据重新计算
                        '2009年12月4日修改，重计算所有数据，
                        CaculateAllTable(CACULATE_MENTHOD_HB, "")

                        '保存数据
                        If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then Throw New Exception

                        '不可删方法。
                        SetActiveLabel(1)

                        ' After the save, the label, data child window and buttons are set up as
                        ' for a newly opened project, and the file name is added to the window
                        ' title.
                        Call CreateChildForm(1, Nothing, 0, 0, 0, False, False, True)

                        ulbData.SetAcTive(True)

                        lblStatus2.ResetText()

                        Call Button_Use(True)


                        G_DataSet.AcceptChanges()

                        Me.Text = Me.Text & G_ProjectFileName


                        MsgBox("评估项目合并成功！", _
                               MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MSGTITLE_ZCPG)

                    End If

                End If

            End If

        Catch ex As Exception
            MsgBox("评估项目合并失败！" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MSGTITLE_ZCPG)
        Finally
            m_ProgressBarRaiser = PGBRAISER_NONE
            lblStatus2.ResetText()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 进入调整数据填列界面，所有成本法表关闭时可用
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckAdjustCollect()
        Dim frmTmp As frmAdjust
        Dim msgFrm As Form
        Dim frmChild As FrmMdiChild

        '关闭已开窗体
        'form=cla, formstyle,        '现行成本调整表（3）
        frmChild = SearchMDIChild(FORMSTYLE.AdjustTable, Nothing)
        ' An open adjustment window is closed without asking, so the window created below is a
        ' fresh one.
        If Not frmChild Is Nothing Then
            frmChild.Close()
            frmChild = Nothing
        End If

        'form=frmRptChild,formstyle=Asset_BalSht,           '资产负债表
        frmChild = SearchMDIChild(FORMSTYLE.Asset_BalSht, Nothing)
        ' If a balance-sheet window is open, the user must agree to close all of them; answering
        ' No leaves every window open and no adjustment window is shown.
        If Not frmChild Is Nothing Then
            If MessageBox.Show("必须关闭所有的成本法表，是否继续？", "提示", _
               MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
               MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                If basGlobalVar.G_MainForm.MdiChildren.Length > 0 Then
                    For Each msgFrm In basGlobalVar.G_MainForm.MdiChildren
                        ' Each MDI child is assigned to a FrmMdiChild variable, so every child
                        ' here must be of that type or the cast throws.
                        frmChild = msgFrm
                        If frmChild.FormStyle = FORMSTYLE.Asset_BalSht Then
                            msgFrm.Close()
                            msgFrm = Nothing
                        End If
                    Next
                End If
            Else
                Exit Sub
            End If
        End If

        ' The adjustment window opens maximized inside this form and is tagged AdjustTable, which
        ' is the tag the search at the top of this method looks for.
        frmTmp = New frmAdjust
        frmTmp.MdiParent = Me
        frmTmp.WindowState = System.Windows.Forms.FormWindowState.Maximized
        frmTmp.FormStyle = FORMSTYLE.AdjustTable
        frmTmp.Show()
    End Sub

#End Region

#Region "打印空白表和实际数据的处理函数"

    ''' <summary>
    ''' 打印空白表成本法
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mnuPrintBlank_Cos_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles mnuPrintBlank_Cos.Click
        '系统状态检查
        If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        ' Every child window is closed first. The third argument selects the method (1, 2 and 3 in
        ' the cost, market and income handlers), and the sixth is True for a blank form.
        CloseAllForm()
        Call CreateChildForm(FORMSTYLE.TB_Print, Nothing, 1, 0, _
                             0, True, False, True)

    End Sub

    ''' <summary>
    ''' 打印空白表市场法
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mnuPrintBlank_Mar_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles mnuPrintBlank_Mar.Click
        '系统状态检查
        If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        ' Same as the blank cost print, with method 2.
        CloseAllForm()
        Call CreateChildForm(FORMSTYLE.TB_Print, Nothing, 2, 0, _
                             0, True, False, True)
    End Sub

    ''' <summary>
    ''' 打印空白表收益法
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mnuPrintBlank_Pft_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles mnuPrintBlank_Pft.Click
        '系统状态检查
        If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        ' Same as the blank cost print, with method 3.
        CloseAllForm()
        Call CreateChildForm(FORMSTYLE.TB_Print, Nothing, 3, 0, _
                             0, True, False, True)
    End Sub

    ''' <summary>
    ''' 打印实际数据表成本法
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mnuPrintData_Cos_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles mnuPrintData_Cos.Click
        '系统状态检查
        If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        ' The sixth argument is False here, so the print form is opened for actual data instead of
        ' a blank form.
        CloseAllForm()
        Call CreateChildForm(FORMSTYLE.TB_Print, Nothing, 1, 0, _
                             0, False, False, True)

    End Sub

    ''' <summary>
    ''' 打印实际数据表市场法
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mnuPrintData_Mar_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles mnuPrintData_Mar.Click
        '系统状态检查
        If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        ' Actual-data print with method 2.
        CloseAllForm()
        Call CreateChildForm(FORMSTYLE.TB_Print, Nothing, 2, 0, _
                             0, False, False, True)
    End Sub

    ''' <summary>
    ''' 打印实际数据表收益法
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mnuPrintData_Pft_Click(ByVal sender As System.Object, _
                       ByVal e As System.EventArgs) Handles mnuPrintData_Pft.Click
        '系统状态检查
        If CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        ' Actual-data print with method 3.
        CloseAllForm()
        Call CreateChildForm(FORMSTYLE.TB_Print, Nothing, 3, 0, _
                             0, False, False, True)
    End Sub
#End Region

#Region "打印预览章程"
    '参照资产负债表中的做法进行第22号文运用
    Private Sub mnuBalanceSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBalanceSheet.Click

        Dim dblRate() As Double     '列宽比
        Dim dtbTmp As New DataTable
        Dim frmTmp As FrmMdiChild
        Dim intRowCount As Integer

        '14-2-内部应改为3列，外部为2列
        '中评协为3列；
        If Trim(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUName")) = "新准则中评协格式" Then
            ' The template name picks the layout: this format uses six columns (dblRate of six
            ' entries), the other format eight, and the dblRate size has to match what
            ' RederColWidthRate fills.
            m_Model_Type = 3


            ReDim dblRate(5)
        Else
            ReDim dblRate(7)
        End If

        ' Column fractions are filled first. Then RederAstDpt_new or RederAstDpt fills dtbTmp with
        ' the report rows and returns the row count that the report form needs.
        RederColWidthRate(dblRate)
        If m_Model_Type = 3 Then
            intRowCount = RederAstDpt_new(dtbTmp)
        Else
            intRowCount = RederAstDpt(dtbTmp)
        End If


        '关闭已开窗体
        'form=frmRptChild,formstyle=Asset_Dpt,           '资产负债表
        frmTmp = SearchMDIChild(FORMSTYLE.Asset_Dpt, Nothing)
        ' Any open preview tagged Asset_Dpt is closed, so only one preview of this report is open
        ' at a time.
        If Not frmTmp Is Nothing Then
            frmTmp.Close()
            frmTmp = Nothing
        End If

        '显示资产负债表
        Dim tmpForm As New frmRptChild(dtbTmp, dblRate, FORMSTYLE.Asset_BalSht, intRowCount)
        tmpForm.MdiParent = Me
        tmpForm.FormStyle = FORMSTYLE.Asset_Dpt
        tmpForm.Show()
    End Sub

    ''' <summary>
    ''' Turns fixed relative column widths into fractions of the total width, written into the
    ''' caller's dblRate array.
    ''' </summary>
    Private Sub RederColWidthRate(ByRef dblRate() As Double)
        Dim intColWidth() As Integer     '列宽
        Dim intSum As Integer
        Dim intIdx As Integer

        ' m_Model_Type is set to 3 only in mnuBalanceSheet_Click and never reset here. Each
        ' branch's width table must have exactly as many entries as dblRate, or the loop below
        ' runs past intColWidth.
        If m_Model_Type = 3 Then
            ReDim intColWidth(5)
            intColWidth(0) = 2
            intColWidth(1) = 10
            intColWidth(2) = 10
            intColWidth(3) = 2
            intColWidth(4) = 10
            intColWidth(5) = 10

        Else
            ReDim intColWidth(7)
            intColWidth(0) = 2
            intColWidth(1) = 10
            intColWidth(2) = 5
            intColWidth(3) = 5
            intColWidth(4) = 2
            intColWidth(5) = 10
            intColWidth(6) = 5
            intColWidth(7) = 5
        End If

        intSum = 0
        For intIdx = 0 To intColWidth.Length - 1
            intSum = intSum + intColWidth(intIdx)
        Next

        ' Both layouts add up to 44. In the six-column layout, 2, 10, 10, 2, 10, 10 give 2/44 ≈
        ' 0.045 for each narrow column and 10/44 ≈ 0.227 for each wide one, so the fractions sum
        ' to 1.
        For intIdx = 0 To dblRate.Length - 1
            dblRate(intIdx) = CDbl(intColWidth(intIdx)) / CDbl(intSum)
        Next

    End Sub

#End Region


End Class
