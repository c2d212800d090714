''' <summary>
''' The project menu of the main window, started as basSubMain.main starts it (no key: demo
''' version), with data, template and backup folders of its own. The dialogs the jobs show are
''' answered by a timer as a user would answer them; message boxes are noted and answered.
''' </summary>
Public Class ProjectJobsTests
    Inherits ProjectFixture

    Public Sub New()
        ' The base fixture is started with False, and every message box is answered Yes unless a
        ' test sets BoxAnswer itself.
        MyBase.New(False)
        BoxAnswer = DialogResult.Yes
    End Sub

    <Fact>
    Public Sub NewProjectIsWrittenAndOpenedWithItsTableList()
        NewProject("J10A", "甲公司评估")

        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.True(File.Exists(DataFile("J10A")))
        Assert.Equal("甲公司评估", ReadTable("INF_ProjectInf", DataFile("J10A")).Rows(0)("PISubjectName"))
        Assert.Single(Main.MdiChildren.OfType(Of frmData)())
        ' Once the new project is open, no temporary DataTmp.zpg may be left in the data folder.
        Assert.False(File.Exists(Path.Combine(DataDir, "Data", "DataTmp.zpg")))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub NewProjectRefusesANumberInUse()
        NewProject("J10A", "甲公司评估")
        Dim written As Date = File.GetLastWriteTimeUtc(DataFile("J10A"))
        Dim dlgResult As DialogResult
        ' The handler clicks OK with a number already in use and records the result at that
        ' moment, then cancels. DialogResult.None shows that the dialog stayed open after the
        ' refusal.
        WhenShown(Of frmNewPrj)(Sub(f)
                                    f.txtPrjNo.Text = "J10A"
                                    f.btnOk.PerformClick()
                                    dlgResult = f.DialogResult
                                    f.btnCancel.PerformClick()
                                End Sub)
        Main.mnuNewOpen.PerformClick()

        Assert.Equal({"该项目编号已经存在！"}, Boxes.ToArray())
        Assert.Equal(DialogResult.None, dlgResult)
        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        ' The unchanged write time shows that the existing project file was not overwritten.
        Assert.Equal(written, File.GetLastWriteTimeUtc(DataFile("J10A")))
    End Sub

    <Fact>
    Public Sub NewProjectThatCannotBeWrittenIsNotOpened()
        NewProject("J10B", "乙公司评估")
        AnswerNewProject("J10A", "甲公司评估")
        ' Another program holds the file EncryptFile backs the project file up to: writing fails.
        Using held As New FileStream(DataFile("J10A") & ".bk", FileMode.Create, FileAccess.Write, FileShare.None)
            ' The click runs while the .bk file is held with FileShare.None, so writing the new
            ' project fails inside the Using block.
            Main.mnuNewOpen.PerformClick()
        End Using

        ' After the failure no project is open and G_DataSet is Nothing. The recent list still
        ' starts with J10B, the project that was open before.
        Assert.Equal("", G_ProjectFileName)
        Assert.Equal(DataFile("J10B"), G_RegInfo.strRecentFileList1)
        Assert.Null(G_DataSet)
        Assert.Equal({"保存数据失败！"}, Boxes.ToArray())
    End Sub

    ''' <summary>打开项目 as a user picks the project from the list of the data folder.</summary>
    Private Sub OpenProject(ByVal strNo As String)
        WhenShown(Of frmOpenPrjNew)(Sub(f)
                                        f.lsbPrjList.SelectedItem = strNo
                                        f.btnOk.PerformClick()
                                    End Sub)
        Main.mnuOpen.PerformClick()
        ' DoEvents lets the opened project's child windows appear before the caller checks them.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The prompt is answered Yes, and the test checks that it was the only box raised by this
    ''' close and that it named the file. It is then removed from Boxes so later checks see only
    ''' their own messages.
    ''' </summary>
    Private Sub CloseProject()
        Dim strFile As String = G_ProjectFileName
        Dim intBefore As Integer = Boxes.Count
        BoxAnswer = DialogResult.Yes
        Main.mnuClosePrj.PerformClick()
        Application.DoEvents()
        ' Skip(intBefore) limits the comparison to boxes raised after the close began.
        Assert.Equal({String.Format("是否关闭项目--'{0}'？", strFile)}, Boxes.Skip(intBefore).ToArray())
        Boxes.RemoveAt(intBefore)
    End Sub

    Private Shared Function TableRow(ByVal strTable As String, ByVal intRowNo As Integer) As DataRow
        ' Index 0 throws if no row has that COSRowNo.
        Return G_DataSet.Tables(strTable).Select("COSRowNo=" & intRowNo)(0)
    End Function

    <Fact>
    Public Sub EditedInfoAndSavedValuesAreThereAfterCloseAndReopen()
        NewProject("J10A", "甲公司评估")
        WhenShown(Of frmPrjInfo)(Sub(f)
                                     f.txtPI_SubjectName.Text = "乙公司评估"
                                     f.btnOk.PerformClick()
                                 End Sub)
        ' Project info writes the new name to the file at once, as the read from disk on the next
        ' line shows.
        Main.mnuInfoPrj.PerformClick()
        Assert.Equal("乙公司评估", ReadTable("INF_ProjectInf", DataFile("J10A")).Rows(0)("PISubjectName"))

        ' 表5 row 1 (实收资本) is typed in; row 3 (所有者权益合计) sums it. In the demo version saving refuses.
        TableRow("表5", 1)("账面价值") = 500
        ' Save all refuses in the demo version with MSG_DEMO_VERSION, and Boxes is cleared so the
        ' checks below start empty.
        Main.mnuSaveAll.PerformClick()
        Assert.Equal({MSG_DEMO_VERSION}, Boxes.ToArray())
        Boxes.Clear()
        ' Behind the check: what SaveAllChildData does once it passes.
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
        ' Recalculation fills row 3 from row 1: with only 实收资本 typed in as 500, 所有者权益合计 becomes
        ' 500.
        CaculateAllTable(CACULATE_MENTHOD_HB, "")
        Assert.Equal(500.0, CDbl(TableRow("表5", 3)("账面价值")))
        ' Saving again puts the calculated total into the file as well, before the close and
        ' reopen.
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()

        CloseProject()
        Assert.Equal("", G_ProjectFileName)
        Assert.Empty(Main.MdiChildren)
        ' Reopening must read back both the renamed subject and the typed 500 from the file.
        OpenProject("J10A")

        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.Single(Main.MdiChildren.OfType(Of frmData)())
        Assert.Equal("乙公司评估", G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectName"))
        Assert.Equal(500.0, CDbl(TableRow("表5", 1)("账面价值")))
    End Sub

    <Fact>
    Public Sub RecentProjectReopensAfterAStart()
        NewProject("J10A", "甲公司评估")
        ' Each new project goes to the top of the recent list, so J10B is &1 and J10A moves to &2.
        NewProject("J10B", "乙公司评估")
        Assert.Equal("&1 " & DataFile("J10B"), Main.mnuRecFirstFile.Text)
        Assert.Equal("&2 " & DataFile("J10A"), Main.mnuRecSecondFile.Text)
        CloseProject()
        ' As after a new start: no template chosen in this run yet.
        G_PrjUsedTemplate = Nothing

        ' With no template chosen, opening from the recent menu must still load J10A, which then
        ' moves back to &1.
        Main.mnuRecSecondFile.PerformClick()

        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.Equal("甲公司评估", G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectName"))
        Assert.Equal("&1 " & DataFile("J10A"), Main.mnuRecFirstFile.Text)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub OpenRefusesAProjectWhoseTemplateIsMissing()
        NewProject("J10A", "甲公司评估")
        CloseProject()
        ' With the first file of the template folder deleted, opening must leave no project and no
        ' child window open.
        File.Delete(Directory.GetFiles(G_RegInfo.strTemplatePath)(0))

        OpenProject("J10A")

        Assert.Equal("", G_ProjectFileName)
        Assert.Empty(Main.MdiChildren)
    End Sub

    <Fact>
    Public Sub OpenIsNotBlockedByALeftoverTemporaryProject()
        NewProject("J10A", "甲公司评估")
        CloseProject()
        ' An empty DataTmp.zpg left in the system data folder must neither stop the open nor
        ' survive it.
        File.WriteAllText(Path.Combine(G_RegInfo.strSysDataPath, "DataTmp.zpg"), "")

        OpenProject("J10A")

        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.False(File.Exists(Path.Combine(G_RegInfo.strSysDataPath, "DataTmp.zpg")))
    End Sub

    Private Sub BackupDialog(ByVal mnu As MenuItem)
        ' The same handler serves both backup and restore, since both menus show frmManualBackUp.
        ' It picks J10A, confirms and closes the dialog.
        WhenShown(Of frmManualBackUp)(Sub(f)
                                          f.lstPrjName.SelectedItem = "J10A"
                                          f.btnOk.PerformClick()
                                          f.Close()
                                      End Sub)
        mnu.PerformClick()
    End Sub

    Private Sub RenameProject(ByVal strName As String)
        WhenShown(Of frmPrjInfo)(Sub(f)
                                     f.txtPI_SubjectName.Text = strName
                                     f.btnOk.PerformClick()
                                 End Sub)
        Main.mnuInfoPrj.PerformClick()
    End Sub

    <Fact>
    Public Sub ManualBackupThenRestoreGivesTheEarlierData()
        NewProject("J10A", "甲公司评估")
        CloseProject()
        ' The backup is taken while the project is closed and still carries its first name.
        BackupDialog(Main.mnuPrjBackUp)
        Assert.True(File.Exists(Path.Combine(G_RegInfo.strSysBackupPath, "J10A.zpb")))

        OpenProject("J10A")
        RenameProject("乙公司评估")
        CloseProject()
        Assert.Equal("乙公司评估", ReadTable("INF_ProjectInf", DataFile("J10A")).Rows(0)("PISubjectName"))
        ' The restore asks whether to overwrite (answered Yes), then puts the backed-up file in
        ' place of the renamed one.
        BackupDialog(Main.mnuPrjRestore)

        Assert.Equal("甲公司评估", ReadTable("INF_ProjectInf", DataFile("J10A")).Rows(0)("PISubjectName"))
        ' Three boxes appear in order: backup done, the overwrite question, and restore done.
        Assert.Equal({"项目J10A备份成功", "当前目录下找到与""J10A""相同文件名的项目文件，是否覆盖？", "项目J10A数据恢复成功"}, Boxes.ToArray())
        OpenProject("J10A")
        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
    End Sub

    <Fact>
    Public Sub ClosingBacksUpAutomaticallyAndTheBackupRestores()
        ' Automatic backup is on only for the first close, so the only automatic backup holds the
        ' first name; the second close, after the rename, takes none.
        G_RegInfo.intSysIsAutoBackup = 1
        NewProject("J10A", "甲公司评估")
        CloseProject()
        G_RegInfo.intSysIsAutoBackup = 0
        OpenProject("J10A")
        RenameProject("乙公司评估")
        CloseProject()

        WhenShown(Of FrmRenewAutoBackPrj)(Sub(f)
                                              f.lstPrjName.SelectedItem = "J10A"
                                              ' Row 1 of the automatic backup grid is selected
                                              ' before confirming.
                                              f.C1FGAutoBkPrjInfo.Row = 1
                                              f.btnOk.PerformClick()
                                              f.Close()
                                          End Sub)
        Main.mnuRstAutoBkData.PerformClick()

        Assert.Equal("甲公司评估", ReadTable("INF_ProjectInf", DataFile("J10A")).Rows(0)("PISubjectName"))
        ' The restore warning must be the last box shown.
        Assert.Equal("恢复将覆盖当前项目的数据，是否继续？", Boxes.Last())
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheProjectFile()
        NewProject("J10A", "甲公司评估")
        NewProject("J10B", "乙公司评估")
        ' J10A is deleted from the list and the dialog is cancelled; J10B, the open project, stays
        ' open and on disk.
        WhenShown(Of frmDelPrj)(Sub(f)
                                    f.lsbPrjList.SelectedItem = "J10A"
                                    f.btnDel.PerformClick()
                                    f.btnCancel.PerformClick()
                                End Sub)
        Main.mnuDel.PerformClick()

        Assert.False(File.Exists(DataFile("J10A")))
        Assert.True(File.Exists(DataFile("J10B")))
        Assert.Equal(DataFile("J10B"), G_ProjectFileName)
        Assert.Equal({"是否确定要删除项目--J10A？"}, Boxes.ToArray())
    End Sub

    <Fact>
    Public Sub ProtectLocksTheWholeProjectWithAPassword()
        NewProject("J10A", "甲公司评估")
        ' rball chooses locking the whole project, and the password dialog then gets the same text
        ' in both boxes.
        WhenShown(Of frmSysLock)(Sub(f)
                                     f.rball.Checked = True
                                     f.btnLock.PerformClick()
                                 End Sub)
        WhenShown(Of frmPassword)(Sub(f)
                                      f.txtNew1.Text = "abc"
                                      f.txtNew2.Text = "abc"
                                      f.btnOk.PerformClick()
                                  End Sub)
        Main.mnuProtectPrj.PerformClick()

        ' The lock state 2 is set in memory, and the password is written to the file on disk.
        Assert.Equal(2, CInt(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectLock")))
        Assert.Equal("abc", ReadTable("INF_ProjectInf", DataFile("J10A")).Rows(0)("PIPassword"))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub ExitAsksClosesTheProjectAndWritesTheSettings()
        ' The program's registry values are copied before the exit writes them and put back in
        ' Finally, so the machine is left as it was found.
        Const KEY As String = "SOFTWARE\VELSANIA\ZCPG1.5"
        NewProject("J10A", "甲公司评估")
        Dim saved As New Dictionary(Of String, Object)
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(KEY)
            For Each n As String In k.GetValueNames()
                saved(n) = k.GetValue(n)
            Next
        End Using
        Try
            ' Cancel on the exit question keeps both the window and the project open.
            BoxAnswer = DialogResult.Cancel
            Main.mnuExit.PerformClick()
            Assert.True(Main.Visible)
            Assert.Equal(DataFile("J10A"), G_ProjectFileName)

            BoxAnswer = DialogResult.OK
            ' A fresh installation has no backup folder yet.
            Directory.Delete(Path.Combine(DataDir, "Backup"), True)
            Main.mnuExit.PerformClick()

            ' The exit question is asked on each attempt, so it appears twice.
            Assert.Equal({"确定要退出本系统吗？", "确定要退出本系统吗？"}, Boxes.ToArray())
            Assert.False(Main.Visible)
            Assert.Equal("", G_ProjectFileName)
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KEY)
                ' The exit closed the project and wrote the recent file list with J10A first.
                Assert.Equal(DataFile("J10A"), CStr(k.GetValue("RecentlyUsedFileList1")))
            End Using
        Finally
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(KEY)
                ' Values the exit added are deleted first, then every saved value is written back.
                For Each n As String In k.GetValueNames()
                    If Not saved.ContainsKey(n) Then k.DeleteValue(n)
                Next
                For Each pair As KeyValuePair(Of String, Object) In saved
                    k.SetValue(pair.Key, pair.Value)
                Next
            End Using
        End Try
    End Sub
End Class
