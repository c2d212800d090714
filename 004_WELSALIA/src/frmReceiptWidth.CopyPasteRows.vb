' Handles the grid's clipboard keys and its row structure: copy, cut and paste of tab- and
' line-separated text, inserting memo and data rows, deleting rows, and building subtotal rows.
' Edits go both to the grid cfgTableData and to the backing DataTable m_dtTable, and the two are
' linked by the row id kept in grid column 1, while column 0 holds the shown row number or the
' subtotal marker. Cut, paste and delete record undo state before changing the grid, then push the
' change into the table and rerun Autocaculate for each affected column. m_intCellChangeCause is
' set to a nonzero code while these bulk edits run and is cleared or restored afterwards. Subtotal
' groups are tracked in m_RowSubTotal and in the ReSubTotal number stored on each member row.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild

    ''' <summary>
    ''' Acts on KeyCode C, X or V, and any other key only toggles the wait cursor. Any exception
    ''' clears the change cause, resets the cursor and is shown in a message box instead of being
    ''' raised.
    ''' </summary>
    Private Sub CopyAndPaste(ByVal KeyCode As System.Windows.Forms.Keys)
        Try
            ' For table type 1, nothing happens when the row above the current row has no id in
            ' column 1.
            If m_intTblType = 1 Then
                If cfgTableData.Row > 1 Then
                    If cfgTableData(cfgTableData.Row - 1, 1) Is Nothing Then Exit Sub
                End If
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim str As String
            Select Case KeyCode
                Case Windows.Forms.Keys.C '复制操作
                    ' Columns 0 and 1 hold the row number and id, so the selection is clamped to
                    ' start at column 2, and Clip then gives the selected cells as tab- and
                    ' newline-separated text.
                    cfgTableData.Select(cfgTableData.Row, IIf(cfgTableData.Col < 2, 2, cfgTableData.Col), cfgTableData.RowSel, cfgTableData.ColSel, False)
                    Clipboard.SetDataObject(cfgTableData.Clip, False)
                Case Windows.Forms.Keys.X
                    Dim intRow1 As Integer
                    Dim intRow2 As Integer
                    Dim i As Integer
                    m_intCellChangeCause = 4
                    ' Puts the selection in order so that intRow1 is the top row and intRow2 the
                    ' bottom, whichever way it was dragged.
                    If cfgTableData.RowSel > cfgTableData.Row Then
                        intRow1 = cfgTableData.Row
                        intRow2 = cfgTableData.RowSel
                    Else
                        intRow1 = cfgTableData.RowSel
                        intRow2 = cfgTableData.Row
                    End If
                    ' Walks up from the bottom and drops trailing rows that have no id, stopping
                    ' at the first row that has one; rows 3 to 7 with ids only on 3 to 5 give
                    ' intRow2 = 5.
                    For i = intRow2 To intRow1 Step -1
                        If cfgTableData(i, 1) Is Nothing Then
                            intRow2 = intRow2 - 1
                        Else
                            Exit For
                        End If
                    Next
                    cfgTableData.Select(cfgTableData.Row, IIf(cfgTableData.Col < 2, 2, cfgTableData.Col), cfgTableData.RowSel, cfgTableData.ColSel, True)
                    Clipboard.SetDataObject(cfgTableData.Clip)
                    str = cfgTableData.Clip
                    ' Clearing Selection.Data empties the cut cells, so the text captured just
                    ' before is the undo's before-image and the now-empty Clip its after-image.
                    cfgTableData.Selection.Data = Nothing
                    Call Me.CopyPasteUndo(str, cfgTableData.Clip, intRow1, intRow2, True)
                    ' The cleared rows reach m_dtTable before totals are recomputed from them.
                    Call Me.PasteDataToDataTable(intRow1, intRow2)
                    ' The formula rows recalculated below reach the table as typed values do.
                    m_intCellChangeCause = 0
                    Dim j As Integer
                    ' Col and ColSel can be in either order, so Min and Max cover the selected
                    ' columns from left to right.
                    For j = Math.Min(cfgTableData.Col, cfgTableData.ColSel) To Math.Max(cfgTableData.Col, cfgTableData.ColSel)
                        If m_intTblType = 1 Then
                            Call Me.Autocaculate(Me.m_TBUID, j, cfgTableData)
                        Else
                            For i = intRow1 To intRow2
                                Call Me.Autocaculate(cfgTableData(i, 1), j, cfgTableData)
                            Next
                        End If
                    Next
                Case Windows.Forms.Keys.V

                    Dim cpData1 As IDataObject = Clipboard.GetDataObject
                    ' Only text on the clipboard is pasted, and anything else leaves the grid as
                    ' it is.
                    If cpData1.GetDataPresent(Type.GetType("System.String")) Then
                        Dim c1 As Integer  '列数
                        Dim r1 As Integer  '行数
                        Dim j As Integer
                        Dim m As Integer
                        Dim rc() As String
                        Dim rcdata() As String
                        m_intCellChangeCause = 4
                        str = cpData1.GetData(DataFormats.UnicodeText)
                        ' Trailing CR and LF are trimmed so a final newline does not count as an
                        ' extra row, and the column count comes from the first row only;
                        ' "1<tab>2<CR><LF>3<tab>4<CR><LF>" gives r1 = 2 and c1 = 2.
                        rc = str.TrimEnd(Chr(13), Chr(10)).Split(Chr(13))
                        r1 = rc.Length
                        If r1 > 0 Then
                            rcdata = rc(0).Split(Chr(9))
                            c1 = rcdata.Length
                        End If
                        '如row+r1 or c1 大于cfgtabledata的rows或cols时自动扩充行列
                        Dim intOldRows As Integer = cfgTableData.Rows.Count
                        If Me.m_intTblType = 1 Then
                            ' Type 1 tables grow to fit the paste: with Row 10, r1 = 3 and 12
                            ' rows, Rows.Count becomes 14, which leaves one spare row after the
                            ' pasted block.
                            If cfgTableData.Row + r1 >= cfgTableData.Rows.Count Then
                                cfgTableData.Rows.Count = cfgTableData.Row + r1 + 1
                            End If
                        End If
                        ' c1 becomes the last target column, clipped to the grid: Col 5 with 3
                        ' pasted columns in a 10-column grid gives 7, while Col 8 gives 9.
                        c1 = IIf(cfgTableData.Col + c1 >= cfgTableData.Cols.Count, cfgTableData.Cols.Count - 1, cfgTableData.Col + c1 - 1)
                        If Me.m_intTblType <> 1 Then
                            ' Other table types never add rows, so the target block stops at the
                            ' last grid row, and CanPaste then checks that block.
                            cfgTableData.Select(cfgTableData.Row, IIf(cfgTableData.Col < 2, 2, cfgTableData.Col), IIf((cfgTableData.Row + r1 - 1) < cfgTableData.Rows.Count - 1, cfgTableData.Row + r1 - 1, cfgTableData.Rows.Count - 1), c1, False)
                            If Me.CanPaste() = False Then
                                MessageBox.Show("粘贴范围内有不可覆盖区域！请重新选择粘贴范围", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                m_intCellChangeCause = 0
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            End If
                        Else
                            cfgTableData.Select(cfgTableData.Row, IIf(cfgTableData.Col < 2, 2, cfgTableData.Col), cfgTableData.Row + r1 - 1, c1, False)
                        End If
                        If Me.m_intTblType = 1 Then
                            ' The selection's current Clip is stored as the undo's before-text
                            ' ahead of the overwrite; type 1 passes the pasted row count and other
                            ' types pass 0.
                            Me.CopyPasteUndo(cfgTableData.Clip, str, cfgTableData.Row, r1, False)
                            cfgTableData.Clip = str
                            ' RowSel here is the last row of the selection made above, so only the
                            ' pasted rows are written to the table.
                            Me.PasteDataToDataTable(cfgTableData.Row, cfgTableData.RowSel)
                        Else
                            Me.CopyPasteUndo(cfgTableData.Clip, str, cfgTableData.Row, 0, False)
                            cfgTableData.Clip = str
                            Me.PasteDataToDataTable(cfgTableData.Row, cfgTableData.RowSel)
                        End If
                        m_intCellChangeCause = 0
                        ' Totals are recalculated per column, and the formula rows they write reach
                        ' the table as typed values do. Type 1 uses the table id once per
                        ' column, and other types use each row's id.
                        For m = cfgTableData.Col To cfgTableData.ColSel
                            If m_intTblType = 1 Then
                                Call Me.Autocaculate(Me.m_TBUID, m, cfgTableData)
                            Else
                                For j = cfgTableData.Row To cfgTableData.RowSel
                                    Call Me.Autocaculate(cfgTableData(j, 1), m, cfgTableData)
                                Next
                            End If
                        Next
                        ' Collapses the selection back to the single top-left cell of the pasted
                        ' block.
                        cfgTableData.Select(cfgTableData.Row, cfgTableData.Col, False)
                    End If

            End Select
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            m_intCellChangeCause = 0
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the current selection cell by cell against header row 0. Rows whose id equals one of
    ''' the three special row ids may only take a paste in the column headed 期末残余价值, and every other
    ''' row may not touch that column or the one headed 以后年度. The first cell that breaks this
    ''' returns False.
    ''' </summary>
    Private Function CanPaste() As Boolean
        Dim i As Integer
        Dim j As Integer
        For i = cfgTableData.Row To cfgTableData.RowSel
            If Me.m_RowQMCZBXJZID.Equals(cfgTableData(i, 1)) OrElse Me.m_RowYYZCBXJZID.Equals(cfgTableData(i, 1)) OrElse Me.m_RowFJYXZCBXID.Equals(cfgTableData(i, 1)) Then
                For j = cfgTableData.Col To cfgTableData.ColSel
                    If cfgTableData(0, j) <> "期末残余价值" Then
                        Return False
                    End If
                Next
            Else
                For j = cfgTableData.Col To cfgTableData.ColSel
                    If cfgTableData(0, j) = "以后年度" OrElse cfgTableData(0, j) = "期末残余价值" Then
                        Return False
                    End If
                Next
            End If
        Next
        Return True
    End Function

    '查找和替换
    Private Sub FindAndReplace(ByVal bReplace As Boolean)
        Dim objMain As frmMain

        ' Find and replace runs in a form that the MDI parent creates for this child form.
        objMain = Me.MdiParent
        objMain.CreateFindForm(Me, bReplace)

    End Sub
    ''' <summary>
    ''' Inserts a grid row at iRow and a matching DataTable row flagged DB_DATASOURCE_MEMROW, linked
    ''' through a new GUID held both in grid column 1 and in COSRowID.
    ''' </summary>
    Private Sub AddNewMemRow(ByVal iRow As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim objRow As DataRow
        Dim cs As C1.Win.C1FlexGrid.CellStyle
        cfgTableData.Rows.Insert(iRow)
        cfgTableData(iRow, 0) = Me.GetCurRowNo(iRow)
        ' Renumbers the rows below: subtotal rows are skipped, and only rows with a positive
        ' number (or row 1) go up by one, so blank trailing rows stay unnumbered. The last grid
        ' row is not visited.
        For i = iRow + 1 To cfgTableData.Rows.Count - 2
            If CString(cfgTableData(i, 0), "") <> TEXT_SUBTOTAL Then
                If CInteger(cfgTableData(i, 0), 0) > 0 OrElse i = 1 Then
                    cfgTableData(i, 0) = CInteger(cfgTableData(i, 0), 0) + 1
                End If
            End If
        Next
        objRow = Me.m_dtTable.NewRow
        objRow("COSRowID") = System.Guid.NewGuid
        objRow("COSRowNo") = iRow
        Me.cfgTableData(iRow, 1) = objRow("COSRowID")
        objRow("COSDataSource") = DB_DATASOURCE_MEMROW
        cs = cfgTableData.Styles("MemRow")
        ' Column 0 keeps its own style, and columns 1 onwards take the MemRow style.
        For j = 1 To cfgTableData.Cols.Count - 1
            cfgTableData.SetCellStyle(iRow, j, cs)
        Next
        Me.m_dtTable.Rows.Add(objRow)

    End Sub
    ''' <summary>
    ''' Inserts a data row at iRow that joins the subtotal group of the row it is inserted at. For a
    ''' subtotal row the group number is read from its column 1, otherwise from the ReSubTotal of
    ''' that row's DataTable record. A nonzero group gives the new row a ReSubTotal, an entry in
    ''' m_RowSubTotal and the SubTotalRow style.
    ''' </summary>
    Private Sub AddNewDataRow(ByVal iRow As Integer)
        Dim objParentRow As DataRow
        Dim objRow As DataRow
        Dim objView As DataView
        Dim i As Integer
        Dim j As Integer
        Dim iSubTotal As Integer

        If CString(cfgTableData(iRow, 0), "") = TEXT_SUBTOTAL Then
            iSubTotal = CInteger(cfgTableData(iRow, 1), 0)
        Else
            If Not cfgTableData(iRow, 1) Is Nothing Then
                objParentRow = Me.m_dtTable.Rows.Find(cfgTableData(iRow, 1))
                If Not objParentRow Is Nothing Then
                    If CInteger(objParentRow("ReSubTotal"), 0) > 0 Then
                        iSubTotal = CInteger(objParentRow("ReSubTotal"), 0)
                    End If
                End If
            End If
        End If

        ' The group lookup has to come before Insert, because Insert pushes the old row at iRow
        ' down by one.
        cfgTableData.Rows.Insert(iRow)
        cfgTableData.AllowEditing = True
        cfgTableData(iRow, 0) = Me.GetCurRowNo(iRow)
        For i = iRow + 1 To cfgTableData.Rows.Count - 2
            If CString(cfgTableData(i, 0), "") <> TEXT_SUBTOTAL Then
                If CInteger(cfgTableData(i, 0), 0) > 0 OrElse i = 1 Then
                    cfgTableData(i, 0) = CInteger(cfgTableData(i, 0), 0) + 1
                End If
            End If
        Next
        objRow = Me.m_dtTable.NewRow
        objRow("RowID") = System.Guid.NewGuid
        objRow("RowNo") = iRow
        Me.cfgTableData(iRow, 1) = objRow("RowID")
        If iSubTotal > 0 Then
            objRow("ReSubTotal") = iSubTotal

            Me.AddToSubTotalCollection(cfgTableData.Rows(iRow), iSubTotal, Me.cfgTableData(iRow, 1))

            Dim cs As C1.Win.C1FlexGrid.CellStyle
            cs = cfgTableData.Styles("SubTotalRow")
            For j = 1 To cfgTableData.Cols.Count - 1
                cfgTableData.SetCellStyle(iRow, j, cs)
            Next
        End If

        Me.m_dtTable.Rows.Add(objRow)
        objView = Me.m_dtTable.DefaultView
        ' When the table's default view holds fewer records than DEFAULT_ROWS_COUNT, the grid row
        ' count is set to DEFAULT_ROWS_COUNT.
        If objView.Count < DEFAULT_ROWS_COUNT Then
            cfgTableData.Rows.Count = DEFAULT_ROWS_COUNT
        End If
    End Sub
    ''' <summary>
    ''' Deletes one grid row and records it in m_structUndo, and a row with no id is ignored. A row
    ''' whose id is not found in m_dtTable is handled only when it is a subtotal row, which
    ''' RemoveSubTotal drops under undo index 5. A data row adds one to intDataRow, saves its cell
    ''' text under undo index 6, and leaves its subtotal group first.
    ''' </summary>
    Private Sub DelRow(ByVal intRow As Integer, ByRef intDataRow As Integer)
        Dim i As Integer
        Dim objCFT As DataRow
        Dim intOldEndRow As Integer
        Dim intOldStartRow As Integer
        If Me.cfgTableData(intRow, 1) Is Nothing Then Exit Sub
        objCFT = Me.m_dtTable.Rows.Find(Me.cfgTableData(intRow, 1))
        If objCFT Is Nothing Then
            If CString(cfgTableData(intRow, 0), "") = TEXT_SUBTOTAL Then
                Me.RemoveSubTotal(CInteger(cfgTableData(intRow, 1), 0), Nothing, False, intOldEndRow, intOldStartRow)
                Me.m_structUndo.intRow = intOldStartRow
                Me.m_structUndo.intRowSel = intOldEndRow
                Me.m_structUndo.intIndex = 5
            End If
        Else
            intDataRow = intDataRow + 1
            Me.m_structUndo.intRow = intRow
            Me.m_structUndo.intIndex = 6

            ' Selecting columns 2 to the last makes Clip the row's text, which is kept for
            ' restoring the row on undo.
            Me.cfgTableData.Select(intRow, 2, intRow, Me.cfgTableData.Cols.Count - 1, False)
            Me.m_structUndo.strTextBef = Me.cfgTableData.Clip  '保存单元格的原值

            If CInteger(objCFT("ReSubTotal"), 0) <> 0 Then
                Me.RemoveSubTotal(CInteger(objCFT("ReSubTotal"), 0), objCFT("RowID"), False, intOldEndRow, intOldStartRow)
                If intOldStartRow > 0 AndAlso intOldEndRow > 0 Then

                    '记录小计行位置，用于撤消时重新创建小计。
                    intOldEndRow = IIf(intRow > intOldEndRow, intRow, intOldEndRow)
                    intOldStartRow = IIf(intRow > intOldStartRow, intOldStartRow, intRow)

                    Me.m_structUndo.objInfection1 = intOldStartRow
                    Me.m_structUndo.objInfection2 = intOldEndRow
                    Me.m_structUndo.intInfection = 5 '删除小计操作
                End If
            End If

            ' The DataRow is marked deleted and then the grid row is removed, and a grid left with
            ' fewer than 3 rows is set to 2.
            objCFT.Delete()
            Me.cfgTableData.RemoveItem(intRow)
            If Me.cfgTableData.Rows.Count < 3 Then
                Me.cfgTableData.Rows.Count = 2
            End If

            ' Type 1 totals are recomputed for every column from 2 with the change cause cleared,
            ' and the caller's cause is then restored.
            If Me.m_intTblType = 1 Then
                Dim intOldCause As Integer
                intOldCause = Me.m_intCellChangeCause
                Me.m_intCellChangeCause = 0
                For i = 2 To Me.cfgTableData.Cols.Count - 1
                    Me.Autocaculate(Me.m_TBUID, i, Me.cfgTableData)
                Next
                Me.m_intCellChangeCause = intOldCause
            End If
        End If
    End Sub
    ''' <summary>
    ''' Groups rows intStartRow to intendrow under a new number, one above the largest ReSubTotal in
    ''' the table. Rows without a DataTable record are skipped, while the rest get the number, the
    ''' SubTotalRow style and an m_RowSubTotal entry, and a total row is then inserted below the
    ''' range.
    ''' </summary>
    Private Sub AddNewSubTotal(ByVal intStartRow As Integer, ByVal intendrow As Integer)
        Dim i As Integer
        Dim j As Integer

        Dim intSubTotal As Integer
        intSubTotal = GetMaxSubTotal() + 1
        Dim objRow As DataRow
        Dim cs As C1.Win.C1FlexGrid.CellStyle
        For i = intStartRow To intendrow
            objRow = Me.m_dtTable.Rows.Find(Me.cfgTableData(i, 1))
            If Not objRow Is Nothing Then
                objRow("ReSubTotal") = intSubTotal
                cs = cfgTableData.Styles("SubTotalRow")
                For j = 1 To cfgTableData.Cols.Count - 1
                    cfgTableData.SetCellStyle(i, j, cs)
                Next
                Me.AddToSubTotalCollection(cfgTableData.Rows(i), intSubTotal, Me.cfgTableData(i, 1))
            End If
        Next

        Me.CreatSubTotal(intSubTotal, intStartRow, intendrow)


    End Sub
    ''' <summary>
    ''' Inserts a read-only total row just after intEndRow, using change cause 6 while it writes and
    ''' restoring the earlier value at the end.
    ''' </summary>
    Private Sub CreatSubTotal(ByVal intSubTotal As Integer, ByVal intStartRow As Integer, ByVal intEndRow As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim ldblTotal As Double
        Dim intOldCause As Integer
        '修正生成小计时触发单元格更新事件的bug
        intOldCause = Me.m_intCellChangeCause
        Me.m_intCellChangeCause = 6
        Me.cfgTableData.Rows.Insert(intEndRow + 1)
        Dim c1 As C1.Win.C1FlexGrid.Column
        Dim cs As C1.Win.C1FlexGrid.CellStyle
        cs = cfgTableData.Styles("TotalRow")
        For i = 2 To Me.cfgTableData.Cols.Count - 1
            c1 = Me.cfgTableData.Cols(i)
            ldblTotal = 0
            ' Column 2 gets only the style, and from column 3 on each cell holds the sum over the
            ' range, so 10, 20 and 5 give 35.
            If i > 2 Then  '第一列不放合并金额
                For j = intStartRow To intEndRow
                    ldblTotal = ldblTotal + CDbl(Me.cfgTableData(j, i))
                Next
                Me.cfgTableData(intEndRow + 1, i) = ldblTotal
            End If
            Me.cfgTableData.SetCellStyle(intEndRow + 1, i, cs)
        Next

        ' The total row is registered with a Nothing RowGuid, and its column 1 holds the group
        ' number instead of a GUID; with TEXT_SUBTOTAL in column 0, this is how DelRow and
        ' AddNewDataRow recognise it.
        Me.AddToSubTotalCollection(Me.cfgTableData.Rows(intEndRow + 1), intSubTotal, Nothing)
        Me.cfgTableData(intEndRow + 1, 1) = intSubTotal
        Me.cfgTableData(intEndRow + 1, 0) = TEXT_SUBTOTAL
        cfgTableData.Rows(intEndRow + 1).AllowEditing = False
        Me.m_intCellChangeCause = intOldCause
    End Sub
    ''' <summary>
    ''' Appends one entry to m_RowSubTotal without checking for duplicates.
    ''' </summary>
    Private Sub AddToSubTotalCollection(ByVal C1Row As C1.Win.C1FlexGrid.Row, ByVal intSubTotal As Integer, ByVal RowGuid As Object)
        Dim objSubTotal As StructSubTotal
        objSubTotal.C1Row = C1Row
        objSubTotal.intSubTotal = intSubTotal
        objSubTotal.RowGuid = RowGuid
        Me.m_RowSubTotal.Add(objSubTotal)
    End Sub
    ''' <summary>
    ''' Sorts a new view of m_dtTable by ReSubTotal in descending order and reads the first value,
    ''' giving 0 when the view is empty or that value does not convert.
    ''' </summary>
    Private Function GetMaxSubTotal() As Integer
        Dim objView As DataView
        objView = New DataView(Me.m_dtTable)
        objView.Sort = "ReSubTotal DESC"
        If objView.Count > 0 Then
            Return CInteger(objView(0)("ReSubTotal"), 0)
        Else
            Return 0
        End If
    End Function
End Class
