Partial Class frmCancelPrint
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents lblPrintingName As System.Windows.Forms.Label
    ' 注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCancelPrint))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblPrintingName = New System.Windows.Forms.Label
        Me.lblPage = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(158, 84)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "取消"
        '
        'lblPrintingName
        '
        Me.lblPrintingName.Location = New System.Drawing.Point(36, 10)
        Me.lblPrintingName.Name = "lblPrintingName"
        Me.lblPrintingName.Size = New System.Drawing.Size(317, 23)
        Me.lblPrintingName.TabIndex = 1
        Me.lblPrintingName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPage
        '
        Me.lblPage.Location = New System.Drawing.Point(36, 49)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(317, 23)
        Me.lblPage.TabIndex = 2
        Me.lblPage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmCancelPrint
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(392, 119)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblPage)
        Me.Controls.Add(Me.lblPrintingName)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCancelPrint"
        Me.ResumeLayout(False)

    End Sub

End Class
