Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report

''' <summary>Report centre (frmReport) → page settings (frmPrintPageSet) → preview (frmRptChild).</summary>
Public Class PreviewTests
    Inherits ProjectFixture

    ''' <summary>What the preview's report prints: one list of detail texts for each page.</summary>
    Protected Shared Function RenderPages(ByVal rpt As C1Report) As List(Of List(Of String))
        ' Each PageHeader section opens a new page list and each Detail section adds one line to
        ' the newest page. A detail section printed before any page header would make Last()
        ' throw.
        Dim pages As New List(Of List(Of String))
        Dim onSection As ReportEventHandler = Sub(s, e)
                                                  If e.Section = SectionTypeEnum.PageHeader Then pages.Add(New List(Of String))
                                                  If e.Section = SectionTypeEnum.Detail Then
                                                      ' Only visible fields are joined, and empty values
                                                      ' leave empty segments between the bars; for
                                                      ' example, "2|固定资产|1000||||" has the value in the
                                                      ' third slot.
                                                      pages.Last().Add(String.Join("|", rpt.Sections.Detail.Fields.Where(Function(f) f.Visible).Select(Function(f) Convert.ToString(f.Value))))
                                                  End If
                                              End Sub
        AddHandler rpt.PrintSection, onSection
        Dim doc As PrintDocument = rpt.Document
        Dim old As PrintController = doc.PrintController
        ' PreviewPrintController renders the pages in memory without sending them to a printer,
        ' and PrintSection still fires for every section it lays out.
        doc.PrintController = New PreviewPrintController
        doc.Print()
        ' The form's own controller is put back so that later printing from the form is
        ' unaffected.
        doc.PrintController = old
        ' Without removing the handler, a later print or render would keep adding lines to this
        ' list.
        RemoveHandler rpt.PrintSection, onSection
        Return pages
    End Function

    ''' <summary>
    ''' xUnit runs the constructor before each test in this class.
    ''' </summary>
    Public Sub New()
        ' The benchmark date the project-information dialog (frmPrjInfo) stores with a new project.
        G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIBenchmark") = #12/31/2025#
    End Sub

    ''' <summary>Presses OK in the next print dialog (Mono's common-dialog form) that shows; gives its title.</summary>
    Private Function AcceptPrintDialog() As Func(Of String)
        Dim title As String = Nothing
        ' This is a WinForms timer, so Tick runs on the UI thread while the modal dialog pumps
        ' messages.
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                ' The list is copied first, because pressing OK closes the dialog
                                ' and changes OpenForms during the loop.
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    ' Only framework forms with an accept button match. The
                                    ' application's own forms sit in other namespaces and are
                                    ' never pressed.
                                    If f.GetType().Namespace = "System.Windows.Forms" AndAlso f.AcceptButton IsNot Nothing Then
                                        ' The timer stops before the click so the dialog is
                                        ' accepted once only.
                                        tm.Stop()
                                        title = f.Text
                                        CType(f.AcceptButton, Button).PerformClick()
                                    End If
                                Next
                            End Sub
        tm.Start()
        ' The title is read when the function is called, so it is still Nothing if no dialog has
        ' shown by then.
        Return Function() title
    End Function

    Protected Function OpenReportCentre(ByVal intVariety As Integer) As frmReport
        ' The tests pass 1 for the 表 cost tables, 2 for market objects and 3 for income tables.
        Main.CreateChildForm(2, Nothing, intVariety, 0, 0, False, False, True)
        Application.DoEvents()
        ' Single makes the test fail if no report centre, or more than one, is open.
        Return Main.MdiChildren.OfType(Of frmReport)().Single()
    End Function

    Protected Function Preview(ByVal rpt As frmReport, ByVal strTable As String) As frmRptChild
        Dim grid As C1FlexGrid = rpt.UserCtrlDatacbf.c1FlexData
        ' Column 2 holds the table name and column 1 the key passed to the select handler. First
        ' throws if the name is not listed.
        grid.Row = Enumerable.Range(0, grid.Rows.Count).First(Function(r) CStr(grid(r, 2)) = strTable)
        ' Both dialog handlers are queued before the select call because the dialogs open modally
        ' inside that call.
        WhenShown(Of frmPrintPageSelect)(Sub(d) ClickThenClose(d, d.btnOk))
        WhenShown(Of frmPrintPageSet)(Sub(d) ClickThenClose(d, d.btnOk))
        CallPrivate(rpt, "UserCtrlDatacbf_TreeNodeSelect", grid(grid.Row, 1))
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmRptChild)().Single()
    End Function

    Private Shared Function Dump(ByVal pages As List(Of List(Of String))) As String
        ' Lines within a page are joined with ";" and pages with " / ".
        Return String.Join(" / ", pages.Select(Function(p) String.Join(";", p)))
    End Function

    <Fact>
    Public Sub ProjectPrintOfACostTableShowsItsValuesOnItsPages()
        ' Setting 账面价值 on the template's 固定资产 row makes 1000 show in that row's third printed
        ' field.
        G_DataSet.Tables("表2").Select("科目名称='固定资产'")(0)("账面价值") = 1000
        Dim frm As frmRptChild = Preview(OpenReportCentre(1), "表2")

        ' 表2 is paged after its 资产总计 row.
        Assert.Equal("1|货币资金|||||;2|固定资产|1000||||;3|资产总计||||| / 4|短期借款|||||;5|负债总计|||||;6|净资产|||||",
                     Dump(RenderPages(frm.c1rMainReport)))
        ' The preview control shows the same PrintDocument that RenderPages printed.
        Assert.Same(frm.c1rMainReport.Document, frm.ppv.Document)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub BlankFormPrintLeavesTheValuesOut()
        G_DataSet.Tables("表5").Select("科目名称='实收资本'")(0)("账面价值") = 1000
        ' Unlike OpenReportCentre, this passes True as the sixth argument, which here gives the
        ' blank-form print.
        Main.CreateChildForm(2, Nothing, 1, 0, 0, True, False, True)
        Application.DoEvents()
        Dim frm As frmRptChild = Preview(Main.MdiChildren.OfType(Of frmReport)().Single(), "表5")

        Dim text As String = Dump(RenderPages(frm.c1rMainReport))
        ' The stored value is left off the page while the row label still prints.
        Assert.DoesNotContain("1000", text)
        Assert.Contains("实收资本", text)
    End Sub

    <Fact>
    Public Sub IncomeTablePrintShowsTheForecastTable()
        Dim frm As frmRptChild = Preview(OpenReportCentre(3), "收益预测表")
        Assert.Equal("收益法-收益预测表", frm.HeadName)
        ' At least one detail line prints.
        Assert.NotEmpty(RenderPages(frm.c1rMainReport).SelectMany(Function(p) p))
    End Sub

    <Fact>
    Public Sub PreviewPagesZoomsAndShowsOneOrTwoPages()
        Dim frm As frmRptChild = Preview(OpenReportCentre(1), "表2")
        frm.ppv.Refresh()     ' the preview lays out its pages when it paints
        PressButton(frm, 5)   ' 后一页
        ' StartPage counts from zero, so 1 is 表2's second page.
        Assert.Equal(1, frm.ppv.StartPage)
        PressButton(frm, 5)   ' 表2 has two pages: stays on the last
        Assert.Equal(1, frm.ppv.StartPage)
        PressButton(frm, 4)   ' 前一页
        Assert.Equal(0, frm.ppv.StartPage)

        ' Starting from 100% shows the step size: one zoom-in gives 1.05, and two zoom-outs from
        ' there give 0.95.
        frm.ppv.Zoom = 1
        PressButton(frm, 2)   ' 放大
        Assert.Equal(1.05, frm.ppv.Zoom, 3)
        PressButton(frm, 3)   ' 缩小
        PressButton(frm, 3)
        Assert.Equal(0.95, frm.ppv.Zoom, 3)
        CallPrivate(frm, "c1cmdZoom200_Click", Nothing, Nothing)
        ' From 200% a zoom-in stays at 2.0. Below, from 25% a zoom-out stays at 0.25.
        PressButton(frm, 2)   ' no further than 200%
        Assert.Equal(2.0, frm.ppv.Zoom, 3)
        CallPrivate(frm, "c1cmdZoom25_Click", Nothing, Nothing)
        PressButton(frm, 3)
        Assert.Equal(0.25, frm.ppv.Zoom, 3)
        CallPrivate(frm, "c1cmdFitWindow_Click", Nothing, Nothing)
        Assert.True(frm.ppv.AutoZoom)
        CallPrivate(frm, "c1cmdTwoPage_Click", Nothing, Nothing)
        Assert.Equal(2, frm.ppv.Columns)
        CallPrivate(frm, "c1cmdOnePage_Click", Nothing, Nothing)
        Assert.Equal(1, frm.ppv.Columns)
    End Sub

    <Fact>
    Public Sub SecondSelectedTableFollowsOnNextPage()
        Dim rpt As frmReport = OpenReportCentre(1)
        Dim grid As C1FlexGrid = rpt.UserCtrlDatacbf.c1FlexData
        For Each name As String In {"表3", "表4"}
            grid.Row = Enumerable.Range(0, grid.Rows.Count).First(Function(r) CStr(grid(r, 2)) = name)
            ' Setting the check cell and then calling the handler does what ticking the box does.
            grid(grid.Row, G_RegInfo.intChkDagouflg) = True
            CallPrivate(rpt, "UserCtrlDatacbf_TreeNodeCheckChanged", grid(grid.Row, 1))
        Next
        ' Only the page-settings dialog is answered for a checked-table view.
        WhenShown(Of frmPrintPageSet)(Sub(d) ClickThenClose(d, d.btnOk))
        PressButton(rpt, 1)   ' 查看报表
        Dim frm As frmRptChild = Main.MdiChildren.OfType(Of frmRptChild)().Single()
        ' HeadName follows the table on the current page: the next page shows 表4's heading and
        ' going back shows 表3's again.
        Assert.Contains("货币资金", frm.HeadName)

        PressButton(frm, 5)
        Assert.Contains("短期借款", frm.HeadName)
        PressButton(frm, 4)
        Assert.Contains("货币资金", frm.HeadName)
    End Sub

    <Fact>
    Public Sub DefaultWidthsPutBackThePrintWidthsAndSaveThem()
        Dim frm As frmRptChild = Preview(OpenReportCentre(1), "表3")
        Dim bank As DataRow = G_DataSet.Tables("FieldInf").Select("FDName='开户银行'")(0)
        ' The print width is changed in memory only; the saved file still holds 120.
        bank("FDDisplayWidthPrint") = 40
        PressButton(frm, 11)  ' 默认列宽

        Assert.Equal(120, CInt(bank("FDDisplayWidthPrint")))
        ' ReadTable reads the saved project, so the restored width has been written to disk as
        ' well as to memory.
        Assert.Equal(120, CInt(ReadTable("FieldInf").Select("FDName='开户银行'")(0)("FDDisplayWidthPrint")))
    End Sub

    <Fact>
    Public Sub BalanceSheetPrintsAndItsPreviewStaysUsable()
        Main.mnuBalanceSheet.PerformClick()
        Application.DoEvents()
        Dim frm As frmRptChild = Main.MdiChildren.OfType(Of frmRptChild)().Single()
        frm.ppv.Refresh()     ' the preview lays out its page when it paints, as on screen
        Dim printed As Integer = 0
        ' Only real prints are counted. The preview rendering caused by the Refresh above uses a
        ' preview controller and is left out.
        AddHandler frm.c1rMainReport.Document.EndPrint, Sub() If Not frm.c1rMainReport.Document.PrintController.IsPreview Then printed += 1
        Dim resizes As Integer = 0
        AddHandler frm.Resize, Sub()
                                   resizes += 1
                                   ' A window laid out again without end is stopped, so the test fails instead of hanging.
                                   If resizes = 50 Then frm.WindowState = FormWindowState.Normal
                               End Sub
        Dim dialog As Func(Of String) = AcceptPrintDialog()
        PressButton(frm, 7)   ' 打印

        Assert.NotNull(dialog())
        Assert.Equal(1, printed)
        Assert.True(frm.Visible)
        ' A count of 50 or more means the guard above fired.
        Assert.InRange(resizes, 0, 49)
    End Sub

    <Fact>
    Public Sub PrintButtonPrintsTheTableWithTheChosenPrinter()
        Dim frm As frmRptChild = Preview(OpenReportCentre(1), "表5")
        Dim out As String = Path.Combine(DataDir, "out.ps")
        ' These printer settings are shared through Main, so the print button uses them. Printing
        ' to a file lets the output be checked.
        Main.GetPrinterSettings.PrintToFile = True
        Main.GetPrinterSettings.PrintFileName = out
        Dim dialog As Func(Of String) = AcceptPrintDialog()
        PressButton(frm, 7)   ' 打印: the printing runs on its own thread
        Dim t As DateTime = DateTime.Now
        ' The wait ends when the file exists and the form shows again, or after 20 seconds.
        ' Pumping messages meanwhile lets the timer accept the dialog and the print thread's
        ' windows update.
        Do Until (File.Exists(out) AndAlso frm.Visible) OrElse (DateTime.Now - t).TotalSeconds > 20
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop

        Assert.NotNull(dialog())
        Assert.True(frm.Visible)
        ' The cancel-print window must be hidden once printing has finished.
        Assert.DoesNotContain(Application.OpenForms.OfType(Of frmCancelPrint)(), Function(f) f.Visible)
        Assert.Empty(Boxes)
        ' The printed page carries the table up to its right-hand column (ghostscript comes with the CUPS PDF queue).
        Dim gs As Process = Process.Start(New ProcessStartInfo("gs", "-q -dSAFER -dBATCH -dNOPAUSE -sDEVICE=txtwrite -sOutputFile=- """ & out & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
        Dim printed As String = gs.StandardOutput.ReadToEnd()
        Assert.Contains("实收资本", printed)
        Assert.Contains("评估价值", printed)
    End Sub

    <Fact>
    Public Sub PageSubtotalOfAnIncomeTableIsTheSumOfThePageRows()
        ' Sorting by RowNo makes rows(0) and rows(1) the first two printed lines; their 第1年 values
        ' sum to 100 + 250.5 = 350.5.
        Dim rows As DataRow() = G_DataSet.Tables("收益预测表").Select("", "RowNo")
        rows(0)("第1年") = 100
        rows(1)("第1年") = 250.5
        Dim frm As frmRptChild = Preview(OpenReportCentre(3), "收益预测表")
        Dim subtotal As Object = Nothing
        ' The footer value is taken when the page footer prints, after that page's detail rows.
        AddHandler frm.c1rMainReport.PrintSection, Sub(s, e) If e.Section = SectionTypeEnum.PageFooter Then subtotal = frm.c1rMainReport.Sections.PageFooter.Fields("FldPageTotal1").Value

        ' The detail rows print Index|项目|第1年|...
        Dim page As List(Of String) = RenderPages(frm.c1rMainReport).Single()
        ' Val turns an empty 第1年 slot into 0, so only the two set rows add to the sum.
        Assert.Equal(350.5, page.Sum(Function(r) Val(r.Split("|"c)(2))))
        Assert.Equal(350.5, CDbl(subtotal))
    End Sub

    <Fact>
    Public Sub MergedRowsPrintOneWideCellAndTheRowsAfterThemKeepTheirCells()
        ' 收入 and 成本 of 收益录入表 are merged rows (special row type 7), 利润 is not.
        Dim rs As Object = G_DataSet.Tables("Receipts_Inf").Select("RSName='收益录入表'")(0)("RSUID")
        ' Sorted by RWNo, the first two rows are 收入 and 成本.
        Dim rowInf As DataRow() = G_DataSet.Tables("Receipts_RowInf").Select("RSUID='" & rs.ToString() & "'", "RWNo")
        rowInf(0)("RWSpecialRow") = 7
        rowInf(1)("RWSpecialRow") = 7
        Dim frm As frmRptChild = Preview(OpenReportCentre(3), "收益录入表")
        Dim fields As Fields = frm.c1rMainReport.Sections.Detail.Fields
        Dim printed As New List(Of String)
        AddHandler frm.c1rMainReport.PrintSection, Sub(s, e)
                                                       ' Each line records the label, field 2's width over
                                                       ' field 1's, rounded, and field 3's border. A merged
                                                       ' row widens field 2 to span the rest; with 7 fields
                                                       ' the ratio is 5.
                                                       If e.Section = SectionTypeEnum.Detail Then printed.Add(fields(1).Value & ":" & Math.Round(fields(2).Width / fields(1).Width) & ":" & fields(3).BorderStyle.ToString())
                                                   End Sub
        ' RenderPages adds its own handler, so both handlers run for every section.
        RenderPages(frm.c1rMainReport)

        ' The merged cell spans the third field and the ones after it, however often the report was
        ' printed before; the other rows keep one width and their borders. (收入's child rows print as 收入.)
        Dim n As Integer = fields.Count - 2
        ' Lines for new child rows are dropped, leaving one line for each of the three rows.
        Assert.Equal({"收入:" & n & ":Transparent", "成本:" & n & ":Transparent", "利润:1:Solid"}, printed.Where(Function(p) Not p.StartsWith("新增子项目")).ToArray())
    End Sub

    <Fact>
    Public Sub SubtotalAndTotalOfACostTableAreTheSumsOfItsRows()
        ' Two rows are added with only 账面价值 set, and 100 + 250.5 = 350.5.
        For Each v As Double In {100, 250.5}
            Dim dr As DataRow = G_DataSet.Tables("表3").NewRow()
            dr("COSRowID") = Guid.NewGuid()
            dr("COSRowNo") = G_DataSet.Tables("表3").Rows.Count + 1
            dr("账面价值") = v
            G_DataSet.Tables("表3").Rows.Add(dr)
        Next
        Dim frm As frmRptChild = Preview(OpenReportCentre(1), "表3")
        Dim sums As Double() = Nothing
        ' Both footer values are read as the page footer prints. With a single page, the page
        ' subtotal and the grand total are equal.
        AddHandler frm.c1rMainReport.PrintSection, Sub(s, e) If e.Section = SectionTypeEnum.PageFooter Then sums = {"FldPageTotal2", "FldTotal2"}.Select(Function(f) CDbl(frm.c1rMainReport.Sections.PageFooter.Fields(f).Value)).ToArray()

        ' The detail rows print Index|开户银行|账面价值|...; the footer's 小计 and 合计 rows sum 账面价值.
        Dim page As List(Of String) = RenderPages(frm.c1rMainReport).Single()
        Assert.Equal(350.5, page.Sum(Function(r) Val(r.Split("|"c)(2))))
        Assert.Equal({350.5, 350.5}, sums)
    End Sub

    <Fact>
    Public Sub PrinterSettingsDialogKeepsTheChoice()
        Dim dialog As Func(Of String) = AcceptPrintDialog()
        ' Presetting SomePages means the later AllPages result can only come from the dialog's OK
        ' being stored.
        Main.GetPrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages
        Main.mnuPrintDialog.PerformClick()

        Assert.NotNull(dialog())
        Assert.Equal(Drawing.Printing.PrintRange.AllPages, Main.GetPrinterSettings.PrintRange)
        ' The chosen printer is the first installed printer.
        Assert.Equal(Drawing.Printing.PrinterSettings.InstalledPrinters(0), Main.GetPrinterSettings.PrinterName)
    End Sub
    <Fact>
    Public Sub PageSetupSetsTheReportMargins()
        Dim frm As frmRptChild = Preview(OpenReportCentre(1), "表5")
        ' Margins are in hundredths of an inch: 0.8 inch left and right, 0.6 inch top and bottom.
        frm.c1rMainReport.Document.DefaultPageSettings.Margins = New Drawing.Printing.Margins(80, 80, 60, 60)
        Dim dialog As Func(Of String) = AcceptPrintDialog()
        PressButton(frm, 6)   ' 页面设置

        ' The report is laid out again with the margins the dialog stored (hundredths of an inch).
        Dim m As Drawing.Printing.Margins = frm.c1rMainReport.Document.DefaultPageSettings.Margins
        Assert.NotNull(dialog())
        ' OK on unchanged margins keeps them (Mono's dialog rounds them to whole millimetres).
        Assert.InRange(m.Left, 78, 80)
        Assert.InRange(m.Top, 58, 60)
        ' The report layout uses twips, 1440 to the inch, so a left margin of 80 becomes 1152.
        Assert.Equal(1440 * m.Left / 100, frm.c1rMainReport.Layout.MarginLeft, 1)
        Assert.Equal(1440 * m.Top / 100, frm.c1rMainReport.Layout.MarginTop, 1)
        ' 720 twips is half an inch, so the layout is not left at that margin.
        Assert.NotEqual(720.0, frm.c1rMainReport.Layout.MarginLeft, 1)
    End Sub
    <Fact>
    Public Sub WidthsSetInTheWidthWindowAreSavedAndWidenThePreviewColumn()
        Dim frm As frmRptChild = Preview(OpenReportCentre(1), "表3")
        ' Widening 开户银行 must raise this ratio by more than half once the preview is refreshed.
        Dim ratio As Func(Of Double) = Function() frm.c1rMainReport.Sections.Detail.Fields("FldDetailCol1").Width / frm.c1rMainReport.Sections.Detail.Fields("FldDetailCol2").Width
        Dim before As Double = ratio()
        PressButton(frm, 9)   ' 列宽调整
        Dim w As FrmWidthChild = Main.MdiChildren.OfType(Of FrmWidthChild)().Single()
        Dim g As C1FlexGrid = w.cfgTableData
        ' Row 0 holds the column names, and column 0 is skipped.
        Dim c As Integer = Enumerable.Range(1, g.Cols.Count - 1).First(Function(i) CStr(g(0, i)) = "开户银行")
        g.Cols(c).Width = 240
        ' The handler is called directly, as a drag of the column edge would raise it.
        CallPrivate(w, "cfgTableData_AfterResizeColumn", g, New RowColEventArgs(0, c))
        PressButton(w, 1)     ' 保存: refused in the demo
        ' In the demo, 保存 only shows the demo message and leaves the saved width at 120.
        Assert.Equal({MSG_DEMO_VERSION}, Boxes.ToArray())
        Assert.Equal(120, CInt(ReadTable("FieldInf").Select("FDName='开户银行'")(0)("FDDisplayWidthPrint")))
        ' What 保存 does once the licence check passes.
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet.Tables("FieldInf")))
        Assert.Equal(240, CInt(ReadTable("FieldInf").Select("FDName='开户银行'")(0)("FDDisplayWidthPrint")))

        ' Refreshing lays the report out again with the stored widths.
        PressButton(frm, 10)  ' 刷新
        Assert.True(ratio() > before * 1.5)
    End Sub
    <Fact>
    Public Sub MarketObjectPrintShowsItsCalculationTable()
        Main.mnuEvaluateMAR.PerformClick()
        Application.DoEvents()
        ' The guide handler is queued before the button press that opens it modally. It names the
        ' object, picks the first species and steps through the remaining pages.
        WhenShown(Of frmTMar_AddObjGuide)(Sub(dlg)
                                              dlg.txtObjName.Text = "商铺A"
                                              dlg.btnNext.PerformClick()
                                              dlg.cbxSelSpecies.SelectedIndex = 0
                                              dlg.btnNext.PerformClick()
                                              dlg.btnNext.PerformClick()
                                              dlg.btnNext.PerformClick()
                                          End Sub)
        PressButton(Main.MdiChildren.OfType(Of frmTrial_Market)().Single(), 3)  ' 添加评估对象
        ' The trial form is closed so that later lookups see only the report windows.
        Main.MdiChildren.OfType(Of frmTrial_Market)().Single().Close()

        Dim frm As frmRptChild = Preview(OpenReportCentre(2), "商铺A")
        Assert.Equal("商铺A  项目预览", frm.HeadName)
        Dim text As String = Dump(RenderPages(frm.c1rMainReport))
        Assert.StartsWith("1|交易价格|", text)
        ' Row 8 of the calculation table prints three equal weights.
        Assert.Contains("8|权重|0.33|0.33|0.33", text)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub IncomeTabListsTheIncomeTablesAndDropsTheCostPicks()
        Dim rpt As frmReport = OpenReportCentre(1)
        Dim grid As C1FlexGrid = rpt.UserCtrlDatacbf.c1FlexData
        grid.Row = Enumerable.Range(0, grid.Rows.Count).First(Function(r) CStr(grid(r, 2)) = "表3")
        grid(grid.Row, G_RegInfo.intChkDagouflg) = True
        CallPrivate(rpt, "UserCtrlDatacbf_TreeNodeCheckChanged", grid(grid.Row, 1))
        ' Switching to the income tab lists the income tables and drops the 表3 tick.
        CallPrivate(rpt, "UserCtlshotData_Button_Click", 3)   ' 收益法报表
        Assert.Contains(Enumerable.Range(0, grid.Rows.Count), Function(r) CStr(grid(r, 2)) = "收益预测表")
        PressButton(rpt, 1)   ' 查看报表
        Assert.Empty(Main.MdiChildren.OfType(Of frmRptChild)())
        ' With nothing ticked, 查看报表 shows this prompt and opens no preview.
        Assert.Equal({"请选择要查看的报表！"}, Boxes)
    End Sub
End Class
