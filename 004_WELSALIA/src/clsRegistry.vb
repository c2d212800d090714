Option Explicit On

Imports Microsoft.Win32

''' <summary>
''' Reads and writes single Int32 or string values under a path of the form "ROOT\sub\key", where
''' ROOT is one of the seven hive names below. Each Get/Set method returns 0, 1 or 2 and stores its
''' failure text in ErrorMessage.
''' </summary>
Public Class clsRegistry
	''' <summary>
	''' Cleared at the start of each Get/Set method. It holds a USER_INFO text for a result of 1, or
	''' "Exception: Source:Message" for 2; CreatRegistrySubKey does not set it.
	''' </summary>
	Private ErrorMsg As String

    '定义常数
    '为函数返回值定义的常数
    Private Const RET_SUCCESS As Integer = 0                    '没有错误时，返回的值
    Private Const RET_FAILED_USERWARNING As Integer = 1        '出现“用户警告”时，返回的值
    Private Const RET_FAILED_SYSTEMERROR As Integer = 2        '出现“系统通用错误”时，返回的值

    '为错误信息定义的常数
    Private Const USER_INFO_VALISNULL As String = "THE ITEM VAL IS NULL."     '用户信息：INI方式 - 表示给定的AppName/KeyName下的内容为空
    Private Const USER_INFO_ROOTNOTMATCH As String = "BASE ROOT NOT EXIST."     '用户信息：注册表方式 - 表示注册表未找到
    Private Const USER_INFO_ITEMNOTEXIST As String = "REG ITEM NOT EXIST."     '用户信息：注册表方式 - 表示Key未找到
    Private Const SYS_ERR_EXCEPTION As String = "Exception: {0}"

	'为注册表根定义的常数（注：字符串类型）
	Private Const HCR As String = "HKEY_CLASSES_ROOT"
	Private Const HCC As String = "HKEY_CURRENT_CONFIG"
	Private Const HCU As String = "HKEY_CURRENT_USER"
	Private Const HDD As String = "HKEY_DYN_DATA"
	Private Const HLM As String = "HKEY_LOCAL_MACHINE"
	Private Const HPD As String = "HKEY_PERFORMANCE_DATA"
	Private Const HUS As String = "HKEY_USERS"

	'添加Registry表达（实现：分开读和写）
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = ErrorMsg
		End Get
	End Property

	''' <summary>
	''' Opens the key read-only and returns the value through intItemVal. intItemVal is set to 0
	''' first, so every failure leaves it at 0.
	''' </summary>
	Public Function GetRegKeyInt32(ByVal rkPath As String, ByVal strItemName As String, ByRef intItemVal As Integer) As Integer
		Dim strSubKey As String, rkSection As String, regKey As RegistryKey, intDotPos As Integer

		ErrorMsg = ""
		intItemVal = 0
		Try
			'获取rkPath向量中每一个元素的值
			intDotPos = InStr(rkPath, "\")
			rkSection = Mid(rkPath, 1, intDotPos - 1)
			strSubKey = Mid(rkPath, intDotPos + 1)
			' A root with no match returns 1 before any key is opened. regKey is then still
			' Nothing, so the Finally block skips Close.
			If rkSection = HCC Then
				regKey = Registry.CurrentConfig.OpenSubKey(strSubKey)
			ElseIf rkSection = HCR Then
				regKey = Registry.ClassesRoot.OpenSubKey(strSubKey)
			ElseIf rkSection = HCU Then
				regKey = Registry.CurrentUser.OpenSubKey(strSubKey)
			ElseIf rkSection = HDD Then
				regKey = Registry.DynData.OpenSubKey(strSubKey)
			ElseIf rkSection = HLM Then
				regKey = Registry.LocalMachine.OpenSubKey(strSubKey)
			ElseIf rkSection = HPD Then
				regKey = Registry.PerformanceData.OpenSubKey(strSubKey)
			ElseIf rkSection = HUS Then
				regKey = Registry.Users.OpenSubKey(strSubKey)
			Else
				ErrorMsg = USER_INFO_ROOTNOTMATCH
				Return RET_FAILED_USERWARNING
			End If


			'如果未打开，则返回“用户警告”错误
			If regKey Is Nothing Then
				ErrorMsg = USER_INFO_ITEMNOTEXIST
				Return RET_FAILED_USERWARNING
			End If

			' GetValue returns an Object. A missing value name yields Nothing, which converts to 0
			' and still returns 0; a value that cannot convert to Integer throws and returns 2.
			intItemVal = regKey.GetValue(strItemName)
		Catch ex As System.Exception
			ErrorMsg = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
			Return RET_FAILED_SYSTEMERROR
		Finally
			If Not regKey Is Nothing Then
				regKey.Close()
			End If
		End Try


		Return RET_SUCCESS
	End Function

	''' <summary>
	''' Uses the same path split and read-only open as GetRegKeyInt32 but returns the value as text;
	''' strItemVal is "" on every failure.
	''' </summary>
	Public Function GetRegKeyString(ByVal rkPath As String, ByVal strItemName As String, ByRef strItemVal As String) As Integer
		Dim strSubKey As String, rkSection As String, regKey As RegistryKey, intDotPos As Integer

		ErrorMsg = ""
		strItemVal = ""
		Try
			'获取rkPath向量中每一个元素的值
			intDotPos = InStr(rkPath, "\")
			rkSection = Mid(rkPath, 1, intDotPos - 1)
			strSubKey = Mid(rkPath, intDotPos + 1)
			If rkSection = HCC Then
				regKey = Registry.CurrentConfig.OpenSubKey(strSubKey)
			ElseIf rkSection = HCR Then
				regKey = Registry.ClassesRoot.OpenSubKey(strSubKey)
			ElseIf rkSection = HCU Then
				regKey = Registry.CurrentUser.OpenSubKey(strSubKey)
			ElseIf rkSection = HDD Then
				regKey = Registry.DynData.OpenSubKey(strSubKey)
			ElseIf rkSection = HLM Then
				regKey = Registry.LocalMachine.OpenSubKey(strSubKey)
			ElseIf rkSection = HPD Then
				regKey = Registry.PerformanceData.OpenSubKey(strSubKey)
			ElseIf rkSection = HUS Then
				regKey = Registry.Users.OpenSubKey(strSubKey)
			Else
				ErrorMsg = USER_INFO_ROOTNOTMATCH
				Return RET_FAILED_USERWARNING
			End If


			'如果未打开，则返回“用户警告”错误
			If regKey Is Nothing Then
				ErrorMsg = USER_INFO_ITEMNOTEXIST
				Return RET_FAILED_USERWARNING
			End If

			' A DWORD value converts to its decimal text. Comparing a string with Nothing through
			' = treats Nothing as "", so both a missing value and an empty string return 1 with
			' USER_INFO_VALISNULL.
			strItemVal = regKey.GetValue(strItemName)
			If strItemVal = Nothing Then
				ErrorMsg = USER_INFO_VALISNULL
				Return RET_FAILED_USERWARNING
			End If
		Catch ex As System.Exception
			ErrorMsg = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
			Return RET_FAILED_SYSTEMERROR
		Finally
			If Not regKey Is Nothing Then
				regKey.Close()
			End If
		End Try


		Return RET_SUCCESS
	End Function

	''' <summary>
	''' Opens the subkey for writing, or creates it, along with any missing parent keys, when the
	''' open gives Nothing. SetValue with an Integer stores a DWORD. Denied access throws and
	''' returns 2.
	''' </summary>
	Public Function SetRegKeyInt32(ByVal rkPath As String, ByVal strItemName As String, ByVal intItemVal As Integer) As Integer
		Dim strSubKey As String, rkSection As String, regkey As RegistryKey, intDotPos As Integer

		ErrorMsg = ""
		Try
			'获取rkPath向量中每一个元素的值
			intDotPos = InStr(rkPath, "\")
			rkSection = Mid(rkPath, 1, intDotPos - 1)
			strSubKey = Mid(rkPath, intDotPos + 1)
			If rkSection = HCC Then
				regkey = Registry.CurrentConfig.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.CurrentConfig.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HCR Then
				regkey = Registry.ClassesRoot.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.ClassesRoot.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HCU Then
				regkey = Registry.CurrentUser.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.CurrentUser.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HDD Then
				regkey = Registry.DynData.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.DynData.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HLM Then
				regkey = Registry.LocalMachine.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.LocalMachine.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HPD Then
				regkey = Registry.PerformanceData.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.PerformanceData.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HUS Then
				regkey = Registry.Users.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.Users.CreateSubKey(strSubKey)
				End If
			Else
				ErrorMsg = USER_INFO_ROOTNOTMATCH
				Return RET_FAILED_USERWARNING
			End If

			' Nothing here means CreateSubKey also failed to produce a key, which is reported as
			' 1.
			If Not regkey Is Nothing Then
				regkey.SetValue(strItemName, intItemVal)
				Return RET_SUCCESS
			Else
				ErrorMsg = USER_INFO_ITEMNOTEXIST
				Return RET_FAILED_USERWARNING
			End If
		Catch ex As System.Exception
			ErrorMsg = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
			Return RET_FAILED_SYSTEMERROR
		Finally
			If Not regkey Is Nothing Then
				regkey.Close()
			End If
		End Try
	End Function

	''' <summary>
	''' Same open-or-create steps as SetRegKeyInt32, but strItemVal is written as a string value.
	''' </summary>
	Public Function SetRegKeyString(ByVal rkPath As String, ByVal strItemName As String, ByVal strItemVal As String) As Integer
		Dim strSubKey As String, rkSection As String, regkey As RegistryKey, intDotPos As Integer

		ErrorMsg = ""
		Try
			'获取rkPath向量中每一个元素的值
			intDotPos = InStr(rkPath, "\")
			rkSection = Mid(rkPath, 1, intDotPos - 1)
			strSubKey = Mid(rkPath, intDotPos + 1)
			If rkSection = HCC Then
				regkey = Registry.CurrentConfig.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.CurrentConfig.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HCR Then
				regkey = Registry.ClassesRoot.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.ClassesRoot.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HCU Then
				regkey = Registry.CurrentUser.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.CurrentUser.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HDD Then
				regkey = Registry.DynData.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.DynData.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HLM Then
				regkey = Registry.LocalMachine.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.LocalMachine.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HPD Then
				regkey = Registry.PerformanceData.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.PerformanceData.CreateSubKey(strSubKey)
				End If
			ElseIf rkSection = HUS Then
				regkey = Registry.Users.OpenSubKey(strSubKey, True)
				If regkey Is Nothing Then
					regkey = Registry.Users.CreateSubKey(strSubKey)
				End If
			Else
				ErrorMsg = USER_INFO_ROOTNOTMATCH
				Return RET_FAILED_USERWARNING
			End If

			If Not regkey Is Nothing Then
				regkey.SetValue(strItemName, strItemVal)
				Return RET_SUCCESS
			Else
				ErrorMsg = USER_INFO_ITEMNOTEXIST
				Return RET_FAILED_USERWARNING
			End If
		Catch ex As System.Exception
			ErrorMsg = String.Format(SYS_ERR_EXCEPTION, ex.Source + ":" + ex.Message)
			Return RET_FAILED_SYSTEMERROR
		Finally
			If Not regkey Is Nothing Then
				regkey.Close()
			End If
		End Try
	End Function

	''' <summary>
	''' Opens a fixed key under HKEY_CURRENT_USER for writing, creating it when absent, and closes
	''' it at once. Returns 0 if the key was opened or created and 1 otherwise. Registry exceptions
	''' are not caught here and reach the caller.
	''' </summary>
	Public Function CreatRegistrySubKey() As Integer
		Dim rkKey As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\TestApp\\1.0", True)

		If rkKey Is Nothing Then
			rkKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\\Microsoft\\TestApp\\1.0")

		End If
		If Not rkKey Is Nothing Then
			rkKey.Close()
			Return RET_SUCCESS
		End If
		Return RET_FAILED_USERWARNING

	End Function
End Class
