' Runs the main window's file handling for table-structure templates. On load it sets up the
' table, field and data grids, then it drives the new, open, recent-file, save, save-as, delete
' and close commands. New, Open, Close, Exit and window closing first call PromptMsgSaveDialog,
' and only a Cancel answer stops them. After a template is loaded, SetEnable(True) unlocks the
' template commands. m_strTMPFileName holds the template's file path and stays empty until the
' first save, which is how saving decides between creating a file and updating one. SetRecFileList
' keeps four recent-file slots in G_RegInfo, which ReadFromReg loads on start and WriteToReg
' stores on exit.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Partial Public Class frmTableDsnMain
    Inherits System.Windows.Forms.Form

#Region "当窗体大小改变时，重新调整窗体各控件位置"
    ''' <summary>
    ''' Widths follow the form width. For a form 1000 wide, the formula box gets 950, the table grid
    ''' 450 (half minus 50), and the status panels 400 and 600 (40% and 60%).
    ''' </summary>
    Private Sub frmTableDsnMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        txtFormula.Width = Me.Width - 50
        c1fgTblView.Width = CInt(Me.Width * 0.5 - 50)
        StatusBarPanelTBName.Width = CInt(Me.Width * 0.4)
        StatusBarPanelErrInfo.Width = CInt(Me.Width * 0.6)
    End Sub
#End Region

#Region "窗体加载处理"
    ''' <summary>
    ''' Sets up the form while the wait cursor shows. Registry settings are read before anything
    ''' else, so the G_RegInfo values used later are already filled in.
    ''' </summary>
    Private Sub frmTableDsnMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ReadFromReg()

        txtFormula.Width = Me.Width - 50
        c1fgTblView.Width = CInt(Me.Width / 2 - 50)

        Dim objTempStyle As C1.Win.C1FlexGrid.CellStyle
        Dim objTempStyleErr As C1.Win.C1FlexGrid.CellStyle
        Dim objTempStyleFocus As C1.Win.C1FlexGrid.CellStyle


        ' The column count of 5 matches the five SetColData calls below (indexes 0 to 4). Column 1
        ' has width 0 and CELL_HIDE, so the ID is kept but not shown.
        Call basFlexGird.Initialize(c1fgTblView, TABLEVIEW_MAXROWS, 5, 1, 1, 35, 0)  '初始化表头的GRID

        Call basFlexGird.SetColData(c1fgTblView, 0, TB_COL_HEAD_NO, 30, CELL_NUMBER, "", "", False)
        Call basFlexGird.SetColData(c1fgTblView, 1, TB_COL_HEAD_ID, 0, CELL_HIDE, "", "", False)
        Call basFlexGird.SetColData(c1fgTblView, 2, TB_COL_HEAD_NAME, 80, CELL_TEXTSTRING, "", "", True)
        ' The type column is a combo whose choices come from this pipe-separated list of three
        ' entries.
        Call basFlexGird.SetColData(c1fgTblView, 3, TB_COL_HEAD_TYPE, 120, CELL_COMBO, "汇总表|明细表（有限行）|明细表（无限行）", "", False)
        Call basFlexGird.SetColData(c1fgTblView, 4, TB_COL_HEAD_DES, 200, CELL_TEXTSTRING, "", "", False)
        ' The grids stay disabled until a template is created or opened; cmdFileNew_Click enables
        ' them again.
        c1fgTblView.Enabled = False
        ' When a table id is passed in through G_FromZCPGTableId, the table list, main menu and
        ' command dock are hidden, which leaves only the field editing for that table.
        If G_FromZCPGTableId <> "" Then
            c1fgTblView.Visible = False
            lbltblview.Visible = False
            C1MainMenu1.Visible = False
            C1CommandDock1.Visible = False
            cmdTBInfo.Text = "修改表名"
        End If

        ' The six columns match SetColData indexes 0 to 5. Column 5 has width 0, so the add marker
        ' is stored but not visible.
        Call basFlexGird.Initialize(c1fgFldView, FIELDSVIEW_MAXROWS, 6, 1, 1, 35, 0)  '初始化字段的GRID

        Call basFlexGird.SetColData(c1fgFldView, 0, FD_COL_HEAD_NO, 30, CELL_NUMBER, "", "", False)
        Call basFlexGird.SetColData(c1fgFldView, 1, FD_COL_HEAD_ID, 0, CELL_HIDE, "", "", False)
        Call basFlexGird.SetColData(c1fgFldView, 2, FD_COL_HEAD_NAME, 90, CELL_TEXTSTRING, "", "", False)
        Call basFlexGird.SetColData(c1fgFldView, 3, FD_COL_HEAD_TYPE, 80, CELL_COMBO, "整数|双精度|日期|文字", "", False)
        Call basFlexGird.SetColData(c1fgFldView, 4, FD_COL_HEAD_DES, 200, CELL_TEXTSTRING, "", "", False)
        Call basFlexGird.SetColData(c1fgFldView, 5, FD_COL_HEAD_ADD, 0, CELL_NUMBER, "", "", False)                     '添加标记
        c1fgFldView.Enabled = False
        ' With G_FromZCPGTableNm set, columns 0 to 4 become read-only. Column 5 is not listed
        ' here.
        If G_FromZCPGTableNm <> "" Then
            c1fgFldView.Cols(0).AllowEditing = False
            c1fgFldView.Cols(1).AllowEditing = False
            c1fgFldView.Cols(2).AllowEditing = False
            c1fgFldView.Cols(3).AllowEditing = False
            c1fgFldView.Cols(4).AllowEditing = False
        End If

        c1fgDataView.Enabled = False

        ' Each grid's Tag holds the constant for its role: table, field or data.
        c1fgTblView.Tag = FLEXGRID_TABLE
        c1fgFldView.Tag = FLEXGRID_FIELD
        c1fgDataView.Tag = FLEXGRID_DATA

        ' The three named styles are registered on the data grid: black text, red text for errors,
        ' and a light-yellow background for the focused row.
        objTempStyle = c1fgDataView.Styles.Add(DATA_STYTLE_RIGHT)
        objTempStyle.ForeColor = System.Drawing.Color.Black
        objTempStyleErr = c1fgDataView.Styles.Add(DATA_STYTLE_ERR)
        objTempStyleErr.ForeColor = System.Drawing.Color.Red
        objTempStyleFocus = c1fgDataView.Styles.Add(ROWS_FOCUS)
        objTempStyleFocus.BackColor = System.Drawing.Color.LightYellow

        ' All template-dependent commands start disabled, and Undo starts in its cannot-undo
        ' state, because no template is open yet.
        Call SetEnable(False)

        Call SetUndoCom(False)
        m_pDoc.DefaultPageSettings.Landscape = True
        '禁止可编辑Formula编辑框。
        txtFormula.Enabled = False
        btnFxFor.Enabled = False
        ' A file name in G_FromZCPGFileName makes the form load that template directly through
        ' LoadFromZCPGSystem.
        If G_FromZCPGFileName <> "" Then
            Call LoadFromZCPGSystem()
            If G_FromTblViewIndex <> "" Then

            End If
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
#End Region

#Region "显示窗体 cmdAbout_Click"
    Private Sub cmdAbout_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAbout.Click
        Dim objfrmAbout As frmAbout
        objfrmAbout = New frmAbout()
        If objfrmAbout.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            objfrmAbout.Dispose()
        End If
    End Sub
#End Region

#Region "设置 cmdOption_Click"
    Private Sub cmdOption_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOption.Click
        Dim objfrmOption As frmOption
        objfrmOption = New frmOption()
        If objfrmOption.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            objfrmOption.Dispose()
        End If
    End Sub
#End Region

#Region " SetUndoCom(ByVal bUndo As Boolean) "
    ''' <summary>
    ''' Switches the Undo command between two states: enabled with CMD_UNDO_TEXT, or disabled with
    ''' CMD_CANNOT_UNDO_TEXT.
    ''' </summary>
    Public Sub SetUndoCom(ByVal bUndo As Boolean)
        If bUndo = True Then
            cmdUndo.Text = CMD_UNDO_TEXT
            cmdUndo.Enabled = True
        Else
            cmdUndo.Text = CMD_CANNOT_UNDO_TEXT
            cmdUndo.Enabled = False
        End If
    End Sub
#End Region

#Region " SetEnable(ByVal bEnable As Boolean) "
    ''' <summary>
    ''' Turns every template-dependent command on or off together. New, Open, Delete, the
    ''' recent-file entries and Exit are not in this list, so they stay usable when no template is
    ''' open.
    ''' </summary>
    Private Sub SetEnable(ByVal bEnable As Boolean)
        cmdTEInfo.Enabled = bEnable
        cmdTBInfo.Enabled = bEnable
        cmdFDInfo.Enabled = bEnable
        cmdCut.Enabled = bEnable
        cmdCopy.Enabled = bEnable
        cmdPaste.Enabled = bEnable
        cmdFileSave.Enabled = bEnable
        cmdFileSaveAs.Enabled = bEnable
        cmdFileClose.Enabled = bEnable

        cmdmnuEdit.Enabled = bEnable
        cmdmnuTable.Enabled = bEnable
        cmdmnuFields.Enabled = bEnable

        cmdNewFld.Enabled = bEnable
        cmdNewTbl.Enabled = bEnable
        cmdDelFld.Enabled = bEnable
        cmdDelTbl.Enabled = bEnable
        cmdFind.Enabled = bEnable
        cmdReplace.Enabled = bEnable
        cmdShowSub.Enabled = bEnable
        cmdHideSub.Enabled = bEnable
        cmdUpgrd.Enabled = bEnable
        cmdDowngrd.Enabled = bEnable
        cmdPrint.Enabled = bEnable
        cmdPrintView.Enabled = bEnable
        cmdPageSet.Enabled = bEnable
    End Sub
#End Region

#Region "退出系统 cmdExit_Click"
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExit.Click
        Dim ua As MsgBoxResult
        ' Yes and No both fall through to exit. Only Cancel keeps the application open.
        Select Case PromptMsgSaveDialog()
            Case MsgBoxResult.Yes
            Case MsgBoxResult.No
            Case MsgBoxResult.Cancel
                Exit Sub
        End Select
        Call WriteToReg()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs on every close path, including Me.Close from cmdExit_Click. Setting e.Cancel on a
    ''' Cancel answer keeps the form open.
    ''' </summary>
    Private Sub frmTableDsnMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim ua As MsgBoxResult
        Select Case PromptMsgSaveDialog()
            Case MsgBoxResult.Yes
            Case MsgBoxResult.No
            Case MsgBoxResult.Cancel
                e.Cancel = True
                Exit Sub
        End Select
        ' The temporary table and the settings are released or saved only after the user has
        ' agreed to close.
        If m_dtTmpTable Is Nothing = False Then
            m_dtTmpTable.Dispose()
            m_dtTmpTable = Nothing
        End If
        Call WriteToReg()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub frmTableDsnMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        System.Diagnostics.Debug.WriteLine("用户退出系统")
        System.Diagnostics.Debug.Flush()
        ' m_dataSet is disposed only here, once the form is really closed.
        If m_dataSet Is Nothing = False Then
            m_dataSet.Dispose()
            m_dataSet = Nothing
        End If
        Me.Dispose()
    End Sub

#End Region

#Region "设置最近打开列表 SetRecFileList"
    ''' <summary>
    ''' Moves the opened file to slot 1 and shifts the slots above its old position down by one.
    ''' With A,B,C,D, opening C gives C,A,B,D. Opening a new file E gives E,A,B,C, and D is dropped.
    ''' If the file is already in slot 1, the final Else rewrites slot 1 with the same value.
    ''' </summary>
    Private Sub SetRecFileList(ByVal strOpenedFileName As String)
        If strOpenedFileName <> G_RegInfo.strRecentFileList1 AndAlso strOpenedFileName <> G_RegInfo.strRecentFileList2 AndAlso strOpenedFileName <> G_RegInfo.strRecentFileList3 AndAlso strOpenedFileName <> G_RegInfo.strRecentFileList4 Then
            G_RegInfo.strRecentFileList4 = G_RegInfo.strRecentFileList3
            G_RegInfo.strRecentFileList3 = G_RegInfo.strRecentFileList2
            G_RegInfo.strRecentFileList2 = G_RegInfo.strRecentFileList1
            G_RegInfo.strRecentFileList1 = strOpenedFileName
        ElseIf strOpenedFileName = G_RegInfo.strRecentFileList2 Then
            G_RegInfo.strRecentFileList2 = G_RegInfo.strRecentFileList1
            G_RegInfo.strRecentFileList1 = strOpenedFileName
        ElseIf strOpenedFileName = G_RegInfo.strRecentFileList3 Then
            G_RegInfo.strRecentFileList3 = G_RegInfo.strRecentFileList2
            G_RegInfo.strRecentFileList2 = G_RegInfo.strRecentFileList1
            G_RegInfo.strRecentFileList1 = strOpenedFileName
        ElseIf strOpenedFileName = G_RegInfo.strRecentFileList4 Then
            G_RegInfo.strRecentFileList4 = G_RegInfo.strRecentFileList3
            G_RegInfo.strRecentFileList3 = G_RegInfo.strRecentFileList2
            G_RegInfo.strRecentFileList2 = G_RegInfo.strRecentFileList1
            G_RegInfo.strRecentFileList1 = strOpenedFileName
        Else
            G_RegInfo.strRecentFileList1 = strOpenedFileName
        End If

        ' Each caption is rebuilt as "&n " plus the trimmed path, so n becomes the menu access
        ' key. cmdRecFileList_Click relies on this prefix.
        cmdRecFile1.Text = "&1 "
        cmdRecFile2.Text = "&2 "
        cmdRecFile3.Text = "&3 "
        cmdRecFile4.Text = "&4 "
        cmdRecFile1.Text &= Trim(G_RegInfo.strRecentFileList1)
        cmdRecFile2.Text &= Trim(G_RegInfo.strRecentFileList2)
        cmdRecFile3.Text &= Trim(G_RegInfo.strRecentFileList3)
        cmdRecFile4.Text &= Trim(G_RegInfo.strRecentFileList4)
        ' Entries are only enabled here, never disabled, so an entry stays enabled once it has
        ' held a path.
        If Trim(G_RegInfo.strRecentFileList1) <> "" Then cmdRecFile1.Enabled = True
        If Trim(G_RegInfo.strRecentFileList2) <> "" Then cmdRecFile2.Enabled = True
        If Trim(G_RegInfo.strRecentFileList3) <> "" Then cmdRecFile3.Enabled = True
        If Trim(G_RegInfo.strRecentFileList4) <> "" Then cmdRecFile4.Enabled = True

    End Sub
#End Region

#Region "新建模板 cmdFileNew_Click"
    ''' <summary>
    ''' Creates a new template through frmTEInfo(True). The title line that follows reads row 0 of
    ''' TemplateInf, so m_dataSet must already hold that row when the dialog returns OK.
    ''' </summary>
    Private Sub cmdFileNew_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFileNew.Click
        Dim objfrmNew As frmTEInfo
        Dim ua As MsgBoxResult
        System.Diagnostics.Debug.WriteLine("用户操作：点击新建模板")
        System.Diagnostics.Debug.Flush()

        Select Case PromptMsgSaveDialog()
            Case MsgBoxResult.Yes
            Case MsgBoxResult.No
            Case MsgBoxResult.Cancel
                Exit Sub
        End Select
        objfrmNew = New frmTEInfo(True)
        If objfrmNew.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.Invalidate() '刷新窗口
            Me.Update() '刷新窗口
            c1fgTblView.Enabled = True
            c1fgFldView.Enabled = True
            c1fgDataView.Enabled = True

            ' An empty path marks the template as unsaved, so the first save builds a file name
            ' from TEUName.
            m_strTMPFileName = ""
            Call ShowTBView()
            Call SetEnable(True)
            Me.ActiveControl = c1fgTblView
            Me.Text = "表结构管理工具-" & m_dataSet.Tables("TemplateInf").Rows(0)("TEUName")

            c1fgTblView.Select(1, 1, 1, 1, True)
            Call UndoClear()


            ' These field commands are turned off after SetEnable(True) turned them on, so the
            ' order of these lines matters.
            cmdNewFld.Enabled = False
            cmdDelFld.Enabled = False
            cmdFDInfo.Enabled = False
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
#End Region

#Region "打开模板 Click"
    Private Sub cmdFileOpen_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFileOpen.Click
        Dim strOpenedFileName As String
        Dim objfrmOpen As frmOpenTPL
        Dim ua As MsgBoxResult
        System.Diagnostics.Debug.WriteLine("用户操作：点击打开模板")
        System.Diagnostics.Debug.Flush()

        Select Case PromptMsgSaveDialog()
            Case MsgBoxResult.Yes
            Case MsgBoxResult.No
            Case MsgBoxResult.Cancel
                Exit Sub
        End Select

        ' The wait cursor is shown and the window repainted before the dialog opens, so the screen
        ' does not look frozen.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Invalidate() '刷新窗口
        Me.Update() '刷新窗口
        ' TemplatePath is set through the class name, so it is a shared value and has to be
        ' assigned before the dialog instance is built.
        frmOpenTPL.TemplatePath = G_RegInfo.strTplSavePath
        objfrmOpen = New frmOpenTPL(True)

        If objfrmOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.Invalidate() '刷新窗口
            Me.Update() '刷新窗口
            ' DataLoad runs with the chosen name before the recent list and m_strTMPFileName are
            ' updated from that same name.
            Call DataLoad(objfrmOpen.GetTPLName)
            If RTrim(objfrmOpen.GetTPLName) <> "" Then
                strOpenedFileName = objfrmOpen.GetTPLName
                Call SetRecFileList(strOpenedFileName)
            End If
            m_strTMPFileName = strOpenedFileName
            Call SetEnable(True)
            Me.Text = "表结构管理工具-" & m_dataSet.Tables("TemplateInf").Rows(0)("TEUName")
            Me.ActiveControl = c1fgTblView
            c1fgTblView.Select(1, 1, 1, 1, True)
            Call UndoClear()
            cmdNewFld.Enabled = False
            cmdDelFld.Enabled = False
            cmdFDInfo.Enabled = False
        End If
        Call objfrmOpen.Dispose()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
#End Region

#Region "使用历史文件list打开 cmdRecFileList_Click"
    ''' <summary>
    ''' One handler serves all four recent-file entries. The entry that was clicked is identified by
    ''' e.CallerLink.
    ''' </summary>
    Private Sub cmdRecFileList_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRecFile1.Click, cmdRecFile2.Click, cmdRecFile3.Click, cmdRecFile4.Click
        Dim strFileName As String
        Dim tmpDataSet As DataSet

        System.Diagnostics.Debug.WriteLine("用户操作：点击最近列表文件")
        System.Diagnostics.Debug.Flush()

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Invalidate() '刷新窗口
        Me.Update() '刷新窗口
        tmpDataSet = New DataSet

        ' Removes the "&n " caption prefix. For "&2 D:\Tpl\a.tpl", Mid from position 3 returns "
        ' D:\Tpl\a.tpl" and Trim removes the leading space.
        strFileName = Trim(Mid(e.CallerLink.Text, 3))
        If System.IO.File.Exists(strFileName) Then
            ' Only the TemplateInf table is read into a temporary DataSet, so the template's state
            ' can be checked before the full DataLoad. A nonzero result from OpenDB leaves the
            ' form unchanged and shows no message.
            tmpDataSet.Tables.Add("TemplateInf")
            If OpenDB(strFileName, tmpDataSet, OPEN_TABLE_TE) = 0 Then
                ' A TERowState of 2 in the first row shows the USW_TE_HAS_DELETED message instead
                ' of loading the template.
                If tmpDataSet.Tables("TemplateInf").Rows(0)("TERowState") <> 2 Then
                    Call DataLoad(strFileName)
                    If RTrim(strFileName) <> "" Then
                        Call SetRecFileList(strFileName)
                    End If
                    m_strTMPFileName = strFileName
                    Me.Text = "表结构管理工具-" & m_dataSet.Tables("TemplateInf").Rows(0)("TEUName")
                    Call SetEnable(True)
                Else
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    MsgBox(USW_TE_HAS_DELETED, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                End If
            End If
        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(USW_FILE_NOT_EXISTED, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
#End Region

#Region "保存模板 cmdFileSave_Click(Object sender, "
    ''' <summary>
    ''' Saves the template. An unsaved template gets a new file; an existing file is rewritten only
    ''' when m_dataSet has changes. A return of 0 from SaveToDB counts as success, and only then is
    ''' AcceptChanges called.
    ''' </summary>
    Private Sub cmdFileSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFileSave.Click
        System.Diagnostics.Debug.WriteLine("用户操作：点击保存")
        System.Diagnostics.Debug.Flush()

        Dim strNewFileFullPath, strNewFileName As String
        Dim ret As Integer
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.Invalidate() '刷新窗口
            Me.Update() '刷新窗口
            ' For a new template, the path is the save folder plus TEUName plus ".tpl". A
            ' backslash is added only when the folder path does not already end with one.
            If m_strTMPFileName = "" Then
                If m_dataSet Is Nothing = False Then
                    strNewFileName = RTrim(m_dataSet.Tables("TemplateInf").Rows(0)("TEUName"))
                    If Microsoft.VisualBasic.Right(G_RegInfo.strTplSavePath, 1) = "\" Then
                        strNewFileFullPath = G_RegInfo.strTplSavePath & strNewFileName & ".tpl"
                    Else
                        strNewFileFullPath = G_RegInfo.strTplSavePath & "\" & strNewFileName & ".tpl"
                    End If

                    ' Appends "1" before the extension until the name is free. If
                    ' D:\Tpl\Budget.tpl exists the path becomes Budget1.tpl, and if that exists
                    ' too, Budget11.tpl.
                    While (System.IO.File.Exists(strNewFileFullPath))
                        strNewFileFullPath = Mid(RTrim(strNewFileFullPath), 1, Len(RTrim(strNewFileFullPath)) - 4) & "1.tpl"
                    End While
                    ' The third argument is True because no file exists yet at this path.
                    ret = SaveToDB(RTrim(strNewFileFullPath), m_dataSet, True)
                    If ret = 0 Then
                        ' AcceptChanges clears HasChanges, so a later save of an unchanged
                        ' template skips SaveToDB. The new path is then stored, which makes later
                        ' saves take the update branch.
                        m_dataSet.AcceptChanges()
                        m_strTMPFileName = strNewFileFullPath
                        Call SetRecFileList(m_strTMPFileName)
                    End If
                End If
            Else
                If G_FromZCPGFileName <> "" Then
                End If
                If m_dataSet.HasChanges = True Then
                    ret = SaveToDB(RTrim(m_strTMPFileName), m_dataSet, False)
                    If ret = 0 Then
                        System.Diagnostics.Debug.WriteLine("保存成功完成!")
                        System.Diagnostics.Debug.Flush()
                        m_dataSet.AcceptChanges()
                    End If
                End If
            End If
            ' ret stays 0 when nothing was saved (no changes, or no DataSet), so those cases show
            ' no failure message. Only IOException is caught below.
            If ret <> 0 Then MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, Me.Text)
            Call ShowTBView()
        Catch ex As System.IO.IOException
            MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, Me.Text)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
#End Region

#Region "另存模板 "
    ''' <summary>
    ''' Saves the template under a new name, and the copy then becomes the open template.
    ''' </summary>
    Private Sub cmdFileSaveAs_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFileSaveAs.Click
        Dim objfrmSaveAs As frmSaveAs = New frmSaveAs()
        Dim strNewFileFullPath As String
        Dim ret As Integer
        System.Diagnostics.Debug.WriteLine("用户操作：点击另存模版")
        System.Diagnostics.Debug.Flush()

        ' The dialog is given the current name. The title line below reads m_dataSet, so a
        ' template must be open.
        objfrmSaveAs.OldTEUName = m_dataSet.Tables("TemplateInf").Rows(0)("TEUName")

        If objfrmSaveAs.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            If m_dataSet Is Nothing = False Then
                ' The copy gets the new name and a fresh GUID in TEUID. The previous TEUID is kept
                ' in TEUID2, so the old identity is still recorded in the copy.
                m_dataSet.Tables("TemplateInf").Rows(0)("TEUName") = objfrmSaveAs.NewTEUName
                m_dataSet.Tables("TemplateInf").Rows(0)("TEUID2") = m_dataSet.Tables("TemplateInf").Rows(0)("TEUID")
                m_dataSet.Tables("TemplateInf").Rows(0)("TEUID") = System.Guid.NewGuid
            End If
            Me.Text = "表结构管理工具-" & m_dataSet.Tables("TemplateInf").Rows(0)("TEUName")
            '先拷贝文件
            '1.首先确保文件的名称是不重复的。如果重复，在名称后加数字后缀
            Try

                ' Builds the target path and finds a free name the same way cmdFileSave_Click
                ' does. For example, NewName.tpl becomes NewName1.tpl if the first name is taken.
                If Microsoft.VisualBasic.Right(G_RegInfo.strTplSavePath, 1) = "\" Then
                    strNewFileFullPath = G_RegInfo.strTplSavePath & objfrmSaveAs.NewTEUName & ".tpl"
                Else
                    strNewFileFullPath = G_RegInfo.strTplSavePath & "\" & objfrmSaveAs.NewTEUName & ".tpl"
                End If

                While (System.IO.File.Exists(strNewFileFullPath))
                    strNewFileFullPath = Mid(RTrim(strNewFileFullPath), 1, Len(RTrim(strNewFileFullPath)) - 4) & "1.tpl"
                End While
                '新的做法是另存就是一个新的模板，和旧的就不再有任何的关系了，如果还要和旧的关系，那么需要留下另存为的关系
                '先获取文件的全路径信息
                Call System.IO.Path.GetFullPath(strNewFileFullPath)

                ' The current file is copied first so the new path already holds the existing file
                ' before SaveToDB writes the renamed DataSet into it. A template never saved has no
                ' file yet; SaveToDB then creates the new one.
                If m_strTMPFileName <> "" Then System.IO.File.Copy(m_strTMPFileName, strNewFileFullPath)
            Catch ex As System.IO.IOException
                Me.Cursor = System.Windows.Forms.Cursors.Default
                MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End Try
            '另存，就是改变模版名称而已，模版内容不变
            ret = SaveToDB(strNewFileFullPath, m_dataSet, m_strTMPFileName = "")
            If ret = 0 Then
                m_dataSet.AcceptChanges()
                ' From here on, saves go to the new file, and the new path is moved to the top of
                ' the recent list.
                m_strTMPFileName = strNewFileFullPath
                Call SetRecFileList(m_strTMPFileName)
            Else
                MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, Me.Text)
            End If
            '将当前编辑的模版另存为一个新的模版
        End If
        objfrmSaveAs.Dispose()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
#End Region

#Region "模板信息 cmdTEInfo_Click"
    ''' <summary>
    ''' Shows the template information dialog. On OK the window title is read again from TEUName.
    ''' </summary>
    Private Sub cmdTEInfo_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTEInfo.Click
        Dim objfrmTEInfo As frmTEInfo = New frmTEInfo()
        System.Diagnostics.Debug.WriteLine("用户操作：点击模版信息")
        System.Diagnostics.Debug.Flush()
        If objfrmTEInfo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.Text = "表结构管理工具-" & m_dataSet.Tables("TemplateInf").Rows(0)("TEUName")
        End If
    End Sub
#End Region

#Region "删除模版 cmdFileDel_Click"
    ''' <summary>
    ''' Deletes a template chosen in frmOpenTPL(False). Its working folder Document\Tem\&lt;name&gt;
    ''' under the current directory is deleted with all its contents.
    ''' </summary>
    Private Sub cmdFileDel_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFileDel.Click
        System.Diagnostics.Debug.WriteLine("用户操作：点击删除模版")
        System.Diagnostics.Debug.Flush()
        Dim strFileName As String
        Dim strTplFileName As String
        Dim strTmpPath As String
        Dim objfrmOpen As frmOpenTPL
        Dim tmpDataSet As DataSet
        Try
            tmpDataSet = New DataSet
            frmOpenTPL.TemplatePath = G_RegInfo.strTplSavePath
            objfrmOpen = New frmOpenTPL(False)
            If objfrmOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                strFileName = objfrmOpen.GetTPLName
                ' The file is deleted before the folder check. An exception from either step skips
                ' the rest and is only written to the debug output.
                System.IO.File.Delete(strFileName)
                strTplFileName = System.IO.Path.GetFileNameWithoutExtension(strFileName)
                strTmpPath = System.Environment.CurrentDirectory & "\Document\Tem\" & strTplFileName
                If System.IO.Directory.Exists(strTmpPath) Then
                    System.IO.Directory.Delete(strTmpPath, True)
                End If
            End If
            tmpDataSet.Dispose()
            ' If the deleted file is the one that is open, the form is reset through
            ' AfterCloseTplEvent. An empty name means the dialog was cancelled.
            If strFileName <> "" AndAlso strFileName = m_strTMPFileName Then
                Call AfterCloseTplEvent()
            End If
        Catch ex1 As System.Exception
            System.Diagnostics.Debug.WriteLine("删除模版文件出错---" & ex1.Message)
            System.Diagnostics.Debug.Flush()
        Finally
            tmpDataSet.Dispose()
            tmpDataSet = Nothing
            objfrmOpen.Dispose()
            objfrmOpen = Nothing
        End Try
    End Sub
#End Region

#Region "关闭模版文件事件 cmdFileClose_Click"
    ''' <summary>
    ''' Closes the current template after the save prompt. A Cancel answer keeps it open.
    ''' </summary>
    Private Sub cmdFileClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFileClose.Click
        Dim ua As MsgBoxResult
        System.Diagnostics.Debug.WriteLine("用户操作：关闭模版文件")
        System.Diagnostics.Debug.Flush()

        Select Case PromptMsgSaveDialog()
            Case MsgBoxResult.Yes
            Case MsgBoxResult.No
            Case MsgBoxResult.Cancel
                Exit Sub
        End Select
        Call AfterCloseTplEvent()
    End Sub

#End Region


End Class
