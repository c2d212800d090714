Partial Class frmPrintPageSelect
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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
    Friend WithEvents lblSubTitle As System.Windows.Forms.Label
    Friend WithEvents BtnSelectNone As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents C1FlexTable As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gbxPageSelect As System.Windows.Forms.GroupBox

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它  该过程。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPrintPageSelect))
        Me.lblSubTitle = New System.Windows.Forms.Label
        Me.BtnSelectNone = New System.Windows.Forms.Button
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.C1FlexTable = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.gbxPageSelect = New System.Windows.Forms.GroupBox
        CType(Me.C1FlexTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxPageSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSubTitle
        '
        Me.lblSubTitle.Location = New System.Drawing.Point(15, 20)
        Me.lblSubTitle.Name = "lblSubTitle"
        Me.lblSubTitle.Size = New System.Drawing.Size(121, 20)
        Me.lblSubTitle.TabIndex = 0
        Me.lblSubTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnSelectNone
        '
        Me.BtnSelectNone.Location = New System.Drawing.Point(180, 96)
        Me.BtnSelectNone.Name = "BtnSelectNone"
        Me.BtnSelectNone.Size = New System.Drawing.Size(84, 24)
        Me.BtnSelectNone.TabIndex = 13
        Me.BtnSelectNone.Text = "全取消(&A)"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(180, 64)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(84, 24)
        Me.btnSelectAll.TabIndex = 12
        Me.btnSelectAll.Text = "全选择(&S)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(180, 160)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(180, 128)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(84, 24)
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = "确定(&O)"
        '
        'C1FlexTable
        '
        Me.C1FlexTable.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.C1FlexTable.AllowEditing = False
        Me.C1FlexTable.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.C1FlexTable.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.C1FlexTable.BackColor = System.Drawing.SystemColors.Window
        Me.C1FlexTable.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.C1FlexTable.ColumnInfo = "2,0,0,0,0,75,Columns:0{Width:20;AllowSorting:False;AllowDragging:False;AllowResiz" & _
            "ing:False;AllowEditing:False;DataType:System.Boolean;TextAlign:CenterCenter;Text" & _
            "AlignFixed:CenterCenter;ImageAlign:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:60;AllowSorting:False;Caption:""页码"";AllowDragging:Fa" & _
            "lse;AllowResizing:False;AllowEditing:False;TextAlign:CenterCenter;TextAlignFixed" & _
            ":CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.C1FlexTable.ExtendLastCol = True
        Me.C1FlexTable.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexTable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C1FlexTable.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.C1FlexTable.Location = New System.Drawing.Point(15, 47)
        Me.C1FlexTable.Name = "C1FlexTable"
        Me.C1FlexTable.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FlexTable.ShowSort = False
        Me.C1FlexTable.Size = New System.Drawing.Size(126, 114)
        Me.C1FlexTable.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;Margins:0, 0, 0, 0;Border:Flat,0,Control,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:LavenderBlush;ForeColor:ControlText;Bo" & _
                "rder:Flat,0,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Info;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focus{BackColor:Info;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Sear" & _
                "ch{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDar" & _
                "kDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtot" & _
                "al1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;Fo" & _
                "reColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.C1FlexTable.TabIndex = 9
        '
        'gbxPageSelect
        '
        Me.gbxPageSelect.Controls.Add(Me.C1FlexTable)
        Me.gbxPageSelect.Controls.Add(Me.lblSubTitle)
        Me.gbxPageSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbxPageSelect.Location = New System.Drawing.Point(10, 10)
        Me.gbxPageSelect.Name = "gbxPageSelect"
        Me.gbxPageSelect.Size = New System.Drawing.Size(158, 174)
        Me.gbxPageSelect.TabIndex = 14
        Me.gbxPageSelect.TabStop = False
        Me.gbxPageSelect.Text = "请选择您所要打印的页"
        '
        'frmPrintPageSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(274, 193)
        Me.Controls.Add(Me.gbxPageSelect)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.BtnSelectNone)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintPageSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "页码选择"
        CType(Me.C1FlexTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxPageSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
