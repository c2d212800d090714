Option Explicit On
Option Strict On
Imports System.IO

Module basDBInOut
    ''' <summary>
    ''' Rebuilds one table in an encrypted database file and returns 0 on success, 1 when a step
    ''' reports failure and -1 when an exception is caught. The flow is: prepare a working copy in
    ''' the temp folder, drop the old table, create it again from dtDBInfo and strCmd, then encrypt
    ''' the working copy back over strEnCryptFileName. With blnIsNewDataBase set, an empty database
    ''' is created instead of decrypting an existing file.
    ''' </summary>
    Public Function SteTableDefault(ByVal strEnCryptFileName As String, _
                                    ByVal dtDBInfo As DataTable, ByVal strCmd As String, _
                                    ByVal strTbName As String, _
                                    Optional ByVal blnIsNewDataBase As Boolean = False) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            ' The working copy's name depends only on the encrypted file's base name. For example,
            ' D:\Prj\abc.dat becomes ~abc in Path.GetTempPath(). Most methods below build this
            ' same path, so two files with the same base name in different folders map to one
            ' working copy.
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            ' Pointing DBName at the working copy makes every later clsAccessDB call act on the
            ' decrypted file rather than on the encrypted original.
            objAccessDB.DBName = strUnCryptFileName
            '2004/06/30  如果块储存文件存在(非新项目) 则调用解密函数解密
            If blnIsNewDataBase Then
                ' For a new project there is nothing to decrypt, so an empty database is created
                ' directly at the working-copy path and later encrypted to strEnCryptFileName.
                If objAccessDB.CreateDatabase <> 0 Then
                    Return 1
                End If
            Else
                ' An existing project is decrypted into the working copy. A non-zero result
                ' returns 1 before any table work starts, so the original file is left as it was.
                If objFileCrypto.DecryptFile(strEnCryptFileName, strUnCryptFileName) <> 0 Then
                    Return 1
                End If
            End If
            '删除表
            If strTbName <> "" Then
                ' The result of DropTable is not examined, so a table that does not exist yet does
                ' not stop the rebuild. An empty strTbName skips the drop entirely.
                Call objAccessDB.DropTable(strTbName)
            End If
            '创建表 
            If objAccessDB.CreateTableEx(dtDBInfo, strCmd) <> 0 Then
                ' Because this failure happens before EncryptFile, the encrypted original still
                ' holds the old table. Only the working copy is removed.
                If File.Exists(strUnCryptFileName) Then
                    File.Delete(strUnCryptFileName)
                End If
                Return 1
            End If

            '把数据库文件加密 
            If (objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptFileName)) <> 0 Then
                objFileCrypto = Nothing
                SteTableDefault = 1
                Exit Function
            End If
            '清除加密、解密完已经生成的文件 
            objFileCrypto = Nothing
            ' The working copy is deleted only after encryption reports 0, because at that point
            ' the encrypted file holds the changes.
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            ' Unlike most methods in this module, this handler also deletes the decrypted working
            ' copy before returning -1.
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Creates or opens a project database, writes the tables and rows described by dsDBInfo, and
    ''' encrypts the result to strEnCryptFileName. It returns 0, 1 or -1 with the same meaning as
    ''' SteTableDefault.
    ''' </summary>
    Public Function NewDB(ByVal strEnCryptFileName As String, _
                            ByVal dsDBInfo As DataSet, _
                            Optional ByVal blnIsNewDataBase As Boolean = False) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            '2004/06/30  如果块储存文件存在(非新项目) 则调用解密函数解密
            If blnIsNewDataBase Then
                ' The folder of the target encrypted file is created first so that the final
                ' EncryptFile call has a place to write. Directory.CreateDirectory does nothing
                ' when the folder already exists.
                Directory.CreateDirectory(Path.GetDirectoryName(strEnCryptFileName))
                If objAccessDB.CreateDatabase <> 0 Then
                    Return 1
                End If
            Else
                If objFileCrypto.DecryptFile(strEnCryptFileName, strUnCryptFileName) <> 0 Then
                    Return 1
                End If
            End If

            ' The result of CreateTable does not decide the outcome. Only the SetData result below
            ' can turn this call into a failure.
            If (objAccessDB.CreateTable(dsDBInfo)) <> 0 Then

            End If

            ' SetData writes the rows of every table in dsDBInfo into the working copy. On failure
            ' the working copy is removed and the encrypted file is left untouched.
            If (objAccessDB.SetData(dsDBInfo)) <> 0 Then
                If File.Exists(strUnCryptFileName) Then
                    File.Delete(strUnCryptFileName)
                End If
                Return 1
            End If

            '把数据库文件加密 
            If (objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptFileName)) <> 0 Then
                objFileCrypto = Nothing
                NewDB = 1
                Exit Function
            End If
            '清除加密、解密完已经生成的文件 
            objFileCrypto = Nothing
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Adds a single table and its rows to an existing encrypted project. The file must already
    ''' exist, because there is no create-database branch here.
    ''' </summary>
    Public Function NewTable(ByVal strEnCryptFileName As String, _
                         ByVal dtTableNew As DataTable) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If

            ' Rows are written only when CreateTable returned 0. A failure of either call returns
            ' 1 before re-encryption, so the encrypted file keeps its previous contents.
            If (objAccessDB.CreateTable(dtTableNew)) = 0 Then
                If (objAccessDB.SetData(dtTableNew)) <> 0 Then
                    Return 1
                End If
            Else
                Return 1
            End If
            '把数据库文件加密 
            If (objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptFileName)) <> 0 Then
                objFileCrypto = Nothing
                NewTable = 1
                Exit Function
            End If
            '清除加密、解密完已经生成的文件 
            objFileCrypto = Nothing
            objAccessDB = Nothing
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads each table named in arrDB_TableNames from the encrypted file into tmpDataSet, one
    ''' SELECT * per table. The decrypted copy is deleted afterwards and nothing is encrypted back,
    ''' because reading does not change the database.
    ''' </summary>
    Public Function GetTableData(ByVal strEnCryptedFileName As String, ByRef tmpDataSet As DataSet, _
                                    ByVal arrDB_TableNames As ArrayList) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strDB_TableName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            Dim strUnCryptFileName As String = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName

            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            ' The crypto object is no longer needed after decryption, because a read-only call
            ' never re-encrypts.
            objFileCrypto = Nothing
            For Each strDB_TableName In arrDB_TableNames
                ' Tables.Add(name) throws DuplicateNameException if tmpDataSet already holds a
                ' table with that name, and the Catch turns that into -1. Callers must therefore
                ' pass a DataSet without these tables; GetTablesData checks IndexOf first for this
                ' reason. Tables filled before a failing one stay in the DataSet.
                If objAccessDB.GetData("SELECT * FROM [" + strDB_TableName + "]", _
                                        tmpDataSet.Tables.Add(strDB_TableName), True) <> 0 Then
                    If File.Exists(strUnCryptFileName) Then
                        File.Delete(strUnCryptFileName)
                    End If
                    Return 1
                End If
            Next
            ' Only the temporary plaintext copy is removed. The encrypted source is never written
            ' by this method.
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads one table into a new DataTable added to tmpDataSet under strTblName. On failure that
    ''' table is removed again, so the DataSet keeps only what it had before the call.
    ''' </summary>
    Public Function GetOneTableData(ByVal strEnCryptedFileName As String, _
                            ByRef tmpDataSet As DataSet, ByVal strTblName As String) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            objFileCrypto = Nothing
            If objAccessDB.GetData("SELECT * FROM [" + strTblName + "]", _
                                    tmpDataSet.Tables.Add(strTblName), True) <> 0 Then
                ' Removing by name undoes the Tables.Add above. A later retry with the same name
                ' therefore does not hit DuplicateNameException.
                tmpDataSet.Tables.Remove(strTblName)
                If File.Exists(strUnCryptFileName) Then
                    File.Delete(strUnCryptFileName)
                End If
                Return 1
            End If
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' This overload fills a caller-supplied DataTable instead of adding one to a DataSet. That
    ''' lets the caller read a table that is not, or cannot yet be, part of a DataSet.
    ''' </summary>
    Public Function GetOneTableData(ByVal strEnCryptedFileName As String, _
                            ByRef tmpDataTbl As DataTable, ByVal strTblName As String) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If

            objFileCrypto = Nothing
            ' The table is renamed before the fill. After a failed read it therefore still carries
            ' strTblName.
            tmpDataTbl.TableName = strTblName
            If objAccessDB.GetData("SELECT * FROM [" + strTblName + "]", tmpDataTbl, True) <> 0 Then
                If File.Exists(strUnCryptFileName) Then
                    File.Delete(strUnCryptFileName)
                End If
                Return 1
            End If
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same table-by-table read as GetTableData, but the given path is opened as the database
    ''' itself, with no decryption and no temp copy.
    ''' </summary>
    Public Function GetTableDataNotZip(ByVal strEnCryptedFileName As String, ByRef tmpDataSet As DataSet, _
                                    ByVal arrDB_TableNames As ArrayList) As Integer
        Dim objAccessDB As clsAccessDB = New clsAccessDB
        objAccessDB.DBName = strEnCryptedFileName
        Dim strDB_TableName As String
        For Each strDB_TableName In arrDB_TableNames
            If objAccessDB.GetData("SELECT * FROM [" + strDB_TableName + "]", _
                                    tmpDataSet.Tables.Add(strDB_TableName), True) <> 0 Then
                ' Only the table whose read failed is removed. Tables filled earlier in the loop
                ' remain in tmpDataSet.
                tmpDataSet.Tables.Remove(strDB_TableName)
                objAccessDB = Nothing
                Return 1
            End If
        Next
        objAccessDB = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Reads one table directly from the given database path into a new DataTable in tmpDataSet. No
    ''' decryption or temporary copy is involved.
    ''' </summary>
    Public Function GetOneTableDataNotZip(ByVal strEnCryptedFileName As String, _
                            ByRef tmpDataSet As DataSet, ByVal strTblName As String) As Integer
        Dim objAccessDB As clsAccessDB = New clsAccessDB
        objAccessDB.DBName = strEnCryptedFileName
        ' On failure this overload returns 1 without removing the table it just added. A second
        ' call with the same name would then throw DuplicateNameException, which is not caught
        ' here.
        If objAccessDB.GetData("SELECT * FROM [" + strTblName + "]", _
                                tmpDataSet.Tables.Add(strTblName), True) <> 0 Then
            objAccessDB = Nothing
            Return 1
        End If
        objAccessDB = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Fills a caller-supplied DataTable straight from the given database path, with no decryption
    ''' step.
    ''' </summary>
    Public Function GetOneTableDataNotZip(ByVal strEnCryptedFileName As String, _
                            ByRef tmpDataTable As DataTable, ByVal strTblName As String) As Integer
        Dim objAccessDB As clsAccessDB = New clsAccessDB
        objAccessDB.DBName = strEnCryptedFileName
        If objAccessDB.GetData("SELECT * FROM [" + strTblName + "]", tmpDataTable, True) <> 0 Then
            objAccessDB = Nothing
            Return 1
        Else
            ' Here the name is assigned only after a successful read, whereas the encrypted-file
            ' overload assigns it before reading.
            tmpDataTable.TableName = strTblName
            objAccessDB = Nothing
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Writes DataSet contents back into an encrypted project by decrypting, calling SetData and
    ''' encrypting again. strTableNames limits the write to the listed tables, and Nothing means
    ''' every table in tmpDataSet.
    ''' </summary>
    Public Function SavePrj(ByVal strEnCryptFileName As String, ByRef tmpDataSet As DataSet, Optional ByVal strTableNames As String() = Nothing) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Dim strTableName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If
            '把数据写入要保存数据库中
            If strTableNames Is Nothing Then
                ' With no name list, the whole DataSet goes to SetData in one call.
                If (objAccessDB.SetData(tmpDataSet)) <> 0 Then
                    If System.IO.File.Exists(strUnCryptFileName) Then
                        System.IO.File.Delete(strUnCryptFileName)
                    End If
                    Return 1
                End If
            Else
                ' Tables are written in the order of strTableNames, and the first failure stops
                ' the loop. A name missing from tmpDataSet yields Nothing from the Tables indexer,
                ' and that Nothing is passed to SetData.
                For Each strTableName In strTableNames
                    If (objAccessDB.SetData(tmpDataSet.Tables(strTableName))) <> 0 Then
                        If System.IO.File.Exists(strUnCryptFileName) Then
                            System.IO.File.Delete(strUnCryptFileName)
                        End If
                        Return 1
                    End If
                Next
            End If

            If (objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptFileName)) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            '清除加密、解密完已经生成的文件 
            objFileCrypto = Nothing
            If System.IO.File.Exists(strUnCryptFileName) Then
                System.IO.File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes a single DataTable into an encrypted project using the same decrypt, SetData, encrypt
    ''' sequence as the DataSet overload.
    ''' </summary>
    Public Function SavePrj(ByVal strEnCryptFileName As String, ByVal tmpDataTable As DataTable) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            ' A Nothing table returns 1 before the working copy is derived or decrypted, so no
            ' temporary file is created.
            If tmpDataTable Is Nothing Then
                Return 1
            End If
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)

            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If
            '把数据写入要保存数据库中
            If (objAccessDB.SetData(tmpDataTable)) <> 0 Then
                If System.IO.File.Exists(strUnCryptFileName) Then
                    System.IO.File.Delete(strUnCryptFileName)
                End If
                Return 1
            End If

            If (objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptFileName)) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            '清除加密、解密完已经生成的文件 
            objFileCrypto = Nothing
            If System.IO.File.Exists(strUnCryptFileName) Then
                System.IO.File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function


    ''' <summary>
    ''' Drops each named table from an encrypted project and re-encrypts the file. It returns 0 as
    ''' long as decryption and encryption succeed, whatever happened to the individual drops.
    ''' </summary>
    Public Function DropTablesInPrj(ByVal strEnCryptedFileName As String, _
                                    ByVal strTableNames As String()) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Dim strTableName As String

        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If

            ' Every name is attempted. A drop that reports non-zero, for example for a table that
            ' does not exist, only moves on to the next name.
            For Each strTableName In strTableNames
                If objAccessDB.DropTable(strTableName) <> 0 Then
                    Continue For
                End If
            Next
            If (objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptedFileName)) <> 0 Then
                objFileCrypto = Nothing
                DropTablesInPrj = 1
                Exit Function
            End If
            '清除加密、解密完已经生成的文件 
            objFileCrypto = Nothing
            If System.IO.File.Exists(strUnCryptFileName) Then
                System.IO.File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs a list of SQL commands against an encrypted project and re-encrypts it. strSQLCmd(i) is
    ''' paired with strTBname(i) for each call.
    ''' </summary>
    Public Function AddGZDGDataColumn(ByVal strEnCryptedFileName As String, ByVal strTBname() As String, _
                                            ByVal strSQLCmd() As String) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Dim ISQLComd As Integer
        Dim i As Integer
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If
            ' The loop count comes from strSQLCmd alone. strTBname needs at least as many entries,
            ' otherwise the index raises an exception that the Catch turns into -1 before
            ' encryption, leaving the encrypted file unchanged.
            For i = 0 To strSQLCmd.Length - 1
                ' Each result overwrites the previous one and is never tested, so one failing
                ' command does not stop the rest or change the return value.
                ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd(i), strTBname(i))
            Next
            If (objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptedFileName)) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            objFileCrypto = Nothing
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Brings an encrypted project's schema forward by adding columns to FieldInf, INF_ProjectInf
    ''' and INF_AssetFirmInf. Where an ALTER succeeds, the new columns are seeded with starting
    ''' values, and then the file is re-encrypted.
    ''' </summary>
    Public Function AddWidthColumn(ByVal strEnCryptedFileName As String) As Integer
        Dim objAccessDB As clsAccessDB
        Try
            objAccessDB = New clsAccessDB
            Dim ISQLComd As Integer
            Dim objFileCrypto As clsFileCrypto = New clsFileCrypto("DES")
            Dim strSQLCmd As String
            Dim strUnCryptFileName As String = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If
            '给FieldInf  表添加[FDDisplayWidthDefault],[FDDisplayWidthPrint]
            strSQLCmd = "ALTER TABLE [FieldInf] ADD COLUMN [FDDisplayWidthDefault] SMALLINT,[FDDisplayWidthPrint] SMALLINT "
            ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "FieldInf")
            If ISQLComd < 0 Then

            Else
                ' The copy from FDDisplayWidth runs only when the ALTER did not return a negative
                ' value. Existing values in the two new columns are therefore filled only right
                ' after they were added.
                strSQLCmd = "UPDATE [FieldInf] SET [FDDisplayWidthDefault] = [FDDisplayWidth],[FDDisplayWidthPrint] = [FDDisplayWidth] "
                ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "FieldInf")
            End If
            '给FieldInf  表添加[FDRowAdd]
            strSQLCmd = "ALTER TABLE [FieldInf] ADD COLUMN [FDRowAdd] SMALLINT "
            ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "FieldInf")
            If ISQLComd < 0 Then

            Else
                ' New FDRowAdd values start at 0 for every row, again only after a non-negative
                ' ALTER result.
                strSQLCmd = "UPDATE [FieldInf] SET [FDRowAdd]=0 "
                ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "FieldInf")
            End If
            '给INF_ProjectInf表添加[PICoin],[PIWCoin]
            strSQLCmd = "ALTER TABLE [INF_ProjectInf] ADD COLUMN [PICoin] TEXT(32),[PIWCoin] TEXT(32)"
            ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "INF_ProjectInf")
            If ISQLComd < 0 Then

            Else
                ' Every existing INF_ProjectInf row gets these two currency-unit labels. There is
                ' no WHERE clause, so the whole table is updated.
                strSQLCmd = "UPDATE [INF_ProjectInf] SET [PICoin] = '人民币元',[PIWCoin] = '人民币万元' "
                ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "INF_ProjectInf")
            End If

            ' Adds nineteen TEXT(255) columns in one statement and seeds none of them. Its result
            ' has no effect on the return value.
            strSQLCmd = "ALTER TABLE [INF_AssetFirmInf] ADD COLUMN [AFZczb] TEXT(255), [WTName] TEXT(255), [WTAddress] TEXT(255), [WTArtificialPerson] TEXT(255), [WTPhone] TEXT(255), [WTFunctionary] TEXT(255), [WTFirmKind] TEXT(255), [WTGuildKind] TEXT(255), [WTUpLevel] TEXT(255), [WTContractPerson] TEXT(255), [WTWorkScope] TEXT(255), [WTGuildBrief] TEXT(255), [WTStatusBrief] TEXT(255), [WTSpecial] TEXT(255), [WTMainProblem] TEXT(255), [WTEvaluatePurpose] TEXT(255), [WTEvaluateScope] TEXT(255), [WTRemark] TEXT(255), [WTZczb] TEXT(255)"
            ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "INF_AssetFirmInf")
            If ISQLComd < 0 Then

            End If
            ' Encryption runs whatever the individual ALTER and UPDATE results were, so only
            ' decryption, encryption or an exception can make this method fail.
            If objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptedFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            objFileCrypto = Nothing
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes strNewVsion into TEVersion in the encrypted project's TemplateInf table and
    ''' re-encrypts the file. The UPDATE has no WHERE clause, so every row of TemplateInf receives
    ''' the new value.
    ''' </summary>
    Public Function UPNewVsion(ByVal strEnCryptedFileName As String, ByVal strNewVsion As String) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Dim strSQLCmd As String
        Dim ISQLComd As Integer
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If

            ' Single quotes are doubled so that the value stays inside the SQL literal. For
            ' example, 2'b becomes '2''b' in the command text.
            strSQLCmd = "UPDATE [TemplateInf] SET [TEVersion] = '" + Replace(strNewVsion, "'", "''") + "' "
            ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "TemplateInf")

            If ISQLComd < 0 Then

            End If

            If objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptedFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            objFileCrypto = Nothing
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Adds the FDSortMode, FDFilterMode and FDFilterTerm columns to FieldInf in an encrypted
    ''' project, then re-encrypts it whatever the ALTER returned.
    ''' </summary>
    Public Function AddColumn(ByVal strEnCryptedFileName As String) As Integer
        Dim objAccessDB As clsAccessDB
        Try
            objAccessDB = New clsAccessDB
            Dim ISQLComd As Integer
            Dim objFileCrypto As clsFileCrypto = New clsFileCrypto("DES")
            Dim strSQLCmd As String
            Dim strUnCryptFileName As String = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If

            strSQLCmd = "ALTER TABLE [FieldInf] ADD COLUMN [FDSortMode] SMALLINT,[FDFilterMode] SMALLINT,[FDFilterTerm] TEXT(255)"
            ISQLComd = objAccessDB.ExecSQLCmd(strSQLCmd, "FieldInf")

            If ISQLComd < 0 Then

            End If
            If objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptedFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            objFileCrypto = Nothing
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Executes each string in arrSQLCommandStrings against the decrypted copy, then encrypts it
    ''' back. Individual command results do not affect the loop or the return value.
    ''' </summary>
    Public Function DoExecSQLCommand(ByVal strEnCryptedFileName As String, _
                            ByVal arrSQLCommandStrings As ArrayList) As Integer
        Dim objAccessDB As clsAccessDB
        Dim ISQLComd As Integer
        Dim objFileCrypto As clsFileCrypto
        Dim strSQLCommandString As String
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                Return 1
            End If

            For Each strSQLCommandString In arrSQLCommandStrings
                ' An empty table name is passed because these free-form commands are not tied to
                ' one table.
                ISQLComd = objAccessDB.ExecSQLCmd(strSQLCommandString, "")
                If ISQLComd > -1 Then

                Else

                End If
            Next

            If objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptedFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            objFileCrypto = Nothing
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Decrypts the project to its temp working copy and returns that path, so a caller can work on
    ''' the database directly. On a decrypt failure, any partial copy is deleted and an empty string
    ''' is returned. If an exception occurs, the function returns its default value, Nothing.
    ''' </summary>
    Public Function GetDecryptoFileName(ByVal strEnCryptedFileName As String) As String
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            Dim strUnCryptFileName As String = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            Dim i As Integer = objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName)
            If (i <> 0) Then
                If File.Exists(strUnCryptFileName) Then
                    File.Delete(strUnCryptFileName)
                End If
                strUnCryptFileName = ""
            End If
            GetDecryptoFileName = strUnCryptFileName
        Catch ex As Exception

        Finally
            ' Only the object references are dropped here. The working copy is deliberately left
            ' on disk for the caller, and SetFileEncrypto later encrypts and removes it.
            objFileCrypto = Nothing
            objAccessDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Counterpart of GetDecryptoFileName. It derives the same temp path from strEnCryptedFileName,
    ''' encrypts that working copy back over the encrypted file and deletes the copy.
    ''' </summary>
    Public Function SetFileEncrypto(ByVal strEnCryptedFileName As String) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            Dim i As Integer
            strUnCryptFileName = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            ' No decryption happens first. The call relies on an earlier GetDecryptoFileName for
            ' the same encrypted path having produced the working copy, and the caller's edits to
            ' that copy are what get encrypted.
            i = objFileCrypto.EncryptFile(strUnCryptFileName, strEnCryptedFileName)
            If (i <> 0) Then
                Return 1
            End If
            ' The working copy is deleted only after encryption returned 0. After a failure it is
            ' kept, so the caller's edits are not lost.
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            objFileCrypto = Nothing
            objAccessDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same write logic as SavePrj, but SetData targets the given path directly, with no decrypt or
    ''' encrypt step.
    ''' </summary>
    Public Function SavePrjNotZip(ByVal strEnCryptFileName As String, ByRef tmpDataSet As DataSet, _
                                    Optional ByVal strTableNames As String() = Nothing) As Integer
        Dim objAccessDB As clsAccessDB
        Dim strTableName As String
        Try
            objAccessDB = New clsAccessDB
            objAccessDB.DBName = strEnCryptFileName
            '把数据写入要保存数据库中
            If strTableNames Is Nothing Then
                If (objAccessDB.SetData(tmpDataSet)) <> 0 Then
                    Return 1
                End If
            Else
                For Each strTableName In strTableNames
                    If (objAccessDB.SetData(tmpDataSet.Tables(strTableName))) <> 0 Then
                        Return 1
                    End If
                Next
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes one DataTable straight into the database at the given path. No temporary copy is
    ''' involved.
    ''' </summary>
    Public Function SavePrjNotZip(ByVal strEnCryptFileName As String, ByVal tmpDataTable As DataTable) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objAccessDB.DBName = strEnCryptFileName
            '把数据写入要保存数据库中
            If (objAccessDB.SetData(tmpDataTable)) <> 0 Then
                Return 1
            End If

            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Creates the database at the given path when blnIsNewDataBase is set, then creates and fills
    ''' the tables from dsDBInfo. Nothing is encrypted.
    ''' </summary>
    Public Function NewDBNotZip(ByVal strEnCryptFileName As String, _
                           ByVal dsDBInfo As DataSet, _
                           Optional ByVal blnIsNewDataBase As Boolean = False) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objAccessDB.DBName = strEnCryptFileName
            ' Without the flag, the database at strEnCryptFileName must already exist, since no
            ' create step runs.
            If blnIsNewDataBase Then
                If objAccessDB.CreateDatabase <> 0 Then
                    Return 1
                End If
            End If
            ' As in NewDB, the CreateTable result is not used. Only a SetData failure returns 1.
            If (objAccessDB.CreateTable(dsDBInfo)) <> 0 Then

            End If
            If (objAccessDB.SetData(dsDBInfo)) <> 0 Then
                Return 1
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads the listed tables through a decrypted temp copy in exactly the same way as
    ''' GetTableData, including the DuplicateNameException rule for tables already in tmpDataSet.
    ''' </summary>
    Public Function GetTableDataZip(ByVal strEnCryptedFileName As String, ByRef tmpDataSet As DataSet, _
                                    ByVal arrDB_TableNames As ArrayList) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strDB_TableName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            Dim strUnCryptFileName As String = "~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            objFileCrypto = Nothing
            For Each strDB_TableName In arrDB_TableNames
                If objAccessDB.GetData("SELECT * FROM [" + strDB_TableName + "]", _
                                        tmpDataSet.Tables.Add(strDB_TableName), True) <> 0 Then
                    If File.Exists(strUnCryptFileName) Then
                        File.Delete(strUnCryptFileName)
                    End If
                    Return 1
                End If
            Next
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads several tables from the database at the given path through one GetData call that takes
    ''' the whole DataSet and the name list. An optional strCon is passed through unchanged.
    ''' Failures and exceptions are also written to the debug log.
    ''' </summary>
    Public Function GetTablesData(ByVal strEnCryptedFileName As String, ByRef tmpDataSet As DataSet, _
                                    ByVal arrDB_TableNames As ArrayList, Optional ByVal strCon As String = Nothing) As Integer
        Dim objAccessDB As clsAccessDB
        Dim strSQLCmds() As String
        Try
            objAccessDB = New clsAccessDB
            Dim strDB_TableName As String
            objAccessDB.DBName = strEnCryptedFileName
            For Each strDB_TableName In arrDB_TableNames
                ' A table is added only when IndexOf returns -1. Tables that already exist are
                ' reused, so calling this twice with the same DataSet does not raise
                ' DuplicateNameException the way Tables.Add does elsewhere.
                If tmpDataSet.Tables.IndexOf(strDB_TableName) < 0 Then
                    tmpDataSet.Tables.Add(strDB_TableName)
                End If
            Next

            ' A non-zero result is logged together with objAccessDB.ErrorMessage before returning
            ' 1, so the log carries the data-layer reason.
            If objAccessDB.GetData(strSQLCmds, tmpDataSet, arrDB_TableNames, strCon, True) <> 0 Then
                WriteDebugInformation("函数GetTableData 从数据库读取数据失败！错误信息：" + objAccessDB.ErrorMessage, enumDebugInfo.DebugError)
                Return 1
            End If
            Return 0
        Catch ex As Exception
            WriteDebugInformation("函数GetTableData 错误信息：" + ex.Message, enumDebugInfo.DebugError)
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads the listed tables from an encrypted file in the same way as GetTableData, but through
    ''' a differently named temp copy.
    ''' </summary>
    Public Function GetPgTableData(ByVal strEnCryptedFileName As String, _
                    ByRef tmpDataSet As DataSet, _
                    ByVal arrDB_TableNames As ArrayList) As Integer
        Dim objAccessDB As clsAccessDB
        Dim objFileCrypto As clsFileCrypto
        Dim strDB_TableName As String
        Dim strUnCryptFileName As String
        Try
            objAccessDB = New clsAccessDB
            objFileCrypto = New clsFileCrypto("DES")
            ' The "~~" prefix gives this method its own working copy, separate from the "~" copy
            ' the other methods derive from the same encrypted file. For example, abc.dat becomes
            ' ~~abc instead of ~abc, so this read cannot overwrite or delete a working copy that
            ' GetDecryptoFileName handed to a caller.
            strUnCryptFileName = "~~" + Path.GetFileNameWithoutExtension(strEnCryptedFileName)
            strUnCryptFileName = Path.Combine(Path.GetTempPath, strUnCryptFileName)
            objAccessDB.DBName = strUnCryptFileName
            If objFileCrypto.DecryptFile(strEnCryptedFileName, strUnCryptFileName) <> 0 Then
                objFileCrypto = Nothing
                Return 1
            End If
            objFileCrypto = Nothing
            For Each strDB_TableName In arrDB_TableNames
                If objAccessDB.GetData("SELECT * FROM [" + strDB_TableName + "]", _
                                        tmpDataSet.Tables.Add(strDB_TableName), True) <> 0 Then
                    If File.Exists(strUnCryptFileName) Then
                        File.Delete(strUnCryptFileName)
                    End If
                    Return 1
                End If
            Next
            If File.Exists(strUnCryptFileName) Then
                File.Delete(strUnCryptFileName)
            End If
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            If objAccessDB IsNot Nothing Then
                objAccessDB = Nothing
            End If
        End Try

    End Function

End Module
