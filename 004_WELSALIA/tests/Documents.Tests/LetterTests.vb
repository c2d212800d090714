''' <summary>
''' 承诺函 (frmCNHSetting): the letter copied from its template in the template folder is filled
''' with the values of the dialog. Mono's save dialog takes no typed path from a test, so the test
''' does what btnOk_Click does once a file is chosen: copy the template there and fill it (AddValue).
''' </summary>
Public Class LetterTests
    Inherits ProjectFixture

    <Theory>
    <InlineData("资产评估机构及注册资产评估师承诺函")>
    <InlineData("资产评估委托方承诺函")>
    Public Sub LetterHoldsTheDialogValuesInPlaceOfItsFields(ByVal strTitle As String)
        G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution") = "正信资产评估有限公司"
        Dim f As New frmCNHSetting With {.Text = strTitle}
        f.Show()
        Application.DoEvents()
        f.txtCNH_BM.Text = "市国资委"
        f.txtCNH_WTF.Text = "华东控股公司"
        f.txtCNH_PGMD.Text = "股权转让"
        f.dtpPI_cnh.Value = New Date(2026, 6, 30)
        Dim letter As String = Path.Combine(DataDir, "承诺函.doc")
        File.Copy(Path.Combine(G_RegInfo.strTemplatePath, strTitle & ".doc"), letter)
        Assert.Equal(0, CallPrivate(f, "AddValue", letter))
        f.Dispose()

        Dim text As String = File.ReadAllText(letter)
        For Each s As String In {"正信资产评估有限公司", "市国资委", "华东控股公司", "股权转让", CStr(New Date(2026, 6, 30))}
            Assert.Contains(s, text)
        Next
        Assert.DoesNotContain("«", text)
    End Sub
End Class
