Partial Class frmConvertProcess
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows Form 设计器所必需的

    '可以使用 Windows Form 设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents labConvert As System.Windows.Forms.Label
    Friend WithEvents pbPercent As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConvertProcess))
        Me.labConvert = New System.Windows.Forms.Label
        Me.pbPercent = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'labConvert
        '
        Me.labConvert.Location = New System.Drawing.Point(16, 16)
        Me.labConvert.Name = "labConvert"
        Me.labConvert.Size = New System.Drawing.Size(384, 40)
        Me.labConvert.TabIndex = 0
        Me.labConvert.Text = "Label1"
        '
        'pbPercent
        '
        Me.pbPercent.Location = New System.Drawing.Point(16, 63)
        Me.pbPercent.Name = "pbPercent"
        Me.pbPercent.Size = New System.Drawing.Size(384, 12)
        Me.pbPercent.TabIndex = 1
        '
        'frmConvertProcess
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(416, 88)
        Me.ControlBox = False
        Me.Controls.Add(Me.pbPercent)
        Me.Controls.Add(Me.labConvert)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConvertProcess"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel 变换"
        Me.ResumeLayout(False)

    End Sub

End Class
