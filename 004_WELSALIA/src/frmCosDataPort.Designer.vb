Partial Class frmCosDataPort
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
    Friend WithEvents clbSelCosTB As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ckbSelAll As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCosDataPort))
        Me.clbSelCosTB = New System.Windows.Forms.CheckedListBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ckbSelAll = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'clbSelCosTB
        '
        Me.clbSelCosTB.Location = New System.Drawing.Point(10, 10)
        Me.clbSelCosTB.Name = "clbSelCosTB"
        Me.clbSelCosTB.Size = New System.Drawing.Size(312, 228)
        Me.clbSelCosTB.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(163, 248)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(248, 248)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消(&C)"
        '
        'ckbSelAll
        '
        Me.ckbSelAll.Location = New System.Drawing.Point(10, 248)
        Me.ckbSelAll.Name = "ckbSelAll"
        Me.ckbSelAll.Size = New System.Drawing.Size(56, 24)
        Me.ckbSelAll.TabIndex = 3
        Me.ckbSelAll.Text = "全选"
        '
        'frmCosDataPort
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(335, 280)
        Me.Controls.Add(Me.ckbSelAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.clbSelCosTB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCosDataPort"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCosDataPort"
        Me.ResumeLayout(False)

    End Sub

End Class
