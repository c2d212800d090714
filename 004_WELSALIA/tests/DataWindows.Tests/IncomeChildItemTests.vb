Imports C1.Win.C1FlexGrid

''' <summary>
''' Income method, the type-2 table 收益录入表 of SysCommon.dat: 收入 takes child items (a new project
''' gives it five, basNewPrj.AddReceiptData), 利润 is the formula [收入!4]-[成本!4] of the year column
''' (Receipts_RelationInf, read through ExpressionParser by FrmReceiptData.Autocaculate).
''' </summary>
Public Class IncomeChildItemTests
    Inherits ProjectFixture

    ''' <summary>Opens the table as the table list does (frmMain.CreateChildForm style 14).</summary>
    Private Function OpenInputTable() As FrmReceiptData
        ' Style 14 with the table's RSUID is how the table list opens this table. DoEvents lets
        ' the window finish loading before the single FrmReceiptData is taken from the MDI
        ' children.
        Main.CreateChildForm(14, TableId())
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of FrmReceiptData)().Single()
    End Function

    Private Shared Function TableId() As Guid
        ' Reads the RSUID of 收益录入表 from Receipts_Inf; this throws if no row has that name.
        Return CType(G_DataSet.Tables("Receipts_Inf").Select("RSName='收益录入表'")(0)("RSUID"), Guid)
    End Function

    ''' <summary>The project's row of an item, as a saved project holds it.</summary>
    Private Shared Function Stored(ByVal strItem As String) As DataRow
        ' Values set on these rows before the window opens act as data already held by the
        ' project.
        Return G_DataSet.Tables("收益录入表").Select("项目='" & strItem & "'")(0)
    End Function

    Private Shared Function RowOf(ByVal g As C1FlexGrid, ByVal strItem As String) As Integer
        ' Column 2 holds the item name and row 0 the headers, so the search starts at row 1. First
        ' throws if the item is not shown.
        Return Enumerable.Range(1, g.Rows.Count - 1).First(Function(r) CStr(g(r, 2)) = strItem)
    End Function

    Private Shared Function Items(ByVal g As C1FlexGrid) As String()
        ' Column 1 holds the row key, so only rows that carry a key are listed, in grid order.
        Return Enumerable.Range(1, g.Rows.Count - 1).Where(Function(r) g(r, 1) IsNot Nothing).Select(Function(r) CStr(g(r, 2))).ToArray()
    End Function

    <Fact>
    Public Sub AddedChildItemJoinsItsParentsSumAndDeletingItTakesItOut()
        ' The first child starts at 20, which gives the parent a known sum before anything is
        ' added.
        Stored("新增子项目1")("第1年") = 20.0
        Dim frm As FrmReceiptData = OpenInputTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Dim parent As Integer = RowOf(g, "收入")
        Dim before As String() = Items(g)
        g.Select(parent, 2)
        ' The child is added under the selected 收入 row. A new project already gives 收入 five
        ' children, so the new child is 新增子项目6, six rows below its parent.
        Run(frm.C1cmdAddChildRow)

        Dim child As Integer = RowOf(g, "新增子项目6")
        Assert.Equal(parent + 6, child)
        ' The new child's UpLevelRow holds the parent's key from column 1. Because the child is
        ' still empty, the parent's 第1年 stays 20.
        Assert.Equal(g(parent, 1), frm.DataTable.Rows.Find(g(child, 1))("UpLevelRow"))
        Assert.Equal(20.0, CDbl(frm.DataTable.Rows.Find(g(parent, 1))("第1年")))

        Dim id As Object = g(child, 1)
        ' The 100 is written to the DataTable directly, not through the grid. After the delete,
        ' the parent still shows 20, so the removed row's value does not count.
        frm.DataTable.Rows.Find(id)("第1年") = 100.0
        g.Select(child, 2)
        Run(frm.C1cmdDelChildRow)
        Assert.Equal(before, Items(g))
        Assert.Null(frm.DataTable.Rows.Find(id))
        Assert.Equal(20.0, CDbl(frm.DataTable.Rows.Find(g(parent, 1))("第1年")))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub TypedChildValueSumsIntoItsParentAndTypedItemLeavesTheHeaderAlone()
        Dim frm As FrmReceiptData = OpenInputTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Dim header As String = CStr(g(0, 4))
        ' Grid column 4 is 第1年. 收入 becomes the sum of its children (25), and 利润 becomes 25 − 5 =
        ' 20. The header text of column 4 must not change.
        Type(g, RowOf(g, "新增子项目1"), 4, "25")
        Type(g, RowOf(g, "成本"), 4, "5")

        Assert.Equal(header, CStr(g(0, 4)))
        Assert.Equal(25.0, CDbl(g(RowOf(g, "收入"), 4)))
        Assert.Equal(20.0, CDbl(g(RowOf(g, "利润"), 4)))
    End Sub

    ''' <summary>利润 in a grid column: as the grid shows it and as the table (saved by 保存) holds it.</summary>
    Private Shared Function Profit(ByVal frm As FrmReceiptData, ByVal col As Integer) As Double()
        Dim g As C1FlexGrid = frm.cfgTableData
        Dim row As Integer = RowOf(g, "利润")
        ' Reads 利润 twice, both through CDouble with 0 for empty: once from the grid cell, and once
        ' from its DataTable row under the column named in row 0.
        Return {CDouble(g(row, col), 0), CDouble(frm.DataTable.Rows.Find(g(row, 1))(CStr(g(0, col))), 0)}
    End Function

    <Fact>
    Public Sub CutAndPastedValuesReachTheFormulaRow()
        Dim frm As FrmReceiptData = OpenInputTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        ' Selects the cell and calls the private KeyDown handler with Ctrl plus the key, as a key
        ' press on the grid would.
        Dim press = Sub(strItem As String, col As Integer, key As Keys)
                        g.Select(RowOf(g, strItem), col)
                        CallPrivate(frm, "cfgTableData_KeyDown", g, New KeyEventArgs(Keys.Control Or key))
                    End Sub
        Type(g, RowOf(g, "新增子项目1"), 5, "50")
        Type(g, RowOf(g, "成本"), 5, "10")
        ' 50 is cut from 第2年 and pasted into 第4年; 成本 is copied there too.
        press("新增子项目1", 5, Keys.X)
        press("新增子项目1", 7, Keys.V)
        press("成本", 5, Keys.C)
        press("成本", 7, Keys.V)

        ' After the cut, 第2年 has 收入 0 and 成本 10, so 利润 is −10. 第4年 gets 50 and 10, so 利润 is 40.
        ' Grid and table must agree in both columns.
        Assert.Equal({-10.0, -10.0}, Profit(frm, 5))
        Assert.Equal({40.0, 40.0}, Profit(frm, 7))
    End Sub

    <Fact>
    Public Sub DeletedChildItemAndItsUndoLeaveTheFormulaRow()
        Dim frm As FrmReceiptData = OpenInputTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Type(g, RowOf(g, "新增子项目1"), 4, "50")
        Type(g, RowOf(g, "新增子项目2"), 4, "30")
        g.Select(RowOf(g, "新增子项目1"), 2)
        Run(frm.C1cmdDelChildRow)

        ' With 新增子项目1 (50) deleted, 收入 is 30 and 成本 is empty, so 利润 is 30.
        Assert.Equal({30.0, 30.0}, Profit(frm, 4))
        Run(frm.C1cmdUndo)

        ' 收入 is 50 + 30 again, in the grid and in the table.
        Assert.Equal({80.0, 80.0}, Profit(frm, 4))
    End Sub

    <Fact>
    Public Sub UndoAndRedoOfPasteAndCutRecalculateTheFormulaRow()
        Dim frm As FrmReceiptData = OpenInputTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Dim cost As Integer = RowOf(g, "成本")
        Dim press = Sub(col As Integer, key As Keys)
                        g.Select(cost, col)
                        CallPrivate(frm, "cfgTableData_KeyDown", g, New KeyEventArgs(Keys.Control Or key))
                    End Sub
        Type(g, RowOf(g, "新增子项目1"), 4, "50")
        Type(g, cost, 5, "10")
        press(5, Keys.C)
        ' Pasting 成本's 10 into column 4 makes 利润 50 − 10 = 40. Undo brings it back to 50, and redo
        ' to 40 again.
        press(4, Keys.V)
        Run(frm.C1cmdUndo)
        Assert.Equal({50.0, 50.0}, Profit(frm, 4))
        Run(frm.C1cmdRedo)
        Assert.Equal({40.0, 40.0}, Profit(frm, 4))

        ' Cutting 成本 in column 4 empties it, so 利润 goes back to 50. The assertions check that undo
        ' restores 40 and redo restores 50.
        press(4, Keys.X)
        Run(frm.C1cmdUndo)
        Assert.Equal({40.0, 40.0}, Profit(frm, 4))
        Run(frm.C1cmdRedo)
        Assert.Equal({50.0, 50.0}, Profit(frm, 4))
    End Sub

    <Fact>
    Public Sub WidthWindowShowsTheChildItems()
        ' 列宽调整 of the table's print preview (frmRptChild) opens it so.
        Main.CreateChildWidthForm(14, TableId(), 0, 0, 0, False, False, True)
        Dim g As C1FlexGrid = Main.MdiChildren.OfType(Of frmReceiptWidth)().Single().cfgTableData

        ' In the width window, the first child row sits directly under 收入.
        Assert.Equal(RowOf(g, "收入") + 1, RowOf(g, "新增子项目1"))
    End Sub

    <Fact>
    Public Sub WidthWindowsRefusedSaveKeepsTheUndoHistory()
        Main.CreateChildWidthForm(14, TableId(), 0, 0, 0, False, False, True)
        Dim frm As frmReceiptWidth = Main.MdiChildren.OfType(Of frmReceiptWidth)().Single()
        Dim g As C1FlexGrid = frm.cfgTableData
        Type(g, RowOf(g, "成本"), 4, "30")

        ' The save is refused with the demo message, yet the undo history stays: undo still
        ' empties the typed 成本 cell.
        frm.SaveData()
        Assert.Equal({MSG_DEMO_VERSION}, Boxes.ToArray())
        Run(frm.C1cmdUndo)
        Assert.Null(g(RowOf(g, "成本"), 4))
    End Sub

    ''' <summary>What CellChanged runs after a year cell of 成本 is edited.</summary>
    Private Shared Sub Recalculate(ByVal frm As FrmReceiptData)
        ' Autocaculate is given 成本's row key from column 1, column 4 and the grid.
        frm.Autocaculate(CType(frm.cfgTableData(RowOf(frm.cfgTableData, "成本"), 1), Guid), 4, frm.cfgTableData)
    End Sub

    <Fact>
    Public Sub FormulaRowTakesTheFormulasResultInTheEditedYear()
        Stored("收入")("第1年") = 100.0
        Stored("成本")("第1年") = 30.0
        Dim frm As FrmReceiptData = OpenInputTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Recalculate(frm)

        ' Only the edited year gets a result: 100 − 30 = 70 in column 4, while column 5 stays
        ' empty. The 利润 row cannot be edited by hand.
        Assert.Equal(70.0, CDbl(g(RowOf(g, "利润"), 4)))
        Assert.Null(g(RowOf(g, "利润"), 5))
        Assert.False(g.Rows(RowOf(g, "利润")).AllowEditing)
    End Sub

    <Fact>
    Public Sub BadFormulaEmptiesTheResultWithoutAMessage()
        ' A trailing "-" is appended to the formula of column 4, so it no longer parses. The
        ' stored 利润 of 5 is then expected to be emptied, with no message box.
        Dim rt As DataRow = G_DataSet.Tables("Receipts_RelationInf").Select("RTFormulaUse=1 AND RTCol=4")(0)
        rt("RTFormula") = CStr(rt("RTFormula")) & "-"
        Stored("成本")("第1年") = 30.0
        Stored("利润")("第1年") = 5.0
        Dim frm As FrmReceiptData = OpenInputTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Recalculate(frm)

        Assert.Null(g(RowOf(g, "利润"), 4))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub YearCellsRefuseLettersButTakeDigitsAndALeadingMinus()
        Dim frm As FrmReceiptData = OpenInputTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Dim row As Integer = RowOf(g, "成本")
        g.Select(row, 4)
        ' Editing must start first so that KeyPressEdit applies. Handled = True means the typed
        ' character is rejected.
        Assert.True(g.StartEditing(row, 4))
        Dim handled = Function(c As Char)
                          Dim e As New KeyPressEditEventArgs(row, 4, c)
                          CallPrivate(frm, "cfgTableData_KeyPressEdit", g, e)
                          Return e.Handled
                      End Function

        Assert.True(handled("a"c))
        Assert.False(handled("7"c))
        Assert.False(handled("-"c))
        g.FinishEditing(True)
    End Sub
End Class
