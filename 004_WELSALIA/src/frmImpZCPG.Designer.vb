Partial Class frmImpZCPG
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstPrjList As System.Windows.Forms.ListBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnBrowse_Prj As System.Windows.Forms.Button
    Friend WithEvents txtPI_SubjectNo As System.Windows.Forms.TextBox
    Friend WithEvents lblPrjNo As System.Windows.Forms.Label
    Friend WithEvents txtPI_Functionary As System.Windows.Forms.TextBox
    Friend WithEvents txtPI_AssetFirm As System.Windows.Forms.TextBox
    Friend WithEvents txtPI_SubjectName As System.Windows.Forms.TextBox
    Friend WithEvents lblFunctionary As System.Windows.Forms.Label
    Friend WithEvents lblAssetFirm As System.Windows.Forms.Label
    Friend WithEvents lblPrjName As System.Windows.Forms.Label
    Friend WithEvents lblTemplateInf As System.Windows.Forms.Label

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它，不要使用代码编辑器修改它。
    Friend WithEvents txtGZDGDataPath As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmImpZCPG))
        Me.txtGZDGDataPath = New System.Windows.Forms.TextBox()
        Me.lstPrjList = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnBrowse_Prj = New System.Windows.Forms.Button()
        Me.txtPI_SubjectNo = New System.Windows.Forms.TextBox()
        Me.lblPrjNo = New System.Windows.Forms.Label()
        Me.txtPI_Functionary = New System.Windows.Forms.TextBox()
        Me.txtPI_AssetFirm = New System.Windows.Forms.TextBox()
        Me.txtPI_SubjectName = New System.Windows.Forms.TextBox()
        Me.lblFunctionary = New System.Windows.Forms.Label()
        Me.lblAssetFirm = New System.Windows.Forms.Label()
        Me.lblPrjName = New System.Windows.Forms.Label()
        Me.lblTemplateInf = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtGZDGDataPath
        '
        Me.txtGZDGDataPath.Location = New System.Drawing.Point(10, 10)
        Me.txtGZDGDataPath.Name = "txtGZDGDataPath"
        Me.txtGZDGDataPath.ReadOnly = True
        Me.txtGZDGDataPath.Size = New System.Drawing.Size(306, 21)
        Me.txtGZDGDataPath.TabIndex = 0
        Me.txtGZDGDataPath.Text = ""
        '
        'lstPrjList
        '
        Me.lstPrjList.BackColor = System.Drawing.SystemColors.Info
        Me.lstPrjList.HorizontalScrollbar = True
        Me.lstPrjList.ItemHeight = 12
        Me.lstPrjList.Location = New System.Drawing.Point(10, 70)
        Me.lstPrjList.Name = "lstPrjList"
        Me.lstPrjList.Size = New System.Drawing.Size(150, 172)
        Me.lstPrjList.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "项目列表："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(331, 260)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(240, 260)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 22)
        Me.btnOk.TabIndex = 16
        Me.btnOk.Text = "确定(&O)"
        '
        'btnBrowse_Prj
        '
        Me.btnBrowse_Prj.Location = New System.Drawing.Point(331, 10)
        Me.btnBrowse_Prj.Name = "btnBrowse_Prj"
        Me.btnBrowse_Prj.Size = New System.Drawing.Size(80, 22)
        Me.btnBrowse_Prj.TabIndex = 15
        Me.btnBrowse_Prj.Text = "浏览(&B)"
        '
        'txtPI_SubjectNo
        '
        Me.txtPI_SubjectNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_SubjectNo.Location = New System.Drawing.Point(256, 108)
        Me.txtPI_SubjectNo.Name = "txtPI_SubjectNo"
        Me.txtPI_SubjectNo.ReadOnly = True
        Me.txtPI_SubjectNo.Size = New System.Drawing.Size(155, 21)
        Me.txtPI_SubjectNo.TabIndex = 25
        Me.txtPI_SubjectNo.Text = ""
        '
        'lblPrjNo
        '
        Me.lblPrjNo.AutoSize = True
        Me.lblPrjNo.Location = New System.Drawing.Point(168, 112)
        Me.lblPrjNo.Name = "lblPrjNo"
        Me.lblPrjNo.Size = New System.Drawing.Size(54, 17)
        Me.lblPrjNo.TabIndex = 24
        Me.lblPrjNo.Text = "项目编号"
        Me.lblPrjNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPI_Functionary
        '
        Me.txtPI_Functionary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_Functionary.Location = New System.Drawing.Point(256, 219)
        Me.txtPI_Functionary.Name = "txtPI_Functionary"
        Me.txtPI_Functionary.ReadOnly = True
        Me.txtPI_Functionary.Size = New System.Drawing.Size(155, 21)
        Me.txtPI_Functionary.TabIndex = 23
        Me.txtPI_Functionary.Text = ""
        '
        'txtPI_AssetFirm
        '
        Me.txtPI_AssetFirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_AssetFirm.Location = New System.Drawing.Point(256, 182)
        Me.txtPI_AssetFirm.Name = "txtPI_AssetFirm"
        Me.txtPI_AssetFirm.ReadOnly = True
        Me.txtPI_AssetFirm.Size = New System.Drawing.Size(155, 21)
        Me.txtPI_AssetFirm.TabIndex = 22
        Me.txtPI_AssetFirm.Text = ""
        '
        'txtPI_SubjectName
        '
        Me.txtPI_SubjectName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPI_SubjectName.Location = New System.Drawing.Point(256, 145)
        Me.txtPI_SubjectName.Name = "txtPI_SubjectName"
        Me.txtPI_SubjectName.ReadOnly = True
        Me.txtPI_SubjectName.Size = New System.Drawing.Size(155, 21)
        Me.txtPI_SubjectName.TabIndex = 21
        Me.txtPI_SubjectName.Text = ""
        '
        'lblFunctionary
        '
        Me.lblFunctionary.AutoSize = True
        Me.lblFunctionary.Location = New System.Drawing.Point(168, 223)
        Me.lblFunctionary.Name = "lblFunctionary"
        Me.lblFunctionary.Size = New System.Drawing.Size(66, 17)
        Me.lblFunctionary.TabIndex = 20
        Me.lblFunctionary.Text = "项目负责人"
        Me.lblFunctionary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAssetFirm
        '
        Me.lblAssetFirm.AutoSize = True
        Me.lblAssetFirm.Location = New System.Drawing.Point(168, 186)
        Me.lblAssetFirm.Name = "lblAssetFirm"
        Me.lblAssetFirm.Size = New System.Drawing.Size(79, 17)
        Me.lblAssetFirm.TabIndex = 19
        Me.lblAssetFirm.Text = "资产占有单位"
        Me.lblAssetFirm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPrjName
        '
        Me.lblPrjName.AutoSize = True
        Me.lblPrjName.Location = New System.Drawing.Point(168, 149)
        Me.lblPrjName.Name = "lblPrjName"
        Me.lblPrjName.Size = New System.Drawing.Size(54, 17)
        Me.lblPrjName.TabIndex = 18
        Me.lblPrjName.Text = "项目名称"
        Me.lblPrjName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTemplateInf
        '
        Me.lblTemplateInf.AutoSize = True
        Me.lblTemplateInf.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTemplateInf.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblTemplateInf.Location = New System.Drawing.Point(168, 72)
        Me.lblTemplateInf.Name = "lblTemplateInf"
        Me.lblTemplateInf.Size = New System.Drawing.Size(0, 17)
        Me.lblTemplateInf.TabIndex = 26
        Me.lblTemplateInf.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmImpZCPG
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(422, 295)
        Me.Controls.Add(Me.lblTemplateInf)
        Me.Controls.Add(Me.txtPI_SubjectNo)
        Me.Controls.Add(Me.lblPrjNo)
        Me.Controls.Add(Me.txtPI_Functionary)
        Me.Controls.Add(Me.txtPI_AssetFirm)
        Me.Controls.Add(Me.txtPI_SubjectName)
        Me.Controls.Add(Me.lblFunctionary)
        Me.Controls.Add(Me.lblAssetFirm)
        Me.Controls.Add(Me.lblPrjName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtGZDGDataPath)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnBrowse_Prj)
        Me.Controls.Add(Me.lstPrjList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImpZCPG"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "选择GZDG项目文件"
        Me.ResumeLayout(False)

    End Sub
End Class
