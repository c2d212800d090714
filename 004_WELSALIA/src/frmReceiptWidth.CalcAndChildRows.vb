' Handles the editing logic of a receipt table form: it records the fill person, the evaluator and
' the fill date in the evaluation table keyed by the form's Tag, recalculates cells linked by
' formulas, and adds or removes child rows under a parent item. Recalculation reads the formula
' and relation tables in G_DataSet and gathers operand values from the grids in operand order. It
' evaluates them with ExpressionParser and writes the result back to cfgTableData or cfgDataTotal.
' Adding and deleting child rows keep m_dtTable's RowNo sequence contiguous, re-sum the parent's
' yearly columns from its children, rebuild the grid from m_dtTable and record undo entries.
' Deletion then reruns Autocaculate on the parent's year columns.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid


Partial Public Class frmReceiptWidth

    Inherits FrmMdiChild

    ''' <summary>
    ''' Both person boxes share this handler, and the sender's control name decides which evaluation
    ''' column is written. The dialog receives the trimmed current text and a flag telling it which
    ''' of the two boxes invoked it.
    ''' </summary>
    Private Sub txtFillPerson_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFillPerson.DoubleClick, txtEvaPerson.DoubleClick
        Dim blnFillPersonTextBox As Boolean
        Dim rowEvaluate As DataRow
        Dim newRow As DataRow
        Dim formPerson As frmChild_SelPerson
        Dim personName As TextBox

        personName = DirectCast(sender, TextBox)

        If personName.Name = "txtFillPerson" Then
            blnFillPersonTextBox = True
        Else
            blnFillPersonTextBox = False
        End If

        formPerson = New frmChild_SelPerson(blnFillPersonTextBox, Trim(personName.Text))
        ' On cancel nothing changes. On OK the box text is replaced by the dialog's names and then
        ' copied into the evaluation row for this form, which is looked up by Me.Tag.
        If formPerson.ShowDialog() = Windows.Forms.DialogResult.OK Then
            personName.Text = formPerson.GetPersonNames
            Select Case personName.Name
                Case "txtFillPerson"
                    rowEvaluate = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Me.Tag)
                    ' The evaluation row is created on first use, holding only the key and the one
                    ' field being set. Later edits from either box update that same row in place.
                    If rowEvaluate Is Nothing Then
                        newRow = G_DataSet.Tables("INF_EvaluateInf").NewRow()
                        newRow("TBUID") = Me.Tag
                        newRow("EITableFiller") = Trim(personName.Text)
                        G_DataSet.Tables("INF_EvaluateInf").Rows.Add(newRow)
                        newRow = Nothing
                    Else
                        rowEvaluate("EITableFiller") = Trim(personName.Text)
                    End If

                Case "txtEvaPerson"
                    rowEvaluate = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Me.Tag)
                    If rowEvaluate Is Nothing Then
                        newRow = G_DataSet.Tables("INF_EvaluateInf").NewRow()
                        newRow("TBUID") = Me.Tag
                        newRow("EIEvaluater") = Trim(personName.Text)
                        G_DataSet.Tables("INF_EvaluateInf").Rows.Add(newRow)
                        newRow = Nothing
                    Else
                        rowEvaluate("EIEvaluater") = CString(personName.Text, "")
                    End If

            End Select
        End If

        rowEvaluate = Nothing
    End Sub

    Private Sub dtpFillDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFillDate.ValueChanged
        Dim rowFillStatus As DataRow

        ' While m_bReLoad is set, values loaded into the picker are not written back as edits.
        If m_bReLoad Then
            Exit Sub
        End If
        If Not m_dtTable Is Nothing Then
            rowFillStatus = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Me.Tag)
            ' Unlike the person boxes, the date never creates the evaluation row. It is written
            ' only when a row for Me.Tag already exists, as the date part only, and only when it
            ' differs from the stored value; a DBNull stored value never equals a date, so it gets
            ' overwritten.
            If rowFillStatus Is Nothing Then
            Else
                If dtpFillDate.Value.Date.Equals(rowFillStatus("EITableFillDate")) = False Then
                    rowFillStatus("EITableFillDate") = dtpFillDate.Value.Date
                End If
            End If
        End If
        rowFillStatus = Nothing

    End Sub

    ''' <summary>
    ''' 根据某研究内容某一列的值计算关联列的值。
    ''' </summary>
    ''' <param name="RowID">行ID</param>
    ''' <param name="iCol">列号，是cfgTableData的列号。</param>
    ''' <remarks></remarks>
    Public Sub Autocaculate(ByVal RowID As Guid, ByVal iCol As Integer, ByVal cfgCur As ExtFlexGrid)
        Dim rowRelation As DataRow
        Dim rowData As DataRow
        Dim dvrCur As DataRowView
        Dim dvrRef As DataRowView
        Dim dvCur As DataView
        Dim dvRef As DataView
        Dim listData As ArrayList = New ArrayList()
        Dim dataList As ArrayList = New ArrayList()
        Dim exprParser As ExpressionParser.Expression.ExpressionParser = New ExpressionParser.Expression.ExpressionParser()
        Dim iRow As Integer
        Dim iColDst As Integer
        Dim iColSrc As Integer
        Dim result As Object
        Dim strFormula As String
        Dim strRowIDList As String
        Dim i As Integer
        Dim j As Integer
        Dim ex As Exception

        Try
            ' Without a loaded formula table there are no dependencies, so there is nothing to
            ' propagate.
            If m_dtFormulaInf Is Nothing Then
                Exit Sub
            End If

            ' iCol is a grid column, and GetColNo maps it to the numbering used in FICol. The
            ' filter therefore selects every formula that uses this exact cell (RowID, column) as
            ' an operand.
            iColSrc = GetColNo(iCol)
            dvCur = New DataView(m_dtFormulaInf)
            dvRef = New DataView(m_dtFormulaInf)

            dvCur.RowFilter = String.Format("{0} = '{1}' And {2} = {3}", _
                                                "FIRowID", RowID, "FICol", iColSrc)

            ' Each matching formula is handled on its own: one edited cell can feed several
            ' formulas, and each formula writes to its own target.
            For Each dvrCur In dvCur
                '要设置的单元格所在的公式。
                strFormula = ""
                rowRelation = G_DataSet.Tables("Receipts_RelationInf").Rows.Find( _
                                             dvrCur("FIRTUID"))
                strFormula = RTrim(rowRelation("RTFormula"))

                '采集该公式相关表格数据。

                listData.Clear()
                ' These are all the operand rows of the same formula, ordered by FINo, so
                ' positions in listData follow the operand order that RTFormula expects.
                dvRef.RowFilter = String.Format("{0} = '{1}'", _
                                                    "FIRTUID", dvrCur("FIRTUID"))
                dvRef.Sort = "FINo"
                For Each dvrRef In dvRef
                    ' Where RowID is found decides the operand kind. A Receipts_RowInf row gives
                    ' row-wise operands, each read from grid column iCol of the grid row whose
                    ' column 1 equals the operand's FIRowID. A Receipts_Inf entry gives
                    ' column-wise operands. Finding neither leaves the whole method, and cells
                    ' written for earlier formulas keep their values.
                    rowData = G_DataSet.Tables("Receipts_RowInf").Rows.Find(RowID)
                    If Not rowData Is Nothing Then
                        '一行中的数据。
                        For j = 0 To cfgCur.Rows.Count - 1
                            If dvrRef("FIRowID").Equals(cfgCur.Item(j, 1)) Then
                                listData.Add(cfgCur.Item(j, iCol))
                                Exit For
                            End If
                        Next
                    Else
                        If Not G_DataSet.Tables("Receipts_Inf").Rows.Find(RowID) Is Nothing Then
                            '一列中的数据。
                            iColDst = GetiCol(CInt(dvrRef("FICol")), iCol)

                            ' A column operand becomes one comma-joined string of the column's
                            ' data rows, with blanks read as 0; for example, values 5, DBNull and
                            ' 7 give "5,0,7" once the leading comma is removed. If no row
                            ' qualifies, the operand is left out and listData gets shorter.
                            strRowIDList = ""
                            For j = 1 To cfgTableData.Rows.Count - 1
                                '小计行不加入到计算中。
                                If CString(cfgTableData.Item(j, 0), "") <> TEXT_SUBTOTAL Then
                                    If cfgTableData.Item(j, iColDst) Is DBNull.Value Then
                                        strRowIDList = strRowIDList & "," & 0
                                    Else
                                        strRowIDList = strRowIDList & "," & cfgTableData.Item(j, iColDst)
                                    End If
                                End If
                            Next
                            If strRowIDList <> "" Then
                                strRowIDList = strRowIDList.Remove(0, 1)
                                listData.Add(strRowIDList)
                            End If
                        Else
                            Exit Sub
                        End If
                    End If
                Next

                result = exprParser.Evaluate(strFormula, listData)

                ' The target is the relation's RWUID row, in column RTCol mapped through GetiCol.
                ' If that row is not in Receipts_RowInf, the computed result is discarded.
                rowData = G_DataSet.Tables("Receipts_RowInf").Rows.Find( _
                                             rowRelation("RWUID"))
                If Not rowData Is Nothing Then
                    iColDst = GetiCol(CInt(rowRelation("RTCol")), iCol)
                    ' Special row 8 lives in the totals grid, so the result is written there.
                    ' Special rows 9 and 10 do not take the result at all. Instead they trigger a
                    ' recalculation of fixed rows 17 to 22 (row 9) or 21 and 22 (row 10) in the
                    ' same column.
                    If rowData("RWSpecialRow") = 8 Then
                        For i = 0 To cfgDataTotal.Rows.Count - 1
                            If rowData("RWUID").Equals(cfgDataTotal.Item(i, 1)) Then
                                cfgDataTotal.Item(i, iColDst) = result
                                Exit For
                            End If
                        Next
                    Else
                        If rowData("RWSpecialRow") = 9 Then

                            ' Example for row 9: with 1000 in ROW17, 50 in ROW18 and 10 in ROW20,
                            ' ROW19 becomes 500, ROW21 becomes 50 and ROW22 becomes 450. With
                            ' ROW18 at 0, ROW19 is set to 0 and ROW21 and ROW22 are based on ROW17
                            ' instead, giving 100 and 900.
                            If CDouble(cfgTableData.Item(SPECIAL_ROW_SYF_ROW18, iColDst), 0.0) <> 0 Then
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iColDst) = _
                                            (cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iColDst) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW18, iColDst)) / 100
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iColDst) = _
                                            (cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iColDst) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW20, iColDst)) / 100
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW22, iColDst) = _
                                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iColDst) - cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iColDst)
                            Else
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iColDst) = 0
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iColDst) = _
                                        (cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iColDst) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW20, iColDst)) / 100
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW22, iColDst) = _
                                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iColDst) - cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iColDst)
                            End If
                        ElseIf rowData("RWSpecialRow") = 10 Then
                            ' Row 10 uses ROW19 as the base when it is nonzero and ROW17
                            ' otherwise. ROW21 and ROW22 are refreshed here, and ROW19 is not
                            ' written.
                            If CDouble(cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iColDst), 0.0) <> 0.0 Then
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iColDst) = _
                                        (cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iColDst) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW20, iColDst)) / 100
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW22, iColDst) = _
                                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW19, iColDst) - cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iColDst)
                            Else
                                '此时理论上永远不会进入。
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iColDst) = _
                                        (cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iColDst) * cfgTableData.Item(SPECIAL_ROW_SYF_ROW20, iColDst)) / 100
                                cfgTableData.Item(SPECIAL_ROW_SYF_ROW22, iColDst) = _
                                            cfgTableData.Item(SPECIAL_ROW_SYF_ROW17, iColDst) - cfgTableData.Item(SPECIAL_ROW_SYF_ROW21, iColDst)
                            End If
                        Else
                            ' For an ordinary target row, the first grid row below the header
                            ' whose column 1 holds RWUID receives the result.
                            For i = 1 To cfgTableData.Rows.Count - 1
                                If rowData("RWUID").Equals(cfgTableData.Item(i, 1)) Then
                                    cfgTableData.Item(i, iColDst) = result
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next

        Catch ex
            ' A failure is only shown in a message box; cells written before it keep their new
            ' values.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub CollectData(ByVal guidREUID As Guid, _
                                ByRef arrListData As ArrayList, _
                                ByVal intRow As Integer, _
                                ByVal strFlexGridName As String)

        Dim dvrL As DataRowView
        Dim dvL As DataView = New DataView(m_dtFormulaInf)

        ' Appends the value of each operand cell of relation guidREUID to arrListData in FINo
        ' order, so the list lines up with the formula's operand positions. Any grid name other
        ' than the two handled appends nothing.
        dvL.RowFilter = "FIREUID='" + guidREUID.ToString() + "'"
        dvL.Sort = "FINo"
        For Each dvrL In dvL
            Dim intFIRow As Integer
            Dim intFICol As Integer

            ' An FIRow of 0, or a value that does not convert, means the row being calculated:
            ' with intRow 6 it reads row 6, while an FIRow of 3 always reads row 3. This lets one
            ' formula apply to every row.
            If CInteger(dvrL.Row("FIRow"), 0) = 0 Then
                intFIRow = intRow
            Else
                intFIRow = CInteger(dvrL.Row("FIRow"), 0)
            End If
            intFICol = CInteger(dvrL.Row("FICol"), 0)
            Select Case strFlexGridName
                Case "cfgTableData"
                    arrListData.Add(cfgTableData.Item(intFIRow, intFICol))
                Case "cfgDataTotal"
                    ' cfgDataTotal operands are always read from its row 0, whatever FIRow says.
                    intFIRow = 0
                    arrListData.Add(cfgDataTotal.Item(intFIRow, intFICol))
            End Select
        Next
        dvrL = Nothing
        dvL.Dispose()
        dvL = Nothing
    End Sub

    ''' <summary>
    ''' 仅重新计算状态为计算的单元格。
    ''' </summary>
    ''' <remarks>此函数最主要用于重新合计定义及重新计算定义后，重新计算各单元格。</remarks>
    Private Sub ReCalculatCell()
        Dim dtrAffect As DataRow
        Dim dtrsAffect() As DataRow
        Dim dtrRelation As DataRow
        Dim dtrsRelation() As DataRow
        Dim dtrData As DataRow
        Dim dtrsData() As DataRow
        Dim reuid As Guid
        Dim iCol As Integer
        Dim iRow As Integer
        Dim intAffect As Integer
        Dim strFormular As String
        Dim strREUID As String
        Dim strWhere As String   'FilterString.

        ' Both the table and the global formula store must be present, otherwise nothing is
        ' recalculated.
        If Me.m_dtTable Is Nothing OrElse basGlobalVar.G_Formular Is Nothing Then
            Exit Sub
        End If

        ' Every relation of this table is visited, and only formulas starting with "=" are
        ' computed; other relations leave their cells untouched. The target row comes from ROUID,
        ' and the column is the field number shifted by one to the grid's column numbering.
        dtrsRelation = G_DataSet.Tables("RelationInf").Select("TBUID='" & CStr(m_TBUID.ToString) & "'  ")
        For Each dtrRelation In dtrsRelation
            iRow = GetRowNo(CType(dtrRelation("ROUID"), Guid))

            iCol = GetFldNo(CType(dtrRelation("FDUID"), Guid)) + 1
            strFormular = CString(dtrRelation("REFormula"), "")
            If strFormular.StartsWith("=") Then
                cfgTableData.Item(iRow, iCol) = _
                    CaculateFormula(strFormular, Me.m_TBUID, intAffect, G_DataSet)
                dtrRelation("REFormula") = strFormular
            End If
        Next
    End Sub

    '重新计算一列
    Private Sub cmdReCalcCol_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdReCalcCol.Click
        Dim listData As ArrayList
        Dim dtrFieldInf() As DataRow, dtrRelationInf() As DataRow, strFilter As String, reuidCol As Guid, guidField As Guid
        Dim iRowCount As Integer, iCol As Integer, iRow As Integer, strNameCurCol As String, strFormular As String
        Dim exprParser As ExpressionParser.Expression.ExpressionParser = New ExpressionParser.Expression.ExpressionParser()
        Dim ex As Exception
        Try
            If Me.m_dtTable Is Nothing Then
                Exit Sub
            End If
            ' 如果是输入类表格
            If m_intTblType = 1 Then
                Exit Sub
            End If

            iRowCount = cfgTableData.Rows.Count
            iCol = cfgTableData.Col
            ' The header text in row 0 is used as the field name. It must match exactly one
            ' FieldInf row of this table, and that field must match exactly one RelationInf row;
            ' otherwise the command does nothing.
            strNameCurCol = RTrim(CString(cfgTableData.Item(0, iCol), ""))
            dtrFieldInf = G_DataSet.Tables("FieldInf").Select("TBUID='" & m_TBUID.ToString & "' AND FDName='" & strNameCurCol & "'")
            If dtrFieldInf.Length <> 1 Then
                dtrFieldInf = Nothing
                Exit Sub
            End If
            guidField = CType(dtrFieldInf(0)("FDUID"), Guid)
            strFilter = "TBUID='" & m_TBUID.ToString & "' AND FDUID='" & guidField.ToString & "'"
            dtrRelationInf = G_DataSet.Tables("RelationInf").Select(strFilter)
            If dtrRelationInf.Length <> 1 Then
                dtrRelationInf = Nothing
                Exit Sub
            End If

            ' Only formula type 3 is recomputed by this command.
            If CInteger(dtrRelationInf(0)("REFormulaType"), 0) <> 3 Then
                dtrRelationInf = Nothing
                Exit Sub '不是合计的则退出。
            End If
            reuidCol = CType(dtrRelationInf(0)("REUID"), Guid)
            strFormular = Trim(CString(dtrRelationInf(0)("REFormula"), ""))

            Me.Cursor = Cursors.WaitCursor
            listData = New ArrayList

            ' Every data row is evaluated with the same formula, and FIRow 0 operands resolve to
            ' the row being evaluated. Rows whose column 1 cell is empty are skipped, and rows
            ' that yield no operands keep their old value.
            For iRow = 1 To iRowCount - 1
                If cfgTableData.Item(iRow, 1) Is Nothing Then
                Else
                    listData.Clear()
                    CollectData(reuidCol, listData, iRow, Me.cfgTableData.Name)

                    If listData.Count > 0 Then
                        cfgTableData.Item(iRow, iCol) = exprParser.Evaluate(strFormular, listData)
                    End If

                End If
            Next

            listData.Clear()
            listData = Nothing

            exprParser = Nothing
        Catch ex
            MessageBox.Show(ex.Message)
        Finally
            If Not listData Is Nothing Then
                listData.Clear()
                listData = Nothing
            End If
            ' The Finally block restores the cursor even after an error has been shown.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '添加子项目
    Private Sub C1cmdAddChildRow_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles C1cmdAddChildRow.Click
        Dim intNewRowNo As Integer
        ' The selected row is the parent, and its column 1 ID becomes UpLevelRow. The undo entry
        ' of kind 10 is completed only after AddChildRow returns, because the new row number, and
        ' the ID read from the new row's last column, exist only once the grid has been rebuilt.
        intNewRowNo = Me.cfgTableData.Row
        m_structUndo.intRow = intNewRowNo
        intNewRowNo = Me.AddChildRow(intNewRowNo, CType(Me.cfgTableData.Item(Me.cfgTableData.Row, 1), Guid))
        m_structUndo.intRowSel = intNewRowNo
        m_structUndo.intIndex = 10
        m_structUndo.objInfection2 = GetGuidString(CType(Me.cfgTableData.Item(intNewRowNo, Me.cfgTableData.Cols.Count - 1), Guid))
        AddUndo()

    End Sub

    '删除子项目
    Private Sub C1cmdDelChildRow_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles C1cmdDelChildRow.Click

        ' Passes the selected row and the ID in its last grid column, which DelChildRow treats as
        ' the parent; the child's own ID is read from column 1 inside DelChildRow.
        DelChildRow(Me.cfgTableData.Row, CType(Me.cfgTableData.Item(Me.cfgTableData.Row, Me.cfgTableData.Cols.Count - 1), Guid))
    End Sub

    Private Function AddChildRow(ByVal intRow As Integer, _
                                ByVal UpLevelRowID As Guid) As Integer
        Dim rowNewData As DataRow
        Dim rowUpLevel As DataRow
        Dim dataRowTmp As DataRow
        Dim rowsSelect() As DataRow
        Dim rowsChild() As DataRow
        Dim intNewRowNo As Integer
        Dim i As Integer
        Dim intForecastYearCount As Integer
        Dim dblSum As Double
        Dim strFilter As String

        strFilter = String.Format("{0} = '{1}'", "UpLevelRow", UpLevelRowID)
        '在插入行时，保证了插入的记录将是该组的最后一行。
        rowsSelect = m_dtTable.Select(strFilter, "RowNo DESC") '将结果降序。

        If rowsSelect.Length > 0 Then
            ' The new child goes right after the parent's last existing child. A parent at 5 with
            ' children at 6 and 7 gets the new row at 8; with no children it gets intRow + 1,
            ' which is 6.
            intNewRowNo = rowsSelect(0)("RowNo") + 1
        Else
            intNewRowNo = intRow + 1
        End If

        ' RowNo is treated as the grid row index. A grid row is inserted at that index and every
        ' data row at or after it moves down one. The shift happens before the new row is added,
        ' so the new row is not shifted itself.
        cfgTableData.Rows.Insert(intNewRowNo)

        strFilter = String.Format("{0} >= {1}", "RowNo", intNewRowNo)
        rowsChild = m_dtTable.Select(strFilter)
        For Each dataRowTmp In rowsChild
            dataRowTmp("RowNo") = dataRowTmp("RowNo") + 1
        Next

        rowNewData = m_dtTable.NewRow()

        rowNewData("RowID") = Guid.NewGuid
        rowNewData("RowNo") = intNewRowNo
        ' The label's number is the count of existing siblings plus one, counted before the add;
        ' for example, two existing children give 3.
        rowNewData("项目") = "新增子项目" & CStr((rowsSelect.Length + 1))
        rowNewData("UpLevelRow") = UpLevelRowID
        m_dtTable.Rows.Add(rowNewData)

        '分项目求和。
        strFilter = String.Format("{0} = '{1}'", "UpLevelRow", UpLevelRowID)
        rowsChild = m_dtTable.Select(strFilter)

        ' Receipts_CS must contain a row, since its count sets how many year columns are
        ' re-summed. Each year of the parent becomes the sum of that year over all its children,
        ' with blanks counted as 0.
        intForecastYearCount = G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount")
        rowUpLevel = m_dtTable.Rows.Find(UpLevelRowID)

        If Not rowUpLevel Is Nothing Then
            For i = 1 To intForecastYearCount
                dblSum = 0
                For Each dataRowTmp In rowsChild
                    dblSum = dblSum + CDouble(dataRowTmp("第" & CStr(i) & "年"), 0.0)
                Next
                rowUpLevel("第" & CStr(i) & "年") = dblSum
            Next
        End If
        ' The grid is rebuilt from m_dtTable after the data change, so merged cells, header and
        ' contents reflect the new set of rows.
        cfgTableData.DelMergedCell()
        Me.InitTblHead()
        FillcfgTableData_Sub()
        Return intNewRowNo
    End Function

    Private Sub DelChildRow(ByVal intRow As Integer, ByVal UpLevelRowID As Guid)
        Dim guidChildRowID As Guid
        Dim dataRowCur As DataRow
        Dim rowUpLevel As DataRow
        Dim dataRowTmp As DataRow
        Dim rowsSelect() As DataRow
        Dim rowsChild() As DataRow
        Dim i As Integer
        Dim intForecastYearCount As Integer
        Dim dblSum As Double
        Dim strFilter As String

        guidChildRowID = CType(Me.cfgTableData.Item(intRow, 1), Guid)

        ' Delete only marks the row as deleted. The Select calls below return current rows only,
        ' so the deleted row is left out of the renumbering and the sums.
        dataRowCur = Me.m_dtTable.Rows.Find(guidChildRowID)
        If Not dataRowCur Is Nothing Then
            dataRowCur.Delete()
        End If

        ' Rows after the removed one move up by one, which keeps RowNo contiguous and aligned with
        ' the grid rows.
        strFilter = String.Format("{0} > {1}", "RowNo", intRow)
        rowsSelect = m_dtTable.Select(strFilter, "RowNo")
        '行号减一。
        For Each dataRowTmp In rowsSelect
            dataRowTmp("RowNo") = dataRowTmp("RowNo") - 1
        Next

        ' The parent's years are re-summed from the remaining children; when no child is left,
        ' each year becomes 0.
        strFilter = String.Format("{0} = '{1}'", "UpLevelRow", UpLevelRowID)
        rowsChild = m_dtTable.Select(strFilter)

        intForecastYearCount = G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount")
        rowUpLevel = m_dtTable.Rows.Find(UpLevelRowID)

        If Not rowUpLevel Is Nothing Then
            For i = 1 To intForecastYearCount
                dblSum = 0
                For Each dataRowTmp In rowsChild
                    dblSum = dblSum + CDouble(dataRowTmp("第" & CStr(i) & "年"), 0.0)
                Next
                rowUpLevel("第" & CStr(i) & "年") = dblSum
            Next
        End If

        ' Undo is recorded only when the parent is found. Kind 11 stores the parent's RowNo, the
        ' removed position and the parent ID. The clip of columns 2 to the last is taken before
        ' the grid is refilled, while it still shows the deleted row's values.
        If Not rowUpLevel Is Nothing Then
            Me.m_structUndo.intRow = rowUpLevel("RowNo")
            Me.m_structUndo.intRowSel = intRow
            Me.m_structUndo.intIndex = 11
            Me.m_structUndo.objInfection2 = GetGuidString(UpLevelRowID)

            Me.cfgTableData.Select(intRow, 2, intRow, Me.cfgTableData.Cols.Count - 1, False)
            Me.m_structUndo.strTextBef = Me.cfgTableData.Clip
            AddUndo()
        End If

        cfgTableData.DelMergedCell()
        Me.InitTblHead()
        FillcfgTableData_Sub()
        ' The parent's years summed again are recalculated as a typed value is (its formula rows),
        ' with cause 0: InitTblHead left the cause of filling the grid.
        m_intCellChangeCause = 0
        ' Year i sits in grid column 3 + i, so year 1 is column 4. Recalculating with the parent's
        ' ID passes the new sums on to every formula that uses them.
        For i = 1 To intForecastYearCount
            Call Autocaculate(UpLevelRowID, 3 + i, Me.cfgTableData)
        Next

    End Sub

End Class
