Partial Class frmTMar_ElementsSet
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器需要下述代码
    Friend WithEvents gbxElementsList As System.Windows.Forms.GroupBox
    Friend WithEvents trvElementsList As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAddRoot As System.Windows.Forms.Button
    Friend WithEvents btnAddSub As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtEleName As System.Windows.Forms.TextBox
    Private components As System.ComponentModel.IContainer

    '注意: 可以在 Windows 窗体设计器中修改以下过程。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTMar_ElementsSet))
        Me.gbxElementsList = New System.Windows.Forms.GroupBox()
        Me.txtEleName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.btnAddSub = New System.Windows.Forms.Button()
        Me.btnAddRoot = New System.Windows.Forms.Button()
        Me.trvElementsList = New System.Windows.Forms.TreeView()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbxElementsList.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxElementsList
        '
        Me.gbxElementsList.Controls.Add(Me.txtEleName)
        Me.gbxElementsList.Controls.Add(Me.Label1)
        Me.gbxElementsList.Controls.Add(Me.btnDel)
        Me.gbxElementsList.Controls.Add(Me.btnAddSub)
        Me.gbxElementsList.Controls.Add(Me.btnAddRoot)
        Me.gbxElementsList.Controls.Add(Me.trvElementsList)
        Me.gbxElementsList.Location = New System.Drawing.Point(10, 10)
        Me.gbxElementsList.Name = "gbxElementsList"
        Me.gbxElementsList.Size = New System.Drawing.Size(263, 238)
        Me.gbxElementsList.TabIndex = 0
        Me.gbxElementsList.TabStop = False
        Me.gbxElementsList.Text = "选择要编辑的因素"
        '
        'txtEleName
        '
        Me.txtEleName.Location = New System.Drawing.Point(74, 208)
        Me.txtEleName.MaxLength = 250
        Me.txtEleName.Name = "txtEleName"
        Me.txtEleName.Size = New System.Drawing.Size(168, 21)
        Me.txtEleName.TabIndex = 5
        Me.txtEleName.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 208)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 21)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "因素名称"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDel
        '
        Me.btnDel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDel.Location = New System.Drawing.Point(170, 176)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(70, 22)
        Me.btnDel.TabIndex = 3
        Me.btnDel.Text = "删除(&D)"
        '
        'btnAddSub
        '
        Me.btnAddSub.Location = New System.Drawing.Point(90, 176)
        Me.btnAddSub.Name = "btnAddSub"
        Me.btnAddSub.Size = New System.Drawing.Size(70, 22)
        Me.btnAddSub.TabIndex = 2
        Me.btnAddSub.Text = "添加子(&F)"
        '
        'btnAddRoot
        '
        Me.btnAddRoot.Location = New System.Drawing.Point(10, 176)
        Me.btnAddRoot.Name = "btnAddRoot"
        Me.btnAddRoot.Size = New System.Drawing.Size(70, 22)
        Me.btnAddRoot.TabIndex = 1
        Me.btnAddRoot.Text = "添加根(&R)"
        '
        'trvElementsList
        '
        Me.trvElementsList.HideSelection = False
        Me.trvElementsList.ImageIndex = -1
        Me.trvElementsList.Location = New System.Drawing.Point(10, 20)
        Me.trvElementsList.Name = "trvElementsList"
        Me.trvElementsList.SelectedImageIndex = -1
        Me.trvElementsList.Size = New System.Drawing.Size(240, 146)
        Me.trvElementsList.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(122, 256)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(70, 22)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(202, 256)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 22)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消(&C)"
        '
        'frmTMar_ElementsSet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(283, 287)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.gbxElementsList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTMar_ElementsSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "因素设定编辑器"
        Me.gbxElementsList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
