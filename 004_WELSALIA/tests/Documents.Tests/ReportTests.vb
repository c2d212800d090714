Imports C1.Win.C1FlexGrid

''' <summary>
''' 评估报告生成 (frmDoc) on a project made from the shipped template. The job sits behind the
''' licence check, so the tests open the window the way its handler does once the check has passed.
''' </summary>
Public Class ReportTests
    Inherits ProjectFixture

    ''' <summary>
    ''' Button indexes passed to frmDoc_Button_Click. The gaps (7, 9, 12) are buttons these tests
    ''' never press. The template-editor test passes the same indexes to frmModel's handler of the
    ''' same name.
    ''' </summary>
    Private Const BTN_ADD As Integer = 1, BTN_DEL As Integer = 2, BTN_EDIT As Integer = 3, BTN_DOC As Integer = 4, BTN_TEMPLATE As Integer = 5
    Private Const BTN_VARIABLE As Integer = 6, BTN_BACKUP As Integer = 8, BTN_OUTPUT As Integer = 10, BTN_FOLDER_REPORT As Integer = 11, BTN_UPDATE As Integer = 13

    ''' <summary>
    ''' The document folder is set under the data folder before the window is made, because the
    ''' tests later look for templates at Document\Tem\新会计制度 there. Single fails the test unless
    ''' exactly one frmDoc is open.
    ''' </summary>
    Private Function OpenDoc() As frmDoc
        G_RegInfo.strDocumentPath = Path.Combine(DataDir, "Document")
        Main.CreateChildForm(FORMSTYLE.Reassessment, Nothing, 0, 0, 0, False, False, True)
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmDoc)().Single()
    End Function

    ''' <summary>
    ''' Find searches nested controls too, and the first match is taken. It accepts any Form because
    ''' frmModel's grid has the same name.
    ''' </summary>
    Private Shared Function Grid(ByVal f As Form) As C1FlexGrid
        Return CType(f.Controls.Find("cfgDoc_Temp_Var", True)(0), C1FlexGrid)
    End Function

    ''' <summary>Restores the system sample into the template folder and selects its report row.</summary>
    Private Function OpenDocWithSample() As frmDoc
        Dim f As frmDoc = OpenDoc()
        ' Answers the restore confirmation with yes, so that 复原 goes ahead.
        BoxAnswer = DialogResult.Yes
        ' The template list is shown before 复原 so that the restore acts on the sample. 报告 then
        ' switches to the report list, whose first row names the report to be made.
        CallPrivate(f, "frmDoc_Button_Click", BTN_TEMPLATE)
        CallPrivate(f, "frmDoc_Button_Click", BTN_BACKUP)
        CallPrivate(f, "frmDoc_Button_Click", BTN_DOC)
        ' Row 0 is the header, so row 1 is the first entry. Column 2 holds the file name that
        ' ReportFile reads.
        Grid(f).Select(1, 2)
        ' Drops the restore messages, so each caller's assertions on Boxes see only what follows.
        Boxes.Clear()
        Return f
    End Function

    Private Function ReportFile(ByVal f As Form) As String
        ' The report path is the data folder, then Doc, then the project file name without its
        ' extension, then the trimmed name in row 1 column 2. For example, a project file 项目.dat
        ' and a listed name 报告.doc give Doc\项目\报告.doc.
        Return Path.Combine(DataDir, "Doc", Path.GetFileNameWithoutExtension(G_ProjectFileName), CStr(Grid(f)(1, 2)).Trim())
    End Function

    <Fact>
    Public Sub RegenerationKeepsTheUsersEditsAndTakesNewValues_ExportCopiesAndDeleteRemovesTheReport()
        ' Values written to the project row of G_DataSet are what generation puts into the report.
        ' The client is changed again after the first generation.
        Dim info As DataRow = G_DataSet.Tables("INF_ProjectInf").Rows(0)
        info("PIClient") = "华东控股公司"
        Dim f As frmDoc = OpenDocWithSample()
        ' Export and the report folder need a generated report.
        CallPrivate(f, "frmDoc_Button_Click", BTN_OUTPUT)
        ' Both presses come before any report exists, so the assertion expects exactly the two
        ' refusals, in this order.
        CallPrivate(f, "frmDoc_Button_Click", BTN_FOLDER_REPORT)
        Assert.Equal({"对不起，您要导出的评估报告还未生成！请先生成评估报告。", "对不起，您要打开的评估报告文件夹还未生成！请先生成评估报告。"}, Boxes)

        CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        Dim report As String = ReportFile(f)
        ' The appended line stands for the user's own edit, which 更新 must keep while it replaces
        ' the old client name with the new one.
        File.AppendAllText(report, "用户补充的说明" & vbLf)
        info("PIClient") = "华南控股公司"
        CallPrivate(f, "frmDoc_Button_Click", BTN_UPDATE)
        Dim text As String = File.ReadAllText(report)
        Assert.Contains("用户补充的说明", text)
        Assert.Contains("华南控股公司", text)
        Assert.DoesNotContain("华东控股公司", text)
        Assert.Equal("报告成功生成!", Boxes.Last())

        ' 编辑 hands the report to the desktop's opener (a script in the working directory, as for 附件管理's 打开).
        Helper("xdg-open", 0)
        CallPrivate(f, "frmDoc_Button_Click", BTN_EDIT)
        Assert.Equal({report}, ArgsOf("xdg-open"))

        Dim exported As String = Path.Combine(DataDir, "导出.doc")
        Using AnswerFileDialog(exported)
            CallPrivate(f, "frmDoc_Button_Click", BTN_OUTPUT)
        End Using
        ' The export must be a byte-for-byte copy of the report as it stood after the update.
        Assert.Equal(text, File.ReadAllText(exported))
        Assert.Equal("导出评估报告成功！", Boxes.Last())

        ' Select with no filter returns only current rows, so a row marked deleted also counts as
        ' gone from DOC_DocManager.
        CallPrivate(f, "frmDoc_Button_Click", BTN_DEL)
        Assert.False(File.Exists(report))
        Dim ds As DataSet = Member(f, "m_dsDoc")
        Assert.Empty(ds.Tables("DOC_DocManager").Select())
    End Sub

    <Fact>
    Public Sub MissingTemplateFailsGenerationAndRestore()
        Dim f As frmDoc = OpenDocWithSample()
        ' Removes the restored sample, so generation has no template to work from.
        File.Delete(Path.Combine(DataDir, "Document", "Tem", "新会计制度", "新会计制度_报告样板.doc"))
        CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        Assert.StartsWith("报告生成失败!", Boxes.Last())
        ' GetFiles throws if the folder is missing, so this also proves that the folder exists but
        ' holds no file.
        Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(ReportFile(f))))

        ' With the template path pointed at the data folder, restore finds no system sample and
        ' refuses.
        G_RegInfo.strTemplatePath = DataDir
        CallPrivate(f, "frmDoc_Button_Click", BTN_TEMPLATE)
        CallPrivate(f, "frmDoc_Button_Click", BTN_BACKUP)
        Assert.Equal("报告样板不存在，无法复原!", Boxes.Last())
    End Sub

    <Fact>
    Public Sub GeneratedReportHoldsTheProjectValuesInPlaceOfItsVariables()
        Dim info As DataRow = G_DataSet.Tables("INF_ProjectInf").Rows(0)
        info("PISubjectName") = "华东机械厂整体资产"
        info("PIClient") = "华东控股公司"
        Dim f As frmDoc = OpenDoc()
        ' The setup of OpenDocWithSample is repeated here without clearing Boxes, so the final
        ' assertion can check the restore messages as well.
        BoxAnswer = DialogResult.Yes
        CallPrivate(f, "frmDoc_Button_Click", BTN_TEMPLATE)
        CallPrivate(f, "frmDoc_Button_Click", BTN_BACKUP)
        CallPrivate(f, "frmDoc_Button_Click", BTN_DOC)
        Dim g As C1FlexGrid = Grid(f)
        g.Select(1, 2)
        CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        ' The report goes to <data folder>\Doc\<project> under the name the list shows.
        Dim text As String = File.ReadAllText(Path.Combine(DataDir, "Doc", Path.GetFileNameWithoutExtension(G_ProjectFileName), CStr(g(1, 2)).Trim()))
        Assert.Contains("华东机械厂整体资产", text)
        Assert.Contains("华东控股公司", text)
        Assert.Equal({"确定要复原报告样板吗？", "报告样板复原成功!", "报告成功生成!"}, Boxes)
    End Sub

    <Fact>
    Public Sub DescriptionTypedForASystemVariableIsSaved()
        Dim f As frmDoc = OpenDoc()
        CallPrivate(f, "frmDoc_Button_Click", BTN_VARIABLE)
        ' Range starts at 1 to skip the header. First finds the row whose column 2 is T0_XMMC, and
        ' its description goes into column 4.
        Type(Grid(f), Enumerable.Range(1, Grid(f).Rows.Count - 1).First(Function(r) CStr(Grid(f)(r, 2)).Trim() = "T0_XMMC"), 4, "委托项目的名称")
        BoxAnswer = DialogResult.Yes
        ' The yes answer set just before covers the question the close asks. The description must
        ' then be found in VAR_VarManager of SysCommon.dat.
        f.Close()
        Application.DoEvents()
        Assert.Equal("委托项目的名称", CStr(ReadTable("VAR_VarManager", Path.Combine(DataDir, "SysCommon.dat")).Select("VARName='T0_XMMC'").Single()("TEMDescribe")).Trim())
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub GeneratedReportHoldsTheFirmInformationInItsVariables(ByVal blnModelFirst As Boolean)
        ' The variables are made by the first of 报告模板编辑 and 评估报告生成 to open.
        If blnModelFirst Then
            G_RegInfo.strDocumentPath = Path.Combine(DataDir, "Document")
            ' This window is left open. In the False case, 评估报告生成 is the first to open.
            Main.CreateChildForm(FORMSTYLE.MODELEDIT, Nothing, 0, 0, 0, False, False, True)
        End If
        Dim firm As DataRow = G_DataSet.Tables("INF_AssetFirmInf").Rows(0)
        firm("AFName") = "OrionFirmName"
        firm("AFAddress") = "12StarRoad"
        firm("AFArtificialPerson") = "ZhaoLegal"
        firm("AFPhone") = "5551234"
        Dim f As frmDoc = OpenDocWithSample()
        ' The template as the user's edit in Word leaves it.
        File.WriteAllText(Path.Combine(DataDir, "Document", "Tem", "新会计制度", "新会计制度_报告样板.doc"), "«T0_QYMC»«T0_QYDZ»«T0_FRDB»«T0_QYDH»")
        CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        ' Each «name» becomes «name=value». For example, «T0_QYMC» with AFName OrionFirmName
        ' becomes «T0_QYMC=OrionFirmName».
        Assert.Equal("«T0_QYMC=OrionFirmName»«T0_QYDZ=12StarRoad»«T0_FRDB=ZhaoLegal»«T0_QYDH=5551234»", File.ReadAllText(ReportFile(f)))
    End Sub

    <Fact>
    Public Sub ReportTabOfTheTemplateEditorOpensTheGeneratedReport()
        Dim f As frmDoc = OpenDocWithSample()
        CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        Dim report As String = ReportFile(f)
        ' The close is pumped through before 报告模板编辑 opens, so only the new frmModel is looked for.
        f.Close()
        Application.DoEvents()
        ' 报告模板编辑 lists the saved report on its report tab; its 编辑 opens that file.
        Main.CreateChildForm(FORMSTYLE.MODELEDIT, Nothing, 0, 0, 0, False, False, True)
        Application.DoEvents()
        Dim m As frmModel = Main.MdiChildren.OfType(Of frmModel)().Single()
        ' 报告 switches frmModel to its report tab, whose first row is the report just saved.
        CallPrivate(m, "frmDoc_Button_Click", BTN_DOC)
        Grid(m).Select(1, 2)
        Helper("xdg-open", 0)
        CallPrivate(m, "frmDoc_Button_Click", BTN_EDIT)
        Assert.Equal({report}, ArgsOf("xdg-open"))
    End Sub
End Class
