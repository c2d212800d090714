Imports C1.ZenraFen

''' <summary>
''' The Excel jobs of the data menu, from behind the licence check: the main window starts as
''' basSubMain.main starts it (no key: demo version), a project is made through 新建项目 with its
''' dialogs answered, and each test calls what the menu handler runs once the check has passed.
''' Files are read and changed with C1XLBook, as a user would fill them in Excel.
''' </summary>
Public Class ExcelIOTests
    Inherits ProjectFixture

    ''' <summary>
    ''' The program decrypts each data file to %TEMP%\~name, shared with other processes: this test
    ''' process takes a temporary folder of its own, before the runtime first reads TMPDIR.
    ''' </summary>
    Shared Sub New()
        Dim dir As String = Environment.GetEnvironmentVariable("TMPDIR")
        dir = Path.Combine(If(String.IsNullOrEmpty(dir), "/tmp", dir), "xl" & Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("TMPDIR", dir)
    End Sub

    Public Sub New()
        MyBase.New(False)
        BoxAnswer = DialogResult.Yes
        ' The working directory holds the export templates WELSALIA reads from it, copied from bin/
        ' so that other test runs there cannot change them.
        For Each strFile As String In {"申报表---宏模版.xls", "上报表---宏模版.xls"}
            File.Copy(Path.Combine(BinDir, strFile), Path.Combine(DataDir, strFile))
        Next
    End Sub

    ''' <summary>A copy of an export template, as the menu handler makes before it exports.</summary>
    Private Function CopyTemplate(ByVal strTemplate As String) As String
        Dim strFile As String = Path.Combine(DataDir, Guid.NewGuid().ToString("N") & ".xls")
        File.Copy(Path.Combine(Environment.CurrentDirectory, strTemplate), strFile)
        Return strFile
    End Function

    Private Shared Function Book(ByVal strFile As String) As C1XLBook
        Dim b As New C1XLBook()
        b.Load(strFile)
        Return b
    End Function

    Private Shared Function SheetNames(ByVal b As C1XLBook) As String()
        Return Enumerable.Range(0, b.Sheets.Count).Select(Function(i) b.Sheets(i).Name).ToArray()
    End Function

    ''' <summary>A row of a fixed-row table by its number (表2: 1 货币资金, 3 资产总计, 4 短期借款; 表5: 3 所有者权益合计).</summary>
    Private Shared Function TableRow(ByVal strTable As String, ByVal intRowNo As Integer) As DataRow
        Return G_DataSet.Tables(strTable).Select("COSRowNo=" & intRowNo).Single()
    End Function

    ''' <summary>Every field of the tables on the declaration form (the template marks only the name and book value).</summary>
    Private Shared Sub DeclareFields(ByVal ParamArray strTables() As String)
        For Each strTable As String In strTables
            Dim gdTB As Guid = CType(G_DataSet.Tables("TableInf").Select("TBUName='" & strTable & "'")(0)("TBUID"), Guid)
            For Each r As DataRow In G_DataSet.Tables("FieldInf").Select("TBUID='" & gdTB.ToString() & "'")
                r("FDForDeclare") = 1
            Next
        Next
    End Sub

    <Fact>
    Public Sub DeclarationFormsExportAndFilledFormsImportWithRecalculation()
        NewProject("P01", "P01公司评估")
        DeclareFields("表3", "表5")
        Dim strFile As String = CopyTemplate("申报表---宏模版.xls")

        Assert.Equal(0, ToExcelDeclare(strFile, G_DataSet, New ArrayList({"表3", "表5"})))

        Dim b As C1XLBook = Book(strFile)
        Assert.Equal({"报表封面", "表3", "表5", FORMULABAK_SHEET_NAME}, SheetNames(b))
        Assert.Equal("VelsaniaZCPG_SBB", b.Sheets(0)(0, 2).Value)
        Assert.Equal("P01公司评估", b.Sheets(0)(6, 1).Value)
        Dim s3 As XLSheet = b.Sheets("表3")
        Assert.Equal({"序号", "开户银行", "账面价值", "调整后账面值", "评估价值"}, Enumerable.Range(0, 5).Select(Function(c) CStr(s3(6, c).Value)).ToArray())
        Assert.Equal("实收资本", b.Sheets("表5")(7, 1).Value)
        ' Rows 1 and 2 carry the table and field ids for the import, hidden from the client.
        Assert.Equal({False, False, True}, {s3.Rows(0).Visible, s3.Rows(1).Visible, s3.Rows(6).Visible})

        ' Filled in as the client would: two bank accounts, and the capital of 表5.
        s3(7, 1).Value = "工商银行" : s3(7, 2).Value = 100.0 : s3(7, 3).Value = 100.0 : s3(7, 4).Value = 120.0
        s3(8, 1).Value = "农业银行" : s3(8, 2).Value = 50.0 : s3(8, 3).Value = 50.0 : s3(8, 4).Value = 55.0
        b.Sheets("表5")(7, 2).Value = 300.0
        b.Save(strFile)

        ' What PreDataIn runs once the check has passed.
        Assert.Equal(0, FromExcelFile(strFile, G_DataSet))
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
        CaculateAllTable(CACULATE_MENTHOD_SB, "")
        Assert.Equal({"工商银行", "农业银行"}, G_DataSet.Tables("表3").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("开户银行"))).ToArray())
        Assert.Equal(150.0, CDbl(TableRow("表2", 1)("账面价值")))
        Assert.Equal(175.0, CDbl(TableRow("表2", 3)("评估价值")))
        Assert.Equal(300.0, CDbl(TableRow("表5", 3)("账面价值")))
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>Rows typed into a detail table and saved with 全部保存 (what it does once the check passes).</summary>
    Private Sub AddDetailRows(ByVal strTable As String, ByVal ParamArray rows()() As Object)
        For Each values() As Object In rows
            Dim r As DataRow = G_DataSet.Tables(strTable).NewRow()
            r("COSRowID") = Guid.NewGuid()
            r("COSRowNo") = G_DataSet.Tables(strTable).Rows.Count + 1
            For i As Integer = 0 To values.Length - 1
                r(i + 2) = values(i)
            Next
            G_DataSet.Tables(strTable).Rows.Add(r)
        Next
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
        CaculateAllTable(CACULATE_MENTHOD_HB, "")
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
    End Sub

    ''' <summary>What ImportCosData(0) runs once the check has passed and the file is chosen; the
    ''' table list it shows is confirmed as offered.</summary>
    Private Function ImportDetailTables(ByVal strFile As String) As Integer
        WhenShown(Of frmTableSelect)(Sub(f) f.btnOk.PerformClick())
        Dim tmpDs As New DataSet
        Assert.Equal(0, GetTableData(G_ProjectFileName, tmpDs, New ArrayList({"TableInf", "FieldInf"})))
        Dim intRet As Integer = ImportExcelFile(strFile, tmpDs)
        If intRet <> 0 Then Return intRet
        Assert.Equal(0, SavePrj(G_ProjectFileName, tmpDs, Nothing))
        Dim arrTables As New ArrayList
        For Each t As DataTable In tmpDs.Tables
            If t.TableName <> "TableInf" AndAlso t.TableName <> "FieldInf" Then
                G_DataSet.Tables.Remove(t.TableName)
                arrTables.Add(t.TableName)
            End If
        Next
        Assert.Equal(0, GetTableData(G_ProjectFileName, G_DataSet, arrTables))
        G_DataSet.AcceptChanges()
        CalcWXHImportZZLCol(arrTables)
        CaculateAllTable(CACULATE_MENTHOD_HB, "")
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
        Return 0
    End Function

    <Fact>
    Public Sub DetailTablesExportWithTheirDataAndChangedFileImportsWithRecalculation()
        NewProject("P01", "P01公司评估")
        AddDetailRows("表3", New Object() {"工商银行", 100.0, 100.0, 120.0}, New Object() {"农业银行", 50.0, 50.0, 55.0})
        AddDetailRows("表4", New Object() {"建设银行", 80.0, 80.0, 80.0})
        Dim strFile As String = CopyTemplate("申报表---宏模版.xls")

        ' What frmTableSelect (明细表导出 → 成本法) runs for the ticked tables and the chosen file.
        Assert.Equal(0, ToExcelFile(strFile, G_DataSet, New ArrayList({"表3", "表4"}), 0))

        Dim b As C1XLBook = Book(strFile)
        Assert.Equal({"报表封面", "表3", "表4"}, SheetNames(b))
        Assert.Equal("VelsaniaZCPG_MXB", b.Sheets(0)(0, 2).Value)
        Dim s3 As XLSheet = b.Sheets("表3")
        Assert.Equal({"工商银行", "100", "120"}, {s3(7, 1).Value, s3(7, 2).Value, s3(7, 4).Value}.Select(Function(v) CStr(v)).ToArray())
        Assert.Equal("农业银行", s3(8, 1).Value)
        Assert.Equal("建设银行", b.Sheets("表4")(7, 1).Value)

        ' Changed in the file: one appraised value, and a third account.
        s3(7, 4).Value = 130.0
        s3(9, 1).Value = "中国银行" : s3(9, 2).Value = 10.0 : s3(9, 3).Value = 10.0 : s3(9, 4).Value = 10.0
        b.Save(strFile)

        Assert.Equal(0, ImportDetailTables(strFile))

        Assert.Equal({"工商银行", "农业银行", "中国银行"}, G_DataSet.Tables("表3").Select("", "COSRowNo").Select(Function(r) CStr(r("开户银行"))).ToArray())
        Assert.Equal(130.0, CDbl(G_DataSet.Tables("表3").Select("COSRowNo=1")(0)("评估价值")))
        Assert.Equal(195.0, CDbl(TableRow("表2", 1)("评估价值")))
        Assert.Equal(80.0, CDbl(TableRow("表2", 4)("账面价值")))
        ' The sums as saved in the project file, whose rows were saved before with a rate of 0/0.
        Dim t2 As DataTable = ReadTable("表2")
        Assert.Equal(195.0, CDbl(t2.Select("COSRowNo=1")(0)("评估价值")))
        Assert.Equal(80.0, CDbl(t2.Select("COSRowNo=4")(0)("账面价值")))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub IncomeTableGridExportsToAWorkbook()
        NewProject("P01", "P01公司评估")
        Main.mnuProceed.PerformClick()
        Application.DoEvents()
        Dim lst As frmData = Main.MdiChildren.OfType(Of frmData)().Single()
        PressButton(lst, 1)  ' 全选
        PressButton(lst, 3)  ' 打开所选表
        Dim frm As FrmReceiptData = Main.MdiChildren.OfType(Of FrmReceiptData)().Single(Function(f) f.HeadName = "收益预测表")
        frm.cfgTableData(1, 3) = 1200.0
        Dim strFile As String = Path.Combine(DataDir, "收益预测表.xls")

        ' What 导出 runs once the file is chosen.
        Assert.Equal(0, CInt(CallPrivate(frm, "ExportDataToXls", strFile)))

        Dim s As XLSheet = Book(strFile).Sheets(0)
        Assert.Equal("收益预测表", s.Name)
        Assert.Equal({"项目", "第1年", "第2年"}, Enumerable.Range(1, 3).Select(Function(c) CStr(s(6, c).Value)).ToArray())
        Assert.Equal({"营业收入", "营业成本", "营业利润"}, Enumerable.Range(7, 3).Select(Function(r) CStr(s(r, 1).Value)).ToArray())
        Assert.Equal(1200.0, CDbl(s(7, 2).Value))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub MergedProjectSumsTheDetailRowsOfBothAfterRecalculation()
        NewProject("P01", "P01公司评估")
        AddDetailRows("表3", New Object() {"工商银行", 100.0, 100.0, 120.0})
        AddDetailRows("表4", New Object() {"交通银行", 20.0, 20.0, 20.0})
        NewProject("P02", "P02公司评估")
        AddDetailRows("表3", New Object() {"农业银行", 50.0, 50.0, 55.0})
        AddDetailRows("表4", New Object() {"建设银行", 80.0, 80.0, 80.0})
        Main.mnuClosePrj.PerformClick()
        Application.DoEvents()
        Boxes.Clear()

        ' What UnitePrj runs once the check has passed: the merge dialog (new number, both
        ' projects), the new project's information, then recalculation and save.
        WhenShown(Of frmUnionPrj)(Sub(f)
                                      f.txtPrjNo.Text = "P03"
                                      f.lsbPrjList.SetSelected(f.lsbPrjList.Items.IndexOf("P01"), True)
                                      f.lsbPrjList.SetSelected(f.lsbPrjList.Items.IndexOf("P02"), True)
                                      f.btnOk.PerformClick()
                                  End Sub)
        WhenShown(Of frmPrjInfo)(Sub(f)
                                     f.txtPI_SubjectName.Text = "合并评估"
                                     f.txtPI_Evaluater.Text = "张三,李四"
                                     f.btnOk.PerformClick()
                                 End Sub)
        Assert.Equal(DialogResult.OK, New frmUnionPrj(2).ShowDialog())
        CreateFormularIndexTable(G_DataSet)
        CreateReFormularIndexTable(G_DataSet)
        G_DataSet.AcceptChanges()
        CaculateAllTable(CACULATE_MENTHOD_HB, "")
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))

        Assert.Equal(DataFile("P03"), G_ProjectFileName)
        ' The sums as saved in the project file.
        Dim ds As New DataSet
        Assert.Equal(0, GetTableData(G_ProjectFileName, ds, New ArrayList({"表2", "表3"})))
        Dim r1 As DataRow = ds.Tables("表2").Select("COSRowNo=1").Single()
        Assert.Equal({150.0, 175.0}, {CDbl(r1("账面价值")), CDbl(r1("评估价值"))})
        Assert.Equal(100.0, CDbl(ds.Tables("表2").Select("COSRowNo=4").Single()("账面价值")))
        ' Each source project's rows follow a note row with its name (the question was answered yes).
        Assert.Equal({"P01公司评估", "工商银行", "P02公司评估", "农业银行"}, ds.Tables("表3").Select("", "COSRowNo").Select(Function(r) CString(r("开户银行"), "")).ToArray())
        Assert.Equal({"是否需要在新项目中添加注释行说明？"}, Boxes.ToArray())
    End Sub

    <Fact>
    Public Sub MergeDialogListsTheGoodProjectBesideOneWithoutTemplateRow()
        NewProject("P01", "P01公司评估")
        NewProject("P02", "P02公司评估")
        Main.mnuClosePrj.PerformClick()
        Application.DoEvents()
        ' P02 loses its TemplateInf row.
        Dim ds As New DataSet
        Assert.Equal(0, GetTableData(DataFile("P02"), ds, New ArrayList({"TemplateInf"})))
        For Each r As DataRow In ds.Tables("TemplateInf").Select()
            r.Delete()
        Next
        Assert.Equal(0, SavePrj(DataFile("P02"), ds, {"TemplateInf"}))
        Boxes.Clear()

        Dim listed As String() = Nothing
        Dim result As DialogResult
        WhenShown(Of frmUnionPrj)(Sub(f)
                                      listed = f.lsbPrjList.Items.Cast(Of String)().ToArray()
                                      f.btnCancel.PerformClick()
                                  End Sub)
        ' An error the dialog lets out is noted, in place of the window that would wait for the user.
        Dim noteError As Threading.ThreadExceptionEventHandler = Sub(s, e) Boxes.Add(e.Exception.Message)
        AddHandler Application.ThreadException, noteError
        Try
            result = New frmUnionPrj(2).ShowDialog()
        Finally
            RemoveHandler Application.ThreadException, noteError
        End Try
        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal({"P01"}, listed)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub SubmissionWorkbookCarriesTheSummaryAndDetailTables()
        NewProject("P01", "P01公司评估")
        AddDetailRows("表3", New Object() {"工商银行", 100.0, 100.0, 120.0})
        Dim strFile As String = CopyTemplate("上报表---宏模版.xls")

        ' What frmTableSelect (上报表导出) runs for the ticked tables and the chosen file.
        Assert.Equal(0, ToExcelFile(strFile, G_DataSet, New ArrayList({"表1", "表2", "表3"}), 4))

        Dim b As C1XLBook = Book(strFile)
        Assert.Equal({"报表封面", "表1", "表2", "表3"}, SheetNames(b))
        Assert.Equal("资产评估1.54 上报表", b.Sheets(0)(2, 0).Value)
        Assert.Equal("P01公司评估", b.Sheets(0)(6, 1).Value)
        ' Row n of a table is sheet row 7 + n; its fields follow the serial number column.
        Dim s2 As XLSheet = b.Sheets("表2")
        Assert.Equal({"序号", "科目名称", "账面价值", "调整后账面值", "评估价值"}, Enumerable.Range(0, 5).Select(Function(c) CStr(s2(6, c).Value)).ToArray())
        Assert.Equal({100.0, 120.0}, {CDbl(s2(7, 2).Value), CDbl(s2(7, 4).Value)})
        Assert.Equal({100.0, 120.0}, {CDbl(b.Sheets("表1")(7, 2).Value), CDbl(b.Sheets("表1")(7, 4).Value)})
        Assert.Equal("工商银行", b.Sheets("表3")(7, 1).Value)
        ' 表2's second page repeats the header rows.
        Assert.Equal("共 2 页 第 2 页", s2(51, 7).Value)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub ImportsRefuseAWrongWorkbookAndLeaveTheProjectAsItWas()
        NewProject("P01", "P01公司评估")
        AddDetailRows("表3", New Object() {"工商银行", 100.0, 100.0, 120.0})
        Dim strDetail As String = CopyTemplate("申报表---宏模版.xls")
        Assert.Equal(0, ToExcelFile(strDetail, G_DataSet, New ArrayList({"表3"}), 0))
        DeclareFields("表3")
        Dim strDeclare As String = CopyTemplate("申报表---宏模版.xls")
        Assert.Equal(0, ToExcelDeclare(strDeclare, G_DataSet, New ArrayList({"表3"})))

        ' Each import reads the other's workbook; then a declaration file of another template,
        ' and one whose cover sheet is gone.
        Assert.Equal(1, FromExcelFile(strDetail, G_DataSet))
        Assert.Equal(1, ImportExcelFile(strDeclare, New DataSet))
        Dim b As C1XLBook = Book(strDeclare)
        b.Sheets(1)(1, 0).Value = Guid.NewGuid().ToString()
        b.Save(strDeclare)
        Assert.Equal(1, FromExcelFile(strDeclare, G_DataSet))
        b.Sheets(0).Name = "封面"
        b.Save(strDeclare)
        Assert.Equal(-1, FromExcelFile(strDeclare, G_DataSet))

        Assert.Equal({"并非申报表格式的Excel文件，不允许导入！", "并非明细表格式的Excel文件，不允许导入！",
                      "申报表文件导入失败：不同模版之间不允许导入 ！", "在导入申报表文件时请不要试图打开任何Excel文件！"}, Boxes.ToArray())
        Assert.Equal({"工商银行"}, G_DataSet.Tables("表3").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("开户银行"))).ToArray())
    End Sub

    <Fact>
    Public Sub HiddenFinanceImportReadsTheFirstSheetIntoTheChosenTable()
        NewProject("P01", "P01公司评估")
        Assert.False(Main.mnuFinanceDataIn.Visible)
        Assert.False(Main.mnuImportGZDG.Visible)
        Dim strFile As String = Path.Combine(DataDir, "财务.xls")
        Dim src As New C1XLBook()
        Dim s As XLSheet = src.Sheets(0)
        s(0, 0).Value = "银行" : s(0, 1).Value = "余额"
        s(1, 0).Value = "工商银行" : s(1, 1).Value = 100.0
        s(2, 0).Value = "农业银行" : s(2, 1).Value = 50.0
        src.Save(strFile)

        ' What DataImprt.xlsDataImport opens once the file and the table (表3) are chosen.
        Dim xl As New Excel.Application()
        WhenShown(Of FrmExceltoAccess)(Sub(f)
                                           f.C1FlexGrid1(1, 1) = "银行"
                                           f.C1FlexGrid1(2, 1) = "余额"
                                           ClickThenClose(f, f.btnImportAccess)
                                       End Sub)
        Assert.Equal(DialogResult.OK, New FrmExceltoAccess("表3", strFile, xl.Workbooks.Open(strFile)).ShowDialog())

        Dim ds As New DataSet
        Assert.Equal(0, GetTableData(G_ProjectFileName, ds, New ArrayList({"表3"})))
        Assert.Equal({"工商银行", "农业银行"}, ds.Tables("表3").Select("", "COSRowNo").Select(Function(r) CStr(r("开户银行"))).ToArray())
        Assert.Equal({100.0, 50.0}, ds.Tables("表3").Select("", "COSRowNo").Select(Function(r) CDbl(r("账面价值"))).ToArray())
        Assert.Equal({"导入数据成功！"}, Boxes.ToArray())
    End Sub

    <Fact>
    Public Sub HiddenWorkingPaperImportWarnsWithoutItsLinkDatabase()
        NewProject("P01", "P01公司评估")
        G_RegInfo.strIESysRunPath = DataDir
        ' Shown as mnuImportGZDG_Click shows it, without waiting on it.
        Dim f As New frmImpZCPG()
        f.Show()
        Application.DoEvents()

        Assert.Equal({"未能找到工作底稿和资产评估的关联数据库！"}, Boxes.ToArray())
        Assert.Equal(0, f.lstPrjList.Items.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub IncomeTablesExportAndChangedFileImports()
        NewProject("P01", "P01公司评估")
        Dim tbl As DataTable = G_DataSet.Tables("收益预测表")
        tbl.Select("", "RowNo")(0)("第1年") = 1200.0
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
        Dim strFile As String = CopyTemplate("申报表---宏模版.xls")

        ' What frmTableSelect (明细表导出 → 收益法) runs for the ticked tables and the chosen file.
        Assert.Equal(0, ToExcelFile_Income(strFile, New ArrayList({"收益预测表"})))

        Dim b As C1XLBook = Book(strFile)
        Assert.Equal({"报表封面", "收益预测表"}, SheetNames(b))
        Dim s As XLSheet = b.Sheets(1)
        Dim intRow As Integer = Enumerable.Range(0, s.Rows.Count).First(Function(r) CString(s(r, 1).Value, "") = "营业收入")
        Dim intCol As Integer = Enumerable.Range(0, s.Columns.Count).First(Function(c) CString(s(6, c).Value, "") = "第1年")
        Assert.Equal(1200.0, CDbl(s(intRow, intCol).Value))
        s(intRow, intCol).Value = 1500.0
        b.Save(strFile)

        ' What ImportCosData(1) runs once the check has passed and the file is chosen.
        WhenShown(Of frmTableSelect)(Sub(f) f.btnOk.PerformClick())
        Assert.Equal(0, ImportExcelFile_Income(strFile))

        Assert.Equal(1500.0, CDbl(G_DataSet.Tables("收益预测表").Select("", "RowNo")(0)("第1年")))
    End Sub

    <Fact>
    Public Sub HiddenFinanceImportTakesTheChosenOneOfTwoEqualHeaders()
        NewProject("P01", "P01公司评估")
        Dim strFile As String = Path.Combine(DataDir, "财务.xls")
        Dim src As New C1XLBook()
        Dim s As XLSheet = src.Sheets(0)
        s(0, 0).Value = "银行" : s(0, 1).Value = "余额" : s(0, 2).Value = "余额"
        s(1, 0).Value = "工商银行" : s(1, 1).Value = 100.0 : s(1, 2).Value = 120.0
        src.Save(strFile)

        ' The second 余额 column is listed under its column number.
        Dim xl As New Excel.Application()
        WhenShown(Of FrmExceltoAccess)(Sub(f)
                                           f.C1FlexGrid1(1, 1) = "银行"
                                           f.C1FlexGrid1(2, 1) = "余额"
                                           f.C1FlexGrid1(3, 1) = "余额(3)"
                                           ClickThenClose(f, f.btnImportAccess)
                                       End Sub)
        Assert.Equal(DialogResult.OK, New FrmExceltoAccess("表3", strFile, xl.Workbooks.Open(strFile)).ShowDialog())

        Dim ds As New DataSet
        Assert.Equal(0, GetTableData(G_ProjectFileName, ds, New ArrayList({"表3"})))
        Dim r As DataRow = ds.Tables("表3").Rows(0)
        Assert.Equal({100.0, 120.0}, {CDbl(r("账面价值")), CDbl(r("调整后账面值"))})
    End Sub
End Class
