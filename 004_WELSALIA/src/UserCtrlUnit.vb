' Provides a framed panel with a header strip holding a title label, a menu button and a close
' button. Paint handlers draw the outer border and the header's bottom rule in a shared frame
' color, which Load resets to black. Callers add menu entries with integer tags and receive the
' chosen tag through Menu_Click. The close button and the hide menu entry both just hide the
' control.
Option Strict Off
Option Explicit On
Partial Public Class UserCtrlUnit
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property HeadName() As String
        Get
            Return LblHeadName.Text
        End Get
        Set(ByVal Value As String)
            LblHeadName.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Used by both Paint handlers; Load assigns the default, replacing any value set before the
    ''' control loads.
    ''' </summary>
    Private m_FrameColor As Color
    Public Property FrameColor() As Color
        Get
            Return m_FrameColor
        End Get
        Set(ByVal Value As Color)
            m_FrameColor = Value
        End Set
    End Property

    Private DEFAULT_FRAME_COLOR As Color = Color.Black
    Private Sub UserCtrlUnit_Paint(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Using framePen As New Pen(m_FrameColor)
            e.Graphics.Clear(Me.BackColor)
            ' Width - 1 and Height - 1 keep the right and bottom strokes inside the client area.
            e.Graphics.DrawRectangle(framePen, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using
    End Sub

    Private Sub panHead_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panHead.Paint
        Using framePen As New Pen(m_FrameColor)
            e.Graphics.DrawLine(framePen, 0, panHead.Height - 1, panHead.Width - 1, panHead.Height - 1)
        End Using
    End Sub

    '弹菜单
    Private Sub ImbMenu_BtnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImbMenu.BtnClick
        If e.Button = MouseButtons.Left Then
            Dim menuPoint As Point
            ' Places the 100-pixel-wide menu so its right edge lines up with the button's right
            ' edge, just below it: a button at X=300 that is 20 wide gives X=220.
            menuPoint.X = ImbMenu.Location.X + ImbMenu.Width - 100
            menuPoint.Y = ImbMenu.Height
            Me.C1Menu.ShowContextMenu(Me.panHead, menuPoint)
            C1Menu.Width = 100
        End If
    End Sub

    '添加右键菜单
    Public Sub AddImbOneMenu(ByVal strText As String, ByVal intTag As Integer)
        Dim command As New C1.Win.C1Command.C1Command
        Dim cmdlink As New C1.Win.C1Command.C1CommandLink
        C1Menu.CommandLinks.Add(cmdlink)
        command.Text = strText
        ' The tag travels in UserData so MenuClick can report which entry was chosen.
        command.UserData = intTag
        cmdlink.Command = command
        AddHandler command.Click, AddressOf MenuClick
    End Sub

    '菜单事件
    Public Event Menu_Click(ByVal intsender As Integer, ByVal e As C1.Win.C1Command.ClickEventArgs)
    Private Sub MenuClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim cmd As C1.Win.C1Command.C1Command
        cmd = CType(sender, C1.Win.C1Command.C1Command)
        ' One handler serves every added command; the sender identifies which one fired.
        RaiseEvent Menu_Click(CInteger(cmd.UserData, 0), e)
    End Sub

    Private Sub c1MenuHide_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1MenuHide.Click
        Me.Hide()
    End Sub

    Private Sub ImageClose_BtnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageClose.BtnClick
        If e.Button = MouseButtons.Left Then
            Me.Hide()
        End If
    End Sub

    Private Sub UserCtrlUnit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_FrameColor = DEFAULT_FRAME_COLOR
    End Sub

End Class
