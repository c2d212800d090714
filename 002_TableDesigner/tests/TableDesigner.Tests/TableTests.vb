''' <summary>Template and table jobs of the main window.</summary>
Public Class TableTests
    Implements IDisposable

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
        d.SelectTable(5)
        d.Run("cmdDowngrd_Click")
        d.SelectTable(4)
        d.Run("cmdDowngrd_Click")

        Assert.Equal(d.Table("A")("TBUID"), d.Table("B")("TBUIDUpLevel"))
        Assert.Equal(d.Table("B")("TBUID"), d.Table("C")("TBUIDUpLevel"))
        Assert.Equal({1, 2, 3}, {"A", "B", "C"}.Select(Function(n) CInt(d.Table(n)("TBLevel"))))
        Assert.Equal({0, 1, 2}, {3, 4, 5}.Select(Function(r) d.Main.c1fgTblView.Rows(r).Node.Level))

        d.SelectTable(4)
        d.Run("cmdUpgrd_Click")

        Assert.Equal(d.Table("表2")("TBUID"), d.Table("B")("TBUIDUpLevel"))
        Assert.Equal(d.Table("B")("TBUID"), d.Table("C")("TBUIDUpLevel"))
        Assert.Equal({1, 1, 2}, {"A", "B", "C"}.Select(Function(n) CInt(d.Table(n)("TBLevel"))))
        Assert.Equal(1, CInt(d.Table("B")("TBLevelPosition")))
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
        d.Run("cmdDelTbl_Click")

        Assert.Equal({"表1", "表2", "A"}, d.TableNames())
        Assert.Empty(m_dataSet.Tables("TableInf").Select("TBUName IN ('B','C')"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.Dispose()
    End Sub
End Class
