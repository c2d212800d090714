''' <summary>Template info, printing, options and help.</summary>
Public Class ToolTests
    Implements IDisposable

    Private ReadOnly d As New Designer

    ''' <summary>
    ''' Returns the main window's print document, reached through reflection because m_pDoc is
    ''' non-public.
    ''' </summary>
    Private Function Doc() As Drawing.Printing.PrintDocument
        Return CType(GetType(frmTableDsnMain).GetProperty("m_pDoc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d.Main), Drawing.Printing.PrintDocument)
    End Function

    <Fact>
    Public Sub TemplateInfoRenamesTheTemplate()
        d.NewTemplate("T1")
        Dim stayedOpen As Boolean
        ' An empty name is refused with a message and the dialog stays open; then T2 is accepted
        ' and reaches both the window title and TemplateInf.
        d.Answer(Of frmTEInfo)(Sub(f)
                                   f.txtTE_name.Text = ""
                                   f.btnOK.PerformClick()
                                   stayedOpen = f.DialogResult = DialogResult.None
                                   f.txtTE_name.Text = "T2"
                                   f.btnOK.PerformClick()
                               End Sub)
        d.Run("cmdTEInfo_Click")

        Assert.True(stayedOpen)
        Assert.Equal({"模版名称不能为空！"}, d.Boxes)
        Assert.Equal("表结构管理工具-T2", d.Main.Text)
        Assert.Equal("T2", m_dataSet.Tables("TemplateInf").Rows(0)("TEUName"))
    End Sub

    <Fact>
    Public Sub PrintPreviewLaysOutOnePagePerTable()
        d.NewTemplate("T1")
        ' A PreviewPrintController lays the pages out in memory, so GetPreviewPageInfo counts
        ' them; the two tables of a new template give two pages.
        Dim preview As New Drawing.Printing.PreviewPrintController
        Doc().PrintController = preview
        Doc().Print()

        Assert.Equal(2, preview.GetPreviewPageInfo().Length)
    End Sub

    <Fact>
    Public Sub PrintOfAFieldlessFirstTableEndsAfterAnEarlierTwoPagePrint()
        d.NewTemplate("T1")
        ' A value entered at row 30 of the second table's data grid makes that table print on two
        ' pages, three pages in all.
        d.SelectTable(2)
        d.Main.TabControl1.SelectedIndex = 1
        d.Main.c1fgDataView.Select(30, 2)
        d.Main.c1fgDataView(30, 2) = "1"
        d.Run("c1fgDataView_AfterEdit", d.Main.c1fgDataView, New C1.Win.C1FlexGrid.RowColEventArgs(30, 2))
        Dim pages As Integer
        ' Stops a print that would not end by itself.
        AddHandler Doc().PrintPage, Sub(s, e)
                                        pages += 1
                                        If pages = 20 Then e.HasMorePages = False
                                    End Sub
        Doc().PrintController = New Drawing.Printing.PreviewPrintController
        Doc().Print()
        Assert.Equal(3, pages)

        ' The first table loses all its fields; its page stays blank.
        d.SelectTable(1)
        d.Main.TabControl1.SelectedIndex = 0
        ' Rows 1 to 6 of the field grid are all of the first table's fields; after they are
        ' deleted, the print must still end at three pages.
        d.Main.c1fgFldView.Select(1, 2, 6, 2)
        d.Run("cmdDelFld_Click")
        pages = 0
        Doc().Print()
        Assert.Equal(3, pages)
    End Sub

    ''' <summary>文件 → 打印预览; returns whether the preview laid its pages out (not printed them).</summary>
    Private Function Preview() As Boolean
        Dim laidOut As Boolean
        ' Registered before the command opens the modal preview; Refresh makes the control lay the
        ' pages out, IsPreview records which kind of controller was used, and Close lets the
        ' command return.
        d.Answer(Of PrintPreviewDialog)(Sub(f)
                                            f.PrintPreviewControl.Refresh()
                                            laidOut = Doc().PrintController.IsPreview
                                            f.Close()
                                        End Sub)
        d.Run("cmdPrintView_Click")
        Return laidOut
    End Function

    ''' <summary>文件 → 打印 → OK with Print to file ticked; the save dialog that follows names the file.</summary>
    Private Sub PrintToFile(ByVal out As String)
        ' The Print to file box is found as the only CheckBox inside the dialog's first child
        ' control, and AcceptButton is the dialog's OK.
        d.Answer("Print", Sub(f)
                              f.Controls(0).Controls.OfType(Of CheckBox)().Single().Checked = True   ' Print to file
                              CType(f.AcceptButton, Button).PerformClick()
                          End Sub)
        d.Answer("Save As", Sub(f)
                                ' What Mono's file dialog keeps when a file is chosen; its close then counts as OK.
                                Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                                ' The form's private owner field holds the FileDialog whose fields
                                ' are set below.
                                Dim dlg As Object = f.GetType().GetField("owner", flags).GetValue(f)
                                GetType(FileDialog).GetField("fileNames", flags).SetValue(dlg, New String() {out})
                                GetType(FileDialog).GetField("disable_form_closed_event", flags).SetValue(dlg, True)
                                f.DialogResult = DialogResult.OK
                            End Sub)
        d.Run("cmdPrint_Click")
    End Sub

    <Fact>
    Public Sub PrintAfterAPreviewReachesThePrinterWithTheTableText()
        d.NewTemplate("T1")
        Preview()
        Dim out As String = IO.Path.Combine(d.Folder, "out.ps")
        PrintToFile(out)

        ' The printed PostScript read as text (Ghostscript): what lies on the page, in its place.
        Dim ps As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("ps2ascii", out) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Reads until ps2ascii closes its output, so the whole text is there before the checks.
        Dim text As String = ps.StandardOutput.ReadToEnd()
        Assert.Contains("项目(A)", text)
        Assert.Contains("共1页 第1页", text)
    End Sub

    <Fact>
    Public Sub PreviewAfterAPrintLaysOutThePages()
        d.NewTemplate("T1")
        PrintToFile(IO.Path.Combine(d.Folder, "out.ps"))
        ' Print to file is still set on the printer settings after the print; it is cleared here
        ' so the preview does not inherit it.
        Doc().PrinterSettings.PrintToFile = False

        Assert.True(Preview())
    End Sub

    <Fact>
    Public Sub OptionsSetTheTemplateFolderThePickerLists()
        Dim other As String = IO.Path.Combine(d.Folder, "other")
        IO.Directory.CreateDirectory(other)
        ' The file may be empty; the picker lists template names without the .tpl extension.
        IO.File.WriteAllText(other & "\X.tpl", "")
        d.Answer(Of frmOption)(Sub(f)
                                   f.txtTplPath.Text = other
                                   f.btnOk.PerformClick()
                               End Sub)
        d.Run("cmdOption_Click")
        Assert.Equal(other, G_RegInfo.strTplSavePath)

        Dim listed As String() = Nothing
        ' Cancel closes the picker after the list is read, so no template is opened.
        d.Answer(Of frmOpenTPL)(Sub(f)
                                    listed = f.lstTPL.Items.Cast(Of String)().ToArray()
                                    f.btnCancel.PerformClick()
                                End Sub)
        d.Run("cmdFileOpen_Click")
        Assert.Equal({"X"}, listed)
    End Sub

    <Fact>
    Public Sub HelpCommandRecomputesTheFormulaTypes()
        d.NewTemplate("T1")
        d.SelectTable(1)
        d.Main.TabControl1.SelectedIndex = 1
        d.Main.c1fgDataView.Select(1, 2)
        ' A formula in the data grid adds a RelationInf row; its type is then zeroed so that the
        ' help command has to recompute it.
        d.Main.c1fgDataView(1, 2) = "=[C0]"
        d.Run("c1fgDataView_AfterEdit", d.Main.c1fgDataView, New C1.Win.C1FlexGrid.RowColEventArgs(1, 2))
        Dim rel As DataRow = m_dataSet.Tables("RelationInf").Rows(0)
        rel("REFormulaType") = 0
        d.Run("cmdHelpInfo_Click")

        Assert.Equal(FORMULAR_MY_TB_GET, CInt(rel("REFormulaType")))
        Assert.Equal({"Done!"}, d.Boxes)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        ' Set before the About box opens, and its version label must end with this value.
        G_RegInfo.strVersion = "1.0"
        Dim text As String = Nothing
        d.Answer(Of frmAbout)(Sub(f)
                                  text = f.lblVer.Text
                                  f.Close()
                              End Sub)
        d.Run("cmdAbout_Click")
        Assert.EndsWith("1.0", text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.Dispose()
    End Sub
End Class
