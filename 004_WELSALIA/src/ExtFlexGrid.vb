Imports C1.Win.C1FlexGrid

''' <summary>
''' The grid of the income-table windows (FrmReceiptData, frmReceiptWidth): a C1FlexGrid that also
''' shows blocks of cells joined by AddMergeCell, whatever AllowMerging says, until DelMergedCell.
''' </summary>
Public Class ExtFlexGrid
    Inherits C1FlexGrid

    Private ReadOnly m_MergedCells As New List(Of Integer())

    Public Sub AddMergeCell(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, Optional ByVal bRedraw As Boolean = True)
        m_MergedCells.Add(New Integer() {Math.Min(row1, row2), Math.Min(col1, col2), Math.Max(row1, row2), Math.Max(col1, col2)})
        If bRedraw Then Invalidate()
    End Sub

    Public Sub DelMergedCell()
        m_MergedCells.Clear()
        Invalidate()
    End Sub

    Public Overrides Function GetMergedRange(ByVal row As Integer, ByVal col As Integer) As CellRange
        For Each m As Integer() In m_MergedCells
            If row >= m(0) AndAlso row <= m(2) AndAlso col >= m(1) AndAlso col <= m(3) Then
                Return GetCellRange(m(0), m(1), Math.Min(m(2), Rows.Count - 1), Math.Min(m(3), Cols.Count - 1))
            End If
        Next
        Return MyBase.GetMergedRange(row, col)
    End Function
End Class
