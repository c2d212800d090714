Partial Class frmSort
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmbCondition3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCondition1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCondition2 As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbSort2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSort3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSort1 As System.Windows.Forms.ComboBox

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSort))
        Me.cmbCondition1 = New System.Windows.Forms.ComboBox
        Me.cmbSort1 = New System.Windows.Forms.ComboBox
        Me.cmbCondition2 = New System.Windows.Forms.ComboBox
        Me.cmbSort2 = New System.Windows.Forms.ComboBox
        Me.cmbCondition3 = New System.Windows.Forms.ComboBox
        Me.cmbSort3 = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmbCondition1
        '
        Me.cmbCondition1.Location = New System.Drawing.Point(200, 36)
        Me.cmbCondition1.Name = "cmbCondition1"
        Me.cmbCondition1.Size = New System.Drawing.Size(80, 20)
        Me.cmbCondition1.TabIndex = 17
        '
        'cmbSort1
        '
        Me.cmbSort1.Location = New System.Drawing.Point(16, 36)
        Me.cmbSort1.Name = "cmbSort1"
        Me.cmbSort1.Size = New System.Drawing.Size(174, 20)
        Me.cmbSort1.TabIndex = 16
        '
        'cmbCondition2
        '
        Me.cmbCondition2.Location = New System.Drawing.Point(200, 85)
        Me.cmbCondition2.Name = "cmbCondition2"
        Me.cmbCondition2.Size = New System.Drawing.Size(80, 20)
        Me.cmbCondition2.TabIndex = 19
        '
        'cmbSort2
        '
        Me.cmbSort2.Location = New System.Drawing.Point(16, 85)
        Me.cmbSort2.Name = "cmbSort2"
        Me.cmbSort2.Size = New System.Drawing.Size(174, 20)
        Me.cmbSort2.TabIndex = 18
        '
        'cmbCondition3
        '
        Me.cmbCondition3.Location = New System.Drawing.Point(200, 134)
        Me.cmbCondition3.Name = "cmbCondition3"
        Me.cmbCondition3.Size = New System.Drawing.Size(80, 20)
        Me.cmbCondition3.TabIndex = 21
        '
        'cmbSort3
        '
        Me.cmbSort3.Location = New System.Drawing.Point(16, 134)
        Me.cmbSort3.Name = "cmbSort3"
        Me.cmbSort3.Size = New System.Drawing.Size(174, 20)
        Me.cmbSort3.TabIndex = 20
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnOK.Location = New System.Drawing.Point(56, 176)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 22)
        Me.btnOK.TabIndex = 22
        Me.btnOK.Text = "确定"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnCancel.Location = New System.Drawing.Point(176, 176)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "取消"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 23)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "排序字段："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(200, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 24)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "排序方式："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmSort
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(292, 213)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cmbCondition3)
        Me.Controls.Add(Me.cmbSort3)
        Me.Controls.Add(Me.cmbCondition2)
        Me.Controls.Add(Me.cmbSort2)
        Me.Controls.Add(Me.cmbCondition1)
        Me.Controls.Add(Me.cmbSort1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSort"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "排序"
        Me.ResumeLayout(False)

    End Sub

End Class
