Partial Class frmTMar_SpeciesSet
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents gbxSpeciesList As System.Windows.Forms.GroupBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents cfgSJ_SpeciesList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnRelaElements As System.Windows.Forms.Button

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTMar_SpeciesSet))
        Me.gbxSpeciesList = New System.Windows.Forms.GroupBox
        Me.cfgSJ_SpeciesList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnDel = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRelaElements = New System.Windows.Forms.Button
        Me.gbxSpeciesList.SuspendLayout()
        CType(Me.cfgSJ_SpeciesList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbxSpeciesList
        '
        Me.gbxSpeciesList.Controls.Add(Me.cfgSJ_SpeciesList)
        Me.gbxSpeciesList.Location = New System.Drawing.Point(10, 10)
        Me.gbxSpeciesList.Name = "gbxSpeciesList"
        Me.gbxSpeciesList.Size = New System.Drawing.Size(416, 200)
        Me.gbxSpeciesList.TabIndex = 0
        Me.gbxSpeciesList.TabStop = False
        Me.gbxSpeciesList.Text = "特性列表"
        '
        'cfgSJ_SpeciesList
        '
        Me.cfgSJ_SpeciesList.AllowAddNew = True
        Me.cfgSJ_SpeciesList.AllowDelete = True
        Me.cfgSJ_SpeciesList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgSJ_SpeciesList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.cfgSJ_SpeciesList.BackColor = System.Drawing.SystemColors.Window
        Me.cfgSJ_SpeciesList.ColumnInfo = "5,1,0,0,0,75,Columns:"
        Me.cfgSJ_SpeciesList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSJ_SpeciesList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cfgSJ_SpeciesList.Location = New System.Drawing.Point(3, 17)
        Me.cfgSJ_SpeciesList.Name = "cfgSJ_SpeciesList"
        Me.cfgSJ_SpeciesList.Rows.Count = 51
        Me.cfgSJ_SpeciesList.Size = New System.Drawing.Size(410, 180)
        Me.cfgSJ_SpeciesList.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & vbTab & _
            "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & vbTab & _
            "Highlight{BackColor:LemonChiffon;ForeColor:CornflowerBlue;}" & vbTab & _
            "Focus{BackColor:LemonChiffon;ForeColor:CornflowerBlue;}" & vbTab & _
            "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & _
            "Frozen{BackColor:Beige;}" & vbTab & _
            "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab & _
            "GrandTotal{BackColor:Black;ForeColor:White;}" & vbTab & _
            "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab)
        Me.cfgSJ_SpeciesList.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(255, 220)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 22)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(345, 220)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(448, 296)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(56, 22)
        Me.btnDel.TabIndex = 2
        Me.btnDel.Text = "删除"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(400, 296)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(56, 22)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "添加"
        '
        'btnRelaElements
        '
        Me.btnRelaElements.Location = New System.Drawing.Point(10, 220)
        Me.btnRelaElements.Name = "btnRelaElements"
        Me.btnRelaElements.Size = New System.Drawing.Size(80, 22)
        Me.btnRelaElements.TabIndex = 7
        Me.btnRelaElements.Text = "关联因素(&R)"
        '
        'frmTMar_SpeciesSet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(435, 255)
        Me.Controls.Add(Me.btnRelaElements)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.gbxSpeciesList)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTMar_SpeciesSet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "特性（分类）设定"
        Me.gbxSpeciesList.ResumeLayout(False)
        CType(Me.cfgSJ_SpeciesList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
