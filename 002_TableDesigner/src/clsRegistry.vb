' Reads and writes single registry values given a full path whose first segment names a hive, such
' as HKEY_CURRENT_USER\Software\App. Each public function splits that path, maps the hive name to
' the matching Microsoft.Win32.Registry root, opens the subkey, reads or writes one named value,
' and closes the key in Finally. Every function returns 0 on success, 1 for a warning (unknown
' hive, or an empty or missing value on reads) or 2 when an exception was caught. Each call first
' resets ErrorMessage to an empty string, so it only describes the latest call.
Option Strict On

Public Class clsRegistry
    Private ErrorMsg As String
    Private Const RET_SUCCESS As Integer = 0
    Private Const RET_FAILED_USERWARNING As Integer = 1
    Private Const RET_FAILED_SYSTEMERROR As Integer = 2
    Private Const USER_INFO_VALISNULL As String = "THE ITEM VAL IS NULL."
    Private Const USER_INFO_ROOTNOTMATCH As String = "BASE ROOT NOT EXIST."
    Private Const SYS_ERR_EXCEPTION As String = "Exception: {0}"

    ''' <summary>
    ''' The first path segment is compared against these hive names, and a segment that matches none
    ''' of them returns 1 with USER_INFO_ROOTNOTMATCH.
    ''' </summary>
    Private Const HCR As String = "HKEY_CLASSES_ROOT"
    Private Const HCC As String = "HKEY_CURRENT_CONFIG"
    Private Const HCU As String = "HKEY_CURRENT_USER"
    Private Const HDD As String = "HKEY_DYN_DATA"
    Private Const HLM As String = "HKEY_LOCAL_MACHINE"
    Private Const HPD As String = "HKEY_PERFORMANCE_DATA"
    Private Const HUS As String = "HKEY_USERS"

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return ErrorMsg
        End Get
    End Property

    Public Function GetRegKeyInt64(ByVal rkPath As String, ByVal strItemName As String, ByRef intItemVal As Int64) As Integer
        Dim rkBase As Microsoft.Win32.RegistryKey
        Dim iPos As Integer
        Dim sBase As String
        Dim sRkPath As String
        Dim sReadVal As String
        ErrorMsg = ""
        Try
            ' The path splits at its first backslash: for HKEY_CURRENT_USER\Software\App, iPos is
            ' 18, sBase is HKEY_CURRENT_USER and sRkPath is Software\App. A path without a
            ' backslash gives iPos 0, Mid$ then throws on a length of -1, and the function returns
            ' 2.
            iPos = InStr(rkPath, "\")
            sBase = Mid$(rkPath, 1, iPos - 1)
            sRkPath = Mid$(rkPath, iPos + 1)

            If sBase = HCC Then
                ' OpenSubKey with one argument opens the key read-only and returns Nothing when
                ' the subkey does not exist.
                rkBase = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(sRkPath)
            ElseIf sBase = HCR Then
                rkBase = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sRkPath)
            ElseIf sBase = HCU Then
                rkBase = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sRkPath)
            ElseIf sBase = HDD Then
                rkBase = Microsoft.Win32.Registry.DynData.OpenSubKey(sRkPath)
            ElseIf sBase = HLM Then
                rkBase = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sRkPath)
            ElseIf sBase = HPD Then
                rkBase = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(sRkPath)
            ElseIf sBase = HUS Then
                rkBase = Microsoft.Win32.Registry.Users.OpenSubKey(sRkPath)
            Else
                ErrorMsg = USER_INFO_ROOTNOTMATCH
                Return RET_FAILED_USERWARNING
            End If
            ' A missing subkey leaves rkBase as Nothing, so this call throws and the catch returns
            ' 2. A missing value makes GetValue return Nothing, and CStr keeps it Nothing.
            sReadVal = CStr(rkBase.GetValue(strItemName))
            ' VB string comparison treats Nothing and an empty string as equal, so an empty stored
            ' string also gives the USER_INFO_VALISNULL warning.
            If sReadVal = Nothing Then
                ErrorMsg = USER_INFO_VALISNULL
                Return RET_FAILED_USERWARNING
            End If
            ' Val reads the leading number of the text and CLng rounds it. A stored DWORD 42
            ' becomes the text 42 and then 42, the text 12abc gives 12, abc gives 0 and 2.5 rounds
            ' to 2.
            intItemVal = CLng(Val(sReadVal))
            Return RET_SUCCESS
        Catch ex As Exception
            ' Any exception, such as denied access, ends here with code 2, and ErrorMessage holds
            ' the exception's source and message.
            ErrorMsg = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
            Return RET_FAILED_SYSTEMERROR
        Finally
            ' Finally runs on every return, including the early warning returns, so each opened
            ' key is closed.
            If Not rkBase Is Nothing Then
                rkBase.Close()
            End If
        End Try
    End Function


    Public Function GetRegKeyString(ByVal rkPath As String, ByVal strItemName As String, ByRef strItemTxt As String) As Integer
        Dim rkBase As Microsoft.Win32.RegistryKey
        Dim iPos As Integer
        Dim sBase As String
        Dim sRkPath As String
        ErrorMsg = ""
        Try
            iPos = InStr(rkPath, "\")
            sBase = Mid$(rkPath, 1, iPos - 1)
            sRkPath = Mid$(rkPath, iPos + 1)

            If sBase = HCC Then
                rkBase = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(sRkPath)
            ElseIf sBase = HCR Then
                rkBase = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sRkPath)
            ElseIf sBase = HCU Then
                rkBase = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sRkPath)
            ElseIf sBase = HDD Then
                rkBase = Microsoft.Win32.Registry.DynData.OpenSubKey(sRkPath)
            ElseIf sBase = HLM Then
                rkBase = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sRkPath)
            ElseIf sBase = HPD Then
                rkBase = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(sRkPath)
            ElseIf sBase = HUS Then
                rkBase = Microsoft.Win32.Registry.Users.OpenSubKey(sRkPath)
            Else
                ErrorMsg = USER_INFO_ROOTNOTMATCH
                Return RET_FAILED_USERWARNING
            End If

            ' CStr turns a numeric value into its decimal text. strItemTxt keeps whatever CStr
            ' produced even when the warning below is returned.
            strItemTxt = CStr(rkBase.GetValue(strItemName))
            If strItemTxt = Nothing Then
                ErrorMsg = USER_INFO_VALISNULL
                Return RET_FAILED_USERWARNING
            End If
            Return RET_SUCCESS
        Catch ex As Exception
            ErrorMsg = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
            Return RET_FAILED_SYSTEMERROR
        Finally
            If Not rkBase Is Nothing Then
                rkBase.Close()
            End If
        End Try
    End Function


    Public Function SetRegKeyInt64(ByVal rkPath As String, ByVal strItemName As String, ByVal intItemVal As Int64) As Integer
        Dim rkBase As Microsoft.Win32.RegistryKey
        Dim iPos As Integer
        Dim sBase As String
        Dim sRkPath As String
        ErrorMsg = ""
        Try
            iPos = InStr(rkPath, "\")
            sBase = Mid$(rkPath, 1, iPos - 1)
            sRkPath = Mid$(rkPath, iPos + 1)

            If sBase = HCC Then
                ' The second argument opens the key writable. A key that cannot be opened leaves
                ' rkBase as Nothing, and the write is then skipped (HKEY_LOCAL_MACHINE keys are
                ' created instead).
                rkBase = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(sRkPath, True)
            ElseIf sBase = HCR Then
                rkBase = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sRkPath, True)
            ElseIf sBase = HCU Then
                rkBase = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sRkPath, True)
            ElseIf sBase = HDD Then
                rkBase = Microsoft.Win32.Registry.DynData.OpenSubKey(sRkPath, True)
            ElseIf sBase = HLM Then
                ' CreateSubKey opens the key writable and creates it, along with any missing
                ' parent keys, first. Without rights to HKEY_LOCAL_MACHINE it throws, and the
                ' function returns 2.
                rkBase = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sRkPath)
            ElseIf sBase = HPD Then
                rkBase = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(sRkPath, True)
            ElseIf sBase = HUS Then
                rkBase = Microsoft.Win32.Registry.Users.OpenSubKey(sRkPath, True)
            Else
                ErrorMsg = USER_INFO_ROOTNOTMATCH
                Return RET_FAILED_USERWARNING
            End If

            If Not rkBase Is Nothing Then
                ' SetValue without a value kind stores a Long as a string value, which
                ' GetRegKeyInt64 reads back through CStr and Val.
                rkBase.SetValue(strItemName, intItemVal)
            End If
            ' 0 is returned whether or not a key was opened and written.
            Return RET_SUCCESS
        Catch ex As Exception
            ErrorMsg = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
            Return RET_FAILED_SYSTEMERROR
        Finally
            If Not rkBase Is Nothing Then
                rkBase.Close()
            End If
        End Try
    End Function

    Public Function SetRegKeyString(ByVal rkPath As String, ByVal strItemName As String, ByVal strItemVal As String) As Integer
        Dim rkBase As Microsoft.Win32.RegistryKey
        Dim iPos As Integer
        Dim sBase As String
        Dim sRkPath As String
        ErrorMsg = ""
        Try
            iPos = InStr(rkPath, "\")
            sBase = Mid$(rkPath, 1, iPos - 1)
            sRkPath = Mid$(rkPath, iPos + 1)

            If sBase = HCC Then
                rkBase = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(sRkPath, True)
            ElseIf sBase = HCR Then
                rkBase = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sRkPath, True)
            ElseIf sBase = HCU Then
                rkBase = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sRkPath, True)
            ElseIf sBase = HDD Then
                rkBase = Microsoft.Win32.Registry.DynData.OpenSubKey(sRkPath, True)
            ElseIf sBase = HLM Then
                rkBase = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sRkPath)
            ElseIf sBase = HPD Then
                rkBase = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(sRkPath, True)
            ElseIf sBase = HUS Then
                rkBase = Microsoft.Win32.Registry.Users.OpenSubKey(sRkPath, True)
            Else
                ErrorMsg = USER_INFO_ROOTNOTMATCH
                Return RET_FAILED_USERWARNING
            End If

            If Not rkBase Is Nothing Then
                ' A String is stored as a plain string value. If strItemVal is Nothing, SetValue
                ' throws and the function returns 2.
                rkBase.SetValue(strItemName, strItemVal)
            End If
            Return RET_SUCCESS
        Catch ex As Exception
            ErrorMsg = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
            Return RET_FAILED_SYSTEMERROR
        Finally
            If Not rkBase Is Nothing Then
                rkBase.Close()
            End If
        End Try
    End Function

End Class
