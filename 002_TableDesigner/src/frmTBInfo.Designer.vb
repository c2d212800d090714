Partial Class frmTBInfo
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

    '注意:以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents txtTB_des As System.Windows.Forms.TextBox
    Friend WithEvents txtTB_name As System.Windows.Forms.TextBox
    Friend WithEvents lblTB_des As System.Windows.Forms.Label
    Friend WithEvents lblTB_name As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblTB_am As System.Windows.Forms.Label
    Friend WithEvents txtTB_am As System.Windows.Forms.TextBox
    Friend WithEvents lblTB_rm As System.Windows.Forms.Label
    Friend WithEvents lblTB_type As System.Windows.Forms.Label
    Friend WithEvents lblTB_level As System.Windows.Forms.Label
    Friend WithEvents cbxTB_level As System.Windows.Forms.ComboBox
    Friend WithEvents cbxTB_type As System.Windows.Forms.ComboBox
    Friend WithEvents ckbH01 As System.Windows.Forms.CheckBox
    Friend WithEvents ckbH02 As System.Windows.Forms.CheckBox
    Friend WithEvents ckbH04 As System.Windows.Forms.CheckBox
    Friend WithEvents ckbH08 As System.Windows.Forms.CheckBox
    Friend WithEvents ckbH16 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbxMoreDetail As System.Windows.Forms.GroupBox
    Friend WithEvents btnMoreDetail As System.Windows.Forms.Button
    Friend WithEvents gbxBasic As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxTB_AdjType As System.Windows.Forms.ComboBox
    Friend WithEvents lblTB_AdjType As System.Windows.Forms.Label
    Friend WithEvents cbxTB_GroupAnalysis As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ckbIsPreKMWXH As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtTB_des = New System.Windows.Forms.TextBox()
        Me.txtTB_name = New System.Windows.Forms.TextBox()
        Me.lblTB_des = New System.Windows.Forms.Label()
        Me.lblTB_name = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblTB_am = New System.Windows.Forms.Label()
        Me.txtTB_am = New System.Windows.Forms.TextBox()
        Me.lblTB_rm = New System.Windows.Forms.Label()
        Me.lblTB_type = New System.Windows.Forms.Label()
        Me.lblTB_level = New System.Windows.Forms.Label()
        Me.gbxBasic = New System.Windows.Forms.GroupBox()
        Me.btnMoreDetail = New System.Windows.Forms.Button()
        Me.cbxTB_type = New System.Windows.Forms.ComboBox()
        Me.cbxTB_level = New System.Windows.Forms.ComboBox()
        Me.gbxMoreDetail = New System.Windows.Forms.GroupBox()
        Me.ckbH16 = New System.Windows.Forms.CheckBox()
        Me.ckbH08 = New System.Windows.Forms.CheckBox()
        Me.ckbH04 = New System.Windows.Forms.CheckBox()
        Me.ckbH02 = New System.Windows.Forms.CheckBox()
        Me.ckbH01 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxTB_AdjType = New System.Windows.Forms.ComboBox()
        Me.lblTB_AdjType = New System.Windows.Forms.Label()
        Me.cbxTB_GroupAnalysis = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ckbIsPreKMWXH = New System.Windows.Forms.CheckBox()
        Me.gbxBasic.SuspendLayout()
        Me.gbxMoreDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTB_des
        '
        Me.txtTB_des.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtTB_des.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTB_des.Location = New System.Drawing.Point(62, 61)
        Me.txtTB_des.MaxLength = 255
        Me.txtTB_des.Name = "txtTB_des"
        Me.txtTB_des.Size = New System.Drawing.Size(388, 21)
        Me.txtTB_des.TabIndex = 3
        Me.txtTB_des.Text = ""
        '
        'txtTB_name
        '
        Me.txtTB_name.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtTB_name.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTB_name.Location = New System.Drawing.Point(62, 30)
        Me.txtTB_name.MaxLength = 60
        Me.txtTB_name.Name = "txtTB_name"
        Me.txtTB_name.Size = New System.Drawing.Size(110, 21)
        Me.txtTB_name.TabIndex = 0
        Me.txtTB_name.Text = ""
        '
        'lblTB_des
        '
        Me.lblTB_des.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTB_des.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblTB_des.Location = New System.Drawing.Point(10, 61)
        Me.lblTB_des.Name = "lblTB_des"
        Me.lblTB_des.Size = New System.Drawing.Size(42, 21)
        Me.lblTB_des.TabIndex = 17
        Me.lblTB_des.Text = "表描述"
        Me.lblTB_des.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTB_name
        '
        Me.lblTB_name.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTB_name.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblTB_name.Location = New System.Drawing.Point(10, 30)
        Me.lblTB_name.Name = "lblTB_name"
        Me.lblTB_name.Size = New System.Drawing.Size(42, 21)
        Me.lblTB_name.TabIndex = 15
        Me.lblTB_name.Text = "表名称"
        Me.lblTB_name.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnCancel.Location = New System.Drawing.Point(370, 92)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnOK.Location = New System.Drawing.Point(279, 92)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 22)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "确定(&O)"
        '
        'lblTB_am
        '
        Me.lblTB_am.AutoSize = True
        Me.lblTB_am.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTB_am.Location = New System.Drawing.Point(40, 200)
        Me.lblTB_am.Name = "lblTB_am"
        Me.lblTB_am.Size = New System.Drawing.Size(54, 17)
        Me.lblTB_am.TabIndex = 20
        Me.lblTB_am.Text = "分析方法"
        Me.lblTB_am.Visible = False
        '
        'txtTB_am
        '
        Me.txtTB_am.Location = New System.Drawing.Point(112, 192)
        Me.txtTB_am.Name = "txtTB_am"
        Me.txtTB_am.Size = New System.Drawing.Size(72, 21)
        Me.txtTB_am.TabIndex = 4
        Me.txtTB_am.Text = ""
        Me.txtTB_am.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTB_am.Visible = False
        '
        'lblTB_rm
        '
        Me.lblTB_rm.AutoSize = True
        Me.lblTB_rm.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTB_rm.Location = New System.Drawing.Point(155, 208)
        Me.lblTB_rm.Name = "lblTB_rm"
        Me.lblTB_rm.Size = New System.Drawing.Size(54, 17)
        Me.lblTB_rm.TabIndex = 22
        Me.lblTB_rm.Text = "集团分析"
        Me.lblTB_rm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTB_type
        '
        Me.lblTB_type.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTB_type.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblTB_type.Location = New System.Drawing.Point(182, 30)
        Me.lblTB_type.Name = "lblTB_type"
        Me.lblTB_type.Size = New System.Drawing.Size(42, 21)
        Me.lblTB_type.TabIndex = 24
        Me.lblTB_type.Text = "表类型"
        Me.lblTB_type.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTB_level
        '
        Me.lblTB_level.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTB_level.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblTB_level.Location = New System.Drawing.Point(359, 30)
        Me.lblTB_level.Name = "lblTB_level"
        Me.lblTB_level.Size = New System.Drawing.Size(42, 21)
        Me.lblTB_level.TabIndex = 26
        Me.lblTB_level.Text = "表级别"
        Me.lblTB_level.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbxBasic
        '
        Me.gbxBasic.Controls.Add(Me.btnMoreDetail)
        Me.gbxBasic.Controls.Add(Me.cbxTB_type)
        Me.gbxBasic.Controls.Add(Me.cbxTB_level)
        Me.gbxBasic.Controls.Add(Me.txtTB_am)
        Me.gbxBasic.Controls.Add(Me.lblTB_level)
        Me.gbxBasic.Controls.Add(Me.txtTB_des)
        Me.gbxBasic.Controls.Add(Me.lblTB_des)
        Me.gbxBasic.Controls.Add(Me.lblTB_am)
        Me.gbxBasic.Controls.Add(Me.txtTB_name)
        Me.gbxBasic.Controls.Add(Me.lblTB_name)
        Me.gbxBasic.Controls.Add(Me.lblTB_type)
        Me.gbxBasic.Controls.Add(Me.btnOK)
        Me.gbxBasic.Controls.Add(Me.btnCancel)
        Me.gbxBasic.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gbxBasic.ForeColor = System.Drawing.Color.RoyalBlue
        Me.gbxBasic.Location = New System.Drawing.Point(10, 45)
        Me.gbxBasic.Name = "gbxBasic"
        Me.gbxBasic.Size = New System.Drawing.Size(461, 125)
        Me.gbxBasic.TabIndex = 27
        Me.gbxBasic.TabStop = False
        Me.gbxBasic.Text = "基本信息"
        '
        'btnMoreDetail
        '
        Me.btnMoreDetail.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnMoreDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnMoreDetail.Location = New System.Drawing.Point(10, 92)
        Me.btnMoreDetail.Name = "btnMoreDetail"
        Me.btnMoreDetail.Size = New System.Drawing.Size(99, 22)
        Me.btnMoreDetail.TabIndex = 4
        Me.btnMoreDetail.Text = "详细信息(&M)︾"
        '
        'cbxTB_type
        '
        Me.cbxTB_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTB_type.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbxTB_type.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbxTB_type.Items.AddRange(New Object() {"汇  总  表                     ：0", "明细表（有限行）     ：1", "明细表（无限行）     ：2"})
        Me.cbxTB_type.Location = New System.Drawing.Point(234, 30)
        Me.cbxTB_type.Name = "cbxTB_type"
        Me.cbxTB_type.Size = New System.Drawing.Size(115, 20)
        Me.cbxTB_type.TabIndex = 1
        '
        'cbxTB_level
        '
        Me.cbxTB_level.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTB_level.Enabled = False
        Me.cbxTB_level.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbxTB_level.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbxTB_level.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.cbxTB_level.Location = New System.Drawing.Point(411, 30)
        Me.cbxTB_level.MaxDropDownItems = 5
        Me.cbxTB_level.Name = "cbxTB_level"
        Me.cbxTB_level.Size = New System.Drawing.Size(40, 20)
        Me.cbxTB_level.Sorted = True
        Me.cbxTB_level.TabIndex = 2
        '
        'gbxMoreDetail
        '
        Me.gbxMoreDetail.Controls.Add(Me.ckbH16)
        Me.gbxMoreDetail.Controls.Add(Me.ckbH08)
        Me.gbxMoreDetail.Controls.Add(Me.ckbH04)
        Me.gbxMoreDetail.Controls.Add(Me.ckbH02)
        Me.gbxMoreDetail.Controls.Add(Me.ckbH01)
        Me.gbxMoreDetail.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gbxMoreDetail.Location = New System.Drawing.Point(16, 239)
        Me.gbxMoreDetail.Name = "gbxMoreDetail"
        Me.gbxMoreDetail.Size = New System.Drawing.Size(455, 57)
        Me.gbxMoreDetail.TabIndex = 29
        Me.gbxMoreDetail.TabStop = False
        Me.gbxMoreDetail.Text = "分析方法"
        Me.gbxMoreDetail.Visible = False
        '
        'ckbH16
        '
        Me.ckbH16.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ckbH16.Location = New System.Drawing.Point(370, 25)
        Me.ckbH16.Name = "ckbH16"
        Me.ckbH16.Size = New System.Drawing.Size(73, 20)
        Me.ckbH16.TabIndex = 4
        Me.ckbH16.Text = "账龄排序"
        Me.ckbH16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckbH08
        '
        Me.ckbH08.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ckbH08.Location = New System.Drawing.Point(280, 25)
        Me.ckbH08.Name = "ckbH08"
        Me.ckbH08.Size = New System.Drawing.Size(80, 20)
        Me.ckbH08.TabIndex = 3
        Me.ckbH08.Text = "负值调整"
        Me.ckbH08.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckbH04
        '
        Me.ckbH04.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ckbH04.Location = New System.Drawing.Point(190, 25)
        Me.ckbH04.Name = "ckbH04"
        Me.ckbH04.Size = New System.Drawing.Size(80, 20)
        Me.ckbH04.TabIndex = 2
        Me.ckbH04.Text = "重新统计"
        Me.ckbH04.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckbH02
        '
        Me.ckbH02.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ckbH02.Location = New System.Drawing.Point(100, 25)
        Me.ckbH02.Name = "ckbH02"
        Me.ckbH02.Size = New System.Drawing.Size(80, 20)
        Me.ckbH02.TabIndex = 1
        Me.ckbH02.Text = "调整金额"
        Me.ckbH02.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckbH01
        '
        Me.ckbH01.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ckbH01.Location = New System.Drawing.Point(10, 25)
        Me.ckbH01.Name = "ckbH01"
        Me.ckbH01.Size = New System.Drawing.Size(80, 20)
        Me.ckbH01.TabIndex = 0
        Me.ckbH01.Text = "账面金额"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(136, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(207, 25)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "表结构管理工具——表信息"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label2.Location = New System.Drawing.Point(20, 182)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "高级信息"
        Me.Label2.Visible = False
        '
        'cbxTB_AdjType
        '
        Me.cbxTB_AdjType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTB_AdjType.Items.AddRange(New Object() {"资产类", "负债类", "所有者权益"})
        Me.cbxTB_AdjType.Location = New System.Drawing.Point(76, 205)
        Me.cbxTB_AdjType.Name = "cbxTB_AdjType"
        Me.cbxTB_AdjType.Size = New System.Drawing.Size(71, 20)
        Me.cbxTB_AdjType.TabIndex = 32
        '
        'lblTB_AdjType
        '
        Me.lblTB_AdjType.AutoSize = True
        Me.lblTB_AdjType.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTB_AdjType.Location = New System.Drawing.Point(20, 208)
        Me.lblTB_AdjType.Name = "lblTB_AdjType"
        Me.lblTB_AdjType.Size = New System.Drawing.Size(54, 17)
        Me.lblTB_AdjType.TabIndex = 33
        Me.lblTB_AdjType.Text = "调整类型"
        Me.lblTB_AdjType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxTB_GroupAnalysis
        '
        Me.cbxTB_GroupAnalysis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTB_GroupAnalysis.Items.AddRange(New Object() {"无标志", "长期投资清查评估明细表", "资产评估结果分类汇总表", "固定资产清查评估汇总表"})
        Me.cbxTB_GroupAnalysis.Location = New System.Drawing.Point(210, 205)
        Me.cbxTB_GroupAnalysis.Name = "cbxTB_GroupAnalysis"
        Me.cbxTB_GroupAnalysis.Size = New System.Drawing.Size(150, 20)
        Me.cbxTB_GroupAnalysis.TabIndex = 34
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(80, 182)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(390, 8)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'ckbIsPreKMWXH
        '
        Me.ckbIsPreKMWXH.Enabled = False
        Me.ckbIsPreKMWXH.Location = New System.Drawing.Point(367, 206)
        Me.ckbIsPreKMWXH.Name = "ckbIsPreKMWXH"
        Me.ckbIsPreKMWXH.Size = New System.Drawing.Size(112, 20)
        Me.ckbIsPreKMWXH.TabIndex = 35
        Me.ckbIsPreKMWXH.Text = "允许预定义科目"
        '
        'frmTBInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(481, 178)
        Me.Controls.Add(Me.ckbIsPreKMWXH)
        Me.Controls.Add(Me.cbxTB_GroupAnalysis)
        Me.Controls.Add(Me.lblTB_AdjType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTB_rm)
        Me.Controls.Add(Me.cbxTB_AdjType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbxBasic)
        Me.Controls.Add(Me.gbxMoreDetail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTBInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "表信息"
        Me.gbxBasic.ResumeLayout(False)
        Me.gbxMoreDetail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
