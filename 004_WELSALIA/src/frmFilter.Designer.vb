Partial Class frmFilter
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabCol As System.Windows.Forms.Label
    Friend WithEvents labCondition As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FlexFilter As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents BtnClear As System.Windows.Forms.Button
    Friend WithEvents BtnDel As System.Windows.Forms.Button
    Friend WithEvents AddFilter As System.Windows.Forms.Button
    Friend WithEvents txtFiliter As System.Windows.Forms.TextBox
    Friend WithEvents cmbCol As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCondition As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFilter))
        Me.FlexFilter = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.LabCol = New System.Windows.Forms.Label
        Me.labCondition = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.BtnClear = New System.Windows.Forms.Button
        Me.BtnDel = New System.Windows.Forms.Button
        Me.AddFilter = New System.Windows.Forms.Button
        Me.txtFiliter = New System.Windows.Forms.TextBox
        Me.cmbCol = New System.Windows.Forms.ComboBox
        Me.cmbCondition = New System.Windows.Forms.ComboBox
        CType(Me.FlexFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlexFilter
        '
        Me.FlexFilter.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexFilter.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.FlexFilter.BackColor = System.Drawing.SystemColors.Window
        Me.FlexFilter.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.FlexFilter.ColumnInfo = "4,0,0,0,0,75,Columns:0{Width:67;AllowSorting:False;Caption:""逻辑"";TextAlignFi" & _
            "xed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:154;Caption:""筛选列名"";TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:85;Allo" & _
            "wSorting:False;Caption:""操作符"";TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Width:137;AllowSorting:False;Caption:""筛" & _
            "选数据值"";TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.FlexFilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FlexFilter.Location = New System.Drawing.Point(10, 66)
        Me.FlexFilter.Name = "FlexFilter"
        Me.FlexFilter.Size = New System.Drawing.Size(467, 96)
        Me.FlexFilter.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.FlexFilter.TabIndex = 1
        '
        'LabCol
        '
        Me.LabCol.Location = New System.Drawing.Point(10, 10)
        Me.LabCol.Name = "LabCol"
        Me.LabCol.Size = New System.Drawing.Size(46, 15)
        Me.LabCol.TabIndex = 4
        Me.LabCol.Text = "筛选列"
        Me.LabCol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labCondition
        '
        Me.labCondition.Location = New System.Drawing.Point(194, 10)
        Me.labCondition.Name = "labCondition"
        Me.labCondition.Size = New System.Drawing.Size(54, 15)
        Me.labCondition.TabIndex = 5
        Me.labCondition.Text = "筛选符号"
        Me.labCondition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnOK.Location = New System.Drawing.Point(307, 172)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 22)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnCancel.Location = New System.Drawing.Point(397, 172)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "取消(&C)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(284, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 15)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "比较值"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnClear
        '
        Me.BtnClear.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnClear.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BtnClear.Location = New System.Drawing.Point(10, 172)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(80, 22)
        Me.BtnClear.TabIndex = 10
        Me.BtnClear.Text = "清除筛选(&L)"
        '
        'BtnDel
        '
        Me.BtnDel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnDel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BtnDel.Location = New System.Drawing.Point(100, 172)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(80, 22)
        Me.BtnDel.TabIndex = 11
        Me.BtnDel.Text = "删除筛选(&D)"
        '
        'AddFilter
        '
        Me.AddFilter.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.AddFilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddFilter.Location = New System.Drawing.Point(398, 35)
        Me.AddFilter.Name = "AddFilter"
        Me.AddFilter.Size = New System.Drawing.Size(80, 22)
        Me.AddFilter.TabIndex = 12
        Me.AddFilter.Text = "添加筛选(&A)"
        '
        'txtFiliter
        '
        Me.txtFiliter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiliter.Location = New System.Drawing.Point(284, 35)
        Me.txtFiliter.Name = "txtFiliter"
        Me.txtFiliter.Size = New System.Drawing.Size(104, 21)
        Me.txtFiliter.TabIndex = 13
        Me.txtFiliter.Text = ""
        '
        'cmbCol
        '
        Me.cmbCol.Location = New System.Drawing.Point(10, 35)
        Me.cmbCol.Name = "cmbCol"
        Me.cmbCol.Size = New System.Drawing.Size(174, 20)
        Me.cmbCol.TabIndex = 14
        '
        'cmbCondition
        '
        Me.cmbCondition.Location = New System.Drawing.Point(194, 35)
        Me.cmbCondition.Name = "cmbCondition"
        Me.cmbCondition.Size = New System.Drawing.Size(80, 20)
        Me.cmbCondition.TabIndex = 15
        '
        'frmFilter
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(487, 204)
        Me.Controls.Add(Me.cmbCondition)
        Me.Controls.Add(Me.cmbCol)
        Me.Controls.Add(Me.txtFiliter)
        Me.Controls.Add(Me.AddFilter)
        Me.Controls.Add(Me.BtnDel)
        Me.Controls.Add(Me.BtnClear)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.labCondition)
        Me.Controls.Add(Me.LabCol)
        Me.Controls.Add(Me.FlexFilter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "筛选"
        CType(Me.FlexFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
