Partial Class frmDogInfo
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    '窗体重写 Dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '为 Windows 窗体设计器的必需
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxData As System.Windows.Forms.CheckBox
    Friend WithEvents dtpPI_Data As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDogInfo))
        Me.dtpPI_Data = New System.Windows.Forms.DateTimePicker
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.CheckBoxData = New System.Windows.Forms.CheckBox
        Me.txtDogNum = New System.Windows.Forms.TextBox
        Me.txtPassWd = New System.Windows.Forms.TextBox
        Me.btnEdit = New System.Windows.Forms.Button
        Me.txtDogNumMax = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'dtpPI_Data
        '
        Me.dtpPI_Data.Location = New System.Drawing.Point(120, 144)
        Me.dtpPI_Data.MinDate = New Date(1890, 1, 1, 0, 0, 0, 0)
        Me.dtpPI_Data.Name = "dtpPI_Data"
        Me.dtpPI_Data.Size = New System.Drawing.Size(112, 21)
        Me.dtpPI_Data.TabIndex = 29
        Me.dtpPI_Data.Value = New Date(2009, 8, 27, 0, 0, 0, 0)
        Me.dtpPI_Data.Visible = False
        '
        'txtUserName
        '
        Me.txtUserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserName.Location = New System.Drawing.Point(141, 64)
        Me.txtUserName.MaxLength = 50
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.ReadOnly = True
        Me.txtUserName.Size = New System.Drawing.Size(184, 21)
        Me.txtUserName.TabIndex = 27
        Me.txtUserName.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 21)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "使用截止日期"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(107, 21)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "是否设定使用期限"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 21)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "主机名"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(15, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 21)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "主机IP"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(14, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 21)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "当前人数/最大人数"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(256, 224)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 22)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "关闭"
        '
        'CheckBoxData
        '
        Me.CheckBoxData.Location = New System.Drawing.Point(120, 104)
        Me.CheckBoxData.Name = "CheckBoxData"
        Me.CheckBoxData.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxData.TabIndex = 30
        Me.CheckBoxData.Visible = False
        '
        'txtDogNum
        '
        Me.txtDogNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDogNum.Location = New System.Drawing.Point(141, 24)
        Me.txtDogNum.MaxLength = 50
        Me.txtDogNum.Name = "txtDogNum"
        Me.txtDogNum.ReadOnly = True
        Me.txtDogNum.Size = New System.Drawing.Size(47, 21)
        Me.txtDogNum.TabIndex = 31
        Me.txtDogNum.Text = ""
        '
        'txtPassWd
        '
        Me.txtPassWd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassWd.Location = New System.Drawing.Point(141, 104)
        Me.txtPassWd.MaxLength = 50
        Me.txtPassWd.Name = "txtPassWd"
        Me.txtPassWd.ReadOnly = True
        Me.txtPassWd.Size = New System.Drawing.Size(184, 21)
        Me.txtPassWd.TabIndex = 32
        Me.txtPassWd.Text = ""
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(168, 224)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(80, 22)
        Me.btnEdit.TabIndex = 33
        Me.btnEdit.Text = "刷新"
        '
        'txtDogNumMax
        '
        Me.txtDogNumMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDogNumMax.Location = New System.Drawing.Point(207, 24)
        Me.txtDogNumMax.MaxLength = 50
        Me.txtDogNumMax.Name = "txtDogNumMax"
        Me.txtDogNumMax.ReadOnly = True
        Me.txtDogNumMax.Size = New System.Drawing.Size(56, 21)
        Me.txtDogNumMax.TabIndex = 34
        Me.txtDogNumMax.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(193, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(8, 21)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "/"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmDogInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(362, 264)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtDogNumMax)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.txtPassWd)
        Me.Controls.Add(Me.txtDogNum)
        Me.Controls.Add(Me.CheckBoxData)
        Me.Controls.Add(Me.dtpPI_Data)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDogInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "登陆人员信息"
        Me.ResumeLayout(False)

    End Sub

#End Region
    Friend WithEvents txtDogNum As System.Windows.Forms.TextBox
    Friend WithEvents txtPassWd As System.Windows.Forms.TextBox
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents txtDogNumMax As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
