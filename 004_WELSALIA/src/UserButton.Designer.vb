Partial Public Class UserButton
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents label As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.label = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'label
        '
        Me.label.BackColor = System.Drawing.Color.Transparent
        Me.label.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label.Location = New System.Drawing.Point(0, 0)
        Me.label.Name = "label"
        Me.label.Size = New System.Drawing.Size(88, 24)
        Me.label.TabIndex = 0
        Me.label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UserButton
        '
        Me.Controls.Add(Me.label)
        Me.Name = "UserButton"
        Me.Size = New System.Drawing.Size(88, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
