Partial Class FrmMdiChild

#Region " Windows 窗体设计器生成的代码 "
    Friend WithEvents labName As System.Windows.Forms.Label
    Protected WithEvents panHead As System.Windows.Forms.Panel
    Protected WithEvents PanelTool As System.Windows.Forms.Panel
    Friend WithEvents imgbtnClose As UserButton

    Private components As System.ComponentModel.IContainer

	'窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmMdiChild))
        Me.panHead = New System.Windows.Forms.Panel
        Me.labName = New System.Windows.Forms.Label
        Me.PanelTool = New System.Windows.Forms.Panel
        Me.imgbtnClose = New UserButton
        Me.panHead.SuspendLayout()
        Me.PanelTool.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.BackColor = System.Drawing.SystemColors.Control
        Me.panHead.Controls.Add(Me.labName)
        Me.panHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Location = New System.Drawing.Point(0, 0)
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(616, 20)
        Me.panHead.TabIndex = 0
        '
        'labName
        '
        Me.labName.AutoSize = True
        Me.labName.Dock = System.Windows.Forms.DockStyle.Left
        Me.labName.Location = New System.Drawing.Point(5, 0)
        Me.labName.Name = "labName"
        Me.labName.Size = New System.Drawing.Size(0, 17)
        Me.labName.TabIndex = 0
        Me.labName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PanelTool
        '
        Me.PanelTool.BackColor = System.Drawing.Color.White
        Me.PanelTool.Controls.Add(Me.imgbtnClose)
        Me.PanelTool.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Location = New System.Drawing.Point(0, 20)
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(616, 20)
        Me.PanelTool.TabIndex = 1
        '
        'imgbtnClose
        '
        Me.imgbtnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.imgbtnClose.Image = CType(resources.GetObject("imgbtnClose.Image"), System.Drawing.Image)
        Me.imgbtnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.imgbtnClose.LabelText = ""
        Me.imgbtnClose.Location = New System.Drawing.Point(592, 0)
        Me.imgbtnClose.Name = "imgbtnClose"
        Me.imgbtnClose.Size = New System.Drawing.Size(20, 20)
        Me.imgbtnClose.TabIndex = 0
        '
        'FrmMdiChild
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(616, 357)
        Me.Controls.Add(Me.PanelTool)
        Me.Controls.Add(Me.panHead)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmMdiChild"
        Me.ShowInTaskbar = False
        Me.panHead.ResumeLayout(False)
        Me.PanelTool.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
