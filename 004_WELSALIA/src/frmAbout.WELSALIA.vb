Partial Class frmAbout
    ''' <summary>
    ''' frmAbout is shared with TableDesigner, where the registry values sit in basDBio; in this
    ''' program they sit in basGlobalVar, so basDBio.G_RegInfo is read from there.
    ''' </summary>
    Private NotInheritable Class basDBio
        Public Shared ReadOnly Property G_RegInfo() As StructRegistryInfo
            Get
                Return basGlobalVar.G_RegInfo
            End Get
        End Property
    End Class

    ''' <summary>The box names this program (its main window's title), where TableDesigner's designer names TableDesigner.</summary>
    Private Sub frmAbout_Load_WELSALIA(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "关于资产评估系统"
        Label1.Text = "资产评估系统"
    End Sub
End Class
