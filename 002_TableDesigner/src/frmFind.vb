' Implements a modal find-and-replace dialog over a C1FlexGrid supplied by the caller. The
' ShowDialog overload stores the grid and mode before the form loads, and Load reads that grid.
' FindText walks the grid from the cursor, by row or by column, and moves the cursor onto a match.
' ReplaceOneCell rewrites only the cell under the cursor. Replace All alternates the two and
' records its start cell in shared fields so that FindText can tell when the walk has come full
' circle.
Imports C1.Win.C1FlexGrid
Partial Public Class frmFind
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

#Region "常量定义"

    ''' <summary>
    ''' FindText returns RET_FAILED_USERWARNING only when a Replace All walk reaches its start cell
    ''' and that cell matches.
    ''' </summary>
    Private Const RET_FAILED = -1
    Private Const RET_SUCCESS = 0
    Private Const RET_FAILED_USERWARNING = 1
    Private Const RET_FAILED_SYSTEMERROR = 2

    Private Const FIND_TEXT = "替换(&R)..."
    Private Const REPLACE_TEXT = "替换(&R)"
    Private Const REPLACEALL_TEXT = "全部替换(&A)"
    Private Const CMB_FIND_ROW = "按行"
    Private Const CMB_FIND_COL = "按列"
    Private Const CMB_DIRECT_UP = "向上"
    Private Const CMB_DIRECT_DOWN = "向下"
    ''' <summary>
    ''' These values match the order in which Load adds the combo items, so each combo's
    ''' SelectedIndex is stored directly in m_iDirect and m_iFindKind.
    ''' </summary>
    Private Const DIRECT_UP = 1
    Private Const DIRECT_DOWN = 0
    Private Const FIND_ROW = 0
    Private Const FIND_COL = 1
    Private Const NOT_FIND = "没有找到需要查找的字符串。"
    Private Const REPALCEALL_END = "全部替换完毕。"

#End Region


#Region "变量定义"
    Private m_MainForm As frmTableDsnMain
    Private m_bReplace As Boolean
    Private m_FlexGird As C1FlexGrid
    Private m_iFindKind As Integer
    Private m_iDirect As Integer
    Private m_bCellCompare As Boolean
    ''' <summary>
    ''' Only cmdReplaceAll_Click sets these, and FindText resets them to 0 once its walk reaches
    ''' that cell.
    ''' </summary>
    Private m_iStartRow As Integer
    Private m_iStartCol As Integer

#End Region

#Region "窗体本身事件"
    Private Sub frmFind_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.StartPosition = FormStartPosition.CenterParent
        frmFind_ShowReplace()
        '初始化搜索方式
        cmbFindKind.Items.Add(CMB_FIND_ROW)
        cmbFindKind.Items.Add(CMB_FIND_COL)
        '初始化方向
        cmbDirect.Items.Add(CMB_DIRECT_DOWN)
        cmbDirect.Items.Add(CMB_DIRECT_UP)

        '初始化变量
        m_iFindKind = FIND_ROW
        m_iDirect = DIRECT_DOWN
        m_bCellCompare = False
        cmbFindKind.SelectedIndex = m_iFindKind
        cmbDirect.SelectedIndex = m_iDirect
        chkControl2.Checked = m_bCellCompare

        ' Keeps the selection visible while the dialog has focus; frmFind_Closed restores
        ' WithFocus.
        m_FlexGird.HighLight = HighLightEnum.Always
        ' Seeds the search text from the cursor cell; the buttons stay disabled if that text is
        ' blank.
        txtFind.Text = RTrim(m_FlexGird.Item(m_FlexGird.Row, m_FlexGird.Col))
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

    Private Sub frmFind_ShowReplace()
        ' In find mode the replace button only switches into replace mode, and the replace
        ' controls stay hidden.
        If m_bReplace Then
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
#End Region
#Region "类事件"
    Public Sub New(ByVal form As frmTableDsnMain)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_MainForm = form
    End Sub

    Public Overloads Sub ShowDialog(ByRef value As C1FlexGrid, ByVal bReplace As Boolean)
        ' Without a grid the dialog is never shown, because Load needs m_FlexGird.
        If value Is Nothing Then Exit Sub
        m_FlexGird = value
        m_bReplace = bReplace
        ShowDialog()
        Application.DoEvents()
        ' The form disposes itself after the modal call returns, so the instance cannot be shown
        ' again.
        Me.Dispose()
    End Sub
#End Region

#Region "windows form管理的事件"

    Private Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplace.Click
        '切换按钮
        If RTrim(txtFind.Text) = RTrim(txtReplace.Text) Then Exit Sub
        If Not m_bReplace Then
            m_bReplace = True
            frmFind_ShowReplace()
        Else
            ' Replaces text in the cell under the cursor rather than in a searched cell, then
            ' moves to the next match, so repeated clicks work through the grid.
            If ReplaceOneCell(RTrim(txtFind.Text)) = RET_FAILED Then
                MsgBox(NOT_FIND, MsgBoxStyle.OKOnly, Me.Text)
            Else
                FindText(RTrim(txtFind.Text))
            End If
        End If
    End Sub

    Private Sub cmbFindKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFindKind.SelectedIndexChanged
        m_iFindKind = cmbFindKind.SelectedIndex
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindNext.Click
        If FindText(RTrim(txtFind.Text)) = RET_FAILED Then
            MsgBox(NOT_FIND, MsgBoxStyle.OKOnly, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Steps one cell per pass away from the cursor (+1 down, -1 up) until a cell matches, the walk
    ''' returns to the cursor cell, or it reaches the Replace All start cell. The cursor cell is
    ''' tested last, so a lone match there is still found.
    ''' </summary>
    Private Function FindText(ByVal strFindStr As String) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim bFind As Boolean
        Dim ret As Integer
        Dim iSetp As Integer
        Dim strCell As String

        ret = RET_FAILED
        If m_iDirect = DIRECT_DOWN Then
            iSetp = 1
        Else
            iSetp = -1
        End If
        bFind = False

        '获取当前单元格位置
        j = m_FlexGird.Row
        i = m_FlexGird.Col

        ' Index 0 is never visited. For example, with 4 columns, searching down by row from row 2,
        ' column 3 gives i=4, which wraps to column 1 of row 3. Searching up from row 1, column 1
        ' gives i=0, so i becomes 3 and j becomes 0, which then wraps to the last row.
        Do While (Not bFind)
            If m_iFindKind = FIND_ROW Then
                '按行查找
                i = i + iSetp
                If i = 0 Then
                    i = m_FlexGird.Cols.Count - 1
                    j = j + iSetp
                    If j = 0 Then
                        j = m_FlexGird.Rows.Count - 1
                    End If
                ElseIf i > m_FlexGird.Cols.Count - 1 Then
                    i = 1
                    j = j + iSetp
                    If j > m_FlexGird.Rows.Count - 1 Then
                        j = 1
                    End If
                End If
            ElseIf m_iFindKind = FIND_COL Then
                j = j + iSetp
                If j = 0 Then
                    j = m_FlexGird.Rows.Count - 1
                    i = i + iSetp
                    If i = 0 Then
                        i = m_FlexGird.Cols.Count - 1
                    End If
                ElseIf j > m_FlexGird.Rows.Count - 1 Then
                    j = 1
                    i = i + iSetp
                    If i > m_FlexGird.Cols.Count - 1 Then
                        i = 1
                    End If
                End If
            End If

            '解决当有隐藏列的时候造成的回车处理问题
            If m_FlexGird.Cols(i).Width > 0 Then
                '不是隐藏的列
                strCell = RTrim(CString(m_FlexGird.Item(j, i), ""))
                ' Whole-cell mode needs the trimmed cell to equal the search text exactly;
                ' otherwise any occurrence inside the cell counts.
                If m_bCellCompare Then
                    If StrComp(strCell, strFindStr) = 0 Then
                        bFind = True
                    End If
                Else
                    If InStr(strCell, strFindStr) > 0 Then
                        bFind = True
                    End If
                End If
            End If

            ' Reaching the Replace All start cell ends the search. With no match it returns
            ' RET_FAILED. With a match it moves the cursor there and returns
            ' RET_FAILED_USERWARNING, so the caller replaces once more and stops.
            If i = m_iStartCol And j = m_iStartRow Then
                If bFind Then
                    m_FlexGird.Row = j
                    m_FlexGird.Col = i
                    ret = RET_FAILED_USERWARNING
                End If
                m_iStartCol = 0
                m_iStartRow = 0
                FindText = ret
                Exit Function
            End If
            If i = m_FlexGird.Col And j = m_FlexGird.Row Then
                Exit Do
            End If
        Loop

        If bFind Then
            m_FlexGird.Row = j
            m_FlexGird.Col = i
            ret = RET_SUCCESS
        End If

        FindText = ret
    End Function

    Private Function ReplaceOneCell(ByVal strFindStr As String) As Integer
        Dim ret As Integer
        Dim iPos As Integer
        Dim strCell As String

        ret = RET_FAILED
        ' Compares the trimmed value of the cursor cell only, so a rewritten cell loses its
        ' trailing spaces.
        strCell = RTrim(m_FlexGird.Item(m_FlexGird.Row, m_FlexGird.Col))
        If m_bCellCompare Then
            If StrComp(strCell, strFindStr) = 0 Then
                m_FlexGird.Item(m_FlexGird.Row, m_FlexGird.Col) = RTrim(txtReplace.Text)
                ret = RET_SUCCESS
            End If
        Else
            ' Each search resumes after the inserted text, so a replacement that contains the
            ' search string is not replaced again. For example, with "a" replaced by "ba" in "a":
            ' iPos=1, strCell="ba", and the next search starts at 3 and finds nothing.
            iPos = InStr(strCell, strFindStr)
            Do While iPos > 0
                strCell = Mid(strCell, 1, iPos - 1) + RTrim(txtReplace.Text) + Mid(strCell, iPos + Len(strFindStr))
                iPos = InStr(iPos + Len(RTrim(txtReplace.Text)), strCell, strFindStr)
                ret = RET_SUCCESS
            Loop
            ' The cell is written back only when something matched.
            If ret = RET_SUCCESS Then
                m_FlexGird.Item(m_FlexGird.Row, m_FlexGird.Col) = strCell
            End If
        End If

        ReplaceOneCell = ret

    End Function

    Private Sub chkControl2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkControl2.CheckedChanged
        m_bCellCompare = chkControl2.Checked
    End Sub

    Private Sub cmdReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplaceAll.Click
        Dim ret As Integer

        If RTrim(txtFind.Text) = RTrim(txtReplace.Text) Then Exit Sub
        '记录起始单元格位置
        m_iStartRow = m_FlexGird.Row
        m_iStartCol = m_FlexGird.Col

        ' This first call steps off the start cell, so the start cell is tested only when the walk
        ' returns to it.
        ret = FindText(RTrim(txtFind.Text))
        If ret = RET_FAILED Then
            '没有找到需要替换的字符串
            MsgBox(NOT_FIND, MsgBoxStyle.OKOnly, Me.Text)
            Exit Sub
        End If

        ' Each pass replaces text in the last cell found, then searches on. The loop ends when
        ' FindText finds nothing more, or just after the start cell is replaced.
        Do While ret <> RET_FAILED
            ReplaceOneCell(RTrim(txtFind.Text))
            If ret = RET_FAILED_USERWARNING Then
                '注意：在这种情况下回到原来开始的地点
                MsgBox(REPALCEALL_END, MsgBoxStyle.OKOnly, Me.Text)
                Exit Do
            End If
            ret = FindText(RTrim(txtFind.Text))
            If ret = RET_FAILED Then
                '到最后一个，退出搜索
                MsgBox(REPALCEALL_END, MsgBoxStyle.OKOnly, Me.Text)
            End If
        Loop
    End Sub

    Private Sub cmbDirect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDirect.SelectedIndexChanged
        m_iDirect = cmbDirect.SelectedIndex

    End Sub
#End Region

    Private Sub frmFind_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_FlexGird.HighLight = HighLightEnum.WithFocus
    End Sub

    Private Sub txtFind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged
        ' Uses the same rule as Load: all three buttons need search text that is not blank.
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
