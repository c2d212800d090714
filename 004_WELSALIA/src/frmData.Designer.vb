Option Strict Off
Option Explicit On

Partial Public Class frmData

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
    Friend WithEvents UserCtrlDatacbf As UserCtrlDataList
    Friend WithEvents UserCtlshotData As UserCtlshot
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdShowshot As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowCBF As C1.Win.C1Command.C1Command
    Friend WithEvents C1ContextMenu As C1.Win.C1Command.C1ContextMenu

    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    'Windows 窗体设计器可以修改它。
    '不要使用代码编辑器修改它。
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmData))
        Me.UserCtlshotData = New UserCtlshot
        Me.UserCtrlDatacbf = New UserCtrlDataList
        Me.C1ContextMenu = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowCBF = New C1.Win.C1Command.C1Command
        Me.cmdShowshot = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(600, 20)
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(600, 20)
        '
        'UserCtlshotData
        '
        Me.UserCtlshotData.BackColor = System.Drawing.Color.SeaShell
        Me.UserCtlshotData.DockPadding.All = 1
        Me.UserCtlshotData.FrameColor = System.Drawing.Color.Black
        Me.UserCtlshotData.HeadName = "开始使用"
        Me.UserCtlshotData.Location = New System.Drawing.Point(16, 56)
        Me.UserCtlshotData.Name = "UserCtlshotData"
        Me.UserCtlshotData.Size = New System.Drawing.Size(100, 100)
        Me.UserCtlshotData.TabIndex = 0
        Me.UserCtlshotData.Visible = False
        '
        'UserCtrlDatacbf
        '
        Me.UserCtrlDatacbf.BackColor = System.Drawing.Color.White
        Me.UserCtrlDatacbf.DockPadding.All = 1
        Me.UserCtrlDatacbf.FrameColor = System.Drawing.Color.Black
        Me.UserCtrlDatacbf.HeadName = "成本法"
        Me.UserCtrlDatacbf.Location = New System.Drawing.Point(16, 56)
        Me.UserCtrlDatacbf.Name = "UserCtrlDatacbf"
        Me.UserCtrlDatacbf.Size = New System.Drawing.Size(568, 512)
        Me.UserCtrlDatacbf.TabIndex = 1
        '
        'C1ContextMenu
        '
        Me.C1ContextMenu.CommandLinks.Add(Me.C1CommandLink2)
        Me.C1ContextMenu.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, CType(134, Byte))
        Me.C1ContextMenu.Name = "C1ContextMenu"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdShowCBF
        '
        'cmdShowCBF
        '
        Me.cmdShowCBF.Name = "cmdShowCBF"
        Me.cmdShowCBF.Text = "显示""成本法"""
        '
        'cmdShowshot
        '
        Me.cmdShowshot.Name = "cmdShowshot"
        Me.cmdShowshot.Text = "显示""开始使用"""
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowshot)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowCBF)
        Me.C1CommandHolder1.Owner = Me
        '
        'frmData
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 14)
        Me.ClientSize = New System.Drawing.Size(600, 453)
        Me.Controls.Add(Me.UserCtrlDatacbf)
        Me.Controls.Add(Me.UserCtlshotData)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.HeadName = "数据中心"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmData"
        Me.Text = "数据中心"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.UserCtlshotData, 0)
        Me.Controls.SetChildIndex(Me.UserCtrlDatacbf, 0)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
