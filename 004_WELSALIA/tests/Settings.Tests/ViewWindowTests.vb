''' <summary>表示 (view) and 窗口 (window) menus of the main window.</summary>
Public Class ViewWindowTests
    Inherits ProjectFixture

    Public Sub New()
        MyBase.New(False)
    End Sub

    <Fact>
    Public Sub ViewItemsShowAndHideToolbarStatusBarAndMenuTree()
        ' The menu-tree panel starts hidden, so the first click on the browse item is what makes
        ' both the panel and its splitter visible and checks the item.
        Assert.False(Main.PanelMain.Visible)
        Main.mnuDenote_BrowseMnu.PerformClick()
        Assert.True(Main.mnuDenote_BrowseMnu.Checked)
        Assert.True(Main.PanelMain.Visible)
        Assert.True(Main.Splitter1.Visible)

        Main.mnuDenote_ToolBar.PerformClick()
        Assert.False(Main.panTool.Visible)
        ' The caption item follows the toolbar: it is hidden while the toolbar is hidden and
        ' visible again once the toolbar is shown (checked below).
        Assert.False(Main.mnuDenote_ToolBarText.Visible)
        Main.mnuDenote_StatusBar.PerformClick()
        Assert.False(Main.pnlStb_Psb.Visible)

        Main.mnuDenote_ToolBar.PerformClick()
        Assert.True(Main.panTool.Visible)
        Assert.True(Main.mnuDenote_ToolBarText.Visible)
    End Sub

    <Fact>
    Public Sub ToolbarCaptionsSwitchEveryButtonBetweenTextAndImage()
        Main.mnuDenote_ToolBarText.PerformClick()
        Assert.True(Main.mnuDenote_ToolBarText.Checked)
        Assert.Equal(C1.Win.C1Command.ButtonLookFlags.TextAndImage, Main.tbrNewOpen.ButtonLook)
        Assert.Equal(C1.Win.C1Command.ButtonLookFlags.TextAndImage, Main.tbrMingxiIn.ButtonLook)
        ' The heights are exact pixel values: 40 with captions and 35 with images only, so a
        ' change to the toolbar layout has to change these numbers too.
        Assert.Equal(40, Main.panTool.Height)

        Main.mnuDenote_ToolBarText.PerformClick()
        Assert.Equal(C1.Win.C1Command.ButtonLookFlags.Image, Main.tbrNewOpen.ButtonLook)
        Assert.Equal(C1.Win.C1Command.ButtonLookFlags.Image, Main.tbrMingxiIn.ButtonLook)
        Assert.Equal(35, Main.panTool.Height)
    End Sub

    ''' <summary>
    ''' Opens a child of the given FormStyle inside Main and shows it, so that it counts in
    ''' Main.MdiChildren and the window-menu items act on it.
    ''' </summary>
    Private Function Child(ByVal style As Integer) As FrmMdiChild
        Dim f As New FrmMdiChild
        f.FormStyle = style
        f.MdiParent = Main
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' PanelTool is read by name through Member rather than as a typed member, and is cast to
    ''' Control only to read its height.
    ''' </summary>
    Private Shared Function ToolHeight(ByVal f As FrmMdiChild) As Integer
        Return CType(Member(f, "PanelTool"), Control).Height
    End Function

    <Fact>
    Public Sub ChildToolbarsHideOnlyForDataWindowsAndTheMenuOffersTheOpposite()
        Dim table As FrmMdiChild = Child(FORMSTYLE.TABLE)
        Dim person As FrmMdiChild = Child(GetMdiChildFormStyle.frmPersonInfo)
        ' Both children first show their tool-panel titles, so a height of 0 after the menu click
        ' comes from the click and not from the starting state.
        table.SetPanelToolTitleVisible(True)
        person.SetPanelToolTitleVisible(True)

        Main.mnuSetMdiToolVis.PerformClick()
        Assert.False(Main.IsMdiToolVisible)
        Assert.Equal("显示子窗体工具栏(&S)", Main.mnuSetMdiToolVis.Text)
        ' Only the TABLE-style child loses its tool panel; the person-info child keeps its 20
        ' pixels, and the menu text now offers to show the toolbars again.
        Assert.Equal(0, ToolHeight(table))
        Assert.Equal(20, ToolHeight(person))

        Main.mnuSetMdiToolVis.PerformClick()
        Assert.True(Main.IsMdiToolVisible)
        Assert.Equal("隐藏子窗体工具栏(&S)", Main.mnuSetMdiToolVis.Text)
        Assert.Equal(20, ToolHeight(table))
    End Sub

    <Fact>
    Public Sub ArrangeIconsMinimizesEveryChildAndCloseAllClosesOnlyDataWindows()
        Dim table As FrmMdiChild = Child(FORMSTYLE.TABLE)
        Dim query As FrmMdiChild = Child(FORMSTYLE.QUERY)
        Dim person As FrmMdiChild = Child(GetMdiChildFormStyle.frmPersonInfo)

        ' Cascade and tile are clicked along the way; only the state after arrange-icons is
        ' checked, where every MDI child must be minimized.
        Main.mnuCascade.PerformClick()
        Main.mnuHorizontal_Tile.PerformClick()
        Main.mnuArrangIco.PerformClick()
        Assert.All(Main.MdiChildren, Sub(f) Assert.Equal(FormWindowState.Minimized, f.WindowState))

        ' The TABLE and QUERY children are disposed, and the person-info child is left as the only
        ' MDI child.
        Main.mnuCloseAllDataForm.PerformClick()
        Assert.True(table.IsDisposed)
        Assert.True(query.IsDisposed)
        Assert.Equal(New Form() {person}, Main.MdiChildren)
    End Sub
End Class
