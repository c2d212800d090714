' Asks for a template name, checks it, and copies the standard Word template into the folder given
' to the constructor under that name. cmdOK_Click clears m_bClose when a check fails, and the
' Closing handler reads that flag to keep the dialog open. The caller reads FileName after the
' dialog returns OK.
Imports System.IO
Public Class frmNewDocTemplate
    Inherits System.Windows.Forms.Form

    Private Const USW_PISNO_IS_NOT_VALID As String = "模板名称中含有非法字符！不能包含 /\" & Chr(34) & "|*<>:;? "
    Private Const USW_PISNO_IS_NULL As String = "模板名称不能为空！"
    Private Const USW_PISNO_HAS_EXISTED As String = "该模板名称已经存在！"

    Private m_bClose As Boolean = True
    ''' <summary>
    ''' Holds only the file name with its ".doc" extension, without the folder. It is empty if the
    ''' copy failed.
    ''' </summary>
    Private m_strFileName As String
    Private m_strPath As String

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Public Sub New(ByVal strPath As String)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' This is the target folder for the new template, combined with the entered name.
        m_strPath = strPath
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim invalidChars() As Char = {"/"c, "\"c, "|"c, "*"c, ";"c, ":"c, "<"c, ">"c, "?"c, """"c}
        m_bClose = True
        ' RTrim removes trailing spaces only, so a name made only of spaces becomes "" and fails
        ' the empty check below.
        Dim strName As String = RTrim(txtTemplateName.Text)

        '1. 该方案名称是否为合法的文件名
        If strName.IndexOfAny(invalidChars) <> -1 Then
            MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text)
            txtTemplateName.SelectAll()
            txtTemplateName.Select()
            m_bClose = False
        End If
        '2. 该方案名称不能为空
        If strName = "" Then
            MsgBox(USW_PISNO_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
            txtTemplateName.Select()
            m_bClose = False
        End If
        '3. 该文档模板名称是否已经存在
        Dim strTemplateName As String
        If m_bClose Then
            ' For example, folder "C:\T" and name "A" give "C:\T\A.doc".
            strTemplateName = Path.Combine(m_strPath, strName & ".doc")
            If File.Exists(strTemplateName) Then
                MsgBox(USW_PISNO_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
                txtTemplateName.SelectAll()
                txtTemplateName.Select()
                m_bClose = False
            End If
        End If
        '创建模板
        If m_bClose Then
            Try
                ' File.Copy does not overwrite here, so a file created after the existence check
                ' makes it throw.
                File.Copy(Path.Combine(G_RegInfo.strTemplatePath, "标准模板.doc"), strTemplateName)
                '记录
                m_strFileName = strName & ".doc"
            Catch ex As Exception
                ' DialogResult is still OK after a failed copy, so an empty FileName is the only
                ' sign of failure.
                m_strFileName = ""
            End Try
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return m_strFileName
        End Get
    End Property

    Private Sub frmNewDocTemplate_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' cmdOK_Click sets DialogResult only after its checks (Mono raises the close events as soon
        ' as DialogResult is set); false m_bClose, left by a rejected name, cancels one close.
        e.Cancel = Not m_bClose
        ' The flag is reset so that the next close attempt goes through.
        m_bClose = True
    End Sub
End Class
