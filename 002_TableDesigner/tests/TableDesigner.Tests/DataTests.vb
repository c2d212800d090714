''' <summary>Data tab: values and formulas in the cells, rows, and the checks behind them.</summary>
Public Class DataTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own Designer, so each one has its own window, temporary template folder
    ''' and registry restore, and Dispose below tears all of it down.
    ''' </summary>
    Private ReadOnly d As New Designer

    ''' <summary>
    ''' Every test here starts on the data tab (tab index 1) of table row 1 of a fresh template
    ''' "T1", so data-grid handlers act on that table.
    ''' </summary>
    Public Sub New()
        d.NewTemplate("T1")
        d.SelectTable(1)
        d.Main.TabControl1.SelectedIndex = 1
    End Sub

    ''' <summary>Types text into a data cell, as an in-place edit ends.</summary>
    Private Sub Enter(ByVal row As Integer, ByVal col As Integer, ByVal text As String)
        d.Main.c1fgDataView.Select(row, col)
        d.Main.c1fgDataView(row, col) = text
        d.Run("c1fgDataView_AfterEdit", d.Main.c1fgDataView, New C1.Win.C1FlexGrid.RowColEventArgs(row, col))
    End Sub

    ''' <summary>
    ''' EnterCell is the handler that writes a cell's error text into the status bar panel, so
    ''' moving there and running it reads that cell's verdict. An empty string means the cell
    ''' passed.
    ''' </summary>
    Private Function StatusAt(ByVal row As Integer, ByVal col As Integer) As String
        d.Main.c1fgDataView.Select(row, col)
        d.Run("c1fgDataView_EnterCell")
        Return d.Main.StatusBarPanelErrInfo.Text
    End Function

    ''' <summary>
    ''' Reads column col from row 1 through row rows, with an empty cell read as "". For example,
    ''' Cells(4, 4) gives rows 1 to 4 of column 4.
    ''' </summary>
    Private Function Cells(ByVal col As Integer, ByVal rows As Integer) As String()
        Return Enumerable.Range(1, rows).Select(Function(r) CString(d.Main.c1fgDataView(r, col), "")).ToArray()
    End Function

    ''' <summary>A key pressed on a control as the window system hands it over: key down, and for Enter its character.</summary>
    Private Sub Press(ByVal c As Control, ByVal key As Keys)
        ' WndProc is protected, so it is reached by reflection. &H100 is WM_KEYDOWN carrying the
        ' key code. For Enter, a &H102 WM_CHAR with character 13 follows, as the window system
        ' sends both.
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        wndProc.Invoke(c, {Message.Create(c.Handle, &H100, New IntPtr(key), IntPtr.Zero)})
        If key = Keys.Enter Then wndProc.Invoke(c, {Message.Create(c.Handle, &H102, New IntPtr(13), IntPtr.Zero)})
    End Sub

    ''' <summary>
    ''' Every row of RelationInf in the shared data set. The tests count these rows, or read their
    ''' REFormula, to see what the cell edits stored, plain values included.
    ''' </summary>
    Private Function Relations() As DataRow()
        Return m_dataSet.Tables("RelationInf").Select()
    End Function

    <Fact>
    Public Sub FormulasAreCheckedAndTheirErrorShowsInTheStatusBar()
        Enter(1, 2, "100")
        ' A well-formed formula, one ending on a dangling operator, and one that names a table 表9,
        ' which the new template does not have (it holds 表1 and 表2).
        Enter(2, 4, "=[B1]*2")
        Enter(3, 4, "=[B1]*")
        Enter(4, 4, "=[表9!B1]")

        Assert.Equal("", StatusAt(2, 4))
        Assert.Equal(FORMULAR_ERR_DEFINE_TEXT, StatusAt(3, 4))
        Assert.Equal(FORMULAR_ERR_NOTB_TEXT, StatusAt(4, 4))
        ' The formulas that fail the check are still kept in their cells exactly as typed.
        Assert.Equal({"", "=[B1]*2", "=[B1]*", "=[表9!B1]"}, Cells(4, 4))
    End Sub

    <Fact>
    Public Sub FormulaOfFourCellsIsStored()
        Enter(1, 2, "100")
        ' The typed formula is only 20 characters. The assertion asks for a stored REFormula
        ' longer than 256, so what is stored is longer than the text typed, and the column has to
        ' hold it.
        Enter(2, 4, "=[B1]+[B1]+[B1]*[B1]")

        Assert.Equal("", StatusAt(2, 4))
        Assert.Contains(Relations(), Function(r) CStr(r("REFormula")).Length > 256)
    End Sub

    <Fact>
    Public Sub FormulaOnADeletedFieldIsDroppedOnTheRecheck()
        Enter(1, 4, "=[C1]*2")
        Enter(2, 4, "=[B1]")
        ' Tab 0 is the structure tab. Field row 3 is deleted there, and switching back to tab 1
        ' brings the data grid up again with the formulas rechecked.
        d.Main.TabControl1.SelectedIndex = 0
        d.Main.c1fgFldView.Select(3, 2)
        d.Run("cmdDelFld_Click")
        d.Main.TabControl1.SelectedIndex = 1

        Assert.Single(Relations())
        ' Only the formula on the deleted field is gone. The formulas typed in column 4 are read
        ' from column 3, one column to the left after the deletion.
        Assert.Equal({"", "=[B1]"}, Cells(3, 2))
    End Sub

    <Fact>
    Public Sub InsertedAndDeletedRowsRenumberTheRest()
        Enter(1, 2, "1")
        Enter(2, 2, "2")
        Enter(3, 2, "3")
        d.Main.c1fgDataView.Select(2, 2)
        d.Run("cmdDataDelRow_Click")
        ' Deleting row 2 moves "3" up. Adding a row above row 1 then pushes both values down,
        ' giving "", "1", "3".
        Assert.Equal({"1", "3", ""}, Cells(2, 3))

        d.Main.c1fgDataView.Select(1, 2)
        d.Run("cmdDataAddRow_Click")
        Assert.Equal({"", "1", "3"}, Cells(2, 3))
        ' RowInf's RORowNo values, sorted, come out as 1, 2, 3 with no gap from the delete and no
        ' repeat from the insert.
        Assert.Equal({1, 2, 3}, m_dataSet.Tables("RowInf").Select("", "RORowNo").Select(Function(r) CInt(r("RORowNo"))))
    End Sub

    <Fact>
    Public Sub DeleteKeyClearsTheSelectedCells()
        Enter(1, 2, "1")
        Enter(2, 2, "=[B1]+1")
        ' The selection covers rows 1 and 2 of column 2, so the Delete key must clear both cells
        ' and both stored relations, the formula included.
        d.Main.c1fgDataView.Select(1, 2, 2, 2)
        d.Run("c1fgDataView_KeyDown", d.Main.c1fgDataView, New KeyEventArgs(Keys.Delete))

        Assert.Equal({"", ""}, Cells(2, 2))
        Assert.Empty(Relations())
    End Sub

    <Fact>
    Public Sub CellsSelectedUpwardAreCopiedAndPasted()
        Enter(1, 2, "1")
        Enter(2, 2, "2")
        ' The active control is set to the data grid here, as EditTests sets it to the table grid
        ' for the same Copy and Paste commands.
        d.Main.ActiveControl = d.Main.c1fgDataView
        ' The anchor is row 2 and the cursor row 1, so the range is given bottom-up. The copy
        ' still has to yield "1" then "2".
        d.Main.c1fgDataView.Select(2, 2, 1, 2)
        d.Run("cmdCopy_Click")
        d.Main.c1fgDataView.Select(4, 2)
        d.Run("cmdPaste_Click")

        ' Pasting at row 4 fills rows 4 and 5 and leaves row 3 empty. That makes four relations:
        ' the two originals plus two pasted.
        Assert.Equal({"1", "2", "", "1", "2"}, Cells(2, 5))
        Assert.Equal(4, Relations().Length)
    End Sub

    <Fact>
    Public Sub ResizedColumnWidthIsKept()
        d.Main.c1fgDataView.Cols(2).Width = 123
        ' Row -1 in the event stands for a header drag. Data column 2 is the field 账面价值, whose
        ' FDDisplayWidth is read from FieldInf for the table whose id sits in table grid cell (1,
        ' 1).
        d.Run("c1fgDataView_AfterResizeColumn", d.Main.c1fgDataView, New C1.Win.C1FlexGrid.RowColEventArgs(-1, 2))

        Assert.Equal(123, CInt(m_dataSet.Tables("FieldInf").Select("FDName='账面价值' AND TBUID='" & CString(d.Main.c1fgTblView(1, 1), "") & "'").Single()("FDDisplayWidth")))
    End Sub

    <Fact>
    Public Sub FormulaBuilderPutsItsFormulaInTheCell()
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = d.Main.c1fgDataView
        grid.Focus()
        grid.Select(1, 2)
        ' The answer is queued before the double click because the dialog opens during it, and
        ' Designer's timer answers it there.
        d.Answer(Of frmFormula)(Sub(f)
                                    f.txtFormula.Text = "=[C1]+[D1]"
                                    f.cmdOK.PerformClick()
                                End Sub)
        ' A double click on the cell, then Enter to leave the cell's editor.
        Cursor.Position = grid.PointToScreen(New Drawing.Point(grid.Cols(0).WidthDisplay + grid.Cols(1).WidthDisplay + 5, grid.Rows(0).Height + 5))
        ' OnDoubleClick is protected, so it is invoked by reflection after the pointer is placed 5
        ' pixels inside cell (1, 2), past the widths of columns 0 and 1 and the height of row 0.
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {EventArgs.Empty})
        grid.FinishEditing()

        Assert.Equal("=[C1]+[D1]", grid(1, 2))
        ' Exactly one relation is stored, and its REFormulaState is 0.
        Assert.Equal(0, CInt(Relations().Single()("REFormulaState")))
    End Sub

    <Fact>
    Public Sub FxButtonPutsItsFormulaInTheSelectedCell()
        d.Main.c1fgDataView.Select(2, 3)
        ' Unlike the double click, the fx button acts on whatever cell is selected, here (2, 3).
        d.Answer(Of frmFormula)(Sub(f)
                                    f.txtFormula.Text = "=[B2]*2"
                                    f.cmdOK.PerformClick()
                                End Sub)
        d.Main.btnFxFor.PerformClick()

        Assert.Equal("=[B2]*2", d.Main.c1fgDataView(2, 3))
        Assert.Single(Relations())
    End Sub

    <Fact>
    Public Sub ReplaceAllChangesTheCellData()
        ' Column 1 of rows 1 and 2 gets the same word, so Replace All must change both stored
        ' relations, not only the first match.
        Enter(1, 1, "apple")
        Enter(2, 1, "apple")
        d.Main.ActiveControl = d.Main.c1fgDataView
        d.Answer(Of frmFind)(Sub(f)
                                 f.txtFind.Text = "apple"
                                 f.txtReplace.Text = "plum"
                                 f.cmdReplaceAll.PerformClick()
                                 f.cmdClose.PerformClick()
                             End Sub)
        d.Run("cmdReplace_Click")

        Assert.Equal({"plum", "plum"}, Relations().Select(Function(r) CStr(r("REFormula"))))
    End Sub

    <Fact>
    Public Sub FormulaBuilderAddsAFieldPickedWithTheKeyboard()
        d.Main.c1fgDataView.Select(2, 3)
        Dim formula As String = Nothing
        d.Answer(Of frmFormula)(Sub(f)
                                    ' The messages go to the combo box as the window system would
                                    ' deliver them, so the pick arrives as a real keyboard choice.
                                    Press(f.cmbFD, Keys.Down)   ' 项目 → 账面价值
                                    Press(f.cmbFD, Keys.Enter)
                                    ' The dialog's action runs through BeginInvoke, so an
                                    ' exception from Add is caught here and kept as its type name.
                                    ' It then shows up in the failed comparison instead of
                                    ' escaping inside the dialog.
                                    Try
                                        f.cmdAddFD.PerformClick()
                                        formula = f.txtFormula.Text
                                    Catch ex As Exception
                                        formula = ex.GetType().Name
                                    End Try
                                    f.cmdCancel.PerformClick()
                                End Sub)
        d.Main.btnFxFor.PerformClick()

        Assert.Equal("=[B0]", formula)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.Dispose()
    End Sub
End Class
