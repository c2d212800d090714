' A dialog that lets the user pick up to three sort keys, each ascending or descending, and builds
' them into a comma-separated sort expression of the form a DataView takes, read back through
' Sort. The constructor's evaluate mode decides which key names the three key combos offer. Each
' direction combo stays disabled until its key combo holds text. The OK click is the only place
' that writes the expression, so Sort stays Nothing until OK has been clicked with at least one
' key chosen.
Imports WELSALIA.basCommon
Imports WELSALIA.basGlobalVar

Public Class frmSort
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' The direction combos hold these two strings in this order, so the OK handler treats index 0
    ''' as ascending and any other index as descending.
    ''' </summary>
    Private Const STR_SORT_UP As String = "升序"
    Private Const STR_SORT_DOWN As String = "降序"
    Private Const STR_SORT_DG As String = "有底稿"
    ''' <summary>
    ''' Built only by btnOK_Click and never reset there, so a later click adds to or replaces what
    ''' an earlier click left.
    ''' </summary>
    Private m_strSort As String
    Private m_TblId As Guid
    Private m_intEvaluateMode As Integer
    Public Sub New(ByVal guidTable As Guid, ByVal intEvaluateMode As Integer)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        m_TblId = guidTable
        m_intEvaluateMode = intEvaluateMode
    End Sub
    Public ReadOnly Property Sort() As String
        Get
            Return m_strSort
        End Get
    End Property

    Private Sub frmSort_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitForm()
    End Sub
    Private Sub InitForm()
        Dim drvFieldInf As DataRowView
        Dim dvFieldInf As DataView
        ' In the costs mode, keys are the field names stored in FieldInf for this table, in
        ' display order, plus the STR_SORT_DG entry. The proceeds mode offers one item entry plus
        ' one entry per forecast year. Any other mode leaves the key combos empty.
        If m_intEvaluateMode = EVALUATE_MODE_COSTS Then
            dvFieldInf = New DataView(G_DataSet.Tables("FieldInf"))
            With dvFieldInf
                Dim strFilter As String = "TBUID='" & GetGuidString(m_TblId) & "'"
                .RowFilter = strFilter
                .Sort = "FDDisplayNo"
            End With
            For Each drvFieldInf In dvFieldInf
                cmbSort1.Items.Add(RTrim(CString(drvFieldInf.Item("FDName"), "")))
                cmbSort2.Items.Add(RTrim(CString(drvFieldInf.Item("FDName"), "")))
                cmbSort3.Items.Add(RTrim(CString(drvFieldInf.Item("FDName"), "")))
            Next
            cmbSort1.Items.Add(STR_SORT_DG)
            cmbSort2.Items.Add(STR_SORT_DG)
            cmbSort3.Items.Add(STR_SORT_DG)
        ElseIf m_intEvaluateMode = EVALUATE_MODE_PROCEEDS Then
            Dim i As Integer
            Dim intForecastYears As Integer
            Dim strName As String
            ' Needs Receipts_CS to have at least one row. For example, a count of 3 gives four
            ' keys: the item entry and years 1 to 3.
            intForecastYears = CInt(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))
            strName = "项目"
            cmbSort1.Items.Add(strName)
            cmbSort2.Items.Add(strName)
            cmbSort3.Items.Add(strName)
            For i = 1 To intForecastYears
                strName = "第" & CStr(i) & "年"
                cmbSort1.Items.Add(strName)
                cmbSort2.Items.Add(strName)
                cmbSort3.Items.Add(strName)
            Next
        End If
        cmbCondition1.Items.Add(STR_SORT_UP)
        cmbCondition2.Items.Add(STR_SORT_UP)
        cmbCondition3.Items.Add(STR_SORT_UP)
        cmbCondition1.Items.Add(STR_SORT_DOWN)
        cmbCondition2.Items.Add(STR_SORT_DOWN)
        cmbCondition3.Items.Add(STR_SORT_DOWN)

        ' Re-enabled by the TextChanged handlers once a key is chosen.
        cmbCondition1.Enabled = False
        cmbCondition2.Enabled = False
        cmbCondition3.Enabled = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strSortField As String
        If Trim(cmbSort1.Text) <> "" Then
            ' The STR_SORT_DG entry is not a column name, so it is replaced by the COSRowState
            ' column.
            If cmbSort1.Text = STR_SORT_DG Then
                m_strSort = "COSRowState" & IIf(cmbCondition1.SelectedIndex = 0, "", " DESC")
            Else
                m_strSort = Trim(cmbSort1.Text) & IIf(cmbCondition1.SelectedIndex = 0, "", " DESC")
            End If

        End If
        ' Because m_strSort starts as Nothing, which VB compares equal to "", key 2 becomes the
        ' first term when key 1 is empty. With key 1 "Amount" descending and key 2 STR_SORT_DG
        ' ascending, the result is "Amount DESC,COSRowState".
        If Trim(cmbSort2.Text) <> "" Then
            If cmbSort2.Text = STR_SORT_DG Then
                strSortField = "COSRowState"
            Else
                strSortField = cmbSort2.Text
            End If
            If m_strSort = "" Then
                m_strSort = Trim(strSortField) & IIf(cmbCondition2.SelectedIndex = 0, "", " DESC")
            Else
                m_strSort = m_strSort & "," & Trim(strSortField) & IIf(cmbCondition2.SelectedIndex = 0, "", " DESC")
            End If
        End If
        If Trim(cmbSort3.Text) <> "" Then
            If cmbSort3.Text = STR_SORT_DG Then
                strSortField = "COSRowState"
            Else
                strSortField = cmbSort3.Text
            End If
            If m_strSort = "" Then
                m_strSort = Trim(strSortField) & IIf(cmbCondition3.SelectedIndex = 0, "", " DESC")
            Else
                m_strSort = m_strSort & "," & Trim(strSortField) & IIf(cmbCondition3.SelectedIndex = 0, "", " DESC")
            End If
        End If
    End Sub

    Private Sub cmbSort1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSort1.TextChanged
        If Trim(cmbSort1.Text) <> "" Then
            ' Choosing or changing a key always resets its direction to ascending.
            cmbCondition1.SelectedIndex = 0
            cmbCondition1.Enabled = True
        Else
            ' Clearing a key also blanks and disables its direction, and btnOK_Click skips blank
            ' keys.
            cmbCondition1.Text = ""
            cmbCondition1.Enabled = False
        End If
    End Sub

    Private Sub cmbSort2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSort2.TextChanged
        If Trim(cmbSort2.Text) <> "" Then
            cmbCondition2.SelectedIndex = 0
            cmbCondition2.Enabled = True
        Else
            cmbCondition2.Text = ""
            cmbCondition2.Enabled = False
        End If
    End Sub

    Private Sub cmbSort3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSort3.TextChanged
        If Trim(cmbSort3.Text) <> "" Then
            cmbCondition3.SelectedIndex = 0
            cmbCondition3.Enabled = True
        Else
            cmbCondition3.Text = ""
            cmbCondition3.Enabled = False
        End If
    End Sub

End Class
