' Undo and redo for the data grid cfgTableData. UnDo and ReDo get one batch of StructUndoCell
' records from m_Undo and replay each record by its intIndex kind code. Depending on the kind, a
' record restores the before or after text through the grid's Clip, resizes a column, or adds and
' deletes data rows, subtotal rows and child rows. UnDo replays the batch last to first and ReDo
' replays it first to last. During replay both methods set m_intCellChangeCause to UNDO, and they
' put back the caller's value and refresh the buttons afterwards. CopyPasteUndo records paste and
' cut changes into m_structUndo for AddUndo.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.IO.Path
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid

Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild

#Region "常量"
#End Region

#Region "变量"

#End Region

    ''----------------------------------------------------------------------
    '' <summary>
    '' 恢复
    '' </summary>
    '' <remarks>
    '' </remarks>
    ''----------------------------------------------------------------------
    Public Sub UnDo()
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        Dim col As Collection
        Dim i As Integer
        Dim j As Integer
        Dim intCount As Integer
        Dim intCol As Integer
        With Me.cfgTableData
            Dim old_m_intCellChangeCause As Integer
            old_m_intCellChangeCause = m_intCellChangeCause
            ' Keep the caller's change cause and mark the replay as UNDO. Kinds 8 and 9 switch the
            ' cause to PASTE while they write text and set it back to UNDO when they finish.
            m_intCellChangeCause = ChangeCauses.UNDO

            ' Undo fills col with the records of the step being undone, and the loop below reads
            ' col.Count from it.
            m_Undo.Undo(col)

            ' Records are reversed in the opposite order to how they were applied. For a batch of
            ' three records, item 3 is undone first and item 1 last.
            For i = col.Count To 1 Step -1
                Dim objUndoCell As StructUndoCell = CType(col(i), StructUndoCell)
                Select Case objUndoCell.intIndex
                    Case 1  '数据表格多个相邻单元格数据变化
                        ' Skip a record whose top row is beyond the grid, and clamp its bottom row
                        ' to the last row. With 30 rows (0 to 29), an intRowSel of 35 becomes 29.
                        If objUndoCell.intRow > .Rows.Count - 1 Then Continue For
                        If objUndoCell.intRowSel > .Rows.Count - 1 Then objUndoCell.intRowSel = .Rows.Count - 1
                        .Select(objUndoCell.intRow, objUndoCell.intCol, objUndoCell.intRowSel, objUndoCell.intColSel)
                        ' Clip writes tab-separated columns and CR-separated rows into the
                        ' selected range. The Select call after it collapses the selection back to
                        ' the top-left cell.
                        .Clip = objUndoCell.strTextBef
                        .Select(objUndoCell.intRow, objUndoCell.intCol, False)
                        ' intInfection 4 means the change appended rows objInfection1 through
                        ' objInfection2. They are deleted bottom-up so the lower indices stay
                        ' valid: rows 20 to 22 are removed as 22, 21, 20.
                        If objUndoCell.intInfection = 4 Then
                            intCount = CInteger(objUndoCell.objInfection2, 0)
                            intCol = CInteger(objUndoCell.objInfection1, 0)
                            For j = intCount To intCol Step -1
                                DelRow(j, 0)
                            Next
                        End If
                    Case 2  '数据表格列宽变化
                        ' The column width is kept as text in the record and converted back to an
                        ' integer here.
                        .Cols(objUndoCell.intCol).Width = CInteger(objUndoCell.strTextBef, 0)
                    Case 3  '数据表格增加小计行
                        ' The subtotal row sits directly below intRowSel, hence the +1. ReDo kind
                        ' 3 recreates it with the same intRow and intRowSel.
                        DelRow(objUndoCell.intRowSel + 1, 0)
                    Case 4  '数据表格增加一行  
                        ' Remove the inserted row, then renumber column 0 below it. Subtotal rows
                        ' are skipped and numbers above 1 drop by one, so 5, 6, 7 become 4, 5, 6.
                        ' Finally the grid is padded back to DEFAULT_ROWS_COUNT rows.
                        DelRow(objUndoCell.intRow, 0)
                        '重新编号
                        For j = objUndoCell.intRow To .Rows.Count - 1
                            If CString(.Item(j, 0), "") = TEXT_SUBTOTAL Then Continue For

                            ' Option Strict Off lets the cell object be compared with 1 through
                            ' late binding.
                            If .Item(j, 0) > 1 Then
                                .Item(j, 0) = CInteger(.Item(j, 0), 0) - 1
                            End If
                        Next
                        If .Rows.Count < DEFAULT_ROWS_COUNT Then .Rows.Count = DEFAULT_ROWS_COUNT
                    Case 5  '删除小计行
                        AddNewSubTotal(objUndoCell.intRow, objUndoCell.intRowSel)
                    Case 6
                        ' Kind 6 recorded a deleted data row. An empty row is reinserted and the
                        ' saved text is pasted into columns 2 through the last column. When
                        ' intInfection is 5, the subtotal removed along with the row is recreated
                        ' from objInfection1 and objInfection2.
                        AddNewDataRow(objUndoCell.intRow)
                        .Select(objUndoCell.intRow, 2, objUndoCell.intRow, .Cols.Count - 1)
                        .Clip = objUndoCell.strTextBef
                        .Select(objUndoCell.intRow, objUndoCell.intCol, False)
                        If objUndoCell.intInfection = 5 Then
                            AddNewSubTotal(CInteger(objUndoCell.objInfection1, 0), CInteger(objUndoCell.objInfection2, 0))
                        End If
                    Case 7
                        ' Same as kind 6 but for a row made by AddNewMemRow. That row is set
                        ' read-only after its text is back.
                        AddNewMemRow(objUndoCell.intRow)
                        .Select(objUndoCell.intRow, 2, objUndoCell.intRow, .Cols.Count - 1)
                        .Clip = objUndoCell.strTextBef
                        .Select(objUndoCell.intRow, objUndoCell.intCol, False)
                        .Rows(objUndoCell.intRow).AllowEditing = False
                    Case 8  '数据表格多个相邻单元格手工数据变化
                        Dim pt As Point
                        If objUndoCell.intRow > .Rows.Count - 1 Then Continue For
                        If objUndoCell.intRowSel > .Rows.Count - 1 Then objUndoCell.intRowSel = .Rows.Count - 1
                        m_intCellChangeCause = ChangeCauses.PASTE
                        ' The scroll position is saved and restored so that selecting the range
                        ' does not move the view.
                        pt = .ScrollPosition
                        .Select(objUndoCell.intRow, objUndoCell.intCol, objUndoCell.intRowSel, objUndoCell.intColSel)
                        .Clip = objUndoCell.strTextBef
                        ' Appended rows are undone in two steps. First the key in column 1 of each
                        ' row is passed to PasteDataDel, bottom-up. Then the block is removed in
                        ' one call: rows 20 to 22 give a count of 22 - 20 + 1 = 3.
                        If objUndoCell.intInfection = 4 Then
                            intCount = CInteger(objUndoCell.objInfection2, 0)
                            intCol = CInteger(objUndoCell.objInfection1, 0)
                            For j = intCount To intCol Step -1
                                PasteDataDel(CType(.Item(j, 1), Guid))
                            Next
                            .Rows.RemoveRange(objUndoCell.objInfection1, objUndoCell.objInfection2 - objUndoCell.objInfection1 + 1)
                            If .Rows.Count < DEFAULT_ROWS_COUNT Then .Rows.Count = DEFAULT_ROWS_COUNT
                        End If
                        ' Rows of the pasted range above the first appended row are written back
                        ' with PasteDataToDataTable. When no rows were appended, objInfection1
                        ' holds Row plus the number of pasted lines. For example, Row 5 with three
                        ' lines gives 8, so rows 5 to 7 are written.
                        If objUndoCell.intRow < objUndoCell.objInfection1 Then
                            PasteDataToDataTable(objUndoCell.intRow, objUndoCell.objInfection1 - 1)
                        End If
                        Dim k, a, b As Integer
                        ' Col and ColSel can be in either order depending on the drag direction. b
                        ' takes the smaller value and a the larger, so SubTotal runs once per
                        ' column of the range. With Col 6 and ColSel 3, columns 3 to 6 are
                        ' subtotalled.
                        If .ColSel > .Col Then
                            b = .Col
                            a = .ColSel
                        Else
                            b = .ColSel
                            a = .Col
                        End If
                        For k = b To a
                            SubTotal(k)
                        Next

                        .Select(objUndoCell.intRow, objUndoCell.intCol, False)
                        .ScrollPosition = pt
                        m_intCellChangeCause = ChangeCauses.UNDO
                    ' For a cut, intRowSel holds the row count passed to CopyPasteUndo. That value
                    ' is used here both as the bottom of the selection and as the end row for
                    ' PasteDataToDataTable.
                    Case 9  '剪切
                        m_intCellChangeCause = ChangeCauses.PASTE
                        .Select(objUndoCell.intRow, objUndoCell.intCol, objUndoCell.intRowSel, objUndoCell.intColSel)
                        .Clip = objUndoCell.strTextBef
                        PasteDataToDataTable(objUndoCell.intRow, objUndoCell.intRowSel)
                        Dim k, a, b As Integer
                        If .ColSel > .Col Then
                            b = .Col
                            a = .ColSel
                        Else
                            b = .ColSel
                            a = .Col
                        End If
                        For k = b To a
                            SubTotal(k)
                        Next
                        m_intCellChangeCause = ChangeCauses.UNDO
                    Case 10
                        ' Child rows are identified by the GUID parsed from objInfection2. Kind 11
                        ' re-adds the child row at intRow and restores its text into row intRowSel
                        ' from column 2 onward.
                        DelChildRow(objUndoCell.intRowSel, GetGUIDByStr(CStr(objUndoCell.objInfection2)))
                    Case 11
                        AddChildRow(objUndoCell.intRow, GetGUIDByStr(CStr(objUndoCell.objInfection2)))
                        .Select(objUndoCell.intRowSel, 2, objUndoCell.intRowSel, .Cols.Count - 1)
                        .Clip = objUndoCell.strTextBef
                End Select
            Next

            ' Refresh the button state from the stack before putting back the caller's change
            ' cause.
            SetRedoUndoEnable()
            m_intCellChangeCause = old_m_intCellChangeCause
        End With
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    ''----------------------------------------------------------------------
    '' <summary>
    '' 重做
    '' </summary>
    '' <remarks>
    '' </remarks>
    ''----------------------------------------------------------------------
    Public Sub ReDo()
        Me.Cursor = Windows.Forms.Cursors.WaitCursor

        Dim col As Collection
        Dim i As Integer
        Dim j As Integer

        With Me.cfgTableData
            Dim old_m_intCellChangeCause As Integer
            old_m_intCellChangeCause = m_intCellChangeCause
            m_intCellChangeCause = ChangeCauses.UNDO

            ' Redo fills col with the batch, which is replayed in recorded order.
            m_Undo.Redo(col)
            For i = 1 To col.Count
                Dim objUndoCell As StructUndoCell = CType(col(i), StructUndoCell)
                Select Case objUndoCell.intIndex
                    Case 1  '数据表格多个相邻单元格数据变化
                        If objUndoCell.intInfection = 4 Then
                            ' The grid is grown so the pasted text fits: an objInfection2 of 22
                            ' gives 23 rows, whose last index is 22.
                            .Rows.Count = CInteger(objUndoCell.objInfection2, 0) + 1
                        End If
                        .Select(objUndoCell.intRow, objUndoCell.intCol, objUndoCell.intRowSel, objUndoCell.intColSel)
                        .Clip = objUndoCell.strTextAft
                        .Select(objUndoCell.intRow, objUndoCell.intCol, False)
                    Case 2  '数据表格列宽变化
                        .Cols(objUndoCell.intCol).Width = CInteger(objUndoCell.strTextAft, 0)
                    Case 3  '数据表格增加小计行
                        ' Recreates the subtotal row that UnDo kind 3 removed from below
                        ' intRowSel.
                        AddNewSubTotal(objUndoCell.intRow, objUndoCell.intRowSel)
                    Case 4  '数据表格增加一行  
                        AddNewDataRow(objUndoCell.intRow)
                    Case 5  '删除小计行
                        DelRow(objUndoCell.intRowSel + 1, 0)
                    Case 6  '数据表格一行
                        ' Deletes the restored data row again and renumbers the following rows the
                        ' same way as UnDo kind 4.
                        DelRow(objUndoCell.intRow, 0)
                        '重新编号
                        For j = objUndoCell.intRow To .Rows.Count - 1
                            If CString(.Item(j, 0), "") = TEXT_SUBTOTAL Then Continue For

                            If .Item(j, 0) > 1 Then
                                .Item(j, 0) = CInteger(.Item(j, 0), 0) - 1
                            End If
                        Next
                        If .Rows.Count < DEFAULT_ROWS_COUNT Then .Rows.Count = DEFAULT_ROWS_COUNT
                    Case 7
                        ' Same renumbering as kind 6, but the grid is not padded back to
                        ' DEFAULT_ROWS_COUNT.
                        DelRow(objUndoCell.intRow, 0)
                        '重新编号
                        For j = objUndoCell.intRow To .Rows.Count - 1
                            If CString(.Item(j, 0), "") <> TEXT_SUBTOTAL Then
                                If .Item(j, 0) > 1 Then .Item(j, 0) = CInteger(.Item(j, 0), 0) - 1
                            End If
                        Next
                    Case 8  '数据表格多个相邻单元格手工数据变化
                        Dim pt As Point
                        m_intCellChangeCause = ChangeCauses.PASTE
                        If objUndoCell.intInfection = 4 Then
                            ' This case sizes the grid one row larger than kind 1, leaving a blank
                            ' row after the last pasted row.
                            .Rows.Count = CInteger(objUndoCell.objInfection2, 0) + 2
                        End If
                        pt = .ScrollPosition
                        .Select(objUndoCell.intRow, objUndoCell.intCol, objUndoCell.intRowSel, objUndoCell.intColSel)
                        .Clip = objUndoCell.strTextAft
                        ' The end row is the grid's RowSel as set by the Select call above, not
                        ' the stored intRowSel.
                        PasteDataToDataTable(objUndoCell.intRow, .RowSel)
                        Dim k, a, b As Integer
                        If .ColSel > .Col Then
                            b = .Col
                            a = .ColSel
                        Else
                            b = .ColSel
                            a = .Col
                        End If
                        For k = b To a
                            SubTotal(k)
                        Next
                        .Select(objUndoCell.intRow, objUndoCell.intCol, False)
                        .ScrollPosition = pt
                        m_intCellChangeCause = ChangeCauses.UNDO
                    Case 9  '剪切
                        m_intCellChangeCause = ChangeCauses.PASTE
                        .Select(objUndoCell.intRow, objUndoCell.intCol, objUndoCell.intRowSel, objUndoCell.intColSel)
                        .Clip = objUndoCell.strTextAft
                        PasteDataToDataTable(objUndoCell.intRow, objUndoCell.intRowSel)
                        Dim k, a, b As Integer
                        If .ColSel > .Col Then
                            b = .Col
                            a = .ColSel
                        Else
                            b = .ColSel
                            a = .Col
                        End If
                        For k = b To a
                            SubTotal(k)
                        Next
                        m_intCellChangeCause = ChangeCauses.UNDO
                    Case 10
                        ' Kinds 10 and 11 mirror their UnDo cases: redo re-adds or deletes the
                        ' same GUID-keyed child row.
                        AddChildRow(objUndoCell.intRow, GetGUIDByStr(CStr(objUndoCell.objInfection2)))
                    Case 11
                        DelChildRow(objUndoCell.intRowSel, GetGUIDByStr(CStr(objUndoCell.objInfection2)))
                End Select
            Next

            SetRedoUndoEnable()
            m_intCellChangeCause = old_m_intCellChangeCause
        End With

        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Keeps the enabled state and caption of each command in step with AllowUndo and AllowRedo.
    ''' </summary>
    Private Sub SetRedoUndoEnable()
        C1cmdUndo.Enabled = m_Undo.AllowUndo
        C1cmdUndo.Text = IIf(m_Undo.AllowUndo, UNDO_TEXT_ENABLE_TRUE, UNDO_TEXT_ENABLE_FALSE)
        C1cmdRedo.Enabled = m_Undo.AllowRedo
        C1cmdRedo.Text = IIf(m_Undo.AllowRedo, REDO_TEXT_ENABLE_TRUE, REDO_TEXT_ENABLE_FALSE)
    End Sub

    ''' <summary>
    ''' Records a paste as kind 8 or a cut as kind 9. Nothing is recorded when the before and after
    ''' text are equal. For a paste, a nonzero intRowCount means rows were appended starting at
    ''' intStartRow: a start of 20 with a count of 3 records rows 20 to 22.
    ''' </summary>
    Public Sub CopyPasteUndo(ByVal strBef As String, ByVal strAft As String, ByVal intStartRow As Integer, ByVal intRowCount As Integer, Optional ByVal blnIsCut As Boolean = False)
        If strBef = strAft Then Exit Sub
        If blnIsCut Then
            m_structUndo.intRow = intStartRow
            m_structUndo.intCol = cfgTableData.Col
            m_structUndo.intRowSel = intRowCount
            m_structUndo.intColSel = cfgTableData.ColSel
            m_structUndo.strTextBef = strBef
            m_structUndo.strTextAft = strAft
            m_structUndo.intIndex = 9   '剪切
        Else
            m_structUndo.intRow = cfgTableData.Row
            m_structUndo.intCol = cfgTableData.Col
            m_structUndo.intRowSel = cfgTableData.RowSel
            m_structUndo.intColSel = cfgTableData.ColSel
            m_structUndo.strTextBef = strBef
            m_structUndo.strTextAft = strAft
            m_structUndo.intIndex = 8   '粘贴
            If intRowCount <> 0 Then
                m_structUndo.intInfection = 4
                m_structUndo.objInfection1 = intStartRow
                m_structUndo.objInfection2 = intStartRow + intRowCount - 1
            Else
                ' With no appended rows, the number of pasted lines is found by splitting on CR.
                ' For example, Row 5 with three parts stores 8, which UnDo kind 8 uses as the end
                ' of the range it writes back.
                Dim strTemp() As String = strAft.Split(ChrW(13))
                m_structUndo.intInfection = 0
                m_structUndo.objInfection1 = cfgTableData.Row + strTemp.Length
            End If
        End If
        ' The PASTE cause is set only after the record is complete, and AddUndo is called last.
        m_intCellChangeCause = ChangeCauses.PASTE
        AddUndo()
    End Sub


End Class
