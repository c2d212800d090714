Partial Public Class frmTableSelect
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '需要由 Windows 窗体设计器
    Private components As System.ComponentModel.IContainer

    '注意：以下过程是 Windows 窗体设计器所必需的。
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents C1FlexTable As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents BtnSelectNone As System.Windows.Forms.Button
    Friend WithEvents BtnSelectDate As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTableSelect))
        Me.C1FlexTable = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.BtnSelectNone = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.BtnSelectDate = New System.Windows.Forms.Button()
        CType(Me.C1FlexTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1FlexTable
        '
        Me.C1FlexTable.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.C1FlexTable.AllowEditing = False
        Me.C1FlexTable.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.C1FlexTable.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.C1FlexTable.BackColor = System.Drawing.SystemColors.Window
        Me.C1FlexTable.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.C1FlexTable.ColumnInfo = "4,0,0,0,0,75,Columns:0{Width:20;AllowSorting:False;AllowDragging:False;AllowResi" & _
        "zing:False;AllowEditing:False;DataType:System.Boolean;TextAlign:CenterCenter;Tex" & _
        "tAlignFixed:CenterCenter;ImageAlign:CenterCenter;}" & vbTab & "1{Width:120;AllowSorting:False;Ca" & _
        "ption:""表名"";AllowDragging:False;AllowResizing:False;AllowEditing:False;TextAlign:" & _
        "LeftCenter;TextAlignFixed:CenterCenter;}" & vbTab & "2{Width:250;AllowSorting:False;Caption:""表描述"";A" & _
        "llowDragging:False;AllowEditing:False;DataType:System.String;TextAlign:LeftCente" & _
        "r;TextAlignFixed:CenterCenter;}" & vbTab & "3{Width:0;AllowSorting:False;Caption:""Guid"";Visible:" & _
        "False;AllowDragging:False;AllowResizing:False;AllowEditing:False;TextAlign:LeftC" & _
        "enter;TextAlignFixed:CenterCenter;}" & vbTab & ""
        Me.C1FlexTable.ExtendLastCol = True
        Me.C1FlexTable.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.C1FlexTable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C1FlexTable.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.C1FlexTable.Location = New System.Drawing.Point(10, 10)
        Me.C1FlexTable.Name = "C1FlexTable"
        Me.C1FlexTable.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FlexTable.ShowSort = False
        Me.C1FlexTable.Size = New System.Drawing.Size(498, 349)
        Me.C1FlexTable.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;Margins:0, 0, 0, 0;Border:Flat,0,Control,Both;}" & vbTab & "Fixe" & _
        "d{BackColor:LightGray;ForeColor:ControlText;TextEffect:Flat;TextDirection:Normal" & _
        ";Border:Flat,0,ControlDark,Both;}" & vbTab & "Highlight{BackColor:Desktop;ForeColor:Highlig" & _
        "htText;}" & vbTab & "Focus{BackColor:Info;}" & vbTab & "Search{BackColor:Highlight;ForeColor:H" & _
        "ighlightText;}" & vbTab & "Frozen{BackColor:Beige;}" & vbTab & "EmptyArea{BackColor:AppWorkspac" & _
        "e;Border:Flat,1,ControlDarkDark,Both;}" & vbTab & "GrandTotal{BackColor:Black;ForeColor:White" & _
        ";}" & vbTab & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal1{BackC" & _
        "olor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal2{BackColor:ControlDarkDark;ForeColo" & _
        "r:White;}" & vbTab & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal4{" & _
        "BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & "Subtotal5{BackColor:ControlDarkDark;For" & _
        "eColor:White;}" & vbTab & "")
        Me.C1FlexTable.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(424, 368)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(336, 368)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 22)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "确定(&O)"
        '
        'BtnSelectNone
        '
        Me.BtnSelectNone.Location = New System.Drawing.Point(104, 368)
        Me.BtnSelectNone.Name = "BtnSelectNone"
        Me.BtnSelectNone.Size = New System.Drawing.Size(80, 22)
        Me.BtnSelectNone.TabIndex = 8
        Me.BtnSelectNone.Text = "全部取消(&A)"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(16, 368)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(80, 22)
        Me.btnSelectAll.TabIndex = 7
        Me.btnSelectAll.Text = "全部选择(&S)"
        '
        'BtnSelectDate
        '
        Me.BtnSelectDate.Location = New System.Drawing.Point(192, 368)
        Me.BtnSelectDate.Name = "BtnSelectDate"
        Me.BtnSelectDate.Size = New System.Drawing.Size(80, 22)
        Me.BtnSelectDate.TabIndex = 9
        Me.BtnSelectDate.Text = "仅选有数据"
        Me.BtnSelectDate.Visible = False
        '
        'frmTableSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(518, 400)
        Me.Controls.Add(Me.BtnSelectDate)
        Me.Controls.Add(Me.BtnSelectNone)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.C1FlexTable)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTableSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "表选择"
        CType(Me.C1FlexTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
