' Stand-in for the COM libraries ADODB (ActiveX Data Objects: Connection.Open), ADOX (ADO Extensions:
' Catalog.Create, renaming a table or a column) and JRO (Jet Replication Objects: CompactDatabase), as
' the code uses them with the Jet provider, over the SQLite database file of System.Data.OleDb here.
Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace Global.ADODB

    Public Class Connection
        Private m_strConnect As String = ""

        Public ReadOnly Property ConnectionString() As String
            Get
                Return m_strConnect
            End Get
        End Property

        ''' <summary>Checks that the database opens; every later use opens it again by the string.</summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            ' UserID, Password and Options are ignored, and the connection is closed again at
            ' once; an ADODB Connection stays open and passes the credentials to the provider.
            JetSql.OpenFile(JetSql.DataSourceOf(ConnectionString)).Dispose()
            m_strConnect = ConnectionString
        End Sub
    End Class

End Namespace

Namespace Global.ADOX

    Public Class Catalog
        Private m_cnn As Object

        ''' <summary>Makes an empty database file; an existing file is an error, as in Jet.</summary>
        Public Function Create(ByVal ConnectString As String) As Object
            Dim strFile As String = JetSql.DataSourceOf(ConnectString)
            If strFile = "" OrElse File.Exists(strFile) Then Throw New COMException(String.Format("Database '{0}' already exists.", strFile))
            JetSql.CreateFile(strFile)
            Dim cnn As New ADODB.Connection()
            cnn.Open(ConnectString)
            m_cnn = cnn
            Return cnn
        End Function

        Public Property ActiveConnection() As Object
            Get
                Return m_cnn
            End Get
            Set(ByVal value As Object)
                m_cnn = value
            End Set
        End Property

        Public ReadOnly Property Tables() As Tables
            Get
                Dim cnn As ADODB.Connection = TryCast(m_cnn, ADODB.Connection)
                If cnn Is Nothing Then Throw New COMException("Operation is not allowed on an object referencing a closed or invalid connection.")
                Return New Tables(cnn.ConnectionString)
            End Get
        End Property
    End Class

    Public Class CatalogClass
        Inherits Catalog
    End Class

    Public Class Tables
        Private ReadOnly m_strConnect As String

        Friend Sub New(ByVal strConnect As String)
            m_strConnect = strConnect
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Table
            Get
                Using cnn As SqliteConnection = JetSql.OpenFile(JetSql.DataSourceOf(m_strConnect))
                    ' Index goes through CStr, so an ordinal such as 0 is looked up as a table
                    ' named "0"; ADOX Tables also accepts a number as a position.
                    Dim strName As String = JetSql.TableName(cnn, CStr(Index))
                    If strName Is Nothing Then Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                    Return New Table(m_strConnect, strName)
                End Using
            End Get
        End Property
    End Class

    ''' <summary>A table; setting Name on one taken from Catalog.Tables renames it in the file at once.</summary>
    Public Class Table
        Private ReadOnly m_strConnect As String
        Private m_strName As String = ""

        Public Sub New()
        End Sub

        Friend Sub New(ByVal strConnect As String, ByVal strName As String)
            m_strConnect = strConnect
            m_strName = strName
        End Sub

        Public Property Name() As String
            Get
                Return m_strName
            End Get
            Set(ByVal value As String)
                If m_strConnect IsNot Nothing Then Rename(m_strConnect, "ALTER TABLE [" & m_strName & "] RENAME TO [" & value & "]")
                m_strName = value
            End Set
        End Property

        Public ReadOnly Property Columns() As Columns
            Get
                Return New Columns(m_strConnect, m_strName)
            End Get
        End Property

        Friend Shared Sub Rename(ByVal strConnect As String, ByVal strSql As String)
            Using cnn As New OleDbConnection(strConnect)
                cnn.Open()
                Using cmd As New OleDbCommand(strSql, cnn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

    Public Class Columns
        Private ReadOnly m_strConnect As String
        Private ReadOnly m_strTable As String

        Friend Sub New(ByVal strConnect As String, ByVal strTable As String)
            m_strConnect = strConnect
            m_strTable = strTable
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Column
            Get
                If m_strConnect IsNot Nothing Then
                    Using cnn As New OleDbConnection(m_strConnect)
                        cnn.Open()
                        Using r As OleDbDataReader = New OleDbCommand("SELECT * FROM [" & m_strTable & "]", cnn).ExecuteReader(System.Data.CommandBehavior.SchemaOnly)
                            For i As Integer = 0 To r.FieldCount - 1
                                ' As with Tables, an ordinal is matched as a column name here,
                                ' unlike ADOX. The Column returned keeps the name as the file
                                ' spells it.
                                If String.Equals(r.GetName(i), CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return New Column(m_strConnect, m_strTable, r.GetName(i))
                            Next
                        End Using
                    End Using
                End If
                Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            End Get
        End Property
    End Class

    ''' <summary>A column; setting Name on one taken from a catalog table renames it in the file at once.</summary>
    Public Class Column
        Private ReadOnly m_strConnect As String
        Private ReadOnly m_strTable As String
        Private m_strName As String

        Friend Sub New(ByVal strConnect As String, ByVal strTable As String, ByVal strName As String)
            m_strConnect = strConnect
            m_strTable = strTable
            m_strName = strName
        End Sub

        Public Property Name() As String
            Get
                Return m_strName
            End Get
            Set(ByVal value As String)
                Table.Rename(m_strConnect, "ALTER TABLE [" & m_strTable & "] RENAME COLUMN [" & m_strName & "] TO [" & value & "]")
                m_strName = value
            End Set
        End Property
    End Class

End Namespace

Namespace Global.JRO

    Public Class JetEngine
        ''' <summary>Writes a compacted copy of the source database to the destination file, which must not exist.</summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim strTarget As String = JetSql.DataSourceOf(Destconnection)
            If strTarget = "" OrElse File.Exists(strTarget) Then Throw New COMException(String.Format("Database '{0}' already exists.", strTarget))
            Using cnn As SqliteConnection = JetSql.OpenFile(JetSql.DataSourceOf(SourceConnection))
                JetSql.CompactInto(cnn, strTarget)
            End Using
        End Sub
    End Class

    Public Class JetEngineClass
        Inherits JetEngine
    End Class

End Namespace
