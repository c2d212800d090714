Imports C1.Win.C1FlexGrid

''' <summary>Balance sheet (资产负债表), inventory-adjustment summary (frmAdjust) and the hidden group analysis.</summary>
Public Class SheetTests
    Inherits ProjectFixture

    ''' <summary>
    ''' xUnit builds a new instance for every fact, so each test starts with the project's benchmark
    ''' date set to the end of 2025.
    ''' </summary>
    Public Sub New()
        G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIBenchmark") = #12/31/2025#
    End Sub

    <Fact>
    Public Sub BalanceSheetPutsAssetsBesideLiabilitiesAndEquity()
        ' The asset total is 800, liabilities are 300 and equity is 500, so the right-hand total
        ' expected below is 300 + 500 = 800, the same as the assets.
        Dim t2 As DataTable = G_DataSet.Tables("表2")
        t2.Select("科目名称='资产总计'")(0)("账面价值") = 800
        t2.Select("科目名称='负债总计'")(0)("账面价值") = 300
        G_DataSet.Tables("表5").Select("科目名称='所有者权益合计'")(0)("账面价值") = 500
        Main.mnuBalanceSheet.PerformClick()
        Application.DoEvents()

        ' Single also checks that the menu opened exactly one report child.
        Dim frm As frmRptChild = Main.MdiChildren.OfType(Of frmRptChild)().Single()
        Assert.Equal(FORMSTYLE.Asset_Dpt, CType(frm.FormStyle, FORMSTYLE))
        ' The right-hand side uses columns whose names start with a space (" 科目名称", " 账面价值"), on
        ' the same rows as the unprefixed asset columns.
        Dim sheet As DataTable = frm.c1rMainReport.DataSource.Recordset.Table
        Dim last As DataRow = sheet.Rows(sheet.Rows.Count - 1)
        Assert.Equal("资产总计", CStr(last("科目名称")))
        Assert.Equal(800.0, CDbl(last("账面价值")))
        Assert.Equal("负债及所有者权益总计", CStr(last(" 科目名称")))
        Assert.Equal(800.0, CDbl(last(" 账面价值")))
        ' A DBNull right-hand name is read as "", so rows filled only on the asset side do not
        ' make CStr throw.
        Assert.Contains(sheet.Rows.Cast(Of DataRow)(), Function(r) CStr(If(TypeOf r(" 科目名称") Is DBNull, "", r(" 科目名称"))) = "短期借款")
        ' Boxes holds the message boxes the fixture noted, so an empty list means the report came
        ' up without any message.
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>
    ''' The window is opened through Main's private CheckAdjustCollect, and DoEvents lets the child
    ''' show before it is looked up.
    ''' </summary>
    Private Function OpenAdjust() As frmAdjust
        CallPrivate(Main, "CheckAdjustCollect")
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmAdjust)().Single()
    End Function

    <Fact>
    Public Sub AdjustmentSummaryAddsUpTheTransferredRows()
        ' Two 货币资金 rows moved out to 表4 (COSDataSource: &H400 moved, &H20 out), one stays.
        Dim t3 As DataTable = G_DataSet.Tables("表3")
        ' This is the id of 表4, which is written as text into COSDataDescribe as the destination
        ' of the moved rows.
        Dim t4 As Guid = CType(G_DataSet.Tables("TableInf").Select("TBUName='表4'")(0)("TBUID"), Guid)
        ' Each triple holds 账面价值, 调整后账面值 and COSDataSource. The first two rows carry &H420 (the
        ' two flags together) and the third carries 0. Expected sums are 2 rows, book 100 + 50 =
        ' 150 and adjusted 120 + 40 = 160.
        For Each v As Double() In {New Double() {100, 120, &H420}, New Double() {50, 40, &H420}, New Double() {70, 70, 0}}
            Dim r As DataRow = t3.NewRow()
            r("COSRowID") = Guid.NewGuid()
            ' Rows are numbered after those already in the table, and the bank name takes the
            ' count before the add.
            r("COSRowNo") = t3.Rows.Count + 1
            r("开户银行") = "银行" & t3.Rows.Count
            r("账面价值") = v(0)
            r("调整后账面值") = v(1)
            r("COSDataSource") = CInt(v(2))
            r("COSDataDescribe") = t4.ToString()
            t3.Rows.Add(r)
        Next
        Dim frm As frmAdjust = OpenAdjust()
        PressButton(frm, 2)   ' 非实物调整汇总

        Dim g As C1FlexGrid = frm.C1Flex
        ' Row 0 is the header, so the search starts at 1; First throws if no 货币资金 row was listed.
        Dim row As Integer = Enumerable.Range(1, g.Rows.Count - 1).First(Function(i) CStr(g(i, 1)) = "货币资金清查评估明细表")
        ' Convert.ToString turns empty cells into "", so every column joins in order.
        Dim cells As String = String.Join("|", Enumerable.Range(0, g.Cols.Count).Select(Function(c) Convert.ToString(g(row, c))))
        ' The expected cells are number 1, the table, count 2, book 150, difference 160 − 150 =
        ' 10, adjusted 160, and the direction 调出.
        Assert.Equal("1|货币资金清查评估明细表|2|150|10|160|调出", cells)
    End Sub

    <Fact>
    Public Sub AdjustmentSummariesShowAndPrintThroughThePreview()
        Dim frm As frmAdjust = OpenAdjust()
        ' The other two summaries are shown first; 打印 then has to open exactly one frmRptChild
        ' whose preview holds a document.
        PressButton(frm, 1)
        PressButton(frm, 3)
        PressButton(frm, 4)   ' 打印
        Dim rpt As frmRptChild = Main.MdiChildren.OfType(Of frmRptChild)().Single()
        Assert.NotNull(rpt.ppv.Document)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub HiddenGroupAnalysisOpensWhenCalled()
        ' The group menu item is hidden, so the form is opened by calling CreateChildForm with
        ' code 20 directly.
        Assert.False(Main.mnuCorpGroup.Visible)
        Main.CreateChildForm(20, Nothing, 0, 0, 0, False, False, True)
        Application.DoEvents()
        Assert.Single(Main.MdiChildren.OfType(Of frmGroupSet)())
        Assert.Empty(Boxes)
    End Sub
End Class
