''' <summary>
''' Tools > Options: the template folder (G_RegInfo.strTplSavePath), kept in the registry by
''' WriteToReg when the main window closes.
''' </summary>
Public Class frmOption

    Private Sub frmOption_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtTplPath.Text = G_RegInfo.strTplSavePath
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dlg As New System.Windows.Forms.FolderBrowserDialog
        dlg.SelectedPath = txtTplPath.Text
        If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            txtTplPath.Text = dlg.SelectedPath
        End If
        dlg.Dispose()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        G_RegInfo.strTplSavePath = RTrim(txtTplPath.Text)
    End Sub

End Class
