<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCNHSetting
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
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtCNH_JG As System.Windows.Forms.TextBox
    Friend WithEvents txtCNH_BM As System.Windows.Forms.TextBox
    Friend WithEvents txtCNH_WTF As System.Windows.Forms.TextBox
    Friend WithEvents txtCNH_PGMD As System.Windows.Forms.TextBox
    Friend WithEvents dtpPI_cnh As System.Windows.Forms.DateTimePicker

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的。
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCNHSetting))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtCNH_JG = New System.Windows.Forms.TextBox
        Me.txtCNH_BM = New System.Windows.Forms.TextBox
        Me.txtCNH_WTF = New System.Windows.Forms.TextBox
        Me.txtCNH_PGMD = New System.Windows.Forms.TextBox
        Me.dtpPI_cnh = New System.Windows.Forms.DateTimePicker
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(288, 184)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取消"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(200, 184)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 22)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "生成"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 21)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "评估机构全称"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 21)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "评估确认部门"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 21)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "评估委托方"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 21)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "评 估 目 的"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 21)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "打 印 日 期"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCNH_JG
        '
        Me.txtCNH_JG.BackColor = System.Drawing.SystemColors.Window
        Me.txtCNH_JG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCNH_JG.Enabled = False
        Me.txtCNH_JG.Location = New System.Drawing.Point(112, 16)
        Me.txtCNH_JG.Name = "txtCNH_JG"
        Me.txtCNH_JG.Size = New System.Drawing.Size(184, 21)
        Me.txtCNH_JG.TabIndex = 13
        Me.txtCNH_JG.Text = ""
        '
        'txtCNH_BM
        '
        Me.txtCNH_BM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCNH_BM.Location = New System.Drawing.Point(112, 48)
        Me.txtCNH_BM.Name = "txtCNH_BM"
        Me.txtCNH_BM.Size = New System.Drawing.Size(184, 21)
        Me.txtCNH_BM.TabIndex = 14
        Me.txtCNH_BM.Text = ""
        '
        'txtCNH_WTF
        '
        Me.txtCNH_WTF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCNH_WTF.Location = New System.Drawing.Point(112, 80)
        Me.txtCNH_WTF.Name = "txtCNH_WTF"
        Me.txtCNH_WTF.Size = New System.Drawing.Size(184, 21)
        Me.txtCNH_WTF.TabIndex = 15
        Me.txtCNH_WTF.Text = ""
        '
        'txtCNH_PGMD
        '
        Me.txtCNH_PGMD.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCNH_PGMD.Location = New System.Drawing.Point(112, 112)
        Me.txtCNH_PGMD.Name = "txtCNH_PGMD"
        Me.txtCNH_PGMD.Size = New System.Drawing.Size(184, 21)
        Me.txtCNH_PGMD.TabIndex = 16
        Me.txtCNH_PGMD.Text = ""
        '
        'dtpPI_cnh
        '
        Me.dtpPI_cnh.Location = New System.Drawing.Point(112, 144)
        Me.dtpPI_cnh.MinDate = New Date(1890, 1, 1, 0, 0, 0, 0)
        Me.dtpPI_cnh.Name = "dtpPI_cnh"
        Me.dtpPI_cnh.Size = New System.Drawing.Size(112, 21)
        Me.dtpPI_cnh.TabIndex = 17
        Me.dtpPI_cnh.Value = New Date(2009, 7, 24, 0, 0, 0, 0)
        '
        'frmCNHSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(386, 223)
        Me.Controls.Add(Me.dtpPI_cnh)
        Me.Controls.Add(Me.txtCNH_PGMD)
        Me.Controls.Add(Me.txtCNH_WTF)
        Me.Controls.Add(Me.txtCNH_BM)
        Me.Controls.Add(Me.txtCNH_JG)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCNHSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "承诺函参数设置"
        Me.ResumeLayout(False)

    End Sub

End Class
