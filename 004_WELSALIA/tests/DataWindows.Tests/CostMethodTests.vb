Imports C1.Win.C1FlexGrid

''' <summary>Cost method: the table list (frmData) and the table editor FrmDataChild.</summary>
Public Class CostMethodTests
    Inherits ProjectFixture

    Private Function OpenCostList() As frmData
        Main.mnuEvaluateCOS.PerformClick()
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmData)().Single()
    End Function

    Private Function OpenTable(ByVal strName As String) As FrmDataChild
        Dim lst As frmData = OpenCostList()
        Dim grid As C1FlexGrid = lst.UserCtrlDatacbf.c1FlexData
        For i As Integer = 0 To grid.Rows.Count - 1
            grid(i, G_RegInfo.intChkDagouflg) = (CStr(grid(i, 2)) = strName)
        Next
        PressButton(lst, 3)  ' 打开所选表
        Return Main.MdiChildren.OfType(Of FrmDataChild)().Single()
    End Function

    <Fact>
    Public Sub SelectedTablesOpenInTheEditorAndTheListCloses()
        Dim frm As FrmDataChild = OpenTable("表3")

        Assert.Empty(Main.MdiChildren.OfType(Of frmData)())
        Assert.Equal("表3", frm.Name)
        Assert.Equal(G_DataSet.Tables("表3").Rows.Count + 1, frm.cfgTableData.Rows.Count)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub NoSelectionKeepsTheListOpenWithAMessage()
        Dim lst As frmData = OpenCostList()
        PressButton(lst, 2)  ' 取消选择
        PressButton(lst, 3)
        Application.DoEvents()

        Assert.Contains(lst, Main.MdiChildren)
        Assert.Empty(Main.MdiChildren.OfType(Of FrmDataChild)())
        Assert.Equal({"您没有选择任何表！"}, Boxes.ToArray())
    End Sub

    ''' <summary>Grid column of a field of the table window (row 0 holds the field names).</summary>
    Private Shared Function ColumnOf(ByVal frm As FrmDataChild, ByVal strField As String) As Integer
        Dim g As C1FlexGrid = frm.cfgTableData
        Return Enumerable.Range(1, g.Cols.Count - 1).First(Function(c) CStr(g(0, c)) = strField)
    End Function

    ''' <summary>Grid row and column of a cell of the cost table: row by its 科目名称, column by field name.</summary>
    Private Shared Function At(ByVal frm As FrmDataChild, ByVal strItem As String, ByVal strField As String) As Integer()
        Dim g As C1FlexGrid = frm.cfgTableData
        Dim col As Integer = ColumnOf(frm, strField)
        Dim row As Integer = Enumerable.Range(1, g.Rows.Count - 1).First(Function(r) CStr(g(r, 3)) = strItem)
        Return {row, col}
    End Function

    Private Function FileValue(ByVal strTable As String, ByVal strItem As String, ByVal strField As String) As Object
        Return ReadTable(strTable).Select("科目名称='" & strItem & "'")(0)(strField)
    End Function

    <Fact>
    Public Sub TypedValueReachesTheTableAndIsSavedFromBehindTheCheck()
        Dim frm As FrmDataChild = OpenTable("表2")
        Dim rc() As Integer = At(frm, "固定资产", "账面价值")
        Type(frm.cfgTableData, rc(0), rc(1), "1000")

        Assert.True(frm.IsDataChanged)
        Assert.Equal(1000.0, CDbl(frm.DataTable.Rows(rc(0) - 1)("账面价值")))
        frm.SaveData(False)
        Assert.Equal({MSG_DEMO_VERSION}, Boxes.ToArray())
        Assert.Equal(DBNull.Value, FileValue("表2", "固定资产", "账面价值"))
        ' SaveData's first step once the licence check passes: the window's table into the file.
        Assert.Equal(0, SavePrj(G_ProjectFileName, frm.DataTable))
        Assert.Equal(1000.0, CDbl(FileValue("表2", "固定资产", "账面价值")))
    End Sub

    ''' <summary>
    ''' 全部保存, then an edit and the window's 保存: the window's rows count as saved after the whole save,
    ''' so the edit reaches the file (the added row was sent as new again and refused).
    ''' </summary>
    <Fact>
    Public Sub EditAfterSaveAllReachesTheFile()
        Dim frm As FrmDataChild = OpenTable("表3")
        Dim g As C1FlexGrid = frm.cfgTableData
        PressButton(frm, 4)  ' 添加行
        Type(g, 1, ColumnOf(frm, "开户银行"), "CCBY")
        Type(g, 1, ColumnOf(frm, "评估价值"), "6")
        Main.mnuSaveAll.PerformClick()
        Assert.Equal({MSG_DEMO_VERSION}, Boxes.ToArray())
        ' What 全部保存 does once the licence check passes: the window's SaveData(True), then SaveAllChildData's
        ' saves around the recalculation.
        G_DataSet.Tables.Remove("表3") : G_DataSet.Tables.Add(frm.DataTable)
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
        CaculateAllTable(CACULATE_MENTHOD_HB, "")
        Assert.Equal(0, SavePrj(G_ProjectFileName, G_DataSet, Nothing))
        G_DataSet.AcceptChanges()
        Assert.False(frm.IsDataChanged)

        Type(g, 1, ColumnOf(frm, "评估价值"), "7")
        ' SaveData's first step once the licence check passes: the window's table into the file.
        Assert.Equal(0, SavePrj(G_ProjectFileName, frm.DataTable))
        Assert.Equal(7.0, CDbl(ReadTable("表3").Rows(0)("评估价值")))
    End Sub

    <Fact>
    Public Sub TextInANumberColumnIsNotTaken()
        Dim frm As FrmDataChild = OpenTable("表2")
        Dim rc() As Integer = At(frm, "固定资产", "账面价值")
        Type(frm.cfgTableData, rc(0), rc(1), "abc")

        Assert.False(frm.IsDataChanged)
        Assert.Equal("", CString(frm.cfgTableData(rc(0), rc(1)), ""))
    End Sub

    ''' <summary>
    ''' 表2 sums 货币资金 from the 表3 rows and 固定资产 from the 表6 rows into 资产总计; 增值额 and 增值率%
    ''' follow; 表1 takes 资产总计 from 表2 (CaculateAllTable, as 全部保存 runs it).
    ''' </summary>
    <Fact>
    Public Sub SummaryTablesFollowTheirDetailTables()
        For Each v As Object() In {New Object() {"表3", 300, 350}, New Object() {"表3", 200, 200}, New Object() {"表6", 600, 800}, New Object() {"表6", 400, 400}}
            Dim t As DataTable = G_DataSet.Tables(CStr(v(0)))
            Dim r As DataRow = t.NewRow()
            r("COSRowID") = Guid.NewGuid()
            r("COSRowNo") = t.Rows.Count + 1
            r("账面价值") = v(1) : r("调整后账面值") = v(1) : r("评估价值") = v(2)
            t.Rows.Add(r)
        Next

        CaculateAllTable(CACULATE_MENTHOD_HB)

        Dim cell = Function(t As String, rowNo As Integer, field As String) CDbl(G_DataSet.Tables(t).Select("COSRowNo=" & rowNo)(0)(field))
        Assert.Equal({500.0, 550.0}, {cell("表2", 1, "调整后账面值"), cell("表2", 1, "评估价值")})     ' 货币资金
        Assert.Equal({1000.0, 1200.0}, {cell("表2", 2, "调整后账面值"), cell("表2", 2, "评估价值")})   ' 固定资产
        Assert.Equal({1500.0, 1750.0, 250.0}, {cell("表2", 3, "调整后账面值"), cell("表2", 3, "评估价值"), cell("表2", 3, "增值额")})  ' 资产总计
        Assert.Equal(16.67, cell("表2", 3, "增值率%"), 2)
        Assert.Equal({1750.0, 1750.0}, {cell("表1", 1, "评估价值"), cell("表1", 3, "评估价值")})      ' 资产总计, 净资产
    End Sub

    <Fact>
    Public Sub FreeRowTableTakesNewRowsAndLosesDeletedOnes()
        Dim frm As FrmDataChild = OpenTable("表3")
        Dim g As C1FlexGrid = frm.cfgTableData
        Assert.Equal({"开户银行", "账面价值", "调整后账面值", "评估价值"}, Enumerable.Range(1, g.Cols.Count - 1).Where(Function(c) g.Cols(c).Visible).Select(Function(c) CStr(g(0, c))).ToArray())

        PressButton(frm, 4)  ' 添加行
        PressButton(frm, 4)
        Type(g, 1, ColumnOf(frm, "开户银行"), "工商银行")
        Type(g, 2, ColumnOf(frm, "开户银行"), "建设银行")
        Type(g, 2, ColumnOf(frm, "账面价值"), "200")
        g.Select(1, 1)
        PressButton(frm, 5)  ' 删除行

        Assert.Equal(2, g.Rows.Count)
        Assert.Equal({"建设银行"}, frm.DataTable.Select().Select(Function(r) CStr(r("开户银行"))).ToArray())
        Assert.Equal({200.0, 2.0}, {CDbl(frm.DataTable.Select()(0)("账面价值")), CDbl(frm.DataTable.Select()(0)("COSRowNo"))})
    End Sub

    <Fact>
    Public Sub ReplacedTextReachesTheTableAndTheSavedFile()
        Dim frm As FrmDataChild = OpenTable("表3")
        Dim g As C1FlexGrid = frm.cfgTableData
        Dim col As Integer = ColumnOf(frm, "开户银行")
        PressButton(frm, 4)  ' 添加行
        Type(g, 1, col, "CCB")
        PressButton(frm, 3)  ' 替换
        Dim dlg As frmFind = Application.OpenForms.OfType(Of frmFind)().Single(Function(f) f.Visible)
        dlg.txtFind.Text = "CCB"
        dlg.txtReplace.Text = "CMB"
        dlg.cmdReplaceAll.PerformClick()
        dlg.Dispose()

        Assert.Equal("CMB", CStr(frm.DataTable.Rows(0)("开户银行")))
        ' SaveData's first step once the licence check passes: the window's table into the file.
        Assert.Equal(0, SavePrj(G_ProjectFileName, frm.DataTable))
        Assert.Equal("CMB", CStr(ReadTable("表3").Rows(0)("开户银行")))
    End Sub

    <Fact>
    Public Sub FindOpenedOnAnEmptyCellFindsTheTypedText()
        Dim frm As FrmDataChild = OpenTable("表3")
        Dim g As C1FlexGrid = frm.cfgTableData
        PressButton(frm, 4)  ' 添加行
        Type(g, 1, ColumnOf(frm, "开户银行"), "工商银行")
        g.Select(1, ColumnOf(frm, "账面价值"))
        PressButton(frm, 2)  ' 查找
        Dim dlg As frmFind = Application.OpenForms.OfType(Of frmFind)().Single(Function(f) f.Visible)
        dlg.chkOnlyCol.Checked = False
        dlg.txtFind.Text = "工商"
        dlg.cmdFindNext.PerformClick()

        Assert.Equal({1, ColumnOf(frm, "开户银行")}, {g.Row, g.Col})
        ' The found cell shows highlighted while the dialog has the focus (frmFind sets HighLight Always).
        Dim hl As Integer = g.Styles("Highlight").BackColor.ToArgb()
        Dim bmp As New Drawing.Bitmap(g.Width, g.Height)
        g.DrawToBitmap(bmp, New Drawing.Rectangle(Drawing.Point.Empty, g.Size))
        Assert.True(Enumerable.Range(0, bmp.Width * bmp.Height).Any(Function(i) bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width).ToArgb() = hl))
        Assert.Empty(Boxes)
        dlg.Dispose()
    End Sub

    <Fact>
    Public Sub FindOnATableWithoutRowsLeavesTheProgramRunning()
        Dim frm As FrmDataChild = OpenTable("表3")
        PressButton(frm, 2)  ' 查找

        Assert.Empty(Boxes)
    End Sub
End Class
