' Wraps one Access (.mdb) file, named by the DBName path, in create, drop, read and write
' operations over the Jet OLE DB provider. ADOX builds an empty database file, OleDb commands
' create or drop tables, and data adapters move rows between DataTables or DataSets and the file.
' Every public method first clears the shared error text and checks that a name is set and that
' the file exists (or, for creation, does not); it then opens its own connection and closes it in
' a Finally block. Results come back as the codes 0, 1 or 2 rather than as exceptions, and the
' reason stays in ErrorMessage until the next call. Table creation turns each DataTable's columns,
' keys and constraints into a CREATE TABLE statement, and updates first probe the table with a
' generated SELECT so that the command builder can derive its write commands.
Option Strict Off
Option Explicit On 
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports ADOX

Public Class clsAccessDB

	'以下为Access数据库必须的常数定义
	'返回值定义
	Private Const RET_SUCCESS As Integer = 0
	''' <summary>
	''' 1 means a checked condition failed, such as a missing name, file, table or column, and
	''' ErrorMessage says which; 2 means an exception was caught and its Source and Message were
	''' copied into ErrorMessage.
	''' </summary>
	Private Const RET_FAILED_USERWARNING As Integer = 1
	Private Const RET_FAILED_SYSTEMERROR As Integer = 2

	'数据库的连接字符串
	Private Const CNN_FORMAT_OLEDB As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}" 'OLEDB连接字符串

	'输出给用户的错误信息
	Private Const USR_INF_DBNMISEXIST As String = "Database (" & "{0}" & ") has already existed."
	''' <summary>
	''' The {0} slots take the database path or a table name; methods that handle many tables join
	''' several of these messages with line breaks, newest first.
	''' </summary>
	Private Const USR_INF_DBNMNOTEXIST As String = "Database (" & "{0}" & ") did not exist."
	Private Const USR_INF_DBCREATESQL As String = "Can not create database (" & "{0}" & ")."
	Private Const USR_INF_DBNMISNULL As String = "Database name is null."

	Private Const USR_INF_TBNMISEXIST As String = "Table (" & "{0}" & ") has already existed."
	Private Const USR_INF_TBNMNOTEXIST As String = "Table (" & "{0}" & ") did not exist."
	Private Const USR_INF_TBCREATESQL As String = "Can not create table (" & "{0}" & ")."
	Private Const USR_INF_TBDATANOTMATCH As String = "Table's data (" & "{0}" & ") is not match with database, can not update data."
	Private Const USR_INF_FDTPNOTVALID As String = "Field's type (" & "{0}" & ") is not valid."
	Private Const USR_INF_MUSTSELECTSQL As String = "If need get data, SQL command must be SELECT."

	'输出系统错误信息
	Private Const SYS_ERR_EXCEPTION As String = "Exception: {0}"
	''' <summary>
	''' The {0} slot gets the exception's Source and Message joined by a colon.
	''' </summary>
	Private Const SYS_ERR_COMEXCEPTION As String = "COMException: {0}"

	'以下为Access数据库类型的常数定义
	Private Const FLD_TYPE_BIT As String = "BIT"
	''' <summary>
	''' Jet SQL type names written by GetCreateTableSQL, which holds the mapping from .NET column
	''' types; Guid columns use the keyword GUID.
	''' </summary>
	Private Const FLD_TYPE_TINYINT As String = "TINYINT"
	Private Const FLD_TYPE_UNIQUEIDENTIFIER As String = "GUID"
	Private Const FLD_TYPE_DATETIME As String = "DATETIME"
	Private Const FLD_TYPE_FLOAT As String = "FLOAT"
	Private Const FLD_TYPE_SMALLINT As String = "SMALLINT"
	Private Const FLD_TYPE_INTEGER As String = "INTEGER"
	Private Const FLD_TYPE_REAL As String = "REAL"
	Private Const FLD_TYPE_CHAR As String = "VARCHAR"
	Private Const FLD_TYPE_TEXT As String = "TEXT"
	Private Const FLD_TYPE_LONG As String = "LONG"
	Private Const FLD_TYPE_AUTOINCREMENT As String = "AUTOINCREMENT"

	'类的属性
	Private strDatabaseName As String 'Access文件的名称，可以包括路径

	''' <summary>
	''' Setting the name only stores the path; nothing is created or checked until a method runs,
	''' and each method checks File.Exists on this path again.
	''' </summary>
	Public Property DBName() As String
		Get
			DBName = strDatabaseName
		End Get
		Set(ByVal Value As String)
			strDatabaseName = Value
		End Set
	End Property

	''' <summary>
	''' Holds the reason for the last non-zero return; every public method resets it to empty on
	''' entry, so it only reflects the most recent call.
	''' </summary>
	Private strErrorMessage As String '错误提示消息
	ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMessage
		End Get
	End Property

	''' <summary>
	''' Leaves DBName empty, so every method returns RET_FAILED_USERWARNING with the null-name
	''' message until DBName is set.
	''' </summary>
	Public Sub New()
		'默认构造函数
		strDatabaseName = ""
		strErrorMessage = ""

	End Sub

	''' <summary>
	''' Stores the path and, when no file is there yet, creates an empty Access database through
	''' ADOX. A constructor cannot return a code, so a failure only shows up in ErrorMessage and in
	''' debug output. A later CreateDatabase on the same path returns the already-exists warning,
	''' because the file now exists.
	''' </summary>
	Public Sub New(strDBName As String)
		Dim cnnDatabaseADOX As ADOX.Catalog
		Dim com As System.Runtime.InteropServices.COMException
		Dim e As Exception
		Dim strCNNString As String
		strErrorMessage = ""

		strDatabaseName = strDBName '保存Access数据名称
		Try
			If Not File.Exists(strDatabaseName) Then
				'若Access文件不存在，则创建
				strCNNString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
				If strCNNString <> "" Then
					cnnDatabaseADOX = New Catalog()
					' Catalog.Create builds the new .mdb file from the provider connection string.
					cnnDatabaseADOX.Create(strCNNString)
					cnnDatabaseADOX = Nothing
					' Dropping the reference and forcing a collection plus a finalizer run
					' releases the COM catalog's reference now rather than at some later
					' collection.
					GC.Collect()
					GC.WaitForPendingFinalizers()
				End If
			End If
		Catch com
			' COMException is caught before the general Exception because it derives from it; the
			' two branches differ only in the prefix written into ErrorMessage.
			If cnnDatabaseADOX IsNot Nothing Then cnnDatabaseADOX = Nothing
			GC.Collect()
			GC.WaitForPendingFinalizers()
			strErrorMessage = String.Format(SYS_ERR_COMEXCEPTION, com.Source & ":" & com.Message)
			Debug.WriteLine("clsAccessDB->New出错：" & strErrorMessage)
			Debug.Flush()
		Catch e
			If cnnDatabaseADOX IsNot Nothing Then cnnDatabaseADOX = Nothing
			GC.Collect()
			GC.WaitForPendingFinalizers()
			strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
			Debug.WriteLine("clsAccessDB->New出错：" & strErrorMessage)
			Debug.Flush()
		End Try
	End Sub

	''' <summary>
	''' Unlike the constructor, this refuses to touch an existing file and reports problems through
	''' its return code. Calling it after the path constructor normally gives the already-exists
	''' warning.
	''' </summary>
	Public Function CreateDatabase() As Integer
		'检查和创建Access数据库
		'输入：无
		'输出：Access数据库若存在，则返回错误；
		'      若不存在，则创建一空数据库
		'返回：函数成功，返回RET_SUCCESS；
		'      发生错误，返回RET_FAILED_USERWARNING，系统提示错误信息，可以继续执行；
		'      或返回RET_FAILED_SYSTEMERROR，系统错误，提示并终止执行

		Dim cnnDatabaseADOX As ADOX.Catalog
		Dim com As System.Runtime.InteropServices.COMException
		Dim e As Exception
		Dim strCNNString As String

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			CreateDatabase = RET_FAILED_USERWARNING
			Exit Function
		End If

		' An existing file is never overwritten; DropDatabase has to run first to recreate it.
		If File.Exists(strDatabaseName) Then
			strErrorMessage = String.Format(USR_INF_DBNMISEXIST, strDatabaseName)
			CreateDatabase = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			strCNNString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
			If strCNNString <> "" Then
				cnnDatabaseADOX = New Catalog()
				cnnDatabaseADOX.Create(strCNNString)
				cnnDatabaseADOX = Nothing
				GC.Collect()
				GC.WaitForPendingFinalizers()
			Else
				strErrorMessage = String.Format(USR_INF_DBCREATESQL, strDatabaseName)
			End If

			If strErrorMessage = "" Then
				CreateDatabase = RET_SUCCESS
			Else
				CreateDatabase = RET_FAILED_USERWARNING
			End If

		Catch com
			If cnnDatabaseADOX IsNot Nothing Then cnnDatabaseADOX = Nothing
			GC.Collect()
			GC.WaitForPendingFinalizers()
			strErrorMessage = String.Format(SYS_ERR_COMEXCEPTION, com.Source & ":" & com.Message)
			CreateDatabase = RET_FAILED_SYSTEMERROR

		Catch e
			If cnnDatabaseADOX IsNot Nothing Then cnnDatabaseADOX = Nothing
			GC.Collect()
			GC.WaitForPendingFinalizers()
			strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
			Debug.WriteLine("clsAccessDB->CreateDatabase出错：" & strErrorMessage)
			Debug.Flush()
			CreateDatabase = RET_FAILED_SYSTEMERROR
		End Try

	End Function

	''' <summary>
	''' Deletes the .mdb file itself, so every table and row goes with it; a missing file is a
	''' warning, not an error.
	''' </summary>
	Public Function DropDatabase() As Integer
		'检查和删除Access数据库
		'输入：无
		'输出：Access数据库若存在，则删除；若不存在，则返回提示信息
		'返回：函数成功，返回RET_SUCCESS；
		'      发生错误，返回RET_FAILED_USERWARNING，系统提示错误信息，可以继续执行；
		'      或返回RET_FAILED_SYSTEMERROR，系统错误，提示并终止执行

		Dim e As Exception

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			DropDatabase = RET_FAILED_USERWARNING
			Exit Function
		End If

		If Not File.Exists(strDatabaseName) Then
			strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, strDatabaseName)
			DropDatabase = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			' If File.Delete raises, for example because the file is in use, the Catch turns it
			' into RET_FAILED_SYSTEMERROR.
			File.Delete(strDatabaseName)
			DropDatabase = RET_SUCCESS

		Catch e
			strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
			Debug.WriteLine("clsAccessDB->DropDatabase出错：" & strErrorMessage)
			Debug.Flush()
			DropDatabase = RET_FAILED_SYSTEMERROR
		End Try

	End Function

	''' <summary>
	''' Creates one table from a DataTable's schema, using the DataTable's TableName as the Access
	''' table name. An existing table is left as it is and reported as a warning; its fields are not
	''' compared with the DataTable.
	''' </summary>
	Public Function CreateTable(dtUserDataTable As DataTable) As Integer
		'创建数据表
		'输入：dtUserDataTable 用户定义的DataTable
		'输出：无
		'返回：函数成功，返回RET_SUCCESS；
		'      发生错误，返回RET_FAILED_USERWARNING，系统提示错误信息，可以继续执行；
		'      或返回RET_FAILED_SYSTEMERROR，系统错误，提示并终止执行

		Dim cmdAccess As OleDbCommand
		Dim cnnDatabase As OleDbConnection
		Dim strCnnString As String, strCommand As String

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			CreateTable = RET_FAILED_USERWARNING
			Exit Function
		End If

		If Not File.Exists(strDatabaseName) Then
			'数据库不存在
			strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, strDatabaseName)
			CreateTable = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			'判断表是否存在
			strCnnString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
			'数据库连接字符串的建立
			cnnDatabase = New OleDbConnection()
			cnnDatabase.ConnectionString = strCnnString
			cnnDatabase.Open()

			' The existence check runs on the same open connection that then executes the CREATE
			' TABLE.
			If Not IsTableExist(cnnDatabase, dtUserDataTable.TableName) Then
				'表不存在
				strCommand = GetCreateTableSQL(dtUserDataTable)
				If strCommand <> "" Then
					cmdAccess = New OleDbCommand(strCommand, cnnDatabase)
					cmdAccess.ExecuteNonQuery()
					cmdAccess.Dispose()
				Else
					' For an unsupported column type, GetCreateTableSQL returns an empty string
					' after setting its own field-type message; this line replaces that message
					' with the generic create-table one.
					strErrorMessage = String.Format(USR_INF_TBCREATESQL, dtUserDataTable.TableName)
				End If
			Else
				'表已存在，不首先创建
				strErrorMessage = String.Format(USR_INF_TBNMISEXIST, dtUserDataTable.TableName)
			End If

			If strErrorMessage = "" Then
				CreateTable = RET_SUCCESS
			Else
				CreateTable = RET_FAILED_USERWARNING
			End If

		Catch e As Exception
			If cmdAccess IsNot Nothing Then cmdAccess.Dispose()
			strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
			Debug.WriteLine("clsAccessDB->CreateTable(datatable)出错：" & strErrorMessage)
			Debug.Flush()
			CreateTable = RET_FAILED_SYSTEMERROR

		Finally
			If cnnDatabase IsNot Nothing Then
				' Closes only if Open succeeded; this runs on the success, warning and exception
				' paths inside the Try.
				If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
				cnnDatabase.Dispose()
			End If
		End Try

	End Function

	''' <summary>
	''' Creates every table of the DataSet that is not yet in the database, in Tables index order,
	''' over one shared connection. Existing tables and unsupported schemas do not stop the loop:
	''' their messages are prepended one per line, so the result is RET_FAILED_USERWARNING if any
	''' table was skipped, even when others were created. An exception from any CREATE TABLE ends
	''' the loop, and tables created before it stay in the file.
	''' </summary>
	Public Function CreateTable(dsUserDataSet As DataSet) As Integer
		'创建数据表
		'输入：dsUserDataSet 用户定义的DataSet
		'输出：无
		'返回：函数成功，返回RET_SUCCESS；
		'      发生错误，返回RET_FAILED_USERWARNING，系统提示错误信息，可以继续执行；
		'      或返回RET_FAILED_SYSTEMERROR，系统错误，提示并终止执行

		Dim cmdAccess As OleDbCommand
		Dim cnnDatabase As OleDbConnection

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			CreateTable = RET_FAILED_USERWARNING
			Exit Function
		End If

		If Not File.Exists(strDatabaseName) Then
			'数据库不存在
			strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, strDatabaseName)
			CreateTable = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			Dim dtUserDataTable As DataTable
			Dim intCnt As Integer
			Dim strCnnString As String, strCommand As String
			Dim e As Exception

			Try
				'判断表是否存在
				strCnnString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
				'数据库连接字符串的建立
				cnnDatabase = New OleDbConnection()
				cnnDatabase.ConnectionString = strCnnString
				cnnDatabase.Open()

				'遍历dataset中所有的表，创建不存在的表
				For intCnt = 0 To dsUserDataSet.Tables.Count - 1
					dtUserDataTable = dsUserDataSet.Tables(intCnt)
					If Not IsTableExist(cnnDatabase, dtUserDataTable.TableName) Then
						'当前表不存在，则创建
						strCommand = GetCreateTableSQL(dtUserDataTable)
						If strCommand <> "" Then
							cmdAccess = New OleDbCommand(strCommand, cnnDatabase)
							cmdAccess.ExecuteNonQuery()
							cmdAccess.Dispose()
						Else
							' Here the field-type message set by GetCreateTableSQL is kept below
							' the new line, because the new text is prepended to it rather than
							' replacing it.
							strErrorMessage = String.Format(USR_INF_TBCREATESQL, dtUserDataTable.TableName) & vbCrLf & strErrorMessage
						End If
					Else
						'表已存在，不首先创建
						strErrorMessage = String.Format(USR_INF_TBNMISEXIST, dtUserDataTable.TableName) & vbCrLf & strErrorMessage
					End If

				Next

				If strErrorMessage = "" Then
					CreateTable = RET_SUCCESS
				Else
					'有错误发生，直接退出
					CreateTable = RET_FAILED_USERWARNING
				End If

			Catch e
				If cmdAccess IsNot Nothing Then cmdAccess.Dispose()
				strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
				Debug.WriteLine("CreateTable(dataset)出错：" & strErrorMessage)
				Debug.Flush()
				CreateTable = RET_FAILED_SYSTEMERROR
			End Try
		Finally
			If cnnDatabase IsNot Nothing Then
				If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
				cnnDatabase.Dispose()
			End If
		End Try

	End Function


	''' <summary>
	''' Drops every user table, leaving the empty file in place. Tables are dropped in the order the
	''' schema rows arrive; if one DROP raises, the loop stops, the tables already dropped stay
	''' dropped and the rest remain.
	''' </summary>
	Public Function DropTable() As Integer
		'检查和删除Access数据库中所有的数据表
		'输入：无
		'输出：Access数据库若存在，则删除所有的数据表

		Dim cmdAccess As OleDbCommand
		Dim cnnDatabase As OleDbConnection
		Dim strCnnString As String

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			DropTable = RET_FAILED_USERWARNING
			Exit Function
		End If

		If Not File.Exists(strDatabaseName) Then
			'数据库不存在
			strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, strDatabaseName)
			DropTable = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			Dim drRow As DataRow
			Dim dtTables As DataTable
			Dim strTableName As String
			Dim strCommand As String
			Dim e As Exception

			Try
				strCnnString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
				'数据库连接字符串的建立
				cnnDatabase = New OleDbConnection()
				cnnDatabase.ConnectionString = strCnnString
				cnnDatabase.Open()

				'drop所有的表
				dtTables = cnnDatabase.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

				' The TABLE restriction limits the rows to user tables, so system tables and views
				' are not dropped.
				For Each drRow In dtTables.Rows
					'drRow全部是数据表了
					strTableName = CStr(drRow("TABLE_NAME"))
					strCommand = ""

					'删除表
					strCommand = "DROP TABLE [" & strTableName & "]"
					' Names are bracketed so that table names with spaces or reserved words still
					' parse.
					cmdAccess = New OleDbCommand(strCommand, cnnDatabase)
					cmdAccess.ExecuteNonQuery()
					cmdAccess.Dispose()
				Next

				DropTable = RET_SUCCESS

			Catch e
				If cmdAccess IsNot Nothing Then cmdAccess.Dispose()
				strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
				Debug.WriteLine("DropTable出错：" & strErrorMessage)
				Debug.Flush()
				DropTable = RET_FAILED_SYSTEMERROR
			End Try
		Finally
			If cnnDatabase IsNot Nothing Then
				If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
				cnnDatabase.Dispose()
			End If
		End Try

	End Function

	''' <summary>
	''' Drops one named table; IsTableExist matches the name without regard to case, and a name that
	''' is not found gives a warning rather than an error.
	''' </summary>
	Public Function DropTable(strTblName As String) As Integer
		'检查和删除Access数据库中指定的数据表
		'输入：strTblName Access数据库中的表名称
		'输出：Access数据库若存在，则删除指定的数据表，若表不存在，则报错

		Dim cmdAccess As OleDbCommand
		Dim cnnDatabase As OleDbConnection
		Dim strCnnString As String

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			DropTable = RET_FAILED_USERWARNING
			Exit Function
		End If

		If Not File.Exists(strDatabaseName) Then
			'数据库不存在
			strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, strDatabaseName)
			DropTable = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			Dim strCommand As String
			Dim e As Exception

			Try
				'判断表是否存在
				strCnnString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
				'数据库连接字符串的建立
				cnnDatabase = New OleDbConnection()
				cnnDatabase.ConnectionString = strCnnString
				cnnDatabase.Open()

				If IsTableExist(cnnDatabase, strTblName) Then
					'DROP表
					strCommand = "DROP TABLE [" & strTblName & "]"
					cmdAccess = New OleDbCommand(strCommand, cnnDatabase)
					cmdAccess.ExecuteNonQuery()
					cmdAccess.Dispose()
				Else
					'表不存在，不能DROP
					strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, strTblName)
				End If

				If strErrorMessage = "" Then
					DropTable = RET_SUCCESS
				Else
					DropTable = RET_FAILED_USERWARNING
				End If

			Catch e
				If cmdAccess IsNot Nothing Then cmdAccess.Dispose()
				strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
				Debug.WriteLine("GetData(strTableName)出错：" & strErrorMessage)
				Debug.Flush()
				DropTable = RET_FAILED_SYSTEMERROR
			End Try
		Finally
			If cnnDatabase IsNot Nothing Then
				If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
				cnnDatabase.Dispose()
			End If
		End Try

	End Function


	''' <summary>
	''' Runs a caller-supplied SELECT and fills the given DataTable with its rows. Fill adds to
	''' whatever rows the table already holds. When blnIsSchema is True, FillSchema first copies
	''' column types, the primary key and other source schema into the table, so later fills match
	''' rows by key and update them instead of appending duplicates. The method fills the object it
	''' receives and does not replace it.
	''' </summary>
	Public Function GetData(strSQLCMDString As String, ByRef _dtUserByRef As DataTable, Optional blnIsSchema As Boolean = False) As Integer
		'将数据库的内容读入DataTable中
		'输入：strSQLCMDString 数据库SQL命令字符串
		'      datatable _dtUserByRef 定义的DataTable
		'输出：datatable _dtUserByRef 通过传地址，改变DataTable的值

		'返回：函数成功，返回RET_SUCCESS；
		'      发生错误，返回RET_FAILED_USERWARNING，系统提示错误信息，可以继续执行；
		'      或返回RET_FAILED_SYSTEMERROR，系统错误，提示并终止执行

		Dim daAccess As OleDbDataAdapter
		Dim cnnDatabase As OleDbConnection
		Dim strCnnString As String

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			GetData = RET_FAILED_USERWARNING
			Exit Function
		End If

		If Not File.Exists(strDatabaseName) Then
			strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, strDatabaseName)
			GetData = RET_FAILED_USERWARNING
			Exit Function
		End If

		' Only the first six characters are checked, ignoring case: 'select * from T' passes,
		' while ' SELECT ...' with a leading space yields ' SELEC' and is rejected as a warning.
		If UCase(Left(strSQLCMDString, 6)) <> "SELECT" Then
			strErrorMessage = String.Format(USR_INF_MUSTSELECTSQL)
			GetData = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			Dim e As Exception
			Try
				strCnnString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
				'数据库连接字符串的建立
				cnnDatabase = New OleDbConnection()
				cnnDatabase.ConnectionString = strCnnString
				cnnDatabase.Open()
				' 获取所有现有数据
				daAccess = New OleDbDataAdapter(strSQLCMDString, cnnDatabase)
				If blnIsSchema Then
					daAccess.FillSchema(_dtUserByRef, SchemaType.Source)
				End If
				daAccess.Fill(_dtUserByRef)
				daAccess.Dispose()

				GetData = RET_SUCCESS

			Catch e
				If daAccess IsNot Nothing Then daAccess.Dispose()
				strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
				Debug.WriteLine("GetData出错：" & strErrorMessage)
				Debug.Flush()
				GetData = RET_FAILED_SYSTEMERROR
			End Try
		Finally
			If cnnDatabase IsNot Nothing Then
				If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
				cnnDatabase.Dispose()
			End If
		End Try

	End Function

	''' <summary>
	''' Writes the pending changes of one DataTable back to the table of the same name. GetSelectSQL
	''' both checks that every DataTable column exists there and supplies the SELECT from which
	''' OleDbCommandBuilder derives the INSERT, UPDATE and DELETE commands. UPDATE and DELETE need a
	''' primary key or unique column among the selected columns. Only a copy of the changes is sent,
	''' so the caller's DataTable keeps its row states after the call.
	''' </summary>
	Public Function SetData(dtModifiedTbl As DataTable) As Integer
		'将已修改的DataTable写入Access数据库中
		'输入：dtModifiedTbl 已修改的DataTable
		'输出：无（只更新数据库对象）

		'返回：函数成功，返回RET_SUCCESS；
		'      发生错误，返回RET_FAILED_USERWARNING，系统提示错误信息，可以继续执行；
		'      或返回RET_FAILED_SYSTEMERROR，系统错误，提示并终止执行

		Dim cnnDatabase As OleDbConnection
		Dim strCnnString As String
		Dim strSelSQL As String
		Dim dtChangedDataTable As DataTable
		Dim custCB As OleDbCommandBuilder
		Dim custDA As OleDbDataAdapter

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			SetData = RET_FAILED_USERWARNING
			Exit Function
		End If

		If Not File.Exists(strDatabaseName) Then
			strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, strDatabaseName)
			SetData = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			Dim e As Exception
			Try
				strCnnString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
				'数据库连接字符串的建立
				cnnDatabase = New OleDbConnection()
				cnnDatabase.ConnectionString = strCnnString
				cnnDatabase.Open()
				'先判断Table名称是否存在，并且获取数据库中的内容

				If IsTableExist(cnnDatabase, dtModifiedTbl.TableName) Then
					'获取用于修改的SQL命令
					strSelSQL = GetSelectSQL(cnnDatabase, dtModifiedTbl)
					' An empty string means GetSelectSQL's probing SELECT raised an
					' OleDbException, for example when a DataTable column has no matching field.
					If strSelSQL <> "" Then
						custDA = New OleDbDataAdapter(strSelSQL, cnnDatabase)
						' Rows that fail get a RowError and Update goes on with the rest. Each
						' RowError then goes into the error message, so a failed row returns
						' RET_FAILED_USERWARNING.
						custDA.ContinueUpdateOnError = True
						' Bracket quoting makes the generated commands quote every table and
						' column name, matching the bracketed SELECT.
						custCB = New OleDbCommandBuilder()
						custCB.QuotePrefix = "["
						custCB.QuoteSuffix = "]"
						custCB.DataAdapter = custDA

						' GetChanges returns Nothing when no row was added, changed or deleted; in
						' that case nothing is sent and the call still returns RET_SUCCESS.
						dtChangedDataTable = dtModifiedTbl.GetChanges()
						If Not dtChangedDataTable Is Nothing Then
							custDA.Update(dtChangedDataTable)
							For Each drErrorRow As DataRow In dtChangedDataTable.GetErrors()
								strErrorMessage = drErrorRow.RowError & vbCrLf & strErrorMessage
							Next
							dtChangedDataTable.Dispose()
						End If

						custCB.Dispose()
						custDA.Dispose()

					Else
						'Table不匹配，直接退出
						strErrorMessage = String.Format(USR_INF_TBDATANOTMATCH, dtModifiedTbl.TableName)
					End If
				Else
					'Table名称都不存在!
					strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, dtModifiedTbl.TableName)
				End If

				If strErrorMessage = "" Then
					SetData = RET_SUCCESS
				Else
					SetData = RET_FAILED_USERWARNING
				End If

			Catch e
				If dtChangedDataTable IsNot Nothing Then dtChangedDataTable.Dispose()
				If custCB IsNot Nothing Then custCB.Dispose()
				If custDA IsNot Nothing Then custDA.Dispose()

				strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)

				Debug.WriteLine("SetData(datatable)出错：" & strErrorMessage)
				Debug.Flush()
				SetData = RET_FAILED_SYSTEMERROR
			End Try
		Finally
			If cnnDatabase IsNot Nothing Then
				If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
				cnnDatabase.Dispose()
			End If
		End Try

	End Function

	''' <summary>
	''' DataSet counterpart of SetData: each table is checked and updated in turn on one connection,
	''' and missing tables or column mismatches are prepended to the message while the loop goes on.
	''' Row-level conflicts are handled differently from the DataTable overload: they are written to
	''' debug output and cleared, so they do not change the return code.
	''' </summary>
	Public Function SetData(dsModifiedSet As DataSet, Optional blnIsFromZPG As Boolean = False) As Integer
		'将已修改的DataSet写入Access数据库中
		'输入：dsModifiedSet  已修改的DataSet
		'输出：无（只更新数据库对象）

		'返回：函数成功，返回RET_SUCCESS；
		'      发生错误，返回RET_FAILED_USERWARNING，系统提示错误信息，可以继续执行；
		'      或返回RET_FAILED_SYSTEMERROR，系统错误，提示并终止执行

		Dim cnnDatabase As OleDbConnection
		Dim strCnnString As String
		Dim strSelSQL As String
		Dim dtModifiedTbl As DataTable
		Dim dtChangedDataTable As DataTable
		Dim custCB As OleDbCommandBuilder
		Dim custDA As OleDbDataAdapter

		strErrorMessage = ""

		If strDatabaseName = "" Then
			strErrorMessage = String.Format(USR_INF_DBNMISNULL)
			SetData = RET_FAILED_USERWARNING
			Exit Function
		End If

		If Not File.Exists(strDatabaseName) Then
			strErrorMessage = String.Format(USR_INF_DBNMNOTEXIST, strDatabaseName)
			SetData = RET_FAILED_USERWARNING
			Exit Function
		End If

		Try
			Dim intCnt As Integer
			Dim drErrorRow As DataRow
			Dim e As Exception
			Try
				strCnnString = String.Format(CNN_FORMAT_OLEDB, strDatabaseName)
				'数据库连接字符串的建立
				cnnDatabase = New OleDbConnection()
				cnnDatabase.ConnectionString = strCnnString
				cnnDatabase.Open()

				'遍历dataset中所有的表，修改相应数据库中的值
				For intCnt = 0 To dsModifiedSet.Tables.Count - 1
					dtModifiedTbl = dsModifiedSet.Tables(intCnt)

					'先判断Table名称是否存在
					If IsTableExist(cnnDatabase, dtModifiedTbl.TableName) Then

						'获取用于修改的SQL命令
						strSelSQL = GetSelectSQL(cnnDatabase, dtModifiedTbl)
						If strSelSQL <> "" Then
							'实例化数据管理器、Builder
							custDA = New OleDbDataAdapter(strSelSQL, cnnDatabase)
							custDA.ContinueUpdateOnError = True
							custCB = New OleDbCommandBuilder()
							custCB.QuotePrefix = "["
							custCB.QuoteSuffix = "]"
							custCB.DataAdapter = custDA

							'更新数据库中的内容
							dtChangedDataTable = dtModifiedTbl.GetChanges()
							WriteDebugFileDBInfo(dtChangedDataTable)
							If Not dtChangedDataTable Is Nothing Then
								custDA.Update(dtChangedDataTable)
								' With ContinueUpdateOnError set, failed rows are flagged with
								' RowError and HasErrors instead of raising during Update.
								If dtChangedDataTable.HasErrors Then
									For Each drErrorRow In dtChangedDataTable.Rows
										If drErrorRow.HasErrors Then
											' RowState shows whether the failed row was an insert,
											' update or delete. The row's error is then cleared,
											' so this row adds nothing to ErrorMessage.
											Debug.WriteLine("Update 数据过程中有冲突！ " & drErrorRow.RowError & "错误行目前状态：" & drErrorRow.RowState)
											Debug.Flush()
											' 清除行错误，使表修改有效
											drErrorRow.ClearErrors()
										End If
									Next
								End If
								dtChangedDataTable.Dispose()
							End If

							custCB.Dispose()
							custDA.Dispose()

						Else
							'Table不匹配，直接退出
							' Messages are prepended, and a failing table does not stop the rest
							' from being written.
							strErrorMessage = String.Format(USR_INF_TBDATANOTMATCH, dtModifiedTbl.TableName) & vbCrLf & strErrorMessage
						End If
					Else
						'Table名称都不存在!
						strErrorMessage = String.Format(USR_INF_TBNMNOTEXIST, dtModifiedTbl.TableName) & vbCrLf & strErrorMessage
					End If
				Next

				' Row conflicts were cleared above, so only table-level messages decide between
				' RET_SUCCESS and the warning.
				If strErrorMessage = "" Then
					SetData = RET_SUCCESS
				Else
					SetData = RET_FAILED_USERWARNING
				End If

			Catch e
				If dtChangedDataTable IsNot Nothing Then dtChangedDataTable.Dispose()
				If custCB IsNot Nothing Then custCB.Dispose()
				If custDA IsNot Nothing Then custDA.Dispose()

				strErrorMessage = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
				Debug.WriteLine("SetData(dataset)出错：" & strErrorMessage)
				Debug.Flush()
				SetData = RET_FAILED_SYSTEMERROR
			End Try
		Finally
			If cnnDatabase IsNot Nothing Then
				If cnnDatabase.State = ConnectionState.Open Then cnnDatabase.Close()
				cnnDatabase.Dispose()
			End If
		End Try

	End Function


	''' <summary>
	''' Looks up a table name among the user tables of a connection the caller has already opened
	''' and still owns.
	''' </summary>
	Private Function IsTableExist(cnnDatabase As OleDbConnection, strTableName As String) As Boolean
		'判断表是否存在
		'输入：cnnDatabase 数据库的数据库连接
		'      strTableName 表在数据库中的名称
		'输出：存在返回True，不存在返回False

		Dim drRow As DataRow
		Dim dtTables As DataTable

		IsTableExist = False

		'获取所有的表
		dtTables = cnnDatabase.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

		' The restriction array follows the OLE DB Tables schema order (catalog, schema, table
		' name, table type), so only the type is filtered and every user table is scanned.
		For Each drRow In dtTables.Rows
			'drRow全部是数据表了
			If String.Equals(strTableName, CStr(drRow("TABLE_NAME")), StringComparison.OrdinalIgnoreCase) Then
				IsTableExist = True
				Exit For
			End If
		Next

		dtTables.Dispose()

	End Function

	''' <summary>
	''' Builds a Jet CREATE TABLE statement from a DataTable: one bracketed field per column, then a
	''' PRIMARY KEY clause, then a FOREIGN KEY or UNIQUE clause for each constraint. As soon as a
	''' column's type has no mapping, it returns an empty string and leaves the field-type message
	''' in ErrorMessage.
	''' </summary>
	Private Function GetCreateTableSQL(dtUserDataTable As DataTable) As String
		'获取创建表结构的SQL命令
		'输入：dtUserDataTable 数据表结构
		'输出：返回创建表的SQL命令

		Dim dcColumn As DataColumn
		Dim strColumnName As String, strColumnType As String, strCommand As String
		Dim strFieldStruct As String = "", strSQL As String = ""

		Dim TypeColumn As Type, keyPrimary() As DataColumn, fldPrimary As DataColumn, intCnt As Integer, strPrimary As String

		' Each field is written as '[name] TYPE[ NOT NULL],' with a trailing comma; later clauses
		' replace that comma, and the last trailing character is trimmed at the end.
		For Each dcColumn In dtUserDataTable.Columns
			strColumnName = dcColumn.ColumnName
			TypeColumn = dcColumn.DataType

			If TypeColumn Is GetType(Boolean) Then
				strColumnType = FLD_TYPE_BIT
			ElseIf TypeColumn Is GetType(Byte) Then
				strColumnType = FLD_TYPE_TINYINT
			ElseIf TypeColumn Is GetType(Guid) Then
				strColumnType = FLD_TYPE_UNIQUEIDENTIFIER
			ElseIf TypeColumn Is GetType(DateTime) Then
				strColumnType = FLD_TYPE_DATETIME
			ElseIf TypeColumn Is GetType(Double) Then
				strColumnType = FLD_TYPE_FLOAT
			ElseIf TypeColumn Is GetType(Short) Then
				strColumnType = FLD_TYPE_SMALLINT
			ElseIf TypeColumn Is GetType(Integer) Then
				strColumnType = FLD_TYPE_INTEGER
			ElseIf TypeColumn Is GetType(Long) Then
				' Only Long columns can become AUTOINCREMENT; an Integer column with AutoIncrement
				' set is still written as INTEGER.
				If dcColumn.AutoIncrement Then
					strColumnType = FLD_TYPE_AUTOINCREMENT
				Else
					strColumnType = FLD_TYPE_LONG
				End If
			ElseIf TypeColumn Is GetType(Single) Then
				strColumnType = FLD_TYPE_REAL
			ElseIf TypeColumn Is GetType(String) Then
				' Strings up to 255 characters become VARCHAR with their length, and longer limits
				' become TEXT with no length.
				If dcColumn.MaxLength <= 255 Then
					' On a DataColumn, MaxLength -1 means no limit. Here it is treated as 255 and
					' written back onto the caller's column, so the DataTable itself changes.
					If dcColumn.MaxLength <= -1 Then dcColumn.MaxLength = 255
					strColumnType = FLD_TYPE_CHAR & "(" & CString(dcColumn.MaxLength, "") & ")"
				Else
					strColumnType = FLD_TYPE_TEXT
				End If
			ElseIf TypeColumn Is GetType(Object) Then
				' Object columns become binary IMAGE fields.
				strColumnType = "IMAGE"
			Else
				' Types such as Decimal, Char or TimeSpan fall here and stop the whole statement.
				strErrorMessage = String.Format(USR_INF_FDTPNOTVALID, strColumnName)
				GetCreateTableSQL = ""
				Exit Function
			End If

			'对AllowDBNull的处理
			If Not dcColumn.AllowDBNull Then
				' Setting a DataTable's PrimaryKey turns AllowDBNull off for its columns, so key
				' fields also get NOT NULL here.
				strColumnType = strColumnType & " NOT NULL"
			End If
			strFieldStruct = strFieldStruct & "[" & strColumnName & "] " & strColumnType & ","
		Next

		' Example: columns Id (Integer, key) and Qty (Short) give '[Id] INTEGER NOT NULL,[Qty]
		' SMALLINT,' and, after this block, '[Id] INTEGER NOT NULL,[Qty] SMALLINT,PRIMARY
		' KEY([Id]) '.
		If dtUserDataTable.PrimaryKey.Length <> 0 Then
			'当有主建的时候，将主键加入创建列表
			keyPrimary = dtUserDataTable.PrimaryKey
			For intCnt = 0 To keyPrimary.GetUpperBound(0)
				strPrimary = strPrimary & "[" & keyPrimary(intCnt).ColumnName & "]" & ","
			Next
			' Mid drops the last comma from the key list here, and from the field list on the next
			' line, before the clause is appended.
			strPrimary = "PRIMARY KEY(" & Mid(strPrimary, 1, Len(strPrimary) - 1) & ") "
			strFieldStruct = Mid(strFieldStruct, 1, Len(strFieldStruct) - 1) & "," & strPrimary
		End If

		Dim cons As Constraint
		Dim fkconst As ForeignKeyConstraint
		Dim ukconst As UniqueConstraint
		Dim dcColumns() As DataColumn
		Dim dcColumns1() As DataColumn
		Dim strFKName As String
		Dim strUKName As String
		Dim intJ As Integer
		Dim intK As Integer

		'获取DataTable的Constraint属性，将外键加入字段
		If dtUserDataTable.Constraints.Count <> 0 Then
			' The primary key is itself a UniqueConstraint in Constraints, so this loop also
			' appends a UNIQUE clause over the key columns. A ForeignKeyConstraint sits on the
			' child table and lists that table's own columns.
			For Each cons In dtUserDataTable.Constraints
				If TypeOf (cons) Is ForeignKeyConstraint Then
					fkconst = DirectCast(cons, ForeignKeyConstraint)
					dcColumns = fkconst.Columns
					strFKName = ""
					For intJ = 0 To dcColumns.Length - 1
						strFKName = strFKName & "[" & dcColumns(intJ).ColumnName & "]" & ","
					Next
					' The parent table is named without a column list, and both updates and
					' deletes cascade from it to this table.
					strUKName = "FOREIGN KEY (" & Mid(strFKName, 1, Len(strFKName) - 1) & ") " & _
						"REFERENCES [" & fkconst.RelatedTable.TableName & "] ON UPDATE CASCADE ON DELETE CASCADE "
					strFieldStruct = Mid(strFieldStruct, 1, Len(strFieldStruct) - 1) & "," & strUKName
				End If

				If TypeOf (cons) Is UniqueConstraint Then
					ukconst = DirectCast(cons, UniqueConstraint)
					dcColumns1 = ukconst.Columns
					strUKName = ""
					For intK = 0 To dcColumns1.Length - 1
						strUKName = strUKName & "[" & dcColumns1(intK).ColumnName & "]" & ","
					Next
					' Each clause again replaces the last character of the field list, which is
					' now the trailing space of the previous clause or the comma of the last
					' field.
					strPrimary = "UNIQUE (" & Mid(strUKName, 1, Len(strUKName) - 1) & ") "
					strFieldStruct = Mid(strFieldStruct, 1, Len(strFieldStruct) - 1) & "," & strPrimary
				End If
			Next
		End If

		' This removes the final character: the trailing comma when no key or constraint was
		' added, otherwise the space that ends the last clause. In the example the result is '[Id]
		' INTEGER NOT NULL,[Qty] SMALLINT,PRIMARY KEY([Id]),UNIQUE ([Id])'. With no columns the
		' string is empty and Mid gets length -1, which raises an exception that CreateTable
		' reports as RET_FAILED_SYSTEMERROR.
		strFieldStruct = Mid(strFieldStruct, 1, Len(strFieldStruct) - 1)

		'创建表的Create Table语句，具体字段不判断，作为参数传入
		strSQL = "CREATE TABLE [" & dtUserDataTable.TableName & "]" & "(" & strFieldStruct & ")"

		'返回制作好的字符串
		GetCreateTableSQL = strSQL

	End Function

	''' <summary>
	''' Builds 'SELECT [c1],[c2],... FROM [Table]' from the DataTable's columns and runs it once,
	''' closing the reader without reading rows, to show that the table has every column. An
	''' OleDbException becomes an empty string; other exceptions are not caught here and reach the
	''' handler in SetData.
	''' </summary>
	Private Function GetSelectSQL(cnnDatabase As OleDbConnection, dtModifiedTbl As DataTable) As String
		'生成选择所有列的SQL字符串，用于事先判断表是否包含了需要
		'包含的列字段，或报错
		'输入：cnnDatabase Access数据库的数据连接
		'      dtModifiedTbl 用户管理表的DataTable
		'输出：无
		'返回：所需的SELECT SQL字符串，或一个""

		Dim intCnt As Integer, strColNameList As String, strSelSQL As String
		Dim cmdAccess As OleDbCommand, drresult As OleDbDataReader

		Try
			strSelSQL = ""
			strColNameList = ""
			' Example: columns Id and Name give '[Id],[Name],', and Left drops the final comma. A
			' DataTable with no columns makes Left get length -1, which raises an
			' ArgumentException that this handler does not catch.
			For intCnt = 0 To dtModifiedTbl.Columns.Count - 1
				strColNameList = strColNameList & "[" & dtModifiedTbl.Columns(intCnt).ColumnName & "]" & ","
			Next
			strColNameList = Left(strColNameList, Len(strColNameList) - 1)
			strSelSQL = "SELECT " & strColNameList & " FROM [" & dtModifiedTbl.TableName & "]"

			'执行表的数据验证工作，主要包括表是否在数据库中存在，是否包含所需的列等
			cmdAccess = New OleDbCommand(strSelSQL, cnnDatabase)

			'Just read
			drresult = cmdAccess.ExecuteReader
			' The reader must be closed before the same connection can run the adapter commands
			' that follow in SetData.
			drresult.Close()
			cmdAccess.Dispose()

			GetSelectSQL = strSelSQL

		Catch Ex As OleDbException
			If cmdAccess IsNot Nothing Then cmdAccess.Dispose()
			strSelSQL = ""
			GetSelectSQL = strSelSQL
			Exit Function
		End Try

	End Function

End Class
