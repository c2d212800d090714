''' <summary>
''' Print dialog form built from its designer layout; the handlers for the two option buttons, the
''' OK button and the info label take no action.
''' </summary>
Public Class frmPrintDialog

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The Handles clause, not the method name, binds this to OptDri0.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptDri0.CheckedChanged

    End Sub


    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptDri1.CheckedChanged

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click

    End Sub

    Private Sub labPtInfo0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labPtInfo0.Click

    End Sub


End Class
