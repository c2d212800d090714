Partial Class frmModel
    Inherits FrmMdiChild

    '窗体重载Dispose方法，用于释放由Windows窗体设计器创建的组件。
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

    Friend WithEvents cfgDoc_Temp_Var As C1.Win.C1FlexGrid.C1FlexGrid

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDoc))
        Me.cfgDoc_Temp_Var = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.cfgDoc_Temp_Var, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(792, 20)
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(792, 20)
        '
        'cfgDoc_Temp_Var
        '
        Me.cfgDoc_Temp_Var.BackColor = System.Drawing.SystemColors.Window
        Me.cfgDoc_Temp_Var.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.cfgDoc_Temp_Var.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgDoc_Temp_Var.ExtendLastCol = True
        Me.cfgDoc_Temp_Var.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgDoc_Temp_Var.Location = New System.Drawing.Point(0, 40)
        Me.cfgDoc_Temp_Var.Name = "cfgDoc_Temp_Var"
        Me.cfgDoc_Temp_Var.Size = New System.Drawing.Size(792, 433)
        Me.cfgDoc_Temp_Var.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt, style=Bold;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.vbTab & _
            "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.vbTab & _
            "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.vbTab & _
            "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.vbTab)
        Me.cfgDoc_Temp_Var.TabIndex = 2
        '
        'frmDoc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(792, 473)
        Me.Controls.Add(Me.cfgDoc_Temp_Var)
        Me.HeadName = "报告模板编辑"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDoc"
        Me.Text = "报告模板编辑"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.cfgDoc_Temp_Var, 0)
        CType(Me.cfgDoc_Temp_Var, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
