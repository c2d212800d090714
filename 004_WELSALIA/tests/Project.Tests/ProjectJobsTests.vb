<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The project menu of the main window, started as basSubMain.main starts it (no key: demo
''' version), with data, template and backup folders of its own. The dialogs the jobs show are
''' answered by a timer as a user would answer them; message boxes are noted and answered.
''' </summary>
Public Class ProjectJobsTests
    Implements IDisposable

    Private ReadOnly m_Main As frmMain
    Private ReadOnly m_Root As String
    Private ReadOnly m_Boxes As New List(Of String)
    ''' <summary>What the next dialog of a type does when it shows.</summary>
    Private ReadOnly m_Answers As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly m_Answered As New HashSet(Of Form)
    Private m_BoxAnswer As DialogResult = DialogResult.Yes
    Private WithEvents m_Driver As New Timer With {.Interval = 50}

    Public Sub New()
        Dim dir As String = Path.GetDirectoryName(GetType(ProjectJobsTests).Assembly.Location)
        Do Until File.Exists(Path.Combine(dir, "All.slnx"))
            dir = Path.GetDirectoryName(dir)
        Loop
        ' The program reads SysCommon.dat from its working directory: a copy of the shipped one here.
        Dim strBin As String = Path.Combine(dir, "bin")
        m_Root = Path.Combine(Path.GetTempPath(), "pj" & Guid.NewGuid().ToString("N"))
        For Each strSub As String In {"Data", "Template", "Backup"}
            Directory.CreateDirectory(Path.Combine(m_Root, strSub))
        Next
        File.Copy(Path.Combine(strBin, "SysCommon.dat"), Path.Combine(m_Root, "SysCommon.dat"))
        File.Copy(Path.Combine(strBin, "Template", "新会计制度.tpl"), Path.Combine(m_Root, "Template", "新会计制度.tpl"))
        Environment.CurrentDirectory = m_Root

        G_intVersion = 1
        G_MainForm = New frmMain
        m_Main = G_MainForm
        m_Main.Show()
        Application.DoEvents()
        G_RegInfo.strSysDataPath = Path.Combine(m_Root, "Data")
        G_RegInfo.strTemplatePath = Path.Combine(m_Root, "Template")
        G_RegInfo.strSysBackupPath = Path.Combine(m_Root, "Backup")
        m_Driver.Start()
    End Sub

    Private Function DataFile(ByVal strNo As String) As String
        Return Path.Combine(m_Root, "Data", strNo & ".zpg")
    End Function

    Private Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        m_Answers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(CType(f, T))))
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal frm As Form, ByVal strName As String) As T
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

    Private Sub m_Driver_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Driver.Tick
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If Not f.Visible OrElse m_Answered.Contains(f) Then Continue For
            If f.GetType().Name.Contains("MessageBox") Then
                Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                m_Boxes.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                m_Answered.Add(f)
                f.DialogResult = m_BoxAnswer
                Continue For
            End If
            Dim i As Integer = m_Answers.FindIndex(Function(a) a.Key Is f.GetType())
            If i >= 0 Then
                Dim act As Action(Of Form) = m_Answers(i).Value
                m_Answers.RemoveAt(i)
                m_Answered.Add(f)
                f.BeginInvoke(act, f)
            End If
        Next
    End Sub

    ''' <summary>新建项目 as a user answers its three dialogs: number, template, project information.</summary>
    Private Sub NewProject(ByVal strNo As String, ByVal strName As String)
        Answer(Of frmNewPrj)(Sub(f)
                                 f.txtPrjNo.Text = strNo
                                 f.btnOk.PerformClick()
                             End Sub)
        Answer(Of frmOpenTPL)(Sub(f) Find(Of Button)(f, "btnOk").PerformClick())
        Answer(Of frmPrjInfo)(Sub(f)
                                  f.txtPI_SubjectName.Text = strName
                                  f.txtPI_Evaluater.Text = "张三,李四"
                                  f.btnOk.PerformClick()
                              End Sub)
        m_Main.mnuNewOpen.PerformClick()
        Application.DoEvents()
    End Sub

    Private Function ReadTable(ByVal strFile As String, ByVal strTable As String) As DataTable
        Dim ds As New DataSet
        Assert.Equal(0, GetTableData(strFile, ds, New ArrayList({strTable})))
        Return ds.Tables(strTable)
    End Function

    <Fact>
    Public Sub NewProjectIsWrittenAndOpenedWithItsTableList()
        NewProject("J10A", "甲公司评估")

        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.True(File.Exists(DataFile("J10A")))
        Assert.Equal("甲公司评估", ReadTable(DataFile("J10A"), "INF_ProjectInf").Rows(0)("PISubjectName"))
        Assert.Single(m_Main.MdiChildren.OfType(Of frmData)())
        Assert.False(File.Exists(Path.Combine(m_Root, "Data", "DataTmp.zpg")))
        Assert.Empty(m_Boxes)
    End Sub

    <Fact>
    Public Sub NewProjectRefusesANumberInUse()
        NewProject("J10A", "甲公司评估")
        Dim written As Date = File.GetLastWriteTimeUtc(DataFile("J10A"))
        Dim dlgResult As DialogResult
        Answer(Of frmNewPrj)(Sub(f)
                                 f.txtPrjNo.Text = "J10A"
                                 f.btnOk.PerformClick()
                                 dlgResult = f.DialogResult
                                 f.btnCancel.PerformClick()
                             End Sub)
        m_Main.mnuNewOpen.PerformClick()

        Assert.Equal({"该项目编号已经存在！"}, m_Boxes.ToArray())
        Assert.Equal(DialogResult.None, dlgResult)
        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.Equal(written, File.GetLastWriteTimeUtc(DataFile("J10A")))
    End Sub

    ''' <summary>打开项目 as a user picks the project from the list of the data folder.</summary>
    Private Sub OpenProject(ByVal strNo As String)
        Answer(Of frmOpenPrjNew)(Sub(f)
                                     f.lsbPrjList.SelectedItem = strNo
                                     f.btnOk.PerformClick()
                                 End Sub)
        m_Main.mnuOpen.PerformClick()
        Application.DoEvents()
    End Sub

    Private Sub CloseProject()
        Dim strFile As String = G_ProjectFileName
        Dim intBefore As Integer = m_Boxes.Count
        m_BoxAnswer = DialogResult.Yes
        m_Main.mnuClosePrj.PerformClick()
        Application.DoEvents()
        Assert.Equal({String.Format("是否关闭项目--'{0}'？", strFile)}, m_Boxes.Skip(intBefore).ToArray())
        m_Boxes.RemoveAt(intBefore)
    End Sub

    Private Shared Function TableRow(ByVal strTable As String, ByVal intRowNo As Integer) As DataRow
        Return G_DataSet.Tables(strTable).Select("COSRowNo=" & intRowNo)(0)
    End Function

    <Fact>
    Public Sub EditedInfoAndSavedValuesAreThereAfterCloseAndReopen()
        NewProject("J10A", "甲公司评估")
        Answer(Of frmPrjInfo)(Sub(f)
                                  f.txtPI_SubjectName.Text = "乙公司评估"
                                  f.btnOk.PerformClick()
                              End Sub)
        m_Main.mnuInfoPrj.PerformClick()
        Assert.Equal("乙公司评估", ReadTable(DataFile("J10A"), "INF_ProjectInf").Rows(0)("PISubjectName"))

        ' 表2 row 2 (固定资产) is typed in; row 3 (资产总计) sums it. In the demo version saving refuses.
        TableRow("表2", 2)("账面价值") = 500
        m_Main.mnuSaveAll.PerformClick()
        Assert.Equal({MSG_DEMO_VERSION}, m_Boxes.ToArray())
        m_Boxes.Clear()
        ' Behind the check: what SaveAllChildData does once it passes.
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
        CaculateAllTable(CACULATE_MENTHOD_HB, "")
        Assert.Equal(500.0, CDbl(TableRow("表2", 3)("账面价值")))
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()

        CloseProject()
        Assert.Equal("", G_ProjectFileName)
        Assert.Empty(m_Main.MdiChildren)
        OpenProject("J10A")

        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.Single(m_Main.MdiChildren.OfType(Of frmData)())
        Assert.Equal("乙公司评估", G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectName"))
        Assert.Equal(500.0, CDbl(TableRow("表2", 2)("账面价值")))
    End Sub

    <Fact>
    Public Sub RecentProjectReopensAfterAStart()
        NewProject("J10A", "甲公司评估")
        NewProject("J10B", "乙公司评估")
        Assert.Equal("&1 " & DataFile("J10B"), m_Main.mnuRecFirstFile.Text)
        Assert.Equal("&2 " & DataFile("J10A"), m_Main.mnuRecSecondFile.Text)
        CloseProject()
        ' As after a new start: no template chosen in this run yet.
        G_PrjUsedTemplate = Nothing

        m_Main.mnuRecSecondFile.PerformClick()

        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.Equal("甲公司评估", G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectName"))
        Assert.Equal("&1 " & DataFile("J10A"), m_Main.mnuRecFirstFile.Text)
        Assert.Empty(m_Boxes)
    End Sub

    <Fact>
    Public Sub OpenRefusesAProjectWhoseTemplateIsMissing()
        NewProject("J10A", "甲公司评估")
        CloseProject()
        File.Delete(Directory.GetFiles(G_RegInfo.strTemplatePath)(0))

        OpenProject("J10A")

        Assert.Equal("", G_ProjectFileName)
        Assert.Empty(m_Main.MdiChildren)
    End Sub

    <Fact>
    Public Sub OpenIsNotBlockedByALeftoverTemporaryProject()
        NewProject("J10A", "甲公司评估")
        CloseProject()
        File.WriteAllText(Path.Combine(G_RegInfo.strSysDataPath, "DataTmp.zpg"), "")

        OpenProject("J10A")

        Assert.Equal(DataFile("J10A"), G_ProjectFileName)
        Assert.False(File.Exists(Path.Combine(G_RegInfo.strSysDataPath, "DataTmp.zpg")))
    End Sub

    Private Sub BackupDialog(ByVal mnu As MenuItem)
        Answer(Of frmManualBackUp)(Sub(f)
                                       f.lstPrjName.SelectedItem = "J10A"
                                       f.btnOk.PerformClick()
                                       f.Close()
                                   End Sub)
        mnu.PerformClick()
    End Sub

    Private Sub RenameProject(ByVal strName As String)
        Answer(Of frmPrjInfo)(Sub(f)
                                  f.txtPI_SubjectName.Text = strName
                                  f.btnOk.PerformClick()
                              End Sub)
        m_Main.mnuInfoPrj.PerformClick()
    End Sub

    <Fact>
    Public Sub ManualBackupThenRestoreGivesTheEarlierData()
        NewProject("J10A", "甲公司评估")
        CloseProject()
        BackupDialog(m_Main.mnuPrjBackUp)
        Assert.True(File.Exists(Path.Combine(G_RegInfo.strSysBackupPath, "J10A.zpb")))

        OpenProject("J10A")
        RenameProject("乙公司评估")
        CloseProject()
        Assert.Equal("乙公司评估", ReadTable(DataFile("J10A"), "INF_ProjectInf").Rows(0)("PISubjectName"))
        BackupDialog(m_Main.mnuPrjRestore)

        Assert.Equal("甲公司评估", ReadTable(DataFile("J10A"), "INF_ProjectInf").Rows(0)("PISubjectName"))
        Assert.Equal({"项目J10A备份成功", "当前目录下找到与""J10A""相同文件名的项目文件，是否覆盖？", "项目J10A数据恢复成功"}, m_Boxes.ToArray())
    End Sub

    <Fact>
    Public Sub ClosingBacksUpAutomaticallyAndTheBackupRestores()
        G_RegInfo.intSysIsAutoBackup = 1
        NewProject("J10A", "甲公司评估")
        CloseProject()
        G_RegInfo.intSysIsAutoBackup = 0
        OpenProject("J10A")
        RenameProject("乙公司评估")
        CloseProject()

        Answer(Of FrmRenewAutoBackPrj)(Sub(f)
                                           f.lstPrjName.SelectedItem = "J10A"
                                           f.C1FGAutoBkPrjInfo.Row = 1
                                           f.btnOk.PerformClick()
                                           f.Close()
                                       End Sub)
        m_Main.mnuRstAutoBkData.PerformClick()

        Assert.Equal("甲公司评估", ReadTable(DataFile("J10A"), "INF_ProjectInf").Rows(0)("PISubjectName"))
        Assert.Equal("恢复将覆盖当前项目的数据，是否继续？", m_Boxes.Last())
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheProjectFile()
        NewProject("J10A", "甲公司评估")
        NewProject("J10B", "乙公司评估")
        Answer(Of frmDelPrj)(Sub(f)
                                 f.lsbPrjList.SelectedItem = "J10A"
                                 f.btnDel.PerformClick()
                                 f.btnCancel.PerformClick()
                             End Sub)
        m_Main.mnuDel.PerformClick()

        Assert.False(File.Exists(DataFile("J10A")))
        Assert.True(File.Exists(DataFile("J10B")))
        Assert.Equal(DataFile("J10B"), G_ProjectFileName)
        Assert.Equal({"是否确定要删除项目--J10A？"}, m_Boxes.ToArray())
    End Sub

    <Fact>
    Public Sub ProtectLocksTheWholeProjectWithAPassword()
        NewProject("J10A", "甲公司评估")
        Answer(Of frmSysLock)(Sub(f)
                                  f.rball.Checked = True
                                  f.btnLock.PerformClick()
                              End Sub)
        Answer(Of frmPassword)(Sub(f)
                                   f.txtNew1.Text = "abc"
                                   f.txtNew2.Text = "abc"
                                   f.btnOk.PerformClick()
                               End Sub)
        m_Main.mnuProtectPrj.PerformClick()

        Assert.Equal(2, CInt(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectLock")))
        Assert.Equal("abc", ReadTable(DataFile("J10A"), "INF_ProjectInf").Rows(0)("PIPassword"))
        Assert.Empty(m_Boxes)
    End Sub

    <Fact>
    Public Sub ExitAsksClosesTheProjectAndWritesTheSettings()
        Const KEY As String = "SOFTWARE\VELSANIA\ZCPG1.5"
        NewProject("J10A", "甲公司评估")
        Dim saved As New Dictionary(Of String, Object)
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(KEY)
            For Each n As String In k.GetValueNames()
                saved(n) = k.GetValue(n)
            Next
        End Using
        Try
            m_BoxAnswer = DialogResult.Cancel
            m_Main.mnuExit.PerformClick()
            Assert.True(m_Main.Visible)
            Assert.Equal(DataFile("J10A"), G_ProjectFileName)

            m_BoxAnswer = DialogResult.OK
            m_Main.mnuExit.PerformClick()

            Assert.Equal({"确定要退出本系统吗？", "确定要退出本系统吗？"}, m_Boxes.ToArray())
            Assert.False(m_Main.Visible)
            Assert.Equal("", G_ProjectFileName)
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KEY)
                Assert.Equal(DataFile("J10A"), CStr(k.GetValue("RecentlyUsedFileList1")))
            End Using
        Finally
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(KEY)
                For Each n As String In k.GetValueNames()
                    If Not saved.ContainsKey(n) Then k.DeleteValue(n)
                Next
                For Each pair As KeyValuePair(Of String, Object) In saved
                    k.SetValue(pair.Key, pair.Value)
                Next
            End Using
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Driver.Stop()
        For Each f As Form In m_Main.MdiChildren
            f.Dispose()
        Next
        G_ProjectFileName = ""
        G_DataSet = Nothing
        m_Main.Dispose()
        Try
            Directory.Delete(m_Root, True)
        Catch
        End Try
    End Sub
End Class
