Option Explicit On 

Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Encrypts or decrypts a whole file with DES by streaming it in 4096-byte chunks through a
''' write-mode CryptoStream into an output file. Both public methods first load the fixed key and IV
''' into the shared provider. Each returns 0, 1 or 2 and leaves text for ErrorMessage, which every
''' call clears first. With no output path, the result goes to a file named temp in the current
''' directory, is copied over the input, and temp is deleted, so the file is rewritten in place.
''' </summary>
Public Class clsFileCrypto

    'Algorithm   
    ' https://msdn.microsoft.com/ja-jp/library/system.security.cryptography.desservicecryptoprovider(v=vs.80).aspx
    ' https://msdn.microsoft.com/ja-jp/library/system.security.cryptography.des.createencryptor(v=vs.80).aspx
    ' https://msdn.microsoft.com/ja-jp/library/system.security.cryptography.cryptostream(v=vs.80).aspx

#Region "定数定義エリア"
    'パラメータファイルの格納用一時ファイル
    Private Const TEMPFILE As String = "temp"
    '関数正常終了
    Private Const RET_SUCCESS As Integer = 0
    '関数異常終了　ユーザへの警告を要する失敗（パラメータエラーなど）
    Private Const RET_FAILED_USERWARNING As Integer = 1
    '関数異常終了  システムエラーや、処理が実行されなかったとき
    Private Const RET_FAILED_SYSTEMERROR As Integer = 2

    Private Const USR_INF_NEED_A_KEY As String = "DES加密算法需要一个密钥。"
    Private Const SYS_ERR_EXCEPTION As String = "Exception: {0}"
#End Region

#Region "宣言エリア"

    ''' <summary>
    ''' These are fixed 8-byte arrays, the length DES needs for both key and IV, and SetDESKey
    ''' copies them into m_DES before every operation.
    ''' </summary>
    Private m_sDESkey As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
    Private m_sDESiv As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}

    'Declare Data Encription Standard object 
    Private m_DES As New DESCryptoServiceProvider()
    Private strErrorMessages As String = ""
#End Region

#Region "プロパティー宣言"

#End Region

#Region "メソッド追加"


    ''' <summary>
    ''' Runs after the Nothing check, so the CreateEncryptor and CreateDecryptor calls that follow
    ''' use these values.
    ''' </summary>
    Private Sub SetDESKey()
        m_DES.Key = m_sDESkey
        m_DES.IV = m_sDESiv
    End Sub


#End Region

#Region "実装項目の定義"

    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMessages
        End Get
    End Property


    Public Function EncryptFile(ByVal strOriginalFile As String, _
                                Optional ByVal strOperatedFile As String = "") _
                                 As Integer

        strErrorMessages = ""

        ' A Nothing key returns code 1 with a user message before any file is opened.
        If m_sDESkey Is Nothing Then
            strErrorMessages = USR_INF_NEED_A_KEY
            Return RET_FAILED_USERWARNING
        Else
            SetDESKey()
            Dim Writer As CryptoStream
            Dim fsOriginal As FileStream
            Dim fsOperated As FileStream
            Dim Buffer As Byte()
            Dim nRead As Integer
            Dim lPosition As Long
            Dim lContentLength As Long
            Dim strOperation As String


            ' An empty output path selects in-place mode, which copies the result back over the
            ' input later.
            If strOperatedFile = "" Then
                strOperation = Path.Combine(Directory.GetCurrentDirectory, TEMPFILE)
            Else
                strOperation = strOperatedFile
            End If


            '加密対象ファイルオープン
            fsOriginal = New FileStream(strOriginalFile, FileMode.Open, FileAccess.Read)
            '処理ファイルオープン
            fsOperated = New FileStream(strOperation, FileMode.Create, FileAccess.Write)
            fsOperated.SetLength(0)
            '一時バッファ確保
            ReDim Buffer(4096)
            lPosition = 0
            '対象ファイル長
            lContentLength = fsOriginal.Length

            ' In the loop, "/" is floating division and BlockSize is 64 bits. With nRead = 4096
            ' the position grows by 4096 / 64 * 64 = 4096, so it tracks the bytes read, and the
            ' loop ends once the whole length has been fed in. Closing Writer writes the final
            ' padded block and closes fsOperated too.
            Try
                '暗号化ストリーム取得
                Writer = New CryptoStream(fsOperated, m_DES.CreateEncryptor, CryptoStreamMode.Write)

                '読込 /　書込　繰返し
                Do While lPosition < lContentLength

                    '入力　読込
                    nRead = fsOriginal.Read(Buffer, 0, 4096)
                    '現在の読込位置を記録
                    lPosition = CInt(lPosition + nRead / m_DES.BlockSize * m_DES.BlockSize)
                    '暗号化ファイルへ書込
                    Writer.Write(Buffer, 0, nRead)
                Loop

                'オリジナルファイルクローズ
                fsOriginal.Close()
                '書込ストリーム クリア
                Writer.Close()
                '一時ワークファイル⇒オリジナルファイルへのコピー
                If strOperatedFile = "" Then
                    ' This copy comes only after Writer.Close, so the temp file already holds
                    ' every block and is no longer open.
                    System.IO.File.Copy(strOperation, strOriginalFile, True)
                    '一時ファイル削除
                    System.IO.File.Delete(strOperation)
                End If
                Return RET_SUCCESS
            Catch e As Exception
                ' Any failure returns code 2 with the exception source and message, and the
                ' streams are released here.
                strErrorMessages = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
                fsOriginal.Close()
                Writer.Clear()
                fsOperated.Close()
                Return RET_FAILED_SYSTEMERROR
            Finally
            End Try

        End If

    End Function

    Public Function DecryptFile(ByVal strEncryptedlFile As String, _
                                Optional ByVal strOperatedFile As String = "") _
                                    As Integer

        strErrorMessages = ""

        If m_sDESkey Is Nothing Then
            strErrorMessages = USR_INF_NEED_A_KEY
            Return RET_FAILED_USERWARNING
        Else
            SetDESKey()
            Dim Reader As CryptoStream
            Dim fsEncrypted As FileStream
            Dim fsOperated As FileStream
            Dim Buffer As Byte()
            Dim nRead As Integer
            Dim lPosition As Long
            Dim lContentLength As Long
            Dim strOperation As String

            If strOperatedFile = "" Then
                strOperation = Path.Combine(Directory.GetCurrentDirectory, TEMPFILE)
            Else
                strOperation = strOperatedFile
            End If

            '暗号化ファイルオープン

            fsEncrypted = New FileStream(strEncryptedlFile, FileMode.Open, FileAccess.Read)
            '復号化ファイルオープン
            fsOperated = New FileStream(strOperation, FileMode.Create, FileAccess.Write)
            fsOperated.SetLength(0)
            '一時バッファ確保
            ReDim Buffer(4096)
            lPosition = 0
            lContentLength = fsEncrypted.Length

            ' Decryption also runs in write mode: ciphertext written to Reader comes out as
            ' plaintext in fsOperated.
            Try
                '暗号ストリーム取得
                Reader = New CryptoStream(fsOperated, m_DES.CreateDecryptor, CryptoStreamMode.Write)
                '読込　/　書込　繰返し
                Do While lPosition < lContentLength
                    '暗号化ファイルの予備　読込
                    nRead = fsEncrypted.Read(Buffer, 0, 4096)
                    '現在の読込位置を記録
                    lPosition = CInt(lPosition + nRead / m_DES.BlockSize * m_DES.BlockSize)
                    '復号化　書込
                    Reader.Write(Buffer, 0, nRead)
                Loop

                'オペレートファイルクローズ　⇒　ファイル更新
                fsEncrypted.Close()
                ' Closing Reader decrypts the last block and strips its padding. A wrong key or
                ' damaged input typically raises a CryptographicException here, which leads to
                ' code 2.
                Reader.Close()
                fsOperated.Close()
                '一時ワークファイル⇒オリジナルファイルへのコピー
                If strOperatedFile = "" Then
                    ' Waits until the input can be opened exclusively, so the copy back is not
                    ' refused while another process still holds it.
                    WaitForExclusiveAccess(strEncryptedlFile)
                    System.IO.File.Copy(strOperation, strEncryptedlFile, True)
                    '一時ファイル削除
                    System.IO.File.Delete(strOperation)
                End If

                Return RET_SUCCESS
            Catch e As Exception
                strErrorMessages = String.Format(SYS_ERR_EXCEPTION, e.Source & ":" & e.Message)
                fsEncrypted.Close()
                Reader.Clear()
                fsOperated.Close()
                ' A failed decryption deletes its output file, including one the caller named.
                If System.IO.File.Exists(strOperation) Then
                    System.IO.File.Delete(strOperation)
                End If
                Return RET_FAILED_SYSTEMERROR
            Finally
            End Try

        End If

    End Function

    ''' <summary>
    ''' Retries every 100 ms with no time limit until a FileShare.None open succeeds.
    ''' </summary>
    Private Sub WaitForExclusiveAccess(ByVal strfullPath As String)
        Do
            '対象ファイルの排他チェック
            Try
                Dim ok As FileStream = New FileStream(strfullPath, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.None)
                ok.Close()
            Catch ex As UnauthorizedAccessException
                ' Denied access will not clear by waiting, so the wait ends and File.Copy then
                ' raises the error.
                Exit Do
            Catch ex As Exception
                Threading.Thread.Sleep(100)
                Continue Do
            End Try
            Exit Do
       Loop
    End Sub


#End Region
End Class
