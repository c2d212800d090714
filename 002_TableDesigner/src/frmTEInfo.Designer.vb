Partial Class frmTEInfo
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  不要使用代码编辑器修改它。
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblTE_ID As System.Windows.Forms.Label
    Friend WithEvents lblTE_name As System.Windows.Forms.Label
    Friend WithEvents lblTE_des As System.Windows.Forms.Label
    Friend WithEvents lblTE_ver As System.Windows.Forms.Label
    Friend WithEvents lblTE_usercnt As System.Windows.Forms.Label
    Friend WithEvents txtTE_ID As System.Windows.Forms.TextBox
    Friend WithEvents txtTE_name As System.Windows.Forms.TextBox
    Friend WithEvents txtTE_des As System.Windows.Forms.TextBox
    Friend WithEvents txtTE_ver As System.Windows.Forms.TextBox
    Friend WithEvents txtTE_usercnt As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblTE_ID = New System.Windows.Forms.Label
        Me.lblTE_name = New System.Windows.Forms.Label
        Me.lblTE_des = New System.Windows.Forms.Label
        Me.lblTE_ver = New System.Windows.Forms.Label
        Me.lblTE_usercnt = New System.Windows.Forms.Label
        Me.txtTE_ID = New System.Windows.Forms.TextBox
        Me.txtTE_name = New System.Windows.Forms.TextBox
        Me.txtTE_des = New System.Windows.Forms.TextBox
        Me.txtTE_ver = New System.Windows.Forms.TextBox
        Me.txtTE_usercnt = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(226, 210)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 22)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(316, 210)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消(&C)"
        '
        'lblTE_ID
        '
        Me.lblTE_ID.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTE_ID.Location = New System.Drawing.Point(10, 61)
        Me.lblTE_ID.Name = "lblTE_ID"
        Me.lblTE_ID.Size = New System.Drawing.Size(54, 21)
        Me.lblTE_ID.TabIndex = 2
        Me.lblTE_ID.Text = "模版 ID"
        Me.lblTE_ID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTE_name
        '
        Me.lblTE_name.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTE_name.Location = New System.Drawing.Point(10, 92)
        Me.lblTE_name.Name = "lblTE_name"
        Me.lblTE_name.Size = New System.Drawing.Size(54, 21)
        Me.lblTE_name.TabIndex = 3
        Me.lblTE_name.Text = "模版名称"
        Me.lblTE_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTE_des
        '
        Me.lblTE_des.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTE_des.Location = New System.Drawing.Point(10, 123)
        Me.lblTE_des.Name = "lblTE_des"
        Me.lblTE_des.Size = New System.Drawing.Size(54, 21)
        Me.lblTE_des.TabIndex = 4
        Me.lblTE_des.Text = "模版描述"
        Me.lblTE_des.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTE_ver
        '
        Me.lblTE_ver.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTE_ver.Location = New System.Drawing.Point(196, 92)
        Me.lblTE_ver.Name = "lblTE_ver"
        Me.lblTE_ver.Size = New System.Drawing.Size(54, 21)
        Me.lblTE_ver.TabIndex = 5
        Me.lblTE_ver.Text = "模版版本"
        Me.lblTE_ver.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTE_usercnt
        '
        Me.lblTE_usercnt.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTE_usercnt.Location = New System.Drawing.Point(280, 30)
        Me.lblTE_usercnt.Name = "lblTE_usercnt"
        Me.lblTE_usercnt.Size = New System.Drawing.Size(54, 21)
        Me.lblTE_usercnt.TabIndex = 6
        Me.lblTE_usercnt.Text = "使用次数"
        Me.lblTE_usercnt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtTE_ID
        '
        Me.txtTE_ID.Enabled = False
        Me.txtTE_ID.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtTE_ID.Location = New System.Drawing.Point(74, 61)
        Me.txtTE_ID.Name = "txtTE_ID"
        Me.txtTE_ID.Size = New System.Drawing.Size(302, 21)
        Me.txtTE_ID.TabIndex = 0
        Me.txtTE_ID.Text = ""
        '
        'txtTE_name
        '
        Me.txtTE_name.Location = New System.Drawing.Point(74, 92)
        Me.txtTE_name.MaxLength = 60
        Me.txtTE_name.Name = "txtTE_name"
        Me.txtTE_name.Size = New System.Drawing.Size(112, 21)
        Me.txtTE_name.TabIndex = 1
        Me.txtTE_name.Text = ""
        '
        'txtTE_des
        '
        Me.txtTE_des.Location = New System.Drawing.Point(74, 123)
        Me.txtTE_des.MaxLength = 255
        Me.txtTE_des.Name = "txtTE_des"
        Me.txtTE_des.Size = New System.Drawing.Size(301, 21)
        Me.txtTE_des.TabIndex = 3
        Me.txtTE_des.Text = ""
        '
        'txtTE_ver
        '
        Me.txtTE_ver.Location = New System.Drawing.Point(260, 92)
        Me.txtTE_ver.MaxLength = 8
        Me.txtTE_ver.Name = "txtTE_ver"
        Me.txtTE_ver.ReadOnly = True
        Me.txtTE_ver.Size = New System.Drawing.Size(115, 21)
        Me.txtTE_ver.TabIndex = 2
        Me.txtTE_ver.Text = ""
        '
        'txtTE_usercnt
        '
        Me.txtTE_usercnt.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtTE_usercnt.Location = New System.Drawing.Point(344, 30)
        Me.txtTE_usercnt.Name = "txtTE_usercnt"
        Me.txtTE_usercnt.ReadOnly = True
        Me.txtTE_usercnt.Size = New System.Drawing.Size(32, 21)
        Me.txtTE_usercnt.TabIndex = 11
        Me.txtTE_usercnt.Text = ""
        Me.txtTE_usercnt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.LightGray
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(97, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(223, 25)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "表结构管理工具——模版信息"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtTE_name, Me.txtTE_ID, Me.lblTE_ver, Me.lblTE_des, Me.lblTE_name, Me.lblTE_ID, Me.txtTE_ver, Me.txtTE_des, Me.lblTE_usercnt, Me.txtTE_usercnt})
        Me.GroupBox1.Location = New System.Drawing.Point(10, 45)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(386, 155)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'frmTEInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(405, 241)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTEInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "模版信息"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
