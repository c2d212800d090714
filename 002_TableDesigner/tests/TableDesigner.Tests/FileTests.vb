''' <summary>File jobs: templates saved, opened, copied and deleted in the template folder.</summary>
Public Class FileTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own Designer, whose temporary folder serves as the template folder.
    ''' </summary>
    Private ReadOnly d As New Designer

    ''' <summary>
    ''' Builds the expected path with a backslash. The Save As test below turns "/T2" into "\T2" so
    ''' that paths using "/" compare equal.
    ''' </summary>
    Private Function Tpl(ByVal name As String) As String
        Return d.Folder & "\" & name & ".tpl"
    End Function

    ''' <summary>
    ''' Queues the template picker's answer: the named template is chosen in its list and confirmed.
    ''' </summary>
    Private Sub Pick(ByVal name As String)
        d.Answer(Of frmOpenTPL)(Sub(f)
                                    f.lstTPL.SelectedItem = name
                                    f.btnOk.PerformClick()
                                End Sub)
    End Sub

    <Fact>
    Public Sub SaveNewTemplateTakesAFreeNameInTheTemplateFolder()
        ' A file named T1.tpl already exists, so saving the new template "T1" writes T11.tpl, the
        ' name with "1" appended. The save also clears the data set's changes and puts that path
        ' first in the recent-file list.
        IO.File.WriteAllText(Tpl("T1"), "taken")
        d.NewTemplate("T1")
        d.Run("cmdFileSave_Click")

        Assert.True(IO.File.Exists(Tpl("T11")))
        Assert.False(m_dataSet.HasChanges())
        Assert.Equal("&1 " & Tpl("T11"), d.Main.cmdRecFile1.Text)
    End Sub

    <Fact>
    Public Sub ClosedTemplateOpensAgainFromThePickerAndTheRecentList()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
        d.Run("cmdFileSave_Click")
        ' Closing leaves the table grid empty, so the later table names can only come from the
        ' reopened file.
        d.Run("cmdFileClose_Click")
        Assert.Empty(d.TableNames())

        Pick("T1")
        d.Run("cmdFileOpen_Click")
        Assert.Equal("表结构管理工具-T1", d.Main.Text)
        Assert.Equal({"表1", "表2", "A"}, d.TableNames())

        d.Run("cmdFileClose_Click")
        ' The second reopen goes through the first recent-file entry, which the earlier save
        ' filled in.
        d.Run("cmdRecFileList_Click", d.Main.cmdRecFile1, New C1.Win.C1Command.ClickEventArgs(d.Main.menuRecFile1))
        Assert.Equal({"表1", "表2", "A"}, d.TableNames())
        ' Neither reopen raises a message box.
        Assert.Empty(d.Boxes)
    End Sub

    <Fact>
    Public Sub SaveAsRefusesATakenNameThenWritesANewTemplate()
        d.NewTemplate("T1")
        d.Run("cmdFileSave_Click")
        d.NewTemplate("T2")
        d.Run("cmdFileSave_Click")
        ' This is the id of the open template "T2" before Save As. The template written as "T3"
        ' keeps it in TEUID2.
        Dim oldId As Object = m_dataSet.Tables("TemplateInf").Rows(0)("TEUID")
        Dim stayedOpen As Boolean
        ' "T1" is already saved in the folder, so it is refused and the dialog stays open. "T3" is
        ' then accepted.
        d.Answer(Of frmSaveAs)(Sub(f)
                                   f.txtNewTENM.Text = "T1"
                                   f.btnOk.PerformClick()
                                   stayedOpen = f.DialogResult = DialogResult.None
                                   f.txtNewTENM.Text = "T3"
                                   f.btnOk.PerformClick()
                               End Sub)
        d.Run("cmdFileSaveAs_Click")

        Assert.True(stayedOpen)
        Assert.Equal({"该模版名称已经存在！"}, d.Boxes)
        Assert.True(IO.File.Exists(Tpl("T3")))
        Assert.Equal("表结构管理工具-T3", d.Main.Text)
        Assert.Equal(oldId, m_dataSet.Tables("TemplateInf").Rows(0)("TEUID2"))
    End Sub

    <Fact>
    Public Sub SaveThatCannotWriteTheFileSaysSo()
        ' A new template while the template folder is missing.
        G_RegInfo.strTplSavePath = d.Folder & "\gone"
        d.NewTemplate("T1")
        d.Run("cmdFileSave_Click")
        ' The open template's file is gone (deleted from another window) when it is saved.
        G_RegInfo.strTplSavePath = d.Folder
        ' With the folder restored, this middle save raises no box. Of the three saves, only the
        ' first and the last report failure.
        d.Run("cmdFileSave_Click")
        d.InsertTable(3, "A")
        IO.File.Delete(Tpl("T1"))
        d.Run("cmdFileSave_Click")

        Assert.Equal({"保存数据失败！", "保存数据失败！"}, d.Boxes)
        ' The failed last save leaves the data set's changes in place.
        Assert.True(m_dataSet.HasChanges())
    End Sub

    <Fact>
    Public Sub SaveAsThatCannotWriteTheFileSaysSo()
        ' A never saved template into a missing template folder, then a saved one whose file is gone.
        G_RegInfo.strTplSavePath = d.Folder & "\gone"
        d.NewTemplate("T1")
        d.Answer(Of frmSaveAs)(Sub(f)
                                   f.txtNewTENM.Text = "T2"
                                   f.btnOk.PerformClick()
                               End Sub)
        d.Run("cmdFileSaveAs_Click")
        ' The first Save As, into the missing folder, gives the first failure box. With the folder
        ' restored, the plain save writes T2.tpl, which is then deleted.
        G_RegInfo.strTplSavePath = d.Folder
        d.Run("cmdFileSave_Click")
        IO.File.Delete(Tpl("T2"))
        d.Answer(Of frmSaveAs)(Sub(f)
                                   f.txtNewTENM.Text = "T3"
                                   f.btnOk.PerformClick()
                               End Sub)
        d.Run("cmdFileSaveAs_Click")

        Assert.Equal({"保存数据失败！", "保存数据失败！"}, d.Boxes)
        ' The second Save As reports failure and leaves no T3.tpl behind.
        Assert.False(IO.File.Exists(Tpl("T3")))
    End Sub

    <Fact>
    Public Sub DeletingTheOpenTemplateRemovesItsFileAndClearsTheEditor()
        d.NewTemplate("T1")
        d.Run("cmdFileSave_Click")
        Pick("T1")
        ' The template picked for deletion is the one open in the editor.
        d.Run("cmdFileDel_Click")

        Assert.False(IO.File.Exists(Tpl("T1")))
        Assert.Empty(d.TableNames())
        ' After the delete the table grid is empty and Save is disabled, because no template is
        ' open.
        Assert.False(d.Main.cmdFileSave.Enabled)
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveAndThenClosesTheWindow()
        d.NewTemplate("T1")
        ' Each exit finds unsaved changes and asks. Cancel keeps the window, and Yes saves T1.tpl
        ' and closes the window, so the same question is noted twice.
        d.BoxAnswer = DialogResult.Cancel
        d.Run("cmdExit_Click")
        Assert.False(d.Main.IsDisposed)

        d.BoxAnswer = DialogResult.Yes
        d.Run("cmdExit_Click")
        Assert.True(d.Main.IsDisposed)
        Assert.True(IO.File.Exists(Tpl("T1")))
        Assert.Equal({"数据已经更改！是否保存？", "数据已经更改！是否保存？"}, d.Boxes)
    End Sub

    <Fact>
    Public Sub SaveAsOfANeverSavedTemplateWritesItUnderTheNewName()
        d.NewTemplate("T1")
        d.Answer(Of frmSaveAs)(Sub(f)
                                   f.txtNewTENM.Text = "T2"
                                   f.btnOk.PerformClick()
                               End Sub)
        d.Run("cmdFileSaveAs_Click")

        ' The folder holds only T2.tpl; no file under the template's first name "T1" is written.
        Assert.Equal({Tpl("T2")}, IO.Directory.GetFiles(d.Folder).Select(Function(p) p.Replace("/T2", "\T2")))
        Assert.False(m_dataSet.HasChanges())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.Dispose()
    End Sub
End Class
