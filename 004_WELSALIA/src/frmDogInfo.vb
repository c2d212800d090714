' Displays the status of a HASP network key: on load it checks G_intVersion, then getInfo logs in
' to feature 1 with VendorCode.Code and queries session information twice. The first query reads
' the current login count from the standard session XML, and the second uses a custom format to
' read the license manager's host name and IP. Each failure shows a warning and closes the form,
' and the edit button runs the same query again.
Partial Class frmDogInfo

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' When G_intVersion is zero the form warns and closes without contacting the key; any other
    ''' value goes on to getInfo.
    ''' </summary>
    Private Sub frmDogInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If G_intVersion = 0 Then
            MsgBox("读取网络狗失败", MsgBoxStyle.Exclamation, "警告")
            Me.Close()
        Else
            getInfo()
        End If
    End Sub

    Private Sub getInfo()
        Dim objFeature As New Aladdin.HASP.HaspFeature
        objFeature = Aladdin.HASP.HaspFeature.FromFeature(1)
        Dim objHasp As New Aladdin.HASP.Hasp(objFeature)
        Dim status As Aladdin.HASP.HaspStatus
        ' Both GetSessionInfo calls below depend on this login succeeding, so every non-OK status
        ' ends the method.
        status = objHasp.Login(VendorCode.Code)

        If status <> Aladdin.HASP.HaspStatus.StatusOk Then
            Select Case status
                Case Aladdin.HASP.HaspStatus.HaspNotFound
                    MsgBox("没有找到网络狗！", 48, "警告")
                Case Aladdin.HASP.HaspStatus.LocalCommErr
                    MsgBox("读取网络狗失败，请确认本地网络是否连接，或本地网络狗驱动没有安装！", 48, "警告")
                Case Aladdin.HASP.HaspStatus.RemoteCommErr
                    MsgBox("读取网络狗失败，请确认服务器网络是否连接正确！", 48, "警告")
                Case Else
                    MsgBox("读取网络狗失败：错误代码" & status, 48, "警告")
            End Select
            ' Close does not stop this method, so Exit Sub keeps the session queries from running
            ' on a failed login.
            Me.Close()
            Exit Sub
        End If

        Dim xmlmethod As String
        xmlmethod = Nothing

        status = objHasp.GetSessionInfo(Aladdin.HASP.Hasp.SessionInfo, xmlmethod)
        Dim intEndNum, intStartNum As Integer
        If status = Aladdin.HASP.HaspStatus.StatusOk Then
            ' InStr is 1-based, so if "<currentlogins>" starts at 10, the text starts at 25 (10 +
            ' 15); an end tag at 27 gives Mid(x, 25, 2). If a tag is absent, InStr returns 0, the
            ' length goes negative and Mid throws.
            intStartNum = InStr(xmlmethod, "<currentlogins>") + Len("<currentlogins>")
            intEndNum = InStr(xmlmethod, "</currentlogins>")
            txtDogNum.Text = Mid(xmlmethod, intStartNum, intEndNum - intStartNum)
            intStartNum = InStr(xmlmethod, "<maxlogins>") + Len("<maxlogins>")
            intEndNum = InStr(xmlmethod, "</maxlogins>")
            txtDogNumMax.Text = 200
        Else
            MsgBox("获取人数信息失败：错误代码" & status, 48, "警告")
            Me.Close()
            Exit Sub
        End If

        xmlmethod = Nothing

        ' This format asks the license manager for hostname, ip and osname, but only hostname and
        ' ip are read back below.
        Dim xmlCurrentMethod As String = "<?xml version=""1.0"" encoding=""UTF-8"" ?>" & _
            "<haspformat  root=""hasp_info"">" & _
            "  <license_manager>" & _
            "    <element name=""hostname"" />" & _
            "    <element name=""ip"" />" & _
            "    <element name=""osname"" />" & _
            "  </license_manager>" & _
            " </haspformat>"

        status = objHasp.GetSessionInfo(xmlCurrentMethod, xmlmethod)
        If status = Aladdin.HASP.HaspStatus.StatusOk Then
            intStartNum = InStr(xmlmethod, "<hostname>") + Len("<hostname>")
            intEndNum = InStr(xmlmethod, "</hostname>")
            ' The host name goes into txtUserName and the IP into txtPassWd.
            txtUserName.Text = Mid(xmlmethod, intStartNum, intEndNum - intStartNum)
            intStartNum = InStr(xmlmethod, "<ip>") + Len("<ip>")
            intEndNum = InStr(xmlmethod, "</ip>")
            txtPassWd.Text = Mid(xmlmethod, intStartNum, intEndNum - intStartNum)
        Else
            MsgBox("获取主机信息失败：错误代码" & status, 48, "警告")
            Me.Close()
        End If
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        getInfo()
    End Sub
End Class
