''' <summary>
''' Template picker: lists the .tpl files of the template folder. New(True) or New() opens,
''' New(False) picks a template to delete. GetTPLName gives the full path of the chosen file.
''' Shared by TableDesigner and WELSALIA (linked there); the program sets TemplatePath to its
''' own template folder, else the Template folder under the current directory is used. Paths
''' are joined with "\" as the programs' own code does.
''' </summary>
Public Class frmOpenTPL

    Public Shared TemplatePath As String

    Private m_strTPLName As String = ""
    Private m_strFolder As String

    Public Sub New()
        Me.New(True)
    End Sub

    Public Sub New(ByVal blnOpen As Boolean)
        MyBase.New()
        InitializeComponent()
        If Not blnOpen Then
            Me.Text = "删除模版"
            btnOk.Text = "删除"
        End If
        m_strFolder = TemplatePath
        If m_strFolder Is Nothing OrElse m_strFolder.Trim() = "" Then
            m_strFolder = System.Environment.CurrentDirectory & "\Template"
        End If
        lblPath.Text = m_strFolder
        If System.IO.Directory.Exists(m_strFolder) Then
            Dim strFiles() As String = System.IO.Directory.GetFiles(m_strFolder, "*.tpl")
            Array.Sort(strFiles)
            For Each strFile As String In strFiles
                lstTPL.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strFile))
            Next
        End If
        If lstTPL.Items.Count > 0 Then lstTPL.SelectedIndex = 0
        btnOk.Enabled = lstTPL.Items.Count > 0
    End Sub

    Public Function GetTPLName() As String
        Return m_strTPLName
    End Function

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If lstTPL.SelectedIndex < 0 Then Exit Sub
        m_strTPLName = m_strFolder.TrimEnd("\"c) & "\" & lstTPL.SelectedItem.ToString() & ".tpl"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub lstTPL_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTPL.DoubleClick
        btnOk.PerformClick()
    End Sub

End Class
