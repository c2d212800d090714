Imports C1.Win.C1FlexGrid

''' <summary>
''' 附件管理 (frmAttach): hidden in the menu and behind the licence check; opened the way its
''' handler does once the check has passed.
''' </summary>
Public Class AttachTests
    Inherits ProjectFixture

    Private Const BTN_ADD As Integer = 1, BTN_OPEN As Integer = 2, BTN_DEL As Integer = 3

    <Fact>
    Public Sub AttachmentIsAddedOpenedAndDeleted()
        Dim source As String = Path.Combine(DataDir, "现场照片.jpg")
        File.WriteAllText(source, "jpg")
        Main.CreateChildForm(FORMSTYLE.AFFIXMANAGE, Nothing, 0, 0, 0, False, False, True)
        Application.DoEvents()
        Dim f As frmAttach = Main.MdiChildren.OfType(Of frmAttach)().Single()
        Dim g As C1FlexGrid = f.cfgAttach
        Using AnswerFileDialog(source)
            CallPrivate(f, "frmAttach_Button_Click", BTN_ADD)
        End Using
        Assert.Equal(2, g.Rows.Count)
        Assert.Equal("现场照片.jpg", CStr(g(1, 1)))
        Dim stored As String = Path.Combine(DataDir, "Attach", Path.GetFileNameWithoutExtension(G_ProjectFileName), "现场照片.jpg")
        Assert.Equal("jpg", File.ReadAllText(stored))

        ' 打开 hands the file to the desktop's opener, a script in the working directory (the data folder), where Mono looks first.
        Helper("xdg-open", 0)
        g.Select(1, 1)
        CallPrivate(f, "frmAttach_Button_Click", BTN_OPEN)
        Assert.Equal({stored}, ArgsOf("xdg-open"))
        BoxAnswer = DialogResult.Yes
        CallPrivate(f, "frmAttach_Button_Click", BTN_DEL)
        Assert.Equal(1, g.Rows.Count)
        Assert.False(File.Exists(stored))
        Assert.Equal({"确实要删除现场照片.jpg吗？请确定现场照片.jpg现在没有被其他程序使用！"}, Boxes)
    End Sub
End Class
