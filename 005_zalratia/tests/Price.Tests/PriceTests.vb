Imports Xunit
Imports zalratia

''' <summary>
''' Drives frmMain the way a user does: toolbar buttons, the dialogs it opens (answered when they
''' show up), the grid header. Each test has its own database folder.
''' </summary>
Public Class PriceTests
    Inherits FormDriver
    Implements IDisposable

    ''' <summary>
    ''' A new Guid gives each test instance its own folder, so one test's database file is not
    ''' opened by another.
    ''' </summary>
    Private ReadOnly m_strDir As String = Path.Combine(Path.GetTempPath(), "PriceTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Every window that Start opens is kept here, so that Dispose can close the ones a test left
    ''' open.
    ''' </summary>
    Private m_forms As New List(Of frmMain)

    Public Sub New()
        Directory.CreateDirectory(m_strDir)
        ' Both global paths point into the test folder before any frmMain exists, so the window
        ' creates and opens its database there.
        basGlobalConst.strDeviceInfo = Path.Combine(m_strDir, "设备价格信息.mdb")
        basGlobalConst.strDeviceInfoDB = basGlobalConst.strDeviceInfo
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As frmMain In m_forms
            ' No is answered to a save question that closing may raise, so unsaved test data is
            ' not written and the window really closes.
            If Not f.IsDisposed Then Answer(DialogResult.No) : f.Close()
        Next
        ' The base class's timers are disposed before the folder is deleted.
        For Each tm As Timer In m_timers
            tm.Dispose()
        Next
        ' The recursive delete also removes a directory that a test created in the database file's
        ' place.
        Directory.Delete(m_strDir, True)
    End Sub

#Region "helpers"
    ''' <summary>
    ''' Shows the window and pumps messages once, so its loading has run and the grid is filled
    ''' before the test reads it.
    ''' </summary>
    Private Function Start() As frmMain
        Dim f As New frmMain
        m_forms.Add(f)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Sub Press(ByVal f As frmMain, ByVal strButton As String)
        ' Toolbar buttons are found by caption; First throws if no item has that text, which fails
        ' the test.
        Dim item As ToolStripItem = f.ToolBar.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = strButton)
        item.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Fills the add/edit dialog's text boxes that are given (Nothing = leave) and presses 确定.</summary>
    Private Sub FillRecord(ParamArray fields() As String)
        ' The answer is registered before the dialog exists, because the Press that opens the
        ' modal dialog does not return until the dialog is closed.
        WhenShown(Function(f) TypeOf f Is Frmnew,
                  Sub(f)
                      ' Frmnew adds its text boxes in field order, so fields(i) lands in field i;
                      ' for example, index 5 is the price box.
                      Dim boxes = f.Controls.OfType(Of TextBox)().ToList()
                      For i As Integer = 0 To fields.Length - 1
                          If fields(i) IsNot Nothing Then boxes(i).Text = fields(i)
                      Next
                      f.Controls.OfType(Of Button)().First(Function(b) b.Text = "确定").PerformClick()
                  End Sub)
    End Sub

    Private Sub AddRecord(ByVal f As frmMain, ByVal strName As String, ByVal strPrice As String, Optional ByVal strFactory As String = "")
        ' The values follow Frmnew's field order: strIndtryID, strCtgryID, strPrductNm,
        ' strSpecType, strPrmt, strPrice, strRemark, strFactory; the remaining boxes keep their
        ' empty text.
        FillRecord("01", "0101", strName, "X-1", "", strPrice, "", strFactory)
        Press(f, "添加")
    End Sub

    Private Sub Query(ByVal f As frmMain, ByVal strField As String, ByVal strText As String)
        WhenShown(Function(x) TypeOf x Is frmSearch,
                  Sub(x)
                      ' Only the first condition row is filled; the second text box stays empty,
                      ' so the dialog hands back a single condition.
                      x.Controls.OfType(Of ComboBox)().First().SelectedItem = strField
                      x.Controls.OfType(Of TextBox)().First().Text = strText
                      x.Controls.OfType(Of Button)().First(Function(b) b.Text = "查询").PerformClick()
                  End Sub)
        Press(f, "查询")
    End Sub

    Private Sub ReplaceAll(ByVal f As frmMain, ByVal strFind As String, ByVal strReplace As String)
        WhenShown(Function(x) TypeOf x Is frmFind,
                  Sub(x)
                      Dim dlg = CType(x, frmFind)
                      dlg.txtFind.Text = strFind
                      dlg.txtReplace.Text = strReplace
                      ' OK is queued for the message box that replace-all shows when it finishes
                      ' (全部替换完毕。 in a test below).
                      Answer(DialogResult.OK)
                      dlg.cmdReplaceAll.PerformClick()
                      dlg.cmdClose.PerformClick()
                  End Sub)
        Press(f, "替换")
    End Sub

    Private Shared Function Column(ByVal f As frmMain, ByVal iCol As Integer) As String()
        Dim g = f.C1FlexGrid1
        ' Row 0 is the header, so data rows run from 1 to Rows.Count - 1.
        Return Enumerable.Range(1, g.Rows.Count - 1).Select(Function(r) CStr(g(r, iCol))).ToArray()
    End Function
#End Region

    <Fact>
    Public Sub Start_CreatesTheDatabaseAndShowsItsEmptyTable()
        Dim f = Start()
        Assert.True(File.Exists(strDeviceInfo))
        ' 16 grid columns; the tests read column 3 as the product name, 6 as the price, 8 as the
        ' factory, 14 as strData and 15 as the key.
        Assert.Equal(16, f.C1FlexGrid1.Cols.Count)
        Assert.Equal(1, f.C1FlexGrid1.Rows.Count)
        Assert.Empty(m_messages)
    End Sub

    <Fact>
    Public Sub NewDB_LeavesTheNewDatabaseWithItsRecordsInItsFile()
        Dim ds As New DataSet
        AddBasicTables(ds)
        Dim row As DataRow = ds.Tables(0).NewRow()
        row(strPrductNm) = "水泵"
        ' The key column takes a Guid, and every row written by NewDB carries one here.
        row(strNo) = Guid.NewGuid()
        ds.Tables(0).Rows.Add(row)
        Dim strFile As String = Path.Combine(m_strDir, "新库.mdb")
        Assert.Equal(RET_SUCCESS, NewDB(strFile, ds, True))
        Dim dt As New DataTable
        ' A separate clsAccessDB reads the file back, so the check sees what NewDB wrote to disk
        ' and not the DataSet held in memory.
        Assert.Equal(RET_SUCCESS, New clsAccessDB With {.DBName = strFile}.GetData("SELECT * FROM [" & TABLE_NAME & "]", dt, True))
        Assert.Equal({"水泵"}, dt.Select().Select(Function(r) CStr(r(strPrductNm))))
    End Sub

    <Fact>
    Public Sub Add_SaveAndRestart_KeepsEveryFieldWithThePrice()
        Dim f = Start()
        AddRecord(f, "水泵", "1250.5", "上海泵厂")
        Assert.Equal({"水泵"}, Column(f, 3))
        Press(f, "保存")
        f.Close()
        Dim g = Start().C1FlexGrid1
        Assert.Equal(2, g.Rows.Count)
        Assert.Equal("水泵", g(1, 3))
        Assert.Equal(1250.5, CDbl(g(1, 6)))
        Assert.Equal("上海泵厂", g(1, 8))
        ' The key must parse as a Guid and must not be Guid.Empty, so adding a record gives it a
        ' real key.
        Assert.NotEqual(Guid.Empty, New Guid(CStr(g(1, 15))))
    End Sub

    <Fact>
    Public Sub Edit_ChangesTheCurrentRecordOnly()
        Dim f = Start()
        AddRecord(f, "水泵", "10")
        AddRecord(f, "阀门", "20")
        Press(f, "保存")
        f.Close()
        ' After a start, 编辑 without a click edits the first record.
        f = Start()
        ' The order of the two records after a restart is not assumed, so the test reads which one
        ' is in row 2 and expects it to keep its own price.
        Dim strOther As String = CStr(f.C1FlexGrid1(2, 3))
        FillRecord(Nothing, Nothing, "风机", Nothing, Nothing, "30")
        Press(f, "编辑")
        Press(f, "保存")
        f.Close()
        Dim g = Start().C1FlexGrid1
        Dim rows = Enumerable.Range(1, 2).Select(Function(r) CStr(g(r, 3)) & "=" & CDbl(g(r, 6))).OrderBy(Function(s) s)
        ' Both sides are sorted, so the comparison does not depend on the row order after
        ' reloading.
        Assert.Equal({"风机=30", strOther & "=" & If(strOther = "水泵", 10, 20)}.OrderBy(Function(s) s), rows)
    End Sub

    <Fact>
    Public Sub Save_OfARecordAnotherWindowDeleted_SaysItFailed()
        ' Two windows on one file: the first deletes the record, the second then edits it.
        Dim f = Start()
        AddRecord(f, "水泵", "10")
        Press(f, "保存")
        Dim g = Start()
        f.C1FlexGrid1.Select(1, 1)
        Press(f, "删除")
        Press(f, "保存")
        ' Window g still shows the record that f deleted from the file, so g's edit then has no
        ' row to update.
        FillRecord(Nothing, Nothing, "风机")
        Press(g, "编辑")
        ' OK answers the failure message that saving in g shows.
        Answer(DialogResult.OK)
        Press(g, "保存")
        Assert.Equal({"保存记录失败！"}, m_messages)
    End Sub

    <Fact>
    Public Sub Edit_WithABlankIntegerField_StoresZeroInTheGridAndTheRecord()
        ' A database whose 入库时间 is an integer column.
        Dim ds As New DataSet
        AddBasicTables(ds)
        ' The length limit is cleared and strData becomes an Integer column before the table is
        ' built from this DataSet.
        ds.Tables(0).Columns(strData).MaxLength = -1
        ds.Tables(0).Columns(strData).DataType = GetType(Integer)
        ' The table is created in the file before Start, so the window loads a table whose strData
        ' column holds integers.
        Assert.Equal(RET_SUCCESS, New clsAccessDB(strDeviceInfoDB).CreateTable(ds))
        Dim f = Start()
        FillRecord("01", "0101", "水泵", "X-1", "", "10", "", "", "", "", "", "", "", "2019")
        Press(f, "添加")
        ' Passing "" for the last box blanks strData; the test expects the integer column to get 0
        ' instead of an error.
        FillRecord(Nothing, Nothing, "风机", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "")
        Press(f, "编辑")
        Assert.Equal(0, f.C1FlexGrid1(1, 14))
        Press(f, "保存")
        f.Close()
        Dim g = Start().C1FlexGrid1
        Assert.Equal({"风机", "0"}, {CStr(g(1, 3)), CStr(g(1, 14))})
    End Sub

    <Fact>
    Public Sub Delete_RemovesTheSelectedRowsAndRenumbers()
        Dim f = Start()
        AddRecord(f, "甲", "1")
        AddRecord(f, "乙", "2")
        AddRecord(f, "丙", "3")
        Press(f, "保存")
        Dim strKept As String = CStr(f.C1FlexGrid1(3, 3))
        ' As a user selects: a click on row 2, then Shift+click on row 1.
        f.C1FlexGrid1.Select(2, 1, 1, 1)
        Press(f, "删除")
        Assert.Equal({strKept}, Column(f, 3))
        ' Row captions are running numbers and restart at 1 for the record that is left.
        Assert.Equal("1", f.C1FlexGrid1.Rows(1).Caption)
        Press(f, "保存")
        f.Close()
        Assert.Equal({strKept}, Column(Start(), 3))
    End Sub

    <Fact>
    Public Sub Query_ShowsOnlyMatchingRecords_AndReloadShowsAllAgain()
        Dim f = Start()
        AddRecord(f, "离心泵", "1", "上海")
        AddRecord(f, "闸阀", "2", "北京")
        AddRecord(f, "轴流泵", "3", "北京")
        Press(f, "保存")
        Query(f, strFactory, "北京")
        ' Two of the three records have 北京 as their factory, and they are compared sorted.
        Assert.Equal({"轴流泵", "闸阀"}, Column(f, 3).OrderBy(Function(s) s))
        Press(f, "重置")
        Assert.Equal(3, Column(f, 3).Length)
    End Sub

    <Fact>
    Public Sub Query_WithNoMatch_SaysSoAndShowsNoRows()
        Dim f = Start()
        AddRecord(f, "水泵", "1")
        Press(f, "保存")
        ' OK is queued first, for the no-results message that the query raises.
        Answer(DialogResult.OK)
        Query(f, strPrductNm, "锅炉")
        Assert.Equal({"搜索结果为0条记录！"}, m_messages)
        Assert.Equal(1, f.C1FlexGrid1.Rows.Count)
    End Sub

    <Fact>
    Public Sub Replace_All_ChangesEveryMatchingCell_AndSaveKeepsThem()
        Dim f = Start()
        AddRecord(f, "离心泵", "1")
        AddRecord(f, "闸阀", "2")
        AddRecord(f, "轴流泵", "3")
        ' Replacing starts from the current cell, row 1 in the product-name column.
        f.C1FlexGrid1.Row = 1
        f.C1FlexGrid1.Col = 3
        ReplaceAll(f, "泵", "机")
        Press(f, "保存")
        f.Close()
        Assert.Equal({"离心机", "轴流机", "闸阀"}.OrderBy(Function(s) s), Column(Start(), 3).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub Replace_All_WhenOnlyTheCurrentCellMatches_ReplacesItAndSaysDone()
        Dim f = Start()
        AddRecord(f, "离心泵", "1")
        AddRecord(f, "闸阀", "2")
        ' The row of 闸阀 is looked up because record order is not assumed; the +1 skips the header
        ' row.
        f.C1FlexGrid1.Row = Array.IndexOf(Column(f, 3), "闸阀") + 1
        f.C1FlexGrid1.Col = 3
        ReplaceAll(f, "闸阀", "球阀")
        Assert.Equal({"全部替换完毕。"}, m_messages)
        Assert.Equal({"球阀", "离心泵"}.OrderBy(Function(s) s), Column(f, 3).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub Reload_AfterAnsweringNo_DropsUnsavedRecords()
        Dim f = Start()
        AddRecord(f, "水泵", "1")
        Press(f, "保存")
        AddRecord(f, "阀门", "2")
        ' No answers the 数据已更改 question that reloading asks, so the unsaved 阀门 record is dropped.
        Answer(DialogResult.No)
        Press(f, "重置")
        Assert.Equal({"数据已更改，是否保存？！"}, m_messages)
        Assert.Equal({"水泵"}, Column(f, 3))
    End Sub

    <Fact>
    Public Sub Sort_ByColumnHeader_RenumbersTheRows()
        Dim f = Start()
        AddRecord(f, "b", "1")
        AddRecord(f, "c", "2")
        AddRecord(f, "a", "3")
        Dim g = f.C1FlexGrid1
        ' x is 10 pixels into column 3's header: the displayed widths of columns 0 to 2 added
        ' together, plus 10.
        Dim x As Integer = Enumerable.Range(0, 3).Sum(Function(c) g.Cols(c).WidthDisplay) + 10
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, 5, 0)
        ' OnMouseDown is protected, so it is invoked through reflection to click the header the
        ' way a user's mouse does.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(g, {e})
        Assert.Equal({"a", "b", "c"}, Column(f, 3))
        Assert.Equal({"1", "2", "3"}, Enumerable.Range(1, 3).Select(Function(r) g.Rows(r).Caption))
    End Sub

    <Fact>
    Public Sub Close_WithChanges_AsksAndSavesOnYes_StaysOnCancel()
        Dim f = Start()
        AddRecord(f, "水泵", "1")
        ' Cancel keeps the window open with its changes; the second close is answered Yes, which
        ' saves and then closes.
        Answer(DialogResult.Cancel)
        f.Close()
        Assert.False(f.IsDisposed)
        Answer(DialogResult.Yes)
        f.Close()
        Assert.Equal({"数据已更改，是否保存？！", "数据已更改，是否保存？！"}, m_messages)
        Assert.Equal({"水泵"}, Column(Start(), 3))
    End Sub

    <Fact>
    Public Sub Start_WhenTheTableCannotBeCreated_SaysSo()
        ' A folder in the database file's place: the file cannot be made, so neither can its table.
        Directory.CreateDirectory(strDeviceInfoDB)
        ' OK answers the error box that starting without a table shows.
        Answer(DialogResult.OK)
        Dim f = Start()
        Assert.Equal({"创建数据表错误"}, m_messages)
        Assert.Equal(1, f.C1FlexGrid1.Rows.Count)
    End Sub

End Class
