Imports C1.Win.C1FlexGrid

''' <summary>
''' The print column-width window of a cost-method table (FormStyle 99, from 列宽调整 of the print
''' preview): the table's rows with each column as wide as its FieldInf FDDisplayWidthPrint; a
''' column resized by the user stores its new width there, and 保存 writes FieldInf to the project.
''' </summary>
Public Class FrmWidthChild
    Inherits FrmDataChild

    Public Sub New(ByVal guidUID As Guid, ByVal strTbName As String)
        MyBase.New(guidUID, strTbName)
    End Sub

    Private Function FieldRow(ByVal strFDName As String) As DataRow
        Dim rows() As DataRow = G_DataSet.Tables("FieldInf").Select("TBUID='" & m_TBUID.ToString & "' AND FDName='" & strFDName.Replace("'", "''") & "'")
        If rows.Length = 1 Then Return rows(0)
        Return Nothing
    End Function

    Protected Overrides Sub LoadTable()
        MyBase.LoadTable()
        For c As Integer = 1 To cfgTableData.Cols.Count - 1
            Dim dr As DataRow = FieldRow(CString(cfgTableData(0, c), ""))
            If dr IsNot Nothing AndAlso CInteger(dr("FDDisplayWidthPrint"), 0) > 0 Then
                cfgTableData.Cols(c).Width = CInteger(dr("FDDisplayWidthPrint"), 0)
            End If
        Next
    End Sub

    Private Sub cfgTableData_AfterResizeColumn(ByVal sender As Object, ByVal e As RowColEventArgs) Handles cfgTableData.AfterResizeColumn
        Dim dr As DataRow = FieldRow(CString(cfgTableData(0, e.Col), ""))
        If dr IsNot Nothing Then dr("FDDisplayWidthPrint") = cfgTableData.Cols(e.Col).Width
    End Sub

    Private Sub FrmWidthChild_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        If G_DataSet.Tables("FieldInf").GetChanges() Is Nothing Then Exit Sub
        If CheckCurrentSystemExecute(True) Then Exit Sub
        If SavePrj(G_ProjectFileName, G_DataSet.Tables("FieldInf")) = 0 Then G_DataSet.Tables("FieldInf").AcceptChanges()
    End Sub
End Class
