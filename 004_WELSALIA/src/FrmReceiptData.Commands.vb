' Handles the receipt-data form's commands: the toolbar button dispatcher, the grid's right-click
' menu, the edit-menu handlers, and helpers that copy pasted cells into the backing table, delete
' rows, add subtotals and record undo steps. Grid column 1 holds each row's GUID key, which links
' it to m_dtTable through Rows.Find. Column 0 holds the row number or the subtotal marker text,
' and row 0 holds the column IDs used as DataTable column names. Filter and sort put
' m_intDataViewMode in 2 and disable the edit commands; button 9 returns to mode 1 and enables
' them again.
Imports C1.Win.C1Command

Partial Public Class FrmReceiptData
    Inherits FrmMdiChild

    '检测到系统中没有安装打印机，提示的语句

    Private Function IsMemRow1(ByVal strguidRowID As String) As Boolean
        '此行是否是内存行
        Dim rowTemp As DataRow
        ' The result defaults to False, so a GUID that matches no row also gives False; a null
        ' COSDataSource is read as 0 by CInteger.
        IsMemRow1 = False
        rowTemp = m_dtTable.Rows.Find(GetGUIDByStr(strguidRowID))
        If Not rowTemp Is Nothing Then
            If CInteger(rowTemp("COSDataSource"), 0) = DB_DATASOURCE_MEMROW Then
                IsMemRow1 = True
            Else
                IsMemRow1 = False
            End If
        End If

        rowTemp = Nothing
    End Function
    ''' <summary>
    ''' Copies a pasted block from the grid into m_dtTable: the rows intRowBegin..intRowEnd, limited
    ''' to the columns between Col and ColSel.
    ''' </summary>
    Private Sub PasteDataToDataTable(ByVal intRowBegin As Integer, ByVal intRowEnd As Integer)
        Dim rowExcel As DataRow
        Dim rowNew As DataRow
        Dim guidRowID As Guid
        Dim intColIndexBegin As Integer
        Dim intColIndexEnd As Integer
        Dim strColID As String
        Dim intColIndex As Integer
        Dim intIndex As Integer
        Dim intTemp As Integer

        Dim intRowNo As Integer


        ' A reversed range is not swapped; the end is raised to the begin, so (5, 3) processes
        ' only row 5.
        If intRowBegin > intRowEnd Then intRowEnd = intRowBegin
        ' Puts the column bounds in ascending order whichever way the selection was dragged; for
        ' example, Col=6 and ColSel=4 give columns 4..6.
        If cfgTableData.ColSel > cfgTableData.Col Then
            intColIndexBegin = cfgTableData.Col
            intColIndexEnd = cfgTableData.ColSel

        Else
            intColIndexBegin = cfgTableData.ColSel
            intColIndexEnd = cfgTableData.Col
        End If

        For intTemp = intRowBegin To intRowEnd
            ' A row with a GUID already has a DataRow, which is updated in place; if the lookup
            ' fails because the row was deleted, the row is skipped.
            If Not cfgTableData(intTemp, 1) Is Nothing Then
                rowExcel = m_dtTable.Rows.Find(cfgTableData(intTemp, 1))
                If Not rowExcel Is Nothing Then
                    For intIndex = intColIndexBegin To intColIndexEnd
                        ' The trimmed header text in grid row 0 is the DataTable column name, so
                        ' the header and the column must match exactly.
                        strColID = RTrim(CString(cfgTableData(0, intIndex), ""))
                        ' Empty grid cells become DBNull rather than Nothing, which a DataRow
                        ' column will not accept.
                        If cfgTableData(intTemp, intIndex) Is Nothing Then
                            rowExcel(strColID) = DBNull.Value
                        Else
                            rowExcel(strColID) = cfgTableData(intTemp, intIndex)
                        End If
                    Next
                Else
                    '已经删除
                End If

                rowExcel = Nothing
            Else
                ' Blank grid rows get a new DataRow only when m_intTblType is 1; for other table
                ' types the pasted values stay in the grid alone.
                If m_intTblType = 1 Then
                    rowNew = m_dtTable.NewRow
                    guidRowID = System.Guid.NewGuid()
                    intRowNo = GetCurRowNo(intTemp)
                    ' The new GUID and row number go into the grid first, so later lookups through
                    ' column 1 find this row.
                    cfgTableData(intTemp, 1) = guidRowID
                    cfgTableData(intTemp, 0) = intRowNo

                    rowNew("RowID") = guidRowID
                    rowNew("RowNo") = intRowNo

                    For intIndex = intColIndexBegin To intColIndexEnd
                        strColID = RTrim(CString(cfgTableData(0, intIndex), ""))

                        If cfgTableData(intTemp, intIndex) Is Nothing Then
                            rowNew(strColID) = DBNull.Value
                        Else
                            rowNew(strColID) = cfgTableData(intTemp, intIndex)
                        End If
                    Next
                    ' Only the selected columns are filled; the other columns of the new row keep
                    ' their DataTable defaults.
                    m_dtTable.Rows.Add(rowNew)
                    rowNew = Nothing
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' DataRow.Delete only marks an existing row as Deleted until changes are accepted, but it
    ''' removes a newly added row outright; a GUID with no matching row is ignored.
    ''' </summary>
    Private Sub PasteDataDel(ByVal guidRowID As Guid)
        Dim rowExcel As DataRow
        rowExcel = m_dtTable.Rows.Find(guidRowID)
        If Not rowExcel Is Nothing Then
            rowExcel.Delete()
        Else
            '已经删除
        End If
    End Sub

    ''' <summary>
    ''' Reads this receipt's special rows from Receipts_RowInf and stores each one's RWUID in the
    ''' field that matches its RWSpecialRow code 1–7. Codes outside 1–7 are ignored. If two rows
    ''' share a code, the last one in view order wins. Fields with no matching row keep their
    ''' previous value.
    ''' </summary>
    Private Sub SetSpecialRowID()
        Dim datavTemp As DataView
        Dim rowvTemp As DataRowView
        Dim objTemp As Object
        datavTemp = New DataView(G_DataSet.Tables("Receipts_RowInf"))
        ' m_TBUID is put inside quotes in the filter expression, so RSUID is compared as a string;
        ' RWSpecialRow > 0 leaves out ordinary rows.
        datavTemp.RowFilter = String.Format("{0} = '{1}' And {2} > {3}", _
            "RSUID", m_TBUID, "RWSpecialRow", 0)
        For Each rowvTemp In datavTemp
            objTemp = rowvTemp("RWSpecialRow")
            If objTemp = 1 Then
                '专项流
                m_RowZXLID = rowvTemp("RWUID")
            ElseIf objTemp = 2 Then
                '专项系数
                m_RowZXXSID = rowvTemp("RWUID")
            ElseIf objTemp = 3 Then
                '险种
                m_RowXZID = rowvTemp("RWUID")
            ElseIf objTemp = 4 Then
                '期末存在保险基中计提
                m_RowQMCZBXJZID = rowvTemp("RWUID")
            ElseIf objTemp = 5 Then
                '一年以内基中计提
                m_RowYYZCBXJZID = rowvTemp("RWUID")
            ElseIf objTemp = 6 Then
                '非寿险有效责任保险费
                m_RowFJYXZCBXID = rowvTemp("RWUID")
            ElseIf objTemp = 7 Then
                '险种合计
                m_RowXZHJID = rowvTemp("RWUID")
            End If
        Next
        datavTemp.Dispose()
        datavTemp = Nothing
    End Sub

    Private Sub FrmReceiptData_Button_Click(ByVal intClick As Integer) Handles Me.Button_Click
        ' Button codes that are not listed here, such as 2, 7 or 8, do nothing.
        Select Case intClick
            Case 1  '编辑
                Dim pntTemp As Point
                pntTemp.X = GetBtnsWidth(intClick)
                pntTemp.Y = GetBtnsY()
                C1EditMenu.ShowContextMenu(Me, pntTemp)
            Case 3  '打印
                Dim rep As MsgBoxResult
                Dim intTemp As Integer
                ' Offers to save pending data before the preview is built; printing goes on
                ' whatever answer is held in rep.
                Call PromptSaveCosData(rep, 0)
                If (Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0) Then
                    '添加打印预览窗体
                    Dim form As FrmMdiChild
                    ' Any open preview child is disposed first, so the new preview is built with
                    ' the current sort, filter and page setting.
                    form = SearchMDIChild(FormStyleEnum.ChildPrintPreView, Nothing)
                    If Not form Is Nothing Then
                        form.Dispose()
                        form = Nothing
                    End If
                    Dim frmTemp As New frmRptChild(m_TBUID, m_strSort, m_strFilter, FormatSelectPage, 3)
                    frmTemp.MdiParent = G_MainForm
                    frmTemp.FormStyle = FormStyleEnum.ChildPrintPreView
                    frmTemp.Show()
                ElseIf Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                    MessageBox.Show(STR_MSG_NOPRINTER, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    Exit Sub
                End If

            Case 5  '导出到Excel
                Dim dlgTemp As New SaveFileDialog
                dlgTemp.Filter = "Excel文档(*.xls)|*.xls"
                dlgTemp.FilterIndex = 1
                dlgTemp.RestoreDirectory = True
                If dlgTemp.ShowDialog = DialogResult.OK Then
                    ' An existing file is deleted before export. If it is locked, the IOException
                    ' shows a message and the export stops; other exception types are not caught
                    ' here.
                    If System.IO.File.Exists(dlgTemp.FileName) Then
                        Try
                            System.IO.File.Delete(dlgTemp.FileName)
                        Catch ex As System.IO.IOException
                            MsgBox(String.Format("请检查文件'{0}'是否已经打开或正在使用中！", _
                                System.IO.Path.GetFileName(dlgTemp.FileName)), MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End Try
                    End If
                    Dim intRetVal As Integer
                    intRetVal = ExportDataToXls(dlgTemp.FileName)
                    ' The completion message appears only when ExportDataToXls returns 0; other
                    ' return values pass silently.
                    If intRetVal = 0 Then
                        MsgBox("导出数据完成！", MsgBoxStyle.Information, Me.Text)
                    End If
                End If
            Case 4
                Filter()

                ' After filtering, columns 3 through the second-to-last are recalculated, which
                ' runs even if the filter dialog was cancelled. m_intCellChangeCause is set to 0
                ' for the loop and then restored, so the caller's value survives; for example, a
                ' grid of 10 columns recalculates columns 3..8.
                Dim intCellChangeCause As Integer = m_intCellChangeCause
                Dim intCol As Integer
                m_intCellChangeCause = 0
                For intCol = 3 To cfgTableData.Cols.Count - 2
                    Autocaculate(m_TBUID, intCol, cfgTableData)
                Next
                m_intCellChangeCause = intCellChangeCause
                Exit Sub
            Case 6
                Exit Sub
            Case 9  '指标管理模式
                ' Returns to index mode 1 and re-enables the edit commands that Filter and
                ' DataSort turned off.
                m_intDataViewMode = 1
                Call ShowDataForm()
                Call SetEditContextMenuAble(True)
            Case 10  '排序
                DataSort()
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Only an OK with a non-empty filter changes the view. It clears subtotals and the undo
    ''' history, because the saved row positions no longer match the filtered grid, then shows mode
    ''' 2 with editing disabled. An OK with an empty filter leaves everything as it is.
    ''' </summary>
    Private Sub Filter()
        Dim dlgTemp As frmFilter
        dlgTemp = New frmFilter(m_TBUID, EVALUATE_MODE_PROCEEDS)

        Dim result As Integer
        result = dlgTemp.ShowDialog()
        If result = DialogResult.OK Then
            m_strFilter = dlgTemp.Filter
            If (m_strFilter <> "") Then
                Call ClearSubTotal()
                m_Undo.Clear()
                Call SetRedoUndoEnable()
                m_intDataViewMode = 2
                Call ShowDataForm()
                Call SetEditContextMenuAble(False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works the same way as Filter, but with the sort string: only an OK with a non-empty sort
    ''' rebuilds the view and drops the undo history.
    ''' </summary>
    Private Sub DataSort()

        Dim dlgTemp As frmSort
        dlgTemp = New frmSort(m_TBUID, EVALUATE_MODE_PROCEEDS)
        Dim result As Integer
        result = dlgTemp.ShowDialog()
        If (result = DialogResult.OK) Then
            m_strSort = dlgTemp.Sort
            If Not ("" = m_strSort) Then
                Call ClearSubTotal()
                m_Undo.Clear()
                Call SetRedoUndoEnable()
                m_intDataViewMode = 2

                Call ShowDataForm()
                Call SetEditContextMenuAble(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The edit commands are toggled as a group; cmdReCalcCol is set again separately on each
    ''' right-click.
    ''' </summary>
    Private Sub SetEditContextMenuAble(ByVal blnMenuCmdEnabled As Boolean)
        C1cmdUndo.Enabled = blnMenuCmdEnabled
        C1cmdRedo.Enabled = blnMenuCmdEnabled
        C1cmdCopy.Enabled = blnMenuCmdEnabled
        C1cmdCut.Enabled = blnMenuCmdEnabled
        C1cmdPaste.Enabled = blnMenuCmdEnabled
        C1cmdFind.Enabled = blnMenuCmdEnabled
        C1cmdReplace.Enabled = blnMenuCmdEnabled
        C1Add.Enabled = blnMenuCmdEnabled
        C1cmdDelRow.Enabled = blnMenuCmdEnabled
        cmdReCalcCol.Enabled = blnMenuCmdEnabled
    End Sub

    Private Sub cfgTableData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgTableData.MouseDown
        Dim rowTemp As DataRow

        ' Clicks are ignored when the current row has no GUID. The current grid row is checked,
        ' not necessarily the row under the mouse.
        If cfgTableData(cfgTableData.Row, 1) Is Nothing Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim pntTemp As Point

            pntTemp.X = e.X
            pntTemp.Y = e.Y
            ' Column recalculation is offered only when exactly one column is selected from row 1
            ' down to the last grid row, that is, a whole single column.
            If cfgTableData.Col = cfgTableData.ColSel And _
                cfgTableData.Row = 1 And _
                cfgTableData.RowSel = cfgTableData.Rows.Count - 1 Then
                cmdReCalcCol.Enabled = True
            Else
                cmdReCalcCol.Enabled = False
            End If

            ' For type-2 tables, "add child row" is shown only when the row's RWIsAddChildRow is
            ' -1, the value of VB True. "Delete child row" is shown when the last grid column
            ' holds a non-DBNull value, which marks a child row.
            If m_intTblType = 2 Then
                rowTemp = G_DataSet.Tables("Receipts_RowInf").Rows.Find(cfgTableData(cfgTableData.Row, 1))
                If Not rowTemp Is Nothing Then
                    C1cmdDelChildRow.Visible = False
                    If rowTemp.Item("RWIsAddChildRow") = -1 Then
                        C1cmdAddChildRow.Visible = True
                        C1cmdAddChildRow.Enabled = True
                    Else
                        C1cmdAddChildRow.Visible = False
                        C1cmdAddChildRow.Enabled = False
                    End If
                Else
                    C1cmdAddChildRow.Visible = False
                    C1cmdAddChildRow.Enabled = False
                End If
                If Not cfgTableData(cfgTableData.Row, cfgTableData.Cols.Count - 1) Is DBNull.Value Then
                    '子行
                    C1cmdDelChildRow.Visible = True
                    C1cmdDelChildRow.Enabled = True
                Else
                    C1cmdDelChildRow.Visible = False
                End If
            End If
            ' The menu text is set from the main form's current toolbar state, so the label always
            ' offers the opposite action.
            If G_MainForm.IsMdiToolVisible = True Then
                Me.cmdShowToolHead.Text = "隐藏功能工具栏"
            Else
                Me.cmdShowToolHead.Text = "显示功能工具栏"
            End If
            C1EditMenu.ShowContextMenu(Me.cfgTableData, pntTemp)
        End If
    End Sub

    Private Sub cmdShowToolHead_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowToolHead.Click
        Dim IsVisible As Boolean = False
        ' The label uses IsVisible after the call; it shows the new state only if
        ' ChangeMdiFormToolVisible assigns it through a ByRef parameter.
        G_MainForm.ChangeMdiFormToolVisible(IsVisible)
        If IsVisible = True Then
            Me.cmdShowToolHead.Text = "隐藏功能工具栏"
        Else
            Me.cmdShowToolHead.Text = "显示功能工具栏"
        End If
    End Sub

    Private Sub mnuUndo_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdUndo.Click
        Me.Cursor = Cursors.WaitCursor
        Call UnDo()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuRedo_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdRedo.Click
        Me.Cursor = Cursors.WaitCursor

        Call ReDo()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdCopy.Click
        ' Copy, cut and paste share CopyAndPaste, and the Keys value passed selects which of them
        ' runs.
        Call CopyAndPaste(Keys.C)
    End Sub

    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdCut.Click
        Me.Cursor = Cursors.WaitCursor
        Call CopyAndPaste(Keys.X)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdPaste.Click
        Me.Cursor = Cursors.WaitCursor
        Call CopyAndPaste(Keys.V)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuFind_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdFind.Click
        ' The handler acts only while the command is visible.
        If C1cmdFind.Visible Then
            FindAndReplace(False)
        End If
    End Sub

    Private Sub mnuReplace_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdReplace.Click
        If C1cmdReplace.Visible Then
            Call FindAndReplace(True)
        End If
    End Sub

    Private Sub C1AddData_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1AddData.Click
        Dim intRow As Integer

        intRow = cfgTableData.Row

        ' Rows without a GUID are blank grid rows, so nothing is inserted there. The undo entry
        ' records the row with index 4 for an added row.
        If cfgTableData(intRow, 1) Is Nothing Then Exit Sub
        AddNewDataRow(intRow)

        m_structUndo.intRow = intRow
        m_structUndo.intIndex = 4
        AddUndo()
    End Sub
    Private Sub C1AddSubtotal_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1AddSubtotal.Click
        Dim rowData As DataRow
        Dim intRowEnd As Integer
        Dim intRowBegin As Integer
        Dim intRow As Integer

        ' A single-row selection does nothing; a subtotal needs at least two rows.
        If cfgTableData.RowSel <> cfgTableData.Row Then
            If cfgTableData.RowSel > cfgTableData.Row Then
                intRowBegin = cfgTableData.Row
                intRowEnd = cfgTableData.RowSel
            Else
                intRowBegin = cfgTableData.RowSel
                intRowEnd = cfgTableData.Row
            End If

            Try
                For intRow = intRowBegin To intRowEnd
                    ' Any row in the range that is a subtotal line, no longer exists in the table,
                    ' or is already part of a subtotal (a nonzero ReSubTotal) throws. The Catch
                    ' then shows the warning, so no subtotal is added. Errors raised inside
                    ' AddNewSubTotal or AddUndo also end in the same warning.
                    If CString(cfgTableData(intRow, 0), "") = TEXT_SUBTOTAL Then Throw New Exception
                    rowData = m_dtTable.Rows.Find(cfgTableData(intRow, 1))
                    If Not rowData Is Nothing Then
                        If CInteger(rowData("ReSubTotal"), 0) Then Throw New Exception
                    Else
                        Throw New Exception
                        '已经删除
                    End If
                Next intRow

                Call AddNewSubTotal(intRowBegin, intRowEnd)
                ' The undo entry keeps the full row range with index 3, so the subtotal can be
                ' undone as a whole.
                m_structUndo.intRow = intRowBegin
                m_structUndo.intRowSel = intRowEnd
                m_structUndo.intIndex = 3
                AddUndo()
            Catch ex As Exception
                MsgBox(TEXT_WARNING_SUBTOTAL, MsgBoxStyle.OKOnly, Me.Text)
            End Try
        End If
    End Sub

    Private Sub C1cmdDelRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdDelRow.Click
        Call DelRows()
    End Sub

    ''' <summary>
    ''' Deletes the selected rows as one undoable step and then renumbers the data rows that follow.
    ''' </summary>
    Private Sub DelRows()
        Dim colundoD As Collection
        Dim intRowBegin As Integer
        Dim intRowEnd As Integer
        Dim intRow As Integer
        Dim intSubNo As Integer

        colundoD = New Collection

        If cfgTableData.RowSel > cfgTableData.Row Then
            intRowBegin = cfgTableData.Row
            intRowEnd = cfgTableData.RowSel
        Else
            intRowBegin = cfgTableData.RowSel
            intRowEnd = cfgTableData.Row
        End If

        intSubNo = 0
        ' Rows are deleted from the bottom up, so the indices of rows not yet deleted do not shift
        ' during the loop; each DelRow leaves its undo details in m_structUndo, which is collected
        ' straight after.
        For intRow = intRowEnd To intRowBegin Step -1

            Call DelRow(intRow, intSubNo)
            colundoD.Add(m_structUndo)
        Next

        ' All deletions go into one collection, so a single undo restores the whole selection.
        Call AddUndo(colundoD)

        ' From intRowBegin down, each non-subtotal row number is lowered by the final intSubNo
        ' until the first row without a GUID; for example, numbers 5, 6, 7 become 3, 4, 5 when
        ' intSubNo is 2.
        For intRow = intRowBegin To cfgTableData.Rows.Count - 1
            If CString(cfgTableData(intRow, 0), "") <> TEXT_SUBTOTAL Then
                If Not cfgTableData(intRow, 1) Is Nothing Then
                    cfgTableData(intRow, 0) = CInteger(cfgTableData(intRow, 0), 0) - intSubNo
                Else
                    Exit For
                End If
            Else
                '小计
            End If
        Next intRow

        ' The grid is padded back to DEFAULT_ROWS_COUNT, so blank rows remain for new entries.
        If cfgTableData.Rows.Count < DEFAULT_ROWS_COUNT Then cfgTableData.Rows.Count = DEFAULT_ROWS_COUNT
    End Sub

    ''' <summary>
    ''' Nothing is recorded while m_intCellChangeCause is 8, or for a text edit (index 1) whose text
    ''' is unchanged. Otherwise the current m_structUndo goes into a new one-entry collection on
    ''' m_Undo, and the undo and redo commands are refreshed.
    ''' </summary>
    Private Sub AddUndo()
        If m_intCellChangeCause = 8 Then Exit Sub
        If m_structUndo.intIndex = 1 Then If m_structUndo.strTextAft = m_structUndo.strTextBef Then Exit Sub
        m_ColUndo = New Collection
        m_ColUndo.Add(m_structUndo)
        m_Undo.Add(m_ColUndo)
        SetRedoUndoEnable()
    End Sub

End Class
