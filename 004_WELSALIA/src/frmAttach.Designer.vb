<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAttach
    Inherits WELSALIA.FrmMdiChild

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cfgAttach As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents odlgTextFile As System.Windows.Forms.OpenFileDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAttach))
        Me.cfgAttach = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.cfgAttach, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(754, 20)
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(754, 20)
        '
        'cfgAttach
        '
        Me.cfgAttach.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgAttach.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgAttach.BackColor = System.Drawing.Color.White
        Me.cfgAttach.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.cfgAttach.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgAttach.ExtendLastCol = True
        Me.cfgAttach.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgAttach.Location = New System.Drawing.Point(0, 40)
        Me.cfgAttach.Name = "cfgAttach"
        Me.cfgAttach.Size = New System.Drawing.Size(754, 552)
        Me.cfgAttach.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt, style=Bold;BackColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fi" & _
        "xed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor" & _
        ":Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColo" & _
        "r:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,Control" & _
        "DarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:Contro" & _
        "lDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtot" & _
        "al2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "S" & _
        "ubtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;For" & _
        "eColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.cfgAttach.TabIndex = 2
        '
        'frmAttach
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(754, 592)
        Me.Controls.Add(Me.cfgAttach)
        Me.HeadName = "附件管理"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAttach"
        Me.Text = "附件管理"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.cfgAttach, 0)
        CType(Me.cfgAttach, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
