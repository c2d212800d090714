Partial Class frmParaSetting
    Inherits System.Windows.Forms.Form

#Region " Windows Form 设计器生成的代码 "

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows 窗体设计器所必需的
    Dim components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmParaSetting))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdbyear = New System.Windows.Forms.RadioButton
        Me.rdblimityear = New System.Windows.Forms.RadioButton
        Me.txtlimited = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtyuce = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rdbCash = New System.Windows.Forms.RadioButton
        Me.rdbProfits = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rdbSubsection = New System.Windows.Forms.RadioButton
        Me.rdbAnnuity = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rdbwanyuan = New System.Windows.Forms.RadioButton
        Me.rdbyuan = New System.Windows.Forms.RadioButton
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdbyear)
        Me.GroupBox1.Controls.Add(Me.rdblimityear)
        Me.GroupBox1.Controls.Add(Me.txtlimited)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtyuce)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 118)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "年限设置"
        '
        'rdbyear
        '
        Me.rdbyear.Location = New System.Drawing.Point(10, 51)
        Me.rdbyear.Name = "rdbyear"
        Me.rdbyear.Size = New System.Drawing.Size(96, 21)
        Me.rdbyear.TabIndex = 6
        Me.rdbyear.Text = "收益无限年"
        '
        'rdblimityear
        '
        Me.rdblimityear.Location = New System.Drawing.Point(10, 20)
        Me.rdblimityear.Name = "rdblimityear"
        Me.rdblimityear.Size = New System.Drawing.Size(96, 21)
        Me.rdblimityear.TabIndex = 5
        Me.rdblimityear.Text = "收益有限年"
        '
        'txtlimited
        '
        Me.txtlimited.Location = New System.Drawing.Point(116, 20)
        Me.txtlimited.Name = "txtlimited"
        Me.txtlimited.Size = New System.Drawing.Size(86, 21)
        Me.txtlimited.TabIndex = 3
        Me.txtlimited.Text = ""
        Me.txtlimited.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(212, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "年"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "预测年限设置："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(212, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "年"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtyuce
        '
        Me.txtyuce.Location = New System.Drawing.Point(116, 82)
        Me.txtyuce.Name = "txtyuce"
        Me.txtyuce.Size = New System.Drawing.Size(86, 21)
        Me.txtyuce.TabIndex = 4
        Me.txtyuce.Text = ""
        Me.txtyuce.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdbCash)
        Me.GroupBox2.Controls.Add(Me.rdbProfits)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 138)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 56)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "预测种类"
        Me.GroupBox2.Visible = False
        '
        'rdbCash
        '
        Me.rdbCash.Location = New System.Drawing.Point(100, 20)
        Me.rdbCash.Name = "rdbCash"
        Me.rdbCash.Size = New System.Drawing.Size(104, 21)
        Me.rdbCash.TabIndex = 3
        Me.rdbCash.Text = "现金流量法"
        Me.rdbCash.Visible = False
        '
        'rdbProfits
        '
        Me.rdbProfits.Location = New System.Drawing.Point(10, 20)
        Me.rdbProfits.Name = "rdbProfits"
        Me.rdbProfits.Size = New System.Drawing.Size(80, 21)
        Me.rdbProfits.TabIndex = 2
        Me.rdbProfits.Text = "净利润"
        Me.rdbProfits.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rdbSubsection)
        Me.GroupBox3.Controls.Add(Me.rdbAnnuity)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 136)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(260, 56)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "计算方法"
        '
        'rdbSubsection
        '
        Me.rdbSubsection.Location = New System.Drawing.Point(126, 20)
        Me.rdbSubsection.Name = "rdbSubsection"
        Me.rdbSubsection.Size = New System.Drawing.Size(106, 21)
        Me.rdbSubsection.TabIndex = 4
        Me.rdbSubsection.Text = "分段估价法"
        '
        'rdbAnnuity
        '
        Me.rdbAnnuity.Location = New System.Drawing.Point(10, 20)
        Me.rdbAnnuity.Name = "rdbAnnuity"
        Me.rdbAnnuity.Size = New System.Drawing.Size(106, 21)
        Me.rdbAnnuity.TabIndex = 3
        Me.rdbAnnuity.Text = "年金资本化法"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdbwanyuan)
        Me.GroupBox4.Controls.Add(Me.rdbyuan)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 200)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(260, 56)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "金额单位"
        '
        'rdbwanyuan
        '
        Me.rdbwanyuan.Location = New System.Drawing.Point(80, 20)
        Me.rdbwanyuan.Name = "rdbwanyuan"
        Me.rdbwanyuan.Size = New System.Drawing.Size(72, 24)
        Me.rdbwanyuan.TabIndex = 5
        Me.rdbwanyuan.Text = "万元"
        '
        'rdbyuan
        '
        Me.rdbyuan.Location = New System.Drawing.Point(10, 20)
        Me.rdbyuan.Name = "rdbyuan"
        Me.rdbyuan.Size = New System.Drawing.Size(60, 21)
        Me.rdbyuan.TabIndex = 4
        Me.rdbyuan.Text = "元"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(100, 272)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 22)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(190, 272)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "取消(&C)"
        '
        'frmParaSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(282, 303)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParaSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "收益法参数设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtlimited As System.Windows.Forms.TextBox
    Friend WithEvents txtyuce As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdblimityear As System.Windows.Forms.RadioButton
    Friend WithEvents rdbyear As System.Windows.Forms.RadioButton
    Friend WithEvents rdbProfits As System.Windows.Forms.RadioButton
    Friend WithEvents rdbCash As System.Windows.Forms.RadioButton
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents rdbAnnuity As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSubsection As System.Windows.Forms.RadioButton
    Friend WithEvents rdbyuan As System.Windows.Forms.RadioButton
    Friend WithEvents rdbwanyuan As System.Windows.Forms.RadioButton
End Class
