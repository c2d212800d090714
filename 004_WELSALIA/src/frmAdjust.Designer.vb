Partial Class frmAdjust
    Inherits WELSALIA.FrmMdiChild

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents C1Flex As C1.Win.C1FlexGrid.C1FlexGrid

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAdjust))
        Me.C1Flex = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.C1Flex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(592, 20)
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(592, 20)
        '
        'C1Flex
        '
        Me.C1Flex.BackColor = System.Drawing.SystemColors.Window
        Me.C1Flex.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.C1Flex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Flex.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1Flex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C1Flex.Location = New System.Drawing.Point(0, 40)
        Me.C1Flex.Name = "C1Flex"
        Me.C1Flex.Size = New System.Drawing.Size(592, 433)
        Me.C1Flex.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & vbTab & _
            "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & vbTab & _
            "Highlight{BackColor:Desktop;ForeColor:HighlightText;}" & vbTab & _
            "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & _
            "Frozen{BackColor:Beige;}" & vbTab & _
            "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab & _
            "GrandTotal{BackColor:Black;ForeColor:White;}" & vbTab & _
            "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab)
        Me.C1Flex.TabIndex = 2
        '
        'frmAdjust
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(592, 473)
        Me.Controls.Add(Me.C1Flex)
        Me.HeadName = "调整汇总"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAdjust"
        Me.Text = "调整汇总"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.C1Flex, 0)
        CType(Me.C1Flex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
