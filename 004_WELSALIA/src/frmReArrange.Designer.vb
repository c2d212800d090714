Partial Class frmReArrange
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

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents rbtnArrangeOut As System.Windows.Forms.RadioButton
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents C1FlexTable As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbtnArrangeIn As System.Windows.Forms.RadioButton

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReArrange))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.C1FlexTable = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbtnArrangeIn = New System.Windows.Forms.RadioButton()
        Me.rbtnArrangeOut = New System.Windows.Forms.RadioButton()
        CType(Me.C1FlexTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(736, 400)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 22)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "取消恢复(&C)"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(632, 400)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(94, 22)
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = "执行恢复(&E)"
        '
        'C1FlexTable
        '
        Me.C1FlexTable.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.C1FlexTable.AllowEditing = False
        Me.C1FlexTable.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.C1FlexTable.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.C1FlexTable.BackColor = System.Drawing.SystemColors.Window
        Me.C1FlexTable.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.C1FlexTable.ColumnInfo = "13,0,0,0,0,75,Columns:0{Width:20;AllowSorting:False;AllowDragging:False;AllowResiz" & _
        "ing:False;AllowEditing:False;DataType:System.Boolean;TextAlign:CenterCenter;Text" & _
        "AlignFixed:CenterCenter;ImageAlign:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:70;AllowSorting:False;Caption:""表名"";AllowDragging:False;AllowEdi" & _
        "ting:False;TextAlign:LeftCenter;TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:120;AllowSorting:False;Caption:""科目"";AllowDragg" & _
        "ing:False;AllowEditing:False;DataType:System.String;TextAlign:LeftCenter;TextAli" & _
        "gnFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Width:100;AllowSorting:False;Caption:""账面价(原)值"";AllowDragging:False;Allo" & _
        "wEditing:False;Format:""###,###.00"";TextAlign:RightCenter;TextAlignFixed:CenterCe" & _
        "nter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "4{Width:100;AllowSorting:False;Caption:""账面净值"";AllowDragging:False;AllowEditing" & _
        ":False;Format:""###,###.00"";TextAlign:RightCenter;TextAlignFixed:CenterCenter;}" & _
        "" & Global.Microsoft.VisualBasic.ChrW(9) & "5{Width:100;AllowSorting:False;Caption:""调整后账面(原)值 "";AllowDragging:False;Allo" & _
        "wEditing:False;Format:""###,###.00"";TextAlign:RightCenter;TextAlignFixed:CenterCe" & _
        "nter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "6{Width:100;AllowSorting:False;Caption:""调整后账面净值"";AllowDragging:False;AllowEd" & _
        "iting:False;Format:""###,###.00"";TextAlign:RightCenter;TextAlignFixed:CenterCente" & _
        "r;}" & Global.Microsoft.VisualBasic.ChrW(9) & "7{Width:100;AllowSorting:False;Caption:""评估价(原)值"";AllowDragging:False;AllowEdi" & _
        "ting:False;Format:""###,###.00"";TextAlign:RightCenter;TextAlignFixed:CenterCenter" & _
        ";}" & Global.Microsoft.VisualBasic.ChrW(9) & "8{Width:100;AllowSorting:False;Caption:""评估净值"";AllowDragging:False;AllowEditin" & _
        "g:False;Format:""###,###.00"";TextAlign:RightCenter;TextAlignFixed:CenterCenter;}" & _
        "" & Global.Microsoft.VisualBasic.ChrW(9) & "9{Width:70;AllowSorting:False;Caption:""调整方式"";AllowDragging:False;AllowEditing:" & _
        "False;TextAlign:LeftCenter;TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "10{Width:120;AllowSorting:False" & _
        ";Caption:""备注"";AllowDragging:False;AllowMerging:True;AllowEditing:False;Text" & _
        "Align:LeftCenter;TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "11{AllowSorting:False;Caption:""RowI" & _
        "D"";Visible:False;AllowDragging:False;AllowResizing:False;AllowEditing:False;Tex" & _
        "tAlign:LeftCenter;TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "12{AllowSorting:False;Caption:""COSDat" & _
        "aDescribe"";Visible:False;AllowDragging:False;AllowResizing:False;AllowEditing:" & _
        "False;TextAlign:LeftCenter;TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.C1FlexTable.ExtendLastCol = True
        Me.C1FlexTable.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexTable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C1FlexTable.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
        Me.C1FlexTable.Location = New System.Drawing.Point(10, 40)
        Me.C1FlexTable.Name = "C1FlexTable"
        Me.C1FlexTable.Rows.Count = 100
        Me.C1FlexTable.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FlexTable.ShowSort = False
        Me.C1FlexTable.Size = New System.Drawing.Size(822, 349)
        Me.C1FlexTable.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9" & _
        "pt;Margins:0, 0, 0, 0;Border:Flat,0,Control,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:LavenderBlush;ForeColo" & _
        "r:ControlText;Border:Flat,0,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Desktop;ForeColor:Hi" & _
        "ghlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focus{BackColor:Info;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:High" & _
        "light;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea" & _
        "{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;F" & _
        "oreColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subto" & _
        "tal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeC" & _
        "olor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Su" & _
        "btotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;For" & _
        "eColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.C1FlexTable.TabIndex = 9
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbtnArrangeIn)
        Me.Panel1.Controls.Add(Me.rbtnArrangeOut)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(842, 40)
        Me.Panel1.TabIndex = 14
        '
        'rbtnArrangeIn
        '
        Me.rbtnArrangeIn.Location = New System.Drawing.Point(96, 10)
        Me.rbtnArrangeIn.Name = "rbtnArrangeIn"
        Me.rbtnArrangeIn.Size = New System.Drawing.Size(74, 20)
        Me.rbtnArrangeIn.TabIndex = 16
        Me.rbtnArrangeIn.Text = "调入项"
        '
        'rbtnArrangeOut
        '
        Me.rbtnArrangeOut.Location = New System.Drawing.Point(16, 10)
        Me.rbtnArrangeOut.Name = "rbtnArrangeOut"
        Me.rbtnArrangeOut.Size = New System.Drawing.Size(72, 20)
        Me.rbtnArrangeOut.TabIndex = 15
        Me.rbtnArrangeOut.Text = "调出项"
        '
        'frmReArrange
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(842, 431)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.C1FlexTable)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmReArrange"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "恢复调整信息"
        CType(Me.C1FlexTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
