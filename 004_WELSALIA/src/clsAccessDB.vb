Imports System.Data.OleDb
Imports System.IO
Imports ADODB
Imports ADOX

''' <summary>
''' The only state kept between calls is the database path and the text of the last error. One
''' instance can therefore serve many calls in sequence, but each call replaces the ErrorMessage
''' left by the previous one.
''' </summary>
Public Class clsAccessDB

#Region "常量定义"

    ''' <summary>
    ''' Return codes shared by most public methods. A caller compares the result with these values
    ''' and reads ErrorMessage whenever the result is not 0.
    ''' </summary>
    Private Const RET_SUCCESS As Integer = 0                    '成功执行的返回值
    Private Const RET_FAILED_USERWARNING As Integer = 1        '用户输入错误造成失败的返回值
    Private Const RET_FAILED_SYSTEMERROR As Integer = 2        '系统错误造成失败的返回值


    ''' <summary>
    ''' {0} receives the database path. Every connection in the class is built from this one format,
    ''' whether OleDb, ADODB or the ADOX Create call, so changing the provider here changes it
    ''' everywhere.
    ''' </summary>
    Private Const CNN_FORMAT_OLEDB As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}"

    ''' <summary>
    ''' Message templates whose {0} receives the path or a table name. The templates without a
    ''' placeholder are still passed through String.Format, which returns them unchanged.
    ''' </summary>
    Private Const USR_INF_DBNMISEXIST As String = "Database ({0}) has already existed."
    Private Const USR_INF_DBNMNOTEXIST As String = "Database ({0}) did not exist."
    Private Const USR_INF_DBCREATESQL As String = "Can not create database ({0})."
    Private Const USR_INF_DBNMISNULL As String = "Database name is null."
    Private Const USR_INF_TBNMISEXIST As String = "Table ({0}) has already existed."
    Private Const USR_INF_TBNMNOTEXIST As String = "Table ({0}) did not exist."
    Private Const USR_INF_TBCREATESQL As String = "Can not create table ({0})."
    Private Const USR_INF_TBDATANOTMATCH As String = "Table's data ({0}) is not match with database, can not update data."
    Private Const USR_INF_FDTPNOTVALID As String = "Field's type ({0}) is not valid."
    Private Const USR_INF_MUSTSELECTSQL As String = "If need get data, SQL command must be SELECT."

    ''' <summary>
    ''' Exception texts join the exception's Source and Message with a colon. For example, source X
    ''' and message Y give "Exception: X:Y".
    ''' </summary>
    Private Const SYS_ERR_EXCEPTION As String = "Exception: {0}"
    Private Const SYS_ERR_COMEXCEPTION As String = "COMException: {0}"

    ''' <summary>
    ''' Jet SQL type names written by GetCreateTableSQL. Each supported .NET column type maps to one
    ''' of these, with two exceptions. Int64 picks AUTOINCREMENT or LONG by the column's
    ''' AutoIncrement flag. String picks VARCHAR with a length, or TEXT, by MaxLength.
    ''' </summary>
    Private Const FLD_TYPE_BIT As String = "BIT"
    Private Const FLD_TYPE_TINYINT As String = "TINYINT"
    ''' <summary>
    ''' The text sent in SQL is GUID, even though the constant is named after UNIQUEIDENTIFIER.
    ''' </summary>
    Private Const FLD_TYPE_UNIQUEIDENTIFIER As String = "GUID"
    Private Const FLD_TYPE_DATETIME As String = "DATETIME"
    Private Const FLD_TYPE_FLOAT As String = "FLOAT"
    Private Const FLD_TYPE_SMALLINT As String = "SMALLINT"
    Private Const FLD_TYPE_INTEGER As String = "INTEGER"
    Private Const FLD_TYPE_LONG As String = "LONG"
    Private Const FLD_TYPE_AUTOINCREMENT As String = "AUTOINCREMENT"
    Private Const FLD_TYPE_REAL As String = "REAL"
    ''' <summary>
    ''' This is the one type name that gets a length suffix appended in GetCreateTableSQL; all the
    ''' others are written bare.
    ''' </summary>
    Private Const FLD_TYPE_CHAR As String = "VARCHAR"
    Private Const FLD_TYPE_TEXT As String = "TEXT"
    Private Const FLD_TYPE_OBJECT As String = "IMAGE"
#End Region
#Region "=================    属性定义    ================="
    ''' <summary>
    ''' File.Exists and the Jet connection string both receive this same text, so a relative path
    ''' resolves against the process's current directory.
    ''' </summary>
    Private p_strDatabaseName As String     '要进行操作的数据库名称
    ''' <summary>
    ''' Several methods decide success only by testing whether this is still empty after their work.
    ''' The multi-table methods prepend one line per problem, so the newest message comes first.
    ''' </summary>
    Private p_strErrorMessage As String     '错误提示信息，说明错误原因
#End Region
#Region "=================    属性定义过程  ================="
    ''' <summary>
    ''' 设置数据库名称
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>设置要进行操作的数据库名称</remarks>
    Public Property DBName() As String
        Get
            Return p_strDatabaseName
        End Get
        Set(ByVal Value As String)
            ' Setting the name neither creates nor checks the file. Only the constructor that
            ' takes a name creates a missing database.
            p_strDatabaseName = Value
        End Set
    End Property

    ''' <summary>
    ''' 获取错误提示信息
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>获取错误提示信息，说明错误原因</remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Reading the message does not clear it; it stays until the next operation resets it.
            Return (p_strErrorMessage)
        End Get
    End Property
#End Region

#Region "=================   构造函数和析构函数   ================="
    ''' <summary>
    ''' Both fields start empty, so the guarded operations report the "Database name is null"
    ''' message until DBName is set.
    ''' </summary>
    Public Sub New()
        p_strDatabaseName = ""
        p_strErrorMessage = ""
    End Sub
    ''' <summary>
    ''' Stores the path and, when no file exists there, creates an empty database with the same ADOX
    ''' steps as CreateDatabase. A failure does not throw: the caller learns of it only by reading
    ''' ErrorMessage after construction.
    ''' </summary>
    Public Sub New(ByVal strDBName As String)
        p_strErrorMessage = ""
        p_strDatabaseName = strDBName
        ' An existing file is left untouched, so passing the path of a current database just
        ' attaches this object to it.
        If File.Exists(p_strDatabaseName) = False Then
            Dim dbx As ADOX.Catalog = Nothing
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                If strCnn <> "" Then
                    dbx = New ADOX.Catalog()
                    ' Catalog.Create builds the new database file named by the connection string's
                    ' Data Source.
                    dbx.Create(strCnn)
                    ' Dropping the reference and then collecting and waiting for finalizers lets
                    ' the COM object behind the catalog be released before the constructor
                    ' returns, rather than at some later collection.
                    dbx = Nothing
                    System.GC.Collect()
                    System.GC.WaitForPendingFinalizers()
                End If
            Catch comEx As System.Runtime.InteropServices.COMException
                If dbx IsNot Nothing Then
                    dbx = Nothing
                End If
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                p_strErrorMessage = String.Format(SYS_ERR_COMEXCEPTION, comEx.Source + ":" + comEx.Message)
            Catch ex As Exception
                If dbx IsNot Nothing Then
                    dbx = Nothing
                End If
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
            End Try
        End If
    End Sub
#End Region

#Region "================= 设置数据库信息    ================="
    ''' <summary>
    ''' Works like CreateTable(DataTable) but runs the caller's own CREATE statement instead of
    ''' generating one. The DataTable supplies only the name used for the existence check and the
    ''' messages. The result is 1 with a message if that table exists or strSQLCmd is empty, 0 after
    ''' the statement commits, and 2 on any exception.
    ''' </summary>
    Public Function CreateTableEx(ByVal dtUserDataTable As DataTable, ByVal strSQLCmd As String) As Integer
        Dim cmdCreateTable As OleDbCommand = Nothing
        Dim cnnDatabase As OleDbConnection = Nothing

        ' Cleared first so the empty-message test at the end reflects only this call.
        p_strErrorMessage = ""

        ' The empty-name test comes before File.Exists so the message names the actual problem.
        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = True Then
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                ' The existence check uses the DataTable's name, not any name inside strSQLCmd, so
                ' the two have to agree for the check to mean anything.
                If IsTableExist(cnnDatabase, dtUserDataTable.TableName) <> True Then     '如果表不存在，创建表
                    If strSQLCmd <> "" Then     '如果strSQLCmd不是空串，执行strSQLCmd
                        ' The statement runs in a transaction that is committed at once. If
                        ' ExecuteNonQuery throws, Commit is skipped, the Catch reports code 2, and
                        ' the Finally closes the connection with the transaction uncommitted.
                        Dim tsn As OleDbTransaction = cnnDatabase.BeginTransaction()
                        cmdCreateTable = New OleDbCommand(strSQLCmd, cnnDatabase, tsn)
                        cmdCreateTable.ExecuteNonQuery()
                        tsn.Commit()
                        cmdCreateTable.Dispose()
                    Else
                        Dim tmpInfo As String = String.Format(USR_INF_TBCREATESQL, dtUserDataTable.TableName)
                        ' The field was reset at the start, so this produces the message followed
                        ' by one CrLf.
                        p_strErrorMessage = tmpInfo & vbCrLf & p_strErrorMessage
                    End If
                Else
                    Dim tmpInfo As String = String.Format(USR_INF_TBNMISEXIST, dtUserDataTable.TableName)
                    p_strErrorMessage = tmpInfo & vbCrLf & p_strErrorMessage
                End If

                ' Success is judged by ErrorMessage being empty rather than by a flag, so any
                ' branch that stored a message turns the result into 1.
                If p_strErrorMessage = "" Then
                    Return (RET_SUCCESS)
                Else
                    Return (RET_FAILED_USERWARNING)
                End If
            Catch exception As Exception
                ' The command variable is still Nothing if the failure came before it was built,
                ' for example in Open, so Dispose is skipped in that case.
                If cmdCreateTable IsNot Nothing Then cmdCreateTable.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                ' Finally also runs after the Return statements inside Try, so every path closes
                ' and disposes this call's connection.
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If

    End Function

    ''' <summary>
    ''' 创建空数据库
    ''' </summary>
    ''' <returns>integer</returns>
    ''' <remarks>在p_strDatabaseName指定的路径创建空数据库，p_strDatabaseName必须为数据库文件的绝对路径和文件名</remarks>
    Public Function CreateDatabase() As Integer
        ' Creates an empty database at the stored path through ADOX and opens no ADO.NET
        ' connection.
        Dim dbx As ADOX.Catalog = Nothing
        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = True Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件已存在，返回用户出错信息
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                If strCnn <> "" Then
                    dbx = New ADOX.Catalog()
                    ' Create both makes the file and opens it through the catalog, so the
                    ' reference is dropped and collected right after.
                    dbx.Create(strCnn)
                    dbx = Nothing
                    System.GC.Collect()
                    System.GC.WaitForPendingFinalizers()
                Else
                    p_strErrorMessage = String.Format(USR_INF_DBCREATESQL, p_strDatabaseName)
                End If
                If (p_strErrorMessage = "") Then
                    Return (RET_SUCCESS)
                Else
                    Return (RET_FAILED_USERWARNING)
                End If

            Catch comEx As System.Runtime.InteropServices.COMException
                If dbx IsNot Nothing Then
                    dbx = Nothing
                End If
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                p_strErrorMessage = String.Format(SYS_ERR_COMEXCEPTION, comEx.Source + ":" + comEx.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Catch ex As Exception
                If dbx IsNot Nothing Then
                    dbx = Nothing
                End If
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
                Return (RET_FAILED_SYSTEMERROR)
            End Try
        End If
    End Function

    ''' <summary>
    ''' 删除数据库
    ''' </summary>
    ''' <returns>integer</returns>
    ''' <remarks>删除p_strDatabaseName指定的数据库</remarks>
    Public Function DropDatabase() As Integer
        ' Deletes the file with File.Delete and opens no connection. If the file is held open
        ' elsewhere, File.Delete throws and the method returns 2 with that exception's text.
        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Try
                File.Delete(p_strDatabaseName)
                Return (RET_SUCCESS)
            Catch exception As Exception
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            End Try
        End If
    End Function

    ''' <summary>
    ''' 创建数据库表
    ''' </summary>
    ''' <param name="dtUserDataTable">DataSet: 包含了新建数据库表的内部结构</param>
    ''' <returns>integer</returns>
    ''' <remarks>在p_strDatabaseName指定的数据库中创建新表内部结构由dtUserDataTable表示
    ''' 在这个过程中自动生成SQL的建表命令并执行，将返回执行过程中所遇到的错误。返回值整数的用法和其他过程返回值用法一致
    ''' </remarks>
    Public Function CreateTable(ByVal dtUserDataTable As DataTable) As Integer
        ' Generates CREATE TABLE text from the DataTable's columns, primary key and constraints,
        ' then runs it in a committed transaction. The result is 1 with a message when the table
        ' already exists (matched without regard to case) or when a column type cannot be mapped.
        ' An existing table is never altered or replaced.
        Dim cmdCreateTable As OleDbCommand
        Dim cnnDatabase As OleDbConnection

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = True Then
            Try
                Dim tmpsql As String
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                If IsTableExist(cnnDatabase, dtUserDataTable.TableName) <> True Then     '如果表不存在，创建表
                    ' An empty string means GetCreateTableSQL met a column type it cannot map. It
                    ' has already stored the field-type message, but the Else branch below
                    ' overwrites that with the generic "Can not create table" text.
                    tmpsql = GetCreateTableSQL(dtUserDataTable)
                    If tmpsql <> "" Then
                        Dim tsn As OleDbTransaction = cnnDatabase.BeginTransaction()
                        cmdCreateTable = New OleDbCommand(tmpsql, cnnDatabase, tsn)
                        cmdCreateTable.ExecuteNonQuery()
                        tsn.Commit()
                        cmdCreateTable.Dispose()
                    Else
                        p_strErrorMessage = String.Format(USR_INF_TBCREATESQL, dtUserDataTable.TableName)
                    End If
                Else
                    p_strErrorMessage = String.Format(USR_INF_TBNMISEXIST, dtUserDataTable.TableName)
                End If

                If p_strErrorMessage = "" Then
                    Return (RET_SUCCESS)
                Else
                    Return (RET_FAILED_USERWARNING)
                End If
            Catch exception As Exception
                If cmdCreateTable IsNot Nothing Then cmdCreateTable.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the generated CREATE TABLE text without opening a connection, or an empty string for
    ''' an unmappable column. ErrorMessage is not reset here, so after a successful call it still
    ''' holds whatever the previous operation left.
    ''' </summary>
    Public Function GetSqlCrateCmd(ByVal dt As DataTable) As String

        Return GetCreateTableSQL(dt)

    End Function

    ''' <summary>
    ''' 创建数据库表
    ''' </summary>
    ''' <param name="dsUserDataSet">DataSet: 包含了新建数据库表的内部结构</param>
    ''' <returns>integer</returns>
    ''' <remarks>在p_strDatabaseName指定的数据库中创建新表内部结构由dtUserDataSet表示
    ''' 在这个过程中自动生成SQL的建表命令并执行，将返回执行过程中所遇到的错误。返回值整数的用法和其他过程返回值用法一致
    ''' </remarks>
    Public Function CreateTable(ByVal dsUserDataSet As DataSet) As Integer
        ' Creates each table of the DataSet in index order over one connection, committing each
        ' CREATE on its own, so tables created before a later failure stay in the database.
        ' Problems that do not throw are collected one per line and the loop goes on: an existing
        ' table, too many columns or an unmappable type. An exception stops the loop and returns
        ' 2.
        Dim cmdCreateTable As OleDbCommand
        Dim cnnDatabase As OleDbConnection

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Try
                Dim tmpTbl As DataTable
                Dim tmpFldCnt As Integer
                Dim tmpSTR As String
                Dim tmpsql As String
                Dim tmpTblCnt As Integer
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                ' GetCreateTableSQL adds a REFERENCES clause that names the related table. The
                ' order of tables in the DataSet therefore decides whether that table already
                ' exists when the clause runs.
                For tmpTblCnt = 0 To dsUserDataSet.Tables.Count - 1      '循环对DataSet中的每一个表依次创建
                    tmpTbl = dsUserDataSet.Tables.Item(tmpTblCnt)
                    If IsTableExist(cnnDatabase, tmpTbl.TableName) <> True Then    '如果表不存在，创建表
                        tmpFldCnt = tmpTbl.Columns.Count
                        ' Only tables with at most 254 columns are sent. A table with 300 columns,
                        ' for example, gets an empty tmpsql, is reported with the "Can not create
                        ' table" message, and the loop moves on.
                        If tmpFldCnt < 255 Then         '字段数小于65535才能创建，这里限制255个
                            tmpsql = GetCreateTableSQL(tmpTbl)
                        Else
                            tmpsql = ""
                        End If

                        If tmpsql <> "" Then
                            Dim tsn As OleDbTransaction = cnnDatabase.BeginTransaction()
                            cmdCreateTable = New OleDbCommand(tmpsql, cnnDatabase, tsn)
                            cmdCreateTable.ExecuteNonQuery()
                            tsn.Commit()
                            cmdCreateTable.Dispose()
                        Else
                            tmpSTR = String.Format(USR_INF_TBCREATESQL, tmpTbl.TableName)
                            ' Prepending puts the newest problem first. If tables A and then B
                            ' both already exist, the result reads B's line, then A's line, each
                            ' ending in CrLf.
                            p_strErrorMessage = tmpSTR & vbCrLf & p_strErrorMessage
                        End If
                    Else
                        tmpSTR = String.Format(USR_INF_TBNMISEXIST, tmpTbl.TableName)
                        p_strErrorMessage = tmpSTR & vbCrLf & p_strErrorMessage
                    End If
                Next

                If p_strErrorMessage = "" Then
                    Return (RET_SUCCESS)
                Else
                    Return (RET_FAILED_USERWARNING)
                End If
            Catch exception As Exception
                If cmdCreateTable IsNot Nothing Then cmdCreateTable.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' 删除所有数据库表
    ''' </summary>
    ''' <returns>integer</returns>
    ''' <remarks>删除p_strDatabaseName指定的数据库中的所有表</remarks>
    Public Function DropTable() As Integer
        ' Drops every table listed by the schema rowset with type TABLE, each with its own DROP
        ' TABLE and outside any transaction. An exception midway leaves the earlier tables already
        ' dropped and returns 2.
        Dim cmdDropTable As OleDbCommand
        Dim cnnDatabase As OleDbConnection
        Dim tbs As DataTable
        Dim tmppr As System.Data.DataRow
        Dim tmpTblName As String
        Dim tmpsql As String

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                ' The restriction array stands for catalog, schema, table name and table type.
                ' Only the type is fixed, to TABLE, which keeps views and system tables out of the
                ' list.
                tbs = cnnDatabase.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                ' The schema DataTable is filled before the loop starts, so dropping tables does
                ' not disturb the iteration.
                For Each tmppr In tbs.Rows
                    tmpTblName = tmppr("TABLE_NAME")
                    tmpsql = ""
                    ' Square brackets let table names that contain spaces or match reserved words
                    ' pass through DROP TABLE.
                    tmpsql = "DROP TABLE [" & tmpTblName & "]"
                    cmdDropTable = New OleDbCommand(tmpsql, cnnDatabase)
                    cmdDropTable.ExecuteNonQuery()
                    cmdDropTable.Dispose()
                Next
                Return (RET_SUCCESS)
            Catch exception As Exception
                If cmdDropTable IsNot Nothing Then cmdDropTable.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' 删除数据库表
    ''' </summary>
    ''' <param name="strTblName">String: 指定要删除的表名</param>
    ''' <returns>integer</returns>
    ''' <remarks>删除p_strDatabaseName指定的数据库中的表strTblName</remarks>
    Public Function DropTable(ByVal strTblName As String) As Integer
        ' Drops one table after confirming that it exists, with a match that ignores case. A
        ' missing table gives code 1 with the "did not exist" message rather than an exception
        ' from the provider.
        Dim cmdDropTable As OleDbCommand
        Dim cnnDatabase As OleDbConnection

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = True Then
            Try
                Dim tmpsql As String
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection()
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                If IsTableExist(cnnDatabase, strTblName) = True Then     '如果表存在，删除表
                    tmpsql = "DROP TABLE [" & strTblName & "]"
                    cmdDropTable = New OleDbCommand(tmpsql, cnnDatabase)
                    cmdDropTable.ExecuteNonQuery()
                    cmdDropTable.Dispose()
                Else
                    p_strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, strTblName)
                End If

                If p_strErrorMessage = "" Then
                    Return (RET_SUCCESS)
                Else
                    Return (RET_FAILED_USERWARNING)
                End If
            Catch exception As Exception
                If cmdDropTable IsNot Nothing Then cmdDropTable.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function

#End Region

#Region "================= 读取数据库信息    ================="
    ''' <summary>
    ''' 读取数据库表
    ''' </summary>
    ''' <param name="strSQLCMDString">String</param>
    ''' <param name="_dtUserByRef">DataTable</param>
    ''' <param name="blnIsSchema">Boolean</param>
    ''' <returns>integer</returns>
    ''' <remarks>读取p_strDatabaseName中数据库表数据，strSQLCMDString为SELECT命令，将可能的错误信息返回到ErrorMessage属性中
    ''' 读取表数据到dtUser表内,参数blnIsSchema决定是否拷贝表的结构</remarks>
    Public Function GetData(ByVal strSQLCMDString As String, ByRef _dtUserByRef As DataTable, Optional ByVal blnIsSchema As Boolean = False) As Integer
        ' Fills the caller's DataTable with the rows of a SELECT. Fill adds to whatever the table
        ' already holds, and merges rows by primary key when the table has one. The result is 0 on
        ' success, 1 for the guards and the SELECT check, and 2 on any exception, including a
        ' Nothing table.
        Dim cnnDatabase As OleDbConnection
        Dim oadpDatabase As OleDbDataAdapter

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        ElseIf (UCase$(Left$(strSQLCMDString, 6)) <> "SELECT") Then
            p_strErrorMessage = String.Format(USR_INF_MUSTSELECTSQL)
            Return (RET_FAILED_USERWARNING)         '命令不是SELECT，返回用户出错信息
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection()
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                ' The SQL text goes to the adapter exactly as given, so any joins or WHERE clause
                ' after SELECT run unchanged.
                oadpDatabase = New OleDbDataAdapter(strSQLCMDString, cnnDatabase)
                ' FillSchema first copies column types, keys and constraints from the query's
                ' source into the table, so the Fill that follows can merge rows by key instead of
                ' only appending.
                If blnIsSchema = True Then oadpDatabase.FillSchema(_dtUserByRef, SchemaType.Mapped)
                oadpDatabase.Fill(_dtUserByRef)
                oadpDatabase.Dispose()
                Return (RET_SUCCESS)
            Catch exception As Exception
                If oadpDatabase IsNot Nothing Then oadpDatabase.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' Fills tables that already exist in the caller's DataSet, using one SELECT * for each name in
    ''' arrTableName, with each result going into the DataSet table of that same name. When strCon
    ''' is given it is appended after the FROM clause: table T with strCon "WHERE ID &gt; 5" gives
    ''' "SELECT * FROM [T] WHERE ID &gt; 5".
    ''' </summary>
    Public Function GetData(ByVal strSQLCMDString() As String, ByRef _dsUserByRef As DataSet _
                            , ByVal arrTableName As ArrayList, Optional ByVal strCon As String = Nothing _
                            , Optional ByVal blnIsSchema As Boolean = False) As Integer
        Dim cnnDatabase As OleDbConnection
        Dim oadpDatabase As OleDbDataAdapter

        p_strErrorMessage = ""
        Dim i As Integer
        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection()
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                Dim t1 As Date = Date.Now
                Dim strSql As String
                For i = 0 To arrTableName.Count - 1
                    ' In VB, comparing a string with Nothing by = is also true for an empty
                    ' string, so both "" and Nothing produce the plain SELECT *.
                    If strCon = Nothing Then
                        strSql = String.Format("SELECT * FROM [{0}]", arrTableName.Item(i))

                    Else
                        strSql = String.Format("SELECT * FROM [{0}] {1}", arrTableName.Item(i), strCon)
                    End If
                    If (UCase$(Left$(strSql, 6)) <> "SELECT") Then
                        p_strErrorMessage = String.Format(USR_INF_MUSTSELECTSQL)
                        Return (RET_FAILED_USERWARNING)         '命令不是SELECT，返回用户出错信息
                    End If
                    ' Each table gets a new adapter on the one open connection, and that adapter
                    ' is disposed before the next one is made.
                    oadpDatabase = New OleDbDataAdapter(strSql, cnnDatabase)
                    If blnIsSchema = True Then
                        ' Tables.Item by name returns Nothing for a name the DataSet lacks.
                        ' FillSchema or Fill then throws, and the method returns 2.
                        oadpDatabase.FillSchema(_dsUserByRef.Tables.Item(arrTableName.Item(i)), SchemaType.Mapped)
                    End If
                    Dim intRtn As Integer = oadpDatabase.Fill(_dsUserByRef.Tables.Item(arrTableName.Item(i)))
                    oadpDatabase.Dispose()
                Next
                Return (RET_SUCCESS)
            Catch exception As Exception
                If oadpDatabase IsNot Nothing Then oadpDatabase.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                ' When the failure happens inside the loop, i still indexes the table being read,
                ' so the logged line names that table.
                WriteDebugInformation("错误信息：数据库接口函数 GetData (dt)" & arrTableName(i) & p_strErrorMessage, enumDebugInfo.DebugError)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function

#End Region

#Region "================= 更新数据库信息    ================="
    ''' <summary>
    ''' 更新数据表
    ''' </summary>
    ''' <param name="dtModifiedTbl">DataTable</param>
    ''' <returns>integer</returns>
    ''' <remarks>将dtModifiedTbl所对应的数据库表更新到p_strDatabaseName中的数据表中,将可能的错误信息返回到ErrorMessage属性中</remarks>
    Public Function SetData(ByVal dtModifiedTbl As DataTable) As Integer
        ' Writes only the pending changes of one DataTable to the database table of the same name.
        ' The table has to exist, and every DataTable column has to exist in it; GetSelectSQL
        ' checks this by running a SELECT of those columns. The INSERT, UPDATE and DELETE commands
        ' come from OleDbCommandBuilder, so the selected columns need to include a primary key
        ' before updates and deletes can be generated.
        Dim cnnDatabase As OleDbConnection
        Dim dtTblChanges As DataTable = Nothing
        Dim cmdBldr As OleDbCommandBuilder = Nothing
        Dim oadpDatabase As OleDbDataAdapter = Nothing

        p_strErrorMessage = ""

        If IsNothing(dtModifiedTbl) Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据表为空，返回用户出错信息
        ElseIf p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                If IsTableExist(cnnDatabase, dtModifiedTbl.TableName) = True Then       '如果tmpTbl存在
                    Dim strSQL As String = GetSelectSQL(cnnDatabase, dtModifiedTbl)
                    ' GetSelectSQL returns an empty string when the database rejects that SELECT.
                    ' For example, a column present in the DataTable but absent from the database
                    ' table gives the "not match" message here.
                    If strSQL <> "" Then        '如果tmpTbl的类型和已有表的类型一样，可以更新，否则不更新
                        oadpDatabase = New OleDbDataAdapter(strSQL, cnnDatabase)
                        ' A row that fails to save gets a RowError on the copy instead of
                        ' throwing, and the loop below adds each RowError to ErrorMessage, so a
                        ' failed row makes the method return RET_FAILED_USERWARNING.
                        oadpDatabase.ContinueUpdateOnError = True
                        ' Brackets as quote characters make the generated commands wrap table and
                        ' column names, matching the bracketed SELECT from GetSelectSQL. The
                        ' builder reads its schema from the adapter's SELECT, so it is attached
                        ' before Update runs.
                        cmdBldr = New OleDbCommandBuilder
                        cmdBldr.QuotePrefix = "["
                        cmdBldr.QuoteSuffix = "]"
                        cmdBldr.DataAdapter = oadpDatabase
                        ' GetChanges returns a copy that holds only added, modified and deleted
                        ' rows, or Nothing when there are none. Update works on that copy, so the
                        ' caller's DataTable keeps its row states, and the same changes are sent
                        ' again on a later call unless the caller accepts them.
                        dtTblChanges = dtModifiedTbl.GetChanges
                        ' Called before the Nothing check, so it receives Nothing when the table
                        ' has no pending changes.
                        WriteDebugFileDBInfo(dtTblChanges)
                        ' Is binds tighter than Not, so this reads as Not (dtTblChanges Is
                        ' Nothing). With no changes the update step is skipped and only earlier
                        ' messages decide the result.
                        If (Not (dtTblChanges) Is Nothing) Then
                            oadpDatabase.Update(dtTblChanges)
                            If (dtTblChanges.HasErrors) Then
                                For Each row As DataRow In dtTblChanges.Rows()
                                    If (row.HasErrors) Then
                                        ' Rows that saved are already in the database. A single
                                        ' failed row still makes the whole call return 1, with the
                                        ' last failed row's error first.
                                        p_strErrorMessage = row.RowError & vbCrLf & p_strErrorMessage
                                    End If
                                Next
                            End If
                            dtTblChanges.Dispose()
                        End If
                        cmdBldr.Dispose()
                        oadpDatabase.Dispose()
                    Else
                        p_strErrorMessage = String.Format(USR_INF_TBDATANOTMATCH, dtModifiedTbl.TableName)
                    End If
                Else
                    p_strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, dtModifiedTbl.TableName)
                End If

                If p_strErrorMessage = "" Then
                    Return (RET_SUCCESS)
                Else
                    Return (RET_FAILED_USERWARNING)
                End If
            Catch exception As Exception
                ' Disposes whatever this table's update had created before the exception and
                ' reports code 2. Rows already written by Update stay written.
                If dtTblChanges IsNot Nothing Then dtTblChanges.Dispose()
                If cmdBldr IsNot Nothing Then cmdBldr.Dispose()
                If oadpDatabase IsNot Nothing Then oadpDatabase.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    '''  更新数据库
    ''' </summary>
    ''' <param name="dsModifiedSet">DataSet</param>
    ''' <returns>integer</returns>
    ''' <remarks>将dsModifiedSet所对应的数据库更新到p_strDatabaseName中的数据库中,将可能的错误信息返回到ErrorMessage属性中</remarks>
    Public Function SetData(ByVal dsModifiedSet As DataSet) As Integer
        ' Runs the same per-table update as SetData(DataTable) for every table of the DataSet over
        ' one connection. Row errors from Update are cleared instead of being added to
        ' ErrorMessage, so rows that failed to save can still yield 0. Only a missing table or a
        ' column mismatch produces 1.
        Dim cnnDatabase As OleDbConnection
        Dim dtModifiedTbl As DataTable
        Dim dtTblChanges As DataTable = Nothing
        Dim cmdBldr As OleDbCommandBuilder = Nothing
        Dim oadpDatabase As OleDbDataAdapter = Nothing

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                Dim iTbl As Integer
                For iTbl = 0 To dsModifiedSet.Tables.Count - 1
                    dtModifiedTbl = dsModifiedSet.Tables.Item(iTbl)
                    If IsTableExist(cnnDatabase, dtModifiedTbl.TableName) = True Then       '如果tmpTbl存在
                        Dim strSQL As String = GetSelectSQL(cnnDatabase, dtModifiedTbl)
                        If strSQL <> "" Then        '如果tmpTbl的类型和已有表的类型一样，可以更新，否则不更新
                            oadpDatabase = New OleDbDataAdapter(strSQL, cnnDatabase)
                            oadpDatabase.ContinueUpdateOnError = True
                            ' A new builder and adapter are made for each table and disposed at
                            ' the end of that pass. They are declared outside the loop so the
                            ' Catch can dispose the ones belonging to the table that failed.
                            cmdBldr = New OleDbCommandBuilder
                            cmdBldr.QuotePrefix = "["
                            cmdBldr.QuoteSuffix = "]"
                            cmdBldr.DataAdapter = oadpDatabase
                            dtTblChanges = dtModifiedTbl.GetChanges
                            WriteDebugFileDBInfo(dtTblChanges)
                            If (Not (dtTblChanges) Is Nothing) Then
                                oadpDatabase.Update(dtTblChanges)
                                If (dtTblChanges.HasErrors) Then
                                    For Each row As DataRow In dtTblChanges.Rows()
                                        If (row.HasErrors) Then
                                            ' Errors are cleared only on the copy, which is
                                            ' discarded right after, so failed rows leave no trace
                                            ' in ErrorMessage or in the caller's DataSet.
                                            row.ClearErrors()
                                        End If
                                    Next
                                End If
                                dtTblChanges.Dispose()
                            End If
                            cmdBldr.Dispose()
                            oadpDatabase.Dispose()
                        Else
                            Dim tmpInfo As String = String.Format(USR_INF_TBDATANOTMATCH, dtModifiedTbl.TableName)
                            p_strErrorMessage = tmpInfo & vbCrLf & p_strErrorMessage
                        End If
                    Else
                        Dim tmpInfo As String = String.Format(USR_INF_TBNMNOTEXIST, dtModifiedTbl.TableName)
                        p_strErrorMessage = tmpInfo & vbCrLf & p_strErrorMessage
                    End If
                    ' Called after each table, including tables skipped with a message, with the
                    ' table count and the position counted from 1. Three tables give the calls
                    ' (3,1), (3,2) and (3,3).
                    G_MainForm.AddWithProgress(dsModifiedSet.Tables.Count, iTbl + 1, dtModifiedTbl.TableName)
                Next
                If p_strErrorMessage = "" Then
                    Return (RET_SUCCESS)
                Else
                    Return (RET_FAILED_USERWARNING)
                End If
            Catch exception As Exception
                If dtTblChanges IsNot Nothing Then dtTblChanges.Dispose()
                If cmdBldr IsNot Nothing Then cmdBldr.Dispose()
                If oadpDatabase IsNot Nothing Then oadpDatabase.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function
    ''' <summary>
    ''' The body repeats SetData(DataSet) step for step: the same existence and column checks, the
    ''' same cleared row errors and the same progress call after each table.
    ''' </summary>
    Public Function SetNewData(ByVal dsModifiedSet As DataSet) As Integer
        Dim cnnDatabase As OleDbConnection
        Dim dtModifiedTbl As DataTable
        Dim dtTblChanges As DataTable = Nothing
        Dim cmdBldr As OleDbCommandBuilder = Nothing
        Dim oadpDatabase As OleDbDataAdapter = Nothing

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnDatabase = New OleDbConnection
                cnnDatabase.ConnectionString = strCnn
                cnnDatabase.Open()
                Dim iTbl As Integer
                For iTbl = 0 To dsModifiedSet.Tables.Count - 1
                    dtModifiedTbl = dsModifiedSet.Tables.Item(iTbl)
                    If IsTableExist(cnnDatabase, dtModifiedTbl.TableName) = True Then       '如果tmpTbl存在
                        Dim strSQL As String = GetSelectSQL(cnnDatabase, dtModifiedTbl)
                        If strSQL <> "" Then        '如果tmpTbl的类型和已有表的类型一样，可以更新，否则不更新
                            oadpDatabase = New OleDbDataAdapter(strSQL, cnnDatabase)
                            oadpDatabase.ContinueUpdateOnError = True
                            cmdBldr = New OleDbCommandBuilder
                            cmdBldr.QuotePrefix = "["
                            cmdBldr.QuoteSuffix = "]"
                            cmdBldr.DataAdapter = oadpDatabase
                            dtTblChanges = dtModifiedTbl.GetChanges
                            WriteDebugFileDBInfo(dtTblChanges)
                            If (Not (dtTblChanges) Is Nothing) Then
                                oadpDatabase.Update(dtTblChanges)
                                If (dtTblChanges.HasErrors) Then
                                    For Each row As DataRow In dtTblChanges.Rows()
                                        If (row.HasErrors) Then
                                            row.ClearErrors()
                                        End If
                                    Next
                                End If
                                dtTblChanges.Dispose()
                            End If
                            cmdBldr.Dispose()
                            oadpDatabase.Dispose()
                        Else
                            Dim tmpInfo As String = String.Format(USR_INF_TBDATANOTMATCH, dtModifiedTbl.TableName)
                            p_strErrorMessage = tmpInfo & vbCrLf & p_strErrorMessage
                        End If
                    Else
                        Dim tmpInfo As String = String.Format(USR_INF_TBNMNOTEXIST, dtModifiedTbl.TableName)
                        p_strErrorMessage = tmpInfo & vbCrLf & p_strErrorMessage
                    End If
                    G_MainForm.AddWithProgress(dsModifiedSet.Tables.Count, iTbl + 1, dtModifiedTbl.TableName)
                Next
                If p_strErrorMessage = "" Then
                    Return (RET_SUCCESS)
                Else
                    Return (RET_FAILED_USERWARNING)
                End If
            Catch exception As Exception
                If dtTblChanges IsNot Nothing Then dtTblChanges.Dispose()
                If cmdBldr IsNot Nothing Then cmdBldr.Dispose()
                If oadpDatabase IsNot Nothing Then oadpDatabase.Dispose()
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, exception.Source + ":" + exception.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If cnnDatabase IsNot Nothing Then
                    If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
                    cnnDatabase.Dispose()
                End If
            End Try
        End If
    End Function
#End Region

#Region "================= 内部函数过程    ================="
    ''' <summary>
    ''' 检查数据库是否存在指定的表
    ''' </summary>
    ''' <param name="cnnDatabase">OleDbConnection</param>
    ''' <param name="strTableName">String</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Private Function IsTableExist(ByVal cnnDatabase As OleDbConnection, ByVal strTableName As String) As Boolean
        'Pre: cnnDatabase is a valid connection to the database
        'Post: Return True if the table is exist in the database. Otherwise, return False

        IsTableExist = False
        ' Lists user tables through the OLE DB schema rowset and compares names without regard to
        ' case, so "orders" matches a table named Orders. Views and system tables are not in the
        ' list, so they count as absent.
        Dim tmppr As System.Data.DataRow
        Dim tbs As DataTable
        tbs = cnnDatabase.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        For Each tmppr In tbs.Rows
            If String.Compare(strTableName, CStr(tmppr.Item("TABLE_NAME")), True) = 0 Then
                IsTableExist = True
                Exit For
            End If
        Next
        tbs.Dispose()
    End Function

    ''' <summary>
    ''' 获取数据库表的结构
    ''' </summary>
    ''' <param name="dtUserDataTable">DataTable</param>
    ''' <returns>String</returns>
    ''' <remarks>获取newTbl的SQL结构，将可能的错误信息返回到p_strErrorMessage中</remarks>
    Private Function GetCreateTableSQL(ByVal dtUserDataTable As DataTable) As String
        'Pre: dtUserDataTable is a valid empty table.
        'Post: Returns a string containing a CREATE TABLE command which has been used to 
        '      created the table dtUserDataTable.
        '      If fails, the error information is stored in p_strErrorMessage

        '1. Declare variables for the data components of the schema
        Dim dcColumn As System.Data.DataColumn
        ' Builds the column list as "[name] TYPE" pieces, each followed by a comma. Each key or
        ' constraint clause first strips the last character, then adds a comma, the clause and a
        ' trailing space. For columns Id (Int32, not nullable) and Price (Double) with key Id, the
        ' result is "CREATE TABLE [T]([Id] INTEGER NOT NULL,[Price] FLOAT,PRIMARY KEY([Id]),UNIQUE
        ' ([Id]))".
        Dim strColname As String
        Dim strColSQL As String
        Dim strTypeName As String = ""
        Dim strTableSQL As String = ""

        Dim cnsKeys As DataColumn()       'the keys constraint
        Dim cns As System.Data.Constraint
        'the constraint
        Dim strForeign As String
        Dim cnsForeign As ForeignKeyConstraint      ' the foreign constraint
        Dim foreignCols() As DataColumn      ' the foreign key's columns
        Dim cnsSqlCreate As String

        Dim strUnique As String
        Dim cnsUnique As UniqueConstraint
        Dim uniqueCols() As DataColumn
        Dim n As Integer
        Dim j As Integer
        Dim strUniqueCol As String

        '2. Get SQL for columns defined in the table
        For Each dcColumn In dtUserDataTable.Columns
            strColname = dcColumn.ColumnName

            If dcColumn.DataType Is GetType(Boolean) Then
                strTypeName = FLD_TYPE_BIT
            ElseIf dcColumn.DataType Is GetType(Byte) Then
                strTypeName = FLD_TYPE_TINYINT
            ElseIf dcColumn.DataType Is GetType(Guid) Then
                strTypeName = FLD_TYPE_UNIQUEIDENTIFIER
            ElseIf dcColumn.DataType Is GetType(DateTime) Then
                strTypeName = FLD_TYPE_DATETIME
            ElseIf dcColumn.DataType Is GetType(Double) Then
                strTypeName = FLD_TYPE_FLOAT
            ElseIf dcColumn.DataType Is GetType(Int16) Then
                strTypeName = FLD_TYPE_SMALLINT
            ElseIf dcColumn.DataType Is GetType(Int32) Then
                strTypeName = FLD_TYPE_INTEGER
            ElseIf dcColumn.DataType Is GetType(Int64) Then
                ' Only Int64 columns honour AutoIncrement; an auto-increment Int32 column is
                ' written as a plain INTEGER.
                If dcColumn.AutoIncrement = True Then
                    strTypeName = FLD_TYPE_AUTOINCREMENT
                Else
                    strTypeName = FLD_TYPE_LONG
                End If
            ElseIf dcColumn.DataType Is GetType(Single) Then
                strTypeName = FLD_TYPE_REAL
            ElseIf dcColumn.DataType Is GetType(String) Then
                ' MaxLength -1, the DataColumn default, becomes 255 and is written back to the
                ' caller's column. Values from 1 to 255 become VARCHAR with that length, and
                ' anything above 255 becomes TEXT with no length.
                If dcColumn.MaxLength <= 255 Then
                    If dcColumn.MaxLength <= -1 Then
                        dcColumn.MaxLength = 255
                    End If
                    strTypeName = FLD_TYPE_CHAR & "(" & CString(dcColumn.MaxLength, "") & ")"
                Else
                    strTypeName = FLD_TYPE_TEXT
                End If
            ElseIf dcColumn.DataType Is GetType(Object) Then
                strTypeName = FLD_TYPE_OBJECT
            Else
                p_strErrorMessage = String.Format(USR_INF_FDTPNOTVALID, strColname)
                Return ("")
            End If
            ' NOT NULL follows the type only when AllowDBNull is False. The column's DefaultValue
            ' is not written into the SQL.
            If dcColumn.AllowDBNull = False Then strTypeName = strTypeName & " NOT NULL"
            strColSQL = "[" & strColname & "] " & strTypeName
            strTableSQL = strTableSQL & strColSQL & ","
        Next

        '3.Get SQL for Primary Key.
        If dtUserDataTable.PrimaryKey.Length <> 0 Then      'if there is any primary keys
            cnsKeys = dtUserDataTable.PrimaryKey
            Dim theKeyCount As Integer
            Dim strKey As String = ""
            For theKeyCount = 0 To cnsKeys.GetUpperBound(0)     'iterate through all the keys
                strKey = strKey & "[" & cnsKeys(theKeyCount).ColumnName & "],"
            Next
            strKey = "PRIMARY KEY(" & Mid(strKey, 1, Len(strKey) - 1) & ") "
            strTableSQL = Mid(strTableSQL, 1, Len(strTableSQL) - 1) & "," & strKey
        End If

        '4.Get SQL for constraints of the table.
        If dtUserDataTable.Constraints.Count <> 0 Then   'If there us any contraints
            For Each cns In dtUserDataTable.Constraints
                If TypeOf cns Is ForeignKeyConstraint Then
                    cnsForeign = CType(cns, ForeignKeyConstraint)

                    foreignCols = cnsForeign.Columns

                    strForeign = ""
                    For j = 0 To foreignCols.Length - 1
                        strForeign = strForeign & "[" & foreignCols(j).ColumnName & "],"
                    Next

                    ' Only the child columns are listed. The REFERENCES clause names the parent
                    ' table but not its columns, and ON UPDATE CASCADE and ON DELETE CASCADE are
                    ' added every time.
                    cnsSqlCreate = "FOREIGN KEY (" & Mid(strForeign, 1, Len(strForeign) - 1) & ") REFERENCES [" & cnsForeign.RelatedTable.TableName & "] ON UPDATE CASCADE ON DELETE CASCADE "

                    strTableSQL = Mid(strTableSQL, 1, Len(strTableSQL) - 1) & "," & cnsSqlCreate
                End If

                If TypeOf cns Is UniqueConstraint Then
                    cnsUnique = CType(cns, UniqueConstraint)

                    uniqueCols = cnsUnique.Columns
                    strUniqueCol = ""
                    For n = 0 To uniqueCols.Length - 1
                        strUniqueCol = strUniqueCol & "[" & uniqueCols(n).ColumnName & "],"
                    Next

                    strUnique = "UNIQUE (" & Mid(strUniqueCol, 1, Len(strUniqueCol) - 1) & ") "

                    strTableSQL = Mid(strTableSQL, 1, Len(strTableSQL) - 1) & "," & strUnique
                End If
            Next
        End If

        '5. Let's add it all together
        strTableSQL = Mid(strTableSQL, 1, Len(strTableSQL) - 1)
        ' By this point the line above has stripped the trailing comma from the column loop, or
        ' the trailing space from a key or constraint clause, so the list closes cleanly inside
        ' the parentheses.
        GetCreateTableSQL = "CREATE TABLE [" & dtUserDataTable.TableName & "](" & strTableSQL & ")"
    End Function

    ''' <summary>
    ''' 获取数据库SELECT命令
    ''' </summary>
    ''' <param name="cnnDatabase">OleDbConnection</param>
    ''' <param name="dtModifiedTbl">DataTable</param>
    ''' <returns>String</returns>
    ''' <remarks>获取数据库Table的SELECT命令，出错时返回空串</remarks>
    Private Function GetSelectSQL(ByVal cnnDatabase As OleDbConnection, ByVal dtModifiedTbl As DataTable) As String
        'Pre: cnnDatabase is a valid connection to a database.
        '     dtModifiedTbl is a valid table with the same internal structure of some table which has already existed in the database.
        'Post: Return a SQL select command.
        '      If any error occurs, return an empty string
        Dim tmpCmd As OleDbCommand = Nothing
        ' Checks a DataTable against the database by building a bracketed SELECT of every
        ' DataTable column and running it. If the provider rejects the query, for an unknown table
        ' or column, the empty return tells the caller the two do not match. Database columns that
        ' the DataTable lacks are allowed, and column types are never compared.
        Try
            Dim fldCounter As Integer
            Dim strFldList As String = ""
            GetSelectSQL = ""

            For fldCounter = 0 To dtModifiedTbl.Columns.Count - 1   '拼接所有的字段名
                strFldList = strFldList & "[" & dtModifiedTbl.Columns.Item(fldCounter).ColumnName & "],"
            Next

            ' Drops the final comma: columns A and B give "[A],[B]", then "SELECT [A],[B] FROM
            ' [T]".
            strFldList = Left$(strFldList, Len(strFldList) - 1)
            GetSelectSQL = "SELECT " & strFldList & " FROM [" & dtModifiedTbl.TableName & "]"

            tmpCmd = New OleDbCommand(GetSelectSQL, cnnDatabase)
            ' The reader is opened only so the provider resolves the names; no row is read before
            ' it is closed.
            Dim dr As OleDbDataReader = tmpCmd.ExecuteReader
            dr.Close()
            tmpCmd.Dispose()
        Catch exd As OleDbException
            If tmpCmd IsNot Nothing Then tmpCmd.Dispose()
            GetSelectSQL = ""
        End Try
    End Function

    ''' <summary>
    ''' 执行SQL命令
    ''' </summary>
    ''' <param name="strSQLCMD">String: SQL语句</param>
    ''' <param name="strTableName">String(Optional): 指定表名称</param>
    ''' <returns>Integer</returns>
    ''' <remarks>执行strSQLCMD命令，返回受影响的记录数，失败时返回-1</remarks>
    Public Function ExecSQLCmd(ByVal strSQLCMD As String, Optional ByVal strTableName As String = "") As Integer
        'Pre: strSQLCmd is a valid SQL command.
        'Post: Return the Cmd is executed. 
        '      If sucessfully return nRecordsAffected; else return -1 and error information availible in p_strErrorMessage.

        Dim cnnConnect As OleDbConnection
        ' Runs any statement inside a transaction and returns the count from ExecuteNonQuery. It
        ' returns -1 for the guards, a missing table or an OleDbException. For statements other
        ' than INSERT, UPDATE or DELETE, ExecuteNonQuery itself gives -1, so ErrorMessage tells
        ' the cases apart. On a provider error, ErrorMessage holds the bare provider message
        ' without the "Exception:" prefix used elsewhere.
        Dim objCmd As OleDb.OleDbCommand = Nothing

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (-1)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (-1)         '数据库文件不存在，返回用户出错信息
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnConnect = New OleDbConnection
                cnnConnect.ConnectionString = strCnn
                cnnConnect.Open()
                Dim tsn As OleDbTransaction = cnnConnect.BeginTransaction()
                objCmd = New OleDb.OleDbCommand(strSQLCMD, cnnConnect, tsn)
                ' When a table name is given, that table has to exist before the statement runs.
                ' Otherwise the open transaction is left uncommitted and ends when the Finally
                ' closes the connection.
                If strTableName <> "" Then
                    If IsTableExist(cnnConnect, strTableName) <> True Then
                        p_strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, strTableName)
                        Return -1   '指定的表不存在
                    End If
                End If
                ' Commit follows the single statement directly, so the transaction covers just
                ' that one statement, and an error skips Commit.
                Dim RecordsAffected As Integer = objCmd.ExecuteNonQuery()
                tsn.Commit()
                objCmd.Dispose()
                Return (RecordsAffected)
            Catch exdErr As OleDb.OleDbException
                If objCmd IsNot Nothing Then objCmd.Dispose()
                p_strErrorMessage = exdErr.Message()
                Return (-1)
            Finally
                If cnnConnect IsNot Nothing Then
                    If cnnConnect.State = ConnectionState.Open Then cnnConnect.Close()
                    cnnConnect.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' 查询满足条件的记录是否存在
    ''' </summary>
    ''' <param name="strSQLCMD">String: SQL语句</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>执行strSQLCMD命令，返回是否有记录存在</remarks>
    Public Function HasDataRow(ByVal strSQLCMD As String) As Boolean
        'Pre: strSQLCmd is a valid SQL command.
        'Post: Return True if it has row satisfy the condition
        '      Return False if there is no one satisfy the condition

        Dim cnnConnect As OleDbConnection
        ' Answers whether a query returns at least one row, using the reader's HasRows. Every
        ' failure path returns True: empty name, missing file or OleDbException. On an
        ' OleDbException, ErrorMessage stays empty, so True on its own does not prove that a row
        ' exists.
        Dim objCmd As OleDb.OleDbCommand = Nothing
        Dim b_HasRows As Boolean

        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (True)         '数据库名称为空，不找下去了
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (True)         '数据库文件不存在，不找下去了
        Else
            Try
                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                cnnConnect = New OleDbConnection
                cnnConnect.ConnectionString = strCnn
                cnnConnect.Open()
                objCmd = New OleDb.OleDbCommand(strSQLCMD, cnnConnect)
                Dim drv As OleDbDataReader = objCmd.ExecuteReader
                ' HasRows is read before any Read call, so only the first row has to exist. The
                ' reader is closed before the command is disposed.
                b_HasRows = drv.HasRows
                drv.Close()
                objCmd.Dispose()
                Return (b_HasRows)
            Catch exdErr As OleDb.OleDbException
                If objCmd IsNot Nothing Then objCmd.Dispose()
                Return (True)
            Finally
                If cnnConnect IsNot Nothing Then
                    If cnnConnect.State = ConnectionState.Open Then cnnConnect.Close()
                    cnnConnect.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' 更改表的名称
    ''' </summary>
    ''' <param name="strOldTblName">String</param>
    ''' <param name="strNewTblName">String</param>
    ''' <returns>integer</returns>
    ''' <remarks>更改数据库表的名称</remarks>
    Public Function ReNameTable(ByVal strOldTblName As String, ByVal strNewTblName As String) As Integer
        ' Renames a table through ADOX instead of SQL. It opens an ADODB connection, attaches a
        ' Catalog to it and sets the Name of the catalog's Table object. An unknown old name makes
        ' the Tables lookup throw, which returns 2.
        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Dim ado_cnn As ADODB.Connection = Nothing
            Dim adx_cat As ADOX.Catalog = Nothing
            Dim adx_tbl As ADOX.Table = Nothing

            Try
                ado_cnn = New ADODB.Connection()
                adx_cat = New ADOX.Catalog()
                adx_tbl = New ADOX.Table()

                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                ' The two empty strings fill the user and password arguments of Connection.Open.
                ado_cnn.Open(strCnn, "", "", -1)
                adx_cat.ActiveConnection = ado_cnn
                adx_tbl = adx_cat.Tables(strOldTblName)
                adx_tbl.Name = strNewTblName
                If (p_strErrorMessage = "") Then
                    Return (RET_SUCCESS)
                End If
            Catch ex As Exception
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                ' Drops each COM reference, then collects and waits for finalizers, so the ADODB
                ' connection, catalog and table are released now rather than at some later
                ' collection.
                If adx_tbl IsNot Nothing Then adx_tbl = Nothing
                If adx_cat IsNot Nothing Then adx_cat = Nothing
                If ado_cnn IsNot Nothing Then ado_cnn = Nothing

                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End If
    End Function

    ''' <summary>
    ''' 更改表中字段的名称
    ''' </summary>
    ''' <param name="strTblName">String</param>
    ''' <param name="strOldFldName">String</param>
    ''' <param name="strNewFldName">String</param>
    ''' <returns>integer</returns>
    ''' <remarks>更改数据库某个表的字段的名称</remarks>
    Public Function ReNameField(ByVal strTblName As String, ByVal strOldFldName As String, ByVal strNewFldName As String) As Integer
        ' Uses the same ADOX path as ReNameTable but renames a column, by setting Name on the
        ' column found in the table's Columns collection. An unknown table or field name makes the
        ' lookup throw, which returns 2 with the exception's source and message.
        p_strErrorMessage = ""

        If p_strDatabaseName = "" Then
            p_strErrorMessage = String.Format(USR_INF_DBNMISNULL)
            Return (RET_FAILED_USERWARNING)         '数据库名称为空，返回用户出错信息
        ElseIf File.Exists(p_strDatabaseName) = False Then
            p_strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, p_strDatabaseName)
            Return (RET_FAILED_USERWARNING)         '数据库文件不存在，返回用户出错信息
        Else
            Dim ado_cnn As ADODB.Connection = Nothing
            Dim adx_cat As ADOX.Catalog = Nothing
            Dim adx_tbl As ADOX.Table = Nothing

            Try
                ado_cnn = New ADODB.Connection()
                adx_cat = New ADOX.Catalog()
                adx_tbl = New ADOX.Table()

                Dim strCnn As String = String.Format(CNN_FORMAT_OLEDB, p_strDatabaseName)
                ado_cnn.Open(strCnn, "", "", -1)
                adx_cat.ActiveConnection = ado_cnn
                adx_tbl = adx_cat.Tables(strTblName)
                adx_tbl.Columns(strOldFldName).Name = strNewFldName
                If (p_strErrorMessage = "") Then
                    Return (RET_SUCCESS)
                End If
            Catch ex As Exception
                p_strErrorMessage = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
                Return (RET_FAILED_SYSTEMERROR)
            Finally
                If adx_tbl IsNot Nothing Then adx_tbl = Nothing
                If adx_cat IsNot Nothing Then adx_cat = Nothing
                If ado_cnn IsNot Nothing Then ado_cnn = Nothing

                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            End Try
        End If
    End Function
#End Region
End Class
