Imports C1.Win.C1FlexGrid

''' <summary>
''' 评估报告生成 (frmDoc) on a project made from the shipped template. The job sits behind the
''' licence check, so the tests open the window the way its handler does once the check has passed.
''' </summary>
Public Class ReportTests
    Inherits ProjectFixture

    Private Const BTN_ADD As Integer = 1, BTN_DEL As Integer = 2, BTN_DOC As Integer = 4, BTN_TEMPLATE As Integer = 5
    Private Const BTN_BACKUP As Integer = 8, BTN_UPDATE As Integer = 13

    Private Function OpenDoc() As frmDoc
        G_RegInfo.strDocumentPath = Path.Combine(DataDir, "Document")
        Main.CreateChildForm(FORMSTYLE.Reassessment, Nothing, 0, 0, 0, False, False, True)
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmDoc)().Single()
    End Function

    Private Shared Function Grid(ByVal f As Form) As C1FlexGrid
        Return CType(f.Controls.Find("cfgDoc_Temp_Var", True)(0), C1FlexGrid)
    End Function

    <Fact>
    Public Sub GeneratedReportHoldsTheProjectValuesInPlaceOfItsVariables()
        Dim info As DataRow = G_DataSet.Tables("INF_ProjectInf").Rows(0)
        info("PISubjectName") = "华东机械厂整体资产"
        info("PIClient") = "华东控股公司"
        Dim f As frmDoc = OpenDoc()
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
End Class
