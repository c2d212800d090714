' Shows the about form and appends basDBio.G_RegInfo.strVersion to the version label when that
' text is not empty.
Option Strict On
Option Explicit On 

Public Class frmAbout

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器要求此调用。
        InitializeComponent()

        'InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If basDBio.G_RegInfo.strVersion <> "" Then
            lblVer.Text = lblVer.Text & basDBio.G_RegInfo.strVersion
        End If
    End Sub
End Class
