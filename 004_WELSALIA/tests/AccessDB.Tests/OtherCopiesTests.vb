''' <summary>
''' What the copies of clsAccessDB in TableDesigner and FormulaTool (the latter also built into
''' zalratia) do otherwise than WELSALIA's: a whole DataSet saved with no progress bar, schema read
''' as SchemaType.Source, the file made through ADOX.CatalogClass, and commands run with no transaction.
''' </summary>
Public Class OtherCopiesTests
    Implements IDisposable

    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "AccessDB.Tests." & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_Dir, True)
    End Sub

    <Fact>
    Public Sub TableDesigner_SetData_SavesEveryTableOfTheSet()
        Dim db As New TableDesigner.clsAccessDB(Path.Combine(m_Dir, "design.tpl"))
        Dim ds As DataSet = AccessDBTests.Schema()
        Assert.Equal(0, db.CreateTable(ds))
        Dim a As Guid = AccessDBTests.AddParent(ds.Tables("Parent"), "A", 1)
        ds.Tables("Child").Rows.Add(Nothing, a, "first")
        Assert.Equal(0, db.SetData(ds))

        Dim p As New DataTable()
        Assert.Equal(0, db.GetData("SELECT * FROM [Parent]", p, True))
        Assert.Equal("ID", p.PrimaryKey.Single().ColumnName)
        Assert.Equal("A", p.Rows.Find(a)("Name"))
        Dim c As New DataTable()
        Assert.Equal(0, db.GetData("SELECT * FROM [Child]", c))
        Assert.Equal(a, c.Rows(0)("ParentID"))
    End Sub

    <Fact>
    Public Sub FormulaTool_CreatesTheFileAndAltersWithoutTransaction()
        Dim db As New Formula_Tool.clsAccessDB With {.DBName = Path.Combine(m_Dir, "Formula.mdb")}
        Assert.Equal(0, db.CreateDatabase())
        Assert.Equal(0, db.CreateTable(AccessDBTests.Schema().Tables("Parent")))
        Assert.Equal(0, db.ExecSQLCmd("ALTER TABLE [Parent] ADD COLUMN [Extra] GUID", "Parent"))
        Dim p As New DataTable()
        Assert.Equal(0, db.GetData("SELECT * FROM [Parent]", p, True))
        Assert.Equal(GetType(Guid), p.Columns("Extra").DataType)
        Assert.Equal(-1, db.ExecSQLCmd("ALTER TABLE [Parent] ADD COLUMN [Extra] GUID"))
    End Sub
End Class
