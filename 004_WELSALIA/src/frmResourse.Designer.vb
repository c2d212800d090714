Option Strict Off
Option Explicit On
Partial Class frmResourse
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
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
    Friend WithEvents C1ContextMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdResource As C1.Win.C1Command.C1Command
    Friend WithEvents UserCtlshotResource As UserCtlshot

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmResourse))
        Me.UserCtlshotResource = New UserCtlshot
        Me.C1ContextMenu = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdResource = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(660, 20)
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(660, 20)
        '
        'UserCtlshotResource
        '
        Me.UserCtlshotResource.BackColor = System.Drawing.Color.SeaShell
        Me.UserCtlshotResource.DockPadding.All = 1
        Me.UserCtlshotResource.FrameColor = System.Drawing.Color.Black
        Me.UserCtlshotResource.HeadName = "资源选择"
        Me.UserCtlshotResource.Location = New System.Drawing.Point(16, 56)
        Me.UserCtlshotResource.Name = "UserCtlshotResource"
        Me.UserCtlshotResource.Size = New System.Drawing.Size(208, 272)
        Me.UserCtlshotResource.TabIndex = 2
        '
        'C1ContextMenu
        '
        Me.C1ContextMenu.CommandLinks.Add(Me.C1CommandLink2)
        Me.C1ContextMenu.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.C1ContextMenu.Name = "C1ContextMenu"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdResource
        Me.C1CommandLink2.Text = "显示""资源选择"""
        '
        'cmdResource
        '
        Me.cmdResource.Name = "cmdResource"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdResource)
        Me.C1CommandHolder1.Owner = Me
        '
        'frmResourse
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(660, 376)
        Me.Controls.Add(Me.UserCtlshotResource)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.HeadName = "资源中心"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmResourse"
        Me.Text = "资源中心"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.UserCtlshotResource, 0)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
