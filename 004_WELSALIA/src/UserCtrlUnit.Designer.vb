Partial Public Class UserCtrlUnit
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents panHead As System.Windows.Forms.Panel
    Friend WithEvents LblHeadName As System.Windows.Forms.Label
    Friend WithEvents C1Menu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents MenucmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandControl1 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents c1MenuHide As C1.Win.C1Command.C1Command
    Friend WithEvents ImageClose As UserButton
    Friend WithEvents ImbMenu As UserButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UserCtrlUnit))
        Me.panHead = New System.Windows.Forms.Panel
        Me.ImbMenu = New UserButton
        Me.ImageClose = New UserButton
        Me.LblHeadName = New System.Windows.Forms.Label
        Me.C1Menu = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.c1MenuHide = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandControl1 = New C1.Win.C1Command.C1CommandControl
        Me.MenucmdClose = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.panHead.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.BackColor = System.Drawing.Color.White
        Me.panHead.Controls.Add(Me.ImbMenu)
        Me.panHead.Controls.Add(Me.ImageClose)
        Me.panHead.Controls.Add(Me.LblHeadName)
        Me.panHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHead.DockPadding.All = 1
        Me.panHead.Location = New System.Drawing.Point(1, 1)
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(222, 24)
        Me.panHead.TabIndex = 2
        '
        'ImbMenu
        '
        Me.ImbMenu.BackColor = System.Drawing.Color.White
        Me.ImbMenu.Dock = System.Windows.Forms.DockStyle.Right
        Me.ImbMenu.Image = CType(resources.GetObject("ImbMenu.Image"), System.Drawing.Image)
        Me.ImbMenu.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ImbMenu.LabelText = ""
        Me.ImbMenu.Location = New System.Drawing.Point(173, 1)
        Me.ImbMenu.Name = "ImbMenu"
        Me.ImbMenu.Size = New System.Drawing.Size(24, 22)
        Me.ImbMenu.TabIndex = 6
        '
        'ImageClose
        '
        Me.ImageClose.BackColor = System.Drawing.Color.White
        Me.ImageClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.ImageClose.Image = CType(resources.GetObject("ImageClose.Image"), System.Drawing.Image)
        Me.ImageClose.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ImageClose.LabelText = ""
        Me.ImageClose.Location = New System.Drawing.Point(197, 1)
        Me.ImageClose.Name = "ImageClose"
        Me.ImageClose.Size = New System.Drawing.Size(24, 22)
        Me.ImageClose.TabIndex = 5
        Me.ImageClose.Visible = False
        '
        'LblHeadName
        '
        Me.LblHeadName.BackColor = System.Drawing.Color.White
        Me.LblHeadName.Dock = System.Windows.Forms.DockStyle.Left
        Me.LblHeadName.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblHeadName.ForeColor = System.Drawing.Color.Green
        Me.LblHeadName.Location = New System.Drawing.Point(1, 1)
        Me.LblHeadName.Name = "LblHeadName"
        Me.LblHeadName.Size = New System.Drawing.Size(134, 22)
        Me.LblHeadName.TabIndex = 1
        Me.LblHeadName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C1Menu
        '
        Me.C1Menu.BackColor = System.Drawing.Color.AntiqueWhite
        Me.C1Menu.CommandLinks.Add(Me.C1CommandLink1)
        Me.C1Menu.CommandLinks.Add(Me.C1CommandLink2)
        Me.C1Menu.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1Menu.Name = "C1Menu"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.c1MenuHide
        '
        'c1MenuHide
        '
        Me.c1MenuHide.Name = "c1MenuHide"
        Me.c1MenuHide.Text = "隐藏本区域"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.C1CommandControl1
        '
        'C1CommandControl1
        '
        Me.C1CommandControl1.Name = "C1CommandControl1"
        Me.C1CommandControl1.Text = "-"
        '
        'MenucmdClose
        '
        Me.MenucmdClose.Name = "MenucmdClose"
        Me.MenucmdClose.Text = "隐藏本区域"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1Menu)
        Me.C1CommandHolder1.Commands.Add(Me.MenucmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.c1MenuHide)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandControl1)
        Me.C1CommandHolder1.Owner = Me
        '
        'UserCtrlUnit
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.panHead)
        Me.DockPadding.All = 1
        Me.Name = "UserCtrlUnit"
        Me.Size = New System.Drawing.Size(224, 272)
        Me.panHead.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
