' Decides whether licensed features may run by checking hardware keys, returning 0 to allow and 1
' to deny. CheckCurrentSystemExecute tries the Sentinel key first through checkSNTdog. That check
' gets a license, reads a stored block and compares an ID prefix. When an expiry date is stored,
' it checks the date against today and a persistent registry flag through CheckIsAtTerm. If the
' Sentinel check fails, the older key driver is used: Check_Dog tests presence, then
' CheckUSBSoftDog and CheckNew2007USBDog compare random slices of stored IDs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module basProtect
    ' dog driver declarations
    Public Declare Function Check_Dog Lib "htbdog.dll" (ByVal DogCascade As Integer, ByVal DogPassword As Integer, ByRef RetCode As Integer) As Integer
    Public Declare Function Read_Dog Lib "htbdog.dll" (ByVal DogCascade As Integer, ByVal DogPassword As Integer, ByVal DogAddr As Integer, ByVal DogBytes As Integer, ByVal DogData() As Byte, ByRef RetCode As Integer) As Integer
    ' Checking Related Constants
    Private Const ID_STRING As String = "YOUR_ID_STRING"
    Private Const ID_STRING_2007 As String = "YOUR_ID_2007"
    Private Const ID_STRING_2011 As String = "YOUR_ID_2011"
    Private Const DOG_SERIAL_NO As Integer = 0
    ''' <summary>
    ''' An ID is stored on the key starting at its SAVE_ADDRESS, so key address SAVE_ADDRESS + k
    ''' holds character k + 1 of the matching 1-based ID string.
    ''' </summary>
    Private Const SAVE_ADDRESS As Integer = 10
    Private Const SAVE_ADDRESS_2007 As Integer = 30
    Private Const SAVE_ADDRESS_2011 As Integer = 40
    Public Const MAX_STRING_LENGTH As Integer = 256
    Public Const ID_DEVELOPER_STRING As String = "00000000"

    ''' <summary>
    ''' The combined IDs are plain concatenations, so ID_STRING_2009 begins with ID_STRING.
    ''' </summary>
    Public Const ID_STRING_2009 As String = ID_STRING & ID_STRING_2007
    Public Const ID_STRING_GZDG As String = ID_STRING & ID_STRING_2007 & ID_STRING_2011

    Public Const SAVE_ADDRESS_OLDZCPG As Integer = 30

    ''' <summary>
    ''' In checkSNTdog these values are used as indices into the buffer read from the key, and one
    ''' of them also serves as the read address.
    ''' </summary>
    Public Const SAVE_ADDRESS_LX_NUM_START As Integer = 31
    Public Const SAVE_ADDRESS_LX_NUM_END As Integer = 34
    Public Const SAVE_ADDRESS_LX_DATA_FIG As Integer = 35
    Public Const SAVE_ADDRESS_LX_DATA_START As Integer = 36
    Public Const SAVE_ADDRESS_LX_DATA_END As Integer = 43
    Public Const SAVE_ADDRESS_LX_NAME_START As Integer = 44
    Public Const SAVE_ADDRESS_LX_NAME_END As Integer = 256

    Public Const COMPANYNAME1 As String = "示例客户甲"
    Public Const COMPANYNAME2 As String = "示例客户乙"
    Public Const COMPANY_LORMETRA_NAME As String = "某某人"

    Public MSG_DEMO_VERSION As String = "演示版本，不能使用此功能。请插入软件狗后重新启动评估系统。"
    Public MSG_DOG_NOT_EXIST As String = "检查软件狗失败，请确认软件狗是否插入。"


    ''' <summary>
    ''' Returns 0 when execution is allowed and 1 otherwise. bShowMsg only silences the warnings
    ''' raised here, not the message boxes shown inside the helper checks.
    ''' </summary>
    Public Function CheckCurrentSystemExecute(Optional ByVal bShowMsg As Boolean = True) As Integer
        Dim result As Integer
        Dim dogRetCode As Integer

        result = 1
        ' Zero marks the demo build, and main sets the value to 1.
        If G_intVersion = 0 Then
            If bShowMsg Then MsgBox(MSG_DEMO_VERSION, MsgBoxStyle.Exclamation, "警告")
        Else
            ' 1. check sentinel USB key
            If checkSNTdog() = 0 Then
                result = 0
            Else
                ' The function's own return value is ignored, and only dogRetCode decides
                ' presence.
                Check_Dog(0, DOG_SERIAL_NO, dogRetCode)
                If dogRetCode <> 0 Then
                    If bShowMsg Then MsgBox(MSG_DOG_NOT_EXIST, MsgBoxStyle.Exclamation, "警告")
                Else
                    If CheckUSBSoftDog() <> 0 Then
                        If bShowMsg Then MsgBox(MSG_DOG_NOT_EXIST, MsgBoxStyle.Exclamation, "警告")
                    Else
                        result = 0
                    End If
                End If
            End If
        End If

        CheckCurrentSystemExecute = result

    End Function

    ''' <summary>
    ''' These objects are created once when the module loads and are reused by every call to
    ''' checkSNTdog.
    ''' </summary>
    Private oSentinelKey As New SentinelKey
    Private oSentinelKeysLicense As New SentinelKeysLicense
    Private oFeatureInfo As New SentinelKey.FeatureInfo

    'check USB sentinel key
    ' return: 0 success, 1 failure.
    Private Function checkSNTdog() As Integer
        Dim uDeveloperId As UInt32
        Dim nRet As Integer
        Dim Result As Integer
        Dim Buffer2(256) As Byte
        Dim lx_ex_sh_date As String
        Dim i As Integer
        Dim retStr As String
        Dim lx_name As String

        Result = 1

        ' Zero is the fallback, because ConvHexData leaves the output untouched when parsing
        ' throws.
        uDeveloperId = Convert.ToUInt32(0)

        'Convert the developer Id stored in an 
        'ASCII string into a 32-bit unsigned integer
        If ConvHexData(ID_DEVELOPER_STRING, uDeveloperId) = -1 Then
            'ASCII string could not be converted.
        End If

        'One time initialization of the memory passed for call to SFNTGetLicense
        oSentinelKeysLicense.Initialize_SOFTWARE_KEY()

        'see if the feature is on key
        'if the feature (license on sentinel key) is expired then this call will return error
        nRet = oSentinelKey.SFNTGetLicense(uDeveloperId, oSentinelKeysLicense.SOFTWARE_KEY, 60635, 32)

        ' A nonzero result means the license for the feature could not be obtained, which includes
        ' an expired feature, so the check fails at once.
        If nRet <> 0 Then
            checkSNTdog = Result
            Exit Function
        End If

        ' Buffer2 index 0 holds the first byte read at the given start address, and the later
        ' index arithmetic is relative to that buffer.
        nRet = oSentinelKey.SFNTReadString(SAVE_ADDRESS_LX_DATA_END, Buffer2, 256)
        If (nRet = 0) Then
            ' The first Len(ID_STRING_2009) bytes must spell out the combined ID exactly, and Chr
            ' maps each byte through the ANSI code page.
            For i = 0 To ID_STRING_2009.Length - 1
                lx_name = lx_name & Chr(Buffer2(i))
            Next
            If lx_name = ID_STRING_2009 Then
                'Check whether the read string contains correct ID
                retStr = Chr(Buffer2(SAVE_ADDRESS_LX_NUM_END))
                ' A NUL or a space at index 34 means no expiry date is stored, and the key then
                ' passes without a date check.
                If retStr <> vbNullChar AndAlso retStr <> " " Then
                    ' Indices 35 to 42 give eight characters in yyyyMMdd form, which are
                    ' reformatted as yyyy-MM-dd, for example "20301231" to "2030-12-31".
                    For i = SAVE_ADDRESS_LX_DATA_FIG To SAVE_ADDRESS_LX_DATA_END - 1
                        lx_ex_sh_date = lx_ex_sh_date & Chr(Buffer2(i))
                    Next

                    m_readData = lx_ex_sh_date.Substring(0, 4) + "-" + lx_ex_sh_date.Substring(4, 2) + "-" + lx_ex_sh_date.Substring(6, 2)

                    ' The expiry message ignores bShowMsg, because this function has no access to
                    ' it.
                    If CheckIsAtTerm() = 1 Then
                        MsgBox("该评估系统已经超过使用期限！无法继续使用！", MsgBoxStyle.Information, "提示信息：")
                        checkSNTdog = 1
                        Exit Function
                    End If
                End If
                ' Result becomes 0 only when the ID prefix matched, so any mismatch leaves it at
                ' 1.
                Result = 0
            End If
        Else    ' Error in reading string from sentinel key
            checkSNTdog = Result
        End If
        checkSNTdog = Result
    End Function

    ' ========================================================================
    '  This function converts a positive hex value stored in a ASCII string
    '  to a 32-bit unsigned integer for internal use.
    '
    '  In : The hex value stored in a string (ex. "F1234567")
    '  Out: The return value is 0 if success otherwise it is -1
    '		 if user does not pass a value in hex format.
    Public Function ConvHexData(ByRef thisString As String, ByRef OutData As UInt32) As Short
        Dim Result As Short

        ' Convert the hex number stored in a string into a 32-bit unsigned integer
        Result = 0

        Try
            OutData = UInt32.Parse(thisString, Globalization.NumberStyles.HexNumber)
        Catch
            ConvHexData = -1
            GoTo LabelOut
        End Try

        ConvHexData = 0

LabelOut:
    End Function

    '检查旧的软件狗
    Private Function CheckUSBSoftDog() As Integer
        Dim szBuf(199) As Byte
        Dim iLoop As Integer
        Dim nRetCode As Integer
        Dim szRetStr As String
        Dim iCompany As Integer
        Dim iRetValue As Integer
        Dim iStrLen As Integer

        iRetValue = 1

        'generate random offset
        Randomize()

        ' iStrLen is the key address and iLoop is the byte count. For a 14-character ID with Rnd =
        ' 0.5, iStrLen = CInt(16.5) = 16 under banker's rounding, which is character 7, and iLoop
        ' can then be at most 14 - 6 = 8.
        iStrLen = CInt(Rnd() * (Len(ID_STRING) - 1) + 10)
        iLoop = CInt(Rnd() * (Len(ID_STRING) - (iStrLen - SAVE_ADDRESS)))
        If iLoop < 1 Then
            iLoop = 1
        End If
        ' Addresses outside the stored ID fall back to its first character.
        If iStrLen < SAVE_ADDRESS Or iStrLen > SAVE_ADDRESS + Len(ID_STRING) - 1 Then
            iStrLen = SAVE_ADDRESS
        End If
        ' The count is capped at the characters left from the start position, so the slice never
        ' runs past the ID's end. This cap is always at least 1.
        If iLoop > Len(ID_STRING) - (iStrLen - SAVE_ADDRESS) Then
            iLoop = Len(ID_STRING) - (iStrLen - SAVE_ADDRESS)
        End If

        Read_Dog(0, DOG_SERIAL_NO, iStrLen, iLoop, szBuf, nRetCode)

        ' On a driver error szRetStr stays Nothing, and StrComp treats that as empty, so it never
        ' equals the non-empty slice.
        If nRetCode = 0 Then
            For iCompany = 0 To iLoop - 1
                szRetStr = szRetStr & ChrW(szBuf(iCompany))
            Next
        End If

        ' Subtracting the base address and adding 1 converts the key address into Mid's 1-based
        ' position.
        If StrComp(szRetStr, Mid(ID_STRING, iStrLen - SAVE_ADDRESS + 1, iLoop)) = 0 Then
            '以前的狗又考虑以后的版本是否可以运行
            If Not CheckNew2007USBDog() Then
                MsgBox("感谢您使用本公司资产评估软件。您的软件狗只能在1.35版及1.35版以下的版本运行，不能在1.36版及1.36版以上的版本运行。如果您要使用1.36版的话。请您与 示例开发商 联系。电话：010-55501234。")
                Exit Function
            End If
            iRetValue = 0
        End If
        CheckUSBSoftDog = iRetValue
    End Function
    ''' <summary>
    ''' Uses the same random-slice scheme as CheckUSBSoftDog against ID_STRING_2007 at base address
    ''' 30, and returns True only when the slices match exactly.
    ''' </summary>
    Private Function CheckNew2007USBDog() As Boolean
        Dim szBuf(199) As Byte
        Dim iLoop As Integer
        Dim nRetCode As Integer
        Dim szRetStr As String
        Dim iCompany As Integer
        Dim iStrLen As Integer
        Dim result As Boolean = False

        Randomize()

        iStrLen = CInt(Rnd() * (Len(ID_STRING_2007) - 1) + 30)
        iLoop = CInt(Rnd() * (Len(ID_STRING_2007) - (iStrLen - SAVE_ADDRESS_2007)))

        If iLoop < 1 Then
            iLoop = 1
        End If
        If iStrLen < SAVE_ADDRESS_2007 Or iStrLen > SAVE_ADDRESS_2007 + Len(ID_STRING_2007) - 1 Then
            iStrLen = SAVE_ADDRESS_2007
        End If
        If iLoop > Len(ID_STRING_2007) - (iStrLen - SAVE_ADDRESS_2007) Then
            iLoop = Len(ID_STRING_2007) - (iStrLen - SAVE_ADDRESS_2007)
        End If

        Read_Dog(0, DOG_SERIAL_NO, iStrLen, iLoop, szBuf, nRetCode)

        If nRetCode = 0 Then
            For iCompany = 0 To iLoop - 1
                szRetStr = szRetStr & ChrW(szBuf(iCompany))
            Next
        End If

        If StrComp(szRetStr, Mid(ID_STRING_2007, iStrLen - SAVE_ADDRESS_2007 + 1, iLoop)) <> 0 Then
            Return result
        Else
            result = True
        End If

        Return result
    End Function

    ' ========================================================================
    ' 函数功能：检查日期是否到期
    ' 返回值：            0：未到期，1：已到期
    ' ========================================================================
    Private Function CheckIsAtTerm() As Integer
        Dim rightFlag As Integer
        Dim thisDate As DateTime
        Dim readDate As DateTime

        ' A stored flag forces expiry regardless of the current date, so a date check that fails
        ' once keeps failing on later calls.
        If GetAtTermFlagReg() = 1 Then
            CheckIsAtTerm = 1
            Exit Function
        End If

        thisDate = Now.Date
        ' CDate parses the yyyy-MM-dd text that checkSNTdog built, so m_readData must already be
        ' set before this point.
        readDate = CDate(m_readData)

        ' Only dates strictly after the stored day count as expired, so the stored day itself
        ' still passes, and detecting expiry also persists the flag.
        If thisDate.CompareTo(readDate.Date) > 0 Then
            rightFlag = 1
            SetAtTermFlagReg()
        End If

        CheckIsAtTerm = rightFlag
    End Function

    Private Function GetAtTermFlagReg() As Integer
        Dim thisReg As clsRegistry
        Dim flag As Integer

        thisReg = New clsRegistry
        ' A value of 1 means a previous call already recorded expiry.
        thisReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\ProgramFiles\Control1\Windows", "SystemAtTerm", flag)
        thisReg = Nothing

        GetAtTermFlagReg = flag
    End Function

    Private Sub SetAtTermFlagReg()
        Dim thisReg As clsRegistry

        thisReg = New clsRegistry
        ' Once written, this value makes GetAtTermFlagReg return 1 on every later check.
        thisReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\ProgramFiles\Control1\Windows", "SystemAtTerm", 1)
        thisReg = Nothing
    End Sub


    ''' <summary>
    ''' Set by checkSNTdog and read by CheckIsAtTerm, which is how the expiry date passes between
    ''' them.
    ''' </summary>
    Private m_readData As String                                '评估系统时间保护问题
End Module
