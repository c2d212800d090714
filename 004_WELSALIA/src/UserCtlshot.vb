Option Strict Off
Option Explicit On
Partial Public Class UserCtlshot
    Inherits WELSALIA.UserCtrlUnit
    Public Event Button_Click(ByVal intClick As Integer)
    '按钮事件

    Dim m_intActive As Integer '激活的按钮的TAG
    ''' <summary>
    ''' Created in the constructor, so AddButton may be called before the control has loaded.
    ''' </summary>
    Dim m_collect As Collection '所有的按钮

    '按钮的高度
    Const BUTTON_HEIGHT = 24
    '按钮之间的间距
    Const BUTTON_INTERVAL = 10
    '按钮的宽度
    Const BUTTON_WIDTH = 180
    '按钮边缘的间距
    Const BUTTON_PADDING = 15


    Dim m_intBtnCount As Integer
    '按钮数量

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_intBtnCount = 0
        m_collect = New Collection
    End Sub

    Private Sub UserCtlshot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_intActive = 0
    End Sub
    Public Sub AddButton(ByVal strName As String, ByVal intClick As Integer)
        Dim newLab As New UserLabel(BUTTON_WIDTH, BUTTON_HEIGHT)
        newLab.Text = strName
        newLab.Parent = Me
        newLab.Left = BUTTON_PADDING
        ' Buttons stack below the header: the n-th one, counted from 0, sits at header height + 15
        ' + n × 34. With the 24-pixel header the third is at 24 + 15 + 68 = 107.
        newLab.Top = panHead.Height + BUTTON_PADDING + m_intBtnCount * (BUTTON_HEIGHT + BUTTON_INTERVAL)
        newLab.Tag = intClick
        m_intBtnCount = m_intBtnCount + 1
        '加入事件机制
        AddHandler newLab.LabelClick, AddressOf UserBtn_Click
        '显示
        newLab.Show()
        '加入到集合
        m_collect.Add(newLab)
    End Sub

    Private Sub UserBtn_Click(ByVal sender As Object)
        Dim lab As UserLabel
        lab = CType(sender, UserLabel)
        RaiseEvent Button_Click(lab.Tag)
    End Sub

    ''' <summary>
    ''' m_intActive starts at 0, so passing 0 before any other value does nothing. Every label whose
    ''' Tag matches is switched, so duplicate codes light up together.
    ''' </summary>
    Public Sub SetActiveLab(ByVal intActive As Integer)
        If intActive = m_intActive Then
            Exit Sub
        End If

        Dim I As Integer
        Dim lab As UserLabel
        '设置激活的标签
        For I = 1 To m_collect.Count
            lab = CType(m_collect.Item(I), UserLabel)
            If intActive = lab.Tag Then
                lab.SetAcTive(True)
            End If

            If m_intActive = lab.Tag Then
                lab.SetAcTive(False)
            End If
        Next
        m_intActive = intActive
    End Sub
    '如果没有激活的按钮了，设置所有的按钮都不激活，此次是为了提示用户，该区域可以缩小了
    Public Sub ReSetActiveLab()
        ' m_intActive goes back to its initial value, so a later SetActiveLab can reactivate any label.
        Dim I As Integer
        Dim lab As UserLabel
        '设置激活的标签
        For I = 1 To m_collect.Count
            lab = CType(m_collect.Item(I), UserLabel)
            lab.SetAcTive(False)
        Next
        m_intActive = 0
    End Sub

End Class
