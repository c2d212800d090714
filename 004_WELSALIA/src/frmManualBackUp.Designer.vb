Partial Class frmManualBackUp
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

    Friend WithEvents btnDataBrowse As System.Windows.Forms.Button
    Friend WithEvents lblDataPath As System.Windows.Forms.Label
    Friend WithEvents txtDataPath As System.Windows.Forms.TextBox
    Friend WithEvents lblBackUpPath As System.Windows.Forms.Label
    Friend WithEvents btnBackUpPath As System.Windows.Forms.Button
    Friend WithEvents txtBackUpPath As System.Windows.Forms.TextBox
    Friend WithEvents grpPrjFiles As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lstPrjName As System.Windows.Forms.ListBox
    Friend WithEvents lsbPrjInfo As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmManualBackUp))
        Me.btnDataBrowse = New System.Windows.Forms.Button
        Me.lblDataPath = New System.Windows.Forms.Label
        Me.txtDataPath = New System.Windows.Forms.TextBox
        Me.lblBackUpPath = New System.Windows.Forms.Label
        Me.btnBackUpPath = New System.Windows.Forms.Button
        Me.txtBackUpPath = New System.Windows.Forms.TextBox
        Me.grpPrjFiles = New System.Windows.Forms.GroupBox
        Me.lsbPrjInfo = New System.Windows.Forms.ListBox
        Me.lstPrjName = New System.Windows.Forms.ListBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.grpPrjFiles.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDataBrowse
        '
        Me.btnDataBrowse.Location = New System.Drawing.Point(317, 8)
        Me.btnDataBrowse.Name = "btnDataBrowse"
        Me.btnDataBrowse.Size = New System.Drawing.Size(75, 22)
        Me.btnDataBrowse.TabIndex = 0
        Me.btnDataBrowse.Text = "浏览(&B)"
        '
        'lblDataPath
        '
        Me.lblDataPath.AutoSize = True
        Me.lblDataPath.Location = New System.Drawing.Point(9, 12)
        Me.lblDataPath.Name = "lblDataPath"
        Me.lblDataPath.Size = New System.Drawing.Size(54, 17)
        Me.lblDataPath.TabIndex = 2
        Me.lblDataPath.Text = "数据路径"
        Me.lblDataPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDataPath
        '
        Me.txtDataPath.Location = New System.Drawing.Point(76, 8)
        Me.txtDataPath.Name = "txtDataPath"
        Me.txtDataPath.Size = New System.Drawing.Size(232, 21)
        Me.txtDataPath.TabIndex = 6
        Me.txtDataPath.Text = ""
        '
        'lblBackUpPath
        '
        Me.lblBackUpPath.AutoSize = True
        Me.lblBackUpPath.Location = New System.Drawing.Point(9, 44)
        Me.lblBackUpPath.Name = "lblBackUpPath"
        Me.lblBackUpPath.Size = New System.Drawing.Size(54, 17)
        Me.lblBackUpPath.TabIndex = 7
        Me.lblBackUpPath.Text = "备份路径"
        Me.lblBackUpPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBackUpPath
        '
        Me.btnBackUpPath.Location = New System.Drawing.Point(317, 39)
        Me.btnBackUpPath.Name = "btnBackUpPath"
        Me.btnBackUpPath.Size = New System.Drawing.Size(75, 22)
        Me.btnBackUpPath.TabIndex = 8
        Me.btnBackUpPath.Text = "浏览(&V)"
        '
        'txtBackUpPath
        '
        Me.txtBackUpPath.Location = New System.Drawing.Point(76, 40)
        Me.txtBackUpPath.Name = "txtBackUpPath"
        Me.txtBackUpPath.Size = New System.Drawing.Size(232, 21)
        Me.txtBackUpPath.TabIndex = 9
        Me.txtBackUpPath.Text = ""
        '
        'grpPrjFiles
        '
        Me.grpPrjFiles.Controls.Add(Me.lsbPrjInfo)
        Me.grpPrjFiles.Controls.Add(Me.lstPrjName)
        Me.grpPrjFiles.Location = New System.Drawing.Point(10, 70)
        Me.grpPrjFiles.Name = "grpPrjFiles"
        Me.grpPrjFiles.Size = New System.Drawing.Size(382, 154)
        Me.grpPrjFiles.TabIndex = 10
        Me.grpPrjFiles.TabStop = False
        Me.grpPrjFiles.Text = "项目信息"
        '
        'lsbPrjInfo
        '
        Me.lsbPrjInfo.ItemHeight = 12
        Me.lsbPrjInfo.Location = New System.Drawing.Point(144, 20)
        Me.lsbPrjInfo.Name = "lsbPrjInfo"
        Me.lsbPrjInfo.Size = New System.Drawing.Size(224, 124)
        Me.lsbPrjInfo.TabIndex = 1
        '
        'lstPrjName
        '
        Me.lstPrjName.ItemHeight = 12
        Me.lstPrjName.Location = New System.Drawing.Point(15, 20)
        Me.lstPrjName.Name = "lstPrjName"
        Me.lstPrjName.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstPrjName.Size = New System.Drawing.Size(115, 124)
        Me.lstPrjName.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(233, 232)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 12
        Me.btnOk.Text = "备份(&O)"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(317, 232)
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 13
        Me.Button2.Text = "关闭(&C)"
        '
        'frmManualBackUp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(400, 263)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpPrjFiles)
        Me.Controls.Add(Me.txtBackUpPath)
        Me.Controls.Add(Me.txtDataPath)
        Me.Controls.Add(Me.lblBackUpPath)
        Me.Controls.Add(Me.lblDataPath)
        Me.Controls.Add(Me.btnBackUpPath)
        Me.Controls.Add(Me.btnDataBrowse)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmManualBackUp"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数据备份和恢复"
        Me.grpPrjFiles.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
