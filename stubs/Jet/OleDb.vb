' Stand-in for System.Data.OleDb with the Jet provider (Provider=Microsoft.Jet.OLEDB.4.0), which Mono does
' not implement. The same type names hand on to SQLite through Mono.Data.Sqlite; the file named in
' "Data Source=" is the SQLite database file itself. Values come back with the types Jet gives.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        ''' <summary>
        ''' Only Tables is defined in this stub; System.Data.OleDb's OleDbSchemaGuid has many more
        ''' rowset Guids, such as Columns, Indexes and Primary_Keys.
        ''' </summary>
        Public Shared ReadOnly Tables As Guid = New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Private Sub New()
        End Sub
    End Class

    <Serializable()>
    Public NotInheritable Class OleDbException
        Inherits DbException
        ''' <summary>
        ''' This stub keeps only a message, an inner exception and a fixed HResult;
        ''' System.Data.OleDb's OleDbException also carries an Errors collection of provider errors,
        ''' which has no counterpart here.
        ''' </summary>
        Friend Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(If(message, "").Replace("SQLite error", "").TrimStart(), inner)
            HResult = -2147467259
        End Sub
    End Class

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private m_strConnect As String = ""
        Private m_cnn As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            m_strConnect = connectionString
        End Sub

        Public Overrides Property ConnectionString() As String
            Get
                Return m_strConnect
            End Get
            Set(ByVal value As String)
                m_strConnect = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database() As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return JetSql.DataSourceOf(m_strConnect)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State() As ConnectionState
            Get
                If m_cnn Is Nothing Then Return ConnectionState.Closed
                Return m_cnn.State
            End Get
        End Property

        Friend ReadOnly Property Inner() As SqliteConnection
            Get
                If m_cnn Is Nothing OrElse m_cnn.State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
                Return m_cnn
            End Get
        End Property

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            m_cnn = JetSql.OpenFile(DataSource)
        End Sub

        Public Overrides Sub Close()
            If m_cnn IsNot Nothing Then
                m_cnn.Dispose()
                m_cnn = Nothing
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Me, Inner.BeginTransaction())
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            ' The isolationLevel argument is ignored in this stub, whereas System.Data.OleDb
            ' passes it on to the provider when it begins the transaction.
            Return BeginTransaction()
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        ''' <summary>Only the Tables rowset: TABLE_NAME and TABLE_TYPE ("TABLE" or "VIEW"), sorted by name.</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            ' Any other schema Guid throws here, whereas System.Data.OleDb serves every rowset the
            ' provider supports; only TABLE_NAME and TABLE_TYPE are filled, and the other columns
            ' of each row stay DBNull.
            If schema <> OleDbSchemaGuid.Tables Then Throw New ArgumentException("Only OleDbSchemaGuid.Tables is supported.", "schema")
            Dim dt As New DataTable("Tables")
            dt.Columns.Add("TABLE_CATALOG", GetType(String))
            dt.Columns.Add("TABLE_SCHEMA", GetType(String))
            dt.Columns.Add("TABLE_NAME", GetType(String))
            dt.Columns.Add("TABLE_TYPE", GetType(String))
            dt.Columns.Add("TABLE_GUID", GetType(Guid))
            dt.Columns.Add("DESCRIPTION", GetType(String))
            dt.Columns.Add("TABLE_PROPID", GetType(Long))
            dt.Columns.Add("DATE_CREATED", GetType(DateTime))
            dt.Columns.Add("DATE_MODIFIED", GetType(DateTime))
            For Each pair As String() In JetSql.TableList(Inner)
                If Matches(restrictions, 2, pair(0)) AndAlso Matches(restrictions, 3, pair(1)) Then
                    Dim row As DataRow = dt.NewRow()
                    row("TABLE_NAME") = pair(0)
                    row("TABLE_TYPE") = pair(1)
                    dt.Rows.Add(row)
                End If
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        Private Shared Function Matches(ByVal restrictions As Object(), ByVal i As Integer, ByVal value As String) As Boolean
            If restrictions Is Nothing OrElse restrictions.Length <= i OrElse restrictions(i) Is Nothing Then Return True
            Return String.Equals(CStr(restrictions(i)), value, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public NotInheritable Class OleDbTransaction
        Inherits DbTransaction

        Private ReadOnly m_cnn As OleDbConnection
        Private ReadOnly m_tsn As SqliteTransaction

        Friend Sub New(ByVal cnn As OleDbConnection, ByVal tsn As SqliteTransaction)
            m_cnn = cnn
            m_tsn = tsn
        End Sub

        Friend ReadOnly Property Inner() As SqliteTransaction
            Get
                Return m_tsn
            End Get
        End Property

        Public Shadows ReadOnly Property Connection() As OleDbConnection
            Get
                Return m_cnn
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection() As DbConnection
            Get
                Return m_cnn
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel() As IsolationLevel
            Get
                Return m_tsn.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            m_tsn.Commit()
        End Sub

        Public Overrides Sub Rollback()
            m_tsn.Rollback()
        End Sub
    End Class

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private m_strText As String = ""
        Private m_cnn As OleDbConnection
        Private m_tsn As OleDbTransaction
        Private m_type As CommandType = CommandType.Text
        Private m_source As UpdateRowSource = UpdateRowSource.Both
        Private m_visible As Boolean = True
        Private ReadOnly m_cmd As New SqliteCommand()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String)
            m_strText = cmdText
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            m_strText = cmdText
            m_cnn = connection
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            m_strText = cmdText
            m_cnn = connection
            m_tsn = transaction
        End Sub

        Public Overrides Property CommandText() As String
            Get
                Return m_strText
            End Get
            Set(ByVal value As String)
                m_strText = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandTimeout() As Integer
            Get
                Return m_cmd.CommandTimeout
            End Get
            Set(ByVal value As Integer)
                m_cmd.CommandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType() As CommandType
            Get
                Return m_type
            End Get
            Set(ByVal value As CommandType)
                ' Stored but never read when executing: every command runs as text in this stub,
                ' whereas System.Data.OleDb also runs StoredProcedure and TableDirect commands.
                m_type = value
            End Set
        End Property

        Public Shadows Property Connection() As OleDbConnection
            Get
                Return m_cnn
            End Get
            Set(ByVal value As OleDbConnection)
                m_cnn = value
            End Set
        End Property

        Protected Overrides Property DbConnection() As DbConnection
            Get
                Return m_cnn
            End Get
            Set(ByVal value As DbConnection)
                m_cnn = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows Property Transaction() As OleDbTransaction
            Get
                Return m_tsn
            End Get
            Set(ByVal value As OleDbTransaction)
                m_tsn = value
            End Set
        End Property

        Protected Overrides Property DbTransaction() As DbTransaction
            Get
                Return m_tsn
            End Get
            Set(ByVal value As DbTransaction)
                m_tsn = CType(value, OleDbTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
            Get
                Return m_cmd.Parameters
            End Get
        End Property

        Public Overrides Property DesignTimeVisible() As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource() As UpdateRowSource
            Get
                Return m_source
            End Get
            Set(ByVal value As UpdateRowSource)
                m_source = value
            End Set
        End Property

        Public Overrides Sub Cancel()
            m_cmd.Cancel()
        End Sub

        ''' <summary>
        ''' Empty body in this stub: nothing is prepared and the connection is not checked, unlike
        ''' System.Data.OleDb, which throws InvalidOperationException when the connection is not set
        ''' or not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return m_cmd.CreateParameter()
        End Function

        Private Function Bind() As SqliteCommand
            If m_cnn Is Nothing Then Throw New InvalidOperationException("ExecuteNonQuery: Connection property has not been initialized.")
            m_cmd.Connection = m_cnn.Inner
            ' A command with no transaction still runs while its connection has one pending;
            ' System.Data.OleDb throws InvalidOperationException in that case.
            m_cmd.Transaction = If(m_tsn Is Nothing, Nothing, m_tsn.Inner)
            ' SQLite keeps no NaN: it stores NULL in its place. Where the command builder's WHERE
            ' tests a column's original value, a NaN is tested as NULL, so the row is found.
            For Each p As DbParameter In m_cmd.Parameters
                If p.SourceColumnNullMapping Then
                    For Each v As DbParameter In m_cmd.Parameters
                        If Not v.SourceColumnNullMapping AndAlso v.SourceColumn = p.SourceColumn AndAlso v.SourceVersion = p.SourceVersion _
                            AndAlso (TypeOf v.Value Is Double OrElse TypeOf v.Value Is Single) AndAlso Double.IsNaN(CDbl(v.Value)) Then p.Value = 1
                    Next
                End If
            Next
            Return m_cmd
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return JetSql.Execute(Bind(), m_strText)
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Dim cmd As SqliteCommand = Bind()
            cmd.CommandText = m_strText
            Try
                Return New OleDbDataReader(cmd.ExecuteReader(behavior))
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using r As OleDbDataReader = ExecuteReader()
                If r.Read() Then Return r.GetValue(0)
                Return Nothing
            End Using
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_cmd.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' Reads rows as Jet types them: SQLite's 64-bit integers come back as Int32 (Jet INTEGER, LONG and
    ''' COUNTER), and COUNTER columns are marked AutoIncrement in the schema.
    ''' </summary>
    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly m_r As SqliteDataReader

        Friend Sub New(ByVal r As SqliteDataReader)
            m_r = r
        End Sub

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Dim t As Type = m_r.GetFieldType(ordinal)
            If t Is GetType(Long) Then Return GetType(Integer)
            Return t
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Dim v As Object
            Try
                v = m_r.GetValue(ordinal)
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
            If TypeOf v Is Long Then Return CInt(DirectCast(v, Long))
            Return v
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Dim st As DataTable = m_r.GetSchemaTable()
            If st Is Nothing Then Return Nothing
            For Each col As DataColumn In st.Columns
                col.ReadOnly = False
            Next
            For Each row As DataRow In st.Rows
                If row("DataType") Is GetType(Long) Then
                    row("DataType") = GetType(Integer)
                    row("ColumnSize") = 4
                End If
                If st.Columns.Contains("DataTypeName") AndAlso String.Equals(Convert.ToString(row("DataTypeName")), "COUNTER", StringComparison.OrdinalIgnoreCase) Then
                    row("IsAutoIncrement") = True
                End If
            Next
            Return st
        End Function

        Public Overrides Function Read() As Boolean
            Try
                Return m_r.Read()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Overrides Function NextResult() As Boolean
            Return m_r.NextResult()
        End Function

        Public Overrides Sub Close()
            m_r.Close()
        End Sub

        Public Overrides ReadOnly Property HasRows() As Boolean
            Get
                Return m_r.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed() As Boolean
            Get
                Return m_r.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected() As Integer
            Get
                Return m_r.RecordsAffected
            End Get
        End Property

        Public Overrides ReadOnly Property Depth() As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount() As Integer
            Get
                Return m_r.FieldCount
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return m_r.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return m_r.GetOrdinal(name)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return m_r.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return m_r.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetValues(ByVal values As Object()) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Byte(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_r.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer As Char(), ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_r.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As DateTime
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return DirectCast(GetValue(ordinal), Guid)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function
    End Class

    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter

        ''' <summary>
        ''' Friend here, so code outside this assembly cannot handle it; System.Data.OleDb's adapter
        ''' has public RowUpdating and RowUpdated events, and RowUpdated has no counterpart in this
        ''' stub.
        ''' </summary>
        Friend Event RowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            MyBase.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            MyBase.SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    ''' <summary>
    ''' Builds INSERT, UPDATE and DELETE for the adapter's SELECT from its schema, with the values as
    ''' parameters. A COUNTER column is written like any other, taking the value the DataTable gave it.
    ''' </summary>
    Public NotInheritable Class OleDbCommandBuilder
        Inherits DbCommandBuilder

        ''' <summary>
        ''' Only the parameterless constructor exists in this stub; System.Data.OleDb also has one
        ''' that takes the OleDbDataAdapter.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Shadows Property DataAdapter() As OleDbDataAdapter
            Get
                Return CType(MyBase.DataAdapter, OleDbDataAdapter)
            End Get
            Set(ByVal value As OleDbDataAdapter)
                MyBase.DataAdapter = value
            End Set
        End Property

        ' The builder reuses a command's parameters for the next row, whose changed columns may differ:
        ' the type SQLite took from the last value is dropped, so each takes its own value's type.
        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal datarow As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
            ' System.Data.OleDb's builder instead sets each parameter's OleDbType from the
            ' column's provider type in the schema row.
            parameter.ResetDbType()
        End Sub

        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return "@param" & parameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return "@" & parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            ' Named placeholders here; System.Data.OleDb's builder writes ? and the provider binds
            ' parameters by position, not by name.
            Return "@param" & parameterOrdinal
        End Function

        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
            Dim oda As OleDbDataAdapter = CType(adapter, OleDbDataAdapter)
            If adapter Is MyBase.DataAdapter Then
                RemoveHandler oda.RowUpdating, AddressOf OnRowUpdating
            Else
                AddHandler oda.RowUpdating, AddressOf OnRowUpdating
            End If
        End Sub

        Private Sub OnRowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub

        Protected Overrides Function GetSchemaTable(ByVal sourceCommand As DbCommand) As DataTable
            Dim st As DataTable = MyBase.GetSchemaTable(sourceCommand)
            For Each row As DataRow In st.Rows
                ' System.Data.OleDb's builder, reading the real schema, leaves auto-increment
                ' columns out of the INSERT and lets the provider assign their values.
                row("IsAutoIncrement") = False
            Next
            Return st
        End Function
    End Class

End Namespace
