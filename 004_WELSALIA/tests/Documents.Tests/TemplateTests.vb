Imports C1.Win.C1FlexGrid

''' <summary>
''' 报告模板编辑 (frmModel) on a project made from the shipped template, opened the way its handler
''' does once the licence check has passed. Closing the window saves its lists to SysCommon.dat.
''' </summary>
Public Class TemplateTests
    Inherits ProjectFixture

    ''' <summary>
    ''' Button indexes of frmModel's frmDoc_Button_Click. They match the numbers ReportTests uses
    ''' for add, delete, edit, template, variable and restore.
    ''' </summary>
    Private Const BTN_ADD As Integer = 1, BTN_DEL As Integer = 2, BTN_EDIT As Integer = 3, BTN_TEMPLATE As Integer = 5, BTN_VARIABLE As Integer = 6, BTN_BACKUP As Integer = 8
    ''' <summary>
    ''' The system sample. A new project lists it alone, and it can never be deleted.
    ''' </summary>
    Private Const SAMPLE As String = "新会计制度_报告样板.doc"

    Private Function OpenModel() As frmModel
        ' The document folder is set under the data folder before the window is made, so TemFolder
        ' points where the window keeps its templates. Single fails the test unless exactly one
        ' frmModel is open.
        G_RegInfo.strDocumentPath = Path.Combine(DataDir, "Document")
        Main.CreateChildForm(FORMSTYLE.MODELEDIT, Nothing, 0, 0, 0, False, False, True)
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmModel)().Single()
    End Function

    Private Shared Function Names(ByVal f As Form) As String()
        Dim g As C1FlexGrid = CType(f.Controls.Find("cfgDoc_Temp_Var", True)(0), C1FlexGrid)
        ' Reads column 2 of every row after the header, trimmed. The result follows whichever list
        ' is shown, templates or variables.
        Return Enumerable.Range(1, g.Rows.Count - 1).Select(Function(r) CStr(g(r, 2)).Trim()).ToArray()
    End Function

    Private Shared Sub SelectRow(ByVal f As Form, ByVal strName As String)
        Dim g As C1FlexGrid = CType(f.Controls.Find("cfgDoc_Temp_Var", True)(0), C1FlexGrid)
        ' IndexOf gives an array index, and the header row shifts it by one. With names {SAMPLE,
        ' 审计报告.doc}, 审计报告.doc is at index 1 and so selects row 2. A missing name gives -1 + 1 = 0,
        ' the header row.
        g.Select(Array.IndexOf(Names(f), strName) + 1, 2)
    End Sub

    Private Function TemFolder() As String
        Return Path.Combine(DataDir, "Document", "Tem", "新会计制度")
    End Function

    <Fact>
    Public Sub RestoreCopiesTheSystemSampleIntoTheTemplateFolder()
        Dim f As frmModel = OpenModel()
        Assert.Equal({SAMPLE}, Names(f))
        BoxAnswer = DialogResult.Yes
        CallPrivate(f, "frmDoc_Button_Click", BTN_BACKUP)
        ' After restore, the copy in the template folder has the same text as the system sample
        ' under strTemplatePath.
        Assert.Equal(File.ReadAllText(Path.Combine(G_RegInfo.strTemplatePath, SAMPLE)), File.ReadAllText(Path.Combine(TemFolder(), SAMPLE)))
        Assert.Equal({"确定要复原报告样板吗？", "报告样板复原成功!"}, Boxes)
        ' The system sample cannot be deleted.
        SelectRow(f, SAMPLE)
        ' Deleting the sample is refused. The list is unchanged and the refusal is the last
        ' message.
        CallPrivate(f, "frmDoc_Button_Click", BTN_DEL)
        Assert.Equal({SAMPLE}, Names(f))
        Assert.Equal("样板报告不能删除!", Boxes.Last())
    End Sub

    <Fact>
    Public Sub AddedTemplateIsListedSavedAndDeletedWithItsFile()
        Dim f As frmModel = OpenModel()
        ' The answer for the name dialog is registered before 添加 shows that dialog. The file
        ' dialog that follows is answered separately, through AnswerFileDialog.
        WhenShown(Of frmNewDocTemplate)(
            Sub(d)
                d.txtTemplateName.Text = "审计报告"
                d.cmdOK.PerformClick()
            End Sub)
        ' The new template starts from 标准模板.doc and takes the content of the document chosen next.
        Dim source As String = Path.Combine(DataDir, "审计.doc")
        File.WriteAllText(source, "审计报告：«T0_XMMC»")
        Using AnswerFileDialog(source)
            CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        End Using
        ' The typed name gets .doc added and is listed after the sample.
        Assert.Equal({SAMPLE, "审计报告.doc"}, Names(f))
        ' The new template's file holds exactly the chosen document's text, variable marker
        ' included.
        Assert.Equal("审计报告：«T0_XMMC»", File.ReadAllText(Path.Combine(TemFolder(), "审计报告.doc")))
        Assert.Equal("导入模板成功", Boxes.Last())

        ' 编辑 hands the template to the desktop's opener (a script in the working directory, as for 附件管理's 打开).
        Helper("xdg-open", 0)
        SelectRow(f, "审计报告.doc")
        CallPrivate(f, "frmDoc_Button_Click", BTN_EDIT)
        Assert.Equal({Path.Combine(TemFolder(), "审计报告.doc")}, ArgsOf("xdg-open"))

        BoxAnswer = DialogResult.Yes
        ' The yes answer covers the question that closing asks before it saves.
        f.Close()
        Application.DoEvents()
        Dim saved As DataTable = ReadTable("TEM_TemManager", Path.Combine(DataDir, "SysCommon.dat"))
        ' The rows are ordered by name length, so the assertion does not depend on the order of
        ' saved rows. The sample's name has 14 characters and 审计报告.doc has 8.
        Assert.Equal(New String() {SAMPLE, "审计报告.doc"}, saved.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TEMName")).Trim()).OrderByDescending(Function(s) s.Length).ToArray())

        ' A fresh window reads the list back from what the close saved.
        f = OpenModel()
        Assert.Equal({SAMPLE, "审计报告.doc"}, Names(f))
        SelectRow(f, "审计报告.doc")
        CallPrivate(f, "frmDoc_Button_Click", BTN_DEL)
        Assert.Equal({SAMPLE}, Names(f))
        f.Close()
        Application.DoEvents()
        ' The file is checked only after the close. By then, the saved list holds just the sample.
        Assert.False(File.Exists(Path.Combine(TemFolder(), "审计报告.doc")))
        Assert.Equal(New String() {SAMPLE}, ReadTable("TEM_TemManager", Path.Combine(DataDir, "SysCommon.dat")).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TEMName")).Trim()).ToArray())
    End Sub
    <Fact>
    Public Sub VariableAddedFromATableCellIsSavedAndDeleted_SystemVariableIsKept()
        Dim f As frmModel = OpenModel()
        ' 变量 switches to the variable list, which includes the system variable T0_XMMC.
        CallPrivate(f, "frmDoc_Button_Click", BTN_VARIABLE)
        Assert.Contains("T0_XMMC", Names(f))
        WhenShown(Of frmVarFormula)(
            Sub(d)
                d.txtVarName.Text = "ZCZJ"
                d.txtFormula.Text = ""
                d.txtRow.Text = "1"
                ' With the formula cleared, cmdAddFD writes a reference to the chosen table cell
                ' (row 1) into the formula. OK then confirms the dialog and closes it.
                CallPrivate(d, "cmdAddFD_Click", d.cmdAddFD, EventArgs.Empty)
                ClickThenClose(d, d.cmdOK)
            End Sub)
        CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        ' No message is raised, and the new variable is appended at the end of the list.
        Assert.Equal(Of String)({}, Boxes)
        Assert.Equal("ZCZJ", Names(f).Last())

        BoxAnswer = DialogResult.Yes
        SelectRow(f, "T0_XMMC")
        CallPrivate(f, "frmDoc_Button_Click", BTN_DEL)
        ' The system variable stays in the list, and the refusal is the last message.
        Assert.Contains("T0_XMMC", Names(f))
        Assert.Equal("此变量是系统变量不能删除！", Boxes.Last())

        f.Close()
        Application.DoEvents()
        Dim saved As DataRow = ReadTable("VAR_VarManager", Path.Combine(DataDir, "SysCommon.dat")).Select("VARName='ZCZJ'").Single()
        ' The saved formula begins with the cell reference cmdAddFD wrote.
        Assert.StartsWith("=[", CStr(saved("VARFomula")))

        f = OpenModel()
        CallPrivate(f, "frmDoc_Button_Click", BTN_VARIABLE)
        SelectRow(f, "ZCZJ")
        CallPrivate(f, "frmDoc_Button_Click", BTN_DEL)
        Assert.DoesNotContain("ZCZJ", Names(f))
        f.Close()
        Application.DoEvents()
        Assert.Empty(ReadTable("VAR_VarManager", Path.Combine(DataDir, "SysCommon.dat")).Select("VARName='ZCZJ'"))
    End Sub
    <Fact>
    Public Sub AddingAFieldOfATableWithoutFieldsAddsNothing()
        Dim f As frmModel = OpenModel()
        CallPrivate(f, "frmDoc_Button_Click", BTN_VARIABLE)
        ' A table of the template that has no fields yet.
        Dim tables As DataTable = CType(Member(f, "m_dsDoc"), DataSet).Tables("TableInf")
        Dim tb As DataRow = tables.NewRow()
        tb.ItemArray = tables.Select("TBLevel=0")(0).ItemArray
        tb("TBUID") = Guid.NewGuid()
        tb("TBUName") = "空表"
        tables.Rows.Add(tb)
        Dim strFormula As String = Nothing
        WhenShown(Of frmVarFormula)(
            Sub(d)
                d.cmbTB.SelectedIndex = d.cmbTB.Items.IndexOf("空表")
                d.txtFormula.Text = "=1"
                CallPrivate(d, "cmdAddFD_Click", d.cmdAddFD, EventArgs.Empty)
                ' The formula is read after the add, to show that a table without fields leaves
                ' "=1" as it was.
                strFormula = d.txtFormula.Text
                ' Cancel adds no variable, so no message is expected either.
                d.DialogResult = DialogResult.Cancel
            End Sub)
        CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        Assert.Equal(Of String)({}, Boxes)
        Assert.Equal("=1", strFormula)
    End Sub
    <Fact>
    Public Sub DescriptionTypedForASystemVariableIsSaved()
        Dim f As frmModel = OpenModel()
        CallPrivate(f, "frmDoc_Button_Click", BTN_VARIABLE)
        ' IndexOf + 1 turns the name's position into a grid row. Column 4 takes the description.
        Type(CType(f.Controls.Find("cfgDoc_Temp_Var", True)(0), C1FlexGrid), Array.IndexOf(Names(f), "T0_XMMC") + 1, 4, "委托项目的名称")
        BoxAnswer = DialogResult.Yes
        f.Close()
        Application.DoEvents()
        Assert.Equal("委托项目的名称", CStr(ReadTable("VAR_VarManager", Path.Combine(DataDir, "SysCommon.dat")).Select("VARName='T0_XMMC'").Single()("TEMDescribe")).Trim())
    End Sub

    <Fact>
    Public Sub ReportFromANewTemplateHoldsTheValueOfATableCellVariable()
        Dim tb As DataRow = G_DataSet.Tables("TableInf").Select("TBUName='表1'")(0)
        ' The first field of 表1 in FDDisplayNo order. Its cell in row 1 is set in G_DataSet, which
        ' generation reads later.
        Dim fd As DataRow = G_DataSet.Tables("FieldInf").Select("TBUID='" & tb("TBUID").ToString() & "'", "FDDisplayNo")(0)
        G_DataSet.Tables("表1").Select("COSRowNo=1")(0)(CStr(fd("FDName")).Trim()) = 12345.67

        Dim f As frmModel = OpenModel()
        CallPrivate(f, "frmDoc_Button_Click", BTN_VARIABLE)
        WhenShown(Of frmVarFormula)(
            Sub(d)
                d.txtVarName.Text = "ZCZJ"
                d.txtFormula.Text = ""
                d.txtRow.Text = "1"
                ' The report asserted at the end shows that this reference resolves to the cell
                ' set above.
                CallPrivate(d, "cmdAddFD_Click", d.cmdAddFD, EventArgs.Empty)
                ClickThenClose(d, d.cmdOK)
            End Sub)
        CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        ' Switches back to the template list, so the next 添加 imports a template rather than a
        ' variable.
        CallPrivate(f, "frmDoc_Button_Click", BTN_TEMPLATE)
        WhenShown(Of frmNewDocTemplate)(
            Sub(d)
                d.txtTemplateName.Text = "资产总计"
                d.cmdOK.PerformClick()
            End Sub)
        Dim source As String = Path.Combine(DataDir, "资产总计.doc")
        File.WriteAllText(source, "资产总计：«ZCZJ»元")
        Using AnswerFileDialog(source)
            CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        End Using
        BoxAnswer = DialogResult.Yes
        f.Close()
        Application.DoEvents()

        ' No document path is set here. The folder set by OpenModel still applies, so the new
        ' template is found.
        Main.CreateChildForm(FORMSTYLE.Reassessment, Nothing, 0, 0, 0, False, False, True)
        Application.DoEvents()
        Dim doc As frmDoc = Main.MdiChildren.OfType(Of frmDoc)().Single()
        Dim g As C1FlexGrid = CType(doc.Controls.Find("cfgDoc_Temp_Var", True)(0), C1FlexGrid)
        ' Column 3 shows the template a report is made from. Single fails unless exactly one row
        ' uses 资产总计.doc.
        Dim row As Integer = Enumerable.Range(1, g.Rows.Count - 1).Single(Function(r) CStr(g(r, 3)).Trim() = "资产总计.doc")
        g.Select(row, 2)
        CallPrivate(doc, "frmDoc_Button_Click", BTN_ADD)
        Dim report As String = Path.Combine(DataDir, "Doc", Path.GetFileNameWithoutExtension(G_ProjectFileName), CStr(g(row, 2)).Trim())
        ' 12345.67 appears with a thousands separator and two decimals as 12,345.67, inside
        ' «ZCZJ=…».
        Assert.Equal("资产总计：«ZCZJ=12,345.67»元", File.ReadAllText(report))
    End Sub
    <Fact>
    Public Sub NewTemplateDialogStaysOpenAfterAnEmptyName()
        Dim f As frmModel = OpenModel()
        Dim result As DialogResult = DialogResult.OK
        WhenShown(Of frmNewDocTemplate)(
            Sub(d)
                ' The first click has an empty name. It raises 模板名称不能为空！ and leaves the dialog
                ' result at None, so the dialog stays open for the second click.
                d.cmdOK.PerformClick()
                ' A dialog result set closes the dialog once the click is over.
                result = d.DialogResult
                d.txtTemplateName.Text = "审计报告"
                d.cmdOK.PerformClick()
            End Sub)
        ' The chosen file is 标准模板.doc itself, taken from the template folder.
        Using AnswerFileDialog(Path.Combine(G_RegInfo.strTemplatePath, "标准模板.doc"))
            CallPrivate(f, "frmDoc_Button_Click", BTN_ADD)
        End Using
        ' None proves that the empty name did not close the dialog.
        Assert.Equal(DialogResult.None, result)
        Assert.Equal({SAMPLE, "审计报告.doc"}, Names(f))
        Assert.Equal({"模板名称不能为空！", "导入模板成功"}, Boxes)
    End Sub
End Class
