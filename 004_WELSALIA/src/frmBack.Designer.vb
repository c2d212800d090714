Option Strict Off
Option Explicit On 

Partial Public Class frmBack
    Inherits WELSALIA.FrmMdiChild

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

    Friend WithEvents C1FlexBack As C1.Win.C1FlexGrid.C1FlexGrid
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBack))
        Me.C1FlexBack = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.C1FlexBack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(680, 20)
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(680, 20)
        '
        'C1FlexBack
        '
        Me.C1FlexBack.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.C1FlexBack.BackColor = System.Drawing.SystemColors.Window
        Me.C1FlexBack.ColumnInfo = "5,1,0,0,0,75,Columns:0{AllowSorting:False;Name:""GUID"";Caption:""GUID"";Visible:Fals" & _
        "e;AllowDragging:False;AllowResizing:False;AllowMerging:True;AllowEditing:False;D" & _
        "ataType:System.String;TextAlign:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:80;Caption:""项目编号"";AllowResizing:False;AllowEditing:False;DataT" & _
        "ype:System.String;TextAlign:CenterCenter;TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:150;Caption:""备份时间"";AllowResizing:Fa" & _
        "lse;AllowEditing:False;DataType:System.String;TextAlign:CenterCenter;TextAlignFi" & _
        "xed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Width:80;Caption:""备份方式"";AllowResizing:False;AllowEditing:False;DataTy" & _
        "pe:System.String;TextAlign:CenterCenter;TextAlignFixed:CenterCenter;ImageAlign:" & _
        "CenterCenter;ImageAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "4{Width:400;Caption:""说明"";AllowResizing:False;DataType:System.St" & _
        "ring;TextAlign:LeftCenter;TextAlignFixed:CenterCenter;ImageAlign:CenterCenter;Im" & _
        "ageAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.C1FlexBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1FlexBack.ExtendLastCol = True
        Me.C1FlexBack.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C1FlexBack.Location = New System.Drawing.Point(0, 40)
        Me.C1FlexBack.Name = "C1FlexBack"
        Me.C1FlexBack.Rows.Count = 1
        Me.C1FlexBack.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FlexBack.Size = New System.Drawing.Size(680, 357)
        Me.C1FlexBack.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt, style=Bold;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,Co" & _
        "ntrolDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Hi" & _
        "ghlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Borde" & _
        "r:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:Contro" & _
        "lDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:Co" & _
        "ntrolDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:Co" & _
        "ntrolDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.C1FlexBack.TabIndex = 2
        '
        'frmBack
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(680, 397)
        Me.Controls.Add(Me.C1FlexBack)
        Me.HeadName = "备份管理"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBack"
        Me.Text = "备份管理"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.C1FlexBack, 0)
        CType(Me.C1FlexBack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
