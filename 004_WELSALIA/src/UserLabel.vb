' A clickable label whose control region is clipped to a rounded pill shape, redrawn on Load and
' on every Resize. Hovering over the inner labText paints ActiveColor unless the label is active.
' A left mouse down raises LabelClick and then marks the label active, painting SelectColor with
' white text. Only SetAcTive(False) clears the active state, and both it and MouseLeave read
' Parent.BackColor, so the control needs a parent.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D


Public Class UserLabel

    Public Event LabelClick(ByVal sender As Object)

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Setting Width and Height raises Resize, so DrawLabel runs here and again at Load.
    ''' </summary>
    Public Sub New(ByVal intWidth As Integer, ByVal intHeight As Integer)
        MyBase.New()

        InitializeComponent()
        Me.Width = intWidth
        Me.Height = intHeight
    End Sub

    ''' <summary>
    ''' Fallback colours, copied into m_SelectColor or m_ActiveColor by DrawLabel when those are
    ''' still empty.
    ''' </summary>
    Dim COLOR_SELECTED_DEFAULT As Color = Color.RosyBrown
    Dim COLOR_ACTIVE_DEFAULT As Color = Color.DarkGray
    Dim COLOR_FORE_ACTIVE As Color = Color.White
    Dim COLOR_FORE_DEFAULT As Color = Color.Black

    Dim m_bActive As Boolean
    Dim m_ActiveColor As Color
    Dim m_SelectColor As Color
    Public Property ActiveColor() As Color
        Get
            Return m_ActiveColor
        End Get
        Set(ByVal Value As Color)
            m_ActiveColor = Value
        End Set
    End Property
    Public Property SelectColor() As Color
        Get
            Return m_SelectColor
        End Get
        Set(ByVal Value As Color)
            m_SelectColor = Value
        End Set
    End Property
    ''' <summary>
    ''' Active means SelectColor with white text. Inactive returns to the parent's back colour and
    ''' black text, while hover is ignored as long as the label is active.
    ''' </summary>
    Public Sub SetAcTive(ByVal bActive As Boolean)

        m_bActive = bActive
        If m_bActive Then
            Me.BackColor = m_SelectColor
            Me.ForeColor = COLOR_FORE_ACTIVE
        Else
            Me.BackColor = Me.Parent.BackColor
            Me.ForeColor = COLOR_FORE_DEFAULT
        End If

    End Sub

    Private Sub UserLabel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles labText.MouseEnter

        If m_bActive Then Exit Sub

        Me.BackColor = m_ActiveColor

    End Sub

    Private Sub UserLabel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles labText.MouseLeave


        If m_bActive Then Exit Sub

        Me.BackColor = Me.Parent.BackColor


    End Sub

    ''' <summary>
    ''' The event is raised before the label activates itself. A handler that clears every label
    ''' therefore runs first, and the clicked label still ends up active.
    ''' </summary>
    Private Sub UserLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labText.MouseDown

        If e.Button = MouseButtons.Left Then
            RaiseEvent LabelClick(Me)
            SetAcTive(True)
        End If

    End Sub

    Public Overrides Property Text() As String
        Get
            Return labText.Text
        End Get
        Set(ByVal Value As String)
            labText.Text = Value
        End Set
    End Property

    Private Sub UserLabel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call DrawLabel()

    End Sub
    ''' <summary>
    ''' Builds the pill from a centre rectangle inset 5 at each side, a left half-disc sweeping 90°
    ''' to 270° and a right one sweeping 270° to 450°, both 10 wide. For a 100x30 label, that is a
    ''' rectangle from x 5 to 95 with discs at x 0 and x 90. The text starts at x 20.
    ''' </summary>
    Private Sub DrawLabel()

        Dim rectTemp As New RectangleF

        rectTemp.Width = Me.Width - 10
        rectTemp.Height = Me.Height
        rectTemp.X = 5
        rectTemp.Y = 0

        Dim graphPath As New GraphicsPath(FillMode.Winding)
        graphPath.AddRectangle(rectTemp)

        rectTemp.X = 0
        rectTemp.Width = 10
        graphPath.AddPie(rectTemp.X, rectTemp.Y, rectTemp.Width, rectTemp.Height, 90, 180)

        rectTemp.X = Me.Width - 10
        graphPath.AddPie(rectTemp.X, rectTemp.Y, rectTemp.Width, rectTemp.Height, 270, 180)

        labText.Left = 20
        labText.Top = 0
        labText.Height = Me.Height
        labText.BackColor = Color.Transparent

        Dim rgnDraw As New Region(graphPath)
        Me.Region = rgnDraw
        graphPath.Dispose()

        ' This runs on every Load and Resize; colours not set through ActiveColor or SelectColor
        ' get the defaults.
        If m_SelectColor.IsEmpty Then m_SelectColor = COLOR_SELECTED_DEFAULT
        If m_ActiveColor.IsEmpty Then m_ActiveColor = COLOR_ACTIVE_DEFAULT

    End Sub

    Private Sub UserLabel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Call DrawLabel()

    End Sub
End Class
