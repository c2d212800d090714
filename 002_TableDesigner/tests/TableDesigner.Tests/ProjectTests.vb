''' <summary>Started by WELSALIA with a project file: changes are logged in the project and the exit code tells.</summary>
Public Class ProjectTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance and so its own temporary project path, which Dispose removes
    ''' again.
    ''' </summary>
    Private ReadOnly m_Project As String = IO.Path.Combine(IO.Path.GetTempPath(), "prj-" & Guid.NewGuid().ToString("N") & ".zpg")

    ''' <summary>
    ''' Saves a new template named P in a throwaway Designer and copies the saved P.tpl to the
    ''' project path; that Designer is disposed before any test opens the copy.
    ''' </summary>
    Public Sub New()
        ' A project file has the template format; this one is made by the program itself.
        Using t As New Designer
            t.NewTemplate("P")
            t.Run("cmdFileSave_Click")
            IO.File.Copy(t.Folder & "\P.tpl", m_Project)
        End Using
    End Sub

    ''' <summary>
    ''' Decrypts the project into a plain .mdb beside it, reads the change log and deletes the plain
    ''' copy; the filled DataTable stays usable after the file is gone.
    ''' </summary>
    Private Function ModifiedLog() As DataTable
        Dim plain As String = m_Project & ".mdb"
        Dim db As New clsAccessDB(plain)
        Dim log As New DataTable
        Assert.Equal(0, New clsFileCrypto().DecryptFile(m_Project, plain))
        Assert.Equal(0, db.GetData("SELECT * FROM TMP_FormZCPGModified", log, True))
        IO.File.Delete(plain)
        Return log
    End Function

    <Fact>
    Public Sub SavedChangesAreLoggedAndTheExitCodeIsOne()
        Using d As New Designer(m_Project)
            Assert.Equal({"表1", "表2"}, d.TableNames())
            ' Save stays disabled right after opening because nothing has changed yet.
            Assert.False(d.Main.cmdFileSave.Enabled)
            d.InsertTable(3, "新表")
            ' The answer is set before Close so that the save prompt raised by Close gets Yes.
            d.BoxAnswer = DialogResult.Yes
            d.Main.Close()

            Assert.Equal({"数据已经更改！是否保存？"}, d.Boxes)
            ' Saved changes give G_ReturnVal 1, while closing without changes gives 0.
            Assert.Equal(1, G_ReturnVal)
        End Using
        Dim log As DataTable = ModifiedLog()
        ' Each log row is joined as object|type|new name, and the one inserted table must give
        ' exactly the row 1|1|新表.
        Assert.Equal({"1|1|新表"}, log.Select().Select(Function(r) r("TMPModObject") & "|" & r("TMPModType") & "|" & r("TMPModNewName")))

        Dim ds As New DataSet
        Assert.Equal(0, OpenDB(m_Project, ds))
        Assert.Single(ds.Tables("TableInf").Select("TBUName='新表'"))
    End Sub

    <Fact>
    Public Sub SavingALogRecordTheFileRefusesReportsFailure()
        Using d As New Designer(m_Project)
            d.InsertTable(3, "新表")
            d.BoxAnswer = DialogResult.Yes
            d.Main.Close()
        End Using
        ' A record under a TMPID the log already holds cannot be written.
        Dim log As DataTable = ModifiedLog()
        ' Clone copies only the schema, and ImportRow copies row 0 with its TMPID as Unchanged;
        ' SetAdded then makes SaveTable try to insert that TMPID a second time.
        Dim dup As DataTable = log.Clone()
        dup.TableName = TABLENM_TEMP
        dup.ImportRow(log.Rows(0))
        dup.Rows(0).SetAdded()
        Assert.NotEqual(0, SaveTable(m_Project, dup))
    End Sub

    <Fact>
    Public Sub ClosingWithoutChangesReturnsZero()
        Using d As New Designer(m_Project)
            d.Main.Close()
            Assert.Empty(d.Boxes)
            Assert.Equal(0, G_ReturnVal)
        End Using
    End Sub

    <Fact>
    Public Sub StartedForOneTableShowsThatTablesFields()
        Dim ds As New DataSet
        Assert.Equal(0, OpenDB(m_Project, ds))
        Dim id As String = ds.Tables("TableInf").Select("TBUName='表1'").Single()("TBUID").ToString()
        ' The extra id and name open the designer on that one table.
        Using d As New Designer(m_Project, id, "表1")
            Assert.False(d.Main.c1fgTblView.Visible)
            Assert.Equal("表1", d.Main.Text)
            Assert.Equal("项目", d.Main.c1fgFldView(1, 2))
            Assert.False(d.Main.c1fgFldView.Cols(2).AllowEditing)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after each test, so no project file stays in the temp folder.
        IO.File.Delete(m_Project)
    End Sub
End Class
