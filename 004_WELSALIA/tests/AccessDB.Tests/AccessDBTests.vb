''' <summary>
''' The jobs of WELSALIA's clsAccessDB (and CompressAccessDB) on a real file in a temp folder,
''' through the Jet stand-in the program is built with.
''' </summary>
Public Class AccessDBTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID's "N" format gives 32 hex digits with no dashes, so each instance gets its own
    ''' folder; xUnit builds a new instance for every test, so tests never share a database file.
    ''' </summary>
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "AccessDB.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_File As String
    Private ReadOnly m_Db As clsAccessDB

    ''' <summary>
    ''' The first test asserts that data.mdb exists and ErrorMessage is empty right after this
    ''' constructor, so building clsAccessDB with a path creates the file.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_Dir)
        m_File = Path.Combine(m_Dir, "data.mdb")
        m_Db = New clsAccessDB(m_File)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes files that tests add beside data.mdb, such as new.zpg.
        Directory.Delete(m_Dir, True)
    End Sub

    ''' <summary>A parent table with every column type clsAccessDB writes, and a child with a counter key and a foreign key.</summary>
    Friend Shared Function Schema() As DataSet
        Dim ds As New DataSet()
        Dim p As DataTable = ds.Tables.Add("Parent")
        p.Columns.Add("ID", GetType(Guid))
        p.Columns.Add("Name", GetType(String)).MaxLength = 50
        p.Columns.Add("Born", GetType(DateTime))
        p.Columns.Add("Flag", GetType(Boolean))
        p.Columns.Add("Score", GetType(Double))
        p.Columns.Add("Small", GetType(Short))
        p.Columns.Add("Tiny", GetType(Byte))
        p.Columns.Add("Count", GetType(Integer))
        p.Columns.Add("Ratio", GetType(Single))
        p.Columns.Add("Memo", GetType(String)).MaxLength = 1000
        p.Columns.Add("Pic", GetType(Object))
        p.PrimaryKey = New DataColumn() {p.Columns("ID")}
        Dim c As DataTable = ds.Tables.Add("Child")
        Dim k As DataColumn = c.Columns.Add("CID", GetType(Long))
        k.AutoIncrement = True
        c.Columns.Add("ParentID", GetType(Guid))
        c.Columns.Add("Note", GetType(String))
        c.PrimaryKey = New DataColumn() {k}
        c.Constraints.Add(New ForeignKeyConstraint(p.Columns("ID"), c.Columns("ParentID")))
        Return ds
    End Function

    ''' <summary>
    ''' Values follow the column order of Schema's Parent table, and the fixed values are the ones
    ''' SetData_InsertsUpdatesAndDeletesRows checks after the round trip; only the key, name and
    ''' Small vary.
    ''' </summary>
    Friend Shared Function AddParent(ByVal t As DataTable, ByVal name As String, ByVal small As Short) As Guid
        Dim id As Guid = Guid.NewGuid()
        t.Rows.Add(id, name, New DateTime(2001, 2, 3, 4, 5, 6), True, 1.5, small, CByte(7), 100000, 0.25F, New String("m"c, 600), New Byte() {1, 2, 3})
        Return id
    End Function

    ''' <summary>
    ''' Asserting a zero return here makes a failed read stop the test at the query. Loading the
    ''' schema by default matters because callers use Rows.Find, which needs the primary key to be
    ''' set.
    ''' </summary>
    Private Function Read(ByVal sql As String, Optional ByVal schema As Boolean = True) As DataTable
        Dim dt As New DataTable()
        Assert.Equal(0, m_Db.GetData(sql, dt, schema))
        Return dt
    End Function

    <Fact>
    Public Sub CreateDatabase_MakesAnEmptyFileOnce()
        Assert.True(File.Exists(m_File))
        Assert.Equal("", m_Db.ErrorMessage)
        ' Setting DBName alone creates nothing; the file only appears after CreateDatabase. A
        ' second call returns 1 with a message instead of replacing the file.
        Dim db As New clsAccessDB With {.DBName = Path.Combine(m_Dir, "new.zpg")}
        Assert.Equal(0, db.CreateDatabase())
        Assert.True(File.Exists(db.DBName))
        Assert.Equal(1, db.CreateDatabase())
        Assert.Contains("has already existed", db.ErrorMessage)
        Assert.Equal(0, db.DropDatabase())
        Assert.False(File.Exists(db.DBName))
    End Sub

    <Fact>
    Public Sub CreateTable_FromDataSet_GivesJetTypesKeysAndLengths()
        Assert.Equal(0, m_Db.CreateTable(Schema()))
        Dim p As DataTable = Read("SELECT * FROM [Parent]")
        Dim expected As Type() = {GetType(Guid), GetType(String), GetType(DateTime), GetType(Boolean), GetType(Double),
                                  GetType(Short), GetType(Byte), GetType(Integer), GetType(Single), GetType(String), GetType(Byte())}
        For i As Integer = 0 To expected.Length - 1
            Assert.Equal(expected(i), p.Columns(i).DataType)
        Next
        Assert.Equal(50, p.Columns("Name").MaxLength)
        Assert.Equal("ID", p.PrimaryKey.Single().ColumnName)
        Assert.False(p.Columns("ID").AllowDBNull)
        Dim c As DataTable = Read("SELECT * FROM [Child]")
        Assert.Equal(GetType(Integer), c.Columns("CID").DataType)
        Assert.True(c.Columns("CID").AutoIncrement)

        ' Both table names appear in one ErrorMessage, so CreateTable goes on past the first
        ' existing table and gathers a message for each.
        Assert.Equal(1, m_Db.CreateTable(Schema()))
        Assert.Contains("Table (Parent) has already existed.", m_Db.ErrorMessage)
        Assert.Contains("Table (Child) has already existed.", m_Db.ErrorMessage)
    End Sub

    <Fact>
    Public Sub SetData_InsertsUpdatesAndDeletesRows()
        Dim ds As DataSet = Schema()
        Assert.Equal(0, m_Db.CreateTable(ds))
        Dim a As Guid = AddParent(ds.Tables("Parent"), "A", 1)
        Dim b As Guid = AddParent(ds.Tables("Parent"), "B", 2)
        ' Passing Nothing for CID lets AutoIncrement fill it, and the expected 0 and 1 match
        ' DataColumn's default seed 0 and step 1. The ParentID value must name a row already in
        ' Parent, or the ForeignKeyConstraint rejects the add.
        ds.Tables("Child").Rows.Add(Nothing, a, "first")
        ds.Tables("Child").Rows.Add(Nothing, a, "second")
        ' Parent is saved before Child, so the stored child rows point at parent IDs that are
        ' already in the file.
        Assert.Equal(0, m_Db.SetData(ds.Tables("Parent")))
        Assert.Equal(0, m_Db.SetData(ds.Tables("Child")))

        Dim p As DataTable = Read("SELECT * FROM [Parent]")
        Assert.Equal(2, p.Rows.Count)
        Dim ra As DataRow = p.Rows.Find(a)
        Assert.Equal("A", ra("Name"))
        Assert.Equal(New DateTime(2001, 2, 3, 4, 5, 6), ra("Born"))
        Assert.Equal(True, ra("Flag"))
        Assert.Equal(1.5, ra("Score"))
        Assert.Equal(CShort(1), ra("Small"))
        Assert.Equal(CByte(7), ra("Tiny"))
        Assert.Equal(100000, ra("Count"))
        Assert.Equal(0.25F, ra("Ratio"))
        Assert.Equal(600, CStr(ra("Memo")).Length)
        Assert.Equal(New Byte() {1, 2, 3}, ra("Pic"))
        Dim c As DataTable = Read("SELECT * FROM [Child]")
        Assert.Equal({0, 1}, c.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("CID"))).OrderBy(Function(n) n).ToArray())

        ' Rows read through Read are Unchanged, so one SetData call here has to handle a Modified
        ' row and a Deleted row together.
        ra("Name") = "A2"
        p.Rows.Find(b).Delete()
        Assert.Equal(0, m_Db.SetData(p))
        p = Read("SELECT * FROM [Parent]")
        Assert.Equal("A2", p.Rows.Cast(Of DataRow).Single()("Name"))
    End Sub

    <Fact>
    Public Sub SetData_UpdatesEveryRowWhoseChangedColumnsDiffer()
        Dim ds As DataSet = Schema()
        Assert.Equal(0, m_Db.CreateTable(ds))
        Dim a As Guid = AddParent(ds.Tables("Parent"), "A", 1)
        Dim b As Guid = AddParent(ds.Tables("Parent"), "B", 2)
        Assert.Equal(0, m_Db.SetData(ds.Tables("Parent")))
        Dim p As DataTable = Read("SELECT * FROM [Parent]")
        ' Row A changes only Name while row B changes Score and Name. The test checks that both
        ' updates land even though each row has a different set of changed columns.
        p.Rows.Find(a)("Name") = "A2"
        p.Rows.Find(b)("Score") = 2.5
        p.Rows.Find(b)("Name") = "B2"
        Assert.Equal(0, m_Db.SetData(p))
        p = Read("SELECT * FROM [Parent]")
        Assert.Equal({"A2", "B2"}, {p.Rows.Find(a)("Name"), p.Rows.Find(b)("Name")})
        Assert.Equal(2.5, p.Rows.Find(b)("Score"))
    End Sub

    <Fact>
    Public Sub GetData_ManyTables_AppendsTheConditionToEach()
        Dim ds As DataSet = Schema()
        Assert.Equal(0, m_Db.CreateTable(ds))
        AddParent(ds.Tables("Parent"), "A", 1)
        AddParent(ds.Tables("Parent"), "B", 2)
        Assert.Equal(0, m_Db.SetData(ds.Tables("Parent")))

        Dim target As New DataSet()
        target.Tables.Add("Parent")
        ' This overload fills each named table of the target DataSet and adds the condition to
        ' each table's SELECT. Only row B has Small = 2, which passes > 1.
        Assert.Equal(0, m_Db.GetData(Nothing, target, New ArrayList({"Parent"}), "WHERE [Small] > 1", True))
        Assert.Equal("B", target.Tables("Parent").Rows.Cast(Of DataRow).Single()("Name"))
        ' A lowercase 'a' still finds the row named "A", so text comparison in this query is
        ' case-insensitive.
        Assert.True(m_Db.HasDataRow("SELECT * FROM [Parent] WHERE [Name] = 'a'"))
        Assert.False(m_Db.HasDataRow("SELECT * FROM [Parent] WHERE [Name] = 'C'"))
    End Sub

    <Fact>
    Public Sub ExecSQLCmd_AddsAltersAndDropsColumns()
        Dim ds As DataSet = Schema()
        Assert.Equal(0, m_Db.CreateTable(ds))
        AddParent(ds.Tables("Parent"), "A", 12)
        AddParent(ds.Tables("Parent"), "B", 34)
        Assert.Equal(0, m_Db.SetData(ds.Tables("Parent")))

        ' The table name passed as the second argument is checked before running, as the Nope case
        ' below shows. The UPDATE returns 2, one per parent row, so ExecSQLCmd's result is the
        ' count of affected rows.
        Assert.Equal(0, m_Db.ExecSQLCmd("ALTER TABLE [Parent] ADD COLUMN [W] SMALLINT,[Coin] TEXT(32)", "Parent"))
        Assert.Equal(2, m_Db.ExecSQLCmd("UPDATE [Parent] SET [W] = [Small],[Coin] = '人民币元' ", "Parent"))
        Dim p As DataTable = Read("SELECT * FROM [Parent] WHERE [Name] = 'B'")
        Assert.Equal(CShort(34), p.Rows(0)("W"))
        ' The Chinese literal checks that non-ASCII text survives the round trip, and TEXT(32)
        ' comes back as MaxLength 32.
        Assert.Equal("人民币元", p.Rows(0)("Coin"))
        Assert.Equal(32, p.Columns("Coin").MaxLength)

        ' An empty table name skips the existence check. CHAR(10) pads the converted number, so
        ' "34" is compared after Trim.
        Assert.Equal(0, m_Db.ExecSQLCmd("ALTER TABLE [Parent] ALTER COLUMN [W] CHAR(10)", ""))
        Assert.Equal(0, m_Db.ExecSQLCmd("ALTER TABLE [Parent] DROP COLUMN [Coin]", ""))
        p = Read("SELECT * FROM [Parent] WHERE [Name] = 'B'")
        Assert.Equal(GetType(String), p.Columns("W").DataType)
        Assert.Equal("34", CStr(p.Rows(0)("W")).Trim())
        Assert.False(p.Columns.Contains("Coin"))
        Assert.Equal("ID", p.PrimaryKey.Single().ColumnName)

        ' W already exists, so the whole statement fails with -1 and X is not added either. A
        ' multi-column ADD is therefore all or nothing.
        Assert.Equal(-1, m_Db.ExecSQLCmd("ALTER TABLE [Parent] ADD COLUMN [X] SMALLINT,[W] SMALLINT", ""))
        Assert.NotEqual("", m_Db.ErrorMessage)
        Assert.False(Read("SELECT * FROM [Parent]").Columns.Contains("X"))
        Assert.Equal(-1, m_Db.ExecSQLCmd("UPDATE [Nope] SET [W] = 1", "Nope"))
        Assert.Equal("Table (Nope) did not exist.", m_Db.ErrorMessage)
    End Sub

    <Fact>
    Public Sub ReName_TableAndField_KeepTheRows()
        Dim ds As DataSet = Schema()
        Assert.Equal(0, m_Db.CreateTable(ds))
        AddParent(ds.Tables("Parent"), "A", 1)
        Assert.Equal(0, m_Db.SetData(ds.Tables("Parent")))

        Assert.Equal(0, m_Db.ReNameTable("Parent", "Owner"))
        Assert.Equal(0, m_Db.ReNameField("Owner", "Name", "Title"))
        Assert.Equal("A", Read("SELECT * FROM [Owner]").Rows(0)("Title"))
        ' Reading the old table name returns 2, the code for an exception during the query, not 1
        ' for a checked precondition.
        Assert.Equal(2, m_Db.GetData("SELECT * FROM [Parent]", New DataTable()))

        Assert.Equal(2, m_Db.ReNameTable("Parent", "Other"))
        Assert.Equal(2, m_Db.ReNameField("Owner", "Nope", "Other"))
    End Sub

    <Fact>
    Public Sub DropTable_OneThenAll()
        Assert.Equal(0, m_Db.CreateTable(Schema()))
        Assert.Equal(0, m_Db.DropTable("Child"))
        Assert.Equal(1, m_Db.DropTable("Child"))
        Assert.Equal("Table (Child) did not exist.", m_Db.ErrorMessage)
        ' DropTable with no argument drops every table but keeps the file. Parent is then reported
        ' missing with 1.
        Assert.Equal(0, m_Db.DropTable())
        Assert.Equal(1, m_Db.DropTable("Parent"))
        Assert.True(File.Exists(m_File))
    End Sub

    <Fact>
    Public Sub CreateTableEx_RunsTheCreateCommandOfAnotherTable()
        Dim p As DataTable = Schema().Tables("Parent")
        ' GetSqlCrateCmd builds the CREATE statement from the DataTable, and CreateTableEx runs
        ' it. The Single column must come back as Single.
        Assert.Equal(0, m_Db.CreateTableEx(p, m_Db.GetSqlCrateCmd(p)))
        Assert.Equal(GetType(Single), Read("SELECT * FROM [Parent]").Columns("Ratio").DataType)
        Assert.Equal(1, m_Db.CreateTableEx(p, m_Db.GetSqlCrateCmd(p)))
        ' The exact match shows each message ends with vbCrLf, which is how CreateTable joins
        ' several messages into one ErrorMessage.
        Assert.Equal("Table (Parent) has already existed." & vbCrLf, m_Db.ErrorMessage)
    End Sub

    <Fact>
    Public Sub CompactDatabase_ReplacesTheFileAndKeepsTheData()
        Dim ds As DataSet = Schema()
        Assert.Equal(0, m_Db.CreateTable(ds))
        AddParent(ds.Tables("Parent"), "A", 1)
        Assert.Equal(0, m_Db.SetData(ds.Tables("Parent")))
        ' CompressAccessDB is found by its full type name in clsAccessDB's assembly.
        ' CompactDatabase is invoked with Nothing as target, so it is Shared, and it takes the
        ' file path and 1.
        Dim compact As Reflection.MethodInfo = GetType(clsAccessDB).Assembly.GetType("WELSALIA.CompressAccessDB").GetMethod("CompactDatabase")

        Assert.Equal(0, compact.Invoke(Nothing, New Object() {m_File, 1}))
        ' Compacting succeeds only if the compacted copy replaces data.mdb, no .bak.mdb file is
        ' left behind, and the row can still be read.
        Assert.False(File.Exists(m_File & ".bak.mdb"))
        Assert.Equal("A", Read("SELECT * FROM [Parent]").Rows(0)("Name"))
        Assert.Equal(1, compact.Invoke(Nothing, New Object() {Path.Combine(m_Dir, "none.mdb"), 1}))
    End Sub

    ''' <summary>
    ''' The return codes show the pattern: 0 is success, 1 is a checked precondition with a readable
    ''' message, 2 is a caught exception with an "Exception: " prefix, and ExecSQLCmd uses -1.
    ''' </summary>
    <Fact>
    Public Sub Failures_ReturnOneOrTwoWithAMessage()
        Dim missing As New clsAccessDB With {.DBName = Path.Combine(m_Dir, "none.mdb")}
        Assert.Equal(1, missing.GetData("SELECT * FROM [Parent]", New DataTable()))
        Assert.Equal("Database (" & missing.DBName & ") did not exist.", missing.ErrorMessage)
        Assert.Equal(1, missing.CreateTable(Schema()))
        ' ExecSQLCmd also accepts a single argument, and a missing database file gives -1 rather
        ' than 1.
        Assert.Equal(-1, missing.ExecSQLCmd("DROP TABLE [Parent]"))

        Assert.Equal(0, m_Db.CreateTable(Schema()))
        ' A non-SELECT statement is refused with 1 before it runs, so the Parent table is not
        ' emptied.
        Assert.Equal(1, m_Db.GetData("DELETE FROM [Parent]", New DataTable()))
        Assert.Equal("If need get data, SQL command must be SELECT.", m_Db.ErrorMessage)
        Assert.Equal(2, m_Db.GetData("SELECT * FROM [Nope]", New DataTable()))
        Assert.StartsWith("Exception: ", m_Db.ErrorMessage)

        Dim other As DataTable = Schema().Tables("Parent")
        ' The extra column makes the in-memory table differ from the stored one, so SetData
        ' refuses with 1 instead of writing partial data.
        other.Columns.Add("Extra", GetType(Integer))
        AddParent(other, "A", 1)
        Assert.Equal(1, m_Db.SetData(other))
        Assert.Equal("Table's data (Parent) is not match with database, can not update data.", m_Db.ErrorMessage)
        Dim nope As New DataTable("Nope")
        Assert.Equal(1, m_Db.SetData(nope))
        Assert.Equal("Table (Nope) did not exist.", m_Db.ErrorMessage)
    End Sub
End Class
