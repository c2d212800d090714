Partial Class frmPersonInfo
    Inherits FrmMdiChild

    '窗体重写 dispose 以清理组件列表。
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

    Friend WithEvents cfgPerson As C1.Win.C1FlexGrid.C1FlexGrid

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPersonInfo))
        Me.cfgPerson = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.cfgPerson, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(600, 20)
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(600, 20)
        '
        'cfgPerson
        '
        Me.cfgPerson.AllowAddNew = True
        Me.cfgPerson.AllowDelete = True
        Me.cfgPerson.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgPerson.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgPerson.BackColor = System.Drawing.SystemColors.Window
        Me.cfgPerson.ColumnInfo = "10,1,0,0,0,75,Columns:"
        Me.cfgPerson.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgPerson.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgPerson.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgPerson.Location = New System.Drawing.Point(0, 40)
        Me.cfgPerson.Name = "cfgPerson"
        Me.cfgPerson.Rows.Count = 12
        Me.cfgPerson.Size = New System.Drawing.Size(600, 357)
        Me.cfgPerson.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & vbTab & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & vbTab & "Highlight{BackColor:Desktop;ForeColor:HighlightText;}" & vbTab & "Focus{BackColor:OldLace;}" & vbTab & "Editor{ForeColor:DodgerBlue;}" & vbTab & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & "Frozen{BackColor:Beige;}" & vbTab & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab & "GrandTotal{BackColor:Black;ForeColor:White;}" & vbTab & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab)
        Me.cfgPerson.TabIndex = 0
        '
        'frmPersonInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(600, 397)
        Me.Controls.Add(Me.cfgPerson)
        Me.HeadName = "人员信息"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPersonInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "人员信息"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.cfgPerson, 0)
        CType(Me.cfgPerson, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
