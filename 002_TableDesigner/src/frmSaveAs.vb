Public Class frmSaveAs

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_strOldTEUName As String
    Private m_strNewTEUName As String

    ''' <summary>
    ''' Closing is cancelled while this is False. btnOk_Click closes the form with DialogResult OK only
    ''' after its checks pass (Mono raises the close events as soon as DialogResult is set).
    ''' </summary>
    Private m_bClose As Boolean

    Private Const USW_TENM_HAS_EXISTED As String = "该模版名称已经存在！"
    Private Const USW_TENM_IS_NULL As String = "模版名称不能为空！或与原模版名称重复！"
    Private Const USW_TENM_IS_INVALID As String = "该模版名称含有非法字符！"

    Public WriteOnly Property OldTEUName() As String
        Set(ByVal Value As String)
            m_strOldTEUName = Value
        End Set
    End Property

    Public ReadOnly Property NewTEUName() As String
        Get
            Return m_strNewTEUName
        End Get
    End Property

    Private Sub frmSaveAs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set OldTEUName before showing the form. The box starts with that name, so pressing OK
        ' without a change is refused.
        txtNewTENM.Text = RTrim(m_strOldTEUName)
        m_bClose = True
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' A name is rejected if it is blank, equal to the old name after RTrim, already existing,
        ' or failing CheckFullPath, checked in that order. NewTEUName is set only when every check
        ' passes.
        If RTrim(txtNewTENM.Text) = "" Or RTrim(txtNewTENM.Text) = RTrim(m_strOldTEUName) Then
            MsgBox(USW_TENM_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
            m_bClose = False
            txtNewTENM.Focus()
            txtNewTENM.SelectAll()
            Exit Sub
        End If

        If IsTEUNameExist(RTrim(txtNewTENM.Text)) Then
            MsgBox(USW_TENM_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
            txtNewTENM.Focus()
            txtNewTENM.SelectAll()
            m_bClose = False
            Exit Sub
        End If

        If Not CheckFullPath(RTrim(txtNewTENM.Text)) Then
            MsgBox(USW_TENM_IS_INVALID, MsgBoxStyle.Exclamation, Me.Text)
            txtNewTENM.Focus()
            txtNewTENM.SelectAll()
            m_bClose = False
            Exit Sub
        End If

        m_strNewTEUName = RTrim(txtNewTENM.Text)

        m_bClose = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmSaveAs_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = Not m_bClose
        ' Reset so the next close, such as Cancel, is not blocked.
        m_bClose = True
    End Sub
End Class
