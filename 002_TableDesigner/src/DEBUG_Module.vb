' Hand-run test routines that each drive one clsAccessDB operation against test.mdb: create or
' drop the database, build tables from a DataTable or a DataSet, drop all or one named table, run
' a query and add a row. A last routine reads a registry value through clsRegistry. Every routine
' builds its own object and sets DBName before the operation. It then shows ErrorMessage in a
' message box whenever that text is non-empty.
Option Explicit On 
Option Strict Off

Imports System.Data
Imports System.Data.OleDb

Module DEBUG_Module

    ''' <summary>
    ''' Declared without a return type and never given a result, so under Option Strict Off it
    ''' returns an Object that is Nothing.
    ''' </summary>
    Public Function DEBUGCreateDB()
        Dim objAccessDB As New clsAccessDB

        'create test.mdb
        objAccessDB.DBName = "test.mdb"
        objAccessDB.CreateDatabase()

        ' An empty ErrorMessage is taken as success; any text is shown as it stands.
        If objAccessDB.ErrorMessage <> "" Then
            MsgBox(objAccessDB.ErrorMessage)
        End If
    End Function

    Public Function DEBUGDropDB()
        Dim objAccessDB As New clsAccessDB

        'drop test.mdb
        objAccessDB.DBName = "test.mdb"
        objAccessDB.DropDatabase()

        If objAccessDB.ErrorMessage <> "" Then
            MsgBox(objAccessDB.ErrorMessage)
        End If

    End Function

    Public Function DEBUGAddTbl_DT()  'DataTable

        Dim objAccessDB As clsAccessDB
        Dim dcColumn As DataColumn
        Dim dtDataTable As New DataTable
        Dim maColumn(2) As DataColumn

        'created datatable
        dtDataTable.TableName = "mytsttbl"
        dcColumn = New DataColumn()
        ' Type.GetType with the full framework name sets the column's .NET type; MaxLength caps
        ' the name column at 30 characters.
        dcColumn.DataType = Type.GetType("System.String")
        dcColumn.ColumnName = "name"
        dcColumn.MaxLength = 30

        dtDataTable.Columns.Add(dcColumn)
        maColumn(0) = dcColumn

        dcColumn = New DataColumn()
        dcColumn.DataType = Type.GetType("System.Boolean")
        dcColumn.ColumnName = "gender"
        ' Only gender is marked nullable here.
        dcColumn.AllowDBNull = True

        dtDataTable.Columns.Add(dcColumn)

        ' The key array holds the name column in slot 0, and this key goes into CreateTable with
        ' the DataTable.
        dtDataTable.PrimaryKey = maColumn

        objAccessDB = New clsAccessDB

        objAccessDB.DBName = "test.mdb"

        objAccessDB.CreateTable(dtDataTable)

        If objAccessDB.ErrorMessage <> "" Then
            MsgBox(objAccessDB.ErrorMessage)
            Exit Function
        End If

    End Function

    Public Function DEBUGAddTbl_DS()

        Dim dstDataSet As New DataSet()
        Dim dtTable1 As DataTable = New DataTable("ttt")
        Dim dcColumn As DataColumn
        Dim objAccessDB As clsAccessDB

        'create table
        dcColumn = New DataColumn()
        dcColumn.DataType = Type.GetType("System.String")
        dcColumn.ColumnName = "sname"
        dcColumn.MaxLength = 15

        dtTable1.Columns.Add(dcColumn)
        dstDataSet.Tables.Add(dtTable1)

        Dim dtTable2 As DataTable = New DataTable("sss")
        dcColumn = New DataColumn()
        dcColumn.DataType = Type.GetType("System.String")
        dcColumn.ColumnName = "lname"
        ' MaxLength -1 is the DataColumn default for no limit, so lname is unbounded while sname
        ' is capped at 15.
        dcColumn.MaxLength = -1

        dtTable2.Columns.Add(dcColumn)
        dstDataSet.Tables.Add(dtTable2)

        'create access database object
        objAccessDB = New clsAccessDB
        objAccessDB.DBName = "test.mdb"
        ' Both tables travel in one DataSet, so a single CreateTable call receives ttt and sss
        ' together.
        objAccessDB.CreateTable(dstDataSet)

        If objAccessDB.ErrorMessage <> "" Then
            MsgBox(objAccessDB.ErrorMessage)
            Exit Function
        End If

    End Function

    Public Function DEBUGDropTbl_All()

        Dim objAccessDB As clsAccessDB

        objAccessDB = New clsAccessDB

        objAccessDB.DBName = "test.mdb"

        ' Called with no table name, unlike DEBUGDropTbl_Sel, which passes the single name tt.
        objAccessDB.DropTable()

        If objAccessDB.ErrorMessage <> "" Then
            MsgBox(objAccessDB.ErrorMessage)
        End If

    End Function

    Public Function DEBUGDropTbl_Sel()

        Dim objAccessDB As clsAccessDB

        objAccessDB = New clsAccessDB

        objAccessDB.DBName = "test.mdb"

        objAccessDB.DropTable("tt")

        If objAccessDB.ErrorMessage <> "" Then
            MsgBox(objAccessDB.ErrorMessage)
        End If

    End Function

    Public Function DEBUGQuery()

        Dim objAccessDB As New clsAccessDB
        Dim dttTable As New DataTable

        objAccessDB.DBName = "test.mdb"

        objAccessDB.GetData("select * from info", dttTable, False)

        If objAccessDB.ErrorMessage <> "" Then
            MsgBox(objAccessDB.ErrorMessage)
        End If

    End Function

    Public Function DEBUGUpdate()

        Dim objAccessDB As clsAccessDB
        Dim dttTable As New DataTable("stu")
        Dim newrow As DataRow

        objAccessDB = New clsAccessDB
        objAccessDB.DBName = "test.mdb"
        ' The row added below uses the id, name and age columns, so it depends on the columns this
        ' query returns.
        objAccessDB.GetData("SELECT id, stu.name, age FROM stu, aaaaa", dttTable, False)

        'newrow
        newrow = dttTable.NewRow
        newrow.Item("id") = 2
        ' Rnd returns a value in [0,1), so Int(999 * Rnd() + 1) lies in 1..999; Rnd 0.5 gives
        ' Int(500.5) = 500 and the name sn500. Age likewise lies in 1..100.
        newrow.Item("name") = "sn" & CString(CInt(Int(999 * Rnd() + 1)), "")
        newrow.Item("age") = CInt(Int(100 * Rnd() + 1))
        dttTable.Rows.Add(newrow)

        ' The new row has RowState Added when SetData receives the table.
        objAccessDB.SetData(dttTable)

        If objAccessDB.ErrorMessage <> "" Then
            MsgBox(objAccessDB.ErrorMessage)
        End If

    End Function

    Public Function GetRegVal()

        Dim objReg As New clsRegistry
        Dim strKeyRoot As String
        Dim strSubKey As String
        Dim lngValue As Long

        strKeyRoot = "HKEY_CURRENT_CONFIG\Software\Fonts"
        strSubKey = "LogPixels"

        ' lngValue is shown after the call, so the reading comes back through the third argument.
        objReg.GetRegKeyString(strKeyRoot, strSubKey, lngValue)
        strKeyRoot = objReg.ErrorMessage

        If objReg.ErrorMessage <> "" Then
            MsgBox(objReg.ErrorMessage)
            Exit Function
        End If

        MsgBox(lngValue)

    End Function

End Module
