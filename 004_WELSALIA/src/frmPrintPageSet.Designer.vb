Partial Class frmPrintPageSet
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

    Friend WithEvents lblSetNum As System.Windows.Forms.Label
    Friend WithEvents txtSetPageNum As System.Windows.Forms.TextBox
    Friend WithEvents lblPageNumPos As System.Windows.Forms.Label
    Friend WithEvents rbtDownLeft As System.Windows.Forms.RadioButton
    Private WithEvents rbtDownMid As System.Windows.Forms.RadioButton
    Friend WithEvents rbtDownRight As System.Windows.Forms.RadioButton
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCance As System.Windows.Forms.Button
    Friend WithEvents gbxPageSet As System.Windows.Forms.GroupBox
    Friend WithEvents ckbPrintPageNum As System.Windows.Forms.CheckBox
    Friend WithEvents ckbColPrint As System.Windows.Forms.CheckBox
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPrintPageSet))
        Me.lblSetNum = New System.Windows.Forms.Label
        Me.txtSetPageNum = New System.Windows.Forms.TextBox
        Me.lblPageNumPos = New System.Windows.Forms.Label
        Me.rbtDownLeft = New System.Windows.Forms.RadioButton
        Me.rbtDownMid = New System.Windows.Forms.RadioButton
        Me.rbtDownRight = New System.Windows.Forms.RadioButton
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCance = New System.Windows.Forms.Button
        Me.gbxPageSet = New System.Windows.Forms.GroupBox
        Me.ckbPrintPageNum = New System.Windows.Forms.CheckBox
        Me.ckbColPrint = New System.Windows.Forms.CheckBox
        Me.gbxPageSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSetNum
        '
        Me.lblSetNum.Location = New System.Drawing.Point(5, 48)
        Me.lblSetNum.Name = "lblSetNum"
        Me.lblSetNum.Size = New System.Drawing.Size(118, 20)
        Me.lblSetNum.TabIndex = 1
        Me.lblSetNum.Text = "指定页码起始编号"
        Me.lblSetNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSetPageNum
        '
        Me.txtSetPageNum.Location = New System.Drawing.Point(136, 47)
        Me.txtSetPageNum.MaxLength = 4
        Me.txtSetPageNum.Name = "txtSetPageNum"
        Me.txtSetPageNum.Size = New System.Drawing.Size(96, 21)
        Me.txtSetPageNum.TabIndex = 2
        Me.txtSetPageNum.Text = ""
        '
        'lblPageNumPos
        '
        Me.lblPageNumPos.Location = New System.Drawing.Point(5, 80)
        Me.lblPageNumPos.Name = "lblPageNumPos"
        Me.lblPageNumPos.Size = New System.Drawing.Size(93, 20)
        Me.lblPageNumPos.TabIndex = 3
        Me.lblPageNumPos.Text = "页码编号位置"
        Me.lblPageNumPos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbtDownLeft
        '
        Me.rbtDownLeft.Location = New System.Drawing.Point(96, 80)
        Me.rbtDownLeft.Name = "rbtDownLeft"
        Me.rbtDownLeft.Size = New System.Drawing.Size(56, 20)
        Me.rbtDownLeft.TabIndex = 4
        Me.rbtDownLeft.Text = "左下"
        '
        'rbtDownMid
        '
        Me.rbtDownMid.Location = New System.Drawing.Point(152, 80)
        Me.rbtDownMid.Name = "rbtDownMid"
        Me.rbtDownMid.Size = New System.Drawing.Size(48, 20)
        Me.rbtDownMid.TabIndex = 5
        Me.rbtDownMid.Text = "中"
        '
        'rbtDownRight
        '
        Me.rbtDownRight.Location = New System.Drawing.Point(192, 80)
        Me.rbtDownRight.Name = "rbtDownRight"
        Me.rbtDownRight.Size = New System.Drawing.Size(51, 20)
        Me.rbtDownRight.TabIndex = 6
        Me.rbtDownRight.Text = "右下"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(88, 160)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 25)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "确定"
        '
        'btnCance
        '
        Me.btnCance.Location = New System.Drawing.Point(176, 160)
        Me.btnCance.Name = "btnCance"
        Me.btnCance.Size = New System.Drawing.Size(80, 25)
        Me.btnCance.TabIndex = 8
        Me.btnCance.Text = "取消"
        '
        'gbxPageSet
        '
        Me.gbxPageSet.Controls.Add(Me.rbtDownRight)
        Me.gbxPageSet.Controls.Add(Me.rbtDownMid)
        Me.gbxPageSet.Controls.Add(Me.rbtDownLeft)
        Me.gbxPageSet.Controls.Add(Me.txtSetPageNum)
        Me.gbxPageSet.Controls.Add(Me.lblSetNum)
        Me.gbxPageSet.Controls.Add(Me.ckbPrintPageNum)
        Me.gbxPageSet.Controls.Add(Me.lblPageNumPos)
        Me.gbxPageSet.Location = New System.Drawing.Point(10, 10)
        Me.gbxPageSet.Name = "gbxPageSet"
        Me.gbxPageSet.Size = New System.Drawing.Size(246, 110)
        Me.gbxPageSet.TabIndex = 9
        Me.gbxPageSet.TabStop = False
        Me.gbxPageSet.Text = "页码设置"
        '
        'ckbPrintPageNum
        '
        Me.ckbPrintPageNum.Location = New System.Drawing.Point(10, 16)
        Me.ckbPrintPageNum.Name = "ckbPrintPageNum"
        Me.ckbPrintPageNum.Size = New System.Drawing.Size(94, 20)
        Me.ckbPrintPageNum.TabIndex = 0
        Me.ckbPrintPageNum.Text = "打印页码"
        '
        'ckbColPrint
        '
        Me.ckbColPrint.Location = New System.Drawing.Point(16, 128)
        Me.ckbColPrint.Name = "ckbColPrint"
        Me.ckbColPrint.Size = New System.Drawing.Size(104, 20)
        Me.ckbColPrint.TabIndex = 7
        Me.ckbColPrint.Text = "清查格式"
        '
        'frmPrintPageSet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(266, 194)
        Me.Controls.Add(Me.gbxPageSet)
        Me.Controls.Add(Me.btnCance)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.ckbColPrint)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintPageSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "打印格式设置"
        Me.gbxPageSet.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
