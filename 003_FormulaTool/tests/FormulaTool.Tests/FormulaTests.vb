Imports System.Reflection
Imports Xunit
Imports Formula_Tool

''' <summary>
''' Drives frmFormula as a user does: names typed into the outline grid, the context-menu commands'
''' handlers, the dialogs it opens (answered when they show up). Each test works in its own folder,
''' where the program keeps Formula.mdb.
''' </summary>
Public Class FormulaTests
    Inherits FormDriver
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder; the program keeps Formula.mdb in the current directory, which
    ''' the constructor points here.
    ''' </summary>
    Private ReadOnly m_strDir As String = Path.Combine(Path.GetTempPath(), "FormulaTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Restored in Dispose before the folder is deleted.
    ''' </summary>
    Private ReadOnly m_strOldDir As String = Directory.GetCurrentDirectory()
    ''' <summary>
    ''' Keeps every form started, so that Dispose can close those still open.
    ''' </summary>
    Private ReadOnly m_forms As New List(Of frmFormula)

    Public Sub New()
        Directory.CreateDirectory(m_strDir)
        Directory.SetCurrentDirectory(m_strDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As frmFormula In m_forms
            ' No is registered before Close, so a save prompt on a changed form is declined; if no
            ' prompt appears, the timer is disposed with the others below.
            If Not f.IsDisposed Then Answer(DialogResult.No) : f.Close()
        Next
        ' This includes timers whose form never showed, which would otherwise go on ticking.
        For Each tm As Timer In m_timers
            tm.Dispose()
        Next
        ' The old current directory comes back first; then the folder goes, along with everything
        ' the program wrote into it.
        Directory.SetCurrentDirectory(m_strOldDir)
        Directory.Delete(m_strDir, True)
    End Sub

#Region "helpers"
    Private Function Start() As frmFormula
        Dim f As New frmFormula
        m_forms.Add(f)
        f.Show()
        ' Lets Load run and the grid fill before the test reads it.
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Runs a menu command's handler on the given outline row, as its context menu does.</summary>
    Private Shared Sub Command(ByVal f As frmFormula, ByVal strHandler As String, ByVal iRow As Integer)
        ' Sets the row and focus the context menu would see, then calls the non-public handler
        ' through reflection with the form as sender and no event args.
        f.c1fgFormulaView.Row = iRow
        f.ActiveControl = f.c1fgFormulaView
        GetType(frmFormula).GetMethod(strHandler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f, Nothing})
        ' Processes what the handler left queued, so the grid is up to date for the next step.
        Application.DoEvents()
    End Sub

    ''' <summary>Types a name into column 2 of a row.</summary>
    Private Shared Sub TypeName(ByVal f As frmFormula, ByVal iRow As Integer, ByVal strName As String)
        ' The cell is selected before the write, so the name lands where a user would type it.
        f.c1fgFormulaView.Select(iRow, 2)
        f.c1fgFormulaView(iRow, 2) = strName
        Application.DoEvents()
    End Sub

    ''' <summary>The outline as text: groups as they are, formulas indented, in grid order.</summary>
    Private Shared Function Outline(ByVal f As frmFormula) As String()
        ' Header row 0 is skipped and rows with an empty column 0 are left out; a value of 2 in
        ' column 6 marks a formula, shown with one leading space, so x under A reads " x".
        Dim g = f.c1fgFormulaView
        Return Enumerable.Range(1, g.Rows.Count - 1).Where(Function(r) g(r, 0) IsNot Nothing).
            Select(Function(r) If(CInt(g(r, 6)) = 2, " ", "") & CStr(g(r, 2))).ToArray()
    End Function

    Private Shared Function Data(ByVal f As frmFormula) As DataSet
        ' Returns the form's private dataset, read through reflection.
        Return CType(GetType(frmFormula).GetField("m_dsFormula", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), DataSet)
    End Function

    ''' <summary>Order values of the current rows of a table, in the outline's order of names.</summary>
    Private Shared Function Orders(ByVal f As frmFormula, ByVal strTable As String, ByVal strNameCol As String) As String()
        ' A DataView with its default filter shows current rows only, so deleted rows drop out;
        ' the results are sorted as "name=order" text, so x=2 comes before y=1.
        Dim v As New DataView(Data(f).Tables(strTable))
        Return v.Cast(Of DataRowView)().Select(Function(r) CStr(r(strNameCol)) & "=" & CStr(r("Order"))).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>Groups A, B, C with formula x under A and y under C, made as a user makes them.</summary>
    Private Function StartWithOutline() As frmFormula
        Dim f = Start()
        ' Each name goes into the first empty row, one past the outline's length, and starts as a
        ' group.
        For Each strName In {"A", "x", "B", "C", "y"}
            TypeName(f, Outline(f).Length + 1, strName)
        Next
        ' Rows 2 and 5, holding x and y, are then marked as formulas under A and C.
        Command(f, "cmdFormula_Click", 2)
        Command(f, "cmdFormula_Click", 5)
        Assert.Equal({"A", " x", "B", "C", " y"}, Outline(f))
        Return f
    End Function

    Private Sub Define(ByVal f As frmFormula, ByVal iRow As Integer, ByVal strFormula As String, Optional ByVal bCancel As Boolean = False)
        ' Registered before the double-click because the dialog is modal; the timer fills in the
        ' formula and presses OK or Cancel.
        WhenShown(Function(x) TypeOf x Is frmDefineDialog,
                  Sub(x)
                      Dim dlg = CType(x, frmDefineDialog)
                      dlg.txtFormula.Text = strFormula
                      If bCancel Then dlg.btnCancel.PerformClick() Else dlg.btnOk.PerformClick()
                  End Sub)
        f.c1fgFormulaView.Row = iRow
        ' Raises DoubleClick on the grid for the current row, which opens the define dialog.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.c1fgFormulaView, {EventArgs.Empty})
        Application.DoEvents()
    End Sub
#End Region

    <Fact>
    Public Sub Open_CreatesFormulaMdbWithItsTwoTables()
        Start()
        Dim db As New clsAccessDB With {.DBName = Path.Combine(m_strDir, "Formula.mdb")}
        Assert.Equal(0, db.GetData("SELECT * FROM [FML_GroupingTable(GT)]", New DataTable, True))
        Assert.Equal(0, db.GetData("SELECT * FROM [FML_FormulaTable(FT)]", New DataTable, True))
    End Sub

    <Fact>
    Public Sub GroupNames_AreUnique_IgnoringCase()
        Dim f = Start()
        TypeName(f, 1, "Tax")
        ' Registered before the typing that raises the message box.
        Answer(DialogResult.OK)
        TypeName(f, 2, "TAX")
        Assert.Equal({"该分组名称已存在！"}, m_messages)
        Assert.Equal({"Tax"}, Outline(f))
    End Sub

    <Fact>
    Public Sub Define_View_Compute()
        Dim f = StartWithOutline()
        ' Column 3 shows the formula with a leading =, and a click lists each variable once, a and
        ' b; with a=2 and b=5 the result is 2*5+2 = 12.
        Define(f, 2, "[a]*[b]+[a]")
        Assert.Equal("=[a]*[b]+[a]", f.c1fgFormulaView(2, 3))
        f.c1fgFormulaView.Row = 2
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.c1fgFormulaView, {EventArgs.Empty})
        Assert.Equal({"a", "b"}, {f.c1fgCompute(1, 1), f.c1fgCompute(2, 1)})
        f.c1fgCompute(1, 2) = "2"
        f.c1fgCompute(2, 2) = "5"
        f.btnCompute.PerformClick()
        Assert.Equal(12.0, CDbl(f.txtResult.Text))
    End Sub

    <Fact>
    Public Sub Define_Cancel_KeepsTheFormula_WithoutAsking()
        Dim f = StartWithOutline()
        Define(f, 2, "[a]+1")
        ' Cancel raises no box, so this answer stays unused and m_messages stays empty.
        Answer(DialogResult.Yes)
        Define(f, 2, "[b]", True)
        Assert.Empty(m_messages)
        Assert.Equal("=[a]+1", f.c1fgFormulaView(2, 3))
    End Sub

    <Fact>
    Public Sub CheckFormula_RefusesMalformedText_AndLogsWhatFails()
        Assert.True(DataOperate.CheckFormula("[a]*([b]-1)"))
        ' Rejects two operators in a row, operands with no operator between them, and an unclosed
        ' bracket.
        Assert.False(DataOperate.CheckFormula("[a]+-[b]"))
        Assert.False(DataOperate.CheckFormula("[a] [b]"))
        Assert.False(DataOperate.CheckFormula("[a]*(2"))
        ' The log lives in the temp folder's Test directory under today's date; removing it first
        ' means the check sees only this call's entry.
        Dim strLog As String = Path.Combine(Path.GetTempPath(), "Test", Date.Today.ToString("yyyy-MM-dd") & "_Error.log")
        If File.Exists(strLog) Then File.Delete(strLog)
        Assert.False(DataOperate.CheckFormula(""))
        Assert.Contains("CheckFormula", File.ReadAllText(strLog))
    End Sub

    <Fact>
    Public Sub Initialize_SetsHeaderHeightAndWidthOnlyWhenGiven()
        Dim g As New C1.Win.C1FlexGrid.C1FlexGrid
        ' Column 0 keeps Cols.DefaultSize when no width is given; a seventh argument of 50 sets
        ' its width, and a sixth argument of 40 sets the height of row 0.
        DataOperate.Initialize(g, 10, 3, 1, 1, 30)
        Assert.Equal(g.Cols.DefaultSize, g.Cols(0).Width)
        DataOperate.Initialize(g, 10, 3, 0, 1, 0, 50)
        Assert.Equal(50, g.Cols(0).Width)
        DataOperate.Initialize(g, 10, 3, 1, 0, 40)
        Assert.Equal(40, g.Rows(0).Height)
    End Sub

    <Fact>
    Public Sub Insert_PutsTheNewEntryAboveAndRenumbers()
        Dim f = StartWithOutline()
        ' Row 2 is x, so a formula goes in above it within A; after that shift, row 4 is B, so a
        ' group 分组2 goes in above B. Orders renumber to 新建公式1=1 and x=2 within A, and to A=1,
        ' 分组2=2, B=3, C=4 for the groups.
        Command(f, "cmdInsert_Click", 2)
        Command(f, "cmdInsert_Click", 4)
        Assert.Equal({"A", " 新建公式1", " x", "分组2", "B", "C", " y"}, Outline(f))
        Assert.Equal({"x=2", "y=1", "新建公式1=1"}, Orders(f, "FML_FormulaTable(FT)", "FTFormulaName"))
        Assert.Equal({"A=1", "B=3", "C=4", "分组2=2"}, Orders(f, "FML_GroupingTable(GT)", "GTGroupName"))
    End Sub

    <Fact>
    Public Sub Delete_FormulaClosesTheGap_GroupHandsItsFormulasToThePreviousOne()
        Dim f = StartWithOutline()
        Command(f, "cmdInsert_Click", 2)
        Answer(DialogResult.OK)
        ' Removing the new formula brings x back to order 1; the OK answers the box the delete
        ' shows.
        Command(f, "cmdDelete_Click", 2)
        Assert.Equal({"x=1", "y=1"}, Orders(f, "FML_FormulaTable(FT)", "FTFormulaName"))
        Answer(DialogResult.OK)
        ' Row 4 is C again, and deleting it moves y under B, which had no formulas, so y keeps 1
        ' and the groups renumber to A=1, B=2.
        Command(f, "cmdDelete_Click", 4)
        Assert.Equal({"A", " x", "B", " y"}, Outline(f))
        Assert.Equal({"A=1", "B=2"}, Orders(f, "FML_GroupingTable(GT)", "GTGroupName"))
        Assert.Equal({"x=1", "y=1"}, Orders(f, "FML_FormulaTable(FT)", "FTFormulaName"))
        Answer(DialogResult.OK)
        ' Row 1 is the first group, so this delete is refused.
        Command(f, "cmdDelete_Click", 1)
        Assert.Equal("第一个分组不允许删除！", m_messages.Last())
    End Sub

    <Fact>
    Public Sub GroupMark_MakesAGroupAfterItsOwn_WithTheFormulasBelow()
        Dim f = StartWithOutline()
        Command(f, "cmdInsert_Click", 2)
        ' Marking the new formula in row 2 as a group puts it right after A with x below it, which
        ' pushes B and C to 3 and 4.
        Command(f, "cmdGroup_Click", 2)
        Assert.Equal({"A", "新建公式1", " x", "B", "C", " y"}, Outline(f))
        Assert.Equal({"A=1", "B=3", "C=4", "新建公式1=2"}, Orders(f, "FML_GroupingTable(GT)", "GTGroupName"))
    End Sub

    <Fact>
    Public Sub FormulaMark_MakesAGroupTheLastFormulaOfThePreviousGroup()
        Dim f = StartWithOutline()
        ' Marking group C in row 4 as a formula puts it under B, which had no formulas, as C=1,
        ' with y following at 2.
        Command(f, "cmdFormula_Click", 4)
        Assert.Equal({"A", " x", "B", " C", " y"}, Outline(f))
        Assert.Equal({"C=1", "x=1", "y=2"}, Orders(f, "FML_FormulaTable(FT)", "FTFormulaName"))
        Assert.Equal({"A=1", "B=2"}, Orders(f, "FML_GroupingTable(GT)", "GTGroupName"))
        Answer(DialogResult.OK)
        Command(f, "cmdFormula_Click", 1)
        Assert.Equal({"这是第一个分组，不可修改为公式！"}, m_messages)
    End Sub

    <Fact>
    Public Sub CopyPaste_GoesOnlyIntoAnEmptyRow_CutRemoves()
        Dim f = StartWithOutline()
        ' Row 4 is renamed 丙; pasting onto the filled row 1 is refused, and pasting onto the empty
        ' row 6 adds the copy as 丙1.
        TypeName(f, 4, "丙")
        Command(f, "cmdCopy_Click", 4)
        Answer(DialogResult.OK)
        Command(f, "cmdPaste_Click", 1)
        Assert.Equal({"不支持此功能，请在空行进行粘贴！"}, m_messages)
        Command(f, "cmdPaste_Click", 6)
        Assert.Equal({"A", " x", "B", "丙", " y", "丙1"}, Outline(f))
        ' Cut on x takes it out of the outline.
        Command(f, "cmdCut_Click", 2)
        Assert.Equal({"A", "B", "丙", " y", "丙1"}, Outline(f))
    End Sub

    <Fact>
    Public Sub Save_ThenRestart_ShowsTheSameOutline_ClearAllThenSaveEmptiesIt()
        Dim f = StartWithOutline()
        ' Yes answers the save confirmation, and the restart reads the outline back from
        ' Formula.mdb.
        Answer(DialogResult.Yes)
        Command(f, "cmdSave_Click", 1)
        f.Close()
        f = Start()
        Assert.Equal({"A", " x", "B", "C", " y"}, Outline(f))
        TypeName(f, 1, "A2")
        ' Clear empties the outline; the Yes at close saves that, so the restart shows nothing.
        Command(f, "cmdClear_Click", 1)
        Assert.Empty(Outline(f))
        Answer(DialogResult.Yes)
        f.Close()
        Assert.Empty(Outline(Start()))
    End Sub

    <Fact>
    Public Sub DeleteGroup_OfALibraryFromItsFile_LeavesNoFormulaOfItInTheFile()
        Dim f = StartWithOutline()
        Answer(DialogResult.Yes)
        Command(f, "cmdSave_Click", 1)
        f.Close()
        f = Start()
        Answer(DialogResult.OK)
        ' After a reload from the file, group C in row 4 is deleted and y passes to B; the join
        ' below reads each formula with its group from the saved file.
        Command(f, "cmdDelete_Click", 4)
        Answer(DialogResult.Yes)
        Command(f, "cmdSave_Click", 1)
        Dim dt As New DataTable
        Dim db As New clsAccessDB With {.DBName = Path.Combine(m_strDir, "Formula.mdb")}
        db.GetData("SELECT g.GTGroupName, t.FTFormulaName FROM [FML_FormulaTable(FT)] t LEFT JOIN [FML_GroupingTable(GT)] g ON t.GTUID = g.GTUID", dt, True)
        Assert.Equal({"A x", "B y"}, dt.Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString() & " " & CStr(r(1))).OrderBy(Function(s) s).ToArray())
    End Sub

    <Fact>
    Public Sub Close_WithChanges_Cancel_KeepsTheFormOpen()
        Dim f = Start()
        TypeName(f, 1, "A")
        ' Cancel on the save prompt keeps the form open, so it is not disposed.
        Answer(DialogResult.Cancel)
        f.Close()
        Assert.False(f.IsDisposed)
        Assert.Equal({"公式已修改，是否保存？"}, m_messages)
    End Sub

    <Fact>
    Public Sub ExportThenImport_GivesBackTheSameOutline_AndReplacesWhatWasThere()
        Dim f = StartWithOutline()
        Define(f, 2, "[a]+1")
        Dim strFile As String = Path.Combine(m_strDir, "f.xls")
        ' DialogForm is the type name of the file dialog's form; the timer fills in the path.
        WhenShown(Function(x) x.GetType().Name = "DialogForm", Sub(x) ChooseFile(x, strFile))
        Command(f, "cmdExport_Click", 1)
        Assert.True(File.Exists(strFile))
        ' Exporting does not count as a save, so the form still holds changes.
        Assert.True(Data(f).HasChanges)
        Dim g = Start()
        ' The second form saves Old and then renames it to Old2 without saving; the import
        ' replaces both, formula text included.
        TypeName(g, 1, "Old")
        Answer(DialogResult.Yes)
        Command(g, "cmdSave_Click", 1)
        TypeName(g, 1, "Old2")
        WhenShown(Function(x) x.GetType().Name = "DialogForm", Sub(x) ChooseFile(x, strFile))
        ' Yes answers the question the import asks before it replaces the outline.
        Answer(DialogResult.Yes)
        Command(g, "cmdImport_Click", 1)
        Assert.Equal({"A", " x", "B", "C", " y"}, Outline(g))
        Assert.Equal("=[a]+1", g.c1fgFormulaView(2, 3))
        ' Closing with Yes saves the import, so a restart shows it.
        Answer(DialogResult.Yes)
        g.Close()
        Assert.Equal({"A", " x", "B", "C", " y"}, Outline(Start()))
    End Sub

    ''' <summary>Types the file name into a file dialog and presses its open button.</summary>
    Private Shared Sub ChooseFile(ByVal dlg As Form, ByVal strFile As String)
        Dim all As New List(Of Control)
        Dim walk As Action(Of Control) = Sub(c)
                                             all.Add(c)
                                             For Each k As Control In c.Controls : walk(k) : Next
                                         End Sub
        ' The recursion collects every nested control, however deep.
        walk(dlg)
        ' The first editable combo box is the file name field, and the button reads Open or Save
        ' depending on the dialog.
        all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
        all.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
    End Sub

End Class
