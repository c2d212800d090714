Imports C1.Win.C1FlexGrid

''' <summary>清查调整汇总's 实物资产 summary over the template's 固定资产 detail table (表6, status field tagged 4097).</summary>
Public Class PhysicalAdjustTests
    Inherits ProjectFixture

    <Fact>
    Public Sub PhysicalSummaryAddsUpTheGainAndLossRows()
        Dim t6 As DataTable = G_DataSet.Tables("表6")
        ' The rows cover a 盘盈 gain, a 盘亏 loss whose status has spaces around it, and a row with no
        ' status. The expected totals leave the last row out of both the book value and the
        ' adjusted value.
        For Each v As Object() In {New Object() {"车床", 100.0, 300.0, "盘盈"}, New Object() {"货车", 200.0, 50.0, " 盘亏 "}, New Object() {"厂房", 500.0, 500.0, DBNull.Value}}
            Dim r As DataRow = t6.NewRow()
            r("COSRowID") = Guid.NewGuid()
            ' Numbering continues after the rows already in 表6, so the new rows follow the
            ' template's own rows.
            r("COSRowNo") = t6.Rows.Count + 1
            r("资产名称") = v(0)
            r("账面价值") = v(1)
            r("调整后账面值") = v(2)
            r("清查状态") = v(3)
            t6.Rows.Add(r)
        Next
        CallPrivate(Main, "CheckAdjustCollect")
        Application.DoEvents()
        Dim frm As frmAdjust = Main.MdiChildren.OfType(Of frmAdjust)().Single()
        PressButton(frm, 1)   ' 实物资产清查调整汇总

        Dim g As C1FlexGrid = frm.C1Flex
        Dim cells As String = String.Join("|", Enumerable.Range(0, g.Cols.Count).Select(Function(c) Convert.ToString(g(1, c))))
        ' book 100+200, gain 300-100 in one row, loss 50-200 in one row, adjusted 300+50.
        Assert.Equal("1|固定资产清查评估明细表|300|1|200|1|-150|350", cells)
        ' The second grid row's name cell stays empty, so the summary has just the one 固定资产 line.
        Assert.Equal("", Convert.ToString(g(2, 1)))
        ' No message was recorded in Boxes while the summary was built.
        Assert.Empty(Boxes)
    End Sub
End Class
