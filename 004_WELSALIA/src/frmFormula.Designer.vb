Partial Class frmFormula
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    '窗体重写 Dispose 以清理组件列表。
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
    Friend WithEvents lstFunc As System.Windows.Forms.ListBox
    Friend WithEvents labExplain As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtFormula As System.Windows.Forms.TextBox
    Friend WithEvents txtRow As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdAddFunc As System.Windows.Forms.Button
    Friend WithEvents cmdAddFD As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmbTB As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFD As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFormula))
        Me.lstFunc = New System.Windows.Forms.ListBox
        Me.labExplain = New System.Windows.Forms.Label
        Me.cmbTB = New System.Windows.Forms.ComboBox
        Me.cmbFD = New System.Windows.Forms.ComboBox
        Me.txtFormula = New System.Windows.Forms.TextBox
        Me.cmdAddFunc = New System.Windows.Forms.Button
        Me.cmdAddFD = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtRow = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstFunc
        '
        Me.lstFunc.ItemHeight = 12
        Me.lstFunc.Location = New System.Drawing.Point(10, 47)
        Me.lstFunc.Name = "lstFunc"
        Me.lstFunc.Size = New System.Drawing.Size(152, 88)
        Me.lstFunc.TabIndex = 0
        '
        'labExplain
        '
        Me.labExplain.Location = New System.Drawing.Point(177, 47)
        Me.labExplain.Name = "labExplain"
        Me.labExplain.Size = New System.Drawing.Size(160, 53)
        Me.labExplain.TabIndex = 1
        '
        'cmbTB
        '
        Me.cmbTB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTB.Location = New System.Drawing.Point(10, 47)
        Me.cmbTB.Name = "cmbTB"
        Me.cmbTB.Size = New System.Drawing.Size(152, 20)
        Me.cmbTB.TabIndex = 0
        '
        'cmbFD
        '
        Me.cmbFD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFD.Location = New System.Drawing.Point(184, 47)
        Me.cmbFD.Name = "cmbFD"
        Me.cmbFD.Size = New System.Drawing.Size(160, 20)
        Me.cmbFD.TabIndex = 1
        '
        'txtFormula
        '
        Me.txtFormula.Location = New System.Drawing.Point(10, 37)
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.Size = New System.Drawing.Size(353, 21)
        Me.txtFormula.TabIndex = 0
        Me.txtFormula.Text = ""
        '
        'cmdAddFunc
        '
        Me.cmdAddFunc.Location = New System.Drawing.Point(263, 113)
        Me.cmdAddFunc.Name = "cmdAddFunc"
        Me.cmdAddFunc.Size = New System.Drawing.Size(80, 22)
        Me.cmdAddFunc.TabIndex = 1
        Me.cmdAddFunc.Text = "追加(&A)"
        '
        'cmdAddFD
        '
        Me.cmdAddFD.Location = New System.Drawing.Point(263, 77)
        Me.cmdAddFD.Name = "cmdAddFD"
        Me.cmdAddFD.Size = New System.Drawing.Size(80, 22)
        Me.cmdAddFD.TabIndex = 3
        Me.cmdAddFD.Text = "追加(&F)"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(194, 340)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 22)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "确认(&O)"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(284, 340)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 22)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "取消(&C)"
        '
        'txtRow
        '
        Me.txtRow.Location = New System.Drawing.Point(64, 77)
        Me.txtRow.MaxLength = 5
        Me.txtRow.Name = "txtRow"
        Me.txtRow.Size = New System.Drawing.Size(48, 21)
        Me.txtRow.TabIndex = 2
        Me.txtRow.Text = ""
        Me.txtRow.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "表名:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(184, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "字段名:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 17)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "行号:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lstFunc)
        Me.GroupBox1.Controls.Add(Me.labExplain)
        Me.GroupBox1.Controls.Add(Me.cmdAddFunc)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 68)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(354, 144)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "追加函数"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(172, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 17)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "函数说明:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "函数列表:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbTB)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cmbFD)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtRow)
        Me.GroupBox2.Controls.Add(Me.cmdAddFD)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 222)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(354, 108)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "追加字段"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 17)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "公式:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmFormula
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(373, 372)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtFormula)
        Me.Controls.Add(Me.Label6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFormula"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "公式编辑"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
