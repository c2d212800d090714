' Shows a list of tables, or of receipt records, in the data control UserCtrlDatacbf next to a
' quick-access panel, and opens the chosen entries as child forms of the MDI parent.
' m_intFormStyle is either FORM_DATA or FORM_RECEIPT, and the second constructor sets it. It
' decides which G_DataSet table Load displays and which child form type TreeNodeSelect and
' OpenSelTables create. Load registers the toolbar buttons, and their clicks come back through
' Button_Click. Resize, Load and visibility changes all route through SizeChange, which positions
' the two controls below PanelTool.
Option Strict Off
Option Explicit On
Imports WELSALIA.basGlobalVar

Partial Public Class frmData
    Inherits WELSALIA.FrmMdiChild

    ''' <summary>
    ''' These codes are the integers the quick panel passes to UserCtlshotData_Button_Click, which
    ''' branches on them there.
    ''' </summary>
    Private Const QUICK_SBBZB As Integer = &H1
    Private Const QUICK_SBBDR As Integer = &H2
    Private Const QUICK_DATAOUT As Integer = &H3
    Private Const QUICK_DATAIN As Integer = &H4
    Private Const QUICK_SJF As Integer = &H5

    Private Const QUICK_PRJ_MERGE As Integer = &H6
    Private Const QUICK_GROUP As Integer = &H7
    Private Const QUICK_ADJUST As Integer = &H8

    Private Const QUICK_STR_SBBZB As String = "申报表导出"
    Private Const QUICK_STR_SBBDR As String = "申报表导入"
    Private Const QUICK_STR_DATAOUT As String = "数据导出"
    Private Const QUICK_STR_DATAIN As String = "数据导入"
    Private Const QUICK_STR_SJF As String = "市价法"

    Private Const QUICK_STR_PRJ_MERGE As String = "项目合并"
    Private Const QUICK_STR_GROUP As String = "集团公司"
    Private Const QUICK_STR_ADJUST As String = "清查调整汇总"

    ''' <summary>
    ''' SizeChange leaves UNIT_MAGIN pixels around and between the controls. It uses
    ''' DEFAULT_SHOT_WIDTH as the quick panel's width only while the data control is also visible.
    ''' </summary>
    Public UNIT_MAGIN As Integer = 10
    Public DEFAULT_SHOT_WIDTH As Integer = 220

    Private Const SELECT_ALL_BUTTON As String = "全选"
    Private Const SELECT_CANCEL_BUTTON As String = "取消选择"
    Private Const OPEN_SELECT_TABLES_BUTTON As String = "打开所选表"

    ''' <summary>
    ''' AddMenuBtn registers these IDs in Load, and they return through Button_Click, where
    ''' frmData_Button_Click selects its case by them, so each value must stay distinct.
    ''' </summary>
    Private Const SELECT_ALL_TABLE As Integer = 1
    Private Const SELECT_CANCEL As Integer = 2
    Private Const OPEN_SELECT_TABLES As Integer = 3

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The style chosen here is read by Load, TreeNodeSelect and OpenSelTables; the parameterless
    ''' constructor does not set m_intFormStyle.
    ''' </summary>
    Public Sub New(ByVal style As Integer)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        Me.m_intFormStyle = style

    End Sub

    Private Sub frmData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Dock = DockStyle.Fill
        Call SizeChange()

        ' If G_DataSet is Nothing, or the style matches neither case, the list stays empty, but
        ' the three buttons are still added below.
        If Not G_DataSet Is Nothing Then
            If m_intFormStyle = FORM_DATA Then
                UserCtrlDatacbf.ShowTableView(G_DataSet.Tables("TableInf"), True)
            ElseIf m_intFormStyle = FORM_RECEIPT Then
                UserCtrlDatacbf.LblHeadName.Text = "收益法"
                UserCtrlDatacbf.ShowReceiptTBView(G_DataSet.Tables("Receipts_Inf"))
            End If
        End If

        '注意添加顺序，要按逆序
        AddMenuBtn(OPEN_SELECT_TABLES_BUTTON, False, OPEN_SELECT_TABLES)
        AddMenuBtn(SELECT_ALL_BUTTON, False, SELECT_ALL_TABLE)
        AddMenuBtn(SELECT_CANCEL_BUTTON, False, SELECT_CANCEL)

    End Sub

    ''' <summary>
    ''' Example: for a form 1000 wide and 600 high, with PanelTool at top 0 and 40 high and both
    ''' controls visible, the quick panel gets left 10, top 50, width 220 and height
    ''' 600-40-0-20=540. The data control then gets left 10+220+10=240 and width 1000-240-10=750.
    ''' </summary>
    Public Sub SizeChange()
        If UserCtlshotData.Visible Then
            UserCtlshotData.Left = UNIT_MAGIN
            UserCtlshotData.Top = PanelTool.Height + PanelTool.Top + UNIT_MAGIN
            If UserCtrlDatacbf.Visible = False Then
                UserCtlshotData.Width = Me.Width - UNIT_MAGIN * 2
            Else
                UserCtlshotData.Width = DEFAULT_SHOT_WIDTH
            End If
            UserCtlshotData.Height = Me.Height - PanelTool.Height - PanelTool.Top - 2 * UNIT_MAGIN
            ' The command's check mark is kept in step with each control's visibility on every
            ' layout pass.
            cmdShowshot.Checked = True
        Else

            cmdShowshot.Checked = False
        End If

        ' When the quick panel is hidden, the data control takes the full width less the two
        ' margins instead of starting after the panel.
        If UserCtrlDatacbf.Visible Then
            UserCtrlDatacbf.Top = PanelTool.Height + PanelTool.Top + UNIT_MAGIN
            If UserCtlshotData.Visible Then
                UserCtrlDatacbf.Left = UserCtlshotData.Left + UserCtlshotData.Width + UNIT_MAGIN
                UserCtrlDatacbf.Width = Me.Width - UserCtrlDatacbf.Left - UNIT_MAGIN
            Else
                UserCtrlDatacbf.Left = UNIT_MAGIN
                UserCtrlDatacbf.Width = Me.Width - UNIT_MAGIN * 2
            End If
            UserCtrlDatacbf.Height = Me.Height - PanelTool.Height - PanelTool.Top - 2 * UNIT_MAGIN
            cmdShowCBF.Checked = True
        Else
            cmdShowCBF.Checked = False
        End If

        ' Repaints immediately so the new bounds show without waiting for the next message loop
        ' pass.
        UserCtrlDatacbf.Invalidate()
        Me.Invalidate()
        Me.Update()
    End Sub

    ''' <summary>
    ''' This runs on the data control's VisibleChanged, so toggling it through cmdShowCBF reflows
    ''' both controls.
    ''' </summary>
    Private Sub UserCtlshotData_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserCtrlDatacbf.VisibleChanged
        Call SizeChange()
    End Sub

    ''' <summary>
    ''' Only a right-button press on the form's own surface opens the context menu, at the clicked
    ''' point in form coordinates.
    ''' </summary>
    Private Sub frmData_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim intXPos, intYPos As Integer
        Dim pntPoint As Point

        intXPos = e.X
        intYPos = e.Y
        pntPoint.X = intXPos
        pntPoint.Y = intYPos

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Call C1ContextMenu.ShowContextMenu(Me, pntPoint)
        End If
    End Sub

    Private Sub cmdShowCBF_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowCBF.Click
        If UserCtrlDatacbf.Visible = True Then
            UserCtrlDatacbf.Hide()
        Else
            UserCtrlDatacbf.Show()
        End If
    End Sub

    Private Sub frmData_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Call SizeChange()
    End Sub

    ''' <summary>
    ''' The clicked entry is highlighted first. QUICK_SBBZB and QUICK_SBBDR clear the parent's
    ''' status label, and QUICK_GROUP opens a child form of type 20. Every code then clears
    ''' G_MainForm's status label again after the Select.
    ''' </summary>
    Private Sub UserCtlshotData_Button_Click(ByVal intClick As Integer) Handles UserCtlshotData.Button_Click
        Dim frmMainActiveForm As frmMain = Me.MdiParent

        UserCtlshotData.SetActiveLab(intClick)
        Select Case intClick
            Case QUICK_SBBZB
                frmMainActiveForm.lblStatus2.ResetText()
            Case QUICK_SBBDR
                frmMainActiveForm.lblStatus2.ResetText()
            Case QUICK_DATAOUT
            Case QUICK_DATAIN
            Case QUICK_SJF
            Case QUICK_PRJ_MERGE
            Case QUICK_GROUP
                frmMainActiveForm.CreateChildForm(20, Nothing, 0, 0, 0, False, False, True)
            Case QUICK_ADJUST
        End Select

        G_MainForm.lblStatus2.ResetText()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Each activation re-reads the table list so the form shows current data, and it forces a
    ''' minimized or maximized window back to normal state.
    ''' </summary>
    Private Sub frmData_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        UserCtrlDatacbf.TableDataRefresh()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Public Sub RefreshTableList()
        UserCtrlDatacbf.TableDataRefresh()
        Me.Invalidate()
        Me.Update()
    End Sub

    ''' <summary>
    ''' Choosing one node opens its tag as a table-data or receipt-data child form in the MDI
    ''' parent. The cursor is reset before this list form closes itself.
    ''' </summary>
    Private Sub UserCtrlDatacbf_TreeNodeSelect(ByVal Tag As Object) Handles UserCtrlDatacbf.TreeNodeSelect
        Me.Cursor = Cursors.WaitCursor
        Dim frmMainActiveForm As frmMain

        If m_intFormStyle = FORM_DATA Then
            frmMainActiveForm = Me.MdiParent
            frmMainActiveForm.CreateChildForm(FORM_TABLE_DATA, Tag, 0, 0, 0, False, False, True)
            Me.Cursor = Cursors.Default
            Me.Close()
        ElseIf m_intFormStyle = FORM_RECEIPT Then
            frmMainActiveForm = Me.MdiParent
            frmMainActiveForm.CreateChildForm(FORM_RECEIPT_DATA, Tag, 0, 0, 0, False, False, True)
            Me.Cursor = Cursors.Default
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Select-all and cancel write True or False into the G_RegInfo.intChkDagouflg check column for
    ''' every grid row from index 0 up.
    ''' </summary>
    Private Sub frmData_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        Dim i As Integer
        Dim blnNewMenu As Boolean

        Select Case intClick
            Case SELECT_ALL_TABLE '全选
                For i = 0 To UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                    UserCtrlDatacbf.c1FlexData.Cols(G_RegInfo.intChkDagouflg)(i) = True
                Next i

            Case SELECT_CANCEL '取消
                For i = 0 To UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                    UserCtrlDatacbf.c1FlexData.Cols(G_RegInfo.intChkDagouflg)(i) = False
                Next i

            Case OPEN_SELECT_TABLES '打开所选表
                Me.Cursor = Cursors.WaitCursor
                blnNewMenu = OpenSelTables()
                Me.Cursor = Cursors.Default
                ' The form closes only when OpenSelTables reports that at least one table was
                ' selected.
                If blnNewMenu = True Then
                    Me.Close()
                End If
        End Select
        Exit Sub
    End Sub

    ''' <summary>
    ''' Collects the column-1 value of each checked row as a tag and opens each one in grid order as
    ''' a child form of the current style. It returns True when anything was selected and False
    ''' otherwise.
    ''' </summary>
    Private Function OpenSelTables() As Boolean
        Dim i As Integer
        Dim arrNodes As ArrayList
        Dim intProc As Integer
        Dim frmActive As frmMain
        Dim objTag As Object

        OpenSelTables = True

        arrNodes = New ArrayList
        For i = 0 To UserCtrlDatacbf.c1FlexData.Rows.Count - 1
            If UserCtrlDatacbf.c1FlexData.Cols(G_RegInfo.intChkDagouflg)(i) = True Then
                arrNodes.Add(UserCtrlDatacbf.c1FlexData(i, 1))
            End If
        Next i

        If arrNodes.Count > 0 Then
            '正序打开选择表
            intProc = 1
            ' The progress raiser is set before the loop and reset to PGBRAISER_NONE after both
            ' branches.
            G_MainForm.m_ProgressBarRaiser = PGBRAISER_OPENCOSTABLE
            For Each objTag In arrNodes
                frmActive = Me.MdiParent
                If m_intFormStyle = FORM_DATA Then
                    frmActive.CreateChildForm(FORM_TABLE_DATA, objTag, 0, 0, 0, False, False, True)
                ElseIf m_intFormStyle = FORM_RECEIPT Then
                    frmActive.CreateChildForm(FORM_RECEIPT_DATA, objTag, 0, 0, 0, False, False, True)
                End If
                ' With three selected tables, AddWithProgress receives (3,1), (3,2) and (3,3) in
                ' turn.
                G_MainForm.AddWithProgress(arrNodes.Count, intProc, "")
                intProc = intProc + 1
            Next objTag
        Else
            ' The False result keeps the form open so the user can tick tables and try again.
            MsgBox("您没有选择任何表！", MsgBoxStyle.Information, Me.Text)
            OpenSelTables = False
        End If

        G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
        arrNodes.Clear()
        arrNodes = Nothing
    End Function

End Class
