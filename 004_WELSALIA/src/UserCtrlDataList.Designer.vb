Partial Class UserCtrlDataList
    Inherits UserCtrlUnit

#Region " Windows 窗体设计器生成的代码 "

    ' UserControl 重写 Dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ' 注意: 以下过程是 Windows 窗体设计器所必需的
    ' 可以使用 Windows 窗体设计器修改它。
    ' 不要使用代码编辑器修改它。
    Friend WithEvents c1FlexData As C1.Win.C1FlexGrid.C1FlexGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()


        Me.c1FlexData = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.c1FlexData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'c1FlexData
        '
        Me.c1FlexData.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.c1FlexData.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.c1FlexData.BackColor = System.Drawing.SystemColors.Window
        Me.c1FlexData.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.c1FlexData.ColumnInfo = "5,0,0,0,0,75,Columns:0{Width:20;AllowSorting:False;AllowDragging:False;AllowResiz" & _
        "ing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:0;AllowSorting:False;AllowDragging:False;AllowResizing:False;AllowEdit" & _
        "ing:False;ImageAlign:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:180;AllowSorting:False;AllowDragging:False;AllowResizing:False;AllowE" & _
        "diting:False;TextAlign:LeftCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Width:280;AllowSorting:False;AllowDragging:False;AllowResizing:False;AllowE" & _
        "diting:False;TextAlign:LeftCenter;TextAlignFixed:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.c1FlexData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1FlexData.ExtendLastCol = True
        Me.c1FlexData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.c1FlexData.Location = New System.Drawing.Point(1, 25)
        Me.c1FlexData.Name = "c1FlexData"
        Me.c1FlexData.Rows.Count = 0
        Me.c1FlexData.Rows.Fixed = 0
        Me.c1FlexData.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.c1FlexData.Size = New System.Drawing.Size(382, 310)
        Me.c1FlexData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;Border:Flat,0,Control,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Highlight{BackColor:Yellow;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Focus{BackColor:Yellow;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "EmptyArea{BackColor:ControlLightLight;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Subtotal3{BackColor:White;ForeColor:Blue;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "HasData{BackColor:White;ForeColor:Blue;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
        "HasOpen{BackColor:White;ForeColor:Red;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.c1FlexData.TabIndex = 3
        Me.c1FlexData.Tree.Column = 2
        '
        'UserCtrlDataList
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.c1FlexData)
        Me.DockPadding.All = 1
        Me.FrameColor = System.Drawing.Color.Black
        Me.Name = "UserCtrlDataList"
        Me.Size = New System.Drawing.Size(384, 336)
        Me.Controls.SetChildIndex(Me.c1FlexData, 0)
        CType(Me.c1FlexData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
