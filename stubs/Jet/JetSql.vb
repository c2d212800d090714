' Part of the stand-in for the Jet database engine (Microsoft.Jet.OLEDB.4.0): opens the file named in
' "Data Source=" as a SQLite database and turns the Jet SQL the programs send into SQLite SQL.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        Private Sub New()
        End Sub

        ''' <summary>The file named by Data Source in a Jet connection string.</summary>
        Friend Shared Function DataSourceOf(ByVal strConnect As String) As String
            Dim b As New DbConnectionStringBuilder()
            b.ConnectionString = If(strConnect, "")
            Dim v As Object = Nothing
            If b.TryGetValue("Data Source", v) Then Return CStr(v)
            Return ""
        End Function

        Private Shared Function LocalPath(ByVal strFile As String) As String
            If Path.DirectorySeparatorChar = "/"c Then strFile = strFile.Replace("\"c, "/"c)
            Return Path.GetFullPath(strFile)
        End Function

        Private Shared Function NewConnection(ByVal strFile As String, ByVal blnMustExist As Boolean) As SqliteConnection
            Dim b As New SqliteConnectionStringBuilder()
            b.DataSource = LocalPath(strFile)
            b.FailIfMissing = blnMustExist
            Return New SqliteConnection(b.ConnectionString)
        End Function

        ''' <summary>
        ''' Opens an existing database file; a missing file is an error, as in Jet. Foreign keys are
        ''' enforced with their cascades, as in Jet (SQLite enforces them per connection).
        ''' </summary>
        Friend Shared Function OpenFile(ByVal strFile As String) As SqliteConnection
            If strFile = "" OrElse Not File.Exists(strFile) Then
                Throw New OleDbException(String.Format("Could not find file '{0}'.", strFile), Nothing)
            End If
            Dim cnn As SqliteConnection = NewConnection(strFile, True)
            Try
                cnn.Open()
                Using cmd As SqliteCommand = cnn.CreateCommand()
                    Run(cmd, "PRAGMA foreign_keys = ON")
                End Using
            Catch ex As SqliteException
                cnn.Dispose()
                Throw New OleDbException(ex.Message, ex)
            End Try
            Return cnn
        End Function

        ''' <summary>Makes an empty database file.</summary>
        Friend Shared Sub CreateFile(ByVal strFile As String)
            Using cnn As SqliteConnection = NewConnection(strFile, False)
                cnn.Open()
                Using cmd As SqliteCommand = cnn.CreateCommand()
                    cmd.CommandText = "PRAGMA user_version = 1"
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>Writes a compacted copy of the open database to strFile.</summary>
        Friend Shared Sub CompactInto(ByVal cnn As SqliteConnection, ByVal strFile As String)
            Using cmd As SqliteCommand = cnn.CreateCommand()
                cmd.CommandText = "VACUUM INTO @file"
                cmd.Parameters.AddWithValue("@file", LocalPath(strFile))
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>The stored name of a table, matched without regard to case; Nothing when absent.</summary>
        Friend Shared Function TableName(ByVal cnn As SqliteConnection, ByVal strName As String) As String
            Using cmd As SqliteCommand = cnn.CreateCommand()
                cmd.CommandText = "SELECT name FROM sqlite_master WHERE type='table' AND name=@name COLLATE NOCASE"
                cmd.Parameters.AddWithValue("@name", strName)
                Return TryCast(cmd.ExecuteScalar(), String)
            End Using
        End Function

        ''' <summary>The user tables and views as (name, type) pairs, sorted by name.</summary>
        Friend Shared Function TableList(ByVal cnn As SqliteConnection) As List(Of String())
            Dim lst As New List(Of String())
            Using cmd As SqliteCommand = cnn.CreateCommand()
                cmd.CommandText = "SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite!_%' ESCAPE '!' ORDER BY name"
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        lst.Add(New String() {r.GetString(0), If(r.GetString(1) = "view", "VIEW", "TABLE")})
                    End While
                End Using
            End Using
            Return lst
        End Function

        ''' <summary>
        ''' Runs one Jet statement. ALTER TABLE with several columns, or with ALTER COLUMN, becomes
        ''' several SQLite statements. Returns the rows changed by INSERT, UPDATE and DELETE, else 0.
        ''' </summary>
        Friend Shared Function Execute(ByVal cmd As SqliteCommand, ByVal strJet As String) As Integer
            Dim strSql As String = strJet.Trim()
            Try
                Dim m As Match = Regex.Match(strSql, "^ALTER\s+TABLE\s+(?<t>\[[^\]]*\]|\S+)\s+(?<op>ADD|ALTER|DROP)(\s+COLUMN)?\s+(?<rest>.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If m.Success Then
                    Dim strTable As String = m.Groups("t").Value
                    Dim strOp As String = m.Groups("op").Value.ToUpperInvariant()
                    ' One Jet statement changes the table whole or not at all.
                    Run(cmd, "SAVEPOINT jet_alter")
                    Try
                        For Each strPart As String In SplitTop(m.Groups("rest").Value)
                            Select Case strOp
                                Case "ADD"
                                    Run(cmd, "ALTER TABLE " & strTable & " ADD COLUMN " & MapTypes(strPart))
                                Case "DROP"
                                    Run(cmd, "ALTER TABLE " & strTable & " DROP COLUMN " & strPart)
                                Case Else
                                    AlterColumn(cmd, Unquote(strTable), strPart)
                            End Select
                        Next
                    Catch
                        Run(cmd, "ROLLBACK TO jet_alter")
                        Run(cmd, "RELEASE jet_alter")
                        Throw
                    End Try
                    Run(cmd, "RELEASE jet_alter")
                    Return 0
                End If
                If Regex.IsMatch(strSql, "^CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then strSql = MapTypes(strSql)
                cmd.CommandText = strSql
                Dim n As Integer = cmd.ExecuteNonQuery()
                If Regex.IsMatch(strSql, "^(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase) Then Return n
                Return 0
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Private Shared Sub Run(ByVal cmd As SqliteCommand, ByVal strSql As String)
            cmd.CommandText = strSql
            cmd.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' SQLite cannot change a column's type in place: the table is built again from its stored
        ''' CREATE TABLE text with the one column definition replaced, and the rows are copied over.
        ''' </summary>
        Private Shared Sub AlterColumn(ByVal cmd As SqliteCommand, ByVal strTable As String, ByVal strDef As String)
            Dim strName As String = TableName(cmd.Connection, strTable)
            If strName Is Nothing Then Throw New OleDbException(String.Format("Table '{0}' does not exist.", strTable), Nothing)
            cmd.CommandText = "SELECT sql FROM sqlite_master WHERE type='table' AND name=@name"
            cmd.Parameters.AddWithValue("@name", strName)
            Dim strCreate As String = CStr(cmd.ExecuteScalar())
            ' With foreign keys enforced, dropping the old table would delete the rows of other tables
            ' that refer to it (SQLite cannot stop enforcing them within a transaction): such a table
            ' is not rebuilt.
            cmd.CommandText = "SELECT m.name, f.""from"" FROM sqlite_master m, pragma_foreign_key_list(m.name) f WHERE m.type='table' AND f.""table""=@name COLLATE NOCASE"
            Dim lstRefs As New List(Of String)
            Using r As SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    lstRefs.Add("SELECT 1 FROM [" & r.GetString(0) & "] WHERE [" & r.GetString(1) & "] IS NOT NULL")
                End While
            End Using
            cmd.Parameters.Clear()
            For Each strRefs As String In lstRefs
                cmd.CommandText = strRefs
                If cmd.ExecuteScalar() IsNot Nothing Then Throw New OleDbException(String.Format("Table '{0}' cannot be changed: rows of other tables refer to it.", strName), Nothing)
            Next
            Dim m As Match = Regex.Match(strCreate, "^CREATE\s+TABLE\s+(""[^""]*""|\[[^\]]*\]|`[^`]*`|[^\s(]+)\s*\(", RegexOptions.IgnoreCase)
            Dim strBody As String = strCreate.Substring(m.Length, strCreate.LastIndexOf(")"c) - m.Length)
            Dim lstParts As List(Of String) = SplitTop(strBody)
            Dim strColumn As String = Unquote(FirstToken(strDef))
            Dim blnFound As Boolean = False
            For i As Integer = 0 To lstParts.Count - 1
                If String.Equals(Unquote(FirstToken(lstParts(i))), strColumn, StringComparison.OrdinalIgnoreCase) Then
                    lstParts(i) = MapTypes(strDef)
                    blnFound = True
                End If
            Next
            If Not blnFound Then Throw New OleDbException(String.Format("Field '{0}' does not exist in table '{1}'.", strColumn, strName), Nothing)
            Run(cmd, "CREATE TABLE [~jet_alter](" & String.Join(",", lstParts.ToArray()) & ")")
            Run(cmd, "INSERT INTO [~jet_alter] SELECT * FROM [" & strName & "]")
            Run(cmd, "DROP TABLE [" & strName & "]")
            Run(cmd, "ALTER TABLE [~jet_alter] RENAME TO [" & strName & "]")
        End Sub

        ''' <summary>
        ''' Jet type words SQLite lacks or reads otherwise: AUTOINCREMENT is kept as COUNTER, and text
        ''' columns compare without regard to case, as in Jet. Names in brackets or quotes are left alone.
        ''' </summary>
        Private Shared Function MapTypes(ByVal strSql As String) As String
            Dim parts As String() = Regex.Split(strSql, "(\[[^\]]*\]|'(?:[^']|'')*'|""[^""]*"")")
            For i As Integer = 0 To parts.Length - 1 Step 2
                Dim s As String = Regex.Replace(parts(i), "\bAUTOINCREMENT\b", "COUNTER", RegexOptions.IgnoreCase)
                parts(i) = Regex.Replace(s, "\b(VARCHAR|TEXT|CHAR)\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", RegexOptions.IgnoreCase)
            Next
            Return String.Concat(parts)
        End Function

        ''' <summary>Splits a list at the commas that stand outside brackets, quotes and parentheses.</summary>
        Friend Shared Function SplitTop(ByVal s As String) As List(Of String)
            Dim lst As New List(Of String)
            Dim depth As Integer = 0
            Dim closer As Char = Nothing
            Dim start As Integer = 0
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = s(i)
                If closer <> Nothing Then
                    If c = closer Then closer = Nothing
                ElseIf c = "["c Then
                    closer = "]"c
                ElseIf c = "'"c OrElse c = """"c OrElse c = "`"c Then
                    closer = c
                ElseIf c = "("c Then
                    depth += 1
                ElseIf c = ")"c Then
                    depth -= 1
                ElseIf c = ","c AndAlso depth = 0 Then
                    lst.Add(s.Substring(start, i - start).Trim())
                    start = i + 1
                End If
            Next
            If s.Substring(start).Trim() <> "" Then lst.Add(s.Substring(start).Trim())
            Return lst
        End Function

        Private Shared Function FirstToken(ByVal s As String) As String
            Dim m As Match = Regex.Match(s.Trim(), "^(\[[^\]]*\]|""[^""]*""|`[^`]*`|\S+)")
            Return m.Value
        End Function

        Friend Shared Function Unquote(ByVal s As String) As String
            s = s.Trim()
            If s.Length >= 2 AndAlso ((s(0) = "["c AndAlso s(s.Length - 1) = "]"c) OrElse (s(0) = """"c AndAlso s(s.Length - 1) = """"c) OrElse (s(0) = "`"c AndAlso s(s.Length - 1) = "`"c)) Then
                Return s.Substring(1, s.Length - 2)
            End If
            Return s
        End Function
    End Class

End Namespace
