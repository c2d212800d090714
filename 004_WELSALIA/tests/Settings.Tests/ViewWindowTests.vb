''' <summary>表示 (view) and 窗口 (window) menus of the main window.</summary>
Public Class ViewWindowTests
    Inherits MainFormTest

    <Fact>
    Public Sub ViewItemsShowAndHideToolbarStatusBarAndMenuTree()
        Assert.False(m_Main.PanelMain.Visible)
        m_Main.mnuDenote_BrowseMnu.PerformClick()
        Assert.True(m_Main.mnuDenote_BrowseMnu.Checked)
        Assert.True(m_Main.PanelMain.Visible)
        Assert.True(m_Main.Splitter1.Visible)

        m_Main.mnuDenote_ToolBar.PerformClick()
        Assert.False(m_Main.panTool.Visible)
        Assert.False(m_Main.mnuDenote_ToolBarText.Visible)
        m_Main.mnuDenote_StatusBar.PerformClick()
        Assert.False(m_Main.pnlStb_Psb.Visible)

        m_Main.mnuDenote_ToolBar.PerformClick()
        Assert.True(m_Main.panTool.Visible)
        Assert.True(m_Main.mnuDenote_ToolBarText.Visible)
    End Sub

    <Fact>
    Public Sub ToolbarCaptionsSwitchEveryButtonBetweenTextAndImage()
        m_Main.mnuDenote_ToolBarText.PerformClick()
        Assert.True(m_Main.mnuDenote_ToolBarText.Checked)
        Assert.Equal(C1.Win.C1Command.ButtonLookFlags.TextAndImage, m_Main.tbrNewOpen.ButtonLook)
        Assert.Equal(C1.Win.C1Command.ButtonLookFlags.TextAndImage, m_Main.tbrMingxiIn.ButtonLook)
        Assert.Equal(40, m_Main.panTool.Height)

        m_Main.mnuDenote_ToolBarText.PerformClick()
        Assert.Equal(C1.Win.C1Command.ButtonLookFlags.Image, m_Main.tbrNewOpen.ButtonLook)
        Assert.Equal(C1.Win.C1Command.ButtonLookFlags.Image, m_Main.tbrMingxiIn.ButtonLook)
        Assert.Equal(35, m_Main.panTool.Height)
    End Sub

    Private Function Child(ByVal style As Integer) As FrmMdiChild
        Dim f As New FrmMdiChild
        f.FormStyle = style
        f.MdiParent = m_Main
        f.Show()
        Return f
    End Function

    Private Shared Function ToolHeight(ByVal f As FrmMdiChild) As Integer
        Return CType(Member(f, "PanelTool"), Control).Height
    End Function

    <Fact>
    Public Sub ChildToolbarsHideOnlyForDataWindowsAndTheMenuOffersTheOpposite()
        Dim table As FrmMdiChild = Child(FORMSTYLE.TABLE)
        Dim person As FrmMdiChild = Child(GetMdiChildFormStyle.frmPersonInfo)
        table.SetPanelToolTitleVisible(True)
        person.SetPanelToolTitleVisible(True)

        m_Main.mnuSetMdiToolVis.PerformClick()
        Assert.False(m_Main.IsMdiToolVisible)
        Assert.Equal("显示子窗体工具栏(&S)", m_Main.mnuSetMdiToolVis.Text)
        Assert.Equal(0, ToolHeight(table))
        Assert.Equal(20, ToolHeight(person))

        m_Main.mnuSetMdiToolVis.PerformClick()
        Assert.True(m_Main.IsMdiToolVisible)
        Assert.Equal("隐藏子窗体工具栏(&S)", m_Main.mnuSetMdiToolVis.Text)
        Assert.Equal(20, ToolHeight(table))
    End Sub

    <Fact>
    Public Sub ArrangeIconsMinimizesEveryChildAndCloseAllClosesOnlyDataWindows()
        Dim table As FrmMdiChild = Child(FORMSTYLE.TABLE)
        Dim query As FrmMdiChild = Child(FORMSTYLE.QUERY)
        Dim person As FrmMdiChild = Child(GetMdiChildFormStyle.frmPersonInfo)

        m_Main.mnuCascade.PerformClick()
        m_Main.mnuHorizontal_Tile.PerformClick()
        m_Main.mnuArrangIco.PerformClick()
        Assert.All(m_Main.MdiChildren, Sub(f) Assert.Equal(FormWindowState.Minimized, f.WindowState))

        m_Main.mnuCloseAllDataForm.PerformClick()
        Assert.True(table.IsDisposed)
        Assert.True(query.IsDisposed)
        Assert.Equal(New Form() {person}, m_Main.MdiChildren)
    End Sub
End Class
