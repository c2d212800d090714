<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRenewAutoBackPrj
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
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lstPrjName As System.Windows.Forms.ListBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents grpPrjFiles As System.Windows.Forms.GroupBox
    Friend WithEvents C1FGAutoBkPrjInfo As C1.Win.C1FlexGrid.C1FlexGrid

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmRenewAutoBackPrj))
        Me.Button2 = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.grpPrjFiles = New System.Windows.Forms.GroupBox
        Me.lstPrjName = New System.Windows.Forms.ListBox
        Me.C1FGAutoBkPrjInfo = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpPrjFiles.SuspendLayout()
        CType(Me.C1FGAutoBkPrjInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(315, 200)
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 22
        Me.Button2.Text = "关闭(&C)"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(232, 200)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 21
        Me.btnOk.Text = "恢复(&R)"
        '
        'grpPrjFiles
        '
        Me.grpPrjFiles.Controls.Add(Me.lstPrjName)
        Me.grpPrjFiles.Controls.Add(Me.C1FGAutoBkPrjInfo)
        Me.grpPrjFiles.Location = New System.Drawing.Point(8, 8)
        Me.grpPrjFiles.Name = "grpPrjFiles"
        Me.grpPrjFiles.Size = New System.Drawing.Size(382, 188)
        Me.grpPrjFiles.TabIndex = 20
        Me.grpPrjFiles.TabStop = False
        Me.grpPrjFiles.Text = "自动备份项目记录"
        '
        'lstPrjName
        '
        Me.lstPrjName.ItemHeight = 12
        Me.lstPrjName.Location = New System.Drawing.Point(8, 20)
        Me.lstPrjName.Name = "lstPrjName"
        Me.lstPrjName.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstPrjName.Size = New System.Drawing.Size(120, 160)
        Me.lstPrjName.TabIndex = 0
        '
        'C1FGAutoBkPrjInfo
        '
        Me.C1FGAutoBkPrjInfo.BackColor = System.Drawing.SystemColors.Window
        Me.C1FGAutoBkPrjInfo.ColumnInfo = "4,1,0,0,0,75,Columns:0{AllowSorting:False;Caption:""RowID"";Visible:False;AllowDra" & _
            "gging:False;AllowResizing:False;AllowEditing:False;TextAlign:CenterCenter;TextAl" & _
            "ignFixed:CenterCenter;}" & vbTab & "1{Width:30;Caption:""序号"";AllowDragging:False;AllowResizi" & _
            "ng:False;AllowEditing:False;}" & vbTab & "2{Width:80;Caption:""备份时间"";AllowResizing:False;Al" & _
            "lowEditing:False;DataType:System.String;TextAlign:LeftCenter;TextAlignFixed:Cent" & _
            "erCenter;}" & vbTab & "3{Width:80;AllowSorting:False;Caption:""备注"";AllowDragging:False;DataT" & _
            "ype:System.String;TextAlign:LeftCenter;TextAlignFixed:CenterCenter;}" & vbTab
        Me.C1FGAutoBkPrjInfo.ExtendLastCol = True
        Me.C1FGAutoBkPrjInfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C1FGAutoBkPrjInfo.Location = New System.Drawing.Point(136, 20)
        Me.C1FGAutoBkPrjInfo.Name = "C1FGAutoBkPrjInfo"
        Me.C1FGAutoBkPrjInfo.Rows.Count = 2
        Me.C1FGAutoBkPrjInfo.Size = New System.Drawing.Size(240, 160)
        Me.C1FGAutoBkPrjInfo.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:宋体, 9pt;}" & vbTab & _
            "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & vbTab & _
            "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & _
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
        Me.C1FGAutoBkPrjInfo.TabIndex = 23
        '
        'FrmRenewAutoBackPrj
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(400, 229)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpPrjFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRenewAutoBackPrj"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "恢复自动备份数据"
        Me.grpPrjFiles.ResumeLayout(False)
        CType(Me.C1FGAutoBkPrjInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
