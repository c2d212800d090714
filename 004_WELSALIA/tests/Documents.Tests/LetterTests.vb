''' <summary>
''' 承诺函 (frmCNHSetting): the letter is written from its template in the template folder to the
''' file chosen, with the values of the dialog, which are saved to the project.
''' </summary>
Public Class LetterTests
    Inherits ProjectFixture

    <Theory>
    <InlineData("资产评估机构及注册资产评估师承诺函")>
    <InlineData("资产评估委托方承诺函")>
    Public Sub LetterHoldsTheDialogValuesAndTheyAreSavedToTheProject(ByVal strTitle As String)
        G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution") = "正信资产评估有限公司"
        Dim f As New frmCNHSetting With {.Text = strTitle}
        f.Show()
        Application.DoEvents()
        f.txtCNH_BM.Text = "市国资委"
        f.txtCNH_WTF.Text = "华东控股公司"
        f.txtCNH_PGMD.Text = "股权转让"
        f.dtpPI_cnh.Value = New Date(2026, 6, 30)
        Dim letter As String = Path.Combine(DataDir, "承诺函.doc")
        Using AnswerFileDialog(letter)
            CallPrivate(f, "btnOk_Click", f.btnOk, EventArgs.Empty)
        End Using
        f.Dispose()

        Dim text As String = File.ReadAllText(letter)
        For Each s As String In {"正信资产评估有限公司", "市国资委", "华东控股公司", "股权转让", CStr(New Date(2026, 6, 30))}
            Assert.Contains(s, text)
        Next
        Assert.DoesNotContain("«", text)
        Dim row As DataRow = ReadTable("TabCNHInf").Rows(0)
        Assert.Equal({"市国资委", "华东控股公司", "股权转让"}, {row("CNHPGBM"), row("CNHWTF"), row("CNHPGMD")})
        Assert.Equal(New Date(2026, 6, 30), CDate(row("CNHDate")).Date)
    End Sub

    ''' <summary>Without the template no letter can be made: the user is told, and the busy cursors end.</summary>
    <Fact>
    Public Sub MissingTemplateIsReportedAndTheCursorsComeBack()
        G_RegInfo.strTemplatePath = DataDir
        Dim f As New frmCNHSetting With {.Text = "资产评估委托方承诺函"}
        f.Show()
        Application.DoEvents()
        Using AnswerFileDialog(Path.Combine(DataDir, "承诺函.doc"))
            CallPrivate(f, "btnOk_Click", f.btnOk, EventArgs.Empty)
        End Using

        Assert.Contains(Boxes, Function(s) s.Contains("资产评估委托方承诺函.doc"))
        Assert.Equal(Cursors.Default, f.Cursor)
        Assert.Equal(Cursors.Default, Main.Cursor)
        f.Dispose()
    End Sub
End Class
