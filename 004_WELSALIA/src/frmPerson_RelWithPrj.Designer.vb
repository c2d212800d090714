Partial Class frmPerson_RelWithPrj
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents clbSelRelTB As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ckbSelAll As System.Windows.Forms.CheckBox
    Friend WithEvents lblSelPersonNm As System.Windows.Forms.Label
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改。   不要
    '使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPerson_RelWithPrj))
        Me.clbSelRelTB = New System.Windows.Forms.CheckedListBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ckbSelAll = New System.Windows.Forms.CheckBox
        Me.lblSelPersonNm = New System.Windows.Forms.Label
        Me.ckbFillDateRel = New System.Windows.Forms.CheckBox
        Me.dtpFillDate = New System.Windows.Forms.DateTimePicker
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpCost = New System.Windows.Forms.TabPage
        Me.tbpIncome = New System.Windows.Forms.TabPage
        Me.clbSelTable = New System.Windows.Forms.CheckedListBox
        Me.TabControl1.SuspendLayout()
        Me.tbpCost.SuspendLayout()
        Me.tbpIncome.SuspendLayout()
        Me.SuspendLayout()
        '
        'clbSelRelTB
        '
        Me.clbSelRelTB.Location = New System.Drawing.Point(10, 10)
        Me.clbSelRelTB.Name = "clbSelRelTB"
        Me.clbSelRelTB.Size = New System.Drawing.Size(437, 292)
        Me.clbSelRelTB.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(306, 388)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 22)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(396, 388)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消(&C)"
        '
        'ckbSelAll
        '
        Me.ckbSelAll.Location = New System.Drawing.Point(10, 388)
        Me.ckbSelAll.Name = "ckbSelAll"
        Me.ckbSelAll.Size = New System.Drawing.Size(48, 22)
        Me.ckbSelAll.TabIndex = 4
        Me.ckbSelAll.Text = "全选"
        '
        'lblSelPersonNm
        '
        Me.lblSelPersonNm.AutoSize = True
        Me.lblSelPersonNm.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblSelPersonNm.Location = New System.Drawing.Point(10, 10)
        Me.lblSelPersonNm.Name = "lblSelPersonNm"
        Me.lblSelPersonNm.Size = New System.Drawing.Size(11, 17)
        Me.lblSelPersonNm.TabIndex = 5
        Me.lblSelPersonNm.Text = " "
        Me.lblSelPersonNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckbFillDateRel
        '
        Me.ckbFillDateRel.Location = New System.Drawing.Point(68, 388)
        Me.ckbFillDateRel.Name = "ckbFillDateRel"
        Me.ckbFillDateRel.Size = New System.Drawing.Size(75, 22)
        Me.ckbFillDateRel.TabIndex = 6
        Me.ckbFillDateRel.Text = "日期关联"
        '
        'dtpFillDate
        '
        Me.dtpFillDate.Location = New System.Drawing.Point(153, 388)
        Me.dtpFillDate.Name = "dtpFillDate"
        Me.dtpFillDate.Size = New System.Drawing.Size(115, 21)
        Me.dtpFillDate.TabIndex = 7
        Me.dtpFillDate.Value = New Date(2005, 9, 19, 0, 0, 0, 0)
        Me.dtpFillDate.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tbpCost)
        Me.TabControl1.Controls.Add(Me.tbpIncome)
        Me.TabControl1.Location = New System.Drawing.Point(10, 40)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(466, 338)
        Me.TabControl1.TabIndex = 8
        '
        'tbpCost
        '
        Me.tbpCost.Controls.Add(Me.clbSelRelTB)
        Me.tbpCost.Location = New System.Drawing.Point(4, 21)
        Me.tbpCost.Name = "tbpCost"
        Me.tbpCost.Size = New System.Drawing.Size(458, 313)
        Me.tbpCost.TabIndex = 0
        Me.tbpCost.Text = "成本法"
        '
        'tbpIncome
        '
        Me.tbpIncome.Controls.Add(Me.clbSelTable)
        Me.tbpIncome.Location = New System.Drawing.Point(4, 21)
        Me.tbpIncome.Name = "tbpIncome"
        Me.tbpIncome.Size = New System.Drawing.Size(458, 313)
        Me.tbpIncome.TabIndex = 1
        Me.tbpIncome.Text = "收益法"
        '
        'clbSelTable
        '
        Me.clbSelTable.Location = New System.Drawing.Point(10, 10)
        Me.clbSelTable.Name = "clbSelTable"
        Me.clbSelTable.Size = New System.Drawing.Size(437, 292)
        Me.clbSelTable.TabIndex = 2
        '
        'frmPerson_RelWithPrj
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(488, 423)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.dtpFillDate)
        Me.Controls.Add(Me.ckbFillDateRel)
        Me.Controls.Add(Me.lblSelPersonNm)
        Me.Controls.Add(Me.ckbSelAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPerson_RelWithPrj"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "选择该人员所需关联表"
        Me.TabControl1.ResumeLayout(False)
        Me.tbpCost.ResumeLayout(False)
        Me.tbpIncome.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ckbFillDateRel As System.Windows.Forms.CheckBox
    Friend WithEvents dtpFillDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbpCost As System.Windows.Forms.TabPage
    Friend WithEvents tbpIncome As System.Windows.Forms.TabPage
    Friend WithEvents clbSelTable As System.Windows.Forms.CheckedListBox
End Class
