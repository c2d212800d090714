Partial Class frmDefineDialog
    Inherits System.Windows.Forms.Form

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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents c1fgFormulaDefine As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents txtFormula As System.Windows.Forms.TextBox
    Friend WithEvents c1fgVariable As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnMinus As System.Windows.Forms.Button
    Friend WithEvents btnMultiple As System.Windows.Forms.Button
    Friend WithEvents btnDivide As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtFormula = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.c1fgFormulaDefine = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.c1fgVariable = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnDivide = New System.Windows.Forms.Button
        Me.btnMultiple = New System.Windows.Forms.Button
        Me.btnMinus = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRight = New System.Windows.Forms.Button
        Me.btnLeft = New System.Windows.Forms.Button
        CType(Me.c1fgFormulaDefine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1fgVariable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "公式名称:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 182)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 42)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "公式定义:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(80, 10)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(412, 21)
        Me.txtName.TabIndex = 2
        Me.txtName.Text = ""
        '
        'txtFormula
        '
        Me.txtFormula.Location = New System.Drawing.Point(80, 182)
        Me.txtFormula.Multiline = True
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFormula.Size = New System.Drawing.Size(243, 42)
        Me.txtFormula.TabIndex = 3
        Me.txtFormula.Text = ""
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(400, 14)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "(提示：双击函数或变量名称可将该函数或变量添加至公式定义文本框中)"
        '
        'c1fgFormulaDefine
        '
        Me.c1fgFormulaDefine.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.c1fgFormulaDefine.AllowEditing = False
        Me.c1fgFormulaDefine.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.c1fgFormulaDefine.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.c1fgFormulaDefine.BackColor = System.Drawing.SystemColors.Window
        Me.c1fgFormulaDefine.ColumnInfo = "2,0,0,0,0,75,Columns:0{Width:50;AllowSorting:False;}" & ChrW(9) & "1{Width:194;AllowSorting:False;}" & ChrW(9) & ""
        Me.c1fgFormulaDefine.Location = New System.Drawing.Point(224, 65)
        Me.c1fgFormulaDefine.Name = "c1fgFormulaDefine"
        Me.c1fgFormulaDefine.Rows.Count = 29
        Me.c1fgFormulaDefine.Size = New System.Drawing.Size(264, 107)
        Me.c1fgFormulaDefine.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Bo" & _
        "th;}" & ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & ChrW(9) & "Searc" & _
        "h{BackColor:Highlight;ForeColor:HighlightText;}" & ChrW(9) & "Frozen{BackColor:Beige;}" & ChrW(9) & "Empty" & _
        "Area{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & ChrW(9) & "GrandTotal{BackColor:Black;ForeColo" & _
        "r:White;}" & ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "" & _
        "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeCo" & _
        "lor:White;}" & ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "Subtot" & _
        "al4{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "")
        Me.c1fgFormulaDefine.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 234)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 42)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "公式说明:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(80, 234)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(412, 42)
        Me.txtDescription.TabIndex = 7
        Me.txtDescription.Text = ""
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(362, 286)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(60, 22)
        Me.btnOk.TabIndex = 8
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(432, 286)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 22)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "取消(&C)"
        '
        'c1fgVariable
        '
        Me.c1fgVariable.BackColor = System.Drawing.SystemColors.Window
        Me.c1fgVariable.ColumnInfo = "2,1,0,0,0,75,Columns:0{Width:25;}" & ChrW(9) & "1{Width:201;AllowSorting:False;}" & ChrW(9) & ""
        Me.c1fgVariable.Location = New System.Drawing.Point(10, 65)
        Me.c1fgVariable.Name = "c1fgVariable"
        Me.c1fgVariable.Rows.Count = 49
        Me.c1fgVariable.Size = New System.Drawing.Size(206, 107)
        Me.c1fgVariable.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Bo" & _
        "th;}" & ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & ChrW(9) & "Searc" & _
        "h{BackColor:Highlight;ForeColor:HighlightText;}" & ChrW(9) & "Frozen{BackColor:Beige;}" & ChrW(9) & "Empty" & _
        "Area{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & ChrW(9) & "GrandTotal{BackColor:Black;ForeColo" & _
        "r:White;}" & ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "" & _
        "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeCo" & _
        "lor:White;}" & ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "Subtot" & _
        "al4{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & ChrW(9) & "")
        Me.c1fgVariable.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnDivide)
        Me.GroupBox1.Controls.Add(Me.btnMultiple)
        Me.GroupBox1.Controls.Add(Me.btnMinus)
        Me.GroupBox1.Controls.Add(Me.btnAdd)
        Me.GroupBox1.Controls.Add(Me.btnRight)
        Me.GroupBox1.Controls.Add(Me.btnLeft)
        Me.GroupBox1.Location = New System.Drawing.Point(333, 177)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(160, 48)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "运算符"
        '
        'btnDivide
        '
        Me.btnDivide.Location = New System.Drawing.Point(131, 15)
        Me.btnDivide.Name = "btnDivide"
        Me.btnDivide.Size = New System.Drawing.Size(20, 25)
        Me.btnDivide.TabIndex = 5
        Me.btnDivide.Text = "/"
        '
        'btnMultiple
        '
        Me.btnMultiple.Location = New System.Drawing.Point(107, 15)
        Me.btnMultiple.Name = "btnMultiple"
        Me.btnMultiple.Size = New System.Drawing.Size(20, 25)
        Me.btnMultiple.TabIndex = 4
        Me.btnMultiple.Text = "*"
        '
        'btnMinus
        '
        Me.btnMinus.Location = New System.Drawing.Point(83, 15)
        Me.btnMinus.Name = "btnMinus"
        Me.btnMinus.Size = New System.Drawing.Size(20, 25)
        Me.btnMinus.TabIndex = 3
        Me.btnMinus.Text = "-"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(59, 15)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(20, 25)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "+"
        '
        'btnRight
        '
        Me.btnRight.Location = New System.Drawing.Point(35, 15)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(20, 25)
        Me.btnRight.TabIndex = 1
        Me.btnRight.Text = ")"
        '
        'btnLeft
        '
        Me.btnLeft.Location = New System.Drawing.Point(10, 15)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(20, 25)
        Me.btnLeft.TabIndex = 0
        Me.btnLeft.Text = "("
        '
        'frmDefineDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        ' Mono gives the CancelButton DialogResult.Cancel, which closes before btnCancel_Click sets its flags.
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.None
        Me.ClientSize = New System.Drawing.Size(502, 317)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.c1fgVariable)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.c1fgFormulaDefine)
        Me.Controls.Add(Me.txtFormula)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDefineDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "公式定义"
        CType(Me.c1fgFormulaDefine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1fgVariable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
