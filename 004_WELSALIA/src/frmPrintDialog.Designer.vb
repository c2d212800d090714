Partial Public Class frmPrintDialog
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents labPtInfo0 As System.Windows.Forms.Label
    Friend WithEvents labPtInfo1 As System.Windows.Forms.Label
    Friend WithEvents labPtInfo2 As System.Windows.Forms.Label
    Friend WithEvents labPtInfo3 As System.Windows.Forms.Label
    Friend WithEvents ComPaper1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComPaper2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComSelectPrn As System.Windows.Forms.ComboBox
    Friend WithEvents CmdProperty As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents OptDri0 As System.Windows.Forms.RadioButton
    Friend WithEvents OptDri1 As System.Windows.Forms.RadioButton
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmdProperty = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.labPtInfo0 = New System.Windows.Forms.Label()
        Me.labPtInfo1 = New System.Windows.Forms.Label()
        Me.labPtInfo2 = New System.Windows.Forms.Label()
        Me.labPtInfo3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ComPaper1 = New System.Windows.Forms.ComboBox()
        Me.ComPaper2 = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.OptDri0 = New System.Windows.Forms.RadioButton()
        Me.OptDri1 = New System.Windows.Forms.RadioButton()
        Me.ComSelectPrn = New System.Windows.Forms.ComboBox()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComSelectPrn)
        Me.GroupBox1.Controls.Add(Me.labPtInfo3)
        Me.GroupBox1.Controls.Add(Me.labPtInfo2)
        Me.GroupBox1.Controls.Add(Me.labPtInfo1)
        Me.GroupBox1.Controls.Add(Me.labPtInfo0)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.CmdProperty)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(404, 154)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "打印机"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(14, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "名称(&N)"
        '
        'CmdProperty
        '
        Me.CmdProperty.Location = New System.Drawing.Point(328, 17)
        Me.CmdProperty.Name = "CmdProperty"
        Me.CmdProperty.Size = New System.Drawing.Size(64, 24)
        Me.CmdProperty.TabIndex = 2
        Me.CmdProperty.Text = "属性(&P)"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "状态："
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(15, 126)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "备注："
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 102)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 24)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "位置："
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 24)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "型号："
        '
        'labPtInfo0
        '
        Me.labPtInfo0.Location = New System.Drawing.Point(64, 53)
        Me.labPtInfo0.Name = "labPtInfo0"
        Me.labPtInfo0.Size = New System.Drawing.Size(256, 16)
        Me.labPtInfo0.TabIndex = 8
        Me.labPtInfo0.Text = "labPtInfo0"
        '
        'labPtInfo1
        '
        Me.labPtInfo1.Location = New System.Drawing.Point(64, 77)
        Me.labPtInfo1.Name = "labPtInfo1"
        Me.labPtInfo1.Size = New System.Drawing.Size(256, 16)
        Me.labPtInfo1.TabIndex = 9
        Me.labPtInfo1.Text = "labPtInfo1"
        '
        'labPtInfo2
        '
        Me.labPtInfo2.Location = New System.Drawing.Point(64, 101)
        Me.labPtInfo2.Name = "labPtInfo2"
        Me.labPtInfo2.Size = New System.Drawing.Size(256, 16)
        Me.labPtInfo2.TabIndex = 10
        Me.labPtInfo2.Text = "labPtInfo2"
        '
        'labPtInfo3
        '
        Me.labPtInfo3.Location = New System.Drawing.Point(64, 126)
        Me.labPtInfo3.Name = "labPtInfo3"
        Me.labPtInfo3.Size = New System.Drawing.Size(256, 16)
        Me.labPtInfo3.TabIndex = 11
        Me.labPtInfo3.Text = "labPtInfo3"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.ComPaper2)
        Me.GroupBox2.Controls.Add(Me.ComPaper1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 163)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(284, 69)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "纸张"
        '
        'ComPaper1
        '
        Me.ComPaper1.Location = New System.Drawing.Point(67, 14)
        Me.ComPaper1.Name = "ComPaper1"
        Me.ComPaper1.Size = New System.Drawing.Size(205, 20)
        Me.ComPaper1.TabIndex = 0
        Me.ComPaper1.Text = "ComPaper1"
        '
        'ComPaper2
        '
        Me.ComPaper2.Location = New System.Drawing.Point(67, 40)
        Me.ComPaper2.Name = "ComPaper2"
        Me.ComPaper2.Size = New System.Drawing.Size(205, 20)
        Me.ComPaper2.TabIndex = 1
        Me.ComPaper2.Text = "ComPaper2"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 17)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 15)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "大小(&Z)"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 41)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 15)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "来源(&S)"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PictureBox1)
        Me.GroupBox3.Controls.Add(Me.OptDri1)
        Me.GroupBox3.Controls.Add(Me.OptDri0)
        Me.GroupBox3.Location = New System.Drawing.Point(304, 163)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(112, 69)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "方向"
        '
        'OptDri0
        '
        Me.OptDri0.Location = New System.Drawing.Point(56, 12)
        Me.OptDri0.Name = "OptDri0"
        Me.OptDri0.Size = New System.Drawing.Size(48, 24)
        Me.OptDri0.TabIndex = 0
        Me.OptDri0.Text = "横向"
        '
        'OptDri1
        '
        Me.OptDri1.Location = New System.Drawing.Point(56, 39)
        Me.OptDri1.Name = "OptDri1"
        Me.OptDri1.Size = New System.Drawing.Size(48, 23)
        Me.OptDri1.TabIndex = 1
        Me.OptDri1.Text = "纵向"
        '
        'ComSelectPrn
        '
        Me.ComSelectPrn.Location = New System.Drawing.Point(66, 20)
        Me.ComSelectPrn.Name = "ComSelectPrn"
        Me.ComSelectPrn.Size = New System.Drawing.Size(254, 20)
        Me.ComSelectPrn.TabIndex = 12
        Me.ComSelectPrn.Text = "ComSelectPrn"
        '
        'CmdOk
        '
        Me.CmdOk.Location = New System.Drawing.Point(260, 239)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(72, 24)
        Me.CmdOk.TabIndex = 3
        Me.CmdOk.Text = "确定"
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(343, 239)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.CmdCancel.TabIndex = 4
        Me.CmdCancel.Text = "取消"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(40, 31)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'frmPrintDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(432, 270)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmPrintDialog"
        Me.Text = "打印机设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
