' Reads and writes template data held in an encrypted file by working on a decrypted copy. Each
' public function derives a working path beside the encrypted file. It then has clsFileCrypto
' decrypt into that path, or has clsAccessDB create it for a new template, and moves data between
' that database and in-memory DataTable or DataSet objects through clsAccessDB. When writing, it
' re-encrypts over the original file, and it then deletes the working copy. Any helper result
' other than 0 counts as failure, and progress and errors go through Debug to the log set up by
' CreateDebugFile.
Option Strict Off
Option Explicit On 

Imports System.IO
Imports ADOX
Imports C1.Win.C1FlexGrid

Module basCryptoOperateOnDB

    '包括模板数据的所有表的名字
    Public Const OPEN_ALL_TABLE As Integer = 0  '打开文件时打开ALL表，保存文件时保存ALL表
    Public Const OPEN_TABLE_TE As Integer = 1   '打开文件时打开TE表，保存文件时保存TE表
    '其它corresponding动作时用新表生成文件
    '仅打开和保存们为"加密表名"，其它情况为"表名"

    Const RET_SUCCESS As Integer = 0
    ''' <summary>
    ''' SaveToDB and OpenDB return only 0 or 2. NewTable, GetOneTableData and SaveTable report
    ''' helper failures as 1 and keep 2 for exceptions caught by their Try blocks.
    ''' </summary>
    Const RET_FAILED_USERWARNING As Integer = 1
    Const RET_FAILED_SYSTEMERROR As Integer = 2

    ''' <summary>
    ''' 保存之前打开的加密文件（覆盖式）已有名字，数据表或者内存中名字必须一致
    ''' </summary>
    ''' <param name="strEnCryptFileName">加密的文件路径</param>
    ''' <param name="tmpDataSet">内存中的要保存到加密文件中的表</param>
    ''' <param name="blnIsNewDB">是否为新数据库</param>
    ''' <returns>成功返回0,失败返回（1--用户期待与现实情况不对应; 2--系统错误）</returns>
    ''' <remarks></remarks>
    Public Function SaveToDB(ByVal strEnCryptFileName As String, ByRef tmpDataSet As DataSet, ByVal blnIsNewDB As Boolean) As Integer

        ' SaveToDB has no Try block, so an exception from the helper classes or File calls reaches
        ' the caller instead of becoming a return code.
        Dim sDBName, sDBNameEncrypted As String   '可写数据文件

        Dim clsDB As clsAccessDB    '数据库操作对象
        Dim clsFileCrypto As clsFileCrypto  '文件加密操作对象

        clsDB = New clsAccessDB()
        clsFileCrypto = New clsFileCrypto()

        '生成临时文件路径
        sDBNameEncrypted = strEnCryptFileName.Insert(strEnCryptFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1, "~")

        '生成可写文件名 
        sDBName = Mid(sDBNameEncrypted, 1, Len(sDBNameEncrypted) - 4)
        ' The working path is built by inserting "~" after the last "\" or "/" and dropping the
        ' last four characters, which fits a four-character extension such as ".tpl". For example,
        ' "D:\x\a.tpl" becomes "D:\x\~a.tpl" and then "D:\x\~a". With no separator, LastIndexOfAny
        ' gives -1 and the "~" goes at the front.
        clsDB.DBName = sDBName

        ' For a new template, the database and its empty table layout are built from the DataSet,
        ' and OrElse skips CreateTable when CreateDatabase fails. For an existing template, the
        ' file is decrypted into the working path instead.
        If blnIsNewDB Then
            '创建新模板文件

            '取数据库操作对象
            '创建内存到数据库的新的空表结构
            If clsDB.CreateDatabase() <> RET_SUCCESS OrElse clsDB.CreateTable(tmpDataSet) <> RET_SUCCESS Then    '  创建可写数据库 文件
                If File.Exists(clsDB.DBName) Then File.Delete(clsDB.DBName)
                Return RET_FAILED_SYSTEMERROR
            End If

        Else
            '打开已有模板文件
            '解密文件
            If clsFileCrypto.DecryptFile(strEnCryptFileName, sDBName) <> RET_SUCCESS Then
                Return RET_FAILED_SYSTEMERROR
            End If
        End If

        '写数据
        If clsDB.SetData(tmpDataSet, False) <> RET_SUCCESS Then
            ' On a write failure the working copy is removed before returning, so no decrypted
            ' database is left beside the encrypted file.
            If File.Exists(clsDB.DBName) Then File.Delete(clsDB.DBName)
            Return RET_FAILED_SYSTEMERROR
        End If

        '加密文件
        If clsFileCrypto.EncryptFile(clsDB.DBName, strEnCryptFileName) <> RET_SUCCESS Then
            If File.Exists(clsDB.DBName) Then File.Delete(clsDB.DBName)
            Return RET_FAILED_SYSTEMERROR
        Else
            ' The working copy is deleted whether or not the encrypted file was written.
            File.Delete(clsDB.DBName)
        End If

        clsDB = Nothing
        SaveToDB = RET_SUCCESS

    End Function

    ''' <summary>
    ''' 打开一个已有模板
    ''' </summary>
    ''' <param name="strEnCryptedFileName">文件全路径</param>
    ''' <param name="tmpDataSet">填充数据的数据集</param>
    ''' <param name="intSelOpenTB">指定打开部分或者全部表,默认为全部</param>
    ''' <returns>成功返回0,失败返回（1--用户期待与现实情况不对应; 2--系统错误）</returns>
    Public Function OpenDB(ByVal strEnCryptedFileName As String, ByRef tmpDataSet As DataSet, Optional ByVal intSelOpenTB As Integer = OPEN_ALL_TABLE) As Integer
        Dim sDBName, sDBNameEncrypted As String   '可写数据文件
        Dim clsDB As clsAccessDB    '数据库操作对象
        Dim clsFileCrypto As clsFileCrypto  '文件加密操作对象

        Dim dtTable As DataTable

        clsDB = New clsAccessDB()
        clsFileCrypto = New clsFileCrypto()

        '  生成可写文件名
        '  取数据库操作对象
        sDBNameEncrypted = strEnCryptedFileName.Insert(strEnCryptedFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1, "~")
        '生成可写文件名  
        sDBName = Mid(sDBNameEncrypted, 1, Len(sDBNameEncrypted) - 4)
        ' The working path is derived exactly as in SaveToDB, so the same encrypted path always
        ' maps to the same decrypted copy.
        clsDB.DBName = sDBName

        '解密文件
        If clsFileCrypto.DecryptFile(strEnCryptedFileName, sDBName) <> RET_SUCCESS Then
            Return RET_FAILED_SYSTEMERROR
        End If

        '打开表
        '一个表的模式
        If intSelOpenTB = OPEN_TABLE_TE Then
            ' Tables.Item returns Nothing when the DataSet has no TemplateInf table, so in this
            ' mode the caller must pass a DataSet that already holds it.
            dtTable = tmpDataSet.Tables.Item(TABLENM_TE)
            If clsDB.GetData("SELECT * FROM " & TABLENM_TE, dtTable, True) <> RET_SUCCESS Then
                If File.Exists(clsDB.DBName) Then File.Delete(clsDB.DBName)
                Debug.WriteLine("读取数据发生错误！ " & clsDB.ErrorMessage & "过程OpenDB,文件名" & strEnCryptedFileName)
                Debug.Flush()
                Return RET_FAILED_SYSTEMERROR
            End If

        Else

            '多个表的模式
            '  模板信息
            Dim blnReadFailed As Boolean = False
            ' Tables.Add throws if the DataSet already has a table of that name, so this mode
            ' expects a DataSet that holds none of the six tables.
            dtTable = tmpDataSet.Tables.Add(TABLENM_TE)
            ' Each failed read only sets the flag, so all six queries run and a single failure is
            ' reported for the batch. Tables already added stay in tmpDataSet after a failure.
            If clsDB.GetData("SELECT * FROM " & TABLENM_TE, dtTable, True) <> RET_SUCCESS Then blnReadFailed = True
            '  表定义信息
            dtTable = tmpDataSet.Tables.Add(TABLENM_TB)
            If clsDB.GetData("SELECT * FROM " & TABLENM_TB, dtTable, True) <> RET_SUCCESS Then blnReadFailed = True
            '  字段定义信息
            dtTable = tmpDataSet.Tables.Add(TABLENM_FD)
            If clsDB.GetData("SELECT * FROM " & TABLENM_FD, dtTable, True) <> RET_SUCCESS Then blnReadFailed = True
            '  行定义信息
            dtTable = tmpDataSet.Tables.Add(TABLENM_RO)
            If clsDB.GetData("SELECT * FROM " & TABLENM_RO, dtTable, True) <> RET_SUCCESS Then blnReadFailed = True
            '  关联公式信息
            dtTable = tmpDataSet.Tables.Add(TABLENM_RE)
            If clsDB.GetData("SELECT * FROM " & TABLENM_RE, dtTable, True) <> RET_SUCCESS Then blnReadFailed = True
            '  打印列组信息
            dtTable = tmpDataSet.Tables.Add(TABLENM_PGI)
            If clsDB.GetData("SELECT * FROM " & TABLENM_PGI, dtTable, True) <> RET_SUCCESS Then blnReadFailed = True
            If blnReadFailed Then
                If File.Exists(clsDB.DBName) Then File.Delete(clsDB.DBName)
                Debug.WriteLine("读取数据发生错误！ " & clsDB.ErrorMessage & "过程OpenDB,文件名" & strEnCryptedFileName)
                Debug.Flush()
                Return RET_FAILED_SYSTEMERROR
            End If
        End If

        ' After a successful read the decrypted copy is deleted, and the data remains only in
        ' tmpDataSet.
        File.Delete(clsDB.DBName)

        clsDB = Nothing
        Return RET_SUCCESS

    End Function


    '''<summary>
    '''存在“加密方式” 新建空表结构
    '''</summary>
    ''' <returns>成功返回0,失败返回（1--用户期待与现实情况不对应; 2--系统错误）</returns>
    Public Function NewTable(ByVal strEnCryptFileName As String, ByVal dtTableNew As DataTable) As Integer
        Dim sDBName, sDBNameEncrypted As String   '可写数据文件
        Dim clsDB As clsAccessDB    '数据库操作对象
        Dim clsFileCrypto As clsFileCrypto  '文件加密操作对象
        Dim strFuncName As String

        strFuncName = "函数NewTable"

        Try

            clsDB = New clsAccessDB
            clsFileCrypto = New clsFileCrypto

            '生成临时文件路径
            sDBNameEncrypted = strEnCryptFileName.Insert(strEnCryptFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1, "~")

            '生成可写文件名 
            sDBName = Mid(sDBNameEncrypted, 1, Len(sDBNameEncrypted) - 4)
            clsDB.DBName = sDBName

            '解密文件
            If clsFileCrypto.DecryptFile(strEnCryptFileName, sDBName) <> RET_SUCCESS Then
                Debug.WriteLine(strFuncName & " 解密失败！文件名:" & strEnCryptFileName)
                Debug.Flush()
                ' Here a decryption failure returns 1, whereas OpenDB and SaveToDB return 2 for
                ' the same case.
                Return RET_FAILED_USERWARNING
            End If
            Debug.WriteLine(strFuncName & " 解密成功！文件名:" & strEnCryptFileName)
            Debug.Flush()

            'add new table and save new table structure and values
            Debug.WriteLine(strFuncName & " 加入新表并保存数据:文件名:" & strEnCryptFileName)
            Debug.Flush()

            ' The new table is first created in the decrypted database from dtTableNew and then
            ' filled by SetData. The file is re-encrypted over the original only after both steps
            ' succeed.
            If clsDB.CreateTable(dtTableNew) <> RET_SUCCESS Then
                Debug.WriteLine(strFuncName & " 创建表--失败!:文件名:" & strEnCryptFileName & "表名:" & dtTableNew.TableName)
                Debug.WriteLine(strFuncName & " 错误信息：" & clsDB.ErrorMessage)
                Debug.Flush()
                Return RET_FAILED_USERWARNING
            End If


            If clsDB.SetData(dtTableNew) <> RET_SUCCESS Then
                Debug.WriteLine(strFuncName & " 保存表数据--失败!:文件名:" & strEnCryptFileName & "表名:" & dtTableNew.TableName)
                Debug.WriteLine(strFuncName & " 错误信息：" & clsDB.ErrorMessage)
                Debug.Flush()
                Return RET_FAILED_USERWARNING
            End If


            '加密文件
            If clsFileCrypto.EncryptFile(sDBName, strEnCryptFileName) <> RET_SUCCESS Then
                clsFileCrypto = Nothing
                Debug.WriteLine(strFuncName & " 加密失败！文件名:" & strEnCryptFileName)
                Debug.Flush()
                Return RET_FAILED_USERWARNING
            End If
            clsFileCrypto = Nothing
            Debug.WriteLine(strFuncName & " 加密成功！文件名:" & strEnCryptFileName)
            Debug.Flush()

            Debug.WriteLine(strFuncName & " 创建表并写入数据--成功！文件名:" & strEnCryptFileName)
            Debug.Flush()

            clsDB = Nothing
            Return RET_SUCCESS
        Catch ex As Exception
            Debug.WriteLine(strFuncName & "  错误信息： " & ex.Message)
            Debug.Flush()
            Return (RET_FAILED_SYSTEMERROR)
        Finally

            ' Finally runs on every path, including successful returns, so the decrypted copy is
            ' deleted however the function ends. If the exception came before sDBName was set,
            ' File.Exists(Nothing) is False and nothing is deleted.
            If Not clsDB Is Nothing Then
                clsDB = Nothing
            End If

            If File.Exists(sDBName) Then
                File.Delete(sDBName)
            End If
        End Try

    End Function

    '''<summary>
    '''从加密的文件中读取一个表的数据库,以返回DataTable方式
    '''</summary>
    '''<return>成功返回0,失败返回（1--用户期待与现实情况不对应; 2--系统错误）</return>
    Public Function GetOneTableData(ByVal strEnCryptedFileName As String, ByRef tmpDataTbl As DataTable, ByVal strTblName As String) As Integer
        Dim sDBName, sDBNameEncrypted As String   '可写数据文件

        Dim clsDB As clsAccessDB    '数据库操作对象
        Dim clsFileCrypto As clsFileCrypto  '文件加密操作对象
        Dim strFuncName As String

        strFuncName = "函数GetOneTableData_dt"


        Try
            clsDB = New clsAccessDB
            clsFileCrypto = New clsFileCrypto

            '生成临时文件路径
            sDBNameEncrypted = strEnCryptedFileName.Insert(strEnCryptedFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1, "~")

            '生成可写文件名 
            sDBName = Mid(sDBNameEncrypted, 1, Len(sDBNameEncrypted) - 4)
            clsDB.DBName = sDBName

            '解密文件
            If clsFileCrypto.DecryptFile(strEnCryptedFileName, sDBName) <> RET_SUCCESS Then
                clsFileCrypto = Nothing
                Debug.WriteLine(strFuncName & "  解密失败！文件名:" & strEnCryptedFileName)
                Debug.Flush()
                Return RET_FAILED_USERWARNING
            End If
            clsFileCrypto = Nothing
            Debug.WriteLine(strFuncName & "  解密成功！文件名:" & strEnCryptedFileName)
            Debug.Flush()

            '打开表 
            Debug.WriteLine(strFuncName & "从数据库读取数据 文件名:" & strEnCryptedFileName)
            ' Debug.Assert runs only in DEBUG builds. Otherwise a Nothing table fails at the
            ' TableName assignment, and the Catch returns 2.
            Debug.Assert(Not tmpDataTbl Is Nothing, "dataset is nothing")
            Debug.Flush()

            'Read Data
            '在构造DataTable时修改Datatable的名称可操作所有的表
            tmpDataTbl.TableName = strTblName

            ' The name is bracketed with each "]" doubled, so a table called "a]b" is sent as
            ' "[a]]b]".
            If clsDB.GetData("SELECT * FROM [" & Replace(strTblName, "]", "]]") & "]", tmpDataTbl, True) <> RET_SUCCESS Then
                Debug.WriteLine(strFuncName & "从数据库读取数据--失败!:文件名:" & strEnCryptedFileName & "表名:" & strTblName)
                Debug.WriteLine("错误信息：" & clsDB.ErrorMessage)
                Debug.Flush()
                Return RET_FAILED_USERWARNING
            End If

            Debug.WriteLine(strFuncName & "从数据库读取数据--成功!:文件名:" & strEnCryptedFileName)
            Debug.Flush()

            ' Returning inside Try still runs Finally, which removes the decrypted copy.
            Return RET_SUCCESS
        Catch ex As Exception
            Debug.WriteLine(strFuncName & "  错误信息： " & ex.Message)
            Debug.Flush()
            Return (RET_FAILED_SYSTEMERROR)
        Finally
            If Not clsDB Is Nothing Then
                clsDB = Nothing
            End If

            If File.Exists(sDBName) Then
                File.Delete(sDBName)
            End If
        End Try

    End Function

    ''' <summary>
    ''' 保存打开的加密文件，其中的表数据（覆盖式）
    ''' 已有名字，数据表名和内存中表名一定一致，对应起来修改即可。
    ''' </summary>
    ''' <param name="strEnCryptFileName">加密的文件路径</param>
    ''' <param name="tmpDataTable">内存中的要保存到加密文件中的表</param>
    ''' <returns>成功返回0,失败返回（1--用户期待与现实情况不对应; 2--系统错误）</returns>
    ''' <remarks></remarks>
    Public Function SaveTable(ByVal strEnCryptFileName As String, ByVal tmpDataTable As DataTable) As Integer
        Dim strFuncName As String

        Dim sDBName, sDBNameEncrypted As String   '可写数据文件
        Dim clsDB As clsAccessDB    '数据库操作对象
        Dim clsFileCrypto As clsFileCrypto  '文件加密操作对象

        strFuncName = "函数SavePrj_dt"

        Try

            clsDB = New clsAccessDB
            clsFileCrypto = New clsFileCrypto

            '生成临时文件路径
            sDBNameEncrypted = strEnCryptFileName.Insert(strEnCryptFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1, "~")

            '生成可写文件名 
            sDBName = Mid(sDBNameEncrypted, 1, Len(sDBNameEncrypted) - 4)
            ' Unlike NewTable, SaveTable calls no CreateTable, so the target table must already
            ' exist in the decrypted file.
            clsDB.DBName = sDBName

            '解密文件
            If clsFileCrypto.DecryptFile(strEnCryptFileName, sDBName) <> RET_SUCCESS Then
                Debug.WriteLine(strFuncName & " 解密失败！文件名:" & strEnCryptFileName)
                Debug.Flush()
                Return (RET_FAILED_USERWARNING)
            End If
            Debug.WriteLine(strFuncName & " 解密成功！文件名:" & strEnCryptFileName)
            Debug.Flush()

            '写数据到数据库文件中

            Debug.WriteLine(strFuncName & " 写数据到数据库文件:文件名:" & strEnCryptFileName)
            Debug.Flush()

            '--------------------Debug使用
            Debug.WriteLine(Now.TimeOfDay.ToString & "------------- Begin Wirte To Datebase: " & strEnCryptFileName)
            '--------------------------------------

            If clsDB.SetData(tmpDataTable) <> RET_SUCCESS Then
                Debug.WriteLine("          " & strFuncName & " 保存数据--失败!:文件名:" & strEnCryptFileName & "表名:" & tmpDataTable.TableName)
                Debug.WriteLine("          错误信息：" & clsDB.ErrorMessage)
                Debug.Flush()
                Return RET_FAILED_USERWARNING
            End If

            '加密文件
            If clsFileCrypto.EncryptFile(sDBName, strEnCryptFileName) <> RET_SUCCESS Then
                clsFileCrypto = Nothing
                Debug.WriteLine(strFuncName & " 加密失败！文件名:" & strEnCryptFileName)
                Debug.Flush()
                Return RET_FAILED_USERWARNING
            End If
            clsFileCrypto = Nothing
            Debug.WriteLine(strFuncName & " 加密成功！文件名:" & strEnCryptFileName)
            Debug.Flush()

            '加密成功
            Debug.WriteLine(strFuncName & " 保存数据--成功!:文件名:" & strEnCryptFileName)
            Debug.Flush()
            Debug.WriteLine(Now.TimeOfDay.ToString & "------------- End Wirte To Datebase: " & strEnCryptFileName)
            Return RET_SUCCESS
        Catch ex As Exception
            Debug.WriteLine(strFuncName & "  错误信息： " & ex.Message)
            Debug.Flush()

            Return (RET_FAILED_SYSTEMERROR)
        Finally
            If Not clsDB Is Nothing Then
                clsDB = Nothing
            End If

            ' As in the other functions, the decrypted copy is deleted on success, on a reported
            ' failure and after an exception alike.
            If File.Exists(sDBName) Then
                File.Delete(sDBName)
            End If

        End Try

    End Function


End Module
