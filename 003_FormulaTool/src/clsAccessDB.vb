' Wraps a single Jet (Access .mdb) database file identified by a path. It can create or delete the
' file, create tables from DataTable schemas, drop tables, read SELECT results into a DataTable,
' write a DataTable's pending changes back, and run other SQL commands. Every public operation
' first clears ErrorMessage and checks that the path is set and the file exists. It then opens its
' own OleDbConnection and closes it in Finally, so no connection outlives a call. The private
' helpers IsTableExist, GetCreateTableSQL and GetSelectSQL work on the caller's already-open
' connection. Results are the RET_* codes, except ExecSQLCmd, which returns a row count or -1.
Option Explicit On 

Imports System.IO
Imports System.Data.OleDb

Imports ADOX

''' <summary>
''' The only state kept between calls is the database path and the last error text, and each public
''' method overwrites the error text, so concurrent calls on one instance would mix their messages.
''' </summary>
Public Class clsAccessDB

#Region "私有常量定义"

    ' 函数内部返回值常量定义
    Private Const RET_SUCCESS As Integer = 0
    ''' <summary>
    ''' RET_FAILED_USERWARNING marks a failed precondition or validation with a readable message
    ''' from the USR_INF_* set, while RET_FAILED_SYSTEMERROR marks a caught exception formatted with
    ''' SYS_ERR_*.
    ''' </summary>
    Private Const RET_FAILED_USERWARNING As Integer = 1
    Private Const RET_FAILED_SYSTEMERROR As Integer = 2

    ' 默认创建常量定义
    Private Const CNN_FORMAT_OLEDB As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}"

    ' 用户信息常量定义
    Private Const USR_INF_DBNMISEXIST As String = "Database ({0}) has already existed."
    Private Const USR_INF_DBNMNOTEXIST As String = "Database ({0}) did not exist."
    Private Const USR_INF_DBCREATESQL As String = "Can not create database ({0})."
    Private Const USR_INF_DBNMISNULL As String = "Database name is null."
    Private Const USR_INF_TBNMISEXIST As String = "Table ({0}) has already existed."
    Private Const USR_INF_TBNMNOTEXIST As String = "Table ({0}) did not exist."
    Private Const USR_INF_TBCREATESQL As String = "Can not create table ({0})."
    ''' <summary>
    ''' Used when GetSelectSQL returns an empty string, meaning a SELECT of the DataTable's column
    ''' names against the same-named database table raised an OleDbException.
    ''' </summary>
    Private Const USR_INF_TBDATANOTMATCH As String = "Table's data ({0}) is not match with database, can not update data."
    Private Const USR_INF_FDTPNOTVALID As String = "Field's type ({0}) is not valid."
    Private Const USR_INF_MUSTSELECTSQL As String = "If need get data, SQL command must be SELECT."

    ' 系统错误常量定义
    Private Const SYS_ERR_EXCEPTION As String = "Exception: {0}"
    ''' <summary>
    ''' Both system-error formats receive the exception's Source and Message joined by a colon.
    ''' </summary>
    Private Const SYS_ERR_COMEXCEPTION As String = "COMException: {0}"

    ' 字段的属性的常量
    Private Const FLD_TYPE_BIT As String = "BIT"
    Private Const FLD_TYPE_TINYINT As String = "TINYINT"
    ''' <summary>
    ''' Each FLD_TYPE value is the Jet DDL type text that GetCreateTableSQL emits for one .NET
    ''' column type; GUID is emitted for System.Guid columns.
    ''' </summary>
    Private Const FLD_TYPE_UNIQUEIDENTIFIER As String = "GUID"
    Private Const FLD_TYPE_DATETIME As String = "DATETIME"
    Private Const FLD_TYPE_FLOAT As String = "FLOAT"
    Private Const FLD_TYPE_SMALLINT As String = "SMALLINT"
    Private Const FLD_TYPE_INTEGER As String = "INTEGER"
    Private Const FLD_TYPE_LONG As String = "LONG"
    Private Const FLD_TYPE_AUTOINCREMENT As String = "AUTOINCREMENT"
    Private Const FLD_TYPE_REAL As String = "REAL"
    Private Const FLD_TYPE_CHAR As String = "CHAR"
    Private Const FLD_TYPE_TEXT As String = "TEXT"
    ''' <summary>
    ''' Columns whose DataType is Object map to IMAGE, the long binary type.
    ''' </summary>
    Private Const FLD_TYPE_OBJECT As String = "IMAGE"

#End Region

#Region "私有成员变量定义"

    ' 数据库文件对象
    Private p_strDatabaseName As String

    ' 提示错误信息
    Private p_strErrorMessage As String

#End Region

#Region "公有属性定义"

    ' 设置和读取数据库路径
    Public Property DBName() As String
        Get
            Return p_strDatabaseName
        End Get
        Set(ByVal Value As String)
            ' Assigning a path only stores it; nothing is created or checked until the next
            ' operation tests File.Exists.
            p_strDatabaseName = Value
        End Set
    End Property

    ' 读取错误描述
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Valid only until the next public call, because every public method resets it to an
            ' empty string before doing anything else.
            Return p_strErrorMessage
        End Get
    End Property

#End Region

#Region "构造函数"

    ''' <summary>
    ''' With an empty path, every operation stops at its first check and reports USR_INF_DBNMISNULL
    ''' until DBName is assigned.
    ''' </summary>
    Sub New()
        p_strDatabaseName = ""	' set default database name
        p_strErrorMessage = ""
    End Sub

    ''' <summary>
    ''' Creates the database file when it is missing; failures are not thrown but recorded in
    ''' ErrorMessage, so callers should read ErrorMessage after construction.
    ''' </summary>
    Sub New(ByVal strDBName As String)
        p_strErrorMessage = ""
        p_strDatabaseName = strDBName

        Dim Catalog As ADOX.CatalogClass
        Try
            ' An existing file is accepted as it is, with no check of its contents.
            If Not File.Exists(p_strDatabaseName) Then
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                If strCnn <> "" Then
                    Catalog = New ADOX.CatalogClass
                    ' The connection string that formats the path into the Jet provider template
                    ' is also what ADOX uses to create the empty database.
                    Catalog.Create(strCnn)
                    Catalog = Nothing
                    ' Dropping the last reference and then forcing collection and finalization
                    ' lets the runtime release the COM catalog object now rather than at an
                    ' arbitrary later point.
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                End If
            End If

        Catch COMexcep As Runtime.InteropServices.COMException
            ' Catalog is non-Nothing here only when Create itself threw, and clearing it before
            ' collecting lets that object be finalized too.
            If Not Catalog Is Nothing Then
                Catalog = Nothing
            End If

            GC.Collect()
            GC.WaitForPendingFinalizers()

            p_strErrorMessage = String.Format(SYS_ERR_COMEXCEPTION, COMexcep.Source & ":" & COMexcep.Message)

            Debug.WriteLine("错误信息：数据库接口 构造函数New带参数：" & strDBName & p_strErrorMessage)
            Debug.Flush()

        Catch except As Exception
            If Not Catalog Is Nothing Then
                Catalog = Nothing
            End If

            GC.Collect()
            GC.WaitForPendingFinalizers()

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口 构造函数New带参数：" & strDBName & p_strErrorMessage)
            Debug.Flush()

        End Try
    End Sub

#End Region

#Region "数据库级的操作接口函数定义"

    ' 创建数据库
    Public Function CreateDatabase() As Integer
        ' Unlike the constructor, this refuses to touch a file that already exists and returns
        ' RET_FAILED_USERWARNING.
        Dim Catalog As ADOX.CatalogClass
        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        Try
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            If strCnn <> "" Then
                Catalog = New ADOX.CatalogClass
                Catalog.Create(strCnn)
                Catalog = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Else
                p_strErrorMessage = String.Format(USR_INF_DBCREATESQL, p_strDatabaseName)
            End If

            ' The message is still empty at this point unless the Else branch above filled it, so
            ' success depends only on that branch.
            If p_strErrorMessage = "" Then
                Return RET_SUCCESS
            Else
                Return RET_FAILED_USERWARNING
            End If

        Catch COMexcep As Runtime.InteropServices.COMException
            ' Catalog.Create()比较特殊，即使是创建成功了文件，还是会抛异常
            ' 因为ADO(X)内部第二次把文件打开连接失败（文件已经存在，不能重建）
            If Not Catalog Is Nothing Then
                Catalog = Nothing
            End If
            GC.Collect()
            GC.WaitForPendingFinalizers()

            p_strErrorMessage = String.Format(SYS_ERR_COMEXCEPTION, COMexcep.Source & ":" & COMexcep.Message)

            Debug.WriteLine("错误信息：数据库接口函数 CreateDatabase" & p_strErrorMessage)
            Debug.Flush()

            ' The return is the system-error code even in the case described by the comment above,
            ' so callers that need certainty can test File.Exists on DBName afterwards.
            Return RET_FAILED_SYSTEMERROR

        Catch except As Exception
            If Not Catalog Is Nothing Then
                Catalog = Nothing
            End If

            GC.Collect()
            GC.WaitForPendingFinalizers()

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 CreateDatabase" & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        End Try
    End Function

    ' 删除数据库
    Public Function DropDatabase() As Integer

        ' Deletes the whole database file; a file still held open elsewhere makes File.Delete
        ' throw, which is reported as RET_FAILED_SYSTEMERROR.
        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        Try
            File.Delete(p_strDatabaseName)

            Return RET_SUCCESS

        Catch except As Exception
            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 DropDatabase" & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        End Try
    End Function

#End Region

#Region "表级的操作接口函数定义"

    ' 创建表 
    Public Function CreateTable(ByVal dtUserDataTable As DataTable) As Integer

        ' Creates one table from the DataTable's columns, primary key and constraints; an existing
        ' table of the same name is left untouched and reported as a user warning.
        Dim cmdCreateNewTable As OleDbCommand
        Dim cnnDatabase As OleDbConnection

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        Try
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            cnnDatabase = New OleDbConnection
            cnnDatabase.ConnectionString = strCnn
            cnnDatabase.Open()

            ' The existence check ignores letter case, so a DataTable named "item" counts as
            ' existing when the database holds "Item".
            If Not Me.IsTableExist(cnnDatabase, dtUserDataTable.TableName) Then

                Dim strSQLNewTbl As String = Me.GetCreateTableSQL(dtUserDataTable)
                If strSQLNewTbl <> "" Then
                    cmdCreateNewTable = New OleDbCommand(strSQLNewTbl, cnnDatabase)
                    cmdCreateNewTable.ExecuteNonQuery()
                    Debug.WriteLine("接口函数CreateTable，创建表--成功!:表名:" & dtUserDataTable.TableName)
                    Debug.Flush()
                    cmdCreateNewTable.Dispose()

                Else
                    ' This replaces the field-type message that GetCreateTableSQL may already have
                    ' stored, so only the table name is reported here.
                    p_strErrorMessage = String.Format(USR_INF_TBCREATESQL, dtUserDataTable.TableName)
                End If

            Else

                p_strErrorMessage = String.Format(USR_INF_TBNMISEXIST, dtUserDataTable.TableName)
            End If

            If p_strErrorMessage = "" Then
                Return RET_SUCCESS
            Else
                Return RET_FAILED_USERWARNING
            End If

        Catch except As Exception
            If Not cmdCreateNewTable Is Nothing Then
                cmdCreateNewTable.Dispose()
            End If

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 CreateTable (dt)" & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        Finally
            ' Runs on every path, including the early Returns inside Try, so the connection is
            ' always closed and disposed before the method exits.
            If Not cnnDatabase Is Nothing Then
                If cnnDatabase.State = ConnectionState.Open Then
                    cnnDatabase.Close()
                End If
                cnnDatabase.Dispose()
            End If
        End Try
    End Function

    ' 创建表   
    Public Function CreateTable(ByVal dsUserDataSet As DataSet) As Integer
        ' Processes every table in the DataSet and carries on past tables that already exist or
        ' cannot be mapped; a table whose foreign key names a parent must come after that parent
        ' in Tables, because the referenced table has to exist when its CREATE TABLE runs.
        Dim intTable As Integer
        Dim cmdCreateNewTable As OleDbCommand
        Dim cnnDatabase As OleDbConnection

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        Try
            Dim dtUserDataTable As DataTable
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            cnnDatabase = New OleDbConnection
            cnnDatabase.ConnectionString = strCnn
            cnnDatabase.Open()

            ' An exception ends the loop at once, and tables created in earlier iterations stay in
            ' the database.
            For intTable = 0 To dsUserDataSet.Tables.Count - 1

                dtUserDataTable = dsUserDataSet.Tables(intTable)
                If Not Me.IsTableExist(cnnDatabase, dtUserDataTable.TableName) Then
                    Dim strSQLNewTbl As String = Me.GetCreateTableSQL(dtUserDataTable)
                    If strSQLNewTbl <> "" Then
                        cmdCreateNewTable = New OleDbCommand(strSQLNewTbl, cnnDatabase)
                        Debug.WriteLine("接口函数CreateTable，sql语句：" & strSQLNewTbl)
                        Debug.Flush()
                        cmdCreateNewTable.ExecuteNonQuery()
                        Debug.WriteLine("接口函数CreateTable，创建表--成功!:表名:" & dtUserDataTable.TableName)
                        Debug.Flush()
                        cmdCreateNewTable.Dispose()
                    Else
                        Dim strTmp As String = String.Format(USR_INF_TBCREATESQL, dtUserDataTable.TableName)
                        ' Messages are prepended, so if tables A then B both exist the text
                        ' becomes "Table (B) has already existed." + CRLF + "Table (A) has already
                        ' existed." + CRLF. When GetCreateTableSQL has already stored a field-type
                        ' message, that message is kept after the new line.
                        p_strErrorMessage = strTmp & vbCrLf & p_strErrorMessage
                    End If
                Else
                    Dim strTmp As String = String.Format(USR_INF_TBNMISEXIST, dtUserDataTable.TableName)
                    p_strErrorMessage = strTmp & vbCrLf & p_strErrorMessage
                End If
            Next intTable

            If p_strErrorMessage = "" Then
                Return RET_SUCCESS
            Else
                Return RET_FAILED_USERWARNING
            End If

        Catch except As Exception
            If Not cmdCreateNewTable Is Nothing Then
                cmdCreateNewTable.Dispose()
            End If

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 CreateTable (ds)" & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        Finally
            If Not cnnDatabase Is Nothing Then
                If cnnDatabase.State = ConnectionState.Open Then
                    cnnDatabase.Close()
                End If
                cnnDatabase.Dispose()
            End If
        End Try
    End Function

    ' 删除数据库所有的表(COPY MDB)
    Public Function DropTable() As Integer

        ' Drops every user table but keeps the database file, leaving an empty database.
        Dim cmdDropTable As OleDbCommand
        Dim cnnDatabase As OleDbConnection

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        Try
            Dim dtDropTable As DataTable
            Dim dtrDropTable As DataRow
            Dim strTblName As String
            Dim strSQLDropTbl As String
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            cnnDatabase = New OleDbConnection
            cnnDatabase.ConnectionString = strCnn
            cnnDatabase.Open()

            ' The restriction array is catalog, schema, table name, table type; the "TABLE" type
            ' limits the list to user tables, leaving out views and system tables.
            dtDropTable = cnnDatabase.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

            ' The schema rows are a snapshot taken before the loop, so dropping tables does not
            ' change the collection being iterated. If a DROP fails, tables already dropped stay
            ' dropped.
            For Each dtrDropTable In dtDropTable.Rows
                strSQLDropTbl = ""
                strTblName = CStr(dtrDropTable("TABLE_NAME"))
                strSQLDropTbl = "DROP TABLE [" & strTblName & "]"
                cmdDropTable = New OleDbCommand(strSQLDropTbl, cnnDatabase)
                cmdDropTable.ExecuteNonQuery()
                cmdDropTable.Dispose()
            Next dtrDropTable

            Return RET_SUCCESS

        Catch except As Exception
            If Not cmdDropTable Is Nothing Then
                cmdDropTable.Dispose()
            End If

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 DropTable (ALL)" & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        Finally
            If Not cnnDatabase Is Nothing Then
                If cnnDatabase.State = ConnectionState.Open Then
                    cnnDatabase.Close()
                End If
                cnnDatabase.Dispose()
            End If
        End Try
    End Function

    ' 删除指定的表
    Public Function DropTable(ByVal strTblName As String) As Integer
        ' Drops one named table, matched without regard to case; a missing table gives
        ' RET_FAILED_USERWARNING rather than an exception.
        Dim cmdDropTable As OleDbCommand
        Dim cnnDatabase As OleDbConnection

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        Try
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            cnnDatabase = New OleDbConnection
            cnnDatabase.ConnectionString = strCnn
            cnnDatabase.Open()

            If Me.IsTableExist(cnnDatabase, strTblName) Then
                Dim strSQLDropTbl As String = "DROP TABLE [" & strTblName & "]"
                cmdDropTable = New OleDbCommand(strSQLDropTbl, cnnDatabase)
                cmdDropTable.ExecuteNonQuery()
                cmdDropTable.Dispose()
            Else
                p_strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, strTblName)
            End If

            If p_strErrorMessage = "" Then
                Return RET_SUCCESS
            Else
                Return RET_FAILED_USERWARNING
            End If
        Catch except As Exception
            If Not cmdDropTable Is Nothing Then
                cmdDropTable.Dispose()
            End If

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 DropTable 参数：" & strTblName & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        Finally
            If Not cnnDatabase Is Nothing Then
                If cnnDatabase.State = ConnectionState.Open Then
                    cnnDatabase.Close()
                End If
                cnnDatabase.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "记录级的操作接口函数定义"

    ' 取数据
    Public Function GetData(ByVal strSQLCMDString As String, ByRef _dtUserByRef As DataTable, _
                              Optional ByVal blnIsSchema As Boolean = False) As Integer

        ' Runs a SELECT and fills the caller's DataTable, which must already exist because Fill
        ' writes into it. Rows are added to any rows it already holds.
        Dim cnnDatabase As OleDbConnection
        Dim adpExecSQL As OleDbDataAdapter

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        ' Only the first six characters are tested after upper-casing, so "select * from T" passes
        ' but " SELECT ..." with a leading space fails. A Nothing command gives an empty Left and
        ' is rejected too.
        If UCase(Left(strSQLCMDString, 6)) <> "SELECT" Then
            p_strErrorMessage = String.Format(USR_INF_MUSTSELECTSQL)
            Return RET_FAILED_USERWARNING
        End If

        Try
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            cnnDatabase = New OleDbConnection
            cnnDatabase.ConnectionString = strCnn
            cnnDatabase.Open()

            adpExecSQL = New OleDbDataAdapter(strSQLCMDString, cnnDatabase)

            ' Loading the schema first gives the table its key and column constraints. Fill can
            ' then merge fetched rows into existing rows with the same key instead of appending
            ' duplicates.
            If blnIsSchema Then
                adpExecSQL.FillSchema(_dtUserByRef, SchemaType.Mapped)
            End If

            adpExecSQL.Fill(_dtUserByRef)
            adpExecSQL.Dispose()

            Return RET_SUCCESS

        Catch except As Exception
            If Not adpExecSQL Is Nothing Then
                adpExecSQL.Dispose()
            End If

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 GetData (dt)" & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        Finally
            If Not cnnDatabase Is Nothing Then
                If cnnDatabase.State = ConnectionState.Open Then
                    cnnDatabase.Close()
                End If
                cnnDatabase.Dispose()
            End If
        End Try
    End Function

    ' 修改数据 
    Public Function SetData(ByVal dtModifiedTbl As DataTable) As Integer

        ' Writes the DataTable's pending inserts, updates and deletes to the same-named database
        ' table, using commands generated from a SELECT of its columns.
        Dim cnnDatabase As OleDbConnection
        Dim dtModifiedRows As DataTable
        Dim cbdModifiedRows As OleDbCommandBuilder
        Dim adpModifiedRows As OleDbDataAdapter

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        Try
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            cnnDatabase = New OleDbConnection
            cnnDatabase.ConnectionString = strCnn
            cnnDatabase.Open()

            If Me.IsTableExist(cnnDatabase, dtModifiedTbl.TableName) Then
                ' GetSelectSQL executes the SELECT once to prove that every DataTable column
                ' exists in the database table; an empty result becomes USR_INF_TBDATANOTMATCH.
                Dim strSelectSQL As String = Me.GetSelectSQL(cnnDatabase, dtModifiedTbl)

                If strSelectSQL <> "" Then
                    adpModifiedRows = New OleDbDataAdapter(strSelectSQL, cnnDatabase)
                    ' With this set, a row that fails to save gets a RowError instead of stopping
                    ' the update, so the remaining rows are still attempted.
                    adpModifiedRows.ContinueUpdateOnError = True

                    ' The builder derives INSERT, UPDATE and DELETE commands from the adapter's
                    ' SELECT. Its bracket quoting lets names with spaces or reserved words
                    ' through. UPDATE and DELETE need a primary key or unique column among the
                    ' selected columns.
                    cbdModifiedRows = New OleDbCommandBuilder
                    cbdModifiedRows.QuotePrefix = "["
                    cbdModifiedRows.QuoteSuffix = "]"

                    cbdModifiedRows.DataAdapter = adpModifiedRows
                    ' GetChanges returns a copy that holds only added, modified and deleted rows,
                    ' or Nothing when there are none, in which case nothing is sent and the call
                    ' succeeds.
                    dtModifiedRows = dtModifiedTbl.GetChanges()

                    Debug.WriteLine("数据库接口函数 SetData(dt) 更新数据库开始！")
                    Debug.Flush()

                    If Not dtModifiedRows Is Nothing Then
                        ' Update accepts changes on the copy, not on the caller's table, so the
                        ' caller's rows keep their Added/Modified/Deleted states after this
                        ' returns.
                        adpModifiedRows.Update(dtModifiedRows)
                        If dtModifiedRows.HasErrors Then
                            For Each dtrModifiedRow As DataRow In dtModifiedRows.Rows
                                If dtrModifiedRow.HasErrors Then
                                    ' 通常在处理错误行的需要，记录事件
                                    Debug.WriteLine("Update 数据过程中有冲突！ " & dtrModifiedRow.RowError & "错误行目前状态：" & CInt(dtrModifiedRow.RowState))
                                    Debug.Flush()
                                    ' A row that failed makes the call return RET_FAILED_USERWARNING.
                                    p_strErrorMessage = dtrModifiedRow.RowError & vbCrLf & p_strErrorMessage
                                    ' Clearing the error affects only the copy; the row's text has
                                    ' already been kept in ErrorMessage above.
                                    dtrModifiedRow.ClearErrors()
                                End If
                            Next
                        End If
                        ' The copy is disposed whether or not rows failed; nothing of it is
                        ' returned to the caller.
                        dtModifiedRows.Dispose()
                    End If

                    cbdModifiedRows.Dispose()
                    adpModifiedRows.Dispose()

                    Debug.WriteLine("数据库接口函数 SetData(dt) 更新数据库结束！")
                    Debug.Flush()

                Else
                    p_strErrorMessage = String.Format(USR_INF_TBDATANOTMATCH, dtModifiedTbl.TableName)
                End If
            Else
                p_strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, dtModifiedTbl.TableName)
            End If

            If p_strErrorMessage = "" Then
                Return RET_SUCCESS
            Else
                Return RET_FAILED_USERWARNING
            End If

        Catch except As Exception
            If Not dtModifiedRows Is Nothing Then
                dtModifiedRows.Dispose()
            End If
            If Not cbdModifiedRows Is Nothing Then
                cbdModifiedRows.Dispose()
            End If
            If Not adpModifiedRows Is Nothing Then
                adpModifiedRows.Dispose()
            End If

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 SetData (dt)" & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        Finally
            If Not cnnDatabase Is Nothing Then
                If cnnDatabase.State = ConnectionState.Open Then
                    cnnDatabase.Close()
                End If
                cnnDatabase.Dispose()
            End If
        End Try
    End Function

    ' 修改数据  
    Public Function SetData(ByVal dsModifiedSet As DataSet) As Integer

        ' The DataSet version of SetData saves each table in order, using the same steps as the
        ' single-table version. Missing tables and column mismatches are collected as user
        ' warnings, and the loop continues past them.
        Dim intTable As Integer
        Dim cnnDatabase As OleDbConnection
        Dim dtModifiedTbl, dtModifiedRows As DataTable
        Dim cbdModifiedRows As OleDbCommandBuilder
        Dim adpModifiedRows As OleDbDataAdapter

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return RET_FAILED_USERWARNING
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return RET_FAILED_USERWARNING
        End If

        Try
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            cnnDatabase = New OleDbConnection
            cnnDatabase.ConnectionString = strCnn
            cnnDatabase.Open()

            ' The adapter, builder and change copy are recreated for each table, so the Catch
            ' below can dispose only the objects left from the table being processed when an
            ' exception occurred.
            For intTable = 0 To dsModifiedSet.Tables.Count - 1
                ' 取出需要修改的表
                dtModifiedTbl = dsModifiedSet.Tables(intTable)

                ' 判断表在库中是否存在
                If Me.IsTableExist(cnnDatabase, dtModifiedTbl.TableName) Then

                    ' 得到更新表之前所用的SQL语句
                    Dim strSelectSQL As String = Me.GetSelectSQL(cnnDatabase, dtModifiedTbl)

                    If strSelectSQL <> "" Then

                        adpModifiedRows = New OleDbDataAdapter(strSelectSQL, cnnDatabase)
                        adpModifiedRows.ContinueUpdateOnError = True

                        cbdModifiedRows = New OleDbCommandBuilder
                        cbdModifiedRows.QuotePrefix = "["
                        cbdModifiedRows.QuoteSuffix = "]"

                        cbdModifiedRows.DataAdapter = adpModifiedRows
                        dtModifiedRows = dtModifiedTbl.GetChanges()

                        Debug.WriteLine("*****数据库接口函数 SetData(ds) 更新数据库开始！...")
                        Debug.Flush()

                        If Not dtModifiedRows Is Nothing Then

                            adpModifiedRows.Update(dtModifiedRows)
                            If dtModifiedRows.HasErrors Then
                                For Each dtrModifiedRow As DataRow In dtModifiedRows.Rows
                                    If dtrModifiedRow.HasErrors Then
                                        ' 通常在处理错误行的需要，记录事件
                                        Debug.WriteLine("Update 数据过程中有冲突！ " & dtrModifiedRow.RowError & "错误行目前状态：" & CInt(dtrModifiedRow.RowState))
                                        Debug.Flush()
                                        ' In this overload a failed row is only written to the
                                        ' debug output and cleared. Unlike the single-table
                                        ' version, it does not add to ErrorMessage or change the
                                        ' return code.
                                        dtrModifiedRow.ClearErrors()
                                    End If
                                Next
                            End If
                            dtModifiedRows.Dispose()

                        End If

                        cbdModifiedRows.Dispose()
                        adpModifiedRows.Dispose()

                        Debug.WriteLine("数据库接口函数 SetData(ds) 更新数据库结束！*****")
                        Debug.Flush()

                    Else
                        Dim strTmp As String = String.Format(USR_INF_TBDATANOTMATCH, dtModifiedTbl.TableName)
                        ' Prepended like in CreateTable(DataSet), so the last table processed is
                        ' reported first.
                        p_strErrorMessage = strTmp & vbCrLf & p_strErrorMessage
                    End If
                Else
                    Dim strTmp As String = String.Format(USR_INF_TBNMNOTEXIST, dtModifiedTbl.TableName)
                    p_strErrorMessage = strTmp & vbCrLf & p_strErrorMessage
                End If
            Next intTable

            If p_strErrorMessage = "" Then
                Return RET_SUCCESS
            Else
                Return RET_FAILED_USERWARNING
            End If

        Catch except As Exception
            If Not dtModifiedRows Is Nothing Then
                dtModifiedRows.Dispose()
            End If
            If Not cbdModifiedRows Is Nothing Then
                cbdModifiedRows.Dispose()
            End If
            If Not adpModifiedRows Is Nothing Then
                adpModifiedRows.Dispose()
            End If

            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)

            Debug.WriteLine("错误信息：数据库接口函数 SetData (ds)" & p_strErrorMessage)
            Debug.Flush()

            Return RET_FAILED_SYSTEMERROR

        Finally
            If Not cnnDatabase Is Nothing Then
                If cnnDatabase.State = ConnectionState.Open Then
                    cnnDatabase.Close()
                End If
                cnnDatabase.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "私有辅助函数定义"

    ' 指定的表在库中是否存在
    Private Function IsTableExist(ByVal cnnDatabase As OleDbConnection, ByVal strTableName As String) As Boolean
        ' Compares the name against the TABLE_NAME column of the user-table schema rows, ignoring
        ' case, and stops at the first match. The connection must already be open.
        Dim dtrTableRows As DataRow
        Dim dttSchemaTables As DataTable

        IsTableExist = False

        dttSchemaTables = cnnDatabase.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        For Each dtrTableRows In dttSchemaTables.Rows
            If String.Compare(strTableName, CStr(dtrTableRows("TABLE_NAME")), True) = 0 Then
                IsTableExist = True
                Exit For
            End If
        Next dtrTableRows
        dttSchemaTables.Dispose()
    End Function

    ' 取得建表的SQL语句
    Private Function GetCreateTableSQL(ByVal dtUserDataTable As DataTable) As String

        ' Builds a Jet CREATE TABLE statement from the DataTable. On a column type outside the
        ' mapped set it stores USR_INF_FDTPNOTVALID for that column and returns an empty string.
        Dim dccUserDataColumn As DataColumn
        Dim strColumnName As String
        Dim dtType As Type
        Dim strColumnType As String
        Dim strSQLCreateTable As String = ""

        For Each dccUserDataColumn In dtUserDataTable.Columns
            strColumnName = dccUserDataColumn.ColumnName
            dtType = dccUserDataColumn.DataType

            If dtType Is GetType(Boolean) Then
                strColumnType = FLD_TYPE_BIT
            ElseIf dtType Is GetType(Byte) Then
                ' 无符号整数 1个字节 
                strColumnType = FLD_TYPE_TINYINT
            ElseIf dtType Is GetType(Guid) Then
                ' 长度固定 16个字节
                strColumnType = FLD_TYPE_UNIQUEIDENTIFIER
            ElseIf dtType Is GetType(DateTime) Then
                ' 型日期跨度：100/1/1 到 9999/12/31 宽度8个字节 
                strColumnType = FLD_TYPE_DATETIME
            ElseIf dtType Is GetType(Double) Then
                ' 双精度型，8个字节 
                strColumnType = FLD_TYPE_FLOAT
            ElseIf dtType Is GetType(Short) Then
                ' 有符号整数 2个字节  
                strColumnType = FLD_TYPE_SMALLINT
            ElseIf dtType Is GetType(Integer) Then
                ' 有符号整数 4个字节  
                strColumnType = FLD_TYPE_INTEGER
            ElseIf dtType Is GetType(Long) Then
                ' 相当于AUTOINCREMENT
                If dccUserDataColumn.AutoIncrement Then
                    ' 长整形的一种自动增长型
                    strColumnType = FLD_TYPE_AUTOINCREMENT
                Else
                    ' 有符号长整形整数 4个字节  
                    strColumnType = FLD_TYPE_LONG
                End If
            ElseIf dtType Is GetType(Single) Then
                ' 单精度型，4个字节 
                strColumnType = FLD_TYPE_REAL
            ElseIf dtType Is GetType(String) Then
                ' 文本型   
                If dccUserDataColumn.MaxLength <= 255 Then
                    ' An unlimited string column (MaxLength -1) becomes CHAR(255), and this writes
                    ' 255 back into the caller's column. Lengths 1 to 255 keep their value, and
                    ' anything longer becomes TEXT.
                    If dccUserDataColumn.MaxLength <= -1 Then
                        dccUserDataColumn.MaxLength = 255
                    End If
                    strColumnType = FLD_TYPE_CHAR & "(" & dccUserDataColumn.MaxLength & ")"
                Else
                    strColumnType = FLD_TYPE_TEXT
                End If
            ElseIf dtType Is GetType(Object) Then
                ' 长二进制型 
                strColumnType = FLD_TYPE_OBJECT
            Else
                ' Stops at the first unsupported column, so no partial statement is returned.
                p_strErrorMessage = String.Format(USR_INF_FDTPNOTVALID, strColumnName)
                Return ""
            End If

            ' Primary-key columns end up NOT NULL here because the DataTable clears AllowDBNull
            ' when a column is made part of its primary key.
            If Not dccUserDataColumn.AllowDBNull Then
                strColumnType = strColumnType & " NOT NULL"
            End If

            ' Each column clause ends with a comma; the clauses that follow rely on this, removing
            ' the last character before appending their own text.
            strSQLCreateTable = strSQLCreateTable & "[" & strColumnName & "] " & strColumnType & ","
        Next dccUserDataColumn

        ' 取得键的定义
        If dtUserDataTable.PrimaryKey.Length <> 0 Then

            ' The key columns are joined with commas and the final comma is cut by Mid. For key
            ' columns A and B this gives "PRIMARY KEY([A],[B]) ".
            Dim strKey As String
            Dim dccPrimaryKeyArray() As DataColumn
            Dim intColNum As Integer

            dccPrimaryKeyArray = dtUserDataTable.PrimaryKey
            For intColNum = 0 To dccPrimaryKeyArray.GetUpperBound(0)
                strKey = strKey & "[" & dccPrimaryKeyArray(intColNum).ColumnName & "],"
            Next intColNum

            ' 添加主键约束
            strKey = "PRIMARY KEY(" & Mid(strKey, 1, Len(strKey) - 1) & ") "
            ' This removes the trailing comma of the last column clause before adding the key
            ' clause. The key clause ends in a space, so the next trim removes only that space.
            strSQLCreateTable = Mid(strSQLCreateTable, 1, Len(strSQLCreateTable) - 1) & "," & strKey
        End If

        ' 判断约束
        If dtUserDataTable.Constraints.Count <> 0 Then

            ' DataTable registers its primary key as a UniqueConstraint in Constraints, so this
            ' loop also emits a UNIQUE clause over the primary-key columns.
            Dim dcsUserDataConstraint As Constraint
            Dim dcfUserDataForeignConstraint As ForeignKeyConstraint
            Dim dcuUserDataUniqueConstraint As UniqueConstraint
            Dim intColNum As Integer
            Dim strForeignConstraint, strUniqueConstraint As String

            For Each dcsUserDataConstraint In dtUserDataTable.Constraints

                If TypeOf dcsUserDataConstraint Is ForeignKeyConstraint Then

                    dcfUserDataForeignConstraint = CType(dcsUserDataConstraint, ForeignKeyConstraint)
                    Dim dccColumnArray() As DataColumn = dcfUserDataForeignConstraint.Columns
                    Dim strForeignKey As String = ""

                    For intColNum = 0 To dccColumnArray.Length - 1
                        ' 子表的对应的列
                        strForeignKey = strForeignKey & "[" & dccColumnArray(intColNum).ColumnName & "],"
                    Next intColNum
                    ' 添加外部约束
                    strForeignConstraint = "FOREIGN KEY (" & Mid(strForeignKey, 1, Len(strForeignKey) - 1) & ") REFERENCES [" & dcfUserDataForeignConstraint.RelatedTable.TableName & "] " & "ON UPDATE CASCADE ON DELETE CASCADE "
                    ' The clause lists only this table's columns plus the parent table name, and
                    ' cascades both updates and deletes from the parent.
                    strSQLCreateTable = Mid(strSQLCreateTable, 1, Len(strSQLCreateTable) - 1) & "," & strForeignConstraint

                End If

                If TypeOf dcsUserDataConstraint Is UniqueConstraint Then
                    dcuUserDataUniqueConstraint = CType(dcsUserDataConstraint, UniqueConstraint)
                    Dim dccColumnArray() As DataColumn = dcuUserDataUniqueConstraint.Columns
                    Dim strUnique As String = ""
                    For intColNum = 0 To dccColumnArray.Length - 1
                        strUnique = strUnique & "[" & dccColumnArray(intColNum).ColumnName & "],"
                    Next intColNum

                    strUniqueConstraint = "UNIQUE (" & Mid(strUnique, 1, Len(strUnique) - 1) & ") "
                    ' Like the foreign-key clause, this trims the last character (a comma or a
                    ' trailing space) before appending, and ends with a space for the next trim.
                    strSQLCreateTable = Mid(strSQLCreateTable, 1, Len(strSQLCreateTable) - 1) & "," & strUniqueConstraint
                End If

            Next dcsUserDataConstraint
        End If

        ' Drops the final character, either the column list's trailing comma or a clause's
        ' trailing space. For table Item with key Id (Integer) and Name (unlimited String), the
        ' result is: CREATE TABLE [Item]([Id] INTEGER NOT NULL,[Name] CHAR(255),PRIMARY
        ' KEY([Id]),UNIQUE ([Id])).
        strSQLCreateTable = Mid(strSQLCreateTable, 1, Len(strSQLCreateTable) - 1)
        Return "CREATE TABLE [" & dtUserDataTable.TableName & "](" & strSQLCreateTable & ")"
    End Function

    ' 取得更新数据的SQL语句
    Private Function GetSelectSQL(ByVal cnnDatabase As OleDbConnection, ByVal dtModifiedTbl As DataTable) As String

        ' Returns a bracketed SELECT of all DataTable columns from the same-named table. It
        ' returns an empty string when running that SELECT raises an OleDbException.
        Dim intCount As Integer
        Dim cmdGetExistData As OleDbCommand
        Dim drGetExistData As OleDbDataReader

        Dim strSelectSQL, strColumns As String

        Try
            strSelectSQL = ""
            strColumns = ""

            For intCount = 0 To dtModifiedTbl.Columns.Count - 1
                strColumns = strColumns & "[" & dtModifiedTbl.Columns(intCount).ColumnName & "],"
            Next intCount
            ' This removes the trailing comma. For columns Id and Name the statement becomes
            ' SELECT [Id],[Name] FROM [Item].
            strColumns = Left(strColumns, Len(strColumns) - 1)

            strSelectSQL = "SELECT " & strColumns & " FROM [" & dtModifiedTbl.TableName & "]"

            ' 取得更新表之前所用的SQL语句
            cmdGetExistData = New OleDbCommand(strSelectSQL, cnnDatabase)
            ' The reader is opened only to make the provider check that the table and every column
            ' name exist; no rows are read.
            drGetExistData = cmdGetExistData.ExecuteReader()
            drGetExistData.Close()
            cmdGetExistData.Dispose()

            GetSelectSQL = strSelectSQL

        Catch excep As OleDbException
            ' Only OleDbException is handled here; any other exception passes up to the calling
            ' SetData, which reports it as RET_FAILED_SYSTEMERROR.
            If Not cmdGetExistData Is Nothing Then
                cmdGetExistData.Dispose()
            End If

            strSelectSQL = ""
            GetSelectSQL = strSelectSQL
        End Try
    End Function

#End Region

#Region "SQL语句操作函数定义"

    ' 执行SQL语句(INSERT/UPDATE/DELETE)
    ' 返回值: SQL语句影响的行数
    Public Function ExecSQLCmd(ByVal strSQLCMD As String, Optional ByVal strTableName As String = "") As Integer
        ' Runs any non-query statement and returns the provider's affected-row count. Every
        ' failure returns -1, and ErrorMessage then tells a precondition warning from a caught
        ' exception.
        Dim cmdExecSQL As OleDbCommand
        Dim cnnDatabase As OleDbConnection

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Debug.WriteLine("警告信息：数据库接口函数 ExecSQLCmd " & p_strErrorMessage)
            Debug.Flush()
            ' The -1 result is shared with exceptions, so callers must read ErrorMessage to tell
            ' the cases apart.
            Return -1	' user device warning
        End If

        If Not File.Exists(p_strDatabaseName) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Debug.WriteLine("警告信息：数据库接口函数 ExecSQLCmd " & p_strErrorMessage)
            Debug.Flush()
            Return -1	' user device warning
        End If

        Try
            Dim intRowsAffected As Integer
            Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
            cnnDatabase = New OleDbConnection
            cnnDatabase.ConnectionString = strCnn
            cnnDatabase.Open()

            cmdExecSQL = New OleDbCommand(strSQLCMD, cnnDatabase)

            ' The optional table name is only tested for existence before running the command; the
            ' command text is not compared with it.
            If strTableName <> "" Then
                If Not Me.IsTableExist(cnnDatabase, strTableName) Then
                    p_strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, strTableName)
                    Debug.WriteLine("警告信息：数据库接口函数 ExecSQLCmd " & p_strErrorMessage)
                    Debug.Flush()
                    Return -1	' user device warning
                End If
            End If

            ' The count comes straight from ExecuteNonQuery, for example 3 for an UPDATE that
            ' changed three rows.
            intRowsAffected = cmdExecSQL.ExecuteNonQuery()
            cmdExecSQL.Dispose()

            Return intRowsAffected

        Catch except As Exception
            If Not cmdExecSQL Is Nothing Then
                cmdExecSQL.Dispose()
            End If
            p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, except.Source & ":" & except.Message)
            Debug.WriteLine("错误信息：数据库接口函数 ExecSQLCmd " & p_strErrorMessage)
            Debug.Flush()
            Return -1

        Finally
            ' This also runs after the early Return -1 for a missing table, so the connection is
            ' closed on that path as well.
            If Not cnnDatabase Is Nothing Then
                If cnnDatabase.State = ConnectionState.Open Then
                    cnnDatabase.Close()
                End If
                cnnDatabase.Dispose()
            End If
        End Try
    End Function

#End Region

End Class
