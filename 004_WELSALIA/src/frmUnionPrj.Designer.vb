Partial Class frmUnionPrj
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents lblAssetFirm As System.Windows.Forms.Label
    Friend WithEvents lblPrjName As System.Windows.Forms.Label
    Friend WithEvents lsbPrjList As System.Windows.Forms.ListBox
    Friend WithEvents lblFunctionary As System.Windows.Forms.Label
    Friend WithEvents txtPI_SubjectName As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtPI_AssetFirm As System.Windows.Forms.TextBox
    Friend WithEvents txtPI_Functionary As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents rbnOpenPrj As System.Windows.Forms.RadioButton
    Friend WithEvents rbnNewPrj As System.Windows.Forms.RadioButton
    Friend WithEvents txtPrjNo As System.Windows.Forms.TextBox
    Friend WithEvents lblNew As System.Windows.Forms.Label
    Friend WithEvents gbxOpenPrjList As System.Windows.Forms.GroupBox
    Friend WithEvents txtPI_SubjectNo As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lblPrjNo As System.Windows.Forms.Label
    Friend WithEvents lblTemplateInf As System.Windows.Forms.Label
    Friend WithEvents btnDel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lsbPrjList = New System.Windows.Forms.ListBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbxOpenPrjList = New System.Windows.Forms.GroupBox()
        Me.txtPI_SubjectNo = New System.Windows.Forms.TextBox()
        Me.lblPrjNo = New System.Windows.Forms.Label()
        Me.lblTemplateInf = New System.Windows.Forms.Label()
        Me.txtPI_Functionary = New System.Windows.Forms.TextBox()
        Me.txtPI_AssetFirm = New System.Windows.Forms.TextBox()
        Me.txtPI_SubjectName = New System.Windows.Forms.TextBox()
        Me.lblFunctionary = New System.Windows.Forms.Label()
        Me.lblAssetFirm = New System.Windows.Forms.Label()
        Me.lblPrjName = New System.Windows.Forms.Label()
        Me.txtPrjNo = New System.Windows.Forms.TextBox()
        Me.lblNew = New System.Windows.Forms.Label()
        Me.rbnNewPrj = New System.Windows.Forms.RadioButton()
        Me.rbnOpenPrj = New System.Windows.Forms.RadioButton()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.gbxOpenPrjList.SuspendLayout()
        Me.SuspendLayout()
        '
        'lsbPrjList
        '
        Me.lsbPrjList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lsbPrjList.HorizontalScrollbar = True
        Me.lsbPrjList.ItemHeight = 12
        Me.lsbPrjList.Location = New System.Drawing.Point(10, 20)
        Me.lsbPrjList.Name = "lsbPrjList"
        Me.lsbPrjList.Size = New System.Drawing.Size(160, 146)
        Me.lsbPrjList.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(272, 253)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(87, 22)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(368, 253)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 22)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消(&C)"
        '
        'gbxOpenPrjList
        '
        Me.gbxOpenPrjList.Controls.Add(Me.txtPI_SubjectNo)
        Me.gbxOpenPrjList.Controls.Add(Me.lblPrjNo)
        Me.gbxOpenPrjList.Controls.Add(Me.lblTemplateInf)
        Me.gbxOpenPrjList.Controls.Add(Me.txtPI_Functionary)
        Me.gbxOpenPrjList.Controls.Add(Me.txtPI_AssetFirm)
        Me.gbxOpenPrjList.Controls.Add(Me.txtPI_SubjectName)
        Me.gbxOpenPrjList.Controls.Add(Me.lblFunctionary)
        Me.gbxOpenPrjList.Controls.Add(Me.lblAssetFirm)
        Me.gbxOpenPrjList.Controls.Add(Me.lblPrjName)
        Me.gbxOpenPrjList.Controls.Add(Me.lsbPrjList)
        Me.gbxOpenPrjList.Location = New System.Drawing.Point(10, 66)
        Me.gbxOpenPrjList.Name = "gbxOpenPrjList"
        Me.gbxOpenPrjList.Size = New System.Drawing.Size(446, 177)
        Me.gbxOpenPrjList.TabIndex = 3
        Me.gbxOpenPrjList.TabStop = False
        Me.gbxOpenPrjList.Text = "项目信息"
        '
        'txtPI_SubjectNo
        '
        Me.txtPI_SubjectNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_SubjectNo.Location = New System.Drawing.Point(270, 54)
        Me.txtPI_SubjectNo.Name = "txtPI_SubjectNo"
        Me.txtPI_SubjectNo.ReadOnly = True
        Me.txtPI_SubjectNo.Size = New System.Drawing.Size(164, 21)
        Me.txtPI_SubjectNo.TabIndex = 8
        Me.txtPI_SubjectNo.Text = ""
        '
        'lblPrjNo
        '
        Me.lblPrjNo.Location = New System.Drawing.Point(178, 56)
        Me.lblPrjNo.Name = "lblPrjNo"
        Me.lblPrjNo.Size = New System.Drawing.Size(70, 21)
        Me.lblPrjNo.TabIndex = 7
        Me.lblPrjNo.Text = "项目编号"
        Me.lblPrjNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTemplateInf
        '
        Me.lblTemplateInf.AutoSize = True
        Me.lblTemplateInf.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTemplateInf.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblTemplateInf.Location = New System.Drawing.Point(178, 25)
        Me.lblTemplateInf.Name = "lblTemplateInf"
        Me.lblTemplateInf.Size = New System.Drawing.Size(0, 17)
        Me.lblTemplateInf.TabIndex = 6
        Me.lblTemplateInf.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPI_Functionary
        '
        Me.txtPI_Functionary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_Functionary.Location = New System.Drawing.Point(270, 144)
        Me.txtPI_Functionary.Name = "txtPI_Functionary"
        Me.txtPI_Functionary.ReadOnly = True
        Me.txtPI_Functionary.Size = New System.Drawing.Size(164, 21)
        Me.txtPI_Functionary.TabIndex = 5
        Me.txtPI_Functionary.Text = ""
        '
        'txtPI_AssetFirm
        '
        Me.txtPI_AssetFirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_AssetFirm.Location = New System.Drawing.Point(270, 114)
        Me.txtPI_AssetFirm.Name = "txtPI_AssetFirm"
        Me.txtPI_AssetFirm.ReadOnly = True
        Me.txtPI_AssetFirm.Size = New System.Drawing.Size(164, 21)
        Me.txtPI_AssetFirm.TabIndex = 4
        Me.txtPI_AssetFirm.Text = ""
        '
        'txtPI_SubjectName
        '
        Me.txtPI_SubjectName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_SubjectName.Location = New System.Drawing.Point(270, 84)
        Me.txtPI_SubjectName.Name = "txtPI_SubjectName"
        Me.txtPI_SubjectName.ReadOnly = True
        Me.txtPI_SubjectName.Size = New System.Drawing.Size(164, 21)
        Me.txtPI_SubjectName.TabIndex = 3
        Me.txtPI_SubjectName.Text = ""
        '
        'lblFunctionary
        '
        Me.lblFunctionary.Location = New System.Drawing.Point(178, 145)
        Me.lblFunctionary.Name = "lblFunctionary"
        Me.lblFunctionary.Size = New System.Drawing.Size(79, 21)
        Me.lblFunctionary.TabIndex = 2
        Me.lblFunctionary.Text = "项目负责人"
        Me.lblFunctionary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAssetFirm
        '
        Me.lblAssetFirm.Location = New System.Drawing.Point(178, 115)
        Me.lblAssetFirm.Name = "lblAssetFirm"
        Me.lblAssetFirm.Size = New System.Drawing.Size(97, 21)
        Me.lblAssetFirm.TabIndex = 1
        Me.lblAssetFirm.Text = "资产占有单位"
        Me.lblAssetFirm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPrjName
        '
        Me.lblPrjName.Location = New System.Drawing.Point(178, 85)
        Me.lblPrjName.Name = "lblPrjName"
        Me.lblPrjName.Size = New System.Drawing.Size(70, 21)
        Me.lblPrjName.TabIndex = 0
        Me.lblPrjName.Text = "项目名称"
        Me.lblPrjName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPrjNo
        '
        Me.txtPrjNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPrjNo.Enabled = False
        Me.txtPrjNo.Location = New System.Drawing.Point(8, 32)
        Me.txtPrjNo.Name = "txtPrjNo"
        Me.txtPrjNo.Size = New System.Drawing.Size(223, 21)
        Me.txtPrjNo.TabIndex = 5
        Me.txtPrjNo.Text = ""
        '
        'lblNew
        '
        Me.lblNew.AutoSize = True
        Me.lblNew.Location = New System.Drawing.Point(8, 12)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(60, 17)
        Me.lblNew.TabIndex = 4
        Me.lblNew.Text = "项目编号:"
        Me.lblNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbnNewPrj
        '
        Me.rbnNewPrj.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbnNewPrj.Location = New System.Drawing.Point(10, 10)
        Me.rbnNewPrj.Name = "rbnNewPrj"
        Me.rbnNewPrj.Size = New System.Drawing.Size(91, 18)
        Me.rbnNewPrj.TabIndex = 6
        Me.rbnNewPrj.Text = "新建项目"
        Me.rbnNewPrj.Visible = False
        '
        'rbnOpenPrj
        '
        Me.rbnOpenPrj.Checked = True
        Me.rbnOpenPrj.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbnOpenPrj.Location = New System.Drawing.Point(10, 38)
        Me.rbnOpenPrj.Name = "rbnOpenPrj"
        Me.rbnOpenPrj.Size = New System.Drawing.Size(118, 18)
        Me.rbnOpenPrj.TabIndex = 7
        Me.rbnOpenPrj.TabStop = True
        Me.rbnOpenPrj.Text = "打开项目"
        Me.rbnOpenPrj.Visible = False
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.Location = New System.Drawing.Point(178, 253)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(87, 22)
        Me.btnBrowse.TabIndex = 8
        Me.btnBrowse.Text = "目录选择(&S)"
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(10, 253)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(87, 22)
        Me.btnDel.TabIndex = 9
        Me.btnDel.Text = "删除项目(&D)"
        '
        'frmUnionPrj
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(466, 286)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.rbnOpenPrj)
        Me.Controls.Add(Me.rbnNewPrj)
        Me.Controls.Add(Me.txtPrjNo)
        Me.Controls.Add(Me.lblNew)
        Me.Controls.Add(Me.gbxOpenPrjList)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUnionPrj"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.gbxOpenPrjList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
