<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGroupSet
    Inherits WELSALIA.FrmMdiChild

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cfgFilialeList As C1.Win.C1FlexGrid.C1FlexGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents panFiliale As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGroupSet))
        Me.cfgFilialeList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.panFiliale = New System.Windows.Forms.Panel
        CType(Me.cfgFilialeList, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'cfgFilialeList
        '
        Me.cfgFilialeList.AllowAddNew = True
        Me.cfgFilialeList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgFilialeList.BackColor = System.Drawing.SystemColors.Window
        Me.cfgFilialeList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
        Me.cfgFilialeList.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.cfgFilialeList.Dock = System.Windows.Forms.DockStyle.Top
        Me.cfgFilialeList.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgFilialeList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgFilialeList.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.cfgFilialeList.Location = New System.Drawing.Point(0, 40)
        Me.cfgFilialeList.Name = "cfgFilialeList"
        Me.cfgFilialeList.Rows.Count = 51
        Me.cfgFilialeList.Size = New System.Drawing.Size(592, 509)
        Me.cfgFilialeList.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Bo" & _
                    "th;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Se" & _
                    "arch{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor" & _
                    ":Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & _
                    Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{B" & _
                    "ackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
                    "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;Fore" & _
                    "Color:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subto" & _
                    "tal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.cfgFilialeList.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.cfgFilialeList.TabIndex = 12
        '
        'panFiliale
        '
        Me.panFiliale.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFiliale.Location = New System.Drawing.Point(0, 417)
        Me.panFiliale.Name = "panFiliale"
        Me.panFiliale.Size = New System.Drawing.Size(592, 56)
        Me.panFiliale.TabIndex = 11
        '
        'frmGroupSet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(592, 473)
        Me.Controls.Add(Me.panFiliale)
        Me.Controls.Add(Me.cfgFilialeList)
        Me.HeadName = "集团公司"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGroupSet"
        Me.Text = "集团公司"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.cfgFilialeList, 0)
        Me.Controls.SetChildIndex(Me.panFiliale, 0)
        CType(Me.cfgFilialeList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
