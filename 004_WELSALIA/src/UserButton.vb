' Turns a single label into a flat button that draws a bevel frame on hover and press and reports
' left clicks. Image, ImageAlign and LabelText pass straight through to the label. The mouse
' handlers record whether the pointer is inside, set a style code and force an immediate repaint.
' The label's Paint handler turns that code into colors for the top-left and bottom-right edges.
Option Strict Off
Option Explicit On
Partial Public Class UserButton
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property Image() As System.Drawing.Image
        Get
            Return label.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            label.Image = Value
        End Set
    End Property

    '内容对齐
    Public Property ImageAlign() As System.Drawing.ContentAlignment
        Get
            Return label.ImageAlign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            label.ImageAlign = Value
        End Set
    End Property

    Public Property LabelText() As String
        Get
            Return label.Text
        End Get
        Set(ByVal Value As String)
            label.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' True between MouseEnter and MouseLeave; MouseDown and MouseUp ignore presses unless it is
    ''' set.
    ''' </summary>
    Private m_bMouseIn As Boolean
    Private Sub label_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles label.MouseEnter
        m_bMouseIn = True
        m_intBtnStyle = BTNMOUSEIN
        ' Invalidate(True) includes the child label, and Update paints it at once instead of
        ' waiting for the message queue.
        Me.Invalidate(True)
        Me.Update()
    End Sub

    Private Sub label_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles label.MouseDown
        If m_bMouseIn AndAlso e.Button = MouseButtons.Left Then
            m_intBtnStyle = BTNMOUSEDOWN
            Me.Invalidate(True)
            Me.Update()
        End If

    End Sub

    Private Sub label_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles label.MouseLeave
        m_bMouseIn = False
        m_intBtnStyle = BTNMOUSEOUT
        Me.Invalidate(True)
        Me.Update()
    End Sub

    Public Event BtnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Private Sub label_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles label.MouseUp
        If m_bMouseIn AndAlso e.Button = MouseButtons.Left Then
            m_intBtnStyle = BTNMOUSEUP
            Me.Invalidate(True)
            Me.Update()
            ' Raised after the synchronous repaint, so the frame already shows the released look
            ' when handlers run.
            RaiseEvent BtnClick(Me, e)

        End If

    End Sub

    Private Const LINE_PADDING As Integer = 1
    Private m_intBtnStyle As Integer
    Const BTNMOUSEIN As Integer = 1
    Const BTNMOUSEOUT As Integer = 2
    Const BTNMOUSEDOWN As Integer = 3
    Const BTNMOUSEUP As Integer = 4
    '文字实体的Paint事件
    '白线画左上
    '黑线画右下
    Private Sub label_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles label.Paint
        Dim colorA As Color
        Dim colorB As Color
        ' MOUSEIN and MOUSEUP give a raised frame (white top-left, black bottom-right), and
        ' MOUSEDOWN swaps the colors to look pressed. For BTNMOUSEOUT or the initial 0, both
        ' colors stay Color.Empty, which is fully transparent, so no frame shows.
        Select Case m_intBtnStyle
            Case BTNMOUSEIN
                colorA = Color.White
                colorB = Color.Black
            Case BTNMOUSEDOWN
                colorA = Color.Black
                colorB = Color.White
            Case BTNMOUSEUP
                colorA = Color.White
                colorB = Color.Black
        End Select
        Dim penA As New Pen(colorA)
        ' Coordinates use the control's size: with Width 80 and Height 24, the left edge runs at
        ' x=1 from y=1 to 22 and the top edge at y=1 from x=1 to 78, while the bottom and right
        ' edges sit at y=22 and x=78.
        e.Graphics.DrawLine(penA, LINE_PADDING, LINE_PADDING, LINE_PADDING, Me.Height - LINE_PADDING * 2)
        e.Graphics.DrawLine(penA, LINE_PADDING, LINE_PADDING, Me.Width - LINE_PADDING * 2, LINE_PADDING)
        penA.Color = colorB
        e.Graphics.DrawLine(penA, LINE_PADDING, Me.Height - LINE_PADDING * 2, Me.Width - LINE_PADDING * 2, Me.Height - LINE_PADDING * 2)
        e.Graphics.DrawLine(penA, Me.Width - LINE_PADDING * 2, LINE_PADDING, Me.Width - LINE_PADDING * 2, Me.Height - LINE_PADDING * 2)
        penA.Dispose()
    End Sub
End Class
