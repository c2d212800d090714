<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelDeclareTbs
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents ckb_preTBLlist As System.Windows.Forms.CheckedListBox
    Friend WithEvents C1FGridDeclareTbls As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelDeclareTbs))
        Me.ckb_preTBLlist = New System.Windows.Forms.CheckedListBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.C1FGridDeclareTbls = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.C1FGridDeclareTbls, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ckb_preTBLlist
        '
        Me.ckb_preTBLlist.CheckOnClick = True
        Me.ckb_preTBLlist.Location = New System.Drawing.Point(8, 16)
        Me.ckb_preTBLlist.Name = "ckb_preTBLlist"
        Me.ckb_preTBLlist.Size = New System.Drawing.Size(192, 228)
        Me.ckb_preTBLlist.TabIndex = 0
        Me.ckb_preTBLlist.ThreeDCheckBoxes = True
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(333, 368)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 22)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "确定(&O)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ckb_preTBLlist)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 216)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(208, 16)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "申报表列表"
        Me.GroupBox1.Visible = False
        '
        'C1FGridDeclareTbls
        '
        Me.C1FGridDeclareTbls.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.C1FGridDeclareTbls.AllowEditing = False
        Me.C1FGridDeclareTbls.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.C1FGridDeclareTbls.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.C1FGridDeclareTbls.BackColor = System.Drawing.SystemColors.Window
        Me.C1FGridDeclareTbls.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.C1FGridDeclareTbls.ColumnInfo = "3,0,0,0,0,75,Columns:0{Width:0;AllowSorting:False;AllowDragging:False;AllowResiz" & _
            "ing:False;AllowEditing:False;DataType:System.Boolean;TextAlign:CenterCenter;Text" & _
            "AlignFixed:CenterCenter;ImageAlign:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:150;AllowSorting:False;Cap" & _
            "tion:""     表名"";AllowDragging:False;AllowResizing:False;AllowEditing:False;Tex" & _
            "tAlign:LeftCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:250;AllowSorting:False;Caption:""  " & _
            "   表描述"";AllowDragging:False;AllowEditing:False;DataType:System.String;TextAl" & _
            "ign:LeftCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.C1FGridDeclareTbls.ExtendLastCol = True
        Me.C1FGridDeclareTbls.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FGridDeclareTbls.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C1FGridDeclareTbls.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
        Me.C1FGridDeclareTbls.Location = New System.Drawing.Point(10, 10)
        Me.C1FGridDeclareTbls.Name = "C1FGridDeclareTbls"
        Me.C1FGridDeclareTbls.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FGridDeclareTbls.ShowSort = False
        Me.C1FGridDeclareTbls.Size = New System.Drawing.Size(498, 348)
        Me.C1FGridDeclareTbls.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;Margins:0, 0, 0, 0;Border:Flat,0,Control,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fi" & _
            "xed{BackColor:LightGray;ForeColor:ControlText;Border:Flat,0,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "High" & _
            "light{BackColor:Desktop;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focus{BackColor:Info;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Sea" & _
            "rch{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Empty" & _
            "Area{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackC" & _
            "olor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subto" & _
            "tal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;Fo" & _
            "reColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtota" & _
            "l4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;Fore" & _
            "Color:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.C1FGridDeclareTbls.TabIndex = 7
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(428, 368)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "取消(&C)"
        '
        'frmSelDeclareTbs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(517, 398)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.C1FGridDeclareTbls)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelDeclareTbs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "上报表数据准备"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.C1FGridDeclareTbls, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
