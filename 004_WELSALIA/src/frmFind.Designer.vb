Partial Class frmFind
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

    'Windows Form 设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows Form 设计器所必需的
    '可以使用 Windows Form 设计器修改此过程。
    '不要使用代码编辑器修改它。
    Friend WithEvents labText As System.Windows.Forms.Label
    Friend WithEvents cmdFindNext As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents chkControl2 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdReplace As System.Windows.Forms.Button
    Friend WithEvents cmbFindKind As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdReplaceAll As System.Windows.Forms.Button
    Friend WithEvents labReplace As System.Windows.Forms.Label
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents txtReplace As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbDirect As System.Windows.Forms.ComboBox
    Friend WithEvents chkOnlyCol As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFind))
        Me.labText = New System.Windows.Forms.Label
        Me.labReplace = New System.Windows.Forms.Label
        Me.cmdFindNext = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.chkControl2 = New System.Windows.Forms.CheckBox
        Me.cmdReplace = New System.Windows.Forms.Button
        Me.cmbFindKind = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdReplaceAll = New System.Windows.Forms.Button
        Me.txtFind = New System.Windows.Forms.TextBox
        Me.txtReplace = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbDirect = New System.Windows.Forms.ComboBox
        Me.chkOnlyCol = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'labText
        '
        Me.labText.AutoSize = True
        Me.labText.Location = New System.Drawing.Point(10, 10)
        Me.labText.Name = "labText"
        Me.labText.Size = New System.Drawing.Size(66, 17)
        Me.labText.TabIndex = 1
        Me.labText.Text = "查找内容："
        Me.labText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labReplace
        '
        Me.labReplace.AutoSize = True
        Me.labReplace.Location = New System.Drawing.Point(10, 72)
        Me.labReplace.Name = "labReplace"
        Me.labReplace.Size = New System.Drawing.Size(54, 17)
        Me.labReplace.TabIndex = 3
        Me.labReplace.Text = "替换值："
        Me.labReplace.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdFindNext
        '
        Me.cmdFindNext.Location = New System.Drawing.Point(316, 37)
        Me.cmdFindNext.Name = "cmdFindNext"
        Me.cmdFindNext.Size = New System.Drawing.Size(96, 22)
        Me.cmdFindNext.TabIndex = 5
        Me.cmdFindNext.Text = "查找下一个(&F)"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(316, 68)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(96, 22)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "关闭(&C)"
        '
        'chkControl2
        '
        Me.chkControl2.Location = New System.Drawing.Point(190, 166)
        Me.chkControl2.Name = "chkControl2"
        Me.chkControl2.Size = New System.Drawing.Size(112, 20)
        Me.chkControl2.TabIndex = 4
        Me.chkControl2.Text = "单元格匹配(&O)"
        '
        'cmdReplace
        '
        Me.cmdReplace.Location = New System.Drawing.Point(316, 101)
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.Size = New System.Drawing.Size(96, 22)
        Me.cmdReplace.TabIndex = 7
        '
        'cmbFindKind
        '
        Me.cmbFindKind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFindKind.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbFindKind.Location = New System.Drawing.Point(102, 136)
        Me.cmbFindKind.Name = "cmbFindKind"
        Me.cmbFindKind.Size = New System.Drawing.Size(80, 20)
        Me.cmbFindKind.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 20)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "搜索方式(&S)："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdReplaceAll
        '
        Me.cmdReplaceAll.Location = New System.Drawing.Point(316, 134)
        Me.cmdReplaceAll.Name = "cmdReplaceAll"
        Me.cmdReplaceAll.Size = New System.Drawing.Size(96, 22)
        Me.cmdReplaceAll.TabIndex = 8
        '
        'txtFind
        '
        Me.txtFind.Location = New System.Drawing.Point(10, 37)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(296, 21)
        Me.txtFind.TabIndex = 0
        Me.txtFind.Text = ""
        '
        'txtReplace
        '
        Me.txtReplace.Location = New System.Drawing.Point(10, 101)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(296, 21)
        Me.txtReplace.TabIndex = 1
        Me.txtReplace.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 166)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 20)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "方向(&D)："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbDirect
        '
        Me.cmbDirect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDirect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbDirect.Location = New System.Drawing.Point(102, 166)
        Me.cmbDirect.Name = "cmbDirect"
        Me.cmbDirect.Size = New System.Drawing.Size(80, 20)
        Me.cmbDirect.TabIndex = 3
        '
        'chkOnlyCol
        '
        Me.chkOnlyCol.Location = New System.Drawing.Point(190, 136)
        Me.chkOnlyCol.Name = "chkOnlyCol"
        Me.chkOnlyCol.Size = New System.Drawing.Size(125, 20)
        Me.chkOnlyCol.TabIndex = 17
        Me.chkOnlyCol.Text = "仅当前列搜索(&C)"
        '
        'frmFind
        '
        Me.AcceptButton = Me.cmdFindNext
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(423, 200)
        Me.Controls.Add(Me.chkOnlyCol)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtReplace)
        Me.Controls.Add(Me.txtFind)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.labReplace)
        Me.Controls.Add(Me.labText)
        Me.Controls.Add(Me.cmbDirect)
        Me.Controls.Add(Me.cmdReplaceAll)
        Me.Controls.Add(Me.cmbFindKind)
        Me.Controls.Add(Me.cmdReplace)
        Me.Controls.Add(Me.chkControl2)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFindNext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFind"
        Me.ShowInTaskbar = False
        Me.Text = "查找"
        Me.ResumeLayout(False)

    End Sub

End Class
