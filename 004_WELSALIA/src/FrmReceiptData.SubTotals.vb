' Manages subtotal groups in the cfgTableData grid and maps grid columns to column codes. Each
' group is a set of entries in the 1-based m_RowSubTotal collection that share one intSubTotal
' number. One entry has no RowGuid and stands for the subtotal grid row; each other entry has a
' RowGuid that keys a member row in m_dtTable, whose ReSubTotal field holds the group number.
' Removing a member goes through RemoveSubTotal, then CheckSubTotal, which drops a group left with
' fewer than three entries, then CaculateSubTotal, which rebuilds the sums.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic
Partial Public Class FrmReceiptData
	Inherits FrmMdiChild
	'预算数据录入及汇总
	
	'删除小计行(intSubTotal小计的值)
	Private Sub RemoveSubTotal(ByVal intSubTotal As Integer, ByVal RowGuid As Object, ByVal bClear As Boolean, ByRef intMaxRow As Integer, ByRef intminRow As Integer)
		Dim rowSrc As DataRow
		Dim guidSrc As System.Guid
		Dim iCount As Integer
		Dim iCol As Integer
		Dim MyCellStyle As CellStyle
		Dim SubTotal As StructSubTotal
		Dim Filter As String
		Dim m As Integer
		
		' With no RowGuid, the whole group intSubTotal is dropped; otherwise only the member with
		' that key is removed. intminRow and intMaxRow return the span of restyled grid rows,
		' seeded with the grid row count and 0 so that any real index narrows them.
		If RowGuid Is Nothing Then
			
			
			intminRow = cfgTableData.Rows.Count
			intMaxRow = 0
			' Walks backwards so that removing item iCount does not shift the entries still to be
			' visited.
			For iCount = m_RowSubTotal.Count() To 1 Step -1
				SubTotal = CType(m_RowSubTotal.Item(iCount), StructSubTotal)
				If SubTotal.intSubTotal = intSubTotal Then
					'如果是小计行，则恢复原数据行颜色
					If Not SubTotal.RowGuid Is Nothing Then 
						rowSrc = m_dtTable.Rows.Find(SubTotal.RowGuid)
						If (Not rowSrc Is Nothing) Then
							rowSrc("ReSubTotal") = 0
							
							MyCellStyle = cfgTableData.Styles.Item("CellNormal")
							For iCol = 3 To cfgTableData.Cols.Count - 1
								cfgTableData.SetCellStyle(SubTotal.C1Row.Index, iCol, MyCellStyle)
							Next 
							
							intMaxRow = IIf(SubTotal.C1Row.Index > intMaxRow, SubTotal.C1Row.Index, intMaxRow)
							intminRow = IIf(SubTotal.C1Row.Index > intminRow, intminRow, SubTotal.C1Row.Index)
						End If
					Else
						
						' The entry without a RowGuid is the subtotal row itself, so its grid row
						' is deleted instead of being restyled.
						If RowGuid Is Nothing Then cfgTableData.RemoveItem(SubTotal.C1Row.Index)
					End If
					m_RowSubTotal.Remove(iCount)
				End If
			Next iCount
			
			' With bClear set, renumbering is skipped, which ClearSubTotal relies on because it
			' removes groups by ascending number.
			If Not bClear Then
				' For example, dropping group 2 turns ReSubTotal 3 into 2 and 4 into 3, matching
				' the entry renumbering below.
				Filter = "ReSubTotal>" & CStr(intSubTotal)
				For Each rowSrc In m_dtTable.Select(Filter)
					rowSrc("ReSubTotal") = CInteger(rowSrc("ReSubTotal"), 0) - 1
				Next rowSrc
				
				' Renumbered entries are re-added at the end of the collection; the loop runs
				' backwards over a count fixed at its start, so it never reaches them again.
				For iCount = m_RowSubTotal.Count() To 1 Step -1
					SubTotal = CType(m_RowSubTotal.Item(iCount), StructSubTotal)
					If SubTotal.intSubTotal > intSubTotal Then
						m_RowSubTotal.Remove(iCount)
						If SubTotal.RowGuid Is Nothing Then SubTotal.C1Row(1) = SubTotal.intSubTotal - 1
						SubTotal.intSubTotal = SubTotal.intSubTotal - 1
						m_RowSubTotal.Add(SubTotal)
					End If
				Next iCount
			End If
		Else
			For m = 1 To m_RowSubTotal.Count()
				SubTotal = CType(m_RowSubTotal.Item(m), StructSubTotal)
				guidSrc = CType(RowGuid, System.Guid)
				
				' On a match the member is removed, the group is dropped if it falls below three
				' entries, and the sums are then rebuilt.
				If guidSrc.CompareTo(CType(SubTotal.RowGuid, System.Guid)) = 0 Then
					'如果和已存在的小计组相同
					m_RowSubTotal.Remove(m) '修改了之后必须取消小计行
					Call CheckSubTotal(intSubTotal, intMaxRow, intminRow) '检查小计选中的行数，如果小于3行，则取消小计
					Call CaculateSubTotal(intSubTotal) '重新计算小计
					Exit For
				End If
			Next m
		End If
	End Sub
	
	'取消某个小计
	Private Sub CheckSubTotal(ByVal intSubTotal As Integer, ByRef intMaxRow As Integer, ByRef intMinRow As Integer)
		Dim iCount As Integer
		Dim intRowCount As Integer
		Dim SubTotal As StructSubTotal
		
		' The count includes the subtotal row's own entry, so a subtotal row with one member gives
		' 2 and the group is removed with renumbering.
		intRowCount = 0
		For iCount = 1 To m_RowSubTotal.Count()
			SubTotal = CType(m_RowSubTotal.Item(iCount), StructSubTotal)
			If SubTotal.intSubTotal = intSubTotal Then intRowCount = intRowCount + 1
		Next iCount
		'如果小计的行数小于3，则删除该小计行
		If intRowCount < 3 Then
			Call RemoveSubTotal(intSubTotal, Nothing, False, intMaxRow, intMinRow)
		End If
	End Sub
	
	'计算小计行
	Private Sub CaculateSubTotal(ByVal intSubTotal As Integer)
		Dim i As Integer
		Dim iCol As Integer
		Dim intCellChangeCause As Integer
		Dim lColumn As Column
		Dim objSubTotal As StructSubTotal
		Dim lSubTotalRow As Row = Nothing
		
		' The previous m_intCellChangeCause is kept and restored at the end, so the value 6 holds
		' only while the subtotal row is being written.
		intCellChangeCause = m_intCellChangeCause
		m_intCellChangeCause = 6
		'查找小计行
		For i = 1 To m_RowSubTotal.Count()
			objSubTotal = CType(m_RowSubTotal.Item(i), StructSubTotal)
			If (objSubTotal.intSubTotal = intSubTotal) And (objSubTotal.RowGuid Is Nothing) Then
				lSubTotalRow = objSubTotal.C1Row
				With lSubTotalRow
					' Clearing first makes the sums below start from empty cells instead of adding
					' to old totals.
					.Clear(ClearFlags.Content) '清空小计行内的值
					.Item(0) = TEXT_SUBTOTAL
					.Item(1) = objSubTotal.intSubTotal
				End With
				Exit For
			End If
		Next 
		'累加指定小计值的所有数据
		For i = 1 To m_RowSubTotal.Count()
			objSubTotal = CType(m_RowSubTotal.Item(i), StructSubTotal)
			If objSubTotal.intSubTotal = intSubTotal And Not objSubTotal.RowGuid Is Nothing Then
				For iCol = 3 To cfgTableData.Cols.Count - 1
					lColumn = cfgTableData.Cols(iCol)
					lSubTotalRow(iCol) = CDbl(lSubTotalRow(iCol)) + CDbl(objSubTotal.C1Row(iCol))
				Next iCol
			End If
		Next i
		
		m_intCellChangeCause = intCellChangeCause
	End Sub
	'从FLEX格式转为表中格式
	Private Function GetCurRowNo(ByVal iRow As Integer) As Integer
		Dim i As Integer
		
		' Returns one more than the nearest positive value in column 0 at or above iRow, or 1 if
		' there is none; for example, if row 3 holds 7, iRow 5 gives 8.
		GetCurRowNo = 1
		For i = iRow To 1 Step -1
			If CInteger(cfgTableData.Item(i, 0), 0) > 0 Then
				GetCurRowNo = CInteger(cfgTableData.Item(i, 0), 0) + 1
				Exit For
			End If
		Next i
	End Function
	
	'从FLEX列转为实际值
	Private Function GetColNo(ByVal iCol As Integer) As Integer
		Dim intCS_ip As Integer ' 预测
		Dim intCS_jn As Integer ' 本年
		
		intCS_ip = G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount")
		intCS_jn = G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYearCount")
		
		' Unmatched columns give 0. Summary table with forecast count 3: if the counts are equal,
		' columns 3 to 5 give 4 and column 6 gives 7; if they differ, column 6 gives 5 and column
		' 7 gives 7. The entry table's ranges start one column later.
		Select Case m_intTblType
			Case TableType.Table历史数据录入
				If iCol > 2 Then
					GetColNo = 4
				End If
			Case TableType.Table汇总
				If intCS_ip = intCS_jn Then
					If iCol > 2 And iCol <= 2 + intCS_ip Then
						GetColNo = 4
					ElseIf iCol = 3 + intCS_ip Then 
						GetColNo = 7
					End If
				Else
					'本年
					If iCol > 2 And iCol <= 2 + intCS_ip Then
						GetColNo = 4
					ElseIf iCol = intCS_ip + 3 Then 
						GetColNo = 5
					ElseIf iCol = intCS_ip + 4 Then 
						GetColNo = 7
					End If
				End If
			Case TableType.Table录入
				If intCS_ip = intCS_jn Then
					If iCol > 3 And iCol <= 3 + intCS_ip Then
						GetColNo = 4
					ElseIf iCol = 4 + intCS_ip Then 
						GetColNo = 6
					End If
				Else
					If iCol > 3 And iCol <= 3 + intCS_ip Then
						GetColNo = 4
					ElseIf iCol = intCS_ip + 4 Then 
						GetColNo = 5
					ElseIf iCol = intCS_ip + 5 Then 
						GetColNo = 6
					End If
				End If
		End Select
	End Function
	
	Private Function GetiCol(ByVal intColNo As Integer, ByVal iCol As Integer) As Integer
		Dim intCS_ip As Integer ' 预测
		Dim intCS_jn As Integer ' 本年
		
		intCS_ip = G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount")
		intCS_jn = G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYearCount")
		
		' False becomes 0 under Option Strict Off, so codes not matched below return 0.
		GetiCol = False
		' Code 4 spans several grid columns, so the caller's column comes back unchanged, while
		' each other code maps to one fixed column, reversing GetColNo.
		If intColNo = 4 Then
			GetiCol = iCol
			Exit Function
		End If
		Select Case m_intTblType
			Case TableType.Table历史数据录入
				If intColNo = 4 Then
					GetiCol = iCol
					Exit Function
				End If
			Case TableType.Table汇总
				If intCS_ip = intCS_jn Then
					If intColNo = 7 Then
						GetiCol = 3 + intCS_ip
					End If
				Else
					If intColNo = 5 Then
						GetiCol = intCS_ip + 3
					ElseIf intColNo = 7 Then 
						GetiCol = intCS_ip + 4
					End If
				End If
			Case TableType.Table录入
				If intCS_ip = intCS_jn Then
					If intColNo = 6 Then
						GetiCol = 4 + intCS_ip
					End If
				Else
					If intColNo = 5 Then
						GetiCol = intCS_ip + 4
					ElseIf intColNo = 6 Then 
						GetiCol = intCS_ip + 5
					End If
				End If
		End Select
	End Function
	
	'清除所有小计
	Private Function ClearSubTotal()
		Dim i As Integer
		Dim intMaxRow As Integer
		Dim intminRow As Integer
		
		' GetMaxSubTotal is read once, and since bClear True renumbers nothing, each i still names
		' its original group.
		For i = 1 To GetMaxSubTotal()
			Call RemoveSubTotal(i, Nothing, True, intMaxRow, intminRow)
		Next i
	End Function
End Class
