' Provides a modeless find-and-replace dialog over a C1FlexGrid inside an MDI child window. The
' caller builds it with the main form and a mode, then hands it a grid through Show or SetGrid,
' while the checkbox and combo handlers keep the search options in fields that FindText reads.
' FindText walks the grid from the current cell, wrapping at the edges, and selects the next
' match. ReplaceOneCell edits the selected cell and records an undo entry in m_CellUndo, which
' AddUndo passes to the owning form after each replace click. Closing only hides the form, so the
' same instance and its settings are reused.
Imports WELSALIA.basCommon
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel

Public Class frmFind

    ''' <summary>
    ''' Return code from FindText when a replace-all sweep has wrapped back to its recorded start
    ''' cell and that cell matches; 0 means a match was selected and 1 means none was found.
    ''' </summary>
    Private Const RET_FAILED_USERWARNING As Integer = 2
    ''' <summary>
    ''' FindText refuses to start when the grid's current column is below this value, and Load and
    ''' FormTextChange push the column up to it.
    ''' </summary>
    Private Const FIND_START_COL As Integer = 2
    Private Const FIND_TEXT As String = "替换(&R)..."
    Private Const REPLACE_TEXT As String = "替换(&R)"
    Private Const REPLACEALL_TEXT As String = "全部替换(&A)"
    Private Const CMB_FIND_ROW As String = "按行"
    Private Const CMB_FIND_COL As String = "按列"
    Private Const CMB_DIRECT_UP As String = "向上"
    Private Const CMB_DIRECT_DOWN As String = "向下"
    Private Const SEARCH_CAPTION As String = "查找-"
    Private Const REPLACE_CAPTION As String = "替换-"
    Private Const ALL_CAPTION As String = "全部"
    Private Const DIRECT_UP As Integer = 1
    Private Const DIRECT_DOWN As Integer = 0
    Private Const FIND_ROW As Integer = 0
    Private Const FIND_COL As Integer = 1
    Private Const NOT_FIND As String = "没有找到需要查找的字符串。"
    Private Const REPALCEALL_END As String = "全部替换完毕。"

    Private m_MainForm As frmMain 'MDI主窗体窗体句柄
    Private m_strTableName As String '当前查询的数据集表头名称
    Private m_bReplace As Boolean '是否含有替换功能
    Private m_FlexGird As C1FlexGrid '当前操作的FlexGird
    Private m_iFindKind As Integer '查找方式（按行查找，按列查找）
    Private m_iDirect As Integer '查找方向（向上查找，向下查找）
    Private m_bCellCompare As Boolean '是否全单元格匹配
    Private m_bOnlyCol As Boolean '是否仅当前列调整
    Private m_CellUndo As Collection '单个单元格undo记录集合
    ''' <summary>
    ''' Start cell recorded by replace-all so FindText can stop after one full lap; reset to 0
    ''' whenever FindText reaches it or refuses to start.
    ''' </summary>
    Private m_iStartRow As Integer '开始匹配的单元格行
    Private m_iStartCol As Integer '开始匹配的单元格列
    ''' <summary>
    ''' Decides which owning form type AddUndo casts to; it stays 0 when no MDI child was active at
    ''' construction.
    ''' </summary>
    Private m_intEvaluateMode As Integer

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.StartPosition = FormStartPosition.CenterParent
        frmFind_ShowReplace()
        cmbFindKind.Items.Add(CMB_FIND_ROW)
        cmbFindKind.Items.Add(CMB_FIND_COL)
        cmbDirect.Items.Add(CMB_DIRECT_DOWN)
        cmbDirect.Items.Add(CMB_DIRECT_UP)
        m_iFindKind = FIND_ROW
        m_iDirect = DIRECT_DOWN
        m_bCellCompare = False
        m_bOnlyCol = True
        cmbFindKind.SelectedIndex = m_iFindKind
        cmbDirect.SelectedIndex = m_iDirect
        chkControl2.Checked = m_bCellCompare
        chkOnlyCol.Checked = m_bOnlyCol
        ' Moves the grid to a searchable column so the first FindText call does not return 1
        ' straight away.
        If m_FlexGird.Col < FIND_START_COL Then
            m_FlexGird.Col = FIND_START_COL
        End If
        ' This enablement runs before txtFind is filled; the assignment below raises TextChanged,
        ' which re-evaluates the buttons against the copied cell text.
        If Trim(txtFind.Text) = "" Then
            cmdFindNext.Enabled = False
            cmdReplace.Enabled = False
            cmdReplaceAll.Enabled = False
        Else
            cmdFindNext.Enabled = True
            cmdReplace.Enabled = True
            cmdReplaceAll.Enabled = True
        End If
        txtFind.Text = RTrim(CString(m_FlexGird(m_FlexGird.Row, m_FlexGird.Col), ""))
    End Sub

    Private Sub frmFind_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Hiding and cancelling the close keeps the instance alive, so Show can bring it back with
        ' the same options; Find Next sets HighLight to Always, and this restores the grid's
        ' normal highlight.
        Me.Hide()
        If Not m_FlexGird Is Nothing Then
            m_FlexGird.HighLight = HighLightEnum.WithFocus
        End If
        m_MainForm.Activate()
        e.Cancel = True
    End Sub

    Private Sub frmFind_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible = True Then
            ' Each time the dialog reappears it is seeded with the right-trimmed text of the
            ' grid's current cell.
            txtFind.Text = RTrim(CString(m_FlexGird(m_FlexGird.Row, m_FlexGird.Col), ""))
        End If
    End Sub

    Private Sub frmFind_ShowReplace()
        If m_bReplace Then
            cmdReplace.Text = REPLACE_TEXT
            cmdReplaceAll.Text = REPLACEALL_TEXT
            cmdReplaceAll.Visible = True
            txtReplace.Visible = True
            labReplace.Visible = True
        Else
            ' In find-only mode the Replace button becomes a switch; cmdReplace_Click turns on
            ' replace mode instead of replacing.
            cmdReplace.Text = FIND_TEXT
            cmdReplaceAll.Visible = False
            txtReplace.Visible = False
            labReplace.Visible = False
        End If
    End Sub

    Public Sub New(ByVal form As frmMain, ByVal intEvaluateMode As Integer)
        MyBase.New
        '该调用是 Windows Form 设计器所必需的
        InitializeComponent()
        m_MainForm = form
        ' The active child is cast to FrmMdiChild for its HeadName; the evaluate mode is stored
        ' only on this branch.
        If Not m_MainForm.ActiveMdiChild Is Nothing Then
            m_strTableName = CType(m_MainForm.ActiveMdiChild, FrmMdiChild).HeadName
            m_intEvaluateMode = intEvaluateMode
        End If
    End Sub

    Public Shadows Sub Show(ByRef value As C1.Win.C1FlexGrid.C1FlexGrid, ByVal bReplace As Boolean)
        '显示查找框
        If Not value Is Nothing Then
            m_FlexGird = value
            m_bReplace = bReplace
            MyBase.Show()
            Me.TopLevel = True
            Me.Owner = m_MainForm
            ' Lets pending window messages, such as the first paint of the dialog, be processed
            ' before returning to the caller.
            Application.DoEvents()
        End If
    End Sub

    Private Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplace.Click
        '执行一次查找和替换
        If m_FlexGird Is Nothing Then Exit Sub
        ' Replacing text with itself would change nothing, so the click is ignored.
        If RTrim(txtFind.Text) = RTrim(txtReplace.Text) Then Exit Sub
        ' Each click starts a fresh undo collection, so one click becomes one undo step.
        m_CellUndo = New Collection

        If m_bReplace = False Then
            m_bReplace = True
            frmFind_ShowReplace()
        Else
            ' Replaces in the current cell first; if that cell holds no match the message is shown
            ' and the selection does not move, otherwise FindText advances to the next match.
            If ReplaceOneCell(RTrim(txtFind.Text)) = 1 Then
                MsgBox(NOT_FIND, , Me.Text)
            Else
                FindText(RTrim(txtFind.Text))
            End If
        End If
        AddUndo()
    End Sub

    Private Sub cmbFindKind_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFindKind.SelectedIndexChanged
        m_iFindKind = cmbFindKind.SelectedIndex
    End Sub

    Private Sub chkControl2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkControl2.CheckedChanged
        m_bCellCompare = chkControl2.Checked
    End Sub

    Private Sub cmdReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplaceAll.Click
        Dim intReturn As Integer
        '全部替换
        If m_FlexGird Is Nothing Then Exit Sub
        If RTrim(txtFind.Text) = RTrim(txtReplace.Text) Then Exit Sub
        m_CellUndo = New Collection

        ' Records the start cell so FindText returns 2 when the sweep laps back to it, which stops
        ' the loop below.
        m_iStartRow = m_FlexGird.Row
        m_iStartCol = m_FlexGird.Col
        intReturn = FindText(RTrim(txtFind.Text))
        If intReturn = 1 Then
            MsgBox(NOT_FIND, , Me.Text)
        End If
        ' Each pass replaces in the selected cell and then finds the next match. The loop ends
        ' when FindText returns 1, or on the pass after it returned 2, once the start cell itself
        ' has been replaced.
        Do While intReturn <> 1
            ReplaceOneCell(RTrim(txtFind.Text))
            If intReturn = RET_FAILED_USERWARNING Then
                MsgBox(REPALCEALL_END, , Me.Text)
                Exit Do
            End If
            intReturn = FindText(RTrim(txtFind.Text))
            If intReturn = 1 Then
                MsgBox(REPALCEALL_END, , Me.Text)
            End If
        Loop
        AddUndo()
    End Sub

    Private Sub cmbDirect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDirect.SelectedIndexChanged
        m_iDirect = cmbDirect.SelectedIndex
    End Sub

    Private Sub chkOnlyCol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOnlyCol.CheckedChanged
        m_bOnlyCol = chkOnlyCol.Checked
        ' Search order matters only when every column is searched, so the combo is enabled only
        ' then.
        cmbFindKind.Enabled = Not m_bOnlyCol
        FormTextChange()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindNext.Click
        If m_FlexGird Is Nothing Then Exit Sub
        ' Keeps the selected match visible while focus stays in this dialog.
        m_FlexGird.HighLight = HighLightEnum.Always
        If FindText(RTrim(txtFind.Text)) = 1 Then
            MsgBox(NOT_FIND, , Me.Text)
        End If
    End Sub

    Private Function FindText(ByVal strFindStr As String) As Integer
        '查找一个字符串
        Dim bNotFind As Boolean = False
        Dim iReturn As Integer = 1
        Dim iStepFlag As Integer
        Dim iStep As Integer
        Dim iCol As Integer
        Dim iRow As Integer

        ' Direction DOWN adds 1 to the row or column and UP subtracts 1, in every walking mode
        ' below.
        If m_iDirect = DIRECT_DOWN Then '向下查找时，步长为+1
            iStep = 1
        Else
            iStep = -1 '向上查找时，步长为-1
        End If

        bNotFind = False
        iRow = m_FlexGird.Row
        iCol = m_FlexGird.Col
        ' A current column below FIND_START_COL ends the search with 1 and clears any replace-all
        ' start cell.
        If iCol < FIND_START_COL Then
            m_iStartCol = 0
            m_iStartRow = 0
            FindText = iReturn
            Exit Function
        End If

        Do While bNotFind = False
            ' Single-column mode walks rows 1 through the last row of the current column and
            ' wraps. For example, with 10 rows going down, row 9 goes to 1, and going up, row 1
            ' goes to 9.
            If m_bOnlyCol Then
                iRow = iRow + iStep
                If iRow = 0 Then
                    iRow = m_FlexGird.Rows.Count - 1
                ElseIf iRow > m_FlexGird.Rows.Count - 1 Then
                    iRow = 1
                End If
            Else
                ' Row order steps across the columns and moves to the next row on wrapping. With 5
                ' columns going down, (3,4) becomes (4,1); going up, (3,1) becomes (2,4). Row 0 is
                ' never visited.
                If m_iFindKind = FIND_ROW Then '按行查找
                    iCol = iCol + iStep
                    If iCol = 0 Then
                        iCol = m_FlexGird.Cols.Count - 1
                        iRow = iRow + iStep
                        If iRow = 0 Then
                            iRow = m_FlexGird.Rows.Count - 1
                        End If
                    ElseIf iCol > m_FlexGird.Cols.Count - 1 Then
                        iCol = 1
                        iRow = iRow + iStep
                        If iRow > m_FlexGird.Rows.Count - 1 Then
                            iRow = 1
                        End If
                    End If
                ElseIf m_iFindKind = FIND_COL Then '按列查找
                    ' Column order steps down the rows and moves to the next column on wrapping;
                    ' with 10 rows going down, (9,2) becomes (1,3).
                    iRow = iRow + iStep
                    If iRow = 0 Then
                        iRow = m_FlexGird.Rows.Count - 1
                        iCol = iCol + iStep
                        If iCol = 0 Then
                            iCol = m_FlexGird.Cols.Count - 1
                        End If
                    ElseIf iRow > m_FlexGird.Rows.Count - 1 Then
                        iRow = 1
                        iCol = iCol + iStep
                        If iCol > m_FlexGird.Cols.Count - 1 Then
                            iCol = 1
                        End If
                    End If
                End If
            End If

            ' Only columns whose Width is greater than zero are compared; whole-cell mode needs
            ' exact equality after right-trimming, and otherwise a substring is enough.
            If m_FlexGird.Cols(iCol).Width > 0 Then
                Dim strInWindow As String = RTrim(CString(m_FlexGird(iRow, iCol), "")) '在窗体内的标示
                If m_bCellCompare Then
                    If StrComp(strInWindow, strFindStr) = 0 Then
                        bNotFind = True
                    End If
                Else
                    If InStr(strInWindow, strFindStr) > 0 Then
                        bNotFind = True
                    End If
                End If
            End If

            '回到开始匹配的单元格，结束查找
            If iCol = m_iStartCol And iRow = m_iStartRow Then
                ' Reached only while a replace-all start cell is set, because outside replace-all
                ' the start is (0,0) and the walk never reaches column 0; a match here is selected
                ' and reported as 2.
                If bNotFind = True Then
                    m_FlexGird.Row = iRow
                    m_FlexGird.Col = iCol
                    iReturn = RET_FAILED_USERWARNING
                End If
                m_iStartCol = 0
                m_iStartRow = 0
                FindText = iReturn
                Exit Function
            End If

            '循环一周，没有找到，返回“没有找到需要查找的字符串”
            If (iCol = m_FlexGird.Col) And (iRow = m_FlexGird.Row) Then
                Exit Do
            End If

        Loop

        '修改第一个匹配到的单元格为选中状态
        If bNotFind = True Then
            m_FlexGird.Row = iRow
            m_FlexGird.Col = iCol
            iReturn = 0
        End If
        FindText = iReturn
        Exit Function

    End Function

    Private Function ReplaceOneCell(ByVal strFindStr As String) As Integer
        Dim iPos As Integer
        Dim iReturn As Integer = 1
        ' The right-trimmed cell text and the selection are captured first as the undo "before"
        ' state.
        Dim strText As String = RTrim(CString(m_FlexGird(m_FlexGird.Row, m_FlexGird.Col), ""))
        Dim udCell As basStructDefine.StructUndoCell
        udCell.intRow = m_FlexGird.Row
        udCell.intCol = m_FlexGird.Col
        udCell.intRowSel = m_FlexGird.RowSel
        udCell.intColSel = m_FlexGird.ColSel
        udCell.strTextBef = strText
        udCell.intIndex = 1

        If m_bCellCompare Then
            ' Whole-cell mode writes the cell only when its trimmed text equals the find string
            ' exactly.
            If StrComp(strText, strFindStr) = 0 Then
                m_FlexGird(m_FlexGird.Row, m_FlexGird.Col) = RTrim(txtReplace.Text)
                udCell.strTextAft = RTrim(txtReplace.Text)
                iReturn = 0
            End If
        Else
            '替换在单元格内第一个匹配处
            iPos = InStr(strText, strFindStr)
            Do While iPos > 0
                strText = Mid(strText, 1, iPos - 1) & RTrim(txtReplace.Text) & Mid(strText, iPos + Len(strFindStr))
                '如果还有匹配项，在iPos后继续查找
                iPos = InStr(iPos + Len(RTrim(txtReplace.Text)), strText, strFindStr)
                iReturn = 0
            Loop
            ' In substring mode the cell is written back only when something matched. Undo is
            ' recorded only when iReturn is 0.
            If iReturn = 0 Then
                m_FlexGird(m_FlexGird.Row, m_FlexGird.Col) = strText
            End If
            udCell.strTextAft = strText
        End If
        If iReturn = 0 Then
            ' Cells with no match add nothing, so an empty collection later makes AddUndo skip the
            ' owning form.
            m_CellUndo.Add(udCell)
        End If
        ReplaceOneCell = iReturn
    End Function

    Public Sub FormTextChange()
        Dim intCol As Integer
        '修改窗体标题
        If m_FlexGird Is Nothing Then
            If m_bReplace Then
                Me.Text = REPLACE_CAPTION
            Else
                Me.Text = SEARCH_CAPTION
            End If
            Exit Sub
        End If
        ' Column 0 or 1 falls back to column 2, so the caption uses the heading text from row 0 of
        ' a searchable column.
        intCol = CType(IIf(m_FlexGird.Col > 1, m_FlexGird.Col, 2), Integer)

        ' The caption shows the column heading only when the search is limited to one column.
        If m_bOnlyCol Then
            If m_bReplace Then
                Me.Text = REPLACE_CAPTION & m_strTableName & "-" & RTrim(m_FlexGird(0, intCol))
            Else
                Me.Text = SEARCH_CAPTION & m_strTableName & "-" & RTrim(m_FlexGird(0, intCol))
            End If
        Else
            If m_bReplace Then
                Me.Text = REPLACE_CAPTION & m_strTableName
            Else
                Me.Text = SEARCH_CAPTION & m_strTableName
            End If
        End If
    End Sub

    Public Sub SetGrid(ByVal objFlexGird As C1FlexGrid, ByVal strTableName As String, ByVal bReplace As Boolean)
        m_FlexGird = objFlexGird
        m_bReplace = bReplace
        m_strTableName = strTableName
        frmFind_ShowReplace()
        FormTextChange()
    End Sub

    ''' <summary>
    ''' Unlike the other overload, this one keeps the current replace mode and only rebinds the grid
    ''' and table name.
    ''' </summary>
    Public Sub SetGrid(ByVal objFlexGird As C1FlexGrid, ByVal strTableName As String)
        m_FlexGird = objFlexGird
        frmFind_ShowReplace()
        m_strTableName = strTableName
        FormTextChange()
    End Sub

    ''' <summary>
    ''' The undo list goes to the grid's Parent.Parent. Its form type follows m_intEvaluateMode,
    ''' the FormStyle of the window that opened the dialog. For any other mode nothing is recorded.
    ''' </summary>
    Private Sub AddUndo()
        Select Case m_intEvaluateMode
            Case FORM_TABLE_DATA
                Dim frmTemp As FrmDataChild
                ' The grid is expected to sit two container levels inside the owning form; the
                ' undo list goes there only when at least one cell changed.
                frmTemp = m_FlexGird.Parent.Parent
                If m_CellUndo.Count > 0 Then
                    frmTemp.AddUndo(m_CellUndo)
                End If
            Case FORM_RECEIPT_DATA
                Dim frmTemp As FrmReceiptData
                frmTemp = m_FlexGird.Parent.Parent
                If m_CellUndo.Count > 0 Then
                    frmTemp.AddUndo(m_CellUndo)
                End If
        End Select
    End Sub

    Private Sub txtFind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged
        '输入框为空时替换按钮无效
        If Trim(txtFind.Text) = "" Then
            cmdFindNext.Enabled = False
            cmdReplace.Enabled = False
            cmdReplaceAll.Enabled = False
        Else
            cmdFindNext.Enabled = True
            cmdReplace.Enabled = True
            cmdReplaceAll.Enabled = True
        End If
    End Sub
End Class
