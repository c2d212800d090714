Imports C1.Win.C1FlexGrid

''' <summary>Income method: the table list frmData(13) and the table editor FrmReceiptData.</summary>
Public Class IncomeTableTests
    Inherits ProjectFixture

    Private Function OpenIncomeTable() As FrmReceiptData
        ' The list is opened with all tables selected, so several editors may open. The income
        ' table is picked by HeadName.
        Main.mnuProceed.PerformClick()
        Application.DoEvents()
        Dim lst As frmData = Main.MdiChildren.OfType(Of frmData)().Single()
        PressButton(lst, 1)  ' 全选
        PressButton(lst, 3)  ' 打开所选表
        Return Main.MdiChildren.OfType(Of FrmReceiptData)().Single(Function(f) f.HeadName = "收益预测表")
    End Function

    Private Shared Function Cell(ByVal frm As FrmReceiptData, ByVal row As Integer, ByVal strCol As String) As Object
        ' Column 1 of the grid holds the row key, which Find uses to reach the DataTable row.
        Return frm.DataTable.Rows.Find(frm.cfgTableData(row, 1))(strCol)
    End Function

    <Fact>
    Public Sub IncomeTableOpensWithEveryForecastYear()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Dim g As C1FlexGrid = frm.cfgTableData

        Assert.Empty(Main.MdiChildren.OfType(Of frmData)())
        ' Grid columns 2 to 7 hold 项目 and five years, and rows 1 to 3 hold the three items.
        Assert.Equal({"项目", "第1年", "第2年", "第3年", "第4年", "第5年"}, Enumerable.Range(2, 6).Select(Function(c) CStr(g(0, c))).ToArray())
        Assert.Equal({"营业收入", "营业成本", "营业利润"}, Enumerable.Range(1, 3).Select(Function(r) CStr(g(r, 2))).ToArray())
    End Sub

    <Fact>
    Public Sub TypedValueReachesTheTableAndUndoRedoTakeItBackAndForth()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Dim g As C1FlexGrid = frm.cfgTableData

        ' Grid column 3 is 第1年 of the table.
        Type(g, 1, 3, "1200")
        Assert.True(frm.IsDataChanged)
        Assert.Equal(1200.0, CDbl(Cell(frm, 1, "第1年")))

        Run(frm.C1cmdUndo)
        ' Undo returns the cell to DBNull, not to 0 or an empty string.
        Assert.Equal(DBNull.Value, Cell(frm, 1, "第1年"))
        Run(frm.C1cmdRedo)
        Assert.Equal(1200.0, CDbl(Cell(frm, 1, "第1年")))
    End Sub
    Private Function Items(ByVal frm As FrmReceiptData) As String()
        Dim g As C1FlexGrid = frm.cfgTableData
        Return Enumerable.Range(1, g.Rows.Count - 1).Where(Function(r) g(r, 1) IsNot Nothing).Select(Function(r) CStr(g(r, 2))).ToArray()
    End Function

    <Fact>
    Public Sub FilterShowsTheMatchingRowsAndShowAllBringsTheRestBack()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Type(frm.cfgTableData, 1, 3, "100")
        Type(frm.cfgTableData, 2, 3, "300")
        WhenShown(Of frmFilter)(Sub(dlg)
                                    dlg.cmbCol.Text = "第1年"
                                    ' The filter keeps rows with 第1年 > 200. Of 100 and 300, only
                                    ' 营业成本 matches; 营业利润 is empty.
                                    dlg.cmbCondition.SelectedIndex = 2  ' 大于
                                    dlg.txtFiliter.Text = "200"
                                    dlg.AddFilter.PerformClick()
                                    dlg.btnOK.PerformClick()
                                End Sub)
        PressButton(frm, 4)  ' 筛选

        ' Only the rows the filter kept are listed.
        Assert.Equal({"营业成本"}, Items(frm))
        PressButton(frm, 9)  ' 全部数据
        Assert.Equal({"营业收入", "营业成本", "营业利润"}, Items(frm))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub SortOrdersTheRowsByTheChosenColumn()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        ' 第2年 holds 5, 9 and 7, so descending order gives 营业成本 (9), 营业利润 (7), 营业收入 (5).
        Type(frm.cfgTableData, 1, 4, "5")
        Type(frm.cfgTableData, 2, 4, "9")
        Type(frm.cfgTableData, 3, 4, "7")
        WhenShown(Of frmSort)(Sub(dlg)
                                  dlg.cmbSort1.Text = "第2年"
                                  dlg.cmbCondition1.SelectedIndex = 1  ' 降序
                                  dlg.btnOK.PerformClick()
                              End Sub)
        PressButton(frm, 10)  ' 排序

        Assert.Equal({"营业成本", "营业利润", "营业收入"}, Items(frm))
    End Sub

    <Fact>
    Public Sub AddedDataRowTakesInputAndDeletedRowLeavesTheTable()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        g.Select(2, 3)
        ' The new row is inserted at the selected row 2, which pushes 营业成本 down to row 3.
        Run(frm.C1AddData)
        Type(g, 2, 2, "其他收入")

        Assert.Equal({"营业收入", "其他收入", "营业成本", "营业利润"}, Items(frm))
        Assert.Equal("其他收入", Cell(frm, 2, "项目"))

        ' The key of row 3 (营业成本) is kept before the delete. Afterwards Find returns Nothing, and
        ' exactly one DataTable row is in the Deleted state.
        Dim id As Object = g(3, 1)
        g.Select(3, 3)
        Run(frm.C1cmdDelRow)
        Assert.Equal({"营业收入", "其他收入", "营业利润"}, Items(frm))
        Assert.Null(frm.DataTable.Rows.Find(id))
        Assert.Single(frm.DataTable.Select("", "", DataViewRowState.Deleted))
    End Sub

    <Fact>
    Public Sub SubtotalRowSumsItsRowsAndFollowsTheirEdits()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Type(g, 1, 3, "100")
        Type(g, 2, 3, "300")
        ' Rows 1 and 2 of 第1年 are selected. The subtotal row is inserted as row 3 with 小计 in
        ' column 0, holding 100 + 300 = 400. Changing 100 to 150 makes it 450.
        g.Select(1, 3, 2, 3)
        Run(frm.C1AddSubtotal)

        Assert.Equal("小计", CStr(g(3, 0)))
        Assert.Equal(400.0, CDbl(g(3, 3)))
        Assert.Equal(1, CInt(Cell(frm, 1, "ReSubTotal")))
        Type(g, 1, 3, "150")
        Assert.Equal(450.0, CDbl(g(3, 3)))
    End Sub

    <Fact>
    Public Sub CopiedCellsPasteIntoAnotherRowAndCutEmptiesTheCell()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Type(g, 1, 3, "10")
        Type(g, 1, 4, "20")
        ' Copies 项目, 第1年 and 第2年 of row 1 and pastes them from row 2's 项目 cell, so row 2 takes the
        ' name 营业收入 as well.
        g.Select(1, 2, 1, 4)
        Run(frm.C1cmdCopy)
        g.Select(2, 2)
        Run(frm.C1cmdPaste)

        Assert.Equal({"营业收入", "10", "20"}, {CStr(Cell(frm, 2, "项目")), CStr(Cell(frm, 2, "第1年")), CStr(Cell(frm, 2, "第2年"))})
        g.Select(1, 4)
        ' Cutting 第2年 of row 1 sets it to DBNull and puts "20" on the clipboard.
        Run(frm.C1cmdCut)
        Assert.Equal(DBNull.Value, Cell(frm, 1, "第2年"))
        Assert.Equal("20", Clipboard.GetText().Trim())
    End Sub

    <Fact>
    Public Sub ReplaceAllChangesEveryMatchAndUndoesInOneStep()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Type(g, 1, 3, "100")
        g.Select(1, 2)
        Run(frm.C1cmdReplace)
        Dim dlg As frmFind = Application.OpenForms.OfType(Of frmFind)().Single()
        dlg.txtFind.Text = "营业"
        dlg.txtReplace.Text = "主营"
        ' Replace All turns every "营业" into "主营" in all three item names, and one undo brings all
        ' three back.
        dlg.cmdReplaceAll.PerformClick()
        Application.DoEvents()

        Assert.Equal({"主营收入", "主营成本", "主营利润"}, Items(frm))
        Assert.Equal("主营收入", Cell(frm, 1, "项目"))
        Run(frm.C1cmdUndo)
        Assert.Equal({"营业收入", "营业成本", "营业利润"}, Items(frm))
        dlg.Close()
    End Sub

    <Fact>
    Public Sub ToolbarCommandHidesAndShowsTheWindowsToolbar()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        ' Find with True also searches nested controls for the panel.
        Dim bar As Control = frm.Controls.Find("PanelTool", True)(0)
        Dim before As Boolean = bar.Visible

        ' Each run flips the panel's visibility, and Main.IsMdiToolVisible follows it; a second
        ' run restores the start state.
        Run(frm.cmdShowToolHead)
        Assert.Equal(Not before, bar.Visible)
        Assert.Equal(Not before, Main.IsMdiToolVisible)
        Run(frm.cmdShowToolHead)
        Assert.Equal(before, bar.Visible)
    End Sub

    <Fact>
    Public Sub PreparerValuerAndFillDateGoToTheTablesEvaluationRecord()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        WhenShown(Of frmChild_SelPerson)(Sub(dlg)
                                             ' Each person dialog takes its first listed person.
                                             ' The filler comes from double-clicking
                                             ' txtFillPerson, the evaluator from txtEvaPerson.
                                             dlg.clbPersonList.SetItemChecked(0, True)
                                             dlg.btnOk.PerformClick()
                                         End Sub)
        CallPrivate(frm.txtFillPerson, "OnDoubleClick", EventArgs.Empty)
        WhenShown(Of frmChild_SelPerson)(Sub(dlg)
                                             dlg.clbPersonList.SetItemChecked(0, True)
                                             dlg.btnOk.PerformClick()
                                         End Sub)
        CallPrivate(frm.txtEvaPerson, "OnDoubleClick", EventArgs.Empty)
        frm.dtpFillDate.Value = New Date(2026, 3, 31)

        ' frm.Tag is the key of the table's INF_EvaluateInf row.
        Dim ei As DataRow = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(frm.Tag)
        Assert.Equal("填表人员一", frm.txtFillPerson.Text)
        Assert.Equal({"填表人员一", "评估人员一", "2026-03-31"}, {CStr(ei("EITableFiller")), CStr(ei("EIEvaluater")), CDate(ei("EITableFillDate")).ToString("yyyy-MM-dd")})
        ' What SaveData does with them once the licence check passes.
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet.Tables("INF_EvaluateInf")))
        Assert.Equal("填表人员一", CStr(ReadTable("INF_EvaluateInf").Select("TBUID='" & frm.Tag.ToString() & "'").Single()("EITableFiller")))
    End Sub

    <Fact>
    Public Sub SaveWaitsForTheLicenceAndTheTableIsSavedFromBehindTheCheck()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Type(frm.cfgTableData, 1, 3, "1200")

        ' The demo message refuses the save. The window still counts as changed, and the file
        ' still holds DBNull.
        frm.SaveData()
        Assert.Equal({MSG_DEMO_VERSION}, Boxes.ToArray())
        Assert.True(frm.IsDataChanged)
        Assert.Equal(DBNull.Value, ReadTable("收益预测表").Select("项目='营业收入'")(0)("第1年"))
        ' What SaveData does once the licence check passes.
        Assert.Equal(0, SavePrj(G_ProjectFileName, frm.DataTable))
        Assert.Equal(1200.0, CDbl(ReadTable("收益预测表").Select("项目='营业收入'")(0)("第1年")))
    End Sub

    <Fact>
    Public Sub RefusedSaveKeepsTheUndoHistory()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Type(frm.cfgTableData, 1, 3, "1200")

        frm.SaveData()
        Assert.Equal({MSG_DEMO_VERSION}, Boxes.ToArray())
        ' A refused save keeps the undo history, so undo still empties the typed cell.
        Run(frm.C1cmdUndo)
        Assert.Equal(DBNull.Value, Cell(frm, 1, "第1年"))
    End Sub

    <Fact>
    Public Sub DeleteClearsASelectionMadeUpwardAndLeftward()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Dim g As C1FlexGrid = frm.cfgTableData
        Type(g, 1, 3, "100")
        Type(g, 1, 4, "200")
        Type(g, 2, 3, "300")
        Type(g, 2, 4, "400")
        ' The selection is anchored at row 2, column 4 and runs up and left to row 1, column 3.
        ' Delete must empty all four cells in both the grid and the table.
        g.Select(2, 4, 1, 3)
        CallPrivate(g, "OnKeyDown", New KeyEventArgs(Keys.Delete))

        Assert.Equal({Nothing, Nothing, Nothing, Nothing}, {g(1, 3), g(1, 4), g(2, 3), g(2, 4)})
        Assert.Equal({DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value}, {Cell(frm, 1, "第1年"), Cell(frm, 1, "第2年"), Cell(frm, 2, "第1年"), Cell(frm, 2, "第2年")})
    End Sub

    ''' <summary>
    ''' basCalculate.ReGatherCalculate given 收益录入表's one-year formula of 利润 and then a formula of
    ''' every year, 营业利润 = [营业收入!4]-[营业成本!4] of 收益预测表.
    ''' </summary>
    <Fact>
    Public Sub FormulaOfEveryYearAfterAOneYearFormulaFillsEveryYear()
        Dim rsuid As Object = G_DataSet.Tables("Receipts_Inf").Select("RSName='收益预测表'")(0)("RSUID")
        Dim rows As DataRow() = G_DataSet.Tables("Receipts_RowInf").Select("RSUID='" & rsuid.ToString & "'", "RWNo")
        Dim rt As DataRow = G_DataSet.Tables("Receipts_RelationInf").NewRow()
        rt("RTUID") = Guid.NewGuid()
        rt("RSUID") = rsuid
        ' The new formula fills 营业利润 (row 3) in column 4 as row 1 minus row 2, naming the rows by
        ' RWUID. RTFormulaArea 0 separates it from the existing formula with area 1.
        rt("RWUID") = rows(2)("RWUID")
        rt("RTCol") = 4
        rt("RTFormula") = "[" & rows(0)("RWUID").ToString & "!4]-[" & rows(1)("RWUID").ToString & "!4]"
        rt("RTFormulaUse") = 1
        rt("RTFormulaArea") = 0
        G_DataSet.Tables("Receipts_RelationInf").Rows.Add(rt)
        ' The index is rebuilt after the new formula row is added, so the recalculation can see
        ' it.
        CreateReFormularIndexTable(G_DataSet)
        Dim t As DataTable = G_DataSet.Tables("收益预测表")
        For i As Integer = 1 To 5
            ' Each year i gets 100·i for 营业收入 and 30·i for 营业成本.
            t.Rows.Find(rows(0)("RWUID"))("第" & i & "年") = 100.0 * i
            t.Rows.Find(rows(1)("RWUID"))("第" & i & "年") = 30.0 * i
        Next
        Dim formulas As New Collection
        ' The existing area-1 formula is listed first and the new one second.
        formulas.Add(G_DataSet.Tables("Receipts_RelationInf").Select("RTFormulaUse=1 AND RTFormulaArea=1")(0)("RTUID"))
        formulas.Add(rt("RTUID"))

        ReGatherCalculate(formulas, G_DataSet, 2)
        ' Each year must hold 100·i − 30·i = 70·i, that is 70, 140, 210, 280 and 350.
        Assert.Equal({70.0, 140.0, 210.0, 280.0, 350.0}, Enumerable.Range(1, 5).Select(Function(i) CDouble(t.Rows.Find(rows(2)("RWUID"))("第" & i & "年"))).ToArray())
    End Sub

    ''' <summary>为空 keeps the rows whose cell holds no value, on a year column of numbers too.</summary>
    <Fact>
    Public Sub EmptyFilterShowsTheRowsWithoutAValue()
        Dim frm As FrmReceiptData = OpenIncomeTable()
        Type(frm.cfgTableData, 1, 3, "100")
        Type(frm.cfgTableData, 2, 3, "300")
        WhenShown(Of frmFilter)(Sub(dlg)
                                    dlg.cmbCol.Text = "第1年"
                                    ' Index 8 is 为空. 营业收入 and 营业成本 both have a 第1年 value, so only
                                    ' 营业利润 remains.
                                    dlg.cmbCondition.SelectedIndex = 8  ' 为空
                                    dlg.AddFilter.PerformClick()
                                    dlg.btnOK.PerformClick()
                                End Sub)
        PressButton(frm, 4)  ' 筛选

        Assert.Equal({"营业利润"}, Items(frm))
        Assert.Empty(Boxes)
    End Sub
End Class
