Partial Class frmFind
#Region " Windows Form Designer generated code "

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
        Me.labText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labReplace
        '
        Me.labReplace.AutoSize = True
        Me.labReplace.Location = New System.Drawing.Point(10, 68)
        Me.labReplace.Name = "labReplace"
        Me.labReplace.Size = New System.Drawing.Size(54, 17)
        Me.labReplace.TabIndex = 3
        Me.labReplace.Text = "替换值："
        Me.labReplace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdFindNext
        '
        Me.cmdFindNext.Location = New System.Drawing.Point(316, 36)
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
        Me.cmdClose.Text = "关闭"
        '
        'chkControl2
        '
        Me.chkControl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkControl2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkControl2.Location = New System.Drawing.Point(195, 126)
        Me.chkControl2.Name = "chkControl2"
        Me.chkControl2.Size = New System.Drawing.Size(112, 24)
        Me.chkControl2.TabIndex = 4
        Me.chkControl2.Text = "单元格匹配(&O)"
        Me.chkControl2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdReplace
        '
        Me.cmdReplace.Location = New System.Drawing.Point(316, 95)
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.Size = New System.Drawing.Size(96, 22)
        Me.cmdReplace.TabIndex = 7
        '
        'cmbFindKind
        '
        Me.cmbFindKind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFindKind.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbFindKind.Location = New System.Drawing.Point(105, 126)
        Me.cmbFindKind.Name = "cmbFindKind"
        Me.cmbFindKind.Size = New System.Drawing.Size(80, 20)
        Me.cmbFindKind.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 126)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "搜索方式(&S)："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdReplaceAll
        '
        Me.cmdReplaceAll.Location = New System.Drawing.Point(316, 126)
        Me.cmdReplaceAll.Name = "cmdReplaceAll"
        Me.cmdReplaceAll.Size = New System.Drawing.Size(96, 22)
        Me.cmdReplaceAll.TabIndex = 8
        '
        'txtFind
        '
        Me.txtFind.Location = New System.Drawing.Point(10, 36)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(296, 21)
        Me.txtFind.TabIndex = 0
        Me.txtFind.Text = ""
        '
        'txtReplace
        '
        Me.txtReplace.Location = New System.Drawing.Point(10, 95)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(296, 21)
        Me.txtReplace.TabIndex = 1
        Me.txtReplace.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 17)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "方向(&D)："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbDirect
        '
        Me.cmbDirect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDirect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbDirect.Location = New System.Drawing.Point(105, 156)
        Me.cmbDirect.Name = "cmbDirect"
        Me.cmbDirect.Size = New System.Drawing.Size(80, 20)
        Me.cmbDirect.TabIndex = 3
        '
        'frmFind
        '
        Me.AcceptButton = Me.cmdFindNext
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(440, 183)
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
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "查找"
        Me.ResumeLayout(False)

    End Sub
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
#End Region

End Class
