Imports C1.Win.C1FlexGrid

''' <summary>
''' 人员信息: frmPersonInfo shows the people of SysCommon.dat (in the working directory) and saves
''' them back. Each test works on a copy of the SysCommon.dat the build writes into bin/.
''' </summary>
Public Class PersonInfoTests
    Inherits ProjectFixture

    Public Sub New()
        MyBase.New(False)
    End Sub

    Private Function OpenPersonInfo() As frmPersonInfo
        ' The menu opens frmPersonInfo as an MDI child, and DoEvents lets it show before it is
        ' looked up.
        Main.mnuPersonInf.PerformClick()
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmPersonInfo)().Single()
    End Function

    Private Shared Function Grid(ByVal f As frmPersonInfo) As C1FlexGrid
        ' cfgPerson is private, so it is reached through Member.
        Return CType(Member(f, "cfgPerson"), C1FlexGrid)
    End Function

    ''' <summary>Types text into a cell as the grid's editor does: value, then AfterEdit.</summary>
    Private Shared Sub Edit(ByVal f As frmPersonInfo, ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
        ' The cell is selected and its value set, then the private AfterEdit handler runs with the
        ' same row and column, just as after a user edit.
        Dim g As C1FlexGrid = Grid(f)
        g.Select(row, col)
        g(row, col) = value
        CallPrivate(f, "cfgPerson_AfterEdit", g, New RowColEventArgs(row, col))
    End Sub

    Private Function Stored() As DataTable
        ' PER_ALLPersonalInf is read straight from the SysCommon.dat copy in DataDir, so the
        ' checks see only what SaveData wrote.
        Dim ds As New DataSet
        Dim names As New ArrayList
        names.Add("PER_ALLPersonalInf")
        Assert.Equal(0, basDBInOut.GetTableData(Path.Combine(DataDir, "SysCommon.dat"), ds, names))
        Return ds.Tables("PER_ALLPersonalInf")
    End Function

    Private Function Find(ByVal name As String) As DataRow
        ' SingleOrDefault gives Nothing when no one has the name and throws if two people share
        ' it.
        Return Stored().Select("APIName='" & name & "'").SingleOrDefault()
    End Function

    <Fact>
    Public Sub PeopleAreAddedEditedAndDeletedInSysCommon()
        Dim f As frmPersonInfo = OpenPersonInfo()
        Dim g As C1FlexGrid = Grid(f)
        Dim before As Integer = Stored().Rows.Count
        ' The grid has one header row above one row per stored person.
        Assert.Equal(before + 1, g.Rows.Count)

        g.Rows.Add()
        Dim row As Integer = g.Rows.Count - 1
        ' With only column 6 checked the saved APIKind is 2; checking column 5 as well later makes
        ' it 3.
        g.SetCellCheck(row, 6, CheckEnum.Checked)
        Edit(f, row, 2, "王测试")
        Edit(f, row, 3, "010-12345678")
        f.SaveData()
        Dim saved As DataRow = Find("王测试")
        Assert.Equal(2, CInt(saved("APIKind")))
        ' The stored contact is compared after Trim.
        Assert.Equal("010-12345678", CStr(saved("APIContact")).Trim())

        row = Enumerable.Range(1, g.Rows.Count - 1).Single(Function(r) CStr(g(r, 2)) = "王测试")
        g.SetCellCheck(row, 5, CheckEnum.Checked)
        Edit(f, row, 2, "王改名")
        f.SaveData()
        ' After the rename, the old name is gone and the kind is updated on the same person, not
        ' added as a new row.
        Assert.Null(Find("王测试"))
        Assert.Equal(3, CInt(Find("王改名")("APIKind")))

        row = Enumerable.Range(1, g.Rows.Count - 1).Single(Function(r) CStr(g(r, 2)) = "王改名")
        g.Select(row, 2)
        ' Button 3 deletes the selected row, and after saving the count is back to its starting
        ' value.
        CallPrivate(f, "FrmPersonInfo_Button_Click", 3)
        f.SaveData()
        Assert.Null(Find("王改名"))
        Assert.Equal(before, Stored().Rows.Count)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub ANameTakenByAnotherPersonIsRefused()
        Dim f As frmPersonInfo = OpenPersonInfo()
        Dim g As C1FlexGrid = Grid(f)
        ' Row 1 holds an existing person, so its name is taken.
        Dim taken As String = CStr(g(1, 2))
        Dim before As Integer = Stored().Rows.Count

        g.Rows.Add()
        Edit(f, g.Rows.Count - 1, 2, taken)
        Assert.Equal(New String() {"该人员名称已经存在！请更改名称！"}, Boxes.ToArray())
        ' The refused name is cleared from the cell, so saving adds no row.
        Assert.Equal("", CStr(g(g.Rows.Count - 1, 2)))
        f.SaveData()
        Assert.Equal(before, Stored().Rows.Count)
    End Sub

    <Fact>
    Public Sub LinkingToProjectsNeedsAnOpenProject()
        Dim f As frmPersonInfo = OpenPersonInfo()
        Grid(f).Select(1, 2)
        ' The save prompt (the grid refill on activation counts as a change) is answered No.
        BoxAnswer = DialogResult.No
        ' Button 1 is 项目关联; the refusal is read as the last box because the save prompt comes
        ' first.
        CallPrivate(f, "FrmPersonInfo_Button_Click", 1)
        Assert.Equal("项目尚未打开，无法关联。", Boxes.Last())
    End Sub
End Class

''' <summary>项目关联 (frmPerson_RelWithPrj) on a project made from the shipped template.</summary>
Public Class PersonLinkTests
    Inherits ProjectFixture

    <Fact>
    Public Sub LinkingAddsThePeopleAndKeepsThoseAlreadyListed()
        ' This is the first level-1 table, and its evaluation-info row is found by the table's
        ' TBUID.
        Dim tb As DataRow = G_DataSet.Tables("TableInf").Select("TBLevel = 1")(0)
        Dim ev As DataRow = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(tb("TBUID"))
        ev("EITableFiller") = "张三"
        ev("EIEvaluater") = "张三、李四"
        WhenShown(Of frmPerson_RelWithPrj)(Sub(f)
                                               ' List items read as a space, the trimmed TBUName,
                                               ' then the trimmed TBDescribe in brackets.
                                               Dim i As Integer = f.clbSelRelTB.Items.IndexOf(" " & Trim(CStr(tb("TBUName"))) & "(" & Trim(CStr(tb("TBDescribe"))) & ")")
                                               f.clbSelRelTB.SetItemChecked(i, True)
                                               ClickThenClose(f, f.btnOk)
                                           End Sub)
        ' New names are appended with 、 and names already listed are skipped. The filler becomes
        ' 张三 plus 赵六, and the evaluators become 张三、李四 plus 王五, since 李四 is already there.
        Assert.Equal(DialogResult.OK, New frmPerson_RelWithPrj("李四、王五", "赵六", 3).ShowDialog())
        Assert.Equal("张三、赵六", CStr(ev("EITableFiller")))
        Assert.Equal("张三、李四、王五", CStr(ev("EIEvaluater")))
        Assert.Empty(Boxes)
    End Sub
End Class
