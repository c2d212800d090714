Option Strict Off
Option Explicit On
Partial Class frmRowInf
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Public Sub New(ByVal strTableType As String, ByVal strItemName As String, ByVal intDotAfter As Integer, ByVal intSpecialRow As Integer, ByVal intIsAddChildRow As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_strItemName = strItemName
        m_intDotAfter = intDotAfter
        m_intSpecialRow = intSpecialRow
        m_intIsAddChildRow = intIsAddChildRow
        m_strTableType = strTableType
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtItemName As System.Windows.Forms.TextBox
    Friend WithEvents txtDotAfter As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ckbIsAddChildRow As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSpecialRow As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRowInf))
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbSpecialRow = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtItemName = New System.Windows.Forms.TextBox
        Me.txtDotAfter = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ckbIsAddChildRow = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "项目行名称："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbSpecialRow
        '
        Me.cmbSpecialRow.Items.AddRange(New Object() {"", "折线率", "折线系数", "期末残值变现系数", "溢余资产变现价值", "非经营性资产变现价值", "现值合计"})
        Me.cmbSpecialRow.Location = New System.Drawing.Point(213, 41)
        Me.cmbSpecialRow.Name = "cmbSpecialRow"
        Me.cmbSpecialRow.Size = New System.Drawing.Size(163, 20)
        Me.cmbSpecialRow.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "小数点位数："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtItemName
        '
        Me.txtItemName.Location = New System.Drawing.Point(99, 10)
        Me.txtItemName.Name = "txtItemName"
        Me.txtItemName.Size = New System.Drawing.Size(397, 21)
        Me.txtItemName.TabIndex = 3
        Me.txtItemName.Text = ""
        '
        'txtDotAfter
        '
        Me.txtDotAfter.Location = New System.Drawing.Point(99, 41)
        Me.txtDotAfter.Name = "txtDotAfter"
        Me.txtDotAfter.Size = New System.Drawing.Size(40, 21)
        Me.txtDotAfter.TabIndex = 4
        Me.txtDotAfter.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(149, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 23)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "特殊行："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckbIsAddChildRow
        '
        Me.ckbIsAddChildRow.Location = New System.Drawing.Point(385, 41)
        Me.ckbIsAddChildRow.Name = "ckbIsAddChildRow"
        Me.ckbIsAddChildRow.Size = New System.Drawing.Size(110, 21)
        Me.ckbIsAddChildRow.TabIndex = 6
        Me.ckbIsAddChildRow.Text = "是否有子项目行"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(325, 72)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "确定"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(415, 72)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "取消"
        '
        'frmRowInf
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(504, 111)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.ckbIsAddChildRow)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDotAfter)
        Me.Controls.Add(Me.txtItemName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbSpecialRow)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(512, 138)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(512, 138)
        Me.Name = "frmRowInf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "行信息"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
