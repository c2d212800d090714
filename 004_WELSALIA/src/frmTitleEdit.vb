' A dialog for editing a single name. The parameterised constructor puts the name into txtName and
' sets the window caption. Clicking btnOK replaces the stored name with the edited text, so
' TitleName returns it; otherwise TitleName keeps the name passed in.
Partial Public Class frmTitleEdit
    Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub


#End Region

    Dim m_strName As String
    Dim m_TblId As Guid
    Dim m_intEvaluateMode As Integer

    Public Sub New(ByVal strName As String, ByVal intEvaluateMode As Integer, ByVal strText As String)
        MyBase.New()
        InitializeComponent()
        m_strName = strName
        txtName.Text = m_strName
        Me.Text = strText
        m_intEvaluateMode = intEvaluateMode
    End Sub

    Public ReadOnly Property TitleName() As String
        Get
            Return m_strName
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only trailing spaces are removed; leading ones are kept.
        m_strName = RTrim(txtName.Text)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    End Sub

End Class
