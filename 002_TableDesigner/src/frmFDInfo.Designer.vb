Partial Public Class frmFDInfo
    Inherits System.Windows.Forms.Form

    ' 窗体重写 Dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtFD_displayno As System.Windows.Forms.TextBox
    Friend WithEvents lblFD_displayno As System.Windows.Forms.Label
    Friend WithEvents lblFD_type As System.Windows.Forms.Label
    Friend WithEvents txtFD_des As System.Windows.Forms.TextBox
    Friend WithEvents lblFD_des As System.Windows.Forms.Label
    Friend WithEvents lblFD_name As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblFD_dod As System.Windows.Forms.Label
    Friend WithEvents cbxFD_type As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFD_type As System.Windows.Forms.TextBox
    Friend WithEvents btnMoreDetail As System.Windows.Forms.Button
    Friend WithEvents gbxBasic As System.Windows.Forms.GroupBox
    Friend WithEvents gbxMoreDetail As System.Windows.Forms.GroupBox
    Friend WithEvents txtFD_TextLen As System.Windows.Forms.TextBox
    Friend WithEvents lblFD_TextLen As System.Windows.Forms.Label
    Friend WithEvents ckbFD_IsPrint As System.Windows.Forms.CheckBox
    Friend WithEvents cbxFD_FX As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFD_Name As System.Windows.Forms.TextBox
    Friend WithEvents ckbFD_IsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ckbFD_IsSubTotal As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFD_PrtName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxFD_PrtGroup As System.Windows.Forms.ComboBox
    Friend WithEvents lblMemo As System.Windows.Forms.Label
    Friend WithEvents cmbDot As System.Windows.Forms.ComboBox
    '注意:以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtFD_displayno = New System.Windows.Forms.TextBox
        Me.lblFD_displayno = New System.Windows.Forms.Label
        Me.lblFD_type = New System.Windows.Forms.Label
        Me.txtFD_des = New System.Windows.Forms.TextBox
        Me.lblFD_des = New System.Windows.Forms.Label
        Me.lblFD_name = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblFD_dod = New System.Windows.Forms.Label
        Me.cbxFD_type = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.gbxBasic = New System.Windows.Forms.GroupBox
        Me.txtFD_Name = New System.Windows.Forms.TextBox
        Me.btnMoreDetail = New System.Windows.Forms.Button
        Me.txtFD_type = New System.Windows.Forms.TextBox
        Me.cbxFD_FX = New System.Windows.Forms.ComboBox
        Me.gbxMoreDetail = New System.Windows.Forms.GroupBox
        Me.cmbDot = New System.Windows.Forms.ComboBox
        Me.lblMemo = New System.Windows.Forms.Label
        Me.cbxFD_PrtGroup = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtFD_PrtName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ckbFD_IsSubTotal = New System.Windows.Forms.CheckBox
        Me.ckbFD_IsCheck = New System.Windows.Forms.CheckBox
        Me.txtFD_TextLen = New System.Windows.Forms.TextBox
        Me.lblFD_TextLen = New System.Windows.Forms.Label
        Me.ckbFD_IsPrint = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.gbxBasic.SuspendLayout()
        Me.gbxMoreDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtFD_displayno
        '
        Me.txtFD_displayno.Enabled = False
        Me.txtFD_displayno.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFD_displayno.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFD_displayno.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.txtFD_displayno.Location = New System.Drawing.Point(404, 30)
        Me.txtFD_displayno.Name = "txtFD_displayno"
        Me.txtFD_displayno.Size = New System.Drawing.Size(40, 21)
        Me.txtFD_displayno.TabIndex = 2
        Me.txtFD_displayno.Text = ""
        Me.txtFD_displayno.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblFD_displayno
        '
        Me.lblFD_displayno.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFD_displayno.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblFD_displayno.Location = New System.Drawing.Point(340, 30)
        Me.lblFD_displayno.Name = "lblFD_displayno"
        Me.lblFD_displayno.Size = New System.Drawing.Size(54, 21)
        Me.lblFD_displayno.TabIndex = 36
        Me.lblFD_displayno.Text = "字段序号"
        Me.lblFD_displayno.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFD_type
        '
        Me.lblFD_type.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFD_type.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblFD_type.Location = New System.Drawing.Point(204, 30)
        Me.lblFD_type.Name = "lblFD_type"
        Me.lblFD_type.Size = New System.Drawing.Size(54, 21)
        Me.lblFD_type.TabIndex = 1
        Me.lblFD_type.Text = "字段类型"
        Me.lblFD_type.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFD_des
        '
        Me.txtFD_des.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFD_des.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFD_des.Location = New System.Drawing.Point(74, 61)
        Me.txtFD_des.MaxLength = 64
        Me.txtFD_des.Name = "txtFD_des"
        Me.txtFD_des.Size = New System.Drawing.Size(370, 21)
        Me.txtFD_des.TabIndex = 3
        Me.txtFD_des.Text = ""
        '
        'lblFD_des
        '
        Me.lblFD_des.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFD_des.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblFD_des.Location = New System.Drawing.Point(10, 61)
        Me.lblFD_des.Name = "lblFD_des"
        Me.lblFD_des.Size = New System.Drawing.Size(54, 21)
        Me.lblFD_des.TabIndex = 34
        Me.lblFD_des.Text = "字段描述"
        Me.lblFD_des.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFD_name
        '
        Me.lblFD_name.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFD_name.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblFD_name.Location = New System.Drawing.Point(10, 30)
        Me.lblFD_name.Name = "lblFD_name"
        Me.lblFD_name.Size = New System.Drawing.Size(54, 21)
        Me.lblFD_name.TabIndex = 33
        Me.lblFD_name.Text = "字段名称"
        Me.lblFD_name.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnCancel.Location = New System.Drawing.Point(364, 92)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnOK.Location = New System.Drawing.Point(273, 92)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 22)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "确定(&O)"
        '
        'lblFD_dod
        '
        Me.lblFD_dod.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFD_dod.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblFD_dod.Location = New System.Drawing.Point(10, 25)
        Me.lblFD_dod.Name = "lblFD_dod"
        Me.lblFD_dod.Size = New System.Drawing.Size(66, 21)
        Me.lblFD_dod.TabIndex = 38
        Me.lblFD_dod.Text = "小数点位数"
        Me.lblFD_dod.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxFD_type
        '
        Me.cbxFD_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFD_type.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbxFD_type.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbxFD_type.Items.AddRange(New Object() {"整  数：2", "双精度：5", "日  期：7", "文  字：8"})
        Me.cbxFD_type.Location = New System.Drawing.Point(268, 30)
        Me.cbxFD_type.Name = "cbxFD_type"
        Me.cbxFD_type.Size = New System.Drawing.Size(62, 20)
        Me.cbxFD_type.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Desktop
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(125, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(223, 25)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "表结构管理工具——字段信息"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbxBasic
        '
        Me.gbxBasic.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtFD_Name, Me.btnMoreDetail, Me.lblFD_displayno, Me.lblFD_des, Me.lblFD_name, Me.lblFD_type, Me.cbxFD_type, Me.txtFD_des, Me.txtFD_displayno, Me.txtFD_type, Me.btnOK, Me.btnCancel})
        Me.gbxBasic.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gbxBasic.ForeColor = System.Drawing.Color.DarkBlue
        Me.gbxBasic.Location = New System.Drawing.Point(10, 45)
        Me.gbxBasic.Name = "gbxBasic"
        Me.gbxBasic.Size = New System.Drawing.Size(455, 126)
        Me.gbxBasic.TabIndex = 0
        Me.gbxBasic.TabStop = False
        Me.gbxBasic.Text = "基本信息"
        '
        'txtFD_Name
        '
        Me.txtFD_Name.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFD_Name.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFD_Name.Location = New System.Drawing.Point(74, 30)
        Me.txtFD_Name.MaxLength = 63
        Me.txtFD_Name.Name = "txtFD_Name"
        Me.txtFD_Name.Size = New System.Drawing.Size(120, 21)
        Me.txtFD_Name.TabIndex = 37
        Me.txtFD_Name.Text = ""
        '
        'btnMoreDetail
        '
        Me.btnMoreDetail.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnMoreDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnMoreDetail.Location = New System.Drawing.Point(10, 92)
        Me.btnMoreDetail.Name = "btnMoreDetail"
        Me.btnMoreDetail.Size = New System.Drawing.Size(99, 22)
        Me.btnMoreDetail.TabIndex = 4
        Me.btnMoreDetail.Text = BTN_TEXT_MOREDETAILS
        '
        'txtFD_type
        '
        Me.txtFD_type.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFD_type.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFD_type.Location = New System.Drawing.Point(272, 30)
        Me.txtFD_type.Name = "txtFD_type"
        Me.txtFD_type.Size = New System.Drawing.Size(40, 21)
        Me.txtFD_type.TabIndex = 28
        Me.txtFD_type.Text = ""
        Me.txtFD_type.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFD_type.Visible = False
        '
        'cbxFD_FX
        '
        Me.cbxFD_FX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFD_FX.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbxFD_FX.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cbxFD_FX.Items.AddRange(New Object() {"不 分 析", "科目名称", "账面价值", "账面原值", "账面净值", "调整后账面值", "调整后账面原值", "调整后账面净值", "评估价值", "评估原值", "评估净值", "账龄", "备注", "增值率"})
        Me.cbxFD_FX.Location = New System.Drawing.Point(89, 56)
        Me.cbxFD_FX.MaxDropDownItems = 6
        Me.cbxFD_FX.Name = "cbxFD_FX"
        Me.cbxFD_FX.Size = New System.Drawing.Size(157, 20)
        Me.cbxFD_FX.TabIndex = 0
        '
        'gbxMoreDetail
        '
        Me.gbxMoreDetail.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbDot, Me.lblMemo, Me.cbxFD_PrtGroup, Me.Label4, Me.txtFD_PrtName, Me.Label3, Me.ckbFD_IsSubTotal, Me.ckbFD_IsCheck, Me.txtFD_TextLen, Me.lblFD_TextLen, Me.lblFD_dod, Me.ckbFD_IsPrint, Me.cbxFD_FX, Me.Label2})
        Me.gbxMoreDetail.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gbxMoreDetail.ForeColor = System.Drawing.Color.DarkBlue
        Me.gbxMoreDetail.Location = New System.Drawing.Point(10, 181)
        Me.gbxMoreDetail.Name = "gbxMoreDetail"
        Me.gbxMoreDetail.Size = New System.Drawing.Size(455, 155)
        Me.gbxMoreDetail.TabIndex = 42
        Me.gbxMoreDetail.TabStop = False
        Me.gbxMoreDetail.Text = "高级信息"
        Me.gbxMoreDetail.Visible = False
        '
        'cmbDot
        '
        Me.cmbDot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDot.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmbDot.Items.AddRange(New Object() {"任意小数", "0", "1", "2", "3", "4", "5", "6"})
        Me.cmbDot.Location = New System.Drawing.Point(89, 25)
        Me.cmbDot.Name = "cmbDot"
        Me.cmbDot.Size = New System.Drawing.Size(87, 20)
        Me.cmbDot.TabIndex = 51
        '
        'lblMemo
        '
        Me.lblMemo.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblMemo.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblMemo.Location = New System.Drawing.Point(12, 117)
        Me.lblMemo.Name = "lblMemo"
        Me.lblMemo.Size = New System.Drawing.Size(436, 35)
        Me.lblMemo.TabIndex = 50
        Me.lblMemo.Text = "提示："
        '
        'cbxFD_PrtGroup
        '
        Me.cbxFD_PrtGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFD_PrtGroup.Enabled = False
        Me.cbxFD_PrtGroup.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbxFD_PrtGroup.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cbxFD_PrtGroup.Location = New System.Drawing.Point(327, 86)
        Me.cbxFD_PrtGroup.MaxDropDownItems = 6
        Me.cbxFD_PrtGroup.Name = "cbxFD_PrtGroup"
        Me.cbxFD_PrtGroup.Size = New System.Drawing.Size(117, 20)
        Me.cbxFD_PrtGroup.TabIndex = 49
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(263, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 17)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "打印组别"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFD_PrtName
        '
        Me.txtFD_PrtName.Enabled = False
        Me.txtFD_PrtName.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFD_PrtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFD_PrtName.Location = New System.Drawing.Point(89, 85)
        Me.txtFD_PrtName.MaxLength = 63
        Me.txtFD_PrtName.Name = "txtFD_PrtName"
        Me.txtFD_PrtName.Size = New System.Drawing.Size(157, 21)
        Me.txtFD_PrtName.TabIndex = 47
        Me.txtFD_PrtName.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(10, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 17)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "打印名称"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckbFD_IsSubTotal
        '
        Me.ckbFD_IsSubTotal.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ckbFD_IsSubTotal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbFD_IsSubTotal.Location = New System.Drawing.Point(363, 25)
        Me.ckbFD_IsSubTotal.Name = "ckbFD_IsSubTotal"
        Me.ckbFD_IsSubTotal.Size = New System.Drawing.Size(89, 21)
        Me.ckbFD_IsSubTotal.TabIndex = 45
        Me.ckbFD_IsSubTotal.Text = "是否合计"
        Me.ckbFD_IsSubTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckbFD_IsCheck
        '
        Me.ckbFD_IsCheck.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ckbFD_IsCheck.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbFD_IsCheck.Location = New System.Drawing.Point(263, 56)
        Me.ckbFD_IsCheck.Name = "ckbFD_IsCheck"
        Me.ckbFD_IsCheck.Size = New System.Drawing.Size(89, 21)
        Me.ckbFD_IsCheck.TabIndex = 44
        Me.ckbFD_IsCheck.Text = "是否清查"
        Me.ckbFD_IsCheck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFD_TextLen
        '
        Me.txtFD_TextLen.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFD_TextLen.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFD_TextLen.Location = New System.Drawing.Point(263, 25)
        Me.txtFD_TextLen.MaxLength = 3
        Me.txtFD_TextLen.Name = "txtFD_TextLen"
        Me.txtFD_TextLen.Size = New System.Drawing.Size(40, 21)
        Me.txtFD_TextLen.TabIndex = 39
        Me.txtFD_TextLen.Text = ""
        Me.txtFD_TextLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblFD_TextLen
        '
        Me.lblFD_TextLen.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFD_TextLen.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblFD_TextLen.Location = New System.Drawing.Point(199, 25)
        Me.lblFD_TextLen.Name = "lblFD_TextLen"
        Me.lblFD_TextLen.Size = New System.Drawing.Size(54, 21)
        Me.lblFD_TextLen.TabIndex = 40
        Me.lblFD_TextLen.Text = "文本长度"
        Me.lblFD_TextLen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckbFD_IsPrint
        '
        Me.ckbFD_IsPrint.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ckbFD_IsPrint.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ckbFD_IsPrint.Location = New System.Drawing.Point(363, 56)
        Me.ckbFD_IsPrint.Name = "ckbFD_IsPrint"
        Me.ckbFD_IsPrint.Size = New System.Drawing.Size(85, 21)
        Me.ckbFD_IsPrint.TabIndex = 43
        Me.ckbFD_IsPrint.Text = "是否打印"
        Me.ckbFD_IsPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(10, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 21)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "字段分析类型"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmFDInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(475, 180)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.gbxMoreDetail, Me.gbxBasic, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFDInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "字段信息"
        Me.gbxBasic.ResumeLayout(False)
        Me.gbxMoreDetail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
