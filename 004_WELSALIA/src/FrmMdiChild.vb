' An MDI child form frame with a header strip (panHead) of tab-shaped labels and a tool strip
' (PanelTool) of UserButton menu buttons. Each tab and button carries an integer tag. The lookup
' methods scan the collections in the order items were added and act on every item with a matching
' tag. A left mouse click on any tab or button raises Button_Click with that tag. FormStyle should
' be set before the form loads, because the Load handler uses it to hide the close button. On
' close, the form reports FormStyle to its frmMain parent.
Option Strict Off
Option Explicit On
Public Class FrmMdiChild
    Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Const TOOL_BTN_LEFTPAD As Integer = 5
    Private Const TOOL_BTN_BETWEENPAD As Integer = 1
    ''' <summary>
    ''' Approximate pixel width of one character, so a four-character label gives a 72-pixel button.
    ''' </summary>
    Private Const ONE_TEXT_LENGTH As Integer = 18 '一个汉字的长度
    Private Const TAB_BTN_RIGHTPAD As Integer = 20
    Private Const TAB_RIGHTPAD As Integer = 30
    Private Const TAB_TOPPAD As Integer = 5
    Protected m_intFormStyle As Integer '菜单说明
    Public Event Button_Click(ByVal intClick As Integer)
    Private m_TabCollection As New Collection 'Tab
    Private m_BtnCollection As New Collection 'Cmd
    Public Property HeadName() As String
        Get
            HeadName = labName.Text
        End Get
        Set(ByVal Value As String)
            labName.Text = Value
        End Set
    End Property
    Public Property FormStyle() As Integer
        Get
            FormStyle = m_intFormStyle
        End Get
        Set(ByVal Value As Integer)
            m_intFormStyle = Value
        End Set
    End Property
    Private Sub FrmMdiChild_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '这些窗口中不显示关闭按钮
        Select Case m_intFormStyle
            ' Only these styles hide the close button; every other value leaves it visible.
            Case 4, 5, 7, 9, 10, 12, 14, 16
                imgbtnClose.Visible = False
        End Select

    End Sub
   
    '菜单按钮管理
    Public Sub AddMenuBtn(ByVal strText As String, ByVal bDockleft As Boolean, ByVal intTag As Integer)
        Dim icmd As New UserButton

        icmd.Top = 0
        icmd.LabelText = strText
        icmd.Height = PanelTool.Height
        icmd.Font = New System.Drawing.Font(icmd.Font, FontStyle.Regular)
        icmd.Width = strText.Length * ONE_TEXT_LENGTH
        icmd.Parent = PanelTool
        icmd.Tag = intTag
        If bDockleft Then
            ' BringToFront below puts the newest button first in docking order, so it sits inward
            ' of the buttons already docked on the same side.
            icmd.Dock = DockStyle.Left
        Else
            icmd.Dock = DockStyle.Right
        End If
        icmd.BringToFront()
        m_BtnCollection.Add(icmd)
		
        AddHandler icmd.BtnClick, AddressOf BtnClick
    End Sub
    '必须处于可见状态下才能改名
    Public Sub ReNameMenuBtn(ByVal strText As String, ByVal intTag As Integer)
        Dim i As Integer
        Dim icmd As UserButton
        For i = 1 To m_BtnCollection.Count
            icmd = m_BtnCollection.Item(i)
            If icmd.Tag = intTag Then
                icmd.LabelText = strText
            End If
        Next i
    End Sub
    Public Sub AddTabBtn(ByVal strText As String, ByVal intTag As Integer)
        Dim lab As New Label
        Dim pts(4) As PointF

        lab.Top = TAB_TOPPAD
        ' Height comes from panHead at add time, so tabs should be added while the header is shown
        ' at full height.
        lab.Height = panHead.Height - TAB_TOPPAD
        lab.Font = New System.Drawing.Font(lab.Font, FontStyle.Regular)
        ' A three-character tab is 3*18+20 = 74 pixels wide, and the extra 20 pixels hold the
        ' slanted right edge.
        lab.Width = strText.Length * ONE_TEXT_LENGTH + TAB_BTN_RIGHTPAD '增加一个宽度是为了类似图形按钮的形状
        lab.Parent = panHead
        lab.Tag = intTag
        lab.TextAlign = ContentAlignment.BottomLeft

        ' The new label is not yet in the collection, so GetTabsWidth counts only the earlier
        ' tabs, and each tab overlaps its neighbour by 10 pixels. With panHead 600 wide, a first
        ' tab 74 wide gets Left 600-(64+30)-0 = 506. A second tab 56 wide gets Left 600-(46+30)-64
        ' = 460, so its right edge at 516 overlaps the first tab by 10.
        lab.Left = panHead.Width - ((lab.Width - 10.0) + TAB_RIGHTPAD) - GetTabsWidth()

        lab.BackColor = Color.Wheat

        ' The polygon clips the top-left corner and slants the right edge across the last
        ' TAB_BTN_RIGHTPAD pixels, and the Region limits both painting and clicks to this shape.
        pts(0).X = 0 : pts(0).Y = 1
        pts(1).X = 1 : pts(1).Y = 0
        pts(2).X = lab.Width - TAB_BTN_RIGHTPAD : pts(2).Y = 0
        pts(3).X = lab.Width - 1 : pts(3).Y = lab.Height
        pts(4).X = 0 : pts(4).Y = lab.Height

        Dim gpath As New System.Drawing.Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        gpath.AddPolygon(pts)
        Dim tabRegion As New Region(gpath)
        gpath.Dispose()
        lab.Region = tabRegion

        ' The leading space keeps the text off the left edge.
        lab.Text = " " & strText

        ' Later tabs are drawn over earlier ones where they overlap.
        lab.BringToFront()
        m_TabCollection.Add(lab)
        AddHandler lab.MouseDown, AddressOf Tab_Click
    End Sub
    '激活时所有Tab一起变: 改变颜色
    Public Sub SetActiveTab(ByVal intTag As Integer, ByVal bActive As Boolean)
        Dim i As Integer
        Dim labTab As Label
        For i = 1 To m_TabCollection.Count
            labTab = m_TabCollection.Item(i)
            If labTab.Tag = intTag Then
                If bActive Then
                    labTab.BackColor = PanelTool.BackColor
                    labTab.BringToFront()
                Else
                    labTab.BackColor = Color.Wheat
                End If
            End If
        Next i
    End Sub
    '得到Tab的宽度
    Public Function GetTabsWidth() As Integer
        Dim i As Integer
        Dim labTab As Label
        GetTabsWidth = 0
        For i = 1 To m_TabCollection.Count
            labTab = m_TabCollection.Item(i)
            GetTabsWidth = GetTabsWidth + labTab.Width - 10.0
        Next i
    End Function

    Public Sub SetBtnVisible(ByVal intTag As Integer, ByVal bShow As Boolean)
        Dim i As Integer
        Dim icmd As UserButton
        For i = 1 To m_BtnCollection.Count
            icmd = m_BtnCollection.Item(i)
            If icmd.Tag = intTag Then
                icmd.Visible = bShow
            End If
        Next i
    End Sub
    Public Sub SetBtnEnabled(ByVal intTag As Integer, ByVal bShow As Boolean)
        Dim i As Integer
        Dim icmd As UserButton
        For i = 1 To m_BtnCollection.Count
            icmd = m_BtnCollection.Item(i)
            If icmd.Tag = intTag Then
                icmd.Enabled = bShow
            End If
        Next i
    End Sub
    Private Sub BtnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim icmd As UserButton = DirectCast(sender, UserButton)
            RaiseEvent Button_Click(icmd.Tag)
        End If
    End Sub
    '得到Btn的宽度
    Private Function GetBtnsWidth() As Integer
        Dim i As Integer
        Dim icmd As UserButton
        For i = 1 To m_BtnCollection.Count
            icmd = m_BtnCollection.Item(i)
            GetBtnsWidth = GetBtnsWidth + icmd.Width
        Next i
    End Function
    ''' <summary>
    ''' Starts at 5 and adds width plus 1 for each button before the first one tagged iPos, in
    ''' insertion order regardless of docking side. With widths 72 and 54 and the second as target,
    ''' the result is 5+73 = 78; with no match, it covers all buttons.
    ''' </summary>
    Public Function GetBtnsWidth(ByVal iPos As Integer) As Integer
        Dim i As Integer, btn As UserButton
        GetBtnsWidth = 5
        For i = 1 To m_BtnCollection.Count
            btn = m_BtnCollection.Item(i)
            If btn.Tag = iPos Then Exit For
            GetBtnsWidth = GetBtnsWidth + btn.Width + 1  '1 : BetweenPad
        Next
    End Function
    Public Function GetBtnsY() As Integer
        ' Bottom edge of the tool strip in the form's client coordinates.
        GetBtnsY = PanelTool.Top + PanelTool.Height
    End Function

    Private Sub FrmMdiChild_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim i As Integer
        '添加新子窗体时无需清除!
        Try
            Dim ParentForm As frmMain = DirectCast(Me.MdiParent, frmMain)
            If Not ParentForm Is Nothing Then
                ' Any exception, including a failed cast when the parent is not a frmMain, jumps
                ' to the empty Catch and skips the disposal loop.
                ParentForm.MdiChildFormClose(m_intFormStyle)
            End If
            Dim icmd As UserButton
            ' The count is fixed when the loop starts, and removing item 1 shifts the rest down,
            ' so each pass disposes and removes the current first button.
            For i = 1 To m_BtnCollection.Count
                icmd = m_BtnCollection.Item(1)
                icmd.Dispose()
                m_BtnCollection.Remove(1)
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub imgbtnClose_BtnClick1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles imgbtnClose.BtnClick
		
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Close()
        End If
    End Sub

    Private Sub Tab_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim tab As Label = DirectCast(sender, Label)
            RaiseEvent Button_Click(tab.Tag)
        End If
    End Sub

    Private Sub panHead_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panHead.Resize
        Dim i As Integer
        Dim labTab As Label
        Dim TabsWidth As Integer = 0
        ' Applies the same right-anchored layout as AddTabBtn after a resize, accumulating widths
        ' less overlap so tabs keep their order and 30-pixel right margin.
        For i = 1 To m_TabCollection.Count
            labTab = m_TabCollection.Item(i)
            TabsWidth = TabsWidth + labTab.Width - 10.0
            labTab.Left = panHead.Width - TabsWidth - TAB_RIGHTPAD
        Next i
    End Sub

    Private Sub FrmMdiChild_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    ''' <summary>
    ''' With the default False, both strips are hidden and collapsed to zero height; with True, they
    ''' are shown at 20 pixels.
    ''' </summary>
    Public Sub SetPanelToolTitleVisible(Optional ByVal blnVisible As Boolean = False)
        Me.panHead.Visible = blnVisible
        Me.PanelTool.Visible = blnVisible
        If blnVisible Then
            Me.panHead.Height = 20
            Me.PanelTool.Height = 20
        Else
            Me.panHead.Height = 0
            Me.PanelTool.Height = 0
        End If


    End Sub
End Class
