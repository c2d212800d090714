''' <summary>
''' Shows the entries of the shared TableInf table in a grid in tree order, and on OK collects the
''' names in grid column 1 into a list that callers read through GetSelTables. Load sizes the grid
''' to one row per TableInf row plus row 0, then ShowTBView walks the level 0 and 1 rows. Each
''' level-1 row pulls in its descendants depth-first through SetChildData, with all methods sharing
''' one ByRef row index.
''' </summary>
Public Class frmSelDeclareTbs
    Inherits System.Windows.Forms.Form
    Dim m_arrDecTablesList As ArrayList
    ''' <summary>
    ''' Returns Nothing until btnOk has run; each OK click builds a new list.
    ''' </summary>
    Public ReadOnly Property GetSelTables() As ArrayList
        Get
            Return m_arrDecTablesList
        End Get
    End Property
    Private Sub frmSelDeclareTbs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not G_ProjectFileName = "" Then
            Me.C1FGridDeclareTbls.Rows.Count = G_DataSet.Tables("TableInf").Rows.Count + 1
            ShowTBView()
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        m_arrDecTablesList = New ArrayList()
        Dim row As Integer
        ' Starts at 1 because the fill code never writes row 0.
        For row = 1 To Me.C1FGridDeclareTbls.Rows.Count - 1
            m_arrDecTablesList.Add(Trim(CString(C1FGridDeclareTbls(row, 1), "")))
        Next
    End Sub
    Private Sub ShowTBView()
        If G_DataSet Is Nothing Then Exit Sub
        Dim objTBView As System.Data.DataRowView
        Dim IntIdx As Integer = 1
        Dim objDataView As New DataView(G_DataSet.Tables("TableInf"))
        '按树型排列
        objDataView.Sort = "TBLevel,TBLevelPosition,TBUName"
        ' Deeper rows are reached only through a level-1 ancestor in SetChildData, so level-2 and
        ' deeper rows without one are not shown.
        objDataView.RowFilter = "TBLevel< 2"
        For Each objTBView In objDataView
            If CInteger(objTBView("TBLevel"), 0) = 0 Then
                SetTBRowData(objTBView, IntIdx)
            Else
                SetTBRowData(objTBView, IntIdx)
                SetChildData(objTBView, IntIdx)
            End If
        Next
    End Sub

    Private Sub SetChildData(ByVal objDataRowView As System.Data.DataRowView, ByRef intIdx As Integer)
        If objDataRowView Is Nothing Then Exit Sub
        Dim objTBView As DataRowView
        Dim objDataView As New DataView(G_DataSet.Tables("TableInf"))
        '按树型排列
        objDataView.Sort = "TBLevelPosition"
        ' Matches children by the parent's TBUID; recursion ends at rows with no children.
        objDataView.RowFilter = "TBUIDUpLevel='" & GetGuidString(objDataRowView("TBUID")) & "'"
        For Each objTBView In objDataView
            SetTBRowData(objTBView, intIdx)
            SetChildData(objTBView, intIdx)
        Next
    End Sub

    Private Sub SetTBRowData(ByVal objDataRowView As System.Data.DataRowView, ByRef intIdx As Integer)
        If objDataRowView Is Nothing Then Exit Sub
        With C1FGridDeclareTbls
            .Item(intIdx, 0) = 1
            .Item(intIdx, 1) = objDataRowView("TBUName")
            .Item(intIdx, 2) = objDataRowView("TBDescribe")
            ' The shared index makes each subtree follow its parent: a parent written at row 3
            ' with two leaf children fills rows 4 and 5 and leaves 6.
            intIdx = intIdx + 1
        End With
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    End Sub
End Class
