''' <summary>
''' Asks whether to continue an import when a sheet has more columns than the data table, since the
''' extra data would be lost. It also records a checkbox state, which the caller reads through
''' blnSame after the dialog closes.
''' </summary>
Public Class frmPrompt

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    ''' <summary>
    ''' The {0} placeholder receives the sheet name passed to the constructor.
    ''' </summary>
    Private Const strlabel As String = "'{0}'Sheet中的列数大于数据表中的列数，如果继续导入则该Sheet中的部分数据将丢失，是否继续？"
    Public Sub New(ByVal strText As String)
        MyBase.New()
        Call InitializeComponent()
        Me.lblText.Text = String.Format(strlabel, strText)
    End Sub
    Private m_blnSimilar As Boolean

    Public ReadOnly Property blnSame() As Boolean
        Get
            Return m_blnSimilar
        End Get
    End Property
    ''' <summary>
    ''' The checkbox and the stored result both start as True, so blnSame reads True even if the
    ''' dialog closes without either button being clicked.
    ''' </summary>
    Private Sub frmPrompt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.chkSimilar.Checked = True
        Me.m_blnSimilar = True
        Me.btnOk.Focus()
    End Sub

    ''' <summary>
    ''' Both buttons copy the checkbox state the same way, so blnSame does not tell which one was
    ''' pressed.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If (chkSimilar.Checked = True) Then
            m_blnSimilar = True
        Else
            m_blnSimilar = False
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If (chkSimilar.Checked = True) Then
            m_blnSimilar = True
        Else
            m_blnSimilar = False
        End If
    End Sub


End Class
