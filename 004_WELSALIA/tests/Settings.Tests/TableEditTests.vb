Imports C1.Win.C1FlexGrid

''' <summary>
''' 科目编辑 (frmTableEdit) and the table designer it starts, on a project made from the shipped
''' template. 科目编辑 sits behind the licence check, so the tests open the window the way its
''' handler does once the check has passed (CreateChildForm 98).
''' </summary>
Public Class TableEditTests
    Inherits ProjectFixture

    ''' <summary>
    ''' In VB, field initialisers run after the base constructor, so this reads the project file the
    ''' fixture has just opened.
    ''' </summary>
    Private ReadOnly m_Prj As String = G_ProjectFileName

    Public Sub New()
        ' This supplies the TableDesigner.exe that button 3 starts; the edit test expects exit
        ' code 1 from it.
        Beside("TableDesigner.exe", 1)
    End Sub

    Private Function OpenTableEdit(ByRef row As Integer) As frmTableEdit
        ' Code 98 is the handler's path once the licence check has passed. The first detail table
        ' (TBType<>0) is then selected, found by its TBUID in grid column 1, with column 2 holding
        ' its name.
        Main.CreateChildForm(98, Nothing, 0, 0, 0, False, False, True)
        Application.DoEvents()
        Dim f As frmTableEdit = Main.MdiChildren.OfType(Of frmTableEdit)().Single()
        Dim g As C1FlexGrid = f.UserCtrlDatacbf.c1FlexData
        Dim detail As DataRow = G_DataSet.Tables("TableInf").Select("TBType<>0")(0)
        ' Single throws unless exactly one grid row holds that table id.
        row = Enumerable.Range(0, g.Rows.Count).Single(Function(r) Equals(g(r, 1), detail("TBUID")))
        g.Select(row, 2)
        Return f
    End Function

    <Fact>
    Public Sub EditSelectedTableStartsTheDesignerWithItsIdAndNameAndExitCodeOneReloadsTheProject()
        Dim row As Integer
        Dim f As frmTableEdit = OpenTableEdit(row)
        Dim g As C1FlexGrid = f.UserCtrlDatacbf.c1FlexData
        ' What the designer changes in the project file shows after the reload.
        Dim ds As New DataSet
        ' The new description is written into the project file directly, as the designer would
        ' leave it.
        Assert.Equal(0, GetTableData(m_Prj, ds, New ArrayList({"TableInf"})))
        Dim changed As DataRow = ds.Tables("TableInf").Select("TBUID='" & g(row, 1).ToString() & "'")(0)
        changed("TBDescribe") = "设计器改过"
        Assert.Equal(0, SavePrj(m_Prj, ds.Tables("TableInf")))
        ' The designer also leaves its list of changes (TableDesigner frmTableDsnMain.ProjectMode); the
        ' description change is one the reload has nothing to rebuild for.
        Dim changes As New DataTable("TMP_FormZCPGModified")
        changes.Columns.Add("TMPID", GetType(Long)).AutoIncrement = True
        changes.Columns.Add("TMPTBUID", GetType(Guid))
        changes.Columns.Add("TMPModUID", GetType(Guid))
        changes.Columns.Add("TMPModObject", GetType(Int16))
        changes.Columns.Add("TMPModType", GetType(Int16))
        changes.Columns.Add("TMPModOldName", GetType(String)).MaxLength = 255
        changes.Columns.Add("TMPModNewName", GetType(String)).MaxLength = 255
        changes.PrimaryKey = New DataColumn() {changes.Columns("TMPID")}
        ' The single change row uses the table id as both TBUID and ModUID, object 1, type 0, and
        ' the new description as the new name.
        changes.Rows.Add(Nothing, changed("TBUID"), changed("TBUID"), 1, 0, "", "设计器改过")
        Assert.Equal(0, NewTable(m_Prj, changes))

        CallPrivate(f, "frmTableEdit_Button_Click", 3)
        ' The designer is started with the project file, -tID= the table id, and -tNM= the trimmed
        ' name from column 2.
        Assert.Equal(New String() {m_Prj, "-tID=" & g(row, 1).ToString(), "-tNM=" & CStr(g(row, 2)).Trim()}, ArgsOf("TableDesigner.exe"))
        ' When the process ends, m_ProcessTBDSN is cleared and its exit code stays in
        ' m_ProcTBDSNRet.
        Assert.True(WaitFor(Function() Member(Main, "m_ProcessTBDSN") Is Nothing))
        Assert.Equal(1, CInt(Member(Main, "m_ProcTBDSNRet")))

        ' Activation acts on exit code 1: it reloads the project, sets the code back to 0 and
        ' re-enables the main window, so the new description appears in G_DataSet.
        CallPrivate(Main, "frmMain_Activated", Main, EventArgs.Empty)
        Assert.Equal(0, CInt(Member(Main, "m_ProcTBDSNRet")))
        Assert.True(Main.Enabled)
        Assert.Equal("设计器改过", CStr(G_DataSet.Tables("TableInf").Select("TBUID='" & g(row, 1).ToString() & "'")(0)("TBDescribe")).Trim())
    End Sub

    <Fact>
    Public Sub RenameSavesTheNewTitleOfTheTable()
        Dim row As Integer
        Dim f As frmTableEdit = OpenTableEdit(row)
        Dim id As String = f.UserCtrlDatacbf.c1FlexData(row, 1).ToString()
        WhenShown(Of frmTitleEdit)(Sub(dlg)
                                       dlg.txtName.Text = "新表名"
                                       dlg.btnOK.PerformClick()
                                   End Sub)

        ' Button 5 renames the table with the title typed into frmTitleEdit.
        CallPrivate(f, "frmTableEdit_Button_Click", 5)

        ' The only box is the reminder to adjust the summary tables by hand, and both grid column
        ' 3 and the file's TBDescribe carry the new title.
        Assert.Equal(New String() {"表名已更改，汇总表中的相关项目请手动进行调整。"}, Boxes.ToArray())
        Assert.Equal("新表名", CStr(f.UserCtrlDatacbf.c1FlexData(row, 3)))
        Dim ds As New DataSet
        Assert.Equal(0, GetTableData(m_Prj, ds, New ArrayList({"TableInf"})))
        Assert.Equal("新表名", CStr(ds.Tables("TableInf").Select("TBUID='" & id & "'")(0)("TBDescribe")).Trim())
    End Sub

    <Fact>
    Public Sub RestoringAnUnchangedTableSaysSoAndLeavesItAlone()
        Dim row As Integer
        Dim f As frmTableEdit = OpenTableEdit(row)
        ' Button 4 restores the table's structure; for an untouched table it only says so.
        CallPrivate(f, "frmTableEdit_Button_Click", 4)
        Assert.Equal(New String() {"该表结构没有被更改过。"}, Boxes.ToArray())
    End Sub

    <Fact>
    Public Sub RestoreWhoseCreateFailsReportsItAndKeepsTheOldTable()
        Dim name As String = CStr(G_DataSet.Tables("TableInf").Select("TBType<>0")(0)("TBUName")).Trim()
        Dim cols As Integer = ReadTable(name).Columns.Count
        ' The CREATE TABLE text stops after the opening bracket, so creation fails. The call must
        ' return non-zero and leave the table's column count as it was.
        Assert.NotEqual(0, SteTableDefault(m_Prj, G_DataSet.Tables(name), "CREATE TABLE [" & name & "] (", name, False))
        Assert.Equal(cols, ReadTable(name).Columns.Count)
    End Sub

    <Fact>
    Public Sub SummaryTablesCannotBeRenamed()
        Dim row As Integer
        Dim f As frmTableEdit = OpenTableEdit(row)
        Dim g As C1FlexGrid = f.UserCtrlDatacbf.c1FlexData
        Dim summary As DataRow = G_DataSet.Tables("TableInf").Select("TBType=0")(0)
        ' A summary table (TBType=0) is selected instead of the detail table, and renaming it is
        ' refused with the only box shown.
        g.Select(Enumerable.Range(0, g.Rows.Count).Single(Function(r) Equals(g(r, 1), summary("TBUID"))), 2)
        CallPrivate(f, "frmTableEdit_Button_Click", 5)
        Assert.Equal(New String() {"汇总表无法更改表名。"}, Boxes.ToArray())
    End Sub
End Class
