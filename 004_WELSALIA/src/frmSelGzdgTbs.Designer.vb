Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelGzdgTbs
#Region "Windows 窗体设计器生成的代码 "
	'窗体重写 Dispose，以清理组件列表。
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Windows 窗体设计器所必需的
	Private components As System.ComponentModel.IContainer
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents btnOk As System.Windows.Forms.Button
	Friend WithEvents ckb_preTBLlist As System.Windows.Forms.CheckedListBox
	Friend WithEvents C1FGridDeclareTbls As C1.Win.C1FlexGrid.C1FlexGrid
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	'注意: 以下过程是 Windows 窗体设计器所必需的
	'可以使用 Windows 窗体设计器修改它。  不要使用代码编辑器修改它。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelGzdgTbs))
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
		Me.btnOk.Location = New System.Drawing.Point(224, 304)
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
		Me.C1FGridDeclareTbls.ColumnInfo = "4,0,0,0,0,75,Columns:0{Width:0;AllowSorting:False;AllowDragging:False;AllowResiz" & _
		"ing:False;AllowEditing:False;DataType:System.String;TextAlign:LeftCenter;TextAl" & _
		"ignFixed:CenterCenter;ImageAlign:CenterCenter;}" & Microsoft.VisualBasic.ChrW(9) & "1{Width:100;AllowSorting:False;Caption:""   底稿" & _
		"表序号"";AllowDragging:False;AllowResizing:False;AllowEditing:False;TextAlign:Left" & _
		"Center;TextAlignFixed:LeftCenter;}" & Microsoft.VisualBasic.ChrW(9) & "2{Width:200;AllowSorting:False;Caption:""   底稿表名"";AllowDrag" & _
		"ging:False;AllowEditing:False;DataType:System.String;TextAlign:LeftCenter;TextA" & _
		"lignFixed:LeftCenter;}" & Microsoft.VisualBasic.ChrW(9) & "3{Visible:False;DataType:System.String;TextAlign:LeftCenter;}" & Microsoft.VisualBasic.ChrW(9)
		Me.C1FGridDeclareTbls.ExtendLastCol = True
		Me.C1FGridDeclareTbls.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
		Me.C1FGridDeclareTbls.ForeColor = System.Drawing.SystemColors.WindowText
		Me.C1FGridDeclareTbls.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
		Me.C1FGridDeclareTbls.Location = New System.Drawing.Point(10, 10)
		Me.C1FGridDeclareTbls.Name = "C1FGridDeclareTbls"
		Me.C1FGridDeclareTbls.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
		Me.C1FGridDeclareTbls.ShowSort = False
		Me.C1FGridDeclareTbls.Size = New System.Drawing.Size(382, 278)
		Me.C1FGridDeclareTbls.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;Margins:0, 0, 0, 0;Border:Flat,0,ControlText,Both;}" & Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:LightGray;ForeColor:ControlText;Border:Flat,0,ControlDark,Both;}" & Microsoft.VisualBasic.ChrW(9) & _
		"Highlight{BackColor:Desktop;ForeColor:HighlightText;}" & Microsoft.VisualBasic.ChrW(9) & "Focus{BackColor:Info;}" & Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Microsoft.VisualBasic.ChrW(9) & _
		"Frozen{BackColor:Beige;}" & Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & _
		"Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & _
		"Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Microsoft.VisualBasic.ChrW(9))
		Me.C1FGridDeclareTbls.TabIndex = 7
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(312, 304)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 22)
		Me.btnCancel.TabIndex = 8
		Me.btnCancel.Text = "取消(&C)"
		'
		'frmSelGzdgTbs
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
		Me.ClientSize = New System.Drawing.Size(402, 336)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.C1FGridDeclareTbls)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.btnOk)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSelGzdgTbs"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "工作底稿列表"
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.C1FGridDeclareTbls, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
