Imports System
Imports System.IO
Imports System.Threading
Imports System.Security.Cryptography

''' <summary>
''' Encrypts or decrypts whole files with one symmetric algorithm chosen at construction, using a
''' fixed preset key and IV picked by key length. Each public file method returns 0, 1 or 2 and
''' leaves any failure text in ErrorMessage.
''' </summary>
Public Class clsFileCrypto

    ''' <summary>
    ''' Name of the scratch file in the user's temp folder, used when EncryptFile or DecryptFile run
    ''' in place; both methods use this same path.
    ''' </summary>
    Private Const TEMPFILE As String = "~temp"
    '定义常数
    '为函数返回值定义的常数
    Private Const RET_SUCCESS As Integer = 0                    '没有错误时，返回的值
    Private Const RET_FAILED_USERWARNING As Integer = 1        '出现“用户警告”时，返回的值
    Private Const RET_FAILED_SYSTEMERROR As Integer = 2        '出现“系统通用错误”时，返回的值

    Private Const USR_INF_NEED_A_KEY As String = "对称加密算法需要一个密钥。"     '用户信息：必须指定一个密钥
    Private Const SYS_ERR_EXCEPTION As String = "Exception: {0}"

    '定义可选择的加密算法
    Private Const DES_CRYPTO_ASDEFAULT As String = "DES"


    ''' <summary>
    ''' Key lengths in bytes: 8 is 64 bits for DES, 16 is 128 for RC2, 24 is 192 for TripleDES, 32
    ''' is 256 for Rijndael. The value 8 also serves as the IV size of the 64-bit-block ciphers and
    ''' as the multiplier for the file buffer.
    ''' </summary>
    Private Const DES_CRYPTOKEY_LENGTH As Short = 8
    Private Const RC2_CRYPTOKEY_LENGTH As Short = 16
    Private Const TRIPLEDES_CRYPTOKEY_LENGTH As Short = 24
    Private Const AES_CRYPTOKEY_LENGTH As Short = 32

    ''' <summary>
    ''' Its concrete type decides the key length chosen in ReDimKeyArrays. SetCryptoKey overwrites
    ''' its Key and IV before every encrypt or decrypt.
    ''' </summary>
    Private m_crpSym As SymmetricAlgorithm              '对称加密算法,创建一个加密算法对象
    ''' <summary>
    ''' ReDimKeyArrays sizes it only to tell SetCryptoKey which length to pick, and its contents are
    ''' then replaced. It stays Nothing when the algorithm is none of the four checked types, which
    ''' makes both file methods return 1.
    ''' </summary>
    Private m_CryptoKey() As Byte                       '私钥    必须。也称会话密钥，对称加密算法必须指定一个私钥
    Private m_CryptoIv() As Byte                        '可选初始化向量，如果不设置，IV会随机生成
    ''' <summary>
    ''' Cleared at the start of each file method and filled only on failure; read through
    ''' ErrorMessage.
    ''' </summary>
    Private strErrorMessages As String                  '错误消息

    ''' <summary>
    ''' The trimmed name goes to SymmetricAlgorithm.Create, which returns Nothing for a name it does
    ''' not know. In that case the next line falls back to DES.
    ''' </summary>
    Public Sub New(Optional ByVal strUseCryptoName As String = DES_CRYPTO_ASDEFAULT)

        '一个用于创建对称加密算法实例的加密工厂，如果没有指定算法的类型，就必须初始化密钥
        m_crpSym = SymmetricAlgorithm.Create(Trim(strUseCryptoName))
        '如果没有指定算法的类型，使用默认类型
        If m_crpSym Is Nothing Then m_crpSym = SymmetricAlgorithm.Create(DES_CRYPTO_ASDEFAULT)

        '必须初始化密钥
        '使用有效的密钥长度
        ReDimKeyArrays()
        strErrorMessages = ""
    End Sub

    ''' <summary>
    ''' Builds one preset key and IV for each supported key length. It then keeps the pair whose key
    ''' length equals the current length of m_CryptoKey and loads it into m_crpSym. For example,
    ''' TripleDES sized m_CryptoKey to 24 bytes, so the 24-byte key and the 8-byte IV are chosen.
    ''' </summary>
    Private Sub SetCryptoKey()
        Dim arrayDESKey(DES_CRYPTOKEY_LENGTH - 1) As Byte
        ' IV arrays follow the cipher block size, not the key size: 8 bytes for DES, RC2 and
        ' TripleDES, and 16 bytes for Rijndael's default 128-bit block.
        Dim arrayDESIv(DES_CRYPTOKEY_LENGTH - 1) As Byte
        Dim arrayRC2Key(RC2_CRYPTOKEY_LENGTH - 1) As Byte
        Dim arrayRC2Iv(DES_CRYPTOKEY_LENGTH - 1) As Byte
        Dim arrayTriKey(TRIPLEDES_CRYPTOKEY_LENGTH - 1) As Byte
        Dim arrayTriIv(DES_CRYPTOKEY_LENGTH - 1) As Byte
        Dim arrayRinKey(AES_CRYPTOKEY_LENGTH - 1) As Byte
        Dim arrayRinIv(RC2_CRYPTOKEY_LENGTH - 1) As Byte

        '初始化密钥
        '为DES算法预置密钥（64位） 8*8
        arrayDESKey(0) = CByte(1)
        arrayDESKey(1) = CByte(2)
        arrayDESKey(2) = CByte(3)
        arrayDESKey(3) = CByte(4)
        arrayDESKey(4) = CByte(5)
        arrayDESKey(5) = CByte(6)
        arrayDESKey(6) = CByte(7)
        arrayDESKey(7) = CByte(8)

        arrayDESIv(0) = CByte(1)
        arrayDESIv(1) = CByte(2)
        arrayDESIv(2) = CByte(3)
        arrayDESIv(3) = CByte(4)
        arrayDESIv(4) = CByte(5)
        arrayDESIv(5) = CByte(6)
        arrayDESIv(6) = CByte(7)
        arrayDESIv(7) = CByte(8)

        '为RC2算法预置密钥（128位） 16*8
        arrayRC2Key(0) = CByte(1)
        arrayRC2Key(1) = CByte(2)
        arrayRC2Key(2) = CByte(3)
        arrayRC2Key(3) = CByte(4)
        arrayRC2Key(4) = CByte(5)
        arrayRC2Key(5) = CByte(6)
        arrayRC2Key(6) = CByte(7)
        arrayRC2Key(7) = CByte(8)
        arrayRC2Key(8) = CByte(9)
        arrayRC2Key(9) = CByte(10)
        arrayRC2Key(10) = CByte(11)
        arrayRC2Key(11) = CByte(12)
        arrayRC2Key(12) = CByte(13)
        arrayRC2Key(13) = CByte(14)
        arrayRC2Key(14) = CByte(15)
        arrayRC2Key(15) = CByte(16)

        arrayRC2Iv(0) = CByte(1)
        arrayRC2Iv(1) = CByte(2)
        arrayRC2Iv(2) = CByte(3)
        arrayRC2Iv(3) = CByte(4)
        arrayRC2Iv(4) = CByte(5)
        arrayRC2Iv(5) = CByte(6)
        arrayRC2Iv(6) = CByte(7)
        arrayRC2Iv(7) = CByte(8)

        '为TripleDES算法预置密钥(192位） 24*8
        arrayTriKey(0) = CByte(1)
        arrayTriKey(1) = CByte(2)
        arrayTriKey(2) = CByte(3)
        arrayTriKey(3) = CByte(4)
        arrayTriKey(4) = CByte(5)
        arrayTriKey(5) = CByte(6)
        arrayTriKey(6) = CByte(7)
        arrayTriKey(7) = CByte(8)
        arrayTriKey(8) = CByte(9)
        arrayTriKey(9) = CByte(10)
        arrayTriKey(10) = CByte(11)
        arrayTriKey(11) = CByte(12)
        arrayTriKey(12) = CByte(13)
        arrayTriKey(13) = CByte(14)
        arrayTriKey(14) = CByte(15)
        arrayTriKey(15) = CByte(16)
        arrayTriKey(16) = CByte(17)
        arrayTriKey(17) = CByte(18)
        arrayTriKey(18) = CByte(19)
        arrayTriKey(19) = CByte(20)
        arrayTriKey(20) = CByte(21)
        arrayTriKey(21) = CByte(22)
        arrayTriKey(22) = CByte(23)
        arrayTriKey(23) = CByte(24)

        arrayTriIv(0) = CByte(1)
        arrayTriIv(1) = CByte(2)
        arrayTriIv(2) = CByte(3)
        arrayTriIv(3) = CByte(4)
        arrayTriIv(4) = CByte(5)
        arrayTriIv(5) = CByte(6)
        arrayTriIv(6) = CByte(7)
        arrayTriIv(7) = CByte(8)

        '为Rijndael算法预置密钥（256位） 32*8
        arrayRinKey(0) = CByte(1)
        arrayRinKey(1) = CByte(2)
        arrayRinKey(2) = CByte(3)
        arrayRinKey(3) = CByte(4)
        arrayRinKey(4) = CByte(5)
        arrayRinKey(5) = CByte(6)
        arrayRinKey(6) = CByte(7)
        arrayRinKey(7) = CByte(8)
        arrayRinKey(8) = CByte(9)
        arrayRinKey(9) = CByte(10)
        arrayRinKey(10) = CByte(11)
        arrayRinKey(11) = CByte(12)
        arrayRinKey(12) = CByte(13)
        arrayRinKey(13) = CByte(14)
        arrayRinKey(14) = CByte(15)
        arrayRinKey(15) = CByte(16)
        arrayRinKey(16) = CByte(17)
        arrayRinKey(17) = CByte(18)
        arrayRinKey(18) = CByte(19)
        arrayRinKey(19) = CByte(20)
        arrayRinKey(20) = CByte(21)
        arrayRinKey(21) = CByte(22)
        arrayRinKey(22) = CByte(23)
        arrayRinKey(23) = CByte(24)
        arrayRinKey(24) = CByte(25)
        arrayRinKey(25) = CByte(26)
        arrayRinKey(26) = CByte(27)
        arrayRinKey(27) = CByte(28)
        arrayRinKey(28) = CByte(29)
        arrayRinKey(29) = CByte(30)
        arrayRinKey(30) = CByte(31)
        arrayRinKey(31) = CByte(32)

        arrayRinIv(0) = CByte(1)
        arrayRinIv(1) = CByte(2)
        arrayRinIv(2) = CByte(3)
        arrayRinIv(3) = CByte(4)
        arrayRinIv(4) = CByte(5)
        arrayRinIv(5) = CByte(6)
        arrayRinIv(6) = CByte(7)
        arrayRinIv(7) = CByte(8)
        arrayRinIv(8) = CByte(9)
        arrayRinIv(9) = CByte(10)
        arrayRinIv(10) = CByte(11)
        arrayRinIv(11) = CByte(12)
        arrayRinIv(12) = CByte(13)
        arrayRinIv(13) = CByte(14)
        arrayRinIv(14) = CByte(15)
        arrayRinIv(15) = CByte(16)

        '根据加密算法的类型选择密钥
        If m_CryptoKey Is Nothing Then Exit Sub
        ' Only the length counts here. It was set by ReDimKeyArrays, or by an earlier call of this
        ' method that kept the same length, so 8 means DES, 16 RC2, 24 TripleDES and 32 Rijndael.
        Select Case m_CryptoKey.Length
            Case DES_CRYPTOKEY_LENGTH
                m_CryptoKey = arrayDESKey
                m_CryptoIv = arrayDESIv
            Case RC2_CRYPTOKEY_LENGTH
                m_CryptoKey = arrayRC2Key
                m_CryptoIv = arrayRC2Iv
            Case TRIPLEDES_CRYPTOKEY_LENGTH
                m_CryptoKey = arrayTriKey
                m_CryptoIv = arrayTriIv
            Case AES_CRYPTOKEY_LENGTH
                m_CryptoKey = arrayRinKey
                m_CryptoIv = arrayRinIv
        End Select

        ' Assigning Key and IV before CreateEncryptor or CreateDecryptor is what makes encryption
        ' and a later decryption use the same pair. Without it the algorithm would keep the random
        ' key it generates for itself.
        m_crpSym.Key = m_CryptoKey
        m_crpSym.IV = m_CryptoIv
    End Sub

    '根据不同算法获取合适长度的密钥和初始化向量
    Private Sub ReDimKeyArrays()

        ' Compares exact runtime types, so any other class, including a subclass, matches no
        ' branch and leaves both arrays Nothing.
        If m_crpSym.GetType Is GetType(RijndaelManaged) Then
            '长度为 32 字节的 Rijndael 私钥
            '1 个分组（16 字节）的初始化向量 (IV)
            ReDim m_CryptoKey(AES_CRYPTOKEY_LENGTH - 1)
            ' RC2_CRYPTOKEY_LENGTH is reused here only for its value 16, one 128-bit Rijndael
            ' block.
            ReDim m_CryptoIv(RC2_CRYPTOKEY_LENGTH - 1)

        ElseIf m_crpSym.GetType Is GetType(TripleDESCryptoServiceProvider) Then
            ReDim m_CryptoKey(TRIPLEDES_CRYPTOKEY_LENGTH - 1)
            ReDim m_CryptoIv(DES_CRYPTOKEY_LENGTH - 1)

        ElseIf m_crpSym.GetType Is GetType(RC2CryptoServiceProvider) Then
            ReDim m_CryptoKey(RC2_CRYPTOKEY_LENGTH - 1)
            ReDim m_CryptoIv(DES_CRYPTOKEY_LENGTH - 1)

        ElseIf m_crpSym.GetType Is GetType(DESCryptoServiceProvider) Then
            ReDim m_CryptoKey(DES_CRYPTOKEY_LENGTH - 1)
            ReDim m_CryptoIv(DES_CRYPTOKEY_LENGTH - 1)
        End If
    End Sub

    ''' <summary>
    ''' Text of the last failure from EncryptFile or DecryptFile: either the missing-key notice or
    ''' "Exception: Source:Message". It is empty after a successful call.
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMessages
        End Get
    End Property

    ''' <summary>
    ''' With no strOperatedFile, the cipher text goes to the temp file and is then copied over
    ''' strOriginalFile, encrypting it in place. Otherwise it goes to strOperatedFile and the
    ''' original is left as is. Returns 0 on success, 1 when no key could be set, and 2 on any
    ''' exception.
    ''' </summary>
    Public Function EncryptFile(ByVal strOriginalFile As String, Optional ByVal strOperatedFile As String = "") As Integer
        Dim strTempFile As String, strOrigBackupFile As String, EncryStr As CryptoStream, fin As FileStream, fout As FileStream
        ' An upper bound of 4096 gives 4097 bytes; the reads below ask for at most 4096.
        Dim arrayBDisk(DES_CRYPTOKEY_LENGTH * 512) As Byte
        Dim lngBytesProcessed As Long, lngTotalBytes As Long, lngBytesRead As Integer

        strErrorMessages = ""
        ' Must run before the Nothing check and before CreateEncryptor, because it is what loads
        ' the preset key and IV into m_crpSym.
        Call SetCryptoKey()
        If m_CryptoKey Is Nothing Then
            strErrorMessages = USR_INF_NEED_A_KEY
            Return RET_FAILED_USERWARNING
        End If

        If strOperatedFile = "" Then
            strTempFile = Path.Combine(Path.GetTempPath(), TEMPFILE)
        Else
            strTempFile = strOperatedFile
        End If
        strOrigBackupFile = strTempFile + ".bk"

        ' When the global setting intIsDoBkDoc is 0, an existing target is first copied to the
        ' ".bk" file, which the Catch block restores on failure. The target is then deleted.
        If File.Exists(strTempFile) Then
            If basGlobalVar.G_RegInfo.intIsDoBkDoc = 0 Then '备份源文件
                File.Copy(strTempFile, strOrigBackupFile, True)
            End If
            File.Delete(strTempFile)
        End If

        Try
            ' The input is opened before the output is created, so a missing source file throws
            ' before anything is written; the Catch still runs its backup restore.
            fin = New FileStream(strOriginalFile, FileMode.Open, FileAccess.Read)
            fout = New FileStream(strTempFile, FileMode.Create, FileAccess.Write)
            fout.SetLength(0)
            lngBytesProcessed = 0
            lngTotalBytes = fin.Length
            EncryStr = New CryptoStream(fout, m_crpSym.CreateEncryptor, CryptoStreamMode.Write)

            ' Each pass reads up to 4096 bytes and pushes them through the CryptoStream, which
            ' buffers any partial block. The loop ends once the counter reaches the input length.
            Do While lngBytesProcessed < lngTotalBytes
                lngBytesRead = fin.Read(arrayBDisk, 0, 512 * DES_CRYPTOKEY_LENGTH)
                EncryStr.Write(arrayBDisk, 0, lngBytesRead)
                ' "/" is floating division, so dividing by BlockSize and multiplying back gives
                ' lngBytesRead again. For example, 4096 / 64 * 64 = 4096 with the 64-bit DES
                ' block, so the counter grows by the bytes actually read. CInt makes totals above
                ' Integer.MaxValue throw OverflowException, which the Catch reports as 2.
                lngBytesProcessed = CInt(lngBytesProcessed + lngBytesRead / m_crpSym.BlockSize * m_crpSym.BlockSize)
            Loop

            ' The CryptoStream must close first, because closing it writes the final padded block
            ' into fout. Closing fout first would cut that block off; closing fout again
            ' afterwards does nothing.
            EncryStr.Close()
            fout.Close()
            fin.Close()
            ' Only in-place mode copies the temp result over the original and removes the temp
            ' file.
            If strOperatedFile = "" Then
                File.Copy(strTempFile, strOriginalFile, True)
                File.Delete(strTempFile)
            End If
            Return RET_SUCCESS
        Catch ex As System.Exception
            ' Closes fout so the backup copy below can overwrite the partial output. Errors from
            ' that Close are ignored.
            strErrorMessages = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
            If Not fout Is Nothing Then
                Try
                    fout.Close()
                Catch ex1 As System.Exception
                End Try
            End If
            ' Restores the earlier content of the target from its backup. With no backup, because
            ' intIsDoBkDoc was not 0 or there was no earlier target, the partial output stays.
            If File.Exists(strOrigBackupFile) Then '备份源文件
                File.Copy(strOrigBackupFile, strTempFile, True)
                File.Delete(strOrigBackupFile)
            End If
            MsgBox("数据库加密出错!")
            Return RET_FAILED_SYSTEMERROR
        Finally
            ' The Finally runs after either Return. Closing an already closed FileStream does
            ' nothing, and the CryptoStream is only released here, not closed.
            If Not fin Is Nothing Then
                fin.Close()
                fin = Nothing
            End If
            If Not fout Is Nothing Then
                fout.Close()
                fout = Nothing
            End If
            If Not EncryStr Is Nothing Then
                EncryStr = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Works like EncryptFile but uses the decryptor and the same temp-file and in-place rules. It
    ''' makes no backup of the target. On failure it deletes the output file, whether that is the
    ''' temp file or strOperatedFile.
    ''' </summary>
    Public Function DecryptFile(ByVal strEncryptedlFile As String, Optional ByVal strOperatedFile As String = "") As Integer
        Dim strTempFile As String, DecryStr As CryptoStream, fin As FileStream, fout As FileStream
        Dim arrayBDisk(DES_CRYPTOKEY_LENGTH * 512) As Byte
        Dim lngBytesProcessed As Long, lngTotalBytes As Long, lngBytesRead As Integer

        strErrorMessages = ""
        SetCryptoKey()
        If m_CryptoKey Is Nothing Then
            strErrorMessages = USR_INF_NEED_A_KEY
            Return RET_FAILED_USERWARNING
        End If

        If strOperatedFile = "" Then
            strTempFile = Path.Combine(Path.GetTempPath(), TEMPFILE)
        Else
            strTempFile = strOperatedFile
        End If
        Try
            fin = New FileStream(strEncryptedlFile, FileMode.Open, FileAccess.Read)
            fout = New FileStream(strTempFile, FileMode.Create, FileAccess.Write)
            fout.SetLength(0)
            lngBytesProcessed = 0
            lngTotalBytes = fin.Length
            ' Needs the same algorithm, and therefore the same preset key and IV, that encrypted
            ' the file. A mismatch usually surfaces as a CryptographicException on padding when
            ' DecryStr closes, which is reported as 2.
            DecryStr = New CryptoStream(fout, m_crpSym.CreateDecryptor, CryptoStreamMode.Write)

            Do While lngBytesProcessed < lngTotalBytes
                lngBytesRead = fin.Read(arrayBDisk, 0, 512 * DES_CRYPTOKEY_LENGTH)
                DecryStr.Write(arrayBDisk, 0, lngBytesRead)
                lngBytesProcessed = CInt(lngBytesProcessed + lngBytesRead / m_crpSym.BlockSize * m_crpSym.BlockSize)
            Loop

            DecryStr.Close()
            fout.Close()
            fin.Close()
            If strOperatedFile = "" Then
                ' Waits until strEncryptedlFile can be opened exclusively before overwriting it,
                ' so another process holding the file delays the copy instead of making it throw.
                WaitForExclusiveAccess(strEncryptedlFile)
                File.Copy(strTempFile, strEncryptedlFile, True)
                File.Delete(strTempFile)
            End If
            Return RET_SUCCESS
        Catch ex As System.Exception
            strErrorMessages = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
            ' Closes the streams before deleting the partial output, since an open handle would
            ' block the delete. A failure in this cleanup replaces the first error message.
            If File.Exists(strTempFile) Then
                Try
                    DecryStr = Nothing
                    If Not fout Is Nothing Then
                        fout.Close()
                        fout = Nothing
                    End If
                    If Not fin Is Nothing Then
                        fin.Close()
                        fin = Nothing
                    End If
                    File.Delete(strTempFile)
                Catch ex1 As System.Exception
                    strErrorMessages = String.Format(SYS_ERR_EXCEPTION, ex1.Source + ":" + ex1.Message)
                End Try
            End If
            Return RET_FAILED_SYSTEMERROR
        Finally
            If Not fin Is Nothing Then
                fin.Close()
                fin = Nothing
            End If
            If Not fout Is Nothing Then
                fout.Close()
                fout = Nothing
            End If
            If Not DecryStr Is Nothing Then
                DecryStr = Nothing
            End If
        End Try
    End Function

    '文件替换时保证完成
    Private Sub WaitForExclusiveAccess(ByVal strFullPath As String)
        Dim aStream As System.IO.FileStream
        ' Retries every 100 ms until an open with FileShare.None succeeds, with no limit on
        ' attempts. FileMode.Append creates the file if it is missing and writes nothing to it.
        Do
            Try '开始尝试
                ' Attempt to open for exclusive access.
                aStream = New System.IO.FileStream(strFullPath, FileMode.Append, FileAccess.Write, FileShare.None)
                aStream.Close()
                aStream = Nothing
                Exit Do
            Catch ex As Exception
                Thread.Sleep(100)
            Finally
                If Not aStream Is Nothing Then
                    aStream.Close()
                    aStream = Nothing
                End If
            End Try
        Loop
    End Sub

End Class
