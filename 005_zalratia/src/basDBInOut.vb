' Moves ADO.NET data between DataSets or DataTables and database files through clsAccessDB, whose
' DBName, CreateDatabase, CreateTable, SetData and GetData members report RET_ codes. Most
' functions derive a working path by inserting "~" before the file name and dropping the last four
' characters. They point clsAccessDB at that path and delete the file in Finally on every exit.
' The NotZip readers and the DataTable overload of SavePrj use the given file name as is. A
' non-success code from a step becomes RET_FAILED, and functions wrapped in Try turn exceptions
' into RET_ERROR; the NotZip readers have no Try, so their exceptions reach the caller.
Option Strict Off
Option Explicit On 
Module basDBInOut
    ''' <summary>
    ''' Writes dsDBInfo into a working file derived from strEnCryptFileName and copies that over
    ''' strEnCryptFileName. Returns RET_FAILED when a step reports failure and RET_ERROR when an
    ''' exception is thrown.
    ''' </summary>
    Function NewDB(ByVal strEnCryptFileName As String, ByVal dsDBInfo As DataSet, Optional ByVal blnIsNewDataBase As Boolean = False) As Integer

        '功能：保存新建数据库
        '参数：strEnCryptFileName=加密数据库文件名
        '      dsDBInfo=新建的数据集
        '返回：Function=整数，RET_SUCCESS=成功，RET_FAILED=失败，RET_ERROR=错误

        Dim objDB As clsAccessDB, strDBName As String

        Try
            objDB = New clsAccessDB

            ' InStrRev is 1-based and Insert is 0-based, so the "~" lands just after the last
            ' path separator. If there is none, it becomes the first character.
            strDBName = strEnCryptFileName.Insert(InStrRev(strEnCryptFileName, IO.Path.DirectorySeparatorChar), "~")
            ' Mid keeps all but the last four characters, dropping a dot and three-letter
            ' extension: "D:\p\data.prj" becomes "D:\p\~data.prj" and then "D:\p\~data".
            strDBName = Mid(strDBName, 1, Len(strDBName) - 4)
            objDB.DBName = strDBName

            ' CreateDatabase runs only when the caller flags a new database; if it fails, the call
            ' ends before any table is written.
            If blnIsNewDataBase Then
                If objDB.CreateDatabase <> RET_SUCCESS Then
                    Return RET_FAILED
                End If
            End If

            ' The CreateTable result does not stop the save; the code from SetData alone decides
            ' between continuing and RET_FAILED.
            If objDB.CreateTable(dsDBInfo) = RET_SUCCESS Then

            End If

            If objDB.SetData(dsDBInfo) <> RET_SUCCESS Then
                Return RET_FAILED
            End If

            ' The overwriting copy happens only after SetData reports success, so
            ' strEnCryptFileName is replaced only on that path, and Finally then deletes the
            ' working file.
            System.IO.File.Copy(strDBName, strEnCryptFileName, True)
            Return RET_SUCCESS

        Catch ex As Exception
            Return RET_ERROR

        Finally
            If Not objDB Is Nothing Then
                objDB = Nothing
            End If

            ' Finally also runs on the early RET_FAILED returns, so the working file is removed on
            ' those paths too; if an exception came before strDBName was set, File.Exists gets
            ' Nothing and returns False.
            If System.IO.File.Exists(strDBName) Then
                System.IO.File.Delete(strDBName)
            End If
        End Try
    End Function

    Function NewTable(ByVal strEnCryptFileName As String, ByVal dtTableNew As DataTable) As Integer

        '功能：保存新建数据库表
        '参数：strEnCryptFileName=加密数据库文件名
        '      dtTableNew=新建的数据表
        '返回：Function=整数，RET_SUCCESS=成功，RET_FAILED=失败，RET_ERROR=错误

        Dim objDB As clsAccessDB, strDBName As String

        Try
            objDB = New clsAccessDB

            ' Same working-path rule as NewDB, here with a literal backslash; SetData is tried
            ' only after CreateTable succeeds.
            strDBName = strEnCryptFileName.Insert(InStrRev(strEnCryptFileName, "\"), "~")
            strDBName = Mid(strDBName, 1, Len(strDBName) - 4)
            objDB.DBName = strDBName

            '如果创建表成功
            If objDB.CreateTable(dtTableNew) <> RET_SUCCESS Then
                Return RET_FAILED
            End If

            '保存表
            If objDB.SetData(dtTableNew) <> RET_SUCCESS Then
                Return RET_FAILED
            End If

            objDB = Nothing
            Return RET_SUCCESS

        Catch ex As Exception
            Return RET_ERROR

        Finally
            If Not objDB Is Nothing Then
                objDB = Nothing
            End If

            If System.IO.File.Exists(strDBName) Then
                System.IO.File.Delete(strDBName)
            End If
        End Try

    End Function

    Function GetTableData(ByVal strEnCryptedFileName As String, ByRef tmpDataSet As DataSet, ByVal arrDB_TableNames As ArrayList) As Integer

        '功能：打开数据库（根据流水码表获取各库表信息）
        '参数：strEnCryptedFileName=加密数据库文件名
        '      tmpDataSet=数据集
        Dim objDB As clsAccessDB
        Dim strDBName As String
        Dim strTableName As String

        Try
            objDB = New clsAccessDB

            strDBName = strEnCryptedFileName.Insert(InStrRev(strEnCryptedFileName, "\"), "~")
            strDBName = Mid(strDBName, 1, Len(strDBName) - 4)
            objDB.DBName = strDBName

            ' Each name gets a fresh DataTable added to tmpDataSet for GetData to fill; a name
            ' already in the set makes Tables.Add throw, which ends as RET_ERROR. On a failed fill
            ' only that table is removed, so tables loaded earlier stay in tmpDataSet.
            For Each strTableName In arrDB_TableNames
                ' Removing "]" keeps a name from closing the bracketed identifier early: "a]b" is
                ' queried as [ab] while the DataTable keeps the name "a]b".
                If objDB.GetData("SELECT * FROM [" & Replace(strTableName, "]", "") & "]", tmpDataSet.Tables.Add(strTableName), True) <> RET_SUCCESS Then
                    tmpDataSet.Tables.Remove(strTableName)
                    Return RET_FAILED
                End If
            Next

            Return RET_SUCCESS

        Catch ex As Exception
            Return RET_ERROR

        Finally
            If Not objDB Is Nothing Then
                objDB = Nothing
            End If

            If System.IO.File.Exists(strDBName) Then
                System.IO.File.Delete(strDBName)
            End If
        End Try
    End Function

    Function GetOneTableData(ByVal strEnCryptedFileName As String, ByRef tmpDataSet As DataSet, ByVal strTblName As String) As Integer

        '功能：打开数据库
        '参数：strEnCryptedFileName=加密数据库文件名
        '      tmpDataSet=数据集
        Dim objDB As clsAccessDB
        Dim strDBName As String

        Try
            objDB = New clsAccessDB

            strDBName = strEnCryptedFileName.Insert(InStrRev(strEnCryptedFileName, "\"), "~")

            strDBName = Mid(strDBName, 1, Len(strDBName) - 4)
            objDB.DBName = strDBName
            ' As in GetTableData, the new table is added before the fill and removed again if
            ' GetData reports failure.
            If objDB.GetData("SELECT * FROM [" & Replace(strTblName, "]", "") & "]", tmpDataSet.Tables.Add(strTblName), True) <> RET_SUCCESS Then

                '操作失败
                tmpDataSet.Tables.Remove(strTblName)
                Return RET_FAILED
            End If

            Return RET_SUCCESS

        Catch ex As Exception
            Return RET_ERROR

        Finally
            If Not objDB Is Nothing Then
                objDB = Nothing
            End If

            If System.IO.File.Exists(strDBName) Then
                System.IO.File.Delete(strDBName)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Fills a caller-supplied DataTable instead of adding one to a DataSet; the table is renamed
    ''' before the fill, so it keeps strTblName even when GetData fails.
    ''' </summary>
    Function GetOneTableData(ByVal strEnCryptedFileName As String, ByRef tmpDataTbl As DataTable, ByVal strTblName As String) As Integer

        '功能：打开数据库
        '参数：strEnCryptedFileName=加密数据库文件名
        '      tmpDataTbl=数据表
        Dim objDB As clsAccessDB
        Dim strDBName As String

        Try
            objDB = New clsAccessDB

            strDBName = strEnCryptedFileName.Insert(InStrRev(strEnCryptedFileName, "\"), "~")

            strDBName = Mid(strDBName, 1, Len(strDBName) - 4)
            objDB.DBName = strDBName

            tmpDataTbl.TableName = strTblName
            If objDB.GetData("SELECT * FROM [" & Replace(strTblName, "]", "") & "]", tmpDataTbl, True) <> RET_SUCCESS Then

                '操作失败
                Return RET_FAILED
            End If

            Return RET_SUCCESS

        Catch ex As Exception
            Return RET_ERROR

        Finally
            If Not objDB Is Nothing Then
                objDB = Nothing
            End If

            If System.IO.File.Exists(strDBName) Then
                System.IO.File.Delete(strDBName)
            End If
        End Try
    End Function

    Function GetTableDataNotZip(ByVal strEnCryptedFileName As String, ByRef tmpDataSet As DataSet, ByVal arrDB_TableNames As ArrayList) As Integer

        '功能：打开数据库（根据流水码表获取各库表信息）
        Dim objDB As clsAccessDB, strTableName As String
        ' No working path, no deletion and no Try: clsAccessDB reads the named file directly, and
        ' any exception from GetData or Tables.Add propagates.
        objDB = New clsAccessDB

        objDB.DBName = strEnCryptedFileName
        For Each strTableName In arrDB_TableNames
            If objDB.GetData("SELECT * FROM [" & Replace(strTableName, "]", "") & "]", tmpDataSet.Tables.Add(strTableName), True) <> RET_SUCCESS Then
                tmpDataSet.Tables.Remove(strTableName)
                objDB = Nothing
                Return RET_FAILED
            End If
        Next
        objDB = Nothing
        Return RET_SUCCESS
    End Function

    Function GetOneTableDataNotZip(ByVal strEnCryptedFileName As String, ByRef tmpDataTable As DataTable, ByVal strTblName As String) As Integer

        '功能：打开数据库
        '参数：strEnCryptedFileName=数据库文件名
        '      tmpDataTable=数据表
        Dim objDB As clsAccessDB
        objDB = New clsAccessDB

        objDB.DBName = strEnCryptedFileName

        If objDB.GetData("SELECT * FROM [" & Replace(strTblName, "]", "") & "]", tmpDataTable, True) <> RET_SUCCESS Then

            '操作失败
            objDB = Nothing
            Return RET_FAILED
        Else
            ' Here the table is renamed only after a successful fill, unlike the DataTable
            ' overload of GetOneTableData.
            tmpDataTable.TableName = strTblName
        End If

        objDB = Nothing
        Return RET_SUCCESS
    End Function

    Function SavePrj(ByVal strEnCryptFileName As String, ByRef tmpDataSet As DataSet, Optional ByVal strTableNames() As String = Nothing) As Integer

        '功能：保存工程信息
        '参数：strEnCryptFileName=工程文件名
        '      tmpDataSet=工程数据集

        Dim objDB As clsAccessDB, strDBName As String
        Dim strName As String

        Try
            objDB = New clsAccessDB

            strDBName = strEnCryptFileName.Insert(InStrRev(strEnCryptFileName, "\"), "~")
            strDBName = Mid(strDBName, 1, Len(strDBName) - 4)
            objDB.DBName = strDBName

            ' Without a name list the whole DataSet goes to SetData in one call; with a list, each
            ' named table is saved in order and the first failure returns RET_FAILED, leaving
            ' later tables unsaved.
            If strTableNames Is Nothing Then
                '保存工程配置信息
                If objDB.SetData(tmpDataSet) <> RET_SUCCESS Then
                    Return RET_FAILED
                End If
            Else
                '循环保存各个表
                For Each strName In strTableNames
                    If objDB.SetData(tmpDataSet.Tables(strName)) <> RET_SUCCESS Then
                        Return RET_FAILED
                    End If
                Next
            End If

            Return RET_SUCCESS

        Catch ex As Exception
            Return RET_ERROR

        Finally
            If Not objDB Is Nothing Then
                objDB = Nothing
            End If

            If System.IO.File.Exists(strDBName) Then
                System.IO.File.Delete(strDBName)
            End If
        End Try
    End Function

    Function SavePrj(ByVal strDBFileName As String, ByVal tmpDataTable As DataTable) As Integer

        '功能：保存工程信息
        '参数：strDBFileName = 不加密库文件名
        '      tmpDataTable =  数据表

        Dim objDB As clsAccessDB, strDBName As String

        Try
            objDB = New clsAccessDB
            ' Writes straight to strDBFileName with no "~" working path, so SetData acts on the
            ' caller's file.
            objDB.DBName = strDBFileName
            If objDB.SetData(tmpDataTable) <> RET_SUCCESS Then
                Return RET_FAILED
            End If

            Return RET_SUCCESS

        Catch ex As Exception
            Return RET_ERROR

        Finally
            If Not objDB Is Nothing Then
                objDB = Nothing
            End If

            If System.IO.File.Exists(strDBName) Then
                System.IO.File.Delete(strDBName)
            End If
        End Try
    End Function

End Module
