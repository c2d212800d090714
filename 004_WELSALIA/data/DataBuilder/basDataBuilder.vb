Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Security.Cryptography

''' <summary>
''' Writes one of WELSALIA's data files (SysCommon.dat, a report template .tpl) from its text
''' source in 004_WELSALIA/data: the tables are created and filled through the programs' own
''' clsAccessDB, read back to check every row arrived, and the file is encrypted with their
''' clsFileCrypto, as the programs do when they save.
''' Usage: DataBuilder source.txt target-file
''' </summary>
Module basDataBuilder

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: DataBuilder source.txt target-file")
            Return 2
        End If
        Try
            Dim ds As DataSet = ReadSource(args(0))
            Dim strTarget As String = Path.GetFullPath(args(1))
            Directory.CreateDirectory(Path.GetDirectoryName(strTarget))
            Dim strPlain As String = Path.Combine(Path.GetTempPath(), "~" & Path.GetFileNameWithoutExtension(strTarget) & "." & Process.GetCurrentProcess().Id)
            If File.Exists(strPlain) Then File.Delete(strPlain)

            Dim db As New clsAccessDB()
            db.DBName = strPlain
            Check(db.CreateDatabase(), db.ErrorMessage)
            Check(db.CreateTable(ds), db.ErrorMessage)
            Check(db.SetData(ds), db.ErrorMessage)
            ' SetData leaves rows that fail to insert behind without an error, so count them back.
            For Each dt As DataTable In ds.Tables
                Dim dtBack As New DataTable(dt.TableName)
                Check(db.GetData("SELECT * FROM [" & dt.TableName & "]", dtBack), db.ErrorMessage)
                If dtBack.Rows.Count <> dt.Rows.Count Then
                    Throw New Exception(String.Format("{0}: {1} of {2} rows written", dt.TableName, dtBack.Rows.Count, dt.Rows.Count))
                End If
            Next

            Dim crypto As New clsFileCrypto()
            If File.Exists(strTarget) Then File.Delete(strTarget)
            Check(crypto.EncryptFile(strPlain, strTarget), crypto.ErrorMessage)
            File.Delete(strPlain)
            Console.WriteLine("DataBuilder: {0} ({1} tables)", strTarget, ds.Tables.Count)
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("DataBuilder: " & args(0) & ": " & ex.Message)
            Return 1
        End Try
    End Function

    Private Sub Check(ByVal intResult As Integer, ByVal strMessage As String)
        If intResult <> 0 Then Throw New Exception(strMessage)
    End Sub

    ''' <summary>
    ''' Reads the text notation: "TABLE name", "COLUMNS [*]name:type | ..." ("*" marks the primary
    ''' key), then "ROW value | ...", and "FOREIGN child.column | parent.column" for a foreign key.
    ''' Cells are trimmed, an empty cell is NULL, "#" starts a comment line, and "@name" stands for
    ''' a GUID fixed by the name.
    ''' </summary>
    Private Function ReadSource(ByVal strSource As String) As DataSet
        Dim ds As New DataSet()
        Dim dt As DataTable = Nothing
        Dim intLine As Integer = 0
        For Each strLine As String In File.ReadAllLines(strSource, Encoding.UTF8)
            intLine += 1
            strLine = strLine.Trim()
            If strLine = "" OrElse strLine.StartsWith("#") Then Continue For
            Dim intSpace As Integer = strLine.IndexOfAny(New Char() {" "c, ControlChars.Tab})
            If intSpace < 0 Then Throw New Exception("line " & intLine & ": no content")
            Dim strRest As String = strLine.Substring(intSpace).Trim()
            Dim cells() As String = strRest.Split("|"c)
            Select Case strLine.Substring(0, intSpace)
                Case "TABLE"
                    dt = ds.Tables.Add(strRest)
                Case "COLUMNS"
                    Dim keys As New List(Of DataColumn)
                    For Each strSpec As String In cells
                        Dim parts() As String = strSpec.Trim().Split(":"c)
                        Dim col As DataColumn = AddColumn(dt, parts(0).TrimStart("*"c), parts(1))
                        If parts(0).StartsWith("*") Then keys.Add(col)
                    Next
                    dt.PrimaryKey = keys.ToArray()
                Case "ROW"
                    If cells.Length <> dt.Columns.Count Then
                        Throw New Exception(String.Format("line {0}: {1} cells for {2} columns", intLine, cells.Length, dt.Columns.Count))
                    End If
                    Dim dr As DataRow = dt.NewRow()
                    For i As Integer = 0 To cells.Length - 1
                        dr(i) = ToValue(cells(i).Trim(), dt.Columns(i).DataType)
                    Next
                    dt.Rows.Add(dr)
                Case "FOREIGN"
                    ' child.column | parent.column, added as the programs add theirs, so CreateTable writes it with its cascades.
                    Dim c() As String = cells(0).Trim().Split("."c), p() As String = cells(1).Trim().Split("."c)
                    ds.Tables(c(0)).Constraints.Add(New ForeignKeyConstraint(ds.Tables(p(0)).Columns(p(1)), ds.Tables(c(0)).Columns(c(1))))
                Case Else
                    Throw New Exception("line " & intLine & ": unknown keyword")
            End Select
        Next
        Return ds
    End Function

    ''' <summary>Types: Guid, String or String(n), Short, Integer, AutoLong, Double, Date.</summary>
    Private Function AddColumn(ByVal dt As DataTable, ByVal strName As String, ByVal strType As String) As DataColumn
        Dim col As DataColumn
        Dim m As Match = Regex.Match(strType, "^String\((\d+)\)$")
        If m.Success Then
            col = dt.Columns.Add(strName, GetType(String))
            col.MaxLength = CInt(m.Groups(1).Value)
            Return col
        End If
        Select Case strType
            Case "Guid" : col = dt.Columns.Add(strName, GetType(Guid))
            Case "String" : col = dt.Columns.Add(strName, GetType(String))
            Case "Short" : col = dt.Columns.Add(strName, GetType(Short))
            Case "Integer" : col = dt.Columns.Add(strName, GetType(Integer))
            Case "AutoLong"
                col = dt.Columns.Add(strName, GetType(Long))
                col.AutoIncrement = True
            Case "Double" : col = dt.Columns.Add(strName, GetType(Double))
            Case "Date" : col = dt.Columns.Add(strName, GetType(Date))
            Case Else : Throw New Exception(strName & ": unknown type " & strType)
        End Select
        Return col
    End Function

    Private Function ToValue(ByVal strCell As String, ByVal tp As Type) As Object
        If strCell = "" Then Return DBNull.Value
        strCell = Regex.Replace(strCell, "@[A-Za-z0-9_.]+", Function(m As Match) NamedGuid(m.Value.Substring(1)).ToString())
        If tp Is GetType(Guid) Then Return New Guid(strCell)
        If tp Is GetType(Date) Then Return Date.ParseExact(strCell, "yyyy-MM-dd", CultureInfo.InvariantCulture)
        Return Convert.ChangeType(strCell, tp, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The same name always gives the same GUID (its MD5 hash), so builds are repeatable.</summary>
    Private Function NamedGuid(ByVal strName As String) As Guid
        Using md5 As MD5 = MD5.Create()
            Return New Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(strName)))
        End Using
    End Function

End Module
