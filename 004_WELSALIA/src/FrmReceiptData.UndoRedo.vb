' Gives the receipt-data form undo and redo over its cfgTableData grid. CopyPasteUndo fills
' m_structUndo for a paste or cut and passes it to AddUndo. UnDo and ReDo take a collection of
' recorded StructUndoCell entries from m_Undo and act on each entry's intIndex: they write
' strTextBef or strTextAft back through the grid's Clip, add or delete rows, and restore column
' widths. For pastes they also resync the data table and recalculate subtotals and formulas. Both
' set m_intCellChangeCause to 8 while they work, put the caller's value back at the end, and then
' refresh the toolbar commands through SetRedoUndoEnable.
Imports System.Runtime.InteropServices
Imports C1.Win.C1FlexGrid

Partial Public Class FrmReceiptData
    Inherits FrmMdiChild

#Region "变量定义"
#End Region
#Region "Undo--撤消"
    ''' <summary>
    ''' Reverts the last recorded change group. m_Undo.Undo fills tmpColl with its entries, which
    ''' are applied from last to first so the group is unwound in reverse order. Each intIndex
    ''' mirrors the same index in ReDo; for example, 4 deletes the row here and adds it there.
    ''' </summary>
    Public Sub UnDo()
        Dim tmpColl As Collection
        Dim nCount As Integer
        Dim tmpStructUndoCell As StructUndoCell
        Dim tmpInt As Integer
        Dim tmpDataRow As DataRow
        Dim I As Integer
        Dim varCellChangeCause As Object
        Me.Cursor = Cursors.WaitCursor
        ' The caller's cause is kept so it can be put back at the end; cause 8 marks grid edits
        ' made here as undo work rather than user input.
        varCellChangeCause = m_intCellChangeCause
        m_intCellChangeCause = 8
        m_Undo.Undo(tmpColl)
        For nCount = tmpColl.Count To 1 Step -1
            tmpStructUndoCell = tmpColl(nCount)
            Select Case tmpStructUndoCell.intIndex
                Case 1 '还原单个文本
                    ' The grid may have shrunk since the change was recorded, so an entry whose
                    ' start row is gone is skipped, and an end row past the last row is clamped to
                    ' it so Select stays in range.
                    If tmpStructUndoCell.intRow > cfgTableData.Rows.Count - 1 Then Continue For
                    If tmpStructUndoCell.intRowSel > cfgTableData.Rows.Count - 1 Then tmpStructUndoCell.intRowSel = cfgTableData.Rows.Count - 1
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, tmpStructUndoCell.intRowSel, tmpStructUndoCell.intColSel)
                    ' Assigning Clip writes the saved tab- and line-separated text over the
                    ' selected block; the next Select collapses the selection back to the start
                    ' cell.
                    cfgTableData.Clip = tmpStructUndoCell.strTextBef
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, False)
                    ' Infection 4 means the change appended rows objInfection1 to objInfection2;
                    ' they are deleted from the bottom up so lower indices are not shifted before
                    ' their turn.
                    If tmpStructUndoCell.intInfection = 4 Then
                        For I = CInteger(tmpStructUndoCell.objInfection2, 0) To CInteger(tmpStructUndoCell.objInfection1, 0) Step -1
                            DelRow(I, 0)
                        Next I
                    End If
                Case 2 '还原列宽
                    ' The old width is stored as text in strTextBef; a value CInteger cannot read
                    ' becomes 0.
                    cfgTableData.Cols(tmpStructUndoCell.intCol).Width = CInteger(tmpStructUndoCell.strTextBef, 0)
                Case 3 '删除数据行
                    ' The row just below intRowSel is removed; ReDo's index 3 re-adds a subtotal
                    ' with the same two rows.
                    DelRow(tmpStructUndoCell.intRowSel + 1, 0)
                Case 4 '添加数据行
                    DelRow(tmpStructUndoCell.intRow, 0)
                    ' Column 0 holds a running number for non-subtotal rows; each value above 1
                    ' from the removed row down drops by one, so 5, 6, 7 become 4, 5, 6.
                    For tmpInt = tmpStructUndoCell.intRow To cfgTableData.Rows.Count - 1
                        If CString(cfgTableData.Item(tmpInt, 0), "") <> TEXT_SUBTOTAL Then
                            If cfgTableData.Item(tmpInt, 0) > 1 Then cfgTableData.Item(tmpInt, 0) = CInteger(cfgTableData.Item(tmpInt, 0), 0) - 1
                        End If
                    Next tmpInt
                    ' The grid is padded back to DEFAULT_ROWS_COUNT so deleting a row never leaves
                    ' it shorter than its blank default.
                    If cfgTableData.Rows.Count < DEFAULT_ROWS_COUNT Then cfgTableData.Rows.Count = DEFAULT_ROWS_COUNT
                Case 5 '删除小计行
                    AddNewSubTotal(tmpStructUndoCell.intRow, tmpStructUndoCell.intRowSel)
                Case 6 '添加小计行
                    AddNewDataRow(tmpStructUndoCell.intRow)
                    cfgTableData.Select(tmpStructUndoCell.intRow, 2, tmpStructUndoCell.intRow, cfgTableData.Cols.Count - 1)
                    cfgTableData.Clip = tmpStructUndoCell.strTextBef
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, False)
                    ' Infection 5 records a subtotal that went with the row; it is re-added with
                    ' the row pair kept in objInfection1 and objInfection2.
                    If tmpStructUndoCell.intInfection = 5 Then AddNewSubTotal(CInteger(tmpStructUndoCell.objInfection1, 0), CInteger(tmpStructUndoCell.objInfection2, 0))
                Case 7 '添加新行
                    AddNewMemRow(tmpStructUndoCell.intRow)
                    cfgTableData.Select(tmpStructUndoCell.intRow, 2, tmpStructUndoCell.intRow, cfgTableData.Cols.Count - 1)
                    cfgTableData.Clip = tmpStructUndoCell.strTextBef
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, False)
                    ' After its text is restored, the row re-added by AddNewMemRow is made
                    ' read-only.
                    cfgTableData.Rows(tmpStructUndoCell.intRow).AllowEditing = False
                Case 8 '还原粘贴数据
                    Dim ptDataPosition As Point
                    Dim intCellChangCause As Integer
                    If tmpStructUndoCell.intRow > cfgTableData.Rows.Count - 1 Then Continue For
                    If tmpStructUndoCell.intRowSel > cfgTableData.Rows.Count - 1 Then tmpStructUndoCell.intRowSel = cfgTableData.Rows.Count - 1
                    ' Cause 4 is set before the Clip write so the restored cells are handled as
                    ' pasted data.
                    m_intCellChangeCause = 4
                    ' The scroll position is saved here and restored at the end so Select and row
                    ' removal do not leave the view moved.
                    ptDataPosition = cfgTableData.ScrollPosition
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, tmpStructUndoCell.intRowSel, tmpStructUndoCell.intColSel)
                    cfgTableData.Clip = tmpStructUndoCell.strTextBef
                    If tmpStructUndoCell.intInfection = 4 Then
                        For I = CInteger(tmpStructUndoCell.objInfection2, 0) To CInteger(tmpStructUndoCell.objInfection1, 0) Step -1
                            ' Each appended row's key in column 1 is passed to PasteDataDel while
                            ' the rows are still in the grid, bottom row first.
                            Me.PasteDataDel(cfgTableData.Item(I, 1))
                        Next I
                        ' The count is the inclusive span: rows 10 to 12 give start 10 and count
                        ' 3.
                        cfgTableData.Rows.RemoveRange(tmpStructUndoCell.objInfection1, tmpStructUndoCell.objInfection2 - tmpStructUndoCell.objInfection1 + 1)
                        If cfgTableData.Rows.Count < DEFAULT_ROWS_COUNT Then
                            cfgTableData.Rows.Count = DEFAULT_ROWS_COUNT
                        End If
                    End If
                    ' Rows from intRow up to the first appended row existed before the paste, so
                    ' only they are written back to the data table. Without appended rows,
                    ' objInfection1 is Row plus the pieces of the pasted text, so Row 5 with 3
                    ' pieces gives rows 5 to 7.
                    If tmpStructUndoCell.intRow < tmpStructUndoCell.objInfection1 Then
                        PasteDataToDataTable(tmpStructUndoCell.intRow, tmpStructUndoCell.objInfection1 - 1)
                    End If
                    Dim intEndCol As Integer
                    Dim intStartCol As Integer
                    ' intEndCol ends up as the lower selected column and intStartCol as the
                    ' higher, so the loop below always counts up; columns 4 and 2 give 2 to 4.
                    If cfgTableData.ColSel > cfgTableData.Col Then
                        intEndCol = cfgTableData.Col
                        intStartCol = cfgTableData.ColSel
                    Else
                        intEndCol = cfgTableData.ColSel
                        intStartCol = cfgTableData.Col
                    End If
                    ' The formula rows are recalculated as after a paste; their results reach the table
                    ' as undone or redone values (8).
                    m_intCellChangeCause = 8
                    For tmpInt = intEndCol To intStartCol
                        SubTotal(tmpInt)
                        For I = tmpStructUndoCell.intRow To tmpStructUndoCell.intRowSel
                            ' Table type 1 uses m_TBUID as the formula key for every row, while
                            ' other types use the row's column 1 value; IIf evaluates both
                            ' branches, so column 1 is read in either case.
                            Autocaculate(IIf(m_intTblType = 1, m_TBUID, cfgTableData.Item(I, 1)), tmpInt, cfgTableData)
                        Next I
                    Next tmpInt
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, False)
                    cfgTableData.ScrollPosition = ptDataPosition
                Case 9 ' 剪切
                    m_intCellChangeCause = 4
                    ' For a cut, the entry's intRowSel is the end row the caller passed to
                    ' CopyPasteUndo, so the selection is rebuilt from those rows.
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, tmpStructUndoCell.intRowSel, tmpStructUndoCell.intColSel)
                    cfgTableData.Clip = tmpStructUndoCell.strTextBef
                    ' The whole restored range is written back to the data table, since a cut
                    ' entry records no appended rows.
                    PasteDataToDataTable(tmpStructUndoCell.intRow, tmpStructUndoCell.intRowSel)
                    Dim intEndCol As Integer
                    Dim intStartCol As Integer
                    If cfgTableData.ColSel > cfgTableData.Col Then
                        intEndCol = cfgTableData.Col
                        intStartCol = cfgTableData.ColSel
                    Else
                        intEndCol = cfgTableData.ColSel
                        intStartCol = cfgTableData.Col
                    End If
                    m_intCellChangeCause = 8
                    For tmpInt = intEndCol To intStartCol
                        SubTotal(tmpInt)
                        For I = tmpStructUndoCell.intRow To tmpStructUndoCell.intRowSel
                            Autocaculate(IIf(m_intTblType = 1, m_TBUID, cfgTableData.Item(I, 1)), tmpInt, cfgTableData)
                        Next I
                    Next tmpInt
                Case 10 '删除子行
                    ' objInfection2 holds the parent key as text; GetGUIDByStr turns it back into
                    ' a GUID for DelChildRow.
                    DelChildRow(tmpStructUndoCell.intRowSel, GetGUIDByStr(tmpStructUndoCell.objInfection2))
                Case 11 '增加子行
                    ' The text goes to the row AddChildRow adds (after the parent's last child) as
                    ' undone text (8), so it reaches the table; filling the grid left cause 10.
                    tmpInt = AddChildRow(tmpStructUndoCell.intRow, GetGUIDByStr(tmpStructUndoCell.objInfection2))
                    m_intCellChangeCause = 8
                    cfgTableData.Select(tmpInt, 2, tmpInt, cfgTableData.Cols.Count - 1)
                    cfgTableData.Clip = tmpStructUndoCell.strTextBef
            End Select
        Next nCount
        ' The commands are refreshed after the whole collection is applied so they match what
        ' m_Undo allows now.
        Call SetRedoUndoEnable()
        m_intCellChangeCause = varCellChangeCause
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "Redo--重复"
    ''' <summary>
    ''' Reapplies the last undone group from first entry to last, writing strTextAft where UnDo
    ''' wrote strTextBef and swapping add and delete for each index.
    ''' </summary>
    Public Sub ReDo()
        Me.Cursor = Cursors.WaitCursor
        Dim tmpColl As Collection
        Dim nCount As Integer
        Dim tmpStructUndoCell As StructUndoCell
        Dim tmpInt As Integer
        Dim I As Integer
        Dim intCellChangCause As Integer
        intCellChangCause = m_intCellChangeCause
        m_intCellChangeCause = 8
        m_Undo.Redo(tmpColl)
        For nCount = 1 To tmpColl.Count
            tmpStructUndoCell = tmpColl(nCount)
            Select Case tmpStructUndoCell.intIndex
                Case 1
                    If tmpStructUndoCell.intInfection = 4 Then
                        ' Rows.Count is raised so the last appended row index objInfection2 exists
                        ' before the text is pasted back; objInfection2 of 12 gives 13 rows,
                        ' indexes 0 to 12.
                        cfgTableData.Rows.Count = CInteger(tmpStructUndoCell.objInfection2, 0) + 1
                    End If
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, tmpStructUndoCell.intRowSel, tmpStructUndoCell.intColSel)
                    cfgTableData.Clip = tmpStructUndoCell.strTextAft
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, False)
                Case 2
                    cfgTableData.Cols(tmpStructUndoCell.intCol).Width = CInteger(tmpStructUndoCell.strTextAft, 0)
                Case 3
                    AddNewSubTotal(tmpStructUndoCell.intRow, tmpStructUndoCell.intRowSel)
                Case 4
                    AddNewDataRow(tmpStructUndoCell.intRow)
                Case 5
                    ' Index 5 is redone by deleting the row below intRowSel again, the reverse of
                    ' UnDo's AddNewSubTotal.
                    DelRow(tmpStructUndoCell.intRowSel + 1, 0)
                Case 6
                    DelRow(tmpStructUndoCell.intRow, 0)
                    For tmpInt = tmpStructUndoCell.intRow To cfgTableData.Rows.Count - 1
                        If CString(cfgTableData.Item(tmpInt, 0), "") <> TEXT_SUBTOTAL Then
                            If cfgTableData.Item(tmpInt, 0) > 1 Then cfgTableData.Item(tmpInt, 0) = CInteger(cfgTableData.Item(tmpInt, 0), 0) - 1
                        End If
                    Next tmpInt
                    If cfgTableData.Rows.Count < DEFAULT_ROWS_COUNT Then cfgTableData.Rows.Count = DEFAULT_ROWS_COUNT
                Case 7
                    ' Index 7 is redone by deleting the row at intRow and renumbering column 0
                    ' from there down.
                    DelRow(tmpStructUndoCell.intRow, 0)
                    For tmpInt = tmpStructUndoCell.intRow To cfgTableData.Rows.Count - 1
                        If CString(cfgTableData.Item(tmpInt, 0), "") <> TEXT_SUBTOTAL Then
                            ' As in the other renumbering loops, values of 1 or less stay as
                            ' they are.
                            If cfgTableData.Item(tmpInt, 0) > 1 Then cfgTableData.Item(tmpInt, 0) = CInteger(cfgTableData.Item(tmpInt, 0), 0) - 1
                        End If
                    Next tmpInt
                Case 8
                    Dim ptDataPosition As Point
                    m_intCellChangeCause = 4
                    If tmpStructUndoCell.intInfection = 4 Then
                        ' Here the grid is grown to objInfection2 + 2 rows, so 12 gives 14 rows.
                        cfgTableData.Rows.Count = CInteger(tmpStructUndoCell.objInfection2, 0) + 2
                    End If
                    ptDataPosition = cfgTableData.ScrollPosition
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, tmpStructUndoCell.intRowSel, tmpStructUndoCell.intColSel)
                    cfgTableData.Clip = tmpStructUndoCell.strTextAft
                    ' The end row comes from the grid's RowSel after Select rather than from the
                    ' entry.
                    PasteDataToDataTable(tmpStructUndoCell.intRow, cfgTableData.RowSel)
                    m_intCellChangeCause = 8
                    ' Math.Min and Math.Max give the same ascending column span that UnDo builds
                    ' with its If block.
                    For tmpInt = Math.Min(cfgTableData.Col, cfgTableData.ColSel) To Math.Max(cfgTableData.Col, cfgTableData.ColSel)
                        SubTotal(tmpInt)
                        For I = tmpStructUndoCell.intRow To tmpStructUndoCell.intRowSel
                            Autocaculate(IIf(m_intTblType = 1, m_TBUID, cfgTableData.Item(I, 1)), tmpInt, cfgTableData)
                        Next I
                    Next tmpInt
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, False)
                    cfgTableData.ScrollPosition = ptDataPosition
                Case 9 '粘贴
                    m_intCellChangeCause = 4
                    cfgTableData.Select(tmpStructUndoCell.intRow, tmpStructUndoCell.intCol, tmpStructUndoCell.intRowSel, tmpStructUndoCell.intColSel)
                    cfgTableData.Clip = tmpStructUndoCell.strTextAft
                    PasteDataToDataTable(tmpStructUndoCell.intRow, tmpStructUndoCell.intRowSel)
                    Dim intEndCol As Integer
                    Dim intStartCol As Integer
                    If cfgTableData.ColSel > cfgTableData.Col Then
                        intEndCol = cfgTableData.Col
                        intStartCol = cfgTableData.ColSel
                    Else
                        intEndCol = cfgTableData.ColSel
                        intStartCol = cfgTableData.Col
                    End If
                    m_intCellChangeCause = 8
                    For tmpInt = intEndCol To intStartCol
                        SubTotal(tmpInt)
                        For I = tmpStructUndoCell.intRow To tmpStructUndoCell.intRowSel
                            Autocaculate(IIf(m_intTblType = 1, m_TBUID, cfgTableData.Item(I, 1)), tmpInt, cfgTableData)
                        Next I
                    Next tmpInt
                Case 10 '添加子行
                    ' Index 10 is redone by adding the child row under intRow again, with the
                    ' parent key decoded from objInfection2; the returned row number is not used.
                    AddChildRow(tmpStructUndoCell.intRow, GetGUIDByStr(tmpStructUndoCell.objInfection2))
                Case 11 '删除子行
                    DelChildRow(tmpStructUndoCell.intRowSel, GetGUIDByStr(tmpStructUndoCell.objInfection2))
            End Select
        Next nCount
        Call SetRedoUndoEnable()
        m_intCellChangeCause = intCellChangCause
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "设置是否能恢复图标是否可用"
    ''' <summary>
    ''' Enables each command only when m_Undo allows that direction, and swaps its caption between
    ''' the enabled and disabled texts.
    ''' </summary>
    Private Sub SetRedoUndoEnable()
        '设置UnDo
        C1cmdUndo.Enabled = m_Undo.AllowUndo
        C1cmdUndo.Text = IIf(m_Undo.AllowUndo, UNDO_TEXT_ENABLE_TRUE, UNDO_TEXT_ENABLE_FALSE)
        '设置ReDo
        C1cmdRedo.Enabled = m_Undo.AllowRedo
        C1cmdRedo.Text = IIf(m_Undo.AllowRedo, REDO_TEXT_ENABLE_TRUE, REDO_TEXT_ENABLE_FALSE)
    End Sub
#End Region
#Region "保存copy,paste的Undo数据"
    ''' <summary>
    ''' Records a paste (index 8) or a cut (index 9) as one undo entry in m_structUndo; nothing is
    ''' recorded when the text before and after is the same.
    ''' </summary>
    Public Sub CopyPasteUndo(ByVal strBef As String, ByVal strAft As String, ByVal intStartRow As Integer,
                             ByVal intRowCount As Integer,
                             Optional ByVal blnIsCut As Boolean = False)
        If strBef = strAft Then Exit Sub
        If blnIsCut Then
            ' For a cut, the rows come from the arguments, with intStartRow as the first row and
            ' intRowCount stored as the end row, while the columns come from the current
            ' selection.
            m_structUndo.intRow = intStartRow
            m_structUndo.intCol = cfgTableData.Col
            m_structUndo.intRowSel = intRowCount
            m_structUndo.intColSel = cfgTableData.ColSel
            m_structUndo.strTextBef = strBef
            m_structUndo.strTextAft = strAft
            m_structUndo.intIndex = 9
        Else
            ' For a paste, the whole current grid selection is recorded as the affected block.
            m_structUndo.intRow = cfgTableData.Row
            m_structUndo.intCol = cfgTableData.Col
            m_structUndo.intRowSel = cfgTableData.RowSel
            m_structUndo.intColSel = cfgTableData.ColSel
            m_structUndo.strTextBef = strBef
            m_structUndo.strTextAft = strAft
            m_structUndo.intIndex = 8
            ' A nonzero intRowCount means the paste appended rows. They are stored as the
            ' inclusive range intStartRow to intStartRow + intRowCount - 1, so 20 and 3 give 20 to
            ' 22; UnDo removes these rows and ReDo regrows the grid for them.
            If intRowCount <> 0 Then
                m_structUndo.intInfection = 4
                m_structUndo.objInfection1 = intStartRow
                m_structUndo.objInfection2 = intStartRow + intRowCount - 1
            Else
                Dim tmpStrArr() As String
                ' Without appended rows, objInfection1 is the current row plus the number of
                ' pieces the pasted text splits into at the line break.
                tmpStrArr = strAft.Split(vbCrLf)
                m_structUndo.intInfection = 0
                m_structUndo.objInfection1 = cfgTableData.Row + tmpStrArr.Length
            End If
        End If
        ' Cause 4 is set before AddUndo and is still set when the method returns.
        m_intCellChangeCause = 4
        Call AddUndo()
    End Sub
#End Region
End Class
