' Runs a modal find-and-replace dialog over a C1FlexGrid supplied by the caller. The caller must
' open it through the ShowDialog overload, which stores the grid and the replace mode before Load
' reads them; Load then fills the option combos and prefills the search text from the selected
' cell. FindText walks the grid cell by cell from the current selection, wrapping at the edges,
' and moves the selection to a match, while ReplaceOneCell rewrites the selected cell. Replace-all
' alternates the two and uses a saved start cell to stop after one lap.
Option Explicit On 
Option Strict On
Imports System.Windows.Forms

Public Class frmFind
    Inherits System.Windows.Forms.Form

    Const RET_FAILED_USERWARNING As Integer = 1 '返回值表示失败，但不是系统错误
    Const RET_FAILED_SYSTEMERROR As Integer = 2 '返回值表示系统错误

    ''' <summary>
    ''' In find-only mode the replace button carries this caption, and its first click switches the
    ''' dialog into replace mode instead of replacing anything.
    ''' </summary>
    Const FIND_TEXT As String = "替换(&R)..."
    Const REPLACE_TEXT As String = "替换(&R)"
    Const REPLACEALL_TEXT As String = "全部替换(&A)"

    Const CMB_FIND_ROW As String = "按行"
    Const CMB_FIND_COL As String = "按列"
    Const CMB_DIRECT_UP As String = "向上"
    Const CMB_DIRECT_DOWN As String = "向下"

    ''' <summary>
    ''' These values equal the combo indices set up in Load, so SelectedIndex is copied straight
    ''' into m_iDirect and m_iFindKind.
    ''' </summary>
    Const DIRECT_UP As Integer = 1
    Const DIRECT_DOWN As Integer = 0

    Const FIND_ROW As Integer = 0
    Const FIND_COL As Integer = 1

    Const NOT_FIND As String = "没有找到需要查找的字符串。"
    Const REPALCEALL_END As String = "全部替换完毕。"
    Const NOT_INPUT As String = "请输入要查找的关键字"

    Dim m_bReplace As Boolean
    Dim m_FlexGird As C1.Win.C1FlexGrid.C1FlexGrid
    Dim m_iFindKind As Integer
    Dim m_iDirect As Integer
    Dim m_bCellCompare As Boolean

    ''' <summary>
    ''' These hold the cell where replace-all began. They are 0 when no replace-all is running; the
    ''' walk in FindText always wraps past row and column 0, so 0 never matches and plain searches
    ''' are unaffected.
    ''' </summary>
    Dim m_iStartRow As Integer
    Dim m_iStartCol As Integer

#Region "  Windows 窗体设计器支持的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

#End Region

    ''' <summary>
    ''' Load needs m_FlexGird already set, so the dialog must be opened through the ShowDialog
    ''' overload below.
    ''' </summary>
    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmFind_ShowReplace()
        cmbFindKind.Items.Add((CMB_FIND_ROW))
        cmbFindKind.Items.Add((CMB_FIND_COL))
        cmbDirect.Items.Add((CMB_DIRECT_DOWN))
        cmbDirect.Items.Add((CMB_DIRECT_UP))
        m_iFindKind = FIND_ROW
        m_iDirect = DIRECT_DOWN
        m_bCellCompare = False
        cmbFindKind.SelectedIndex = m_iFindKind
        cmbDirect.SelectedIndex = m_iDirect
        chkControl2.Checked = m_bCellCompare

        'FlexGrid
        m_FlexGird.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
        ' Column 1 is never used to prefill the search text; any other selected cell supplies its
        ' right-trimmed text.
        If m_FlexGird.Col = 1 Then
            txtFind.Text = ""
        Else
            txtFind.Text = RTrim(CString(m_FlexGird.Item(m_FlexGird.Row, m_FlexGird.Col), ""))
        End If
        If txtFind.Text = "" Then
            cmdFindNext.Enabled = False
            cmdReplace.Enabled = False
            cmdReplaceAll.Enabled = False
        End If

    End Sub
    Private Sub frmFind_ShowReplace()
        If m_bReplace = True Then
            cmdReplace.Text = REPLACE_TEXT
            cmdReplaceAll.Text = REPLACEALL_TEXT
            cmdReplaceAll.Visible = True
            txtReplace.Visible = True
            labReplace.Visible = True
        Else
            cmdReplace.Text = FIND_TEXT
            cmdReplaceAll.Visible = False
            txtReplace.Visible = False
            labReplace.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' A Nothing grid opens no dialog. Both fields are set before MyBase.ShowDialog because Load
    ''' reads them as soon as the form is shown.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByRef value As C1.Win.C1FlexGrid.C1FlexGrid, ByVal bReplace As Boolean)

        If Not value Is Nothing Then
            m_FlexGird = value
            m_bReplace = bReplace
            MyBase.ShowDialog()
            Application.DoEvents()
        End If

    End Sub

    Private Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplace.Click
        ' Replacing text with identical text would change nothing, so the click is ignored.
        If RTrim(txtFind.Text) = RTrim(txtReplace.Text) Then
            Exit Sub
        End If

        If m_bReplace = False Then
            m_bReplace = True
            frmFind_ShowReplace()
        Else
            ' ReplaceOneCell returns 1 when the selected cell held no match; otherwise the
            ' selection advances to the next match.
            If ReplaceOneCell(RTrim(txtFind.Text)) = 1 Then
                MsgBox(NOT_FIND, , Me.Text)
            Else
                FindText(RTrim(txtFind.Text))
            End If
        End If
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub cmbFindKind_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFindKind.SelectedIndexChanged
        m_iFindKind = cmbFindKind.SelectedIndex
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindNext.Click
        If FindText(RTrim(txtFind.Text)) = 1 Then
            MsgBox(NOT_FIND, , Me.Text)
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 and selects the match when one is found, and 1 when nothing matches. It also
    ''' returns 1 when the walk reaches the replace-all start cell, even after selecting that cell
    ''' because it matched.
    ''' </summary>
    Private Function FindText(ByVal strFindStr As String) As Integer
        Dim iRtn As Integer = 1
        Dim bFindSuss As Boolean
        Dim strText As String
        Dim iCol As Integer, iRow As Integer, iInc As Integer

        If DIRECT_DOWN = m_iDirect Then
            iInc = 1
        Else
            iInc = -1
        End If
        bFindSuss = False
        iRow = m_FlexGird.Row
        iCol = m_FlexGird.Col

        ' In row mode going down from row 2, col 3 of a grid with Cols.Count 4, the step gives col
        ' 4, which is past 3, so it wraps to col 1, row 3. Going up from row 2, col 1, it gives
        ' col 0, which wraps to col 3, row 1. Column mode does the same with rows and columns
        ' swapped.
        Do While Not bFindSuss
            If FIND_ROW = m_iFindKind Then
                iCol = iCol + iInc
                If iCol = 0 Then
                    iCol = m_FlexGird.Cols.Count - 1
                    iRow = iRow + iInc
                    If iRow = 0 Then
                        iRow = m_FlexGird.Rows.Count - 1
                    End If
                ElseIf iCol > m_FlexGird.Cols.Count - 1 Then
                    iCol = 1
                    iRow = iRow + iInc
                    If iRow > m_FlexGird.Rows.Count - 1 Then
                        iRow = 1
                    End If
                End If
            ElseIf FIND_COL = m_iFindKind Then
                iRow = iRow + iInc
                If iRow = 0 Then
                    iRow = m_FlexGird.Rows.Count - 1
                    iCol = iCol + iInc
                    If iCol = 0 Then
                        iCol = m_FlexGird.Cols.Count - 1
                    End If
                ElseIf iRow > m_FlexGird.Rows.Count - 1 Then
                    iRow = 1
                    iCol = iCol + iInc
                    If iCol > m_FlexGird.Cols.Count - 1 Then
                        iCol = 1
                    End If
                End If
            End If
            ' Hidden columns (the record key in column 15) and columns of width 0 are still stepped
            ' through but never match.
            If m_FlexGird.Cols(iCol).Visible AndAlso m_FlexGird.Cols(iCol).Width > 0 Then
                ' Whole-cell mode needs an exact match of the trimmed text; otherwise the search
                ' text may appear anywhere in the cell.
                strText = RTrim(CString(m_FlexGird.Item(iRow, iCol), ""))
                If True = m_bCellCompare Then
                    If StrComp(strText, strFindStr) = 0 Then
                        bFindSuss = True
                    End If
                Else
                    If InStr(strText, strFindStr) > 0 Then
                        bFindSuss = True
                    End If
                End If
            End If
            ' This stops replace-all after one lap back to its starting cell, and it clears the
            ' start so that later plain searches are not cut short.
            If iCol = m_iStartCol And iRow = m_iStartRow Then
                If bFindSuss = True Then
                    m_FlexGird.Row = iRow
                    m_FlexGird.Col = iCol
                    iRtn = 1
                End If
                m_iStartCol = 0
                m_iStartRow = 0
                Return iRtn
            End If
            ' The grid's own selection only changes after the loop, so reaching it again means a
            ' full lap. That cell is tested just before this check, so if it is the only match it
            ' is still found.
            If iCol = m_FlexGird.Col And iRow = m_FlexGird.Row Then
                Exit Do
            End If
        Loop

        If bFindSuss = True Then
            m_FlexGird.Row = iRow
            m_FlexGird.Col = iCol
            iRtn = 0
        End If
        Return iRtn
    End Function

    ''' <summary>
    ''' Returns 0 if the selected cell was changed and 1 if it held no match. In whole-cell mode an
    ''' exact match replaces the whole value.
    ''' </summary>
    Private Function ReplaceOneCell(ByVal strFindStr As String) As Integer
        Dim iRtn As Integer = 1
        Dim ipos As Integer
        Dim StrCellVaule As String
        StrCellVaule = RTrim(CString(m_FlexGird.Item(m_FlexGird.Row, m_FlexGird.Col), ""))
        If True = m_bCellCompare Then
            If StrComp(StrCellVaule, strFindStr) = 0 Then
                m_FlexGird.Item(m_FlexGird.Row, m_FlexGird.Col) = RTrim(txtReplace.Text)
                iRtn = 0
            End If
        Else
            ipos = InStr(StrCellVaule, strFindStr)
            ' With cell "aXbXc", find "X" and replace "YY": the first match at 2 gives "aYYbXc",
            ' and the next search starts at 2+2=4 and finds 5, giving "aYYbYYc". Starting after
            ' the inserted text means a replacement that contains the search text is not matched
            ' again. An empty search text skips the loop.
            Do While ipos > 0 AndAlso strFindStr <> ""
                StrCellVaule = Mid(StrCellVaule, 1, ipos - 1) + RTrim(txtReplace.Text) + Mid(StrCellVaule, ipos + Len(strFindStr))
                ipos = InStr(ipos + Len(RTrim(txtReplace.Text)), StrCellVaule, strFindStr)
                iRtn = 0
            Loop
            ' In partial mode the cell is written back only when something matched.
            If iRtn = 0 Then
                m_FlexGird.Item(m_FlexGird.Row, m_FlexGird.Col) = StrCellVaule
            End If
        End If
        Return iRtn
    End Function

    Private Sub chkControl2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkControl2.CheckedChanged
        m_bCellCompare = chkControl2.Checked
    End Sub

    Private Sub cmdReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplaceAll.Click
        Dim iRtn As Integer
        Me.Cursor = Cursors.WaitCursor
        If RTrim(txtFind.Text) = RTrim(txtReplace.Text) Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The start cell is saved before anything moves, so FindText can end the loop when its
        ' walk returns here.
        m_iStartRow = m_FlexGird.Row
        m_iStartCol = m_FlexGird.Col
        Dim iFirst As Integer = ReplaceOneCell(RTrim(txtFind.Text))
        iRtn = FindText(RTrim(txtFind.Text))
        ' When no further match exists, the message depends on whether the starting cell itself
        ' was replaced.
        If iRtn = 1 And iFirst = 0 Then
            MsgBox(REPALCEALL_END, , Me.Text)
        ElseIf iRtn = 1 Then
            MsgBox(NOT_FIND, , Me.Text)
        End If
        ' Each pass replaces the cell that FindText just selected and then searches on. The loop
        ' ends when FindText returns 1, either after a full lap or on reaching the start cell.
        Do While iRtn <> 1
            ReplaceOneCell(RTrim(txtFind.Text))
            If iRtn = 1 Then
                MsgBox(REPALCEALL_END, , Me.Text)
                Exit Do
            Else
                iRtn = FindText(RTrim(txtFind.Text))
                If iRtn = 1 Then
                    MsgBox(REPALCEALL_END, , Me.Text)
                End If
            End If
        Loop
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmbDirect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDirect.SelectedIndexChanged
        m_iDirect = cmbDirect.SelectedIndex
    End Sub

    Private Sub frmFind_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_FlexGird.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
    End Sub

    ''' <summary>
    ''' The action buttons stay disabled while the search box is empty, the same rule Load applies
    ''' to the prefilled text.
    ''' </summary>
    Private Sub txtFind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged
        If Not txtFind.Text = "" Then
            cmdFindNext.Enabled = True
            cmdReplace.Enabled = True
            cmdReplaceAll.Enabled = True
        Else
            cmdFindNext.Enabled = False
            cmdReplace.Enabled = False
            cmdReplaceAll.Enabled = False
        End If
    End Sub
End Class
