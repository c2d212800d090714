Partial Class UserLabel
    Inherits System.Windows.Forms.UserControl

#Region " Windows 窗体设计器生成的代码 "

    ' UserControl 重写 Dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer


    ' 注意: 以下过程是 Windows 窗体设计器所必需的
    ' 可以使用 Windows 窗体设计器修改它。  不要
    ' 使用代码编辑器修改它。
    Friend WithEvents labText As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()


        Me.labText = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'labText
        '
        Me.labText.BackColor = System.Drawing.Color.Transparent
        Me.labText.Font = New System.Drawing.Font("宋体", 9, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labText.Location = New System.Drawing.Point(0, 0)
        Me.labText.Name = "labText"
        Me.labText.Size = New System.Drawing.Size(208, 24)
        Me.labText.TabIndex = 1
        Me.labText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UserLabel
        '
        Me.Controls.Add(Me.labText)
        Me.Name = "UserLabel"
        Me.Size = New System.Drawing.Size(208, 24)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
