' Handles the events and editing helpers of two linked C1FlexGrid grids: cfgTableData holds the
' data rows and cfgDataTotal holds a totals row whose columns line up under them. Column widths
' and horizontal scrolling are copied from the data grid to the totals grid to keep that
' alignment. Edits, deletions and width changes record their before and after state in the shared
' m_structUndo structure and then call AddUndo. m_intCellChangeCause tells the cell-change
' handlers why a cell changed. Row 0 of each grid column holds the field name, and column 1 holds
' the row key used to find the matching DataRow in m_dtTable.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild


    '撤消

    Private Sub CaculateZL(ByVal intRow As Integer)
        ' Writes the elapsed years and months from the row's date to the PIBenchmark date, taken
        ' from the first row of INF_ProjectInf, into column m_intFldZl as text such as "1年3月".
        Dim dateStart, dateEnd As Date
        Dim iEndYear, iEndMonth As Integer
        Dim iStartYear, iStartMonth As Integer
        Dim intYear, intMonth As Integer
        Dim strYear, strMonth As String
        dateEnd = CDate(cfgTableData(intRow, m_intFldDate))
        dateStart = CDate(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIBenchmark"))
        ' If the benchmark falls after the row date, the day difference is negative and the cell
        ' is blanked.
        If dateStart.Subtract(dateEnd).Days < 0 Then
            cfgTableData(intRow, m_intFldZl) = ""
            Exit Sub
        End If
        iEndYear = dateEnd.Year
        iEndMonth = dateEnd.Month
        iStartYear = dateStart.Year
        iStartMonth = dateStart.Month

        ' Both dates in the same calendar month also give a blank cell. Days within the month are
        ' never counted.
        If iStartYear = iEndYear And iStartMonth = iEndMonth Then
            cfgTableData(intRow, m_intFldZl) = ""
            Exit Sub
        End If

        ' Borrow a year when the month difference is negative. For example, a row date of 2019-11
        ' and a benchmark of 2021-02 give 2-11 = -9, so the year is 2021-2019-1 = 1 and the month
        ' is -9+12 = 3, which produces "1年3月".
        intMonth = iStartMonth - iEndMonth
        If intMonth < 0 Then
            intYear = iStartYear - iEndYear - 1
            intMonth = intMonth + 12
        Else
            intYear = iStartYear - iEndYear
        End If

        strYear = ""
        strMonth = ""
        If intYear > 0 Then
            strYear = CStr(intYear) & "年"
        End If
        If intMonth > 0 Then
            strMonth = CStr(intMonth) & "月"
        End If
        ' With both parts zero the cell is left as it was rather than blanked.
        If strYear = "" And strMonth = "" Then
            Exit Sub
        End If
        cfgTableData(intRow, m_intFldZl) = strYear & strMonth


    End Sub

    Private Sub cfgTableData_AfterResizeColumn(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgTableData.AfterResizeColumn
        Dim strFDName As String
        Dim rowFindfieldinf() As DataRow

        ' The resized column's header text is matched against FDName in FieldInf for this table.
        ' Single quotes are doubled so the name stays valid inside the DataTable.Select filter.
        strFDName = Trim(CString(cfgTableData(0, e.Col), ""))
        rowFindfieldinf = G_DataSet.Tables("FieldInf").Select("TBUID='" & m_TBUID.ToString & "' AND FDName='" & strFDName.Replace("'", "''") & "'")

        ' Width undo is recorded only when exactly one field row matches.
        If rowFindfieldinf.Length = 1 Then
            ' m_chgFDDisplyWidth is indexed from grid column 2. A value of -1 means the width has
            ' not changed yet, so the stored FDDisplayWidth becomes the before-value.
            If m_chgFDDisplyWidth(e.Col - 2) = -1 Then
                m_structUndo.strTextBef = CStr(rowFindfieldinf(0).Item("FDDisplayWidth"))
            Else
                m_structUndo.strTextBef = CStr(m_chgFDDisplyWidth(e.Col - 2))
            End If
            m_structUndo.strTextAft = CStr(cfgTableData.Cols(e.Col).Width)
            m_structUndo.intCol = e.Col
            ' intIndex 2 marks this undo entry as a width change. Cell-text entries use 1.
            m_structUndo.intIndex = 2
            Me.AddUndo()

            ' Remembering the new width here makes the next resize of this column take its
            ' before-value from memory instead of FieldInf.
            m_chgFDDisplyWidth(e.Col - 2) = cfgTableData.Cols(e.Col).Width
            m_chgFDDisplyWidthFlag = True

        End If


        ' The totals column always gets the new width, even when no field row matched, so the two
        ' grids stay aligned.
        cfgDataTotal.Cols(e.Col).Width = cfgTableData.Cols(e.Col).Width
        cfgTableData.Refresh()
        cfgTableData.Update()
    End Sub

    Private Sub cfgTableData_AfterScroll(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles cfgTableData.AfterScroll
        Dim bIsScroll As Boolean
        Dim lValue As Integer
        Dim lVertScrollBarWidth As Integer
        Dim aScroll As C1.Win.C1FlexGrid.C1FlexGrid
        Dim ScrollBarRect As Rectangle
        Dim ClientRect As Rectangle
        Dim intScrollLeft As Integer
        Dim myCol As C1.Win.C1FlexGrid.Column
        Dim iTotalWidth As Integer

        ' Both grids need at least one column, because the code below reads their last columns.
        If cfgDataTotal.Cols.Count < 1 OrElse cfgTableData.Cols.Count < 1 Then Exit Sub
        aScroll = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        aScroll.Update()


        ScrollBarRect = aScroll.Bounds

        ClientRect = aScroll.ClientRectangle

        intScrollLeft = aScroll.ScrollPosition.X

        If aScroll.Name = "cfgTableData" Then
            lVertScrollBarWidth = SystemInformation.VerticalScrollBarWidth
            ' The outer bounds minus the client width is taken as the vertical scrollbar. When
            ' that gap is at least the system scrollbar width, a bar is considered visible.
            lValue = ScrollBarRect.Width - ClientRect.Width
            If lValue >= lVertScrollBarWidth Then
                bIsScroll = True
            Else
                bIsScroll = False
            End If

            If bIsScroll Then
                myCol = cfgDataTotal.Cols(cfgDataTotal.Cols.Count - 1)
                iTotalWidth = cfgTableData.Cols(cfgTableData.Cols.Count - 1).Width

                ' Widening the last totals column by the scrollbar width keeps the totals grid as
                ' wide as the data grid plus its bar, so columns stay lined up at the far right.
                myCol.Width = iTotalWidth + lVertScrollBarWidth
            End If

            ' Only the horizontal offset is copied. The other grid keeps its own vertical
            ' position.
            cfgDataTotal.ScrollPosition = New Point(intScrollLeft, cfgDataTotal.ScrollPosition.Y)
        Else
            cfgTableData.ScrollPosition = New Point(intScrollLeft, cfgTableData.ScrollPosition.Y)
        End If
    End Sub

    Private Sub cfgTableData_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgTableData.StartEdit
        '保存旧数据
        m_structUndo.intRow = cfgTableData.Row
        ' Snapshot of the selection before the edit starts, so AddUndo can restore it later.
        m_structUndo.intCol = cfgTableData.Col
        m_structUndo.intRowSel = cfgTableData.RowSel
        m_structUndo.intColSel = cfgTableData.ColSel
        ' Selecting the recorded range first makes Clip return exactly that range's text as the
        ' before-state.
        cfgTableData.Select(cfgTableData.Row, cfgTableData.Col, cfgTableData.RowSel, cfgTableData.ColSel)
        m_structUndo.strTextBef = cfgTableData.Clip
        m_structUndo.intIndex = 1
        ' Cause 2 marks the change as a user edit.
        m_intCellChangeCause = 2
    End Sub

    Private Sub cfgDataTotal_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgDataTotal.StartEdit
        ' Setting cause 2 lets cfgDataTotal_CellChanged go ahead, since it ignores causes 1 and
        ' 10.
        m_intCellChangeCause = 2
    End Sub

    Private Sub cfgTableData_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgTableData.EnterCell

        Dim myRowID As Guid
        Dim frmAct As frmMain

        ' AllowEditing is recomputed each time the cursor moves, and later checks override earlier
        ' ones, so the order of the blocks matters. Any exception is swallowed and leaves the
        ' flags as set so far.
        frmAct = CType(Me.ParentForm, frmMain)

        Try
            frmAct.SetFindCol()

            If cfgTableData.Row < 0 Then
                Exit Sub
            End If

            If m_intTblType = 2 Then
                ' For table type 2, column 2 is locked on rows whose last column holds DBNull.
                If cfgTableData.Col = 2 AndAlso cfgTableData(cfgTableData.Row, cfgTableData.Cols.Count - 1) Is DBNull.Value Then
                    cfgTableData.Cols(2).AllowEditing = False
                Else
                    cfgTableData.Cols(2).AllowEditing = True
                End If
            End If

            If cfgTableData.Row > 1 Then
                ' A row is read-only while the row above it has no key in column 1, so new rows
                ' have to be filled in order.
                If cfgTableData(cfgTableData.Row - 1, 1) Is Nothing Then
                    cfgTableData.AllowEditing = False
                Else
                    cfgTableData.AllowEditing = True
                End If
            Else
                cfgTableData.AllowEditing = True
            End If

            If cfgTableData.Row > 0 Then
                If m_intTblType <> 1 Then
                    myRowID = CType(cfgTableData(cfgTableData.Row, 1), Guid)
                    ' For the three special row keys, only the "期末残余价值" and "直接变现价值" columns are
                    ' editable. Other rows get the reverse rule.
                    If m_RowQMCZBXJZID.Equals(myRowID) OrElse m_RowYYZCBXJZID.Equals(myRowID) OrElse m_RowFJYXZCBXID.Equals(myRowID) Then
                        If CStr(cfgTableData(0, cfgTableData.Col)) <> "期末残余价值" AndAlso CStr(cfgTableData(0, cfgTableData.Col)) <> "直接变现价值" Then
                            cfgTableData.AllowEditing = False
                        Else
                            cfgTableData.AllowEditing = True
                        End If
                    Else
                        If m_RowXZHJID.Equals(myRowID) Then
                            ' On row m_RowXZHJID the cursor is moved to column 3 before the column
                            ' rule is applied.
                            cfgTableData.Col = 3
                        End If
                        If CStr(cfgTableData(0, cfgTableData.Col)) <> "期末残余价值" AndAlso CStr(cfgTableData(0, cfgTableData.Col)) <> "直接变现价值" Then
                            cfgTableData.AllowEditing = True
                        Else
                            cfgTableData.AllowEditing = False
                        End If
                    End If
                End If
            End If

            If m_intTblType <> 1 Then
                ' The "以后年度" column is never editable outside table type 1, whatever the rules
                ' above decided.
                If CStr(cfgTableData(0, cfgTableData.Col)) = "以后年度" Then
                    cfgTableData.AllowEditing = False
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cfgTableData_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles cfgTableData.BeforeSort
        '清除小计
        Me.ClearSubTotal()
    End Sub

    Private Sub cfgTableData_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles cfgTableData.AfterSort
        Dim iRow As Integer
        ' Column 0 is renumbered 1..n in the new order.
        For iRow = 1 To cfgTableData.Rows.Count - 1
            cfgTableData(iRow, 0) = iRow
        Next iRow
        ' Undo entries store row and column positions, which sorting moves, so the history is
        ' dropped.
        m_Undo.Clear()
        Call SetRedoUndoEnable()
    End Sub

    Private Sub EditData(ByVal iRow As Integer, ByVal iCol As Integer, ByVal bAddUndo As Boolean)
        ' Copies grid cell (iRow, iCol) into m_dtTable under the field named in header row 0.
        ' Rows.Find needs m_dtTable's primary key to match the value in grid column 1.
        If m_dtTable Is Nothing Then Exit Sub

        Dim myRowf As DataRow
        Dim myNewRowf As DataRow

        If cfgTableData(iRow, 1) IsNot Nothing Then
            myRowf = m_dtTable.Rows.Find(cfgTableData(iRow, 1))
            If myRowf IsNot Nothing Then

                If cfgTableData(iRow, iCol) IsNot Nothing Then
                    myRowf(Trim(CString(cfgTableData(0, iCol), ""))) = Trim(cfgTableData(iRow, iCol))
                Else
                    myRowf(Trim(CString(cfgTableData(0, iCol), ""))) = DBNull.Value
                End If

                ' In table type 1, a row with a positive ReSubTotal triggers recalculation of that
                ' subtotal.
                If m_intTblType = 1 Then
                    If CInteger(myRowf.Item("ReSubTotal"), 0) > 0 Then
                        Me.CaculateSubTotal(CInteger(myRowf.Item("ReSubTotal"), 0))
                    End If
                End If
                If bAddUndo Then
                    ' intInfection 0 records that the edit changed no rows beyond this cell.
                    m_structUndo.intInfection = 0
                    Me.AddUndo()
                End If
            End If
        Else
            ' A row with no key exists only in the grid. For table type 1 it gets a new DataRow
            ' and Guid, and that key is written back to column 1 so later edits find it. Other
            ' table types ignore such rows.
            If m_intTblType = 1 Then
                myNewRowf = m_dtTable.NewRow
                myNewRowf("RowID") = Guid.NewGuid
                cfgTableData(iRow, 1) = myNewRowf("RowID")
                myNewRowf(RTrim(CString(cfgTableData(0, iCol), ""))) = RTrim(CStr(cfgTableData(iRow, iCol)))
                m_dtTable.Rows.Add(myNewRowf)

                cfgTableData(iRow, 0) = GetCurRowNo(iRow)
                If bAddUndo Then
                    ' intInfection 4 with objInfection1 and objInfection2 set to iRow records the
                    ' added row range for undo.
                    m_structUndo.intInfection = 4
                    m_structUndo.objInfection1 = iRow
                    m_structUndo.objInfection2 = iRow
                    Me.AddUndo()
                Else
                    m_structUndo.intInfection = 0
                End If
            End If
        End If
    End Sub

    Private Sub SubTotal(ByVal iCol As Integer)
        Dim iRow As Integer
        Dim dVal As Double
        Dim myCol As Column

        dVal = 0

        ' Totals are summed only outside table type 1, and only for columns whose totals UserData
        ' is 1.
        If m_intTblType = 1 Then Exit Sub
        myCol = cfgDataTotal.Cols(iCol)

        If CInteger(myCol.UserData, 0) <> 1 Then Exit Sub
        If m_strFilter = "" AndAlso m_strSort = "" Then
            ' Either way the sum runs over every row after the header.
            iRow = cfgTableData.Rows.Count - 1
        Else
            iRow = cfgTableData.Rows.Count - 1
        End If

        For lRow As Integer = 1 To iRow
            ' Rows marked TEXT_SUBTOTAL in column 0 are skipped so they are not counted twice. For
            ' example, data rows 10 and 5 with a subtotal row of 15 give 15, not 30.
            If CString(cfgTableData(lRow, 0), "") <> TEXT_SUBTOTAL Then dVal = dVal + CDouble(cfgTableData(lRow, iCol), 0)
        Next lRow
        cfgDataTotal.Item(0, iCol) = dVal
    End Sub

    Private Sub Balance(ByVal iCol As Integer)
        Dim myCol As Column
        Dim myCellStyle As CellStyle

        ' All three row indices must point at real data rows, which start at row 1.
        If m_intRowZCZJ < 1 OrElse m_intRowFZZJ < 1 Then Exit Sub
        If m_intRowJZC < 1 Then Exit Sub

        myCol = cfgDataTotal.Cols(iCol)

        myCellStyle = cfgDataTotal.Styles("平衡关系")

        If CInteger(myCol.UserData, 0) <> 1 Then Exit Sub
        ' The totals cell gets row m_intRowZCZJ minus rows m_intRowFZZJ and m_intRowJZC. For
        ' example, 100-60-40 = 0 clears the style, while 100-60-30 = 10 applies "平衡关系".
        cfgDataTotal.Item(0, iCol) = CDouble(cfgTableData.Item(m_intRowZCZJ, iCol), 0) - CDouble(cfgTableData.Item(m_intRowFZZJ, iCol), 0) - CDouble(cfgTableData.Item(m_intRowJZC, iCol), 0)
        If CDouble(cfgDataTotal(0, iCol), 0) <> 0 Then
            cfgDataTotal.SetCellStyle(0, iCol, myCellStyle)
        Else
            cfgDataTotal.SetCellStyle(0, iCol, CType(Nothing, CellStyle))
        End If
    End Sub

    Private Sub cfgDataTotal_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgDataTotal.CellChanged
        Dim rowMyRow As DataRow
        Try
            If m_dtFormulaInf Is Nothing Then Exit Sub

            ' Causes 1 and 10 are skipped, so only changes marked with other causes (such as user
            ' edits) are saved and recalculated.
            If m_intCellChangeCause = 10 Or m_intCellChangeCause = 1 Then
                Exit Sub
            End If

            Dim myRowID As Guid = CType(cfgDataTotal(e.Row, 1), Guid)
            rowMyRow = G_DataSet.Tables("Table_FixRow").Rows.Find(myRowID)
            If rowMyRow IsNot Nothing Then
                ' The DataTable column index is the grid column plus one.
                rowMyRow(e.Col + 1) = cfgDataTotal(e.Row, e.Col)
            End If

            ' Formulas that depend on this cell are recalculated from the totals grid. Any
            ' exception here is swallowed.
            Autocaculate(CType(cfgDataTotal(e.Row, 1), Guid), e.Col, Me.cfgDataTotal)
        Catch ex As Exception
        Finally

        End Try
    End Sub

    Private Sub FGrid_DelData()

        ' These are the same column-2 locks applied in EnterCell, checked against every column of
        ' the selection.
        If m_intTblType = 2 Then
            ' The Min and Max test is true when the selection spans column 2 in either direction.
            ' For example, Col 4 with ColSel 1 covers columns 1 to 4.
            If Math.Min(cfgTableData.Col, cfgTableData.ColSel) <= 2 AndAlso Math.Max(cfgTableData.Col, cfgTableData.ColSel) >= 2 AndAlso cfgTableData(cfgTableData.Row, cfgTableData.Cols.Count - 1) Is DBNull.Value Then
                MessageBox.Show("删除范围内有不可删除内容！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If
        If m_intTblType = 3 Then
            ' Table type 3 refuses the delete whenever column 2 is in range, whatever the row.
            If Math.Min(cfgTableData.Col, cfgTableData.ColSel) <= 2 AndAlso Math.Max(cfgTableData.Col, cfgTableData.ColSel) >= 2 Then
                MessageBox.Show("删除范围内有不可删除内容！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

        Dim iCol As Integer
        Dim iRow As Integer

        '保存旧数据
        m_structUndo.intRow = cfgTableData.Row
        ' The before-state is captured the same way as in StartEdit.
        m_structUndo.intCol = cfgTableData.Col
        m_structUndo.intRowSel = cfgTableData.RowSel
        m_structUndo.intColSel = cfgTableData.ColSel
        cfgTableData.Select(cfgTableData.Row, cfgTableData.Col, cfgTableData.RowSel, cfgTableData.ColSel)
        m_structUndo.strTextBef = cfgTableData.Clip
        m_structUndo.intIndex = 1
        ' Cause 3 marks the change as a deletion.
        m_intCellChangeCause = 3

        For iRow = Math.Min(cfgTableData.Row, cfgTableData.RowSel) To Math.Max(cfgTableData.Row, cfgTableData.RowSel)
            ' Rows that are not editable are skipped as a whole, so a mixed selection is cleared
            ' only in part.
            If cfgTableData.Rows(iRow).AllowEditing Then
                For iCol = Math.Min(cfgTableData.Col, cfgTableData.ColSel) To Math.Max(cfgTableData.Col, cfgTableData.ColSel)
                    cfgTableData(iRow, iCol) = Nothing
                Next
            End If
        Next iRow
        ' Clip over the same selection now gives the after-state for the undo entry.
        m_structUndo.strTextAft = cfgTableData.Clip
        Me.AddUndo()
    End Sub

    Private Sub AddFlexCellType()
        Dim CellStyle As CellStyle

        ' Registers named styles that are later looked up by name, for example by SetRowStyle.
        CellStyle = cfgTableData.Styles.Add("CellNormal")
        CellStyle.BackColor = Color.White
        CellStyle.ForeColor = Color.Black

        CellStyle = cfgTableData.Styles.Add("CellFocus")
        CellStyle.BackColor = Color.DarkBlue
        CellStyle.ForeColor = Color.White

        CellStyle = cfgTableData.Styles.Add("RowFocus")
        CellStyle.BackColor = Color.LightYellow
        CellStyle.ForeColor = Color.Black

        CellStyle = cfgTableData.Styles.Add("SubTotalRow")
        CellStyle.BackColor = SUBTOTAL_BACKCOLOR
        CellStyle.ForeColor = Color.Black

        CellStyle = cfgTableData.Styles.Add("TotalRow")
        CellStyle.BackColor = TOTAL_BACKCOLOR
        CellStyle.ForeColor = Color.Black

        CellStyle = cfgTableData.Styles.Add("WorkRow")
        CellStyle.ForeColor = Color.Black
    End Sub

    Private Sub SetRowStyle(ByVal strStyle As String, ByVal intRow As Integer, Optional ByVal intCurCol As Integer = 0)
        Dim iCol As Integer
        Dim myCellStyle As CellStyle

        myCellStyle = cfgTableData.Styles.Item(strStyle)
        ' A column index from 1 to Cols.Count-1 styles one cell. The default of 0, or any
        ' out-of-range value, styles the whole row from column 1, and column 0 is never styled.
        If intCurCol > 0 AndAlso intCurCol < cfgTableData.Cols.Count Then
            cfgTableData.SetCellStyle(intRow, intCurCol, myCellStyle)
        Else
            For iCol = 1 To cfgTableData.Cols.Count - 1
                cfgTableData.SetCellStyle(intRow, iCol, myCellStyle)
            Next
        End If
    End Sub

    Private Sub EditRowNo(ByVal intRow As Integer)
        Dim rowsFound As DataRow

        ' Values below 1 in column 0 are not written to RowNo.
        If CInteger(cfgTableData(intRow, 0), 0) < 1 Then Exit Sub
        If cfgTableData(intRow, 1) IsNot Nothing Then
            ' The displayed row number is stored in RowNo of the DataRow found by the key in
            ' column 1.
            rowsFound = m_dtTable.Rows.Find(cfgTableData(intRow, 1))
            If rowsFound IsNot Nothing Then
                rowsFound.Item("RowNo") = CInteger(cfgTableData(intRow, 0), 0)
            End If
        End If
    End Sub

    Private Sub LockRow()
        If m_dtTable Is Nothing Then Exit Sub
        ' Applies only to table type 2 in view mode 1.
        If m_intTblType <> 2 Then Exit Sub
        If m_intDataViewMode <> 1 Then Exit Sub


        Dim iMaxRow As Integer
        Dim bIsSubTotal As Boolean

        ' The row count is subtotals plus live data rows, plus the header and one blank entry row.
        ' For example, 5 rows and 2 subtotals give iMaxRow 7 and Rows.Count 9, with row 8 marked
        ' "*".
        iMaxRow = GetMaxSubTotal() + GetRowCount(m_dtTable)
        cfgTableData.Rows.Count = iMaxRow + 2
        For iRow As Integer = 1 To iMaxRow + 1
            ' Subtotal rows are not switched to editable. They keep their current setting.
            If Trim(CString(cfgTableData(iRow, 0), "")) <> TEXT_SUBTOTAL AndAlso Not bIsSubTotal Then
                cfgTableData.Rows(iRow).AllowEditing = True
            End If
        Next iRow
        For iRow As Integer = iMaxRow + 2 To cfgTableData.Rows.Count - 1
            cfgTableData.Rows(iRow).AllowEditing = False
        Next
        cfgTableData(iMaxRow + 1, 0) = "*"
    End Sub

    Private Function GetRowCount(ByVal dtTBl As DataTable) As Integer
        Dim myRow As DataRow

        ' A missing table counts as 0 rows.
        If dtTBl Is Nothing Then Return 0

        GetRowCount = 0
        For Each myRow In dtTBl.Rows
            ' DataTable.Rows still holds rows marked Deleted until changes are accepted, so they
            ' are excluded here.
            If myRow.RowState <> DataRowState.Deleted Then
                GetRowCount = GetRowCount + 1
            End If
        Next
    End Function
End Class
