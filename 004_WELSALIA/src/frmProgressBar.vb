''' <summary>
''' Shows two-level conversion progress on one bar. ConvertPercent moves the bar to whole main steps
''' of 100 units each and stores that step. ConvertSubPercent then places the bar inside the current
''' step, relative to the stored step. The main step should therefore be set before its sub values.
''' </summary>
Public Class frmProgressBar

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    '用于实现转换模板的进度指示器
    Private m_MainPercent As Integer

    ''' <summary>
    ''' Each main step spans 100 bar units, so iMaxPercent 5 gives Maximum 500 and the bar starts at
    ''' step 0.
    ''' </summary>
    Public Sub New(ByVal iMaxPercent As Integer)
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '将最大进度设为 100 * iMaxPercent
        Me.ProgressBar.Maximum = iMaxPercent * 100
        Me.ProgressBar.Minimum = 0
        Me.ProgressBar.Value = 0
        m_MainPercent = 0

    End Sub

    ''''修改标题
    Public Property ConvertTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
            Me.Refresh()
        End Set
    End Property

    ''''大进度比例
    Public Property ConvertPercent() As Integer
        Get
            Return m_MainPercent
        End Get
        Set(ByVal Value As Integer)
            ' Scale to bar units and clamp to the bar's range; with Maximum 500, Value 7 gives
            ' 700, which becomes 500 (step 5), and Value -2 becomes 0.
            Dim i As Integer = Value * 100
            If i > Me.ProgressBar.Maximum Then
                i = Me.ProgressBar.Maximum
            End If
            If i < Me.ProgressBar.Minimum Then
                i = Me.ProgressBar.Minimum
            End If
            m_MainPercent = CInt(i / 100)
            ' Only repaint when the position actually changes.
            If i <> Me.ProgressBar.Value Then
                Me.ProgressBar.Value = i
                Me.ProgressBar.Refresh()
            End If
        End Set
    End Property

    ''''小进度比例
    Public Property ConvertSubPercent() As Integer
        Get
            ' Offset within the current main step, e.g. bar 230 with main step 2 gives 30.
            Return Me.ProgressBar.Value - (m_MainPercent * 100)
        End Get
        Set(ByVal Value As Integer)
            ' The sub value is added to the main step's base, so with main step 4 of 5, a sub
            ' value of 150 gives 550 and is clamped to 500.
            Value = (m_MainPercent * 100) + Value
            If Value > Me.ProgressBar.Maximum Then
                Value = Me.ProgressBar.Maximum
            End If
            If Value < Me.ProgressBar.Minimum Then
                Value = Me.ProgressBar.Minimum
            End If
            If Value <> Me.ProgressBar.Value Then
                Me.ProgressBar.Value = Value
                Me.ProgressBar.Refresh()
            End If
        End Set

    End Property

End Class
