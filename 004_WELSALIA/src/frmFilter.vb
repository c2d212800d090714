' Lets the user build a list of condition rows in the FlexFilter grid and turns them into one
' filter expression, which Filter returns. FrmInit runs on load and fills the operator and column
' combo boxes and the grid's drop-down lists. It takes the column names either from FieldInf rows
' or from a forecast year count, depending on the evaluation mode. AddFilter appends rows, the
' grid handlers keep row 1's logic cell empty, and btnOK joins the rows with And/Or, using
' GetSQLString for each comparison.
Imports C1.Win.C1FlexGrid
Public Class frmFilter
#Region "@@@ 常量"
Private Const COL_LOGIC As Integer = 0              '逻辑
Private Const COL_FILTER_COLNAME As Integer = 1     '筛选列名
Private Const COL_FILTER_SIGN As Integer = 2        '操作符
Private Const COL_FILTER_DATA As Integer = 3        '筛选数据

''' <summary>
''' The cell text is compared against LOGIC_AND and LOGIC_OR in btnOK, so the two items in this
''' pipe-separated list must match those constants exactly.
''' </summary>
Private Const LOGIC As String = "与（并且）|或（或者）"
Private Const LOGIC_AND As String = "与（并且）"
Private Const LOGIC_OR As String = "或（或者）"

''' <summary>
''' These values are positions in the operate array, because btnOK and GetSQLString map the shown
''' operator text back to them with Array.IndexOf, so both must keep the same order.
''' </summary>
Private Const OPERATE_EQUIL As Integer = 0          '等于
Private Const OPERATE_NOT_EQUIL As Integer = 1      '不等于
Private Const OPERATE_GREATER As Integer = 2        '大于
Private Const OPERATE_GREATER_EQUIL As Integer = 3  '大于等于
Private Const OPERATE_LESS As Integer = 4           '小于
Private Const OPERATE_LESS_EQUIL As Integer = 5     '小于等于
Private Const OPERATE_CONTAIN As Integer = 6        '包含
Private Const OPERATE_NOT_CONTAIN As Integer = 7    '不包含
Private Const OPERATE_NULL As Integer = 8           '为空
Private Const OPERATE_NOT_NULL As Integer = 9       '非空
#End Region
    ''' <summary>
    ''' Filled only by btnOK, which resets it to an empty string first; until then Filter returns
    ''' Nothing.
    ''' </summary>
    Private m_strFilter As String
    Private operate() As String = {
        "等于", "不等于", "大于",
        "大于或等于", "小于", "小于或等于",
        "包含", "不包含", "为空", "非空"}
    Private m_TblId As Guid

    Private m_intEvaluateMode As Integer    '0-填报、1-分析

    Public Sub New()
        ' 该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Public Sub New(ByVal guidTable As Guid, ByVal intEvaluateMode As Integer)
        ' 该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        m_TblId = guidTable
        m_intEvaluateMode = intEvaluateMode
    End Sub
    Public ReadOnly Property Filter() As String
        Get
            Filter = m_strFilter
        End Get
    End Property

    Private Sub frmFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '列名
        FrmInit()
    End Sub
    Private Sub FrmInit()

        cmbCondition.Items.Clear()
        cmbCol.Items.Clear()

        '-----判断操作符
        Dim i As Integer
        Dim strValue As String
        ' Each operator goes into cmbCondition and is also joined with '|' into the grid's
        ' operator list, with no separator after the last, e.g. 等于|不等于|大于 for the first three.
        For i = 0 To operate.Length - 1
            Me.cmbCondition.Items.Add(operate(i))
            If i < operate.Length - 1 Then
                strValue = strValue & operate(i) & "|"
            Else
                strValue &= operate(i)
            End If
        Next
        Me.cmbCondition.SelectedIndex = 0
        Me.FlexFilter.Cols(COL_FILTER_SIGN).ComboList = strValue

        If m_intEvaluateMode = EVALUATE_MODE_COSTS Then
            '-----筛选的字段是从配置表中获取的，只有在填报过程中才有必要
            Dim drTmp As DataRowView
            Dim tmp As DataView
            ' Only FieldInf rows whose TBUID matches this form's table are used, in FDDisplayNo
            ' order, each trimmed of trailing spaces.
            tmp = New DataView(G_DataSet.Tables("FieldInf"))
            tmp.RowFilter = "TBUID='" & GetGuidString(m_TblId) & "'"
            tmp.Sort = "FDDisplayNo"
            strValue = ""
            For Each drTmp In tmp
                Me.cmbCol.Items.Add(RTrim(CString(drTmp("FDName"), "")))
                strValue &= RTrim(CString(drTmp("FDName"), "")) & "|"
            Next
        ElseIf m_intEvaluateMode = EVALUATE_MODE_PROCEEDS Then
            Dim intLoop As Integer
            Dim intCount As Integer
            Dim strTmp As String
            ' Only the first Receipts_CS row is read; a count of 3 gives 项目, 第1年, 第2年, 第3年, and a
            ' count of 0 gives only 项目.
            intCount = CType(G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount"), Integer)
            strTmp = "项目"
            Me.cmbCol.Items.Add(strTmp)
            strValue &= strTmp & "|"
            For intLoop = 1 To intCount
                strTmp = "第" & CStr(intLoop) & "年"
                Me.cmbCol.Items.Add(strTmp)
                strValue &= strTmp & "|"
            Next
        End If

        ' This drops the trailing "|". In mode 0, a table with no FieldInf rows leaves strValue
        ' empty, and nothing is dropped.
        If strValue.Length > 0 Then
            strValue = strValue.Substring(0, strValue.Length - 1)
        End If

        If Me.cmbCol.Items.Count > 0 Then Me.cmbCol.SelectedIndex = 0

        With Me.FlexFilter
            ' Setting the count to 1 discards earlier condition rows and keeps only row 0, which
            ' the other handlers treat as the header.
            .Rows.Count = 1
            .Cols(COL_LOGIC).ComboList = LOGIC
            .Cols(COL_FILTER_COLNAME).ComboList = strValue
        End With


    End Sub

    Private Sub AddFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFilter.Click
        Dim rowNew As Row
        ' The new row's index is 1 only for the first condition, which keeps an empty logic cell
        ' since nothing precedes it; each later row defaults to And.
        rowNew = Me.FlexFilter.Rows.Add()

        If rowNew.Index <> 1 Then
            rowNew(COL_LOGIC) = LOGIC_AND
        End If
        rowNew(COL_FILTER_COLNAME) = Me.cmbCol.Text
        rowNew(COL_FILTER_SIGN) = Me.cmbCondition.Text
        rowNew(COL_FILTER_DATA) = Me.txtFiliter.Text
    End Sub

    ''' <summary>
    ''' This handler and the next two guard row 1's logic cell: typed keys are swallowed, an edit
    ''' change clears the cell, and a mouse press while it is current moves the cursor to the
    ''' column-name cell and cancels.
    ''' </summary>
    Private Sub FlexFilter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlexFilter.KeyPress
        If Me.FlexFilter.Row = 1 And Me.FlexFilter.Col = COL_LOGIC Then
            e.Handled = True
        End If
    End Sub

    Private Sub FlexFilter_ChangeEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexFilter.ChangeEdit
        If Me.FlexFilter.Row = 1 And Me.FlexFilter.Col = COL_LOGIC Then
            Me.FlexFilter.Item(1, COL_LOGIC) = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Like the other guards, this checks the grid's current cell rather than the cell under the
    ''' pointer.
    ''' </summary>
    Private Sub FlexFilter_BeforeDoubleClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles FlexFilter.BeforeDoubleClick
        If Me.FlexFilter.Row = 1 And Me.FlexFilter.Col = COL_FILTER_COLNAME Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FlexFilter_BeforeMouseDown(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles FlexFilter.BeforeMouseDown
        If Me.FlexFilter.Row = 1 And Me.FlexFilter.Col = COL_LOGIC Then
            Me.FlexFilter.Col = COL_FILTER_COLNAME
            e.Cancel = True
        End If
    End Sub

    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        '删除筛选记录
        Dim intLoop As Integer
        '删除筛选记录 
        Dim intTop As Integer = Math.Min(Me.FlexFilter.Row, Me.FlexFilter.RowSel)
        ' The loop runs once per selected row; with Row 4 and RowSel 2 it removes index 2 three
        ' times, deleting rows 2, 3 and 4.
        For intLoop = intTop To Math.Max(Me.FlexFilter.Row, Me.FlexFilter.RowSel)
            ' Each pass removes the top selected row. The guard keeps header row 0 and stops once
            ' that index is past the last row.
            If intTop > 0 AndAlso intTop < Me.FlexFilter.Rows.Count Then
                Me.FlexFilter.Rows.Remove(intTop)
            End If
        Next
    End Sub

    Private Sub BtnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClear.Click
        Dim intLoop As Integer
        '删除筛选记录 
        For intLoop = 1 To Me.FlexFilter.Rows.Count - 1
            ' Rows shift up after each removal, and the bound is fixed when the loop starts, so 4
            ' rows give 3 removals of index 1 and leave only row 0.
            Me.FlexFilter.Rows.Remove(1)
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim intLoop As Integer
        Dim strType As String

        m_strFilter = ""
        Dim drFilter As DataRow

        '合成筛选条件
        For intLoop = 1 To Me.FlexFilter.Rows.Count - 1
            ' Row 1 gets no connector, and a later row whose logic cell holds neither value adds
            ' none.
            If intLoop > 1 Then
                strType = CString(Me.FlexFilter.Item(intLoop, COL_LOGIC), "")
                If strType = LOGIC_AND Then
                    m_strFilter = m_strFilter & " And "
                ElseIf strType = LOGIC_OR Then
                    m_strFilter = m_strFilter & " Or "
                Else
                End If
            End If
            ' For 为空 the whole clause is written here rather than through GetSQLString, matching
            ' both null and empty-text values.
            If Array.IndexOf(operate, CString(Me.FlexFilter.Item(intLoop, COL_FILTER_SIGN), "")) = OPERATE_NULL Then
                ' The year columns hold numbers, so the value is compared as text.
                m_strFilter &= "(" & CString(Me.FlexFilter.Item(intLoop, COL_FILTER_COLNAME), "") & " is Null Or Convert(" & CString(Me.FlexFilter.Item(intLoop, COL_FILTER_COLNAME), "") & ", 'System.String') = '') "
            Else
                ' Any other operator writes the column name and then GetSQLString's fragment; for
                ' example, 第1年 with 大于 and 5 gives 第1年 > '5' .
                m_strFilter &= Me.FlexFilter.Item(intLoop, COL_FILTER_COLNAME)
                m_strFilter &= GetSQLString(Me.FlexFilter.Item(intLoop, COL_FILTER_SIGN), Me.FlexFilter.Item(intLoop, COL_FILTER_DATA))
            End If
        Next
        If Me.FlexFilter.Rows.Count > 1 Then
            drFilter = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TblId)
        End If
    End Sub
    Private Function GetSQLString(ByVal strOperator As String, ByVal strValue As String) As String
        ' Doubling single quotes keeps the value inside its literal, so O'Neil becomes 'O''Neil'.
        ' Every comparison quotes the value as text, and an operator missing from operate matches
        ' no case, leaving the result Nothing.
        strValue = Replace(strValue, "'", "''")
        Select Case Array.IndexOf(operate, strOperator)
            Case OPERATE_EQUIL
                GetSQLString = " = '" & strValue & "' "
            Case OPERATE_NOT_EQUIL
                GetSQLString = " <> '" & strValue & "' "
            Case OPERATE_GREATER
                GetSQLString = " > '" & strValue & "' "
            Case OPERATE_GREATER_EQUIL
                GetSQLString = " >= '" & strValue & "' "
            Case OPERATE_LESS
                GetSQLString = " < '" & strValue & "' "
            Case OPERATE_LESS_EQUIL
                GetSQLString = " <= '" & strValue & "' "
            Case OPERATE_CONTAIN
                ' The value is wrapped in % wildcards, so abc gives Like '%abc%'.
                GetSQLString = " Like '%" & strValue & "%' "
            Case OPERATE_NOT_CONTAIN
                GetSQLString = " Not Like '%" & strValue & "%' "
            Case OPERATE_NULL
                GetSQLString = " is Null Or = '' "
            Case OPERATE_NOT_NULL
                GetSQLString = " <> '' "
        End Select

    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    End Sub

End Class
