' Maintains subtotal groups in the cfgTableData grid and maps grid columns to logical column
' numbers. Each group is a set of entries in the 1-based m_RowSubTotal collection that share one
' intSubTotal number. The entry without a RowGuid is the subtotal row itself; the others point by
' RowGuid to m_dtTable rows, whose ReSubTotal column records membership. Removing one member can
' dissolve its group through CheckSubTotal, and CaculateSubTotal then re-sums. Group numbers stay
' contiguous because higher groups shift down after a removal.
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms.ListView

Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild

#Region "变量及常量"
#End Region

    ''' <summary>
    ''' With RowGuid Nothing, dissolves group intSubTotal: members get ReSubTotal 0 and normal
    ''' style, the subtotal grid row is deleted, and intminRow/intMaxRow return the span of grid
    ''' rows the members occupy. With a RowGuid, only that member is removed, and CheckSubTotal and
    ''' CaculateSubTotal tidy the group.
    ''' </summary>
    Private Sub RemoveSubTotal(ByVal intSubTotal As Integer, ByVal RowGuid As Object, ByVal bClear As Boolean, ByRef intMaxRow As Integer, ByRef intminRow As Integer)
        Dim dRow As DataRow
        Dim guid As Guid
        Dim r As Integer
        Dim c As Integer
        Dim dtCellStyle As CellStyle
        Dim udtSubTotal As basStructDefine.StructSubTotal
        Dim strFilter As String
        Dim t As Integer

        If RowGuid Is Nothing Then
            ' Min starts at the row count and max at 0, so the first member found sets both; a
            ' group without members returns them unchanged.
            intminRow = cfgTableData.Rows.Count
            intMaxRow = 0

            ' Walk backwards because Remove shifts the later items of the 1-based collection down.
            For r = m_RowSubTotal.Count To 1 Step -1
                udtSubTotal = m_RowSubTotal.Item(r)
                If udtSubTotal.intSubTotal = intSubTotal Then
                    If Not udtSubTotal.RowGuid Is Nothing Then
                        dRow = m_dtTable.Rows.Find(udtSubTotal.RowGuid)
                        If Not dRow Is Nothing Then
                            dRow("ReSubTotal") = 0

                            ' Only columns from 3 onward are restyled, the same value columns that
                            ' CaculateSubTotal sums.
                            dtCellStyle = cfgTableData.Styles("CellNormal")
                            For c = 3 To cfgTableData.Cols.Count - 1
                                cfgTableData.SetCellStyle(udtSubTotal.C1Row.Index, c, dtCellStyle)
                            Next

                            intMaxRow = IIf(udtSubTotal.C1Row.Index > intMaxRow, udtSubTotal.C1Row.Index, intMaxRow)
                            intminRow = IIf(udtSubTotal.C1Row.Index > intminRow, intminRow, udtSubTotal.C1Row.Index)
                        End If
                    Else
                        If RowGuid Is Nothing Then
                            cfgTableData.RemoveItem(udtSubTotal.C1Row.Index)
                        End If
                    End If

                    m_RowSubTotal.Remove(r)
                End If
            Next

            ' bClear True skips renumbering. ClearSubTotal relies on this, since it removes every
            ' group by its original number in ascending order.
            If Not bClear Then

                ' Renumber later groups so numbers stay contiguous: with groups 1 to 3, removing
                ' group 2 turns data rows marked 3 into 2.
                strFilter = "ReSubTotal>" & intSubTotal
                For Each dRow In m_dtTable.Select(strFilter)
                    dRow("ReSubTotal") = CInteger(dRow("ReSubTotal"), 0) - 1
                Next


                ' Each higher entry is removed and re-added with the lower number. Re-added items
                ' land at the end, beyond the current backward index, so none is shifted twice.
                For r = m_RowSubTotal.Count To 1 Step -1
                    udtSubTotal = m_RowSubTotal.Item(r)
                    If udtSubTotal.intSubTotal > intSubTotal Then
                        m_RowSubTotal.Remove(r)
                        If udtSubTotal.RowGuid Is Nothing Then
                            ' Column 1 of the subtotal row shows the group number, matching what
                            ' CaculateSubTotal writes there.
                            udtSubTotal.C1Row.Item(1) = udtSubTotal.intSubTotal - 1
                        End If
                        udtSubTotal.intSubTotal -= 1
                        m_RowSubTotal.Add(udtSubTotal)
                    End If

                Next

            End If
        Else
            ' The loop exits right after the Remove, so the shifted indices never matter.
            For t = 1 To m_RowSubTotal.Count
                udtSubTotal = m_RowSubTotal.Item(t)
                guid = RowGuid
                If guid.CompareTo(CType(udtSubTotal.RowGuid, Guid)) = 0 Then
                    m_RowSubTotal.Remove(t)

                    ' If CheckSubTotal dissolves the group, later groups have already moved down,
                    ' so CaculateSubTotal recomputes whichever group now carries this number.
                    CheckSubTotal(intSubTotal, intMaxRow, intminRow)
                    CaculateSubTotal(intSubTotal)

                    Exit For
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' The count includes the subtotal row's own entry, so below 3 means at most one member
    ''' remains. For example, a group of a subtotal row and two members that loses one is dissolved,
    ''' and later groups are renumbered because bClear is False.
    ''' </summary>
    Private Sub CheckSubTotal(ByVal intSubTotal As Integer, ByRef intMaxRow As Integer, ByRef intMinRow As Integer)
        Dim intSubTotalBody As Integer
        Dim r As Integer
        intSubTotalBody = 0
        Dim udtSubTotal As basStructDefine.StructSubTotal

        For r = 1 To m_RowSubTotal.Count
            udtSubTotal = m_RowSubTotal.Item(r)
            If udtSubTotal.intSubTotal = intSubTotal Then
                intSubTotalBody = intSubTotalBody + 1
            End If
        Next

        '如果合计行以上的本行以内没数据删除合计行
        If intSubTotalBody < 3 Then
            RemoveSubTotal(intSubTotal, Nothing, False, intMaxRow, intMinRow)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a group's subtotal row: it clears the row, writes the label and group number into
    ''' columns 0 and 1, then adds each member's columns 3 onward into it. The second loop writes
    ''' into c1Row, which only the first loop assigns.
    ''' </summary>
    Private Sub CaculateSubTotal(ByVal intSubTotal As Integer)
        Dim old_intCellChangeCause As Integer
        old_intCellChangeCause = m_intCellChangeCause

        ' m_intCellChangeCause holds 6 while these cells are written, and its previous value is
        ' restored at the end.
        m_intCellChangeCause = 6
        Const TEXT_SUBTOTAL = "小计"
        Dim RowIndex As Integer
        Dim ColIndex As Integer
        Dim c1Col As Column
        Dim SubRow As basStructDefine.StructSubTotal
        Dim c1Row As Row
        Dim r As Integer


        For RowIndex = 1 To m_RowSubTotal.Count
            SubRow = m_RowSubTotal.Item(RowIndex)
            If SubRow.intSubTotal = intSubTotal Then
                If SubRow.RowGuid Is Nothing Then

                    c1Row = SubRow.C1Row
                    c1Row.Clear(ClearFlags.Content)
                    c1Row.Item(0) = TEXT_SUBTOTAL
                    c1Row.Item(1) = SubRow.intSubTotal
                    Exit For
                End If
            End If
        Next

        For RowIndex = 1 To m_RowSubTotal.Count
            SubRow = m_RowSubTotal.Item(RowIndex)
            If SubRow.intSubTotal = intSubTotal Then
                If Not SubRow.RowGuid Is Nothing Then
                    For ColIndex = 3 To cfgTableData.Cols.Count - 1
                        c1Col = cfgTableData.Cols(ColIndex)
                        ' Cells emptied by the Clear start from CDbl of an empty value, which is
                        ' 0. For example, members holding 10 and 5 in column 3 leave 15 there.
                        c1Row(ColIndex) = CDbl(c1Row(ColIndex)) + CDbl(SubRow.C1Row(ColIndex))
                    Next
                End If
            End If
        Next

        m_intCellChangeCause = old_intCellChangeCause
    End Sub

#Region "界面到数据的转换"
    '************************************************************************************/
    '函数名:        GetCurRowNo
    '内容描述:      获取当前行的序号
    '参数说明:      参数说明    iRow    非固定行行号
    '返回值:        返回值说明  灵活行的序号
    '************************************************************************************/
    Private Function GetCurRowNo(ByVal iRow As Integer) As Integer
        ' Scans upward from iRow inclusive to row 1 and returns one more than the first positive
        ' number in column 0; with none found, numbering starts at 1. For example, if row 4 holds
        ' 7 and rows 5 and 6 hold none, GetCurRowNo(6) returns 8.
        Dim i As Integer

        GetCurRowNo = 1

        For i = iRow To 1 Step -1
            If (CInteger(cfgTableData.Item(i, 0), 0) > 0) Then
                GetCurRowNo = CInteger(cfgTableData.Item(i, 0), 0) + 1
                Exit For
            End If
        Next

    End Function

    '取列号
    Private Function GetColNo(ByVal iCol As Integer) As Integer

        Dim lngForecastYearCount As Integer
        Dim lngIncomeYearCount As Integer

        ' The year counts come from the first Receipts_CS row, which must exist.
        lngForecastYearCount = G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount")
        lngIncomeYearCount = G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYearCount")


        ' Unmatched columns leave the default 0. For type 3 with 3 forecast and 2 income years,
        ' columns 3 to 5 give 4, column 6 gives 5 and column 7 gives 7; with equal counts, column
        ' 6 gives 7.
        Select Case m_intTblType
            Case 1  '全年下拨计划控制表
                If iCol > 2 Then
                    GetColNo = 4
                End If
            Case 3  '用款计划控制表
                If lngForecastYearCount = lngIncomeYearCount Then
                    If iCol > 2 And iCol <= 2 + lngForecastYearCount Then
                        GetColNo = 4
                    ElseIf iCol = 3 + lngForecastYearCount Then
                        GetColNo = 7
                    End If
                Else
                    If iCol > 2 And iCol <= 2 + lngForecastYearCount Then
                        GetColNo = 4
                    ElseIf iCol = lngForecastYearCount + 3 Then
                        GetColNo = 5
                    ElseIf iCol = lngForecastYearCount + 4 Then
                        GetColNo = 7
                    End If
                End If
            ' The type 2 layout sits one column further right than type 3, so its year block
            ' starts at column 4.
            Case 2  '项目下拨额度控制表
                If lngForecastYearCount = lngIncomeYearCount Then
                    If iCol > 3 And iCol <= 3 + lngForecastYearCount Then
                        GetColNo = 4
                    ElseIf iCol = 4 + lngForecastYearCount Then
                        GetColNo = 6
                    End If
                Else
                    If iCol > 3 And iCol <= 3 + lngForecastYearCount Then
                        GetColNo = 4
                    ElseIf iCol = lngForecastYearCount + 4 Then
                        GetColNo = 5
                    ElseIf iCol = lngForecastYearCount + 5 Then
                        GetColNo = 6
                    End If
                End If
        End Select


    End Function

    '取当前列表的geCellGroup列
    Private Function GetiCol(ByVal intColNo As Integer, ByVal iCol As Integer) As Integer

        Dim lngForecastYearCount As Integer
        Dim lngIncomeYearCount As Integer

        lngForecastYearCount = G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount")
        lngIncomeYearCount = G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYearCount")

        ' Logical number 4 covers the whole year block, so the given column comes back unchanged.
        ' Other numbers turn back into the grid column that GetColNo maps to them, or 0 when none
        ' fits.
        If intColNo = 4 Then
            Return iCol
        Else
            Select Case m_intTblType
                Case 1  '全年下拨计划控制表
                    If intColNo = 4 Then
                        Return iCol
                    End If
                Case 3  '用款计划控制表
                    If lngForecastYearCount = lngIncomeYearCount Then
                        If intColNo = 7 Then  '月度用款
                            GetiCol = 3 + lngForecastYearCount
                        End If
                    Else
                        If intColNo = 5 Then  '累计收入控制数
                            GetiCol = lngForecastYearCount + 3
                        ElseIf intColNo = 7 Then   '月度用款
                            GetiCol = lngForecastYearCount + 4
                        End If
                    End If
                Case 2  '项目下拨额度控制表
                    ' For example, with 3 years of each, logical 6 gives column 7, the reverse of
                    ' GetColNo.
                    If lngForecastYearCount = lngIncomeYearCount Then
                        If intColNo = 6 Then  '累计实际用款数
                            GetiCol = 4 + lngForecastYearCount
                        End If
                    Else
                        If intColNo = 5 Then  '累计实际用款数
                            GetiCol = lngForecastYearCount + 4
                        ElseIf intColNo = 6 Then   '月度用款
                            GetiCol = lngForecastYearCount + 5
                        End If
                    End If
            End Select
        End If

    End Function

    '清除所有的小计行
    Private Function ClearSubTotal()
        Dim intIndex As Integer
        Dim intMaxSubTotal As Integer

        ' Groups 1 to GetMaxSubTotal are removed in turn with bClear True, so numbers are not
        ' shifted. The literal 0 arguments give RemoveSubTotal's ByRef bounds throwaway storage.
        intMaxSubTotal = GetMaxSubTotal()
        For intIndex = 1 To intMaxSubTotal
            RemoveSubTotal(intIndex, Nothing, True, 0, 0)
        Next
    End Function

#End Region

End Class
