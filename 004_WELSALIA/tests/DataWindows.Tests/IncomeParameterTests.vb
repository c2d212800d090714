''' <summary>Income method parameters (收益法参数设置, frmParaSetting).</summary>
Public Class IncomeParameterTests
    Inherits ProjectFixture

    <Fact>
    Public Sub IncomeYearsAreSavedToTheProject()
        ' The dialog callback is registered before the menu click that shows frmParaSetting.
        WhenShown(Of frmParaSetting)(Sub(dlg)
                                         dlg.txtlimited.Text = "8"
                                         dlg.btnOk.PerformClick()
                                     End Sub)
        Main.mnuParaSetting.PerformClick()

        ' 8 years must be in the in-memory dataset and also in the project file read back from
        ' disk.
        Assert.Equal(8, CInt(G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYearCount")))
        Assert.Equal(8, CInt(ReadTable("Receipts_CS").Rows(0)("CSIncomeYearCount")))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub FewerIncomeYearsThanForecastYearsAreRefused()
        WhenShown(Of frmParaSetting)(Sub(dlg)
                                         ' 3 years are refused: after OK the dialog is still
                                         ' visible, so Cancel closes it. The file keeps its 10.
                                         dlg.txtlimited.Text = "3"
                                         dlg.btnOk.PerformClick()
                                         Application.DoEvents()
                                         Assert.True(dlg.Visible)
                                         dlg.btnCancel.PerformClick()
                                     End Sub)
        Main.mnuParaSetting.PerformClick()

        Assert.Equal({"收益年限的年数必须大于或等于预测年限的年数！"}, Boxes.ToArray())
        Assert.Equal(10, CInt(ReadTable("Receipts_CS").Rows(0)("CSIncomeYearCount")))
    End Sub

    <Fact>
    Public Sub AFailedSaveIsToldAndKeepsTheDialogOpen()
        ' The project file is gone (e.g. its drive removed), so it cannot be written.
        File.Move(G_ProjectFileName, G_ProjectFileName & ".away")
        ' With the project file moved away, OK must show the failure message and leave the dialog
        ' open.
        WhenShown(Of frmParaSetting)(Sub(dlg)
                                         dlg.txtlimited.Text = "8"
                                         dlg.btnOk.PerformClick()
                                         Application.DoEvents()
                                         Assert.True(dlg.Visible)
                                         dlg.btnCancel.PerformClick()
                                     End Sub)
        Main.mnuParaSetting.PerformClick()
        ' The file is put back before the assertions, so the project is in place again.
        File.Move(G_ProjectFileName & ".away", G_ProjectFileName)

        Assert.Equal({"保存数据失败！"}, Boxes.ToArray())
        ' After the failed save, the in-memory value also stays 10, not the 8 that was typed.
        Assert.Equal(10, CInt(G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYearCount")))
    End Sub
End Class
