''' <summary>
''' A progress dialog with a single bar scaled by 100, so each whole main step spans 100 bar units.
''' ConvertPercent sets the coarse position and remembers it in m_MainPercent. ConvertSubPercent
''' adds a fine offset on top of that stored step. For example, iMaxPercent 5 gives a maximum of
''' 500, ConvertPercent 2 moves the bar to 200, and ConvertSubPercent 37 then shows 237. Set
''' ConvertPercent before ConvertSubPercent, since the sub value is measured from it.
''' </summary>
Public Class frmConvertProcess

    Public Sub New(ByVal iMaxPercent As Integer)
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        ' The bar works in hundredths, so the maximum is the step count times 100.
        pbPercent.Maximum = iMaxPercent * 100
        pbPercent.Minimum = 0
        pbPercent.Value = 0
        m_MainPercent = 0
    End Sub

    Public Property ConvertTitle() As String
        Get
            Return Me.labConvert.Text
        End Get
        Set(ByVal Value As String)
            Me.labConvert.Text = Value
            Me.labConvert.Refresh()
        End Set
    End Property

    Private m_MainPercent As Integer
    Public Property ConvertPercent() As Integer
        Get
            Return m_MainPercent
        End Get
        Set(ByVal Value As Integer)
            Dim iNewValue As Integer
            iNewValue = Value * 100
            If iNewValue > Me.pbPercent.Maximum Then iNewValue = Me.pbPercent.Maximum
            If iNewValue < Me.pbPercent.Minimum Then iNewValue = Me.pbPercent.Minimum
            ' iNewValue is clamped between 0 and a multiple of 100, so dividing back by 100 gives
            ' a whole step.
            m_MainPercent = iNewValue / 100
            If iNewValue <> Me.pbPercent.Value Then
                Me.pbPercent.Value = iNewValue
                Me.pbPercent.Refresh()
            End If
        End Set
    End Property

    Public Property ConvertSubPercent() As Integer
        Get
            Return Me.pbPercent.Value - m_MainPercent * 100
        End Get
        Set(ByVal Value As Integer)
            Dim iNewValue As Integer
            ' The offset is added to the stored main step and clamped to the bar range, so a large
            ' offset stops at the maximum.
            iNewValue = Me.m_MainPercent * 100 + Value
            If iNewValue > Me.pbPercent.Maximum Then iNewValue = Me.pbPercent.Maximum
            If iNewValue < Me.pbPercent.Minimum Then iNewValue = Me.pbPercent.Minimum
            If iNewValue <> Me.pbPercent.Value Then
                Me.pbPercent.Value = iNewValue
                Me.pbPercent.Refresh()
            End If
        End Set
    End Property

    Private Sub frmConvertProcess_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.TopMost = True
        ' The window is raised above others and repainted, then TopMost is cleared so it does not
        ' stay above other windows.
        Me.Invalidate()
        Me.Update()
        Me.TopMost = False
    End Sub

End Class
