<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassword
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents labNew1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents txtNew1 As System.Windows.Forms.TextBox
    Friend WithEvents txtNew2 As System.Windows.Forms.TextBox
    Friend WithEvents labNew2 As System.Windows.Forms.Label
    Friend WithEvents gbxPassword As System.Windows.Forms.GroupBox

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPassword))
        Me.txtNew1 = New System.Windows.Forms.TextBox
        Me.labNew1 = New System.Windows.Forms.Label
        Me.txtNew2 = New System.Windows.Forms.TextBox
        Me.labNew2 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.gbxPassword = New System.Windows.Forms.GroupBox
        Me.gbxPassword.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtNew1
        '
        Me.txtNew1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNew1.Location = New System.Drawing.Point(73, 16)
        Me.txtNew1.MaxLength = 8
        Me.txtNew1.Name = "txtNew1"
        Me.txtNew1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNew1.Size = New System.Drawing.Size(176, 21)
        Me.txtNew1.TabIndex = 3
        Me.txtNew1.Text = ""
        '
        'labNew1
        '
        Me.labNew1.Location = New System.Drawing.Point(11, 16)
        Me.labNew1.Name = "labNew1"
        Me.labNew1.Size = New System.Drawing.Size(74, 21)
        Me.labNew1.TabIndex = 2
        Me.labNew1.Text = "密码:"
        Me.labNew1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNew2
        '
        Me.txtNew2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNew2.Location = New System.Drawing.Point(73, 45)
        Me.txtNew2.MaxLength = 8
        Me.txtNew2.Name = "txtNew2"
        Me.txtNew2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNew2.Size = New System.Drawing.Size(176, 21)
        Me.txtNew2.TabIndex = 5
        Me.txtNew2.Text = ""
        '
        'labNew2
        '
        Me.labNew2.Location = New System.Drawing.Point(10, 47)
        Me.labNew2.Name = "labNew2"
        Me.labNew2.Size = New System.Drawing.Size(80, 21)
        Me.labNew2.TabIndex = 4
        Me.labNew2.Text = "密码确认:"
        Me.labNew2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(191, 90)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(103, 90)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 24)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "确定(&O)"
        '
        'gbxPassword
        '
        Me.gbxPassword.Controls.Add(Me.txtNew2)
        Me.gbxPassword.Controls.Add(Me.txtNew1)
        Me.gbxPassword.Controls.Add(Me.labNew2)
        Me.gbxPassword.Controls.Add(Me.labNew1)
        Me.gbxPassword.Location = New System.Drawing.Point(10, 4)
        Me.gbxPassword.Name = "gbxPassword"
        Me.gbxPassword.Size = New System.Drawing.Size(262, 76)
        Me.gbxPassword.TabIndex = 8
        Me.gbxPassword.TabStop = False
        Me.gbxPassword.Text = "请输入密码"
        '
        'frmPassword
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(281, 124)
        Me.Controls.Add(Me.gbxPassword)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPassword"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "项目密码"
        Me.gbxPassword.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
