' Handles Ctrl+C, Ctrl+X and Ctrl+V on the cfgTableData grid, and the row-level edits around it:
' inserting ordinary and memo rows, deleting rows, and building subtotal groups. Each grid row is
' linked to a DataRow of m_dtTable through the ID held in column 1, while column 0 holds the
' displayed row number or TEXT_SUBTOTAL. Cut and paste change the grid, record undo state through
' CopyPasteUndo, and copy values into the table through PasteDataToDataTable; Autocaculate then
' recomputes the affected columns. m_intCellChangeCause is shared state naming the kind of change
' in progress, so routines set it before their edits and reset or restore it afterwards. Subtotal
' groups are tracked both by ReSubTotal on the DataRows and by entries in m_RowSubTotal.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports C1.Win.C1FlexGrid.Design
Imports C1.Win.C1Command
Imports C1.Win.C1Report
Imports C1.Win.C1Input
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports adodb


Partial Public Class FrmReceiptData
    Inherits FrmMdiChild

                    '2为修改，4为粘贴，5为删除，6为插入，7为合并，8为分解，100为刷新 12为更改期初累计折旧 13为更改期初减值准备

    '表格撤消重作用的变量

    '预算类随机指标表的三个固定行

    Private Sub CopyAndPaste(ByVal KeyCode As Windows.Forms.Keys)
        '主要功能：copy、paste
        Dim iPastedColumnCount As Integer       '粘贴内存中列的个数
        Dim iPastedRowCount As Integer          '粘贴内存中行的个数
        Dim str() As String
        Dim strPastedData As String

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim intRowCount As Integer

        Dim intEndRow As Integer
        Dim intStartRowIndex As Integer

        Dim rng As CellRange
        Dim iData As System.Windows.Forms.IDataObject
        Try
            ' For table type 1, when the row above the current row has nothing in column 1, every
            ' key is ignored, so data cannot be placed beyond the first empty row.
            If m_intTblType = 1 Then
                If cfgTableData.Row > 1 Then   '可以制定第一行能贴
                    If cfgTableData.Item(cfgTableData.Row - 1, 1) Is Nothing Then
                        Exit Sub
                    End If
                End If
            End If
            Me.Cursor = Cursors.WaitCursor

            Select Case KeyCode
                Case Keys.C '复制
                    ' Copy never includes columns 0 and 1 (row number and row ID), because the
                    ' selection starts at column 2 at the earliest.
                    cfgTableData.Select(cfgTableData.Row, IIf(cfgTableData.Col < 2, 2, cfgTableData.Col), cfgTableData.RowSel, cfgTableData.ColSel, False)
                    Windows.Forms.Clipboard.SetDataObject(cfgTableData.Clip, False)
                Case Keys.X '剪切
                    ' Cut records its changes as paste (4). The cause is reset to 0 before the
                    ' recalculation, so the formula rows it writes reach the table as typed values do.
                    m_intCellChangeCause = 4 '以前是5
                    ' Despite their names, intEndRow receives the upper (smaller) row index and
                    ' intStartRowIndex the lower (larger) one, so the range runs from intEndRow to
                    ' intStartRowIndex.
                    If cfgTableData.RowSel > cfgTableData.Row Then
                        intEndRow = cfgTableData.Row
                        intStartRowIndex = cfgTableData.RowSel
                    Else
                        intEndRow = cfgTableData.RowSel
                        intStartRowIndex = cfgTableData.Row
                    End If

                    ' Trims rows with no ID in column 1 off the bottom of the range, stopping at
                    ' the first row that has one; e.g. rows 3 to 6 with rows 5 and 6 empty leave
                    ' the range 3 to 4. The For bounds are fixed when the loop starts, so lowering
                    ' intStartRowIndex inside it does not change the iterations.
                    For k = intStartRowIndex To intEndRow Step -1
                        If cfgTableData.Item(k, 1) Is Nothing Then intStartRowIndex = intStartRowIndex - 1 Else Exit For
                    Next k

                    '要考虑小计行的问题
                    cfgTableData.Select(cfgTableData.Row, IIf(cfgTableData.Col < 2, 2, cfgTableData.Col), cfgTableData.RowSel, cfgTableData.ColSel, True)
                    Windows.Forms.Clipboard.SetDataObject(cfgTableData.Clip)
                    ' The clip is read before the cells are cleared, so CopyPasteUndo receives the
                    ' text before the cut as its first argument and the cleared block's Clip as
                    ' its second.
                    strPastedData = cfgTableData.Clip
                    rng = cfgTableData.Selection
                    rng.Data = Nothing
                    CopyPasteUndo(strPastedData, cfgTableData.Clip, intEndRow, intStartRowIndex, True)
                    PasteDataToDataTable(intEndRow, intStartRowIndex)
                    m_intCellChangeCause = 0

                    ' Recalculation walks every selected column: for table type 1 it runs once per
                    ' column, keyed by m_TBUID; otherwise it runs once per cell over the trimmed
                    ' row range, using each row's ID from column 1.
                    For i = Math.Min(cfgTableData.Col, cfgTableData.ColSel) To Math.Max(cfgTableData.Col, cfgTableData.ColSel)  '一列计算
                        If m_intTblType = 1 Then
                            Autocaculate(m_TBUID, i, cfgTableData)    '添加预算相关的自动计算
                        Else
                            For j = intEndRow To intStartRowIndex
                                Autocaculate(cfgTableData.Item(j, 1), i, cfgTableData)
                            Next j
                        End If
                    Next i

                Case Keys.V '粘贴
                    iData = Windows.Forms.Clipboard.GetDataObject  '  iData 包含了粘贴内存中的数据
                    ' Only text on the clipboard is pasted; any other format leaves the grid
                    ' unchanged.
                    If iData.GetDataPresent(System.Type.GetType("System.String")) Then  '判断粘贴内存数据的类型是否是string类型
                        m_intCellChangeCause = 4
                        strPastedData = iData.GetData(DataFormats.UnicodeText)
                        ' Rows are split on CR after trailing CR/LF characters are removed, so
                        ' every row after the first may keep a leading LF; e.g. "a<tab>b CRLF
                        ' c<tab>d CRLF" gives two rows of two columns. The column count is taken
                        ' from the first row only.
                        str = strPastedData.TrimEnd(Chr(13), Chr(10)).Split(Chr(13))      '按行分解粘贴内存中的数据，每一个数组成员对应一个行
                        iPastedRowCount = str.Length
                        If iPastedRowCount > 0 Then
                            iPastedColumnCount = str(0).Split(Chr(9)).Length    '按列分解粘贴内存中第一行的数据，从而得到内存中列的个数
                        End If
                        intRowCount = cfgTableData.Rows.Count
                        ' For table type 1 the grid is grown so that the pasted rows fit with one
                        ' spare row after them; e.g. Row 10 with 5 pasted rows and 12 grid rows
                        ' sets Rows.Count to 16.
                        If m_intTblType = 1 Then
                            If cfgTableData.Row + iPastedRowCount >= cfgTableData.Rows.Count Then
                                cfgTableData.Rows.Count = cfgTableData.Row + iPastedRowCount + 1
                            End If
                        End If
                        ' iPastedColumnCount becomes the last target column index, clamped to the
                        ' grid's last column; e.g. Col 3 with 2 pasted columns and 10 grid columns
                        ' gives 4, while Col 8 with 3 pasted columns gives 9.
                        iPastedColumnCount = IIf(cfgTableData.Col + iPastedColumnCount >= cfgTableData.Cols.Count, cfgTableData.Cols.Count - 1, cfgTableData.Col + iPastedColumnCount - 1)
                        If m_intTblType <> 1 Then
                            ' Other table types do not grow the grid: target rows are cut off at
                            ' the last grid row, and CanPaste checks the selected block against
                            ' protected columns before anything is written. On refusal, only the
                            ' cursor is reset.
                            cfgTableData.Select(cfgTableData.Row, IIf(cfgTableData.Col < 2, 2, cfgTableData.Col), IIf(cfgTableData.Row + iPastedRowCount - 1 < cfgTableData.Rows.Count - 1, cfgTableData.Row + iPastedRowCount - 1, cfgTableData.Rows.Count - 1), iPastedColumnCount, False)
                            If CanPaste() = False Then
                                MessageBox.Show("粘贴范围内有不可覆盖区域！请重新选择粘贴范围", "提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            End If
                        Else
                            cfgTableData.Select(cfgTableData.Row, IIf(cfgTableData.Col < 2, 2, cfgTableData.Col), cfgTableData.Row + iPastedRowCount - 1, iPastedColumnCount, False)
                        End If

                        If m_intTblType = 1 Then
                            ' Undo receives the overwritten block's text and the new text; table
                            ' type 1 also passes the pasted row count, while other types pass 0.
                            ' Assigning Clip writes the text into the selected block, which
                            ' PasteDataToDataTable then copies into m_dtTable for rows Row to
                            ' RowSel.
                            CopyPasteUndo(cfgTableData.Clip, strPastedData, cfgTableData.Row, iPastedRowCount, False)
                            cfgTableData.Clip = strPastedData
                            PasteDataToDataTable(cfgTableData.Row, cfgTableData.RowSel)
                        Else
                            CopyPasteUndo(cfgTableData.Clip, strPastedData, cfgTableData.Row, 0, False)
                            cfgTableData.Clip = strPastedData
                            PasteDataToDataTable(cfgTableData.Row, cfgTableData.RowSel)
                        End If
                        ' The formula rows recalculated below reach the table as typed values do.
                        m_intCellChangeCause = 0
                        For i = cfgTableData.Col To cfgTableData.ColSel
                            If m_intTblType = 1 Then
                                Autocaculate(m_TBUID, i, cfgTableData)    '添加预算相关的自动计算
                            Else

                                For j = cfgTableData.Row To cfgTableData.RowSel
                                    Autocaculate(cfgTableData.Item(j, 1), i, cfgTableData)
                                Next j
                            End If
                        Next i
                        ' Collapses the selection back to the anchor cell once recalculation is
                        ' done.
                        cfgTableData.Select(cfgTableData.Row, cfgTableData.Col, False)
                    End If

            End Select
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Clearing the cause here keeps a failed cut or paste from leaving later cell edits
            ' marked as pastes.
            m_intCellChangeCause = 0
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    
    ''' <summary>
    ''' Checks each row of the current selection. Rows whose ID matches m_RowQMCZBXJZID,
    ''' m_RowYYZCBXJZID or m_RowFJYXZCBXID may only be written in columns headed "期末残余价值", and every
    ''' other row may not be written in columns headed "以后年度" or "期末残余价值". Headers are read from row
    ''' 0, and the check returns False at the first conflict.
    ''' </summary>
    Private Function CanPaste() As Boolean
        Dim minrow, maxrow As Integer
        Dim mincol, maxcol As Integer
        For minrow = cfgTableData.Row To cfgTableData.RowSel
            If m_RowQMCZBXJZID.Equals(cfgTableData.Item(minrow, 1)) OrElse m_RowYYZCBXJZID.Equals(cfgTableData.Item(minrow, 1)) OrElse m_RowFJYXZCBXID.Equals(cfgTableData.Item(minrow, 1)) Then
                For mincol = cfgTableData.Col To cfgTableData.ColSel
                    If cfgTableData.Item(0, mincol) <> "期末残余价值" Then
                        Return False
                    End If
                Next
            Else
                For mincol = cfgTableData.Col To cfgTableData.ColSel
                    If cfgTableData.Item(0, mincol) = "以后年度" OrElse cfgTableData.Item(0, mincol) = "期末残余价值" Then
                        Return False
                    End If

                Next
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Asks the MDI parent to open the find dialog, or the replace dialog when bReplace is True;
    ''' the form must be hosted in a frmMain.
    ''' </summary>
    Private Sub FindAndReplace(ByVal bReplace As Boolean)
        Dim frmParent As frmMain
        frmParent = MdiParent
        frmParent.CreateFindForm(Me, bReplace)
    End Sub
    ''' <summary>
    ''' Inserts a grid row at iRow and a matching memo-source row in m_dtTable. The two are linked
    ''' through the new GUID written into both COSRowID and grid column 1.
    ''' </summary>
    Private Sub AddNewMemRow(ByVal iRow As Integer) '新增加了一行
        Dim drNew As DataRow
        Dim i As Integer
        Dim j As Integer

        cfgTableData.Rows.Insert(iRow)
        cfgTableData.Item(iRow, 0) = GetCurRowNo(iRow)
        ' Renumbers the rows below the insertion point, leaving the last grid row, subtotal rows
        ' and rows without a positive number untouched; grid row 1 is bumped even when its number
        ' is 0 or blank. E.g. rows numbered 3, 4, subtotal, 5 below the insertion become 4, 5,
        ' subtotal, 6.
        For i = iRow + 1 To cfgTableData.Rows.Count - 2
            If CString(cfgTableData.Item(i, 0), "") <> TEXT_SUBTOTAL Then  '如果不是小计行，行号加1
                If CInteger(cfgTableData.Item(i, 0), 0) > 0 OrElse i = 1 Then
                    cfgTableData.Item(i, 0) = CInteger(cfgTableData.Item(i, 0), 0) + 1
                End If
            End If
        Next i
        drNew = m_dtTable.NewRow()
        drNew("COSRowID") = System.Guid.NewGuid
        ' COSRowNo holds the grid index iRow, not the displayed number from GetCurRowNo.
        drNew("COSRowNo") = iRow
        cfgTableData.Item(iRow, 1) = drNew("COSRowID")
        drNew("COSDataSource") = DB_DATASOURCE_MEMROW
        Dim defaultStyle2 As CellStyle = cfgTableData.Styles.Item("MemRow")
        For j = 1 To cfgTableData.Cols.Count - 1
            cfgTableData.SetCellStyle(iRow, j, defaultStyle2)
        Next j
        ' The row reaches m_dtTable only after its ID and style have been set on the grid.
        m_dtTable.Rows.Add(drNew)
    End Sub

    ''' <summary>
    ''' Inserts an ordinary data row at iRow. When the row being pushed down belongs to a subtotal
    ''' group, or is that group's subtotal row, the new row joins the same group.
    ''' </summary>
    Private Sub AddNewDataRow(ByVal iRow As Integer)
        '新增加了一行
        Dim drNew As DataRow
        Dim drPushedDown As DataRow
        Dim i As Integer
        Dim j As Integer

        Dim dvTemp As DataView
        Dim intSubTotal As Integer

        ' A subtotal row keeps its group number in column 1, as written by CreatSubTotal. A data
        ' row's group comes from the ReSubTotal field of the DataRow found by the ID in column 1,
        ' and only a positive value counts as grouped.
        If CString(cfgTableData.Item(iRow, 0), "") = TEXT_SUBTOTAL Then
            intSubTotal = CInteger(cfgTableData.Item(iRow, 1), 0)

        Else
            If Not cfgTableData.Item(iRow, 1) Is Nothing Then
                drPushedDown = m_dtTable.Rows.Find(cfgTableData.Item(iRow, 1))
                If drPushedDown Is Nothing Then
                Else
                    If CInteger(drPushedDown("ReSubTotal"), 0) > 0 Then
                        intSubTotal = CInteger(drPushedDown("ReSubTotal"), 0)
                    End If
                End If
            End If
        End If
        cfgTableData.Rows.Insert(iRow)
        cfgTableData.AllowEditing = True
        cfgTableData.Item(iRow, 0) = GetCurRowNo(iRow)
        For i = iRow + 1 To cfgTableData.Rows.Count - 2
            If CString(cfgTableData.Item(i, 0), "") <> TEXT_SUBTOTAL Then  '如果不是小计行，行号加1
                If CInteger(cfgTableData.Item(i, 0), 0) > 0 OrElse i = 1 Then
                    cfgTableData.Item(i, 0) = CInteger(cfgTableData.Item(i, 0), 0) + 1
                End If
            End If
        Next i
        drNew = m_dtTable.NewRow()
        drNew("RowID") = System.Guid.NewGuid
        drNew("RowNo") = iRow
        cfgTableData.Item(iRow, 1) = drNew("RowID")

        ' A grouped new row gets ReSubTotal, an m_RowSubTotal entry carrying its ID, and the
        ' SubTotalRow style on columns 1 onward.
        If intSubTotal > 0 Then
            drNew("ReSubTotal") = intSubTotal
            AddToSubTotalCollection(cfgTableData.Rows(iRow), intSubTotal, cfgTableData.Item(iRow, 1))

            Dim defaultStyle2 As CellStyle = cfgTableData.Styles.Item("SubTotalRow")
            For j = 1 To cfgTableData.Cols.Count - 1
                cfgTableData.SetCellStyle(iRow, j, defaultStyle2)
            Next j
        End If

        m_dtTable.Rows.Add(drNew)

        dvTemp = m_dtTable.DefaultView

        ' If the table's default view holds fewer rows than DEFAULT_ROWS_COUNT, the grid's row
        ' count is reset to that constant.
        If dvTemp.Count < DEFAULT_ROWS_COUNT Then cfgTableData.Rows.Count = DEFAULT_ROWS_COUNT
    End Sub

    ''' <summary>
    ''' Deletes grid row intRow together with its DataRow and fills m_structUndo. intDataRow is a
    ''' caller-side counter, raised only when a data row is removed, and rows with nothing in column
    ''' 1 are skipped.
    ''' </summary>
    Private Sub DelRow(ByVal intRow As Integer, ByRef intDataRow As Integer)
        Dim drSelect As DataRow
        Dim i As Integer
        Dim starttemp As Integer
        Dim Endtemp As Integer

        If cfgTableData.Item(intRow, 1) Is Nothing Then Exit Sub
        drSelect = m_dtTable.Rows.Find(cfgTableData.Item(intRow, 1))

        ' A row not found in m_dtTable is handled only when column 0 marks it as a subtotal row.
        ' In that case the group is dissolved through RemoveSubTotal with no row ID, and the undo
        ' record stores Endtemp in intRow and starttemp in intRowSel, with index 5.
        If drSelect Is Nothing Then
            If CString(cfgTableData.Item(intRow, 0), "") = TEXT_SUBTOTAL Then
                RemoveSubTotal(CInteger(cfgTableData.Item(intRow, 1), 0), Nothing, False, starttemp, Endtemp)
                m_structUndo.intRow = Endtemp
                m_structUndo.intRowSel = starttemp
                m_structUndo.intIndex = 5
            End If
        Else
            intDataRow = intDataRow + 1
            m_structUndo.intRow = intRow
            m_structUndo.intIndex = 6
            ' The row's values from column 2 onward are captured as Clip text before deletion,
            ' alongside undo index 6.
            cfgTableData.Select(intRow, 2, intRow, cfgTableData.Cols.Count - 1, False)
            m_structUndo.strTextBef = cfgTableData.Clip
            If CInteger(drSelect("ReSubTotal"), 0) <> 0 Then
                RemoveSubTotal(CInteger(drSelect("ReSubTotal"), 0), drSelect("RowID"), False, starttemp, Endtemp)
                ' Only when both bounds are above 0 are they clamped against intRow and stored as
                ' the affected range with intInfection 5; e.g. starttemp 4, Endtemp 8 and intRow 6
                ' give 6 and 6, while intRow 3 gives 4 and 3.
                If Endtemp > 0 AndAlso starttemp > 0 Then
                    starttemp = IIf(intRow > starttemp, intRow, starttemp)
                    Endtemp = IIf(intRow > Endtemp, Endtemp, intRow)
                    m_structUndo.objInfection1 = Endtemp
                    m_structUndo.objInfection2 = starttemp
                    m_structUndo.intInfection = 5
                End If
            End If

            ' DataRow.Delete marks the row deleted, or drops it if it was newly added, before the
            ' grid row is removed; afterwards the grid keeps at least two rows.
            drSelect.Delete()
            cfgTableData.RemoveItem(intRow)
            If cfgTableData.Rows.Count < 3 Then cfgTableData.Rows.Count = 2

            If m_intTblType = 1 Then
                Dim intceTemp As Integer
                ' The change cause is cleared to 0 during recalculation and restored afterwards.
                intceTemp = m_intCellChangeCause
                m_intCellChangeCause = 0
                For i = 2 To cfgTableData.Cols.Count - 1
                    Autocaculate(m_TBUID, i, cfgTableData)
                Next i
                m_intCellChangeCause = intceTemp
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a new subtotal group over grid rows intStartRow to intendrow. Each row with a
    ''' DataRow gets the next free group number in ReSubTotal, the SubTotalRow style and an
    ''' m_RowSubTotal entry, and CreatSubTotal then adds the summary row below them. Rows without a
    ''' matching DataRow stay out of the group but are still counted in the sums.
    ''' </summary>
    Private Sub AddNewSubTotal(ByVal intStartRow As Integer, ByVal intendrow As Integer)
        Dim drTemp As DataRow
        Dim i As Integer
        Dim j As Integer

        Dim intSubTotal As Integer

        ' Only the highest number in use is consulted; e.g. existing groups 1 and 3 give group 4.
        intSubTotal = GetMaxSubTotal() + 1


        For i = intStartRow To intendrow
            drTemp = m_dtTable.Rows.Find(cfgTableData.Item(i, 1))
            If Not drTemp Is Nothing Then
                drTemp("ReSubTotal") = intSubTotal
                Dim defaultStyle2 As CellStyle = cfgTableData.Styles.Item("SubTotalRow")
                For j = 1 To cfgTableData.Cols.Count - 1
                    cfgTableData.SetCellStyle(i, j, defaultStyle2)
                Next j
                AddToSubTotalCollection(cfgTableData.Rows(i), intSubTotal, cfgTableData.Item(i, 1))
            End If
        Next i
        CreatSubTotal(intSubTotal, intStartRow, intendrow)
    End Sub

    ''' <summary>
    ''' Inserts the summary row directly after intEndRow and fills it with the column sums of
    ''' intStartRow to intEndRow. The cause is set to 6 while these cells are written and restored
    ''' afterwards.
    ''' </summary>
    Private Sub CreatSubTotal(ByVal intSubTotal As Integer, ByVal intStartRow As Integer, ByVal intEndRow As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim dblTemp As Double
        Dim intTemp As Integer

        intTemp = m_intCellChangeCause
        m_intCellChangeCause = 6

        cfgTableData.Rows.Insert(intEndRow + 1)
        Dim defaultStyle3 As CellStyle = cfgTableData.Styles.Item("TotalRow")
        Dim colTemp As Column
        For j = 2 To cfgTableData.Cols.Count - 1
            colTemp = cfgTableData.Cols(j)
            dblTemp = 0

            If j > 2 Then '第二列的序号列不用处理
                For i = intStartRow To intEndRow
                    ' CDbl turns an empty cell into 0 but throws on text that is not a number;
                    ' e.g. 10, 20 and 5 in column 4 write 35 into the summary row.
                    dblTemp = dblTemp + CDbl(cfgTableData.Item(i, j))
                Next i
                cfgTableData.Item(intEndRow + 1, j) = dblTemp
            End If
            cfgTableData.SetCellStyle(intEndRow + 1, j, defaultStyle3)
        Next j
        ' The summary row is registered with no ID. Column 1 holds the group number and column 0
        ' holds TEXT_SUBTOTAL, which is how AddNewDataRow and DelRow recognise it, and the row is
        ' made read-only.
        AddToSubTotalCollection(cfgTableData.Rows(intEndRow + 1), intSubTotal, Nothing)
        cfgTableData.Item(intEndRow + 1, 1) = intSubTotal
        cfgTableData.Item(intEndRow + 1, 0) = TEXT_SUBTOTAL
        cfgTableData.Rows(intEndRow + 1).AllowEditing = False
        m_intCellChangeCause = intTemp
    End Sub

    ''' <summary>
    ''' Appends one entry to m_RowSubTotal linking a grid row to its group; member rows pass their
    ''' ID and summary rows pass Nothing.
    ''' </summary>
    Private Sub AddToSubTotalCollection(ByVal C1Row As Row, ByVal intSubTotal As Integer, ByVal RowGuid As Object)
        Dim rowSubTotal As StructSubTotal
        rowSubTotal.C1Row = C1Row
        rowSubTotal.intSubTotal = intSubTotal
        rowSubTotal.RowGuid = RowGuid
        m_RowSubTotal.Add(rowSubTotal)
    End Sub

    ''' <summary>
    ''' Sorts a fresh view of m_dtTable by ReSubTotal in descending order and returns the first
    ''' row's value, or 0 for an empty table or a missing value.
    ''' </summary>
    Private Function GetMaxSubTotal() As Integer
        Dim dvTemp As DataView

        dvTemp = New DataView(m_dtTable)
        dvTemp.Sort = "ReSubTotal DESC"
        If dvTemp.Count > 0 Then
            GetMaxSubTotal = CInteger(dvTemp(0)("ReSubTotal"), 0)
        Else
            GetMaxSubTotal = 0
        End If
    End Function


End Class
