Partial Class frmSysLock
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '必需的 Windows 窗体设计器变量
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents btnLock As System.Windows.Forms.Button
    Friend WithEvents rball As System.Windows.Forms.RadioButton
    Friend WithEvents rbzm As System.Windows.Forms.RadioButton
    Friend WithEvents gbxPrjLock As System.Windows.Forms.GroupBox
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSysLock))
        Me.rball = New System.Windows.Forms.RadioButton
        Me.rbzm = New System.Windows.Forms.RadioButton
        Me.btnLock = New System.Windows.Forms.Button
        Me.gbxPrjLock = New System.Windows.Forms.GroupBox
        Me.btnAbort = New System.Windows.Forms.Button
        Me.gbxPrjLock.SuspendLayout()
        Me.SuspendLayout()
        '
        'rball
        '
        Me.rball.Location = New System.Drawing.Point(120, 27)
        Me.rball.Name = "rball"
        Me.rball.Size = New System.Drawing.Size(80, 24)
        Me.rball.TabIndex = 6
        Me.rball.Text = "全部保护"
        '
        'rbzm
        '
        Me.rbzm.Location = New System.Drawing.Point(20, 27)
        Me.rbzm.Name = "rbzm"
        Me.rbzm.Size = New System.Drawing.Size(80, 24)
        Me.rbzm.TabIndex = 5
        Me.rbzm.Text = "账面保护"
        '
        'btnLock
        '
        Me.btnLock.Location = New System.Drawing.Point(73, 88)
        Me.btnLock.Name = "btnLock"
        Me.btnLock.Size = New System.Drawing.Size(70, 24)
        Me.btnLock.TabIndex = 4
        Me.btnLock.Text = "加锁"
        '
        'gbxPrjLock
        '
        Me.gbxPrjLock.Controls.Add(Me.rbzm)
        Me.gbxPrjLock.Controls.Add(Me.rball)
        Me.gbxPrjLock.Location = New System.Drawing.Point(10, 7)
        Me.gbxPrjLock.Name = "gbxPrjLock"
        Me.gbxPrjLock.Size = New System.Drawing.Size(214, 71)
        Me.gbxPrjLock.TabIndex = 7
        Me.gbxPrjLock.TabStop = False
        Me.gbxPrjLock.Text = "请选择保护方式"
        '
        'btnAbort
        '
        Me.btnAbort.Location = New System.Drawing.Point(153, 88)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(70, 24)
        Me.btnAbort.TabIndex = 7
        Me.btnAbort.Text = "取消"
        '
        'frmSysLock
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(233, 123)
        Me.Controls.Add(Me.gbxPrjLock)
        Me.Controls.Add(Me.btnLock)
        Me.Controls.Add(Me.btnAbort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSysLock"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "项目保护"
        Me.gbxPrjLock.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
