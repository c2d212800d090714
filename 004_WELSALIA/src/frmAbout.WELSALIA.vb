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
End Class
