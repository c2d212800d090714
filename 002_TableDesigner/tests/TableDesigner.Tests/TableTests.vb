''' <summary>Template and table jobs of the main window.</summary>
Public Class TableTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh Designer is made for each test and disposed in Dispose.
    ''' </summary>
    Private ReadOnly d As New Designer

    <Fact>
    Public Sub NewTemplateShowsItsTwoSummaryTables()
        d.NewTemplate("T1")

        Assert.Equal("表结构管理工具-T1", d.Main.Text)
        Assert.Equal({"表1", "表2"}, d.TableNames())
        Assert.True(d.Main.cmdFileSave.Enabled)
    End Sub

    <Fact>
    Public Sub InsertedTableGoesUnderTheLastTopTable()
        d.NewTemplate("T1")
        ' Grid rows 1 and 2 hold 表1 and 表2, so inserting at row 3 puts the table after them; it
        ' becomes a level-1 child of 表2.
        d.InsertTable(3, "A")

        Assert.Equal({"表1", "表2", "A"}, d.TableNames())
        Assert.Equal(1, CInt(d.Table("A")("TBLevel")))
        Assert.Equal(d.Table("表2")("TBUID"), d.Table("A")("TBUIDUpLevel"))
    End Sub

    <Fact>
    Public Sub DemoteAndPromoteCarryTheSubtree()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
        d.InsertTable(4, "B")
        d.InsertTable(5, "C")
        ' C is demoted first and B after it; demoting B carries C along, so C ends two levels
        ' below A.
        d.SelectTable(5)
        d.Run("cmdDowngrd_Click")
        d.SelectTable(4)
        d.MenuClick("表格", "降级")

        Assert.Equal(d.Table("A")("TBUID"), d.Table("B")("TBUIDUpLevel"))
        Assert.Equal(d.Table("B")("TBUID"), d.Table("C")("TBUIDUpLevel"))
        Assert.Equal({1, 2, 3}, {"A", "B", "C"}.Select(Function(n) CInt(d.Table(n)("TBLevel"))))
        ' Grid node levels run one below TBLevel: A, B and C at TBLevel 1, 2 and 3 sit at node
        ' levels 0, 1 and 2.
        Assert.Equal({0, 1, 2}, {3, 4, 5}.Select(Function(r) d.Main.c1fgTblView.Rows(r).Node.Level))

        d.SelectTable(4)
        ' Promoting B moves it back under 表2 with C still its child, so C's TBLevel drops from 3
        ' to 2; B takes position 1, right after A.
        d.Run("cmdUpgrd_Click")

        Assert.Equal(d.Table("表2")("TBUID"), d.Table("B")("TBUIDUpLevel"))
        Assert.Equal(d.Table("B")("TBUID"), d.Table("C")("TBUIDUpLevel"))
        Assert.Equal({1, 1, 2}, {"A", "B", "C"}.Select(Function(n) CInt(d.Table(n)("TBLevel"))))
        Assert.Equal(1, CInt(d.Table("B")("TBLevelPosition")))
    End Sub

    <Fact>
    Public Sub CancelledInsertLeavesTheSiblingPositions()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
        d.InsertTable(4, "B")
        d.SelectTable(3)
        ' The answer is registered before the command runs; Cancel closes the dialog, nothing is
        ' inserted, and A and B keep positions 0 and 1.
        d.Answer(Of frmTBInfo)(Sub(f) f.btnCancel.PerformClick())
        d.Run("cmdNewTbl_Click")

        Assert.Equal({"表1", "表2", "A", "B"}, d.TableNames())
        Assert.Equal({0, 1}, {"A", "B"}.Select(Function(n) CInt(d.Table(n)("TBLevelPosition"))))
    End Sub

    <Fact>
    Public Sub DeleteTableTakesItsSubtree()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
        d.InsertTable(4, "B")
        d.InsertTable(5, "C")
        d.SelectTable(5)
        d.Run("cmdDowngrd_Click")
        d.SelectTable(4)
        ' Deleting B removes C too, both from the grid and from the TableInf rows in m_dataSet.
        d.Run("cmdDelTbl_Click")

        Assert.Equal({"表1", "表2", "A"}, d.TableNames())
        Assert.Empty(m_dataSet.Tables("TableInf").Select("TBUName IN ('B','C')"))
    End Sub

    <Fact>
    Public Sub EnteringARowOfAnUnknownTableClearsTheStatusName()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
        d.SelectTable(3)
        ' Column 1 holds the table's id, and a random GUID makes the row match no table.
        d.Main.c1fgTblView(3, 1) = Guid.NewGuid().ToString()
        d.Run("c1fgTblView_EnterCell", d.Main.c1fgTblView, EventArgs.Empty)

        Assert.Equal("", d.Main.StatusBarPanelTBName.Text)
    End Sub

    <Fact>
    Public Sub InGridEditsRenameAndRetypeATable()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
        d.SelectTable(3)
        d.Main.c1fgTblView(3, 2) = "B"
        d.Main.c1fgTblView(3, 3) = "明细表（有限行）"
        d.Main.c1fgTblView(3, 4) = "说明"
        ' One AfterEdit raised for the name cell is enough for the row to take the name, type and
        ' description; the type text 明细表（有限行） gives TBType 1.
        d.Run("c1fgTblView_AfterEdit", d.Main.c1fgTblView, New C1.Win.C1FlexGrid.RowColEventArgs(3, 2))

        Assert.Equal({"表1", "表2", "B"}, d.TableNames())
        Assert.Equal(1, CInt(d.Table("B")("TBType")))
        Assert.Equal("说明", d.Table("B")("TBDescribe"))
    End Sub

    <Fact>
    Public Sub TablePropertiesRenameTheTable()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
        d.SelectTable(3)
        Dim stayedOpen As Boolean
        ' The first OK with an empty name shows a message and leaves the dialog open; the second
        ' OK, with B, closes it.
        d.Answer(Of frmTBInfo)(Sub(f)
                                   f.txtTB_name.Text = ""
                                   f.btnOK.PerformClick()
                                   stayedOpen = f.DialogResult = DialogResult.None
                                   f.txtTB_name.Text = "B"
                                   f.btnOK.PerformClick()
                               End Sub)
        d.Run("cmdTBInfo_Click")

        Assert.True(stayedOpen)
        Assert.Equal({"表名称不能为空！"}, d.Boxes)
        Assert.Equal({"表1", "表2", "B"}, d.TableNames())
    End Sub

    <Fact>
    Public Sub CollapseHidesTheSubtableAndExpandShowsIt()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
        d.InsertTable(4, "B")
        d.SelectTable(4)
        d.Run("cmdDowngrd_Click")
        d.SelectTable(3)
        ' Row 3 is A, whose node holds B after the demotion.
        d.Run("cmdHideSub_Click")
        Assert.False(d.Main.c1fgTblView.Rows(3).Node.Expanded)
        d.Run("cmdShowSub_Click")
        Assert.True(d.Main.c1fgTblView.Rows(3).Node.Expanded)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.Dispose()
    End Sub
End Class
