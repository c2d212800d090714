' Keeps the evaluation row, the formula-driven grid cells and the child rows of the form's table
' up to date as the user edits them. Person names and the fill date go into the INF_EvaluateInf
' row found by Me.Tag. Formulas take their operands from the grids, in FINo order, as set out by
' the m_dtFormulaInf rows. Each formula is passed with those operands to
' ExpressionParser.Evaluate, and the result is written to a target cell. Adding or deleting a
' child row renumbers RowNo in m_dtTable, sums the parent's year columns again, rebuilds the grid
' through DelMergedCell, InitTblHead and FillcfgTableData_Sub, and records an undo entry through
' m_structUndo and AddUndo.
Imports System.Data.OleDb

Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid

Partial Public Class FrmReceiptData
    Inherits FrmMdiChild
    '特殊行，累计完成实物工程量、累计完成预算价、累计申报工程量、累计申报金额

    Private Sub txtFillPerson_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEvaPerson.DoubleClick, txtFillPerson.DoubleClick
        ' Both person boxes share this handler. The sender's name decides whether the dialog opens
        ' in filler mode, and after OK the chosen names go to the matching column of the
        ' INF_EvaluateInf row found by Me.Tag.
        Dim bIsFill As Boolean
        Dim drResult As DataRow
        Dim drLast As DataRow

        If CType(sender, TextBox).Name = "txtFillPerson" Then
            bIsFill = True
        Else
            bIsFill = False
        End If

        ' The dialog receives the box's current text, trimmed.
        Dim frm As New frmChild_SelPerson(bIsFill, Trim(CType(sender, TextBox).Text))
        If frm.ShowDialog() = DialogResult.OK Then
            With CType(sender, TextBox)
                .Text = frm.GetPersonNames
                Select Case .Name
                    Case "txtFillPerson"
                        drResult = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Me.Tag)

                        ' When no row matches the Tag, a new row is added that carries the Tag in
                        ' TBUID and only the filler name, so its other columns keep their
                        ' defaults.
                        If drResult Is Nothing Then
                            drLast = G_DataSet.Tables("INF_EvaluateInf").NewRow
                            drLast("TBUID") = Me.Tag
                            drLast("EITableFiller") = Trim(.Text)
                            G_DataSet.Tables("INF_EvaluateInf").Rows.Add(drLast)
                            drLast = Nothing
                        Else
                            drResult("EITableFiller") = Trim(.Text)
                        End If
                    Case "txtEvaPerson"
                        drResult = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Me.Tag)

                        If drResult Is Nothing Then
                            drLast = G_DataSet.Tables("INF_EvaluateInf").NewRow
                            drLast("TBUID") = Me.Tag
                            drLast("EIEvaluater") = Trim(.Text)
                            G_DataSet.Tables("INF_EvaluateInf").Rows.Add(drLast)
                            drLast = Nothing
                        Else
                            drResult("EIEvaluater") = CString(.Text, "")
                        End If
                End Select
            End With
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here on
        ' both the OK and the cancel path.
        frm.Dispose()
        drResult = Nothing
    End Sub

    Private Sub dtpFillDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFillDate.ValueChanged
        ' While m_bReLoad is set, values assigned to the picker in code are not written back to
        ' the row.
        If m_bReLoad = True Then Exit Sub
        Dim drResult As DataRow
        If m_dtTable Is Nothing = False Then
            drResult = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Me.Tag)
            If drResult Is Nothing = False Then
                ' Only the date part is compared, and the row is written only when the date
                ' differs. A DBNull column never equals a date, so an empty date is always filled.
                If dtpFillDate.Value.Date.Equals(drResult.Item("EITableFillDate")) = False Then
                    drResult.Item("EITableFillDate") = dtpFillDate.Value.Date()
                End If
            End If
        End If
        drResult = Nothing
    End Sub

    ''' <summary>
    ''' Recalculates every formula that uses the edited cell (RowID, iCol). Each matching
    ''' m_dtFormulaInf row names a relation in Receipts_RelationInf. All operands of that relation
    ''' are collected in FINo order, evaluated with RTFormula, and the result is placed at the
    ''' relation's target row RWUID and column RTCol.
    ''' </summary>
    Public Sub Autocaculate(ByVal RowID As Guid, ByVal iCol As Integer, ByVal cfgCur As ExtFlexGrid)
        Dim arlstTemp As New ArrayList
        Dim drRelationInf As DataRow
        Dim drRowInf As DataRow
        Dim drv_Formula As DataRowView
        Dim drv_Relation As DataRowView
        Dim dvFormula As DataView
        Dim dvFormula_Relation As DataView
        Dim exp As New ExpressionParser.Expression.ExpressionParser
        Dim rvalue As Object
        Dim iRelaCol As Integer
        Dim iRow As Integer
        Dim iCol_Data As Integer
        Dim iCol_Total As Integer
        Dim istrFormula As String
        Dim strDataList As String
        Dim strValueList As String

        Try
            If m_dtFormulaInf Is Nothing Then
                Exit Sub
            End If
            ' The grid column goes through GetColNo to give the value that is compared with FICol.
            iCol_Data = GetColNo(iCol)

            ' There are two views on the same table: the first lists the formulas that reference
            ' this cell, and the second is filtered again for each formula to list all of its
            ' operands.
            dvFormula = New DataView(m_dtFormulaInf)
            dvFormula_Relation = New DataView(m_dtFormulaInf)

            ' The Guid is quoted so the RowFilter compares it as a literal, giving for example
            ' FIRowID = '…' And FICol = 5.
            dvFormula.RowFilter = String.Format("{0} = '{1}' And {2} = {3}", _
                                                "FIRowID", RowID, _
                                                "FICol", iCol_Data)
            For Each drv_Formula In dvFormula
                istrFormula = ""
                ' If no relation matches FIRUID, the next line throws and the Catch ends the whole
                ' recalculation.
                drRelationInf = G_DataSet.Tables("Receipts_RelationInf").Rows.Find(drv_Formula.Item("FIRTUID"))
                istrFormula = RTrim(CType(drRelationInf.Item("RTFormula"), String))
                dvFormula_Relation.RowFilter = String.Format("{0} = '{1}'", _
                                                             "FIRTUID", drv_Formula.Item("FIRTUID"))
                ' Sorting by FINo makes arlstTemp hold the operands in the order Evaluate receives
                ' them.
                dvFormula_Relation.Sort = "FINo"

                ' The list is cleared for each formula so that operands from the previous formula
                ' are not passed on.
                arlstTemp.Clear()
                For Each drv_Relation In dvFormula_Relation
                    ' The branch depends on the edited RowID, not on the operand. A
                    ' Receipts_RowInf row takes one cell per operand, and a Receipts_Inf item
                    ' takes a whole column per operand.
                    drRowInf = G_DataSet.Tables("Receipts_RowInf").Rows.Find(RowID)
                    If drRowInf Is Nothing = False Then
                        '数据行
                        For iRow = 0 To cfgCur.Rows.Count - 1
                            ' Each operand's value is read from the row of cfgCur whose column 1
                            ' equals FIRowID, in the same column iCol. An operand with no such row
                            ' adds nothing to the list.
                            If drv_Relation.Item("FIRowID").Equals(cfgCur.Item(iRow, 1)) Then
                                arlstTemp.Add(cfgCur.Item(iRow, iCol))
                                Exit For
                            End If
                        Next
                    Else
                        If G_DataSet.Tables("Receipts_Inf").Rows.Find(RowID) Is Nothing = False Then
                            '数据项
                            iRelaCol = GetiCol(drv_Relation.Item("FICol"), iCol)
                            strValueList = ""
                            ' Row 0 is skipped and subtotal rows are left out, and DBNull counts
                            ' as 0. Values 3, DBNull and 5 build ",3,0,5", which is trimmed below
                            ' to one element "3,0,5".
                            For iRow = 1 To cfgTableData.Rows.Count - 1
                                '剔除小计行
                                If CString(cfgTableData.Item(iRow, 0), "") <> TEXT_SUBTOTAL Then
                                    If cfgTableData.Item(iRow, iRelaCol) Is DBNull.Value Then
                                        strValueList = strValueList & "," & 0
                                    Else
                                        strValueList = strValueList & "," & cfgTableData.Item(iRow, iRelaCol)
                                    End If
                                End If
                            Next
                            ' With no data rows the string stays empty and this operand is not
                            ' added.
                            If strValueList <> "" Then
                                strValueList = strValueList.Remove(0, 1)
                                arlstTemp.Add(strValueList)
                            End If
                        Else
                            ' When RowID is in neither table, the method ends, and the formulas
                            ' not yet handled are left as they are.
                            Exit Sub
                        End If
                    End If
                Next

                rvalue = exp.Evaluate(istrFormula, arlstTemp)

                ' If RWUID is not a Receipts_RowInf row, the evaluated result is not written
                ' anywhere.
                drRowInf = G_DataSet.Tables("Receipts_RowInf").Rows.Find(drRelationInf.Item("RWUID"))
                If drRowInf Is Nothing = False Then
                    iRelaCol = GetiCol(drRelationInf.Item("RTCol"), iCol)
                    ' RWSpecialRow 8 sends the result to the cfgDataTotal row whose column 1
                    ' equals RWUID.
                    If drRowInf.Item("RWSpecialRow") = 8 Then
                        For iRow = 0 To cfgDataTotal.Rows.Count - 1
                            If drRowInf.Item("RWUID").Equals(cfgDataTotal.Item(iRow, 1)) Then
                                cfgDataTotal.Item(iRow, iRelaCol) = rvalue
                                Exit For
                            End If
                        Next
                    ElseIf drRowInf.Item("RWSpecialRow") = 9 Then
                        ' For RWSpecialRow 9, rvalue is not used; rows 19, 21 and 22 of the column
                        ' are derived from rows 17, 18 and 20. With 1000, 50 and 10 this gives
                        ' 500, 50 and 450. When row 18 is 0 or null, row 19 becomes 0, row 21
                        ' becomes 1000*10/100=100 and row 22 becomes 900.
                        If CDouble(cfgTableData.Item(SPECIAL_ROW_SYF_ROW18, iRelaCol), 0) <> 0 Then
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iRelaCol) = (cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iRelaCol) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW18, iRelaCol)) / 100
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iRelaCol) = (cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iRelaCol) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW20, iRelaCol)) / 100
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW22, iRelaCol) = cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iRelaCol) - cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iRelaCol)
                        Else
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iRelaCol) = 0
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iRelaCol) = (cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iRelaCol) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW20, iRelaCol)) / 100
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW22, iRelaCol) = cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iRelaCol) - cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iRelaCol)
                        End If
                    ElseIf drRowInf.Item("RWSpecialRow") = 10 Then
                        ' For RWSpecialRow 10, row 19 is kept as it is, and rows 21 and 22 are
                        ' taken from row 19 when it is nonzero, otherwise from row 17. With 500
                        ' and 10 this gives 50 and 450.
                        If CDouble(cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iRelaCol), 0) <> 0 Then
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iRelaCol) = (cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iRelaCol) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW20, iRelaCol)) / 100
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW22, iRelaCol) = cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iRelaCol) - cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iRelaCol)
                        Else
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iRelaCol) = (cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iRelaCol) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW20, iRelaCol)) / 100
                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW22, iRelaCol) = cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iRelaCol) - cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iRelaCol)
                        End If

                    Else
                        ' Any other target row gets rvalue in the cfgTableData row whose column 1
                        ' equals RWUID, searching from row 1 past the header.
                        For iRow = 1 To cfgTableData.Rows.Count - 1
                            If drRowInf.Item("RWUID").Equals(cfgTableData.Item(iRow, 1)) Then
                                cfgTableData.Item(iRow, iRelaCol) = rvalue
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Appends to arrListData one value per m_dtFormulaInf row of relation guidREUID, in FINo
    ''' order. FIRow 0, or a value that converts to 0, means the current row intRow, and any other
    ''' FIRow is an absolute grid row. For example, FIRow 0, FICol 4 and intRow 7 read
    ''' cfgTableData(7,4). A grid name other than the two handled adds nothing.
    ''' </summary>
    Private Sub CollectData(ByVal guidREUID As Guid, ByRef arrListData As ArrayList, _
                            ByVal intRow As Integer, ByVal strFlexGridName As String)
        Dim dv As DataView
        Dim drv As DataRowView
        Dim intCol As Integer
        Dim intRowNo As Integer

        dv = New DataView(m_dtFormulaInf)
        dv.RowFilter = "FIREUID='" & guidREUID.ToString() & "'"
        dv.Sort = "FINo"
        For Each drv In dv
            If CInteger(drv.Row.Item("FIRow"), 0) = 0 Then
                intRowNo = intRow
            Else
                intRowNo = CInteger(drv.Row.Item("FIRow"), 0)
            End If
            intCol = CInteger(drv.Row.Item("FICol"), 0)
            Select Case strFlexGridName
                Case "cfgTableData"
                    arrListData.Add(cfgTableData.Item(intRowNo, intCol))
                Case "cfgDataTotal"
                    ' cfgDataTotal is always read at row 0, whatever FIRow holds.
                    intRowNo = 0
                    arrListData.Add(cfgDataTotal.Item(intRowNo, intCol))
            End Select
        Next
        drv = Nothing
        dv.Dispose()
        dv = Nothing
    End Sub

    ''' <summary>
    ''' For each RelationInf row of table m_TBUID whose REFormula starts with "=", the result of
    ''' CaculateFormula is placed at the grid row from GetRowNo(ROUID) and the column from
    ''' GetFldNo(FDUID).
    ''' </summary>
    Private Sub ReCalculatCell()
        Dim drRelation As DataRow       '关联公式
        Dim drRows() As DataRow
        Dim drResult() As DataRow
        Dim ReguidFD As Guid
        Dim iFldNo, iRowNo, iFieldNo As Integer    'iFieldNo是当前表的列号，iFldNo是列号
        Dim strTemp As String           '要替换的源单元格
        Dim strTemp2 As String          '要替换成的目标单元格
        Dim istrTBName As String
        Dim strFormula As String        '公式
        Dim RowIndex As Integer         '行数索引
        Dim strResult As Object         '结果
        Dim strText As String           '前五位公式代号
        Dim strFilter As String         '过滤条件
        Dim i As Integer

        If m_dtTable Is Nothing OrElse G_Formular Is Nothing Then Exit Sub
        drResult = G_DataSet.Tables("RelationInf").Select("TBUID='" & m_TBUID.ToString() & "'  ")
        For Each drRelation In drResult
            '工料汇总表中的行数索引
            iRowNo = GetRowNo(drRelation.Item("ROUID"))
            ' The field number from GetFldNo is shifted by one to give the grid column.
            iFldNo = GetFldNo(drRelation.Item("FDUID")) + 1
            strFormula = CStr(drRelation.Item("REFormula"))
            If strFormula.Chars(0) = "=" Then
                cfgTableData.Item(iRowNo, iFldNo) = CaculateFormula(drRelation.Item("REFormula"), m_TBUID, i, G_DataSet)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recalculates the whole current column from its column formula.
    ''' </summary>
    Private Sub cmdReCalcCol_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdReCalcCol.Click
        Dim arrListData As ArrayList
        Dim exp As New ExpressionParser.Expression.ExpressionParser
        Dim drSelect() As DataRow
        Dim drRelationInfSelect() As DataRow
        Dim guidFDUID As Guid
        Dim guidREUID As Guid
        Dim i As Integer
        Dim iRowCount As Integer
        Dim iCurCol As Integer
        Dim strCurFieldName As String
        Dim strFormula As String
        Dim strInf As String
        Dim strFilter As String

        Try
            ' Both m_dtTable and a nonzero m_intTblType must be present before any work starts.
            If m_dtTable Is Nothing Then Exit Sub

            If m_intTblType = 1 Then Exit Sub

            iRowCount = cfgTableData.Rows.Count
            '从上到下所有行
            iCurCol = cfgTableData.Col
            ' Row 0 holds the header text, which must equal an FDName of this table.
            strCurFieldName = RTrim(CString(cfgTableData.Item(0, iCurCol), ""))

            drSelect = G_DataSet.Tables("FieldInf").Select("TBUID='" & m_TBUID.ToString() & "' AND FDName='" & strCurFieldName & "'")
            ' Zero or several matching fields both stop the command, and so does anything other
            ' than exactly one RelationInf row of REFormulaType 3.
            If drSelect.Length <> 1 Then
                drSelect = Nothing
                Exit Sub
            Else
                guidFDUID = drSelect(0).Item("FDUID")
            End If
            strFilter = "TBUID='" & m_TBUID.ToString() & "' AND FDUID='" & guidFDUID.ToString() & "'"
            drRelationInfSelect = G_DataSet.Tables("RelationInf").Select(strFilter)
            If drRelationInfSelect.Length <> 1 Then
                drRelationInfSelect = Nothing
                Exit Sub
            Else
                If CInteger(drRelationInfSelect(0).Item("REFormulaType"), 0) <> 3 Then
                    drRelationInfSelect = Nothing
                    Exit Sub
                End If
            End If
            guidREUID = drRelationInfSelect(0).Item("REUID")
            strFormula = Trim(CString(drRelationInfSelect(0).Item("REFormula"), ""))
            Me.Cursor = Cursors.WaitCursor
            arrListData = New ArrayList
            ' Row 0 is the header, so data starts at row 1.
            For i = 1 To iRowCount - 1
                ' A row whose column 1 holds Nothing has no ID and is skipped.
                If cfgTableData.Item(i, 1) Is Nothing Then Continue For
                ' Clearing the list for each row keeps the operands from the previous row out of
                ' Evaluate.
                arrListData.Clear()
                '将本行的所有数据采集到ArrayList
                CollectData(guidREUID, arrListData, i, cfgTableData.Name)
                ' When nothing is collected, the cell keeps its value.
                If arrListData.Count > 0 Then
                    cfgTableData.Item(i, iCurCol) = exp.Evaluate(strFormula, arrListData)
                End If
            Next
            arrListData.Clear()
            arrListData = Nothing
            exp = Nothing
        Catch expErr As Exception

        Finally
            ' This runs after an exception too, so the wait cursor is always reset.
            If Not (arrListData Is Nothing) Then
                arrListData.Clear()
                arrListData = Nothing
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub C1cmdAddChildRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdAddChildRow.Click
        Dim iRow As Integer

        ' The parent is the selected row, whose column 1 ID is passed on to AddChildRow.
        iRow = cfgTableData.Row

        ' The undo entry keeps the parent's grid row in intRow and the new row in intRowSel, with
        ' intIndex 10.
        m_structUndo.intRow = iRow
        iRow = AddChildRow(iRow, cfgTableData.Item(cfgTableData.Row, 1))
        m_structUndo.intRowSel = iRow

        m_structUndo.intIndex = 10
        ' The new row's last column is the same column the delete handler reads as the parent ID.
        m_structUndo.objInfection2 = GetGuidString(cfgTableData.Item(iRow, cfgTableData.Cols.Count - 1))

        AddUndo()
    End Sub

    Private Sub C1cmdDelChildRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdDelChildRow.Click
        ' The selected row is removed, and the value in its last column is passed as its parent's
        ' ID.
        DelChildRow(cfgTableData.Row, cfgTableData.Item(cfgTableData.Row, cfgTableData.Cols.Count - 1))
    End Sub

    ''' <summary>
    ''' Inserts a child row right after the parent's last child, or right after the parent when it
    ''' has none. A parent at row 4 with children at RowNo 5 and 6 gets the new row at 7, and rows
    ''' numbered 7 and up move to 8 and up. The code uses the same number for RowNo and the grid row
    ''' index.
    ''' </summary>
    Private Function AddChildRow(ByVal intRow As Integer, ByVal UpLevelRowID As Guid) As Integer
        Dim drSelect() As DataRow
        Dim drValue As DataRow
        Dim drLast As DataRow
        Dim drFilter() As DataRow
        Dim drResult As DataRow

        Dim iNewRow As Integer
        Dim iMaxForecastYearCount As Integer
        Dim dblTemp As Double
        Dim iCurrentYear As Integer
        Dim iCol As Integer
        Dim istrFilter As String

        istrFilter = String.Format("{0} = '{1}'", _
                                   "UpLevelRow", UpLevelRowID)

        ' With the rows sorted by RowNo DESC, the first one holds the highest RowNo of the
        ' existing children.
        drSelect = m_dtTable.Select(istrFilter, "RowNo DESC")
        If drSelect.Length > 0 Then
            iNewRow = drSelect(0).Item("RowNo") + 1
        Else
            iNewRow = intRow + 1
        End If
        cfgTableData.Rows.Insert(iNewRow)

        ' Rows are shifted before the new row is added, so the new row itself is not renumbered.
        istrFilter = String.Format("{0} >= {1}", _
                                   "RowNo", iNewRow)
        drFilter = m_dtTable.Select(istrFilter)
        For Each drValue In drFilter
            drValue("RowNo") = drValue("RowNo") + 1
        Next

        drLast = m_dtTable.NewRow
        drLast("RowID") = System.Guid.NewGuid()
        drLast("RowNo") = iNewRow
        ' The count is taken before the add, so a third child is named 新增子项目3.
        drLast("项目") = "新增子项目" & CStr(drSelect.Length + 1)
        drLast("UpLevelRow") = UpLevelRowID
        m_dtTable.Rows.Add(drLast)

        istrFilter = String.Format("{0} = '{1}'", _
                                   "UpLevelRow", UpLevelRowID)
        drFilter = m_dtTable.Select(istrFilter)

        ' The years run from 第1年 to 第N年, where N comes from the first Receipts_CS row.
        iMaxForecastYearCount = CInt(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))

        ' For each year, the parent gets the sum of all its children, with null counted as 0.
        ' Children holding 100, 200 and null give 300.
        drResult = m_dtTable.Rows.Find(UpLevelRowID)
        If drResult Is Nothing = False Then
            For iCurrentYear = 1 To iMaxForecastYearCount
                dblTemp = 0.0#
                For Each drValue In drFilter
                    dblTemp = dblTemp + CDouble(drValue.Item("第" & CStr(iCurrentYear) & "年"), 0)
                Next
                drResult.Item("第" & CStr(iCurrentYear) & "年") = dblTemp
            Next
        End If

        ' The grid is rebuilt from m_dtTable, so the blank row inserted above is overwritten by
        ' the filled data.
        cfgTableData.DelMergedCell()
        InitTblHead()
        FillcfgTableData_Sub()
        Return iNewRow
    End Function

    Private Sub DelChildRow(ByVal intRow As Integer, ByVal UpLevelRowID As Guid)
        Dim RowID As Guid
        Dim drValue As DataRow
        Dim drResult As DataRow

        Dim drFilter() As DataRow
        Dim iCurrentYear As Integer
        Dim iMaxForecastYearCount As Integer
        Dim dblTemp As Double
        Dim iCol As Integer
        Dim istrFilter As String

        RowID = cfgTableData.Item(intRow, 1)
        drResult = m_dtTable.Rows.Find(RowID)
        If drResult Is Nothing = False Then
            ' A row marked Deleted is left out by the default Select below, so it is neither
            ' renumbered nor summed.
            drResult.Delete()
        End If

        '2)修正后续行行号   
        istrFilter = String.Format("{0} > {1}", _
                                   "RowNo", intRow)
        ' When intRow is 7, RowNo 8 and 9 become 7 and 8.
        drFilter = m_dtTable.Select(istrFilter, "RowNo")
        For Each drValue In drFilter
            drValue.Item("RowNo") = drValue.Item("RowNo") - 1
        Next

        '3)修正父行的值
        istrFilter = String.Format("{0} = '{1}'", _
                                   "UpLevelRow", UpLevelRowID)
        ' After the last child is removed, its parent's years sum to 0.
        drFilter = m_dtTable.Select(istrFilter)
        iMaxForecastYearCount = CInt(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))

        drResult = m_dtTable.Rows.Find(UpLevelRowID)
        If drResult Is Nothing = False Then
            For iCurrentYear = 1 To iMaxForecastYearCount
                dblTemp = 0.0#
                For Each drValue In drFilter
                    dblTemp = dblTemp + CDouble(drValue.Item("第" & CStr(iCurrentYear) & "年"), 0)
                Next
                drResult.Item("第" & CStr(iCurrentYear) & "年") = dblTemp
            Next
        End If

        ' Without the parent row no undo entry is recorded.
        If drResult Is Nothing = False Then
            ' No grid refill has happened yet, so Clip still holds the deleted row's cells from
            ' column 2 to the last. The undo entry keeps that text together with the parent's
            ' RowNo, the removed row, intIndex 11 and the parent ID.
            m_structUndo.intRow = CInt(drResult.Item("RowNo"))
            m_structUndo.intRowSel = intRow
            m_structUndo.intIndex = 11
            m_structUndo.objInfection2 = GetGuidString(UpLevelRowID)
            ' Clip returns the text of the current selection, so this Select has to come first.
            cfgTableData.Select(intRow, 2, intRow, cfgTableData.Cols.Count - 1, False)
            m_structUndo.strTextBef = cfgTableData.Clip
            AddUndo()
        End If

        cfgTableData.DelMergedCell()
        InitTblHead()
        FillcfgTableData_Sub()
        ' The parent's years summed again are recalculated as a typed value is (its formula rows,
        ' such as 利润), with cause 0: InitTblHead left the cause of filling the grid.
        m_intCellChangeCause = 0
        ' Year 1 maps to grid column 4, and year N maps to column 3+N.
        For iCurrentYear = 1 To iMaxForecastYearCount
            Autocaculate(UpLevelRowID, 3 + iCurrentYear, cfgTableData)
        Next
    End Sub

End Class
