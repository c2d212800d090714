Partial Class frmTemChoice
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lbTem As System.Windows.Forms.ListBox
    Friend WithEvents cmbOK As System.Windows.Forms.Button
    Friend WithEvents cmbCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTemChoice))
        Me.lbTem = New System.Windows.Forms.ListBox
        Me.cmbOK = New System.Windows.Forms.Button
        Me.cmbCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbTem
        '
        Me.lbTem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbTem.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbTem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbTem.HorizontalScrollbar = True
        Me.lbTem.ItemHeight = 12
        Me.lbTem.Location = New System.Drawing.Point(10, 20)
        Me.lbTem.Name = "lbTem"
        Me.lbTem.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbTem.Size = New System.Drawing.Size(377, 146)
        Me.lbTem.TabIndex = 1
        '
        'cmbOK
        '
        Me.cmbOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmbOK.Enabled = False
        Me.cmbOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbOK.Location = New System.Drawing.Point(205, 198)
        Me.cmbOK.Name = "cmbOK"
        Me.cmbOK.Size = New System.Drawing.Size(96, 24)
        Me.cmbOK.TabIndex = 3
        Me.cmbOK.Text = "生成文档(&O)"
        '
        'cmbCancel
        '
        Me.cmbCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmbCancel.CausesValidation = False
        Me.cmbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmbCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbCancel.Location = New System.Drawing.Point(311, 198)
        Me.cmbCancel.Name = "cmbCancel"
        Me.cmbCancel.Size = New System.Drawing.Size(96, 24)
        Me.cmbCancel.TabIndex = 4
        Me.cmbCancel.Text = "取消(&C)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbTem)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(398, 178)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "模板列表"
        '
        'frmTemChoice
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(415, 230)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmbOK)
        Me.Controls.Add(Me.cmbCancel)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTemChoice"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "模板选择"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
