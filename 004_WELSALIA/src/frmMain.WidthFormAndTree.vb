' Opens or reuses the main form's MDI child windows, runs one shared find/replace window, drives
' the periodic auto-backup timer, and handles the left-hand tree menu and several command-bar
' clicks. Child windows are found through SearchMDIChild by a style number and an optional key;
' some styles are always rebuilt and the rest are brought to the front if already open. Tree menu
' items are found and dispatched by their display text, and a node counts as disabled only through
' its ForeColor matching TREEVIEW_MENUITEM_DISABLECOLOR, which blocks both selection handling and
' expansion. m_frmFindObj is created once and afterwards only re-pointed at whichever child grid
' asks for it.
Option Strict Off
Option Explicit On 

Imports System.Windows.Forms
Imports System.IO
Imports WELSALIA.CConvertToGrid
Imports Microsoft.Office.Interop
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices.Marshal
Imports AxSHDocVw
Imports SHDocVw
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports WELSALIA.clsServers
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    '禁用主菜单色


    '查询/替换窗体
    '活动窗体Label属性值，用来控制鼠标的单双击事件

    '模式，值为1表示接口1，2表示接口2


    '本地方法开始活动窗体对象
    '输入变量：
    '     intStyle  标内窗体的类型
    '     objSesrch  搜索的对象，如果要用的对象
    '             已经存在，显示已存在的，不再创建
    Public Sub CreateChildWidthForm(ByVal intstyle As Integer, Optional ByVal objSearch As Object = Nothing, _
    Optional ByVal intVariety As Integer = 0, Optional ByVal intPageStartNum As Integer = 0, Optional ByVal intPageNumPosition As Integer = 0, _
    Optional ByVal blnFlag As Boolean = False, Optional ByVal blnColPrint As Boolean = False, Optional ByVal blnAutoRun As Boolean = True)
        '如果是打印报表或是报表格式选择，则看有没有打开项目其它菜单不起作用
        Select Case intstyle
            ' Styles 1, 2, 5, 6, 7, 9, 20 and 21 need an open project; a blank or all-space
            ' G_ProjectFileName shows a prompt and returns before the wait cursor is set, so no
            ' window is created.
            Case 1, 2, 5, 6, 7, 9, 20, 21
                If Trim(G_ProjectFileName) = "" Then
                    MsgBox(USQ_OPEN_PRJ, MsgBoxStyle.OKOnly, MSGTITLE_ZCPG)
                    Return
                End If
        End Select

        Me.Cursor = Cursors.WaitCursor

        Dim msForm As FrmMdiChild

        ' Styles 6, 2 and 20 are never reused: any open window of that style is closed so a fresh
        ' one is built below with the new arguments; every other style is looked up by style plus
        ' key.
        Select Case intstyle
            Case 6, 2, 20
                msForm = SearchMDIChild(intstyle, Nothing)
                If Not (msForm Is Nothing) Then
                    msForm.Close()
                    msForm = Nothing
                End If
            Case Else
                '如果是个数组对象，那么根据第1个项目进行搜索，找到当前控件，并
                '将其提到前端面
                If Not (objSearch Is Nothing) Then
                    If IsArray(objSearch) Then
                        ' For an array only the first element is the lookup key, e.g. objSearch =
                        ' {id, name} is searched by id alone.
                        msForm = SearchMDIChild(intstyle, objSearch(0))
                    Else
                        msForm = SearchMDIChild(intstyle, objSearch)
                    End If
                Else
                    msForm = SearchMDIChild(intstyle, objSearch)
                End If
        End Select

        ' An existing window is only activated, and for styles 1 and 2 first restored to Normal
        ' size; none of the constructor arguments are reapplied to it.
        If Not (msForm Is Nothing) Then
            '如果已存在，则显示出来即可
            Select Case intstyle
                Case 1, 2
                    msForm.WindowState = FormWindowState.Normal
            End Select

            msForm.Activate()

        Else
            Select Case intstyle
                Case 1
                    Dim tmpForm As New frmData(1)
                    ' With blnAutoRun False the style 1 frmData is constructed but neither
                    ' parented nor shown.
                    If blnAutoRun Then
                        tmpForm.MdiParent = Me
                        tmpForm.Show()
                    End If
                Case 2
                    Dim tmpForm As New frmReport(2, intVariety, blnFlag)

                    tmpForm.MdiParent = Me
                    tmpForm.Show()
                Case 5
                    Dim drInf As DataRow
                    Dim objFrm1 As FrmWidthChild

                    ' Style 5 requires objSearch to be a Guid, the primary key of a TableInf row
                    ' whose trimmed TBUName becomes the window title; the window's FormStyle is
                    ' then set to 99 rather than 5.
                    Dim tbuID As Guid = CType(objSearch, Guid)
                    drInf = G_DataSet.Tables("TableInf").Rows.Find(tbuID)
                    objFrm1 = New FrmWidthChild(tbuID, _
                                                RTrim(drInf!TBUName))
                    objFrm1.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                    objFrm1.MdiParent = Me
                    objFrm1.FormStyle = 99
                    objFrm1.Show()
                Case 14
                    Dim drInf As DataRow
                    ' Style 14 follows the same pattern as style 5, keyed into Receipts_Inf and
                    ' titled from RSName.
                    Dim rs_id As Guid = CType(objSearch, Guid)
                    drInf = G_DataSet.Tables("Receipts_Inf").Rows.Find(rs_id)
                    Dim objFrm1 As New frmReceiptWidth(rs_id, _
                                             RTrim(CStr(drInf!RSName)))
                    objFrm1.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                    objFrm1.MdiParent = Me
                    objFrm1.FormStyle = 99
                    objFrm1.Show()
                Case 6
                    '设置不能两次打印报表，所以就关闭当前打开的再打开新的。
                    Dim tmpForm As New frmRptChild(objSearch, intVariety, intPageStartNum, intPageNumPosition, blnFlag, blnColPrint)
                    tmpForm.MdiParent = Me
                    tmpForm.FormStyle = 6
                    tmpForm.Show()
                Case 8
                    Dim objFrm1 As New frmResourse()
                    objFrm1.MdiParent = Me
                    objFrm1.FormStyle = 8
                    objFrm1.Show()
                Case 9 '附件管理
                    Dim objFrm1 As New frmAttach()
                    objFrm1.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                    objFrm1.MdiParent = Me
                    objFrm1.FormStyle = 9
                    objFrm1.Show()
                Case 20 '集团设置
                    Dim objFrm1 As New frmGroupSet()
                    objFrm1.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                    objFrm1.MdiParent = Me
                    objFrm1.FormStyle = 20
                    objFrm1.Show()
                Case 21 '集团评估报告
                    Dim objFrm1 As New frmRptGroup()
                    objFrm1.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                    objFrm1.MdiParent = Me
                    objFrm1.FormStyle = 21
                    objFrm1.Show()

                Case 4 '人员管理
                    Dim objFrm1 As New frmPersonInfo()
                    objFrm1.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                    objFrm1.MdiParent = Me
                    objFrm1.FormStyle = 4
                    objFrm1.Show()
                Case 11 '设备档案
                    Dim objFrm1 As New frmBack()
                    objFrm1.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                    objFrm1.MdiParent = Me
                    objFrm1.FormStyle = 11
                    objFrm1.Show()
                Case 7
                    If G_ProjectFileName <> "" Then
                        Dim objFrm1 As New frmTrial_Market
                        objFrm1.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                        objFrm1.MdiParent = Me
                        objFrm1.FormStyle = 7
                        objFrm1.Show()
                    End If
                Case 13 '收益法
                    ' Style 13 has no project check above and sets no FormStyle here; each call
                    ' builds a new frmData(13) because no existing window was found by the lookup.
                    Dim tmpForm As New frmData(13)
                    '收益法评估方法菜单,点击新建，打开一个新窗体
                    tmpForm.MdiParent = Me
                    tmpForm.Show()
            End Select

        End If
        ' Reached on every path that passed the project check, so the wait cursor set above is
        ' restored after create or activate.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Retargets the find window only when the active child is a FrmDataChild; for any other child
    ''' it stays bound to its previous grid, and nothing happens if the find window was never
    ''' created.
    ''' </summary>
    Public Sub SetActiveFind()
        Dim ActiveChild As FrmMdiChild
        ActiveChild = CType(Me.ActiveMdiChild, FrmMdiChild)

        If Not (ActiveChild Is Nothing) Then
            If Not (m_frmFindObj Is Nothing) Then
                If ActiveChild.FormStyle = GetMdiChildFormStyle.FrmDataChild Then
                    m_frmFindObj.SetGrid(CType(ActiveChild, FrmDataChild).cfgTableData, ActiveChild.HeadName)
                    m_frmFindObj.Activate()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Forwards to the find window's FormTextChange; does nothing until CreateFindForm has made the
    ''' window.
    ''' </summary>
    Public Sub SetFindCol()
        If Not (m_frmFindObj Is Nothing) Then
            m_frmFindObj.FormTextChange()
        End If
    End Sub
    ''' <summary>
    ''' Passes Nothing and an empty header so the find window no longer points at the grid of a
    ''' child that has closed.
    ''' </summary>
    Public Sub OneChildFormClosed()
        If Not (m_frmFindObj Is Nothing) Then
            m_frmFindObj.SetGrid(Nothing, "")
        End If
    End Sub
    ''' <summary>
    ''' The first call creates m_frmFindObj with this child's FormStyle and shows it on the child's
    ''' grid; later calls reuse that one instance, rebinding grid, header and replace mode and
    ''' making it visible again, so the FormStyle given at creation is never updated.
    ''' </summary>
    Public Sub CreateFindForm(ByVal objFrmDataChild As FrmDataChild, ByVal bReplace As Boolean)
        If objFrmDataChild Is Nothing Then Exit Sub
        If m_frmFindObj Is Nothing Then
            m_frmFindObj = New frmFind(Me, objFrmDataChild.FormStyle)
            m_frmFindObj.Show( _
                    objFrmDataChild.cfgTableData, bReplace)
        Else
            m_frmFindObj.SetGrid( _
                   objFrmDataChild.cfgTableData, _
                    objFrmDataChild.HeadName, bReplace)
            m_frmFindObj.Activate()
            If Not m_frmFindObj.Visible Then
                m_frmFindObj.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same create-once, rebind-afterwards logic as the FrmDataChild overload, taking the grid and
    ''' header from a FrmWidthChild.
    ''' </summary>
    Public Sub CreateFindForm(ByVal objFrmDataChild As FrmWidthChild, ByVal bReplace As Boolean)
        If objFrmDataChild Is Nothing Then Exit Sub
        If m_frmFindObj Is Nothing Then
            m_frmFindObj = New frmFind(Me, objFrmDataChild.FormStyle)
            m_frmFindObj.Show( _
                    objFrmDataChild.cfgTableData, bReplace)
        Else
            m_frmFindObj.SetGrid( _
                   objFrmDataChild.cfgTableData, _
                    objFrmDataChild.HeadName, bReplace)
            m_frmFindObj.Activate()
            If Not m_frmFindObj.Visible Then
                m_frmFindObj.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same logic again for frmReceiptWidth children.
    ''' </summary>
    Public Sub CreateFindForm(ByVal objFrmDataChild As frmReceiptWidth, ByVal bReplace As Boolean)
        If objFrmDataChild Is Nothing Then Exit Sub
        If m_frmFindObj Is Nothing Then
            m_frmFindObj = New frmFind(Me, objFrmDataChild.FormStyle)
            m_frmFindObj.Show( _
                    objFrmDataChild.cfgTableData, bReplace)
        Else
            m_frmFindObj.SetGrid( _
                    objFrmDataChild.cfgTableData, _
                     objFrmDataChild.HeadName, bReplace)

            m_frmFindObj.Activate()
            If Not m_frmFindObj.Visible Then
                m_frmFindObj.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same logic again for FrmReceiptData children; all four overloads share the single
    ''' m_frmFindObj.
    ''' </summary>
    Public Sub CreateFindForm(ByVal objFrmReceiptData As FrmReceiptData, ByVal bReplace As Boolean)
        If objFrmReceiptData Is Nothing Then Exit Sub
        If m_frmFindObj Is Nothing Then
            m_frmFindObj = New frmFind(Me, objFrmReceiptData.FormStyle)
            m_frmFindObj.Show( _
                     objFrmReceiptData.cfgTableData, bReplace)
        Else
            m_frmFindObj.SetGrid( _
                    objFrmReceiptData.cfgTableData, _
                    objFrmReceiptData.HeadName, bReplace)
            m_frmFindObj.Activate()
            If Not m_frmFindObj.Visible Then
                m_frmFindObj.Visible = True
            End If
        End If
    End Sub

    '功能：关闭窗体事件处理
    Public Sub MdiChildFormClose(ByVal intFormStyle As Integer)
        ' Every branch is empty, so whatever style is passed the only effect is resetting
        ' m_intActiveLabel to 0.
        Select Case intFormStyle
            Case 1
            Case 2
            Case 4
            Case 8

        End Select
        m_intActiveLabel = 0
    End Sub

#Region "自动备份定时器"
    ''' <summary>
    ''' A zero or negative interval setting stops the timer on the first tick. Otherwise the
    ''' due-time backup runs first, then open children are saved, so the interval backup in
    ''' AutoBackUpPrj runs after pending edits in open windows have been saved.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If G_RegInfo.intSysBackupTimeinterval <= 0 Then
            timerStop()
            Exit Sub
        End If

        Console.WriteLine("start to BackupPrj!")

        '执行到点备份任务
        '发生在整点时刻
        ExectDueTimeBackUpRecord()

        SaveAllChildData()

        '执行指定时间间隔备份任务
        AutoBackUpPrj()
        Console.WriteLine("BackupPrj complete!")

    End Sub

    Public Sub TimerInitialize()
        If G_RegInfo.intSysBackupTimeinterval <= 0 Then Exit Sub
        ' The setting is in minutes and Interval is in milliseconds, e.g. 10 gives 10 * 60 * 1000
        ' = 600000; a non-positive setting returns without starting the timer.
        Timer1.Interval = G_RegInfo.intSysBackupTimeinterval * 60 * 1000
        Timer1.Start()
    End Sub

    Public Sub timerStop()
        Timer1.Stop()
    End Sub

#End Region


    '帮助菜单----------------------
    Private Sub cmdZCPGHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZCPGHelp.Click

    End Sub

    ''' <summary>
    ''' MdiChildren returns an array copy, so closing children inside the loop does not disturb the
    ''' iteration; setting msForm to Nothing only clears the loop variable.
    ''' </summary>
    Private Sub CloseAllForm()
        For Each msForm As FrmMdiChild In Me.MdiChildren
            msForm.Close()
            msForm = Nothing
        Next
    End Sub
    ''' <summary>
    ''' Keeps only children whose FormStyle equals iNo; the tree menu uses it to keep style 5 open
    ''' for the cost method and style 14 for the income method.
    ''' </summary>
    Private Sub CloseAllFormEX(ByVal iNo As Integer)
        For Each msForm As FrmMdiChild In Me.MdiChildren
            If msForm.FormStyle <> iNo Then
                msForm.Close()
                msForm = Nothing
            End If

        Next

    End Sub

    ''' <summary>
    ''' Expands the second root node, then colours each project-dependent item as enabled or
    ''' disabled; the default False disables them all. When m_Model_Type is 3, "清查调整汇总" stays
    ''' disabled whatever blnEnable is. Each listed node is also collapsed because no blnExpanded is
    ''' passed.
    ''' </summary>
    Private Sub InitTreeViewMenuState(Optional ByVal blnEnable As Boolean = False)
        Me.trvMenuBrowse.Nodes(1).Expand()
        SetTreeNodeEnabled(GetTreeNodeByText("保存"), blnEnable)
        SetTreeNodeEnabled(GetTreeNodeByText("全部保存"), blnEnable)
        SetTreeNodeEnabled(GetTreeNodeByText("项目备份"), blnEnable)
        SetTreeNodeEnabled(GetTreeNodeByText("项目恢复"), blnEnable)
        SetTreeNodeEnabled(GetTreeNodeByText("项目关闭"), blnEnable)
        SetTreeNodeEnabled(GetTreeNodeByText("评估方法"), blnEnable)
        SetTreeNodeEnabled(GetTreeNodeByText("数据导入/导出"), blnEnable)
        SetTreeNodeEnabled(GetTreeNodeByText("集团公司分析"), blnEnable)
        If (m_Model_Type = 3) Then
            SetTreeNodeEnabled(GetTreeNodeByText("清查调整汇总"), False)
        Else
            SetTreeNodeEnabled(GetTreeNodeByText("清查调整汇总"), blnEnable)
        End If

        SetTreeNodeEnabled(GetTreeNodeByText("打印"), blnEnable)
    End Sub

    ''' <summary>
    ''' Depth-first, pre-order search with an exact, case-sensitive text match; the first match wins
    ''' and Nothing is returned when the subtree has none.
    ''' </summary>
    Private Function SearchNodeRec(ByVal tnCollect As TreeNode, ByVal strTreeNodeText As String) As TreeNode
        If tnCollect.Text.Equals(strTreeNodeText) Then
            Return tnCollect
        Else
            Dim tn As TreeNode
            For Each tn In tnCollect.Nodes
                Dim tnFound As TreeNode = SearchNodeRec(tn, strTreeNodeText)
                If Not (tnFound Is Nothing) Then
                    Return tnFound
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Searches the roots in order, so when a label occurs more than once, e.g. "成本法" under several
    ''' parents, only the first occurrence in tree order is returned.
    ''' </summary>
    Private Function GetTreeNodeByText(ByVal strTreeNodeText As String) As TreeNode
        Dim tnRoot As TreeNode
        For Each tnRoot In Me.trvMenuBrowse.Nodes
            Dim tnFound As TreeNode = SearchNodeRec(tnRoot, strTreeNodeText)
            If Not (tnFound Is Nothing) Then
                Return tnFound
            End If
        Next
    End Function
    ''' <summary>
    ''' Colour is the only enabled flag the tree keeps; a Nothing node is ignored, so a label that
    ''' GetTreeNodeByText cannot find is silently skipped. A node is expanded only when both enabled
    ''' and blnExpanded are True, otherwise it is collapsed.
    ''' </summary>
    Public Sub SetTreeNodeEnabled(ByRef tnTreeNode As TreeNode, _
                                  ByVal blnEnabled As Boolean, _
                                  Optional ByVal blnExpanded As Boolean = False)
        If Not (tnTreeNode Is Nothing) Then
            tnTreeNode.ForeColor = CType(IIf(blnEnabled, TREEVIEW_MENUITEM_ENABLECOLOR, _
                                             TREEVIEW_MENUITEM_DISABLECOLOR), Color)
            If blnEnabled Then
                If blnExpanded Then
                    tnTreeNode.Expand()
                Else
                    tnTreeNode.Collapse()
                End If
            Else
                tnTreeNode.Collapse()
            End If

        End If
    End Sub
    Private Sub trvMenuBrowse_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvMenuBrowse.AfterSelect
        ' Colours are compared by ToArgb because Color equality also compares how the colour was
        ' named, not only its value; a disabled node skips all commands but still clears the
        ' status label below.
        If e.Node.ForeColor.ToArgb <> TREEVIEW_MENUITEM_DISABLECOLOR.ToArgb Then
            Me.Cursor = Cursors.WaitCursor
            ' Forces the tree to repaint before the selected command starts, which may take a long
            ' time.
            Me.trvMenuBrowse.Invalidate()
            Me.trvMenuBrowse.Update()
            Select Case e.Node.Text '选择的结点的文本
                Case "新建项目"
                    NewProject()
                Case "删除项目"
                    DelProject()
                Case "打开项目"
                    OpenProjectNew()
                Case "保存"
                    ' CheckCurrentSystemExecute(True) returning True cancels the command and
                    ' leaves the handler at once.
                    If CheckCurrentSystemExecute(True) Then Exit Sub

                    Dim ActiveChild As FrmMdiChild
                    ActiveChild = CType(Me.ActiveMdiChild, FrmMdiChild)
                    SaveOneChildData(ActiveChild, False)
                Case "全部保存"
                    SaveAllChildData()

                Case "数据备份"

                    Me.Cursor = Cursors.WaitCursor
                    Dim tmp As New frmManualBackUp(e.Node.Text)
                    tmp.ShowDialog()
                    Me.Cursor = Cursors.Default

                Case "数据恢复"

                    Me.Cursor = Cursors.WaitCursor
                    Dim tmp As New frmManualBackUp(e.Node.Text)
                    tmp.ShowDialog()
                    Me.Cursor = Cursors.Default

                Case "项目关闭"
                    If MsgBox(String.Format(MSGINF_ISCLOSEPRJ, G_ProjectFileName), _
                         MsgBoxStyle.YesNo + MsgBoxStyle.Question, _
                         "关闭项目") = MsgBoxResult.Yes Then
                        PromptUser_ClosePrj(False, False)
                    End If

                Case "成本法"
                    ' The same label sits under several parents, so Parent.Text picks the action:
                    ' "评估方法" opens style 1 after closing every child except style 5, while "空表打印"
                    ' and "项目打印" close all children and open style 2 with variety 1, differing
                    ' only in the blnFlag argument (True or False).
                    If e.Node.Parent.Text.Equals("评估方法") Then
                        CloseAllFormEX(5)
                        CreateChildForm(1, Nothing, 0, 0, 0, False, False, True)
                    End If
                    If e.Node.Parent.Text.Equals("空表打印") Then
                        If CheckCurrentSystemExecute(True) Then Exit Sub
                        CloseAllForm()
                        CreateChildForm(2, Nothing, 1, 0, 0, True, False, True)
                    End If
                    If e.Node.Parent.Text.Equals("项目打印") Then
                        If CheckCurrentSystemExecute(True) Then Exit Sub
                        CloseAllForm()
                        CreateChildForm(2, Nothing, 1, 0, 0, False, False, True)
                    End If

                Case "市价法"
                    ' Unlike the other two methods, market price closes all children before the
                    ' parent is even checked; style 2 report varieties are 1 for cost, 2 for
                    ' market and 3 for income.
                    CloseAllForm()
                    If e.Node.Parent.Text.Equals("评估方法") Then
                        CreateChildForm(7, Nothing, 0, 0, 0, False, False, True)
                    End If
                    If e.Node.Parent.Text.Equals("空表打印") Then
                        If CheckCurrentSystemExecute(True) Then Exit Sub
                        CreateChildForm(2, Nothing, 2, 0, 0, True, False, True)
                    End If
                    If e.Node.Parent.Text.Equals("项目打印") Then
                        If CheckCurrentSystemExecute(True) Then Exit Sub
                        CreateChildForm(2, Nothing, 2, 0, 0, False, False, True)
                    End If
                Case "收益法"
                    ' Opens style 13 after closing every child except style 14; the two print
                    ' parents skip the CheckCurrentSystemExecute test that the cost and market
                    ' branches make.
                    If e.Node.Parent.Text.Equals("评估方法") Then
                        CloseAllFormEX(14)
                        CreateChildForm(13, Nothing, 0, 0, 0, False, False, True)
                    End If
                    If e.Node.Parent.Text.Equals("空表打印") Then
                        CloseAllForm()
                        CreateChildForm(2, Nothing, 3, 0, 0, True, False, True)
                    End If

                    If e.Node.Parent.Text.Equals("项目打印") Then
                        CloseAllForm()
                        CreateChildForm(2, Nothing, 3, 0, 0, False, False, True)
                    End If

                    '成本法数据导人菜单
                Case "申报表导入"
                    PreDataIn()
                Case "申报表导出"
                    SetPrepare()
                Case "成本法导入"
                    ImportCosData(0)
                Case "收益法导入"
                    ImportCosData(1)
                Case "成本法导出"
                    ExportCosData(0)
                Case "收益法导出"
                    ExportCosData(1)
                    '财务数据导人菜单
                Case "财务数据导入"
                    FinanceDataIn()
                Case "项目合并"
                    UnitePrj()
                Case "集团公司分析"
                    If CheckCurrentSystemExecute(True) Then Exit Sub
                    CreateChildForm(20, Nothing, 0, 0, 0, False, False, True)
                    Me.Refresh() '为了不影响界面

                Case "清查调整汇总"
                    If CheckCurrentSystemExecute(True) Then Exit Sub
                    CheckAdjustCollect()

                Case "打印机设置"
                    ' mnuPrintDialog_Click must accept Nothing for both sender and e.
                    mnuPrintDialog_Click(Nothing, Nothing)
            End Select
            Me.Cursor = Cursors.Default
        End If
        ' Runs after every selection, including ones on disabled nodes.
        lblStatus2.Text = ""
        lblStatus2.Refresh()
        lblStatus2.ResetText()
    End Sub

    Private Sub trvMenuBrowse_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvMenuBrowse.LostFocus
        ' Clearing the selection lets a later click on the same node raise AfterSelect again,
        ' since TreeView raises it only when the selection changes.
        If Not (Me.trvMenuBrowse.SelectedNode Is Nothing) Then
            Me.trvMenuBrowse.SelectedNode = Nothing
        End If
    End Sub

    Private Sub trvMenuBrowse_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvMenuBrowse.BeforeExpand
        ' Disabled nodes cannot be expanded, so their child commands stay hidden.
        If e.Node.ForeColor.ToArgb = TREEVIEW_MENUITEM_DISABLECOLOR.ToArgb Then
            e.Cancel = True
        End If
    End Sub

    Private Sub cmdClosePrj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClosePrj.Click
        If MsgBox(String.Format(MSGINF_ISCLOSEPRJ, G_ProjectFileName), _
                         MsgBoxStyle.YesNo + MsgBoxStyle.Question, _
                         "关闭项目") = MsgBoxResult.Yes Then
            PromptUser_ClosePrj(False, False)
        End If
    End Sub
    Private Sub cmdInfoPrj_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInfoPrj.Click
        ' After OK, cTableName collects the tables with pending changes, e.g. only the project
        ' table changed gives {"INF_ProjectInf"} and both give {"INF_AssetFirmInf",
        ' "INF_ProjectInf"}. A SavePrj result of 0 accepts both tables' changes; any other result
        ' rolls the dialog edits back. A cancelled dialog leaves both tables untouched.
        Dim objFrmPrjInfo As New frmPrjInfo(G_DataSet)
        Dim cTableName() As String = New String() {}

        If objFrmPrjInfo.ShowDialog = DialogResult.OK Then
            If Not (G_DataSet.Tables("INF_AssetFirmInf").GetChanges Is Nothing) Then
                ReDim cTableName(0)
                cTableName(0) = "INF_AssetFirmInf"
            End If

            If Not (G_DataSet.Tables("INF_ProjectInf").GetChanges Is Nothing) Then
                If cTableName.Length = 0 Then
                    ReDim cTableName(0)
                    cTableName(0) = "INF_ProjectInf"
                Else
                    ReDim Preserve cTableName(1)
                    cTableName(1) = "INF_ProjectInf"
                End If
            End If

            If cTableName.Length > 0 Then
                If SavePrj(G_ProjectFileName, G_DataSet, cTableName) = 0 Then
                    G_DataSet.Tables("INF_ProjectInf").AcceptChanges()
                    G_DataSet.Tables("INF_AssetFirmInf").AcceptChanges()
                Else
                    G_DataSet.Tables("INF_ProjectInf").RejectChanges()
                    G_DataSet.Tables("INF_AssetFirmInf").RejectChanges()
                End If
            End If
        End If
    End Sub
    Private Sub cmdRstAutoBkData_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRstAutoBkData.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frmTmp As New FrmRenewAutoBackPrj()
        frmTmp.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub cmdPrjBackUp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrjBackUp.Click, cmdPrjRestore.Click
        Dim strTmp As String

        ' One handler serves both commands: link index 5 means backup and 6 means restore, passing
        ' the same titles that the tree menu passes to frmManualBackUp.
        If e.CallerLink.Index = 5 Then
            strTmp = "数据备份"
        ElseIf e.CallerLink.Index = 6 Then
            strTmp = "数据恢复"
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim tmp As New frmManualBackUp(strTmp)
        tmp.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub mnuRecFileList_Click(ByVal sender As System.Object, _
                                     ByVal e As C1.Win.C1Command.ClickEventArgs) _
                                     Handles cmdRecFirstFile.Click, _
                                            cmdRecSecondFile.Click, _
                                            cmdRecThirdFile.Click, _
                                            cmdRecFourthFile.Click

        ' Recent-file captions carry a two-character prefix that Mid drops, e.g. "1 a.prj" becomes
        ' "a.prj".
        Dim strFileName As String = Trim(Mid(e.CallerLink.Text, 3))

        ' An exact, case-sensitive match with the open project stops here; a path differing only
        ' in case is reopened.
        If strFileName.Equals(G_ProjectFileName) Then
            MsgBox("该项目文件已经打开！", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, MSGTITLE_ZCPG)
            Exit Sub
        End If
        If File.Exists(strFileName) Then
            Dim blnCancel As Boolean = False

            ' The current project goes through the close prompt first; when blnCancel comes back
            ' True the switch is abandoned and the current project stays open.
            PromptUser_ClosePrj(blnCancel, False)
            If blnCancel Then Exit Sub
            Me.Invalidate()
            Me.Update()
            MenuOpenClick_Sub(strFileName, "", "")

            ' A blank G_ProjectFileName after MenuOpenClick_Sub means the open did not succeed;
            ' otherwise the data label is made active, the style 1 data window is opened and the
            ' buttons are enabled.
            If G_ProjectFileName = "" Then Exit Sub
            Call Me.SetActiveLabel(1)
            Me.CreateChildForm(1, Nothing, 0, 0, 0, False, False, True)
            ulbData.SetAcTive(True)
            lblStatus2.ResetText()
            Call Button_Use(True)
        Else
            MsgBox(USW_FILE_NOT_EXISTED, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, MSGTITLE_ZCPG)
        End If
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub
End Class
