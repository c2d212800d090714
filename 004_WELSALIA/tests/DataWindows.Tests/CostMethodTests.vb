Imports C1.Win.C1FlexGrid

''' <summary>Cost method: the table list (frmData) and the table editor FrmDataChild.</summary>
Public Class CostMethodTests
    Inherits ProjectFixture

    Private Function OpenCostList() As frmData
        Main.mnuEvaluateCOS.PerformClick()
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmData)().Single()
    End Function

    Private Function OpenTable(ByVal strName As String) As FrmDataChild
        Dim lst As frmData = OpenCostList()
        Dim grid As C1FlexGrid = lst.UserCtrlDatacbf.c1FlexData
        For i As Integer = 0 To grid.Rows.Count - 1
            grid(i, G_RegInfo.intChkDagouflg) = (CStr(grid(i, 2)) = strName)
        Next
        PressButton(lst, 3)  ' 打开所选表
        Return Main.MdiChildren.OfType(Of FrmDataChild)().Single()
    End Function

    <Fact>
    Public Sub SelectedTablesOpenInTheEditorAndTheListCloses()
        Dim frm As FrmDataChild = OpenTable("表3")

        Assert.Empty(Main.MdiChildren.OfType(Of frmData)())
        Assert.Equal("表3", frm.Name)
        Assert.Equal(G_DataSet.Tables("表3").Rows.Count + 1, frm.cfgTableData.Rows.Count)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub NoSelectionKeepsTheListOpenWithAMessage()
        Dim lst As frmData = OpenCostList()
        PressButton(lst, 2)  ' 取消选择
        PressButton(lst, 3)
        Application.DoEvents()

        Assert.Contains(lst, Main.MdiChildren)
        Assert.Empty(Main.MdiChildren.OfType(Of FrmDataChild)())
        Assert.Equal({"您没有选择任何表！"}, Boxes.ToArray())
    End Sub
End Class
