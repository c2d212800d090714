''' <summary>
''' A modal dialog that either changes the project password (style 1) or checks a typed password
''' against the expected one (style 2). The constructor records the style and an optional expected
''' password. On Load, FormInit shows one or two entry boxes, and DataLoad reads the stored password
''' from the project table when none was passed in. OK either saves the new password through
''' basDBInOut.SavePrj or compares the input, and any failure clears m_bClose so that the Closing
''' handler keeps the dialog open.
''' </summary>
Public Class frmPassword
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private Const PASSWORD_EDIT As String = "密码:"
    Private Const PASSWORD_INPUT As String = "请输入密码:"
    Private Const PASSWORD_ERROR As String = "密码输入错误,请重新输入!"
    Private Const PASSWORD_NOT_SAME As String = "两次密码输入不一致,请重新输入!"
    Private Const PASSWORD_SUCCESS As String = "密码修改成功!"
    Private Const PASSWORD_FAILED As String = "密码修改失败!"

#End Region
    ''' <summary>
    ''' A one-shot flag: when a failed OK sets it to False, only the next close attempt is
    ''' cancelled, and Closing then resets it to True.
    ''' </summary>
    Private m_bClose As Boolean
    Private m_bOK As Boolean
    Private m_dtPrj As DataTable
    Private m_intStyle As Integer
    Private m_strOldPassword As String

    Sub New(ByVal intStyle As Integer, Optional ByVal strPassword As String = "")
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        m_intStyle = intStyle
        m_bClose = True
        m_bOK = False
        m_strOldPassword = strPassword
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Select Case m_intStyle
            Case 1 '修改密码
                ' Both boxes are trimmed before comparing, and the trimmed value is what gets
                ' stored.
                If Trim(txtNew1.Text) <> Trim(txtNew2.Text) Then
                    MsgBox(PASSWORD_NOT_SAME, MsgBoxStyle.OKOnly, Me.Text)
                    txtNew1.Select()
                    m_bClose = False
                    Exit Sub
                End If
                ' The old value is kept so the shared row can be restored if the save returns
                ' nonzero; AcceptChanges runs only when the save returns 0.
                Dim objOldPassword As Object = m_dtPrj.Rows(0).Item("PIPassword")
                m_dtPrj.Rows(0).Item("PIPassword") = Trim(txtNew1.Text)
                If basDBInOut.SavePrj(basGlobalVar.G_ProjectFileName, m_dtPrj) = 0 Then
                    m_dtPrj.AcceptChanges()
                Else
                    m_dtPrj.Rows(0).Item("PIPassword") = objOldPassword
                    MsgBox(PASSWORD_FAILED, MsgBoxStyle.OKOnly, Me.Text)
                    m_bClose = False
                    Exit Sub
                End If
            Case 2 '输入密码
                ' The typed text is trimmed, but a password passed to the constructor is compared
                ' exactly as given.
                If Trim(txtNew1.Text) <> m_strOldPassword Then
                    MsgBox(PASSWORD_ERROR, MsgBoxStyle.OKOnly, Me.Text)
                    txtNew1.Select()
                    m_bClose = False
                    Exit Sub
                End If
        End Select
        m_bClose = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frmPassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormInit()
        DataLoad()
    End Sub
    Private Sub DataLoad()
        ' Row 0 of INF_ProjectInf is read only when no password was supplied. Style 1 uses the
        ' table already loaded in G_DataSet, while other styles load it from the project file and
        ' disable OK if that load returns nonzero.
        If m_strOldPassword = "" Then
            If m_intStyle = 1 Then
                m_dtPrj = basGlobalVar.G_DataSet.Tables("INF_ProjectInf")
            Else
                m_dtPrj = New DataTable
                If basDBInOut.GetOneTableData(basGlobalVar.G_ProjectFileName, m_dtPrj, "INF_ProjectInf") <> 0 Then
                    btnOk.Enabled = False
                    Exit Sub
                End If
            End If
            m_strOldPassword = Trim(basCommon.CString(m_dtPrj.Rows(0).Item("PIPassword"), ""))
        End If
    End Sub

    Private Sub FormInit()
        Select Case m_intStyle
            Case 1 '修改密码
                labNew1.Visible = True
                labNew2.Visible = True
                txtNew1.Visible = True
                txtNew2.Visible = True
                labNew1.Text = PASSWORD_EDIT
            Case 2 '输入密码
                labNew1.Visible = True
                labNew2.Visible = False
                txtNew1.Visible = True
                txtNew2.Visible = False
                labNew1.Text = PASSWORD_INPUT
        End Select
    End Sub

    Private Sub frmPassword_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling here blocks the DialogResult close after a failed check.
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub

End Class
