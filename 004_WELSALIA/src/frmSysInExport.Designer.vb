Partial Class frmSysInExport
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
    Friend WithEvents tbpMarket As System.Windows.Forms.TabPage
    Friend WithEvents tbpTemDoc As System.Windows.Forms.TabPage
    Friend WithEvents tbpTemVar As System.Windows.Forms.TabPage
    Friend WithEvents tbpTemplate As System.Windows.Forms.TabPage
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents rdbtnImport As System.Windows.Forms.RadioButton
    Friend WithEvents rdbtnExport As System.Windows.Forms.RadioButton
    Friend WithEvents lstTemVarSel As System.Windows.Forms.ListBox
    Friend WithEvents tbcSysPort As System.Windows.Forms.TabControl
    Friend WithEvents lstTemplateSel As System.Windows.Forms.ListBox
    Friend WithEvents lblFilePath As System.Windows.Forms.Label
    Friend WithEvents btnFileBrowse As System.Windows.Forms.Button
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents lblMarDescribe As System.Windows.Forms.Label
    Friend WithEvents lblTemplateDescribe As System.Windows.Forms.Label
    Friend WithEvents lblTemplateSel As System.Windows.Forms.Label
    Friend WithEvents lblTemVarDescribe As System.Windows.Forms.Label
    Friend WithEvents lblTemVarSel As System.Windows.Forms.Label
    Friend WithEvents lblTemDocSel As System.Windows.Forms.Label
    Friend WithEvents lstTemDocSel As System.Windows.Forms.ListBox
    Friend WithEvents lblDocSel As System.Windows.Forms.Label
    Friend WithEvents lstDocSel As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDocTem As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSysInExport))
        Me.tbcSysPort = New System.Windows.Forms.TabControl
        Me.tbpMarket = New System.Windows.Forms.TabPage
        Me.lblMarDescribe = New System.Windows.Forms.Label
        Me.tbpTemDoc = New System.Windows.Forms.TabPage
        Me.lstDocSel = New System.Windows.Forms.ListBox
        Me.lblDocSel = New System.Windows.Forms.Label
        Me.lblTemDocSel = New System.Windows.Forms.Label
        Me.lstTemDocSel = New System.Windows.Forms.ListBox
        Me.lblDocTem = New System.Windows.Forms.Label
        Me.tbpTemVar = New System.Windows.Forms.TabPage
        Me.lblTemVarSel = New System.Windows.Forms.Label
        Me.lblTemVarDescribe = New System.Windows.Forms.Label
        Me.lstTemVarSel = New System.Windows.Forms.ListBox
        Me.tbpTemplate = New System.Windows.Forms.TabPage
        Me.lblTemplateSel = New System.Windows.Forms.Label
        Me.lblTemplateDescribe = New System.Windows.Forms.Label
        Me.lstTemplateSel = New System.Windows.Forms.ListBox
        Me.lblFilePath = New System.Windows.Forms.Label
        Me.btnFileBrowse = New System.Windows.Forms.Button
        Me.txtFilePath = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.rdbtnImport = New System.Windows.Forms.RadioButton
        Me.rdbtnExport = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbcSysPort.SuspendLayout()
        Me.tbpMarket.SuspendLayout()
        Me.tbpTemDoc.SuspendLayout()
        Me.tbpTemVar.SuspendLayout()
        Me.tbpTemplate.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcSysPort
        '
        Me.tbcSysPort.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tbcSysPort.Controls.Add(Me.tbpMarket)
        Me.tbcSysPort.Controls.Add(Me.tbpTemDoc)
        Me.tbcSysPort.Controls.Add(Me.tbpTemVar)
        Me.tbcSysPort.Controls.Add(Me.tbpTemplate)
        Me.tbcSysPort.Location = New System.Drawing.Point(8, 10)
        Me.tbcSysPort.Name = "tbcSysPort"
        Me.tbcSysPort.SelectedIndex = 0
        Me.tbcSysPort.Size = New System.Drawing.Size(375, 156)
        Me.tbcSysPort.TabIndex = 0
        '
        'tbpMarket
        '
        Me.tbpMarket.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbpMarket.Controls.Add(Me.lblMarDescribe)
        Me.tbpMarket.Location = New System.Drawing.Point(4, 24)
        Me.tbpMarket.Name = "tbpMarket"
        Me.tbpMarket.Size = New System.Drawing.Size(367, 128)
        Me.tbpMarket.TabIndex = 0
        Me.tbpMarket.Text = "市价法参数"
        '
        'lblMarDescribe
        '
        Me.lblMarDescribe.Location = New System.Drawing.Point(20, 20)
        Me.lblMarDescribe.Name = "lblMarDescribe"
        Me.lblMarDescribe.Size = New System.Drawing.Size(276, 68)
        Me.lblMarDescribe.TabIndex = 0
        Me.lblMarDescribe.Text = "市价法相关设置包括：                        市价法中使用特性和因素的相关设置。  " & _
        "       在选择了指定的文件后，可以进行导入导出操作。"
        '
        'tbpTemDoc
        '
        Me.tbpTemDoc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbpTemDoc.Controls.Add(Me.lstDocSel)
        Me.tbpTemDoc.Controls.Add(Me.lblDocSel)
        Me.tbpTemDoc.Controls.Add(Me.lblTemDocSel)
        Me.tbpTemDoc.Controls.Add(Me.lstTemDocSel)
        Me.tbpTemDoc.Controls.Add(Me.lblDocTem)
        Me.tbpTemDoc.Location = New System.Drawing.Point(4, 24)
        Me.tbpTemDoc.Name = "tbpTemDoc"
        Me.tbpTemDoc.Size = New System.Drawing.Size(367, 128)
        Me.tbpTemDoc.TabIndex = 1
        Me.tbpTemDoc.Text = "文档模版"
        '
        'lstDocSel
        '
        Me.lstDocSel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstDocSel.HorizontalScrollbar = True
        Me.lstDocSel.ItemHeight = 12
        Me.lstDocSel.Location = New System.Drawing.Point(184, 30)
        Me.lstDocSel.Name = "lstDocSel"
        Me.lstDocSel.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDocSel.Size = New System.Drawing.Size(160, 86)
        Me.lstDocSel.TabIndex = 13
        '
        'lblDocSel
        '
        Me.lblDocSel.AutoSize = True
        Me.lblDocSel.Location = New System.Drawing.Point(184, 10)
        Me.lblDocSel.Name = "lblDocSel"
        Me.lblDocSel.Size = New System.Drawing.Size(54, 17)
        Me.lblDocSel.TabIndex = 12
        Me.lblDocSel.Text = "文档选择"
        Me.lblDocSel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTemDocSel
        '
        Me.lblTemDocSel.AutoSize = True
        Me.lblTemDocSel.Location = New System.Drawing.Point(16, 10)
        Me.lblTemDocSel.Name = "lblTemDocSel"
        Me.lblTemDocSel.Size = New System.Drawing.Size(103, 17)
        Me.lblTemDocSel.TabIndex = 11
        Me.lblTemDocSel.Text = "文档所属模版选择"
        Me.lblTemDocSel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstTemDocSel
        '
        Me.lstTemDocSel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTemDocSel.HorizontalScrollbar = True
        Me.lstTemDocSel.ItemHeight = 12
        Me.lstTemDocSel.Location = New System.Drawing.Point(16, 30)
        Me.lstTemDocSel.Name = "lstTemDocSel"
        Me.lstTemDocSel.Size = New System.Drawing.Size(160, 86)
        Me.lstTemDocSel.TabIndex = 10
        '
        'lblDocTem
        '
        Me.lblDocTem.Location = New System.Drawing.Point(20, 20)
        Me.lblDocTem.Name = "lblDocTem"
        Me.lblDocTem.Size = New System.Drawing.Size(236, 29)
        Me.lblDocTem.TabIndex = 14
        '
        'tbpTemVar
        '
        Me.tbpTemVar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbpTemVar.Controls.Add(Me.lblTemVarSel)
        Me.tbpTemVar.Controls.Add(Me.lblTemVarDescribe)
        Me.tbpTemVar.Controls.Add(Me.lstTemVarSel)
        Me.tbpTemVar.Location = New System.Drawing.Point(4, 24)
        Me.tbpTemVar.Name = "tbpTemVar"
        Me.tbpTemVar.Size = New System.Drawing.Size(367, 128)
        Me.tbpTemVar.TabIndex = 2
        Me.tbpTemVar.Text = "文档变量"
        '
        'lblTemVarSel
        '
        Me.lblTemVarSel.AutoSize = True
        Me.lblTemVarSel.Location = New System.Drawing.Point(184, 10)
        Me.lblTemVarSel.Name = "lblTemVarSel"
        Me.lblTemVarSel.Size = New System.Drawing.Size(103, 17)
        Me.lblTemVarSel.TabIndex = 9
        Me.lblTemVarSel.Text = "变量所属模版选择"
        Me.lblTemVarSel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTemVarDescribe
        '
        Me.lblTemVarDescribe.Location = New System.Drawing.Point(20, 20)
        Me.lblTemVarDescribe.Name = "lblTemVarDescribe"
        Me.lblTemVarDescribe.Size = New System.Drawing.Size(153, 96)
        Me.lblTemVarDescribe.TabIndex = 8
        Me.lblTemVarDescribe.Text = "    文档变量是文档模板和项目数据之间的桥梁，将在生成文档时应用。不同会计制度的评估项目，需要不同的变量。用户进行导入导出操作时，需要指定会计制度。"
        '
        'lstTemVarSel
        '
        Me.lstTemVarSel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTemVarSel.HorizontalScrollbar = True
        Me.lstTemVarSel.ItemHeight = 12
        Me.lstTemVarSel.Location = New System.Drawing.Point(184, 30)
        Me.lstTemVarSel.Name = "lstTemVarSel"
        Me.lstTemVarSel.Size = New System.Drawing.Size(160, 86)
        Me.lstTemVarSel.TabIndex = 6
        '
        'tbpTemplate
        '
        Me.tbpTemplate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbpTemplate.Controls.Add(Me.lblTemplateSel)
        Me.tbpTemplate.Controls.Add(Me.lblTemplateDescribe)
        Me.tbpTemplate.Controls.Add(Me.lstTemplateSel)
        Me.tbpTemplate.Location = New System.Drawing.Point(4, 24)
        Me.tbpTemplate.Name = "tbpTemplate"
        Me.tbpTemplate.Size = New System.Drawing.Size(367, 128)
        Me.tbpTemplate.TabIndex = 3
        Me.tbpTemplate.Text = "会计制度模板"
        '
        'lblTemplateSel
        '
        Me.lblTemplateSel.AutoSize = True
        Me.lblTemplateSel.Location = New System.Drawing.Point(184, 10)
        Me.lblTemplateSel.Name = "lblTemplateSel"
        Me.lblTemplateSel.Size = New System.Drawing.Size(128, 17)
        Me.lblTemplateSel.TabIndex = 8
        Me.lblTemplateSel.Text = "请选择需要导出的模版"
        Me.lblTemplateSel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTemplateDescribe
        '
        Me.lblTemplateDescribe.Location = New System.Drawing.Point(20, 20)
        Me.lblTemplateDescribe.Name = "lblTemplateDescribe"
        Me.lblTemplateDescribe.Size = New System.Drawing.Size(153, 96)
        Me.lblTemplateDescribe.TabIndex = 7
        Me.lblTemplateDescribe.Text = "    会计制度是项目评估的基础。系统预定义了以下几个模版：企业、工业、金融业、民间非营利组织以及小企业会计制度。用户也可以自定义新的模板，并进行导入导出。"
        '
        'lstTemplateSel
        '
        Me.lstTemplateSel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTemplateSel.HorizontalScrollbar = True
        Me.lstTemplateSel.ItemHeight = 12
        Me.lstTemplateSel.Location = New System.Drawing.Point(184, 30)
        Me.lstTemplateSel.Name = "lstTemplateSel"
        Me.lstTemplateSel.Size = New System.Drawing.Size(160, 86)
        Me.lstTemplateSel.TabIndex = 6
        '
        'lblFilePath
        '
        Me.lblFilePath.AutoSize = True
        Me.lblFilePath.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFilePath.Location = New System.Drawing.Point(10, 55)
        Me.lblFilePath.Name = "lblFilePath"
        Me.lblFilePath.Size = New System.Drawing.Size(54, 17)
        Me.lblFilePath.TabIndex = 2
        Me.lblFilePath.Text = "文件选择"
        Me.lblFilePath.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnFileBrowse
        '
        Me.btnFileBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFileBrowse.Location = New System.Drawing.Point(283, 20)
        Me.btnFileBrowse.Name = "btnFileBrowse"
        Me.btnFileBrowse.Size = New System.Drawing.Size(72, 24)
        Me.btnFileBrowse.TabIndex = 1
        Me.btnFileBrowse.Text = "浏览..."
        '
        'txtFilePath
        '
        Me.txtFilePath.Location = New System.Drawing.Point(80, 52)
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.ReadOnly = True
        Me.txtFilePath.Size = New System.Drawing.Size(275, 21)
        Me.txtFilePath.TabIndex = 0
        Me.txtFilePath.Text = ""
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(210, 272)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 22)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定(&O)"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(300, 272)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 22)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "关闭(&C)"
        '
        'rdbtnImport
        '
        Me.rdbtnImport.Location = New System.Drawing.Point(96, 20)
        Me.rdbtnImport.Name = "rdbtnImport"
        Me.rdbtnImport.Size = New System.Drawing.Size(81, 20)
        Me.rdbtnImport.TabIndex = 4
        Me.rdbtnImport.Text = "导入"
        '
        'rdbtnExport
        '
        Me.rdbtnExport.Checked = True
        Me.rdbtnExport.Location = New System.Drawing.Point(12, 20)
        Me.rdbtnExport.Name = "rdbtnExport"
        Me.rdbtnExport.Size = New System.Drawing.Size(73, 20)
        Me.rdbtnExport.TabIndex = 3
        Me.rdbtnExport.TabStop = True
        Me.rdbtnExport.Text = "导出"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnFileBrowse)
        Me.GroupBox1.Controls.Add(Me.txtFilePath)
        Me.GroupBox1.Controls.Add(Me.lblFilePath)
        Me.GroupBox1.Controls.Add(Me.rdbtnImport)
        Me.GroupBox1.Controls.Add(Me.rdbtnExport)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 171)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(370, 88)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "操作方式及文件选择"
        '
        'frmSysInExport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(390, 303)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbcSysPort)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSysInExport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "系统信息导入导出"
        Me.tbcSysPort.ResumeLayout(False)
        Me.tbpMarket.ResumeLayout(False)
        Me.tbpTemDoc.ResumeLayout(False)
        Me.tbpTemVar.ResumeLayout(False)
        Me.tbpTemplate.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
