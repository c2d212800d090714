' Handles the main MDI window's toolbar, menu and timer commands. Most handlers pass work to
' routines elsewhere on the form, such as CreateChildForm with a numeric form code,
' CloseAllForm/CloseAllFormEX and the import/export helpers, and then clear the lblStatus2 status
' text. Several handlers go ahead only when basProtect.CheckCurrentSystemExecute returns 0. The
' Timer2 handler re-runs that check every few ticks, using the shared fields m_SoftDogCheckTimes
' and m_SoftDogInCheckMode. GetDocData loads template and variable tables into a caller-supplied
' DataSet and writes a filtered copy to ~Doc.tmp in the template directory, while
' G_ProjectFileName decides whether some commands first close children or ask the user.
Imports ExcelReport.ClsExcelReport
Imports System.Data.OleDb
Imports System.Windows.Forms.Form
Imports C1.Win.C1Command
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System
Imports C1.Shared.C1Debug
Imports System.IO
Imports ExpressionParser
Imports WELSALIA.basDBInOut
Imports WELSALIA.clsCalc
Imports WELSALIA.basImportExport

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "定义变量"
#End Region

#Region "控件"
#End Region

#Region "工具栏"
    ''' <summary>
    ''' One handler serves three commands and tells them apart by the caller command's Name. Each
    ''' command's Checked state becomes the visibility of the panel it controls.
    ''' </summary>
    Private Sub cmdDenote_ToolBar_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDenote_ToolBar.Click, cmdDenote_StatusBar.Click, cmdDenote_BrowseMnu.Click
        Dim strName As String = e.CallerLink.Command.Name
        Select Case strName
            Case "cmdDenote_ToolBar"
                ' The text-label toggle is shown or hidden together with the toolbar panel, so it
                ' is never offered while the toolbar itself is hidden.
                panTool.Visible = e.CallerLink.Command.Checked
                '编辑条文字按钮显示状态同工具栏
                cmdDenote_ToolBarText.Visible = panTool.Visible
            Case "cmdDenote_StatusBar"
                pnlStb_Psb.Visible = e.CallerLink.Command.Checked

            Case "cmdDenote_BrowseMnu"
                PanelMain.Visible = e.CallerLink.Command.Checked
                Splitter1.Visible = e.CallerLink.Command.Checked
        End Select
    End Sub

    ''' <summary>
    ''' Switches the eleven listed toolbar buttons between labelled and icon-only looks and resizes
    ''' the bar to fit. A button added to the toolbar needs a line in both branches, or it will keep
    ''' its old look.
    ''' </summary>
    Private Sub cmdDenote_ToolBarText_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDenote_ToolBarText.Click
        If cmdDenote_ToolBarText.Checked Then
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
            ' Labelled buttons get a wider button (55) and a taller panel (40) so the caption fits
            ' under the image.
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
            ' Icon-only mode goes back to narrower buttons (42), a larger minimum size (32) and a
            ' 35-pixel panel.
            C1ToolBar.MinButtonSize = 32
            C1ToolBar.ButtonWidth = 42
            panTool.Height = 35
        End If
    End Sub
#End Region

#Region "工具栏评估按钮"
    Private Sub cmdEvaluateMAR_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEvaluateMAR.Click
        ' Opens the child form with code 7. cmdShijiafa below opens the same code, but it closes
        ' every other form first.
        CreateChildForm(7, Nothing, 0, 0, 0, False, False, True)
    End Sub

    Private Sub cmdEvaluatePFT_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEvaluatePFT.Click
        Me.CreateChildForm(13, Nothing, 0, 0, 0, False, False, True)
    End Sub

#End Region


#Region "评估准备"
    ''' <summary>
    ''' Shares its body with cmdShenbaoOut: SetPrepare runs under a wait cursor, then the status
    ''' label is cleared.
    ''' </summary>
    Private Sub cmdPreDataOut_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreDataOut.Click
        Cursor = Cursors.WaitCursor
        SetPrepare()
        ' Refresh repaints the emptied label at once, before any further work.
        lblStatus2.Text = ""
        lblStatus2.Refresh()
        lblStatus2.ResetText()
        Cursor = Cursors.Default
    End Sub
#End Region


#Region "评估预算\预算申报 "
    ''' <summary>
    ''' Does the same as cmdShenbaoIn: runs PreDataIn, then clears the status label.
    ''' </summary>
    Private Sub cmdPreDataIn_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreDataIn.Click
        PreDataIn()

        lblStatus2.Text = ""
        lblStatus2.Refresh()
        lblStatus2.ResetText()
    End Sub
#End Region

#Region "财务数据"
    Private Sub cmdFinanceDataIn_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFinanceDataIn.Click

        FinanceDataIn()

    End Sub
#End Region

#Region "工程单位"
    Private Sub cmdUnitePrj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnitePrj.Click
        UnitePrj()

    End Sub
#End Region

#Region "企业集团"
    Private Sub cmdCorpGroup_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCorpGroup.Click
        ' frmGroupSet is kept as one instance in m_frmGroup. It is built and shown as an MDI child
        ' the first time, and after that it is activated and made visible again whenever the field
        ' is still set.
        If m_frmGroup Is Nothing Then
            m_frmGroup = New WELSALIA.frmGroupSet
            m_frmGroup.MdiParent = Me
            Call m_frmGroup.Show()
        Else
            Call m_frmGroup.Activate()
            If Not m_frmGroup.Visible Then
                m_frmGroup.Visible = True
            End If
        End If
    End Sub
#End Region

#Region "评估调整校验"
    Private Sub cmdChkAdj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdChkAdj.Click
    End Sub
#End Region

#Region "评估表空白打印"
    Private Sub cmdPrintBlank_Cos_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintBlank_Cos.Click
        ' The three blank-print and three data-print handlers all open form code 2. The third
        ' argument (1, 2 or 3) selects the table set, and the sixth argument is True for blank
        ' printing and False for data printing.
        CreateChildForm(2, Nothing, 1, 0, 0, True, False, True)
    End Sub

    Private Sub cmdPrintBlank_Mar_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintBlank_Mar.Click
        CreateChildForm(2, Nothing, 2, 0, 0, True, False, True)
    End Sub


    Private Sub cmdPrintBlank_Pft_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintBlank_Pft.Click
        CreateChildForm(2, Nothing, 3, 0, 0, True, False, True)
    End Sub
#End Region

#Region "评估表格打印"
    ''' <summary>
    ''' Same form code and table selector as the blank-print handler above, but with the sixth
    ''' argument False.
    ''' </summary>
    Private Sub cmdPrintData_Cos_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintData_Cos.Click
        CreateChildForm(2, Nothing, 1, 0, 0, False, False, True)
    End Sub
    Private Sub cmdPrintData_Mar_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintData_Mar.Click
        CreateChildForm(2, Nothing, 2, 0, 0, False, False, True)
    End Sub
    Private Sub cmdPrintData_Pft_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintData_Pft.Click
        CreateChildForm(2, Nothing, 3, 0, 0, False, False, True)
    End Sub
#End Region

#Region "系统保护"
    Private Sub cmdProtectPrj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdProtectPrj.Click

        ' The lock dialog is modal, so the main window waits until it closes.
        Dim tForm As New frmSysLock
        tForm.ShowDialog()
    End Sub
#End Region

#Region "系统信息导入导出"
    Private Sub cmdSysInfInOut_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSysInfInOut.Click
        Dim blnCancel As Boolean = False

        ' The import/export window opens directly when no project is loaded. With a project, it
        ' opens only after Yes and only if PromptUser_ClosePrj leaves blnCancel False.
        If G_ProjectFileName <> "" Then
            If MsgBox("建议关闭项目后进入系统信息导入导出，按'是'将关闭当前项目，是否继续？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSGTITLE_ZCPG) = MsgBoxResult.Yes Then
                PromptUser_ClosePrj(blnCancel, False)
                If blnCancel Then
                    Exit Sub
                Else
                    Dim tFrom As New frmSysInExport
                    tFrom.Show()
                End If

            Else
                Exit Sub

            End If

        Else
            Dim tFrom As New frmSysInExport
            tFrom.Show()
        End If

    End Sub
#End Region

#Region "附件管理"
    Private Sub cmdAffixManage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAffixManage.Click
        ' A non-zero result from the protection check ends the command before the attachment form
        ' is created. cmdDocManage uses the same guard.
        If basProtect.CheckCurrentSystemExecute(True) <> 0 Then
            Exit Sub
        End If
        '附件管理
        CreateChildForm(9, Nothing, 0, 0, 0, False, False, True)
    End Sub
#End Region

#Region "文档管理"
    Private Sub cmdDocManage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDocManage.Click
        If basProtect.CheckCurrentSystemExecute(True) <> 0 Then
            Exit Sub
        End If

        '文档管理
        CreateChildForm(10, Nothing, 0, 0, 0, False, False, True)
    End Sub
#End Region

#Region "设置工具栏的显示"
    Private Sub cmdSetMdiToolVis_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetMdiToolVis.Click
        ' The wait cursor covers ChangeMdiFormToolVisible(False) and is put back once it returns.
        Cursor = Cursors.WaitCursor
        ChangeMdiFormToolVisible(False)
        Cursor = Cursors.Default
    End Sub
#End Region

#Region "窗体排列命令"
    Private Sub cmdHorizontal_Tile_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHorizontal_Tile.Click
        Dim i As Int32
        Cursor = Cursors.WaitCursor
        '最小化所有功能菜单MDI窗口
        Call MinimizedAllMDI_FunMenuForm()

        ' The function-menu MDI windows are minimized first, and the tiling is applied only after
        ' that. The vertical-tile and cascade handlers follow the same order.
        LayoutMdi(MdiLayout.TileHorizontal)
        Cursor = Cursors.Default
    End Sub

    Private Sub cmdVertical_Tile_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdVertical_Tile.Click
        Dim i As Int32
        Cursor = Cursors.WaitCursor
        '最小化所有功能菜单MDI窗口
        Call MinimizedAllMDI_FunMenuForm()

        LayoutMdi(MdiLayout.TileVertical)
        Cursor = Cursors.Default
    End Sub

    Private Sub cmdCascade_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCascade.Click

        Cursor = Cursors.WaitCursor
        '最小化所有功能菜单MDI窗口
        Call MinimizedAllMDI_FunMenuForm()

        LayoutMdi(MdiLayout.Cascade)
        Cursor = Cursors.Default
    End Sub

    Private Sub cmdArrangIco_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdArrangIco.Click

        Cursor = Cursors.WaitCursor
        Dim form As System.Windows.Forms.Form
        ' Every MDI child is minimized, so ArrangeIcons then lines up all of them as icons.
        For Each form In MdiChildren
            form.WindowState = FormWindowState.Minimized
        Next form

        LayoutMdi(MdiLayout.ArrangeIcons)
        Cursor = Cursors.Default
    End Sub
#End Region

#Region "帮助"
    Private Sub cmdAbout_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAbout.Click
        Dim about As New WELSALIA.frmAbout()
        about.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here by
        ' hand.
        about.Dispose()
    End Sub
#End Region

#Region "上市评估"
    Private Sub cmdGoShpm_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGoShpm.Click

    End Sub
#End Region

#Region "上市搜索"
    Private Sub cmdGoSearch_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGoSearch.Click

    End Sub
#End Region

#Region "模板编辑工具栏"
    ' 获取文档数据

    Private Function GetDocData(ByRef dsDoc As DataSet, ByVal strPath As String, ByVal strInt As String) As Int32
        ' Builds the document data set and writes the template tables to ~Doc.tmp. Returns 0 on
        ' success and 1 on any failure, because iRet starts at 1 and is cleared only at the very
        ' end.
        Dim arrNameDat As New ArrayList   '存放表名称的动态数组
        Dim drSouce As DataRow, drTarget As DataRow, dsTemp As DataSet
        Dim tTemTable As DataTable, strExpr As String
        Dim fkc As ForeignKeyConstraint '外键
        Dim strErrMsg As String
        Dim i As Int32, iCurCol As Int32
        Dim iRet As Int32 = 1
        ' Progress is measured in 8 steps, matching the frmConvertProcess(8) constructor.
        Cursor = Cursors.WaitCursor
        Dim tfrmProcess As New frmConvertProcess(8)
        tfrmProcess.ConvertTitle = "正在读取文档数据..."
        tfrmProcess.Show()
        ' A strInt of "1" gives the report-generation caption. Any other value gives the
        ' template-editor caption.
        If strInt = "1" Then
            tfrmProcess.Text = "评估报告生成"
        Else
            tfrmProcess.Text = "报告模板编辑"
        End If
        tfrmProcess.Refresh()
        tfrmProcess.ConvertPercent = 0
        Try
            '添加交换表数据
            arrNameDat.Add("TEM_TemManager")
            arrNameDat.Add("VAR_VarManager")
            ' The template manager and variable manager tables are always read from SysCommon.dat
            ' in the current working directory, so the result depends on the process's working
            ' directory.
            If basDBInOut.GetTableData(Directory.GetCurrentDirectory() & "\SysCommon.dat", dsDoc, arrNameDat) <> 0 Then
                strErrMsg = "读取" & Directory.GetCurrentDirectory() & "\SysCommon.dat失败!"
                Throw New Exception()
            End If
            tfrmProcess.ConvertTitle = "正在读取制度模板数据..."
            tfrmProcess.ConvertPercent = 1

            '读取文档数据

            If strPath <> "" Then
                ' When a path is given, the four template tables are read from that file.
                ' Otherwise copies of the loaded project's tables in G_DataSet are used, so
                ' G_DataSet itself is not changed.
                arrNameDat.Clear()
                arrNameDat.Add("TemplateInf")
                arrNameDat.Add("TableInf")
                arrNameDat.Add("FieldInf")
                arrNameDat.Add("RowInf")
                If basDBInOut.GetTableData(strPath, dsDoc, arrNameDat) <> 0 Then
                    strErrMsg = "读取" & strPath & "失败!"
                    Throw New Exception()
                End If
            Else
                ' Copy is used because a DataTable can belong to only one DataSet, and the
                ' originals stay in G_DataSet.
                dsDoc.Tables.Add(G_DataSet.Tables("TemplateInf").Copy)
                dsDoc.Tables.Add(G_DataSet.Tables("TableInf").Copy)
                dsDoc.Tables.Add(G_DataSet.Tables("FieldInf").Copy)
                dsDoc.Tables.Add(G_DataSet.Tables("RowInf").Copy)
            End If
            tfrmProcess.ConvertPercent = 2

            '删除当前目录下临时文件
            Dim tmpFile As String = System.IO.Path.Combine(G_RegInfo.strTemplatePath, "~Doc.tmp")
            ' Any old ~Doc.tmp is deleted so that NewDBNotZip can create the file fresh.
            If System.IO.File.Exists(tmpFile) Then
                System.IO.File.Delete(tmpFile)
            End If

            '删除项目数据</>迁移行数据
            dsTemp = New DataSet
            ' Builds dsTemp from every table currently in dsDoc except RowInf and TEM_TemManager.
            ' Clone copies only the schema, and rows are then copied column by column.
            For Each tTemTable In dsDoc.Tables
                If tTemTable.TableName <> "RowInf" And tTemTable.TableName <> "TEM_TemManager" Then
                    dsTemp.Tables.Add(tTemTable.Clone)
                    If tTemTable.TableName = "VAR_VarManager" Then
                        ' Only variables whose PRJTEMNoID equals the TEUID of the first
                        ' TemplateInf row are kept. An empty TemplateInf throws here, which sends
                        ' control to the Catch and returns 1.
                        strExpr = String.Format("{0} = '{1}'", "PRJTEMNoID", dsDoc.Tables("TemplateInf").Rows(0).Item("TEUID").ToString)
                        For Each drSouce In tTemTable.Select(strExpr)
                            drTarget = dsTemp.Tables(tTemTable.TableName).NewRow
                            For iCurCol = 0 To tTemTable.Columns.Count - 1
                                drTarget(iCurCol) = drSouce(iCurCol)
                            Next
                            dsTemp.Tables(tTemTable.TableName).Rows.Add(drTarget)
                        Next
                    Else
                        ' All other kept tables, such as TemplateInf, TableInf and FieldInf, are
                        ' copied in full.
                        For Each drSouce In tTemTable.Rows
                            drTarget = dsTemp.Tables(tTemTable.TableName).NewRow
                            For iCurCol = 0 To tTemTable.Columns.Count - 1
                                drTarget(iCurCol) = drSouce(iCurCol)
                            Next
                            dsTemp.Tables(tTemTable.TableName).Rows.Add(drTarget)
                        Next
                    End If
                    ' One step is added per copied table. When dsDoc holds only the six tables
                    ' loaded above, four tables are copied, so progress moves from 2 to 6.
                    tfrmProcess.ConvertPercent += 1
                End If
            Next

            '临时关系
            fkc = New ForeignKeyConstraint(dsTemp.Tables("TableInf").Columns("TBUID"), dsTemp.Tables("FieldInf").Columns("TBUID"))
            ' The constraint is added after the rows are copied, so ADO.NET checks the existing
            ' FieldInf rows then. A TBUID with no matching TableInf row throws, and the method
            ' returns 1.
            dsTemp.Tables("FieldInf").Constraints.Add(fkc)
            '添加文档数据
            If G_ProjectFileName <> "" Then
                ' DOC_DocManager is added to dsDoc only after dsTemp has been built, so it goes
                ' back to the caller but is not written to ~Doc.tmp.
                If basDBInOut.GetOneTableData(G_ProjectFileName, dsDoc, "DOC_DocManager") <> 0 Then
                    strErrMsg = "读取" & strPath & "失败!"
                    Throw New Exception()
                End If
            End If

            ' Progress moves to 7 before NewDBNotZip writes dsTemp to ~Doc.tmp, then to 8 on
            ' success.
            tfrmProcess.ConvertPercent += 1
            tfrmProcess.ConvertTitle = "正在生成模板数据..."
            '导出数据
            If basDBInOut.NewDBNotZip(tmpFile, dsTemp, True) <> 0 Then
                strErrMsg = "生成临时数据库" & tmpFile & "失败!"
                Throw New Exception()
            End If
            tfrmProcess.ConvertTitle = "完成"
            tfrmProcess.ConvertPercent = 8
            ' This is the only place iRet becomes 0, so a failure at any earlier step returns 1.
            iRet = 0
            tfrmProcess.Hide()
            tfrmProcess.Close()
            Return iRet
        Catch ex As Exception
            ' On failure the progress window is closed and the cursor restored, and the caller
            ' sees only the return value of 1.
            tfrmProcess.Hide()
            tfrmProcess.Close()
            Cursor = Cursors.Default
            Return iRet
        Finally
        End Try
    End Function
#End Region

#Region "预算编辑"
    Private Sub mnuTableEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTableEdit.Click

        ' The receipts editor is modal, so this handler returns only after it closes.
        Dim frmData As New frmReceiptsEdit
        frmData.ShowDialog()
    End Sub
#End Region

#Region "参数设置(成本法使用)"
    Private Sub mnuParaSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuParaSetting.Click
        Dim form As New frmParaSetting
        form.ShowDialog()
    End Sub
#End Region

#Region "劳务收入法"
    Private Sub mnuProceed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProceed.Click
        ' Shares its body with cmdShouyifa: forms covered by CloseAllFormEX(14) are closed before
        ' child form 13 is opened.
        Me.CloseAllFormEX(14)
        Me.CreateChildForm(13, Nothing, 0, 0, 0, False, False, True)
    End Sub
#End Region

#Region "选择评估方法"
    Private Sub mnuEvaMethod_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEvaMethod.Select
        ' The enabled state is worked out again each time the menu is selected. Parameter setting
        ' is available only while SearchMDIChild finds no child for code 14.
        If basSubMain.SearchMDIChild(14, Nothing) Is Nothing Then
            mnuParaSetting.Enabled = True
        Else
            mnuParaSetting.Enabled = False
        End If
    End Sub
#End Region

#Region "承诺函设置"
    Private Sub mnuPromisesLetterA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPromisesLetterA.Click
        Dim form As New frmCNHSetting
        ' Both letter settings open the same form, and only the caption taken from the clicked
        ' menu item tells them apart.
        form.Text = mnuPromisesLetterA.Text
        form.ShowDialog()
    End Sub

    Private Sub mnuPromisesLetterB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPromisesLetterB.Click
        Dim form As New frmCNHSetting
        form.Text = mnuPromisesLetterB.Text
        form.ShowDialog()
    End Sub
#End Region

#Region "定时检测软件狗"
    Private Sub Timer2_Tick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim cntError As Int32, intRet As Int32
        ' cntError counts the Retry presses in this tick and is shown in the message-box title.
        cntError = 0

        ' 累计软件狗检测计数
        m_SoftDogCheckTimes += 1

        ' 如果系统处于其他软件狗检测中，则等待本次轮循
        If m_SoftDogInCheckMode = True Then
            ' The tick count has already gone up, but a check that is still running, for example
            ' one waiting on a message box whose message loop lets ticks through, makes this tick
            ' do nothing further.
            Exit Sub
        End If

        ' 设置软件狗检测状态为“检测中...”
        m_SoftDogInCheckMode = True

        ' 重新检测软件狗的合法性
        If m_SoftDogCheckTimes >= frmMain.SOFTDOG_CHECK_TIMES Then

            ' The loop body runs once unless the user chooses Retry, and Continue Do then repeats
            ' the check. A result of 0 or any code other than 1 reaches Exit Do straight away.
            Do While True
                ' A non-zero result is stored in m_RetSoftDog. Only a result of 1 prompts the
                ' user.
                intRet = basProtect.CheckCurrentSystemExecute(True)
                If intRet <> 0 Then
                    m_RetSoftDog = intRet
                    ' With a threshold of 3, for example, ticks 1 and 2 only count up, tick 3 runs
                    ' this check and the count then goes back to 0.
                    If intRet = 1 Then  '若丢失重新检测
                        cntError = cntError + 1
                        Dim msgBoxTitle As String = "信息 (重试次数:" & cntError & ")"
                        If MsgBox("系统未检测到软件狗，请插入软件狗后按[重试]键。" + vbCrLf + _
                           "注意：按下[取消]键后，系统将进入演示版运行模式，所有输入数据将丢失。", _
                           MsgBoxStyle.RetryCancel + MsgBoxStyle.Information, msgBoxTitle) = MsgBoxResult.Retry Then
                            ' Retry runs the check again with the error count raised by one, so
                            ' the title reads (重试次数:2) after the second failure.
                            Continue Do
                        Else
                            ' Cancel switches to demo mode: the title gets the demo marker,
                            ' G_intVersion becomes 0 and Timer2 stops, so no further checks run.
                            Me.Text = Me.Text.Replace("资产评估系统  ", "资产评估系统（演示版）  ")
                            G_intVersion = 0

                            ' 停止软件狗定时检测
                            Timer2.Stop()
                        End If
                    End If
                End If
                ' Reaching this line leaves the loop after a result that needs no retry.
                Exit Do
            Loop

            '若发生软件狗检测计数重新累计
            m_SoftDogCheckTimes = 0
        End If

        ' 设置软件狗检测状态为“非检测中...”
        m_SoftDogInCheckMode = False
    End Sub
#End Region

#Region "申报数据流转工具栏"
    '申报数据导出
    Private Sub cmdShenbaoOut_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShenbaoOut.Click
        ' Has the same body as cmdPreDataOut.
        Me.Cursor = Cursors.WaitCursor
        SetPrepare()
        lblStatus2.Text = ""
        lblStatus2.Refresh()
        lblStatus2.ResetText()
        Me.Cursor = Cursors.Default
    End Sub

    '收益法
    Private Sub cmdShouyifa_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShouyifa.Click
        ' Has the same body as mnuProceed.
        Me.CloseAllFormEX(14)
        Me.CreateChildForm(13, Nothing, 0, 0, 0, False, False, True)
    End Sub

    '市价法
    Private Sub cmdShijiafa_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShijiafa.Click
        ' CloseAllForm is called with no code, and then form 7 is created.
        Me.CloseAllForm()
        Me.CreateChildForm(7, Nothing, 0, 0, 0, False, False, True)
    End Sub

    '申报数据导入
    Private Sub cmdShenbaoIn_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShenbaoIn.Click
        ' Has the same body as cmdPreDataIn.
        PreDataIn()
        lblStatus2.Text = ""
        lblStatus2.Refresh()
        lblStatus2.ResetText()
    End Sub

    '评估数据导出
    Private Sub cmdMingxiOut_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMingxiOut.Click
        ' ExportCosData is given 0 here and 4 in mnuCosAllOut. ImportCosData is also given 0
        ' below.
        ExportCosData(0)
        lblStatus2.Text = ""
        lblStatus2.Refresh()
        lblStatus2.ResetText()
    End Sub

    '评估数据导入
    Private Sub cmdMingxiIn_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMingxiIn.Click
        ' The status text is cleared after the import returns, whatever its outcome.
        ImportCosData(0)
        lblStatus2.Text = ""
        lblStatus2.Refresh()
        lblStatus2.ResetText()
    End Sub

    '所有数据导出
    Private Sub mnuCosAllOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCosAllOut.Click
        ' Argument 4 sets this export apart from the 0 used in cmdMingxiOut.
        ExportCosData(4)
        lblStatus2.Text = ""
        lblStatus2.Refresh()
        lblStatus2.ResetText()
    End Sub
#End Region

#Region "删除工程项目"
    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDel.Click
        ' With no project loaded, every MDI child is closed before deletion. MdiChildren returns
        ' an array, so closing forms does not disturb the loop.
        If G_ProjectFileName = "" Then
            Dim form As FrmMdiChild
            For Each form In MdiChildren
                form.Close()
                form = Nothing
            Next form
        End If
        Me.DelProject()
    End Sub
#End Region

#Region "打开工程项目"
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        ' Same pre-close as mnuDel, and it applies only when no project is open.
        If G_ProjectFileName = "" Then

            ' 点击菜单选项"打开"，菜单树自动关闭。

            Dim form As FrmMdiChild
            For Each form In MdiChildren
                form.Close()
                form = Nothing
            Next form

        End If

        ' OpenProjectNew runs whether or not children were closed above.
        OpenProjectNew()
    End Sub
#End Region

    Private Sub mnuPrintDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintDialog.Click
        ' The dialog edits the shared dlgPrinterSettings, and only printing of all pages is
        ' allowed.
        Dim dlg As New PrintDialog
        dlg.PrinterSettings = dlgPrinterSettings
        ' This line changes the shared settings object itself, so the range is reset to all pages
        ' even when the user cancels.
        dlg.PrinterSettings.PrintRange = PrintRange.AllPages
        dlg.AllowSomePages = False
        dlg.AllowPrintToFile = False
        dlg.AllowSelection = False
        ' On OK the dialog's settings become the stored printer settings used later.
        If dlg.ShowDialog() = DialogResult.OK Then
            dlgPrinterSettings = dlg.PrinterSettings
        End If
    End Sub

    '''' 恢复调整
    Private Sub mnuRestoreAdj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRestoreAdj.Click
        ' Same protection guard as the attachment and document commands.
        If basProtect.CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        Dim frmTempRearrange As New WELSALIA.frmReArrange
        ' An exception while the dialog is shown is turned into a message box instead of leaving
        ' the handler.
        Try
            frmTempRearrange.ShowDialog()
        Catch ex As Exception
            MessageBox.Show("显示恢复调整界面出错！")
        End Try
    End Sub

    Private Sub mnuTblEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTblEdit.Click
        If basProtect.CheckCurrentSystemExecute(True) <> 0 Then Exit Sub

        '弹出确认保存用户数据
        If Me.IsCosDataTablesChanged Then
            ' The prompt appears only when cost-method data has changed. Yes saves, No goes on
            ' without saving, and Cancel aborts. MsgBoxResult values equal the matching
            ' DialogResult values, so these comparisons hold. The forms covered by code 98 are
            ' then closed before form 98 is recreated.
            Dim result As DialogResult = MsgBox("是否需要先保存当前项目数据？", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "成本法")
            If result = DialogResult.Yes Then
                SaveAllChildData()
            ElseIf result = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        '关闭窗体
        Me.CloseAllFormEX(98)

        '生成窗体
        Me.CreateChildForm(98, Nothing, 0, 0, 0, False, False, True)
    End Sub

    Private Sub mnuNetZcpgNumInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNetZcpgNumInfo.Click
        ' Shows the dongle information dialog as a modal window.
        Dim frm As New frmDogInfo
        frm.ShowDialog()
    End Sub

End Class
