' Handles the editing commands of a receipts data grid, cfgTableData, and keeps it in step with
' the DataTable m_dtTable. The work covers toolbar dispatch, the filter and sort dialogs, the
' right-click context menu, the undo, redo and clipboard menu items, adding data rows and
' subtotals, and deleting rows. Each grid row is tied to its DataRow through the GUID in grid
' column 1, and grid row 0 holds the DataTable column names. Operations that change data first
' fill m_structUndo and then call AddUndo, which pushes a step onto m_Undo. m_intDataViewMode
' switches between the full table (1) and a filtered or sorted view (2) in which editing commands
' are disabled.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.io
Imports ADODB
Imports System.Drawing.Printing
Imports System.Math
Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild

#Region "变量定义"

    '定义运营收支科目

#End Region

#Region "数据处理"

    '判断数据行来源
    Private Function IsMemRow1(ByVal strguidRowID As String) As Boolean
        ' Stays False when no row has this ID, so an unknown ID counts as not coming from the
        ' in-memory source.
        Dim blnResult As Boolean = False
        Dim dr As DataRow

        ' Rows.Find searches by the table's primary key, so the string ID is turned into a GUID by
        ' GetGUIDByStr first.
        dr = m_dtTable.Rows.Find(GetGUIDByStr(strguidRowID))
        If Not dr Is Nothing Then
            ' A null or non-numeric COSDataSource is read as 0 by CInteger before it is compared
            ' with DB_DATASOURCE_MEMROW.
            If CInteger(dr("COSDataSource"), 0) = DB_DATASOURCE_MEMROW Then
                blnResult = True
            Else
                blnResult = False
            End If
        End If
        dr = Nothing
        Return blnResult
    End Function

    '粘贴数据到数据表
    Private Sub PasteDataToDataTable(ByVal intRowBegin As Integer, ByVal intRowEnd As Integer)
        ' A reversed range collapses to the single row intRowBegin, so (7, 4) pastes only row 7.
        If intRowBegin > intRowEnd Then
            intRowEnd = intRowBegin
        End If
        Dim drData As DataRow
        Dim drNew As DataRow
        Dim guidRowID As Guid
        Dim intCol As Integer
        Dim intColEnd As Integer
        Dim intRow As Integer
        Dim intRowNo As Integer
        Dim intColStart As Integer
        Dim strColName As String

        ' Col and ColSel can be in either order depending on the drag direction, so they are
        ' sorted here: Col 5 with ColSel 3 gives columns 3 to 5.
        If cfgTableData.ColSel > cfgTableData.Col Then
            intColStart = cfgTableData.Col
            intColEnd = cfgTableData.ColSel
        Else
            intColStart = cfgTableData.ColSel
            intColEnd = cfgTableData.Col
        End If

        For intRow = intRowBegin To intRowEnd
            ' A GUID in column 1 means the grid row already has a DataRow to update; an empty cell
            ' means the paste landed on a blank grid row.
            If Not cfgTableData(intRow, 1) Is Nothing Then
                drData = m_dtTable.Rows.Find(cfgTableData(intRow, 1))
                If Not drData Is Nothing Then
                    For intCol = intColStart To intColEnd
                        ' Grid row 0 holds each column's DataTable field name, trimmed of trailing
                        ' spaces, so pasted cells are mapped by name rather than position.
                        strColName = RTrim(CString(cfgTableData(0, intCol), ""))
                        ' Empty grid cells are written as DBNull so the DataRow holds a database
                        ' null rather than Nothing.
                        If cfgTableData(intRow, intCol) Is Nothing Then
                            drData(strColName) = System.DBNull.Value
                        Else
                            drData(strColName) = cfgTableData(intRow, intCol)
                        End If
                    Next intCol
                End If
                drData = Nothing
            Else
                ' New DataRows are created only when m_intTblType is 1; for other table types,
                ' data pasted onto blank grid rows is not added to m_dtTable.
                If m_intTblType = 1 Then
                    drNew = m_dtTable.NewRow()
                    guidRowID = Guid.NewGuid()
                    intRowNo = GetCurRowNo(intRow)
                    ' The new GUID and row number are written back into grid columns 1 and 0 so
                    ' later edits and pastes find this DataRow through Rows.Find.
                    cfgTableData(intRow, 1) = guidRowID
                    cfgTableData(intRow, 0) = intRowNo
                    drNew("RowID") = guidRowID
                    drNew("RowNo") = intRowNo
                    For intCol = intColStart To intColEnd
                        strColName = RTrim(CString(cfgTableData(0, intCol), ""))
                        If cfgTableData(intRow, intCol) Is Nothing Then
                            drNew(strColName) = System.DBNull.Value
                        Else
                            drNew(strColName) = cfgTableData(intRow, intCol)
                        End If
                    Next intCol
                    ' Only the selected columns are set; the other fields of the new row keep
                    ' their DataTable defaults.
                    m_dtTable.Rows.Add(drNew)
                    drNew = Nothing
                End If
            End If
        Next intRow
    End Sub

    '删除数据表中的行
    Private Sub PasteDataDel(ByVal guidRowID As Guid)
        ' An ID with no matching row is ignored; a found row is marked for deletion through
        ' DataRow.Delete.
        Dim dr As DataRow = m_dtTable.Rows.Find(guidRowID)
        If Not dr Is Nothing Then
            dr.Delete()
        End If
    End Sub

    '设置特殊行ID
    Private Sub SetSpecialRowID()
        Dim drv As DataRowView
        Dim dv As New DataView(basGlobalVar.G_DataSet.Tables("Receipts_RowInf"))

        ' The filter reads RSUID = '<m_TBUID>' And RWSpecialRow > 0, so only this table's rows
        ' that carry a special-row code are visited.
        dv.RowFilter = String.Format("{0} = '{1}' And {2} > {3}", "RSUID", m_TBUID, "RWSpecialRow", 0)
        For Each drv In dv
            ' Codes 1 to 7 each store that row's RWUID in their own member field and any other
            ' code is ignored. If several rows share a code, the last one in view order wins.
            Select Case drv("RWSpecialRow")
                Case 1
                    m_RowZXLID = drv("RWUID")
                Case 2
                    m_RowZXXSID = drv("RWUID")
                Case 3
                    m_RowXZID = drv("RWUID")
                Case 4
                    m_RowQMCZBXJZID = drv("RWUID")
                Case 5
                    m_RowYYZCBXJZID = drv("RWUID")
                Case 6
                    m_RowFJYXZCBXID = drv("RWUID")
                Case 7
                    m_RowXZHJID = drv("RWUID")
            End Select
        Next
        dv.Dispose()
        dv = Nothing
    End Sub

#End Region

#Region "窗体界面事件"

#Region "窗体及窗体内组件事件"

    ''' <summary>
    ''' intClick is the toolbar button index; indexes without a Case, and the empty Case 6, do
    ''' nothing.
    ''' </summary>
    Private Sub frmReceiptWidth_Button_Click(ByVal intClick As Integer) Handles Me.Button_Click
        '功能：出发TooBar相应事件
        Select Case intClick
            Case 1                                                      '编辑
                Dim pt As Point
                ' The edit menu pops up under its toolbar button, with X taken from the button
                ' widths and Y from the button row.
                pt.X = GetBtnsWidth(intClick)
                pt.Y = GetBtnsY()
                C1EditMenu.ShowContextMenu(Me, pt)
                Exit Sub
            Case 3                                                      '打印
                Dim msgResult As MsgBoxResult
                ' Pending data is offered for saving before the printer check and the report form
                ' are built.
                PromptSaveCosData(msgResult, 0)
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    '有打印机
                    Dim fmDataRpt As frmRptChild
                    ' An existing child form found by SearchMDIChild with 6 is disposed before a
                    ' new report form with FormStyle 6 is opened.
                    Dim DataForm As FrmMdiChild = SearchMDIChild(6, Nothing)
                    If Not DataForm Is Nothing Then
                        DataForm.Dispose()
                        DataForm = Nothing
                    End If
                    ' The report receives the table ID, the current sort and filter strings and
                    ' the selected pages from FormatSelectPage.
                    fmDataRpt = New frmRptChild(m_TBUID, m_strSort, m_strFilter, FormatSelectPage(), 3)
                    fmDataRpt.MdiParent = G_MainForm
                    fmDataRpt.FormStyle = 6
                    fmDataRpt.Show()
                    Exit Sub
                ElseIf PrinterSettings.InstalledPrinters.Count = 0 Then
                    MessageBox.Show(STR_MSG_NOPRINTER, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    Exit Sub
                End If

            Case 5                                                      '导出
                Dim saveXls As New SaveFileDialog
                saveXls.Filter = "Excel文档(*.xls)|*.xls"
                saveXls.FilterIndex = 1
                saveXls.RestoreDirectory = True
                If saveXls.ShowDialog = DialogResult.OK Then
                    ' An existing target file is deleted first. If it is locked, the IOException
                    ' shows a message naming the file and the export stops.
                    If File.Exists(saveXls.FileName) Then
                        Try
                            File.Delete(saveXls.FileName)
                        Catch ex As IOException
                            MsgBox(String.Format("请检查文件'{0}'是否已经打开或正在使用中！", Path.GetFileName(saveXls.FileName)), _
                                   MsgBoxStyle.Critical, Me.Text)
                            Exit Sub
                        End Try
                    End If
                    ' The completion message appears only when ExportDataToXls returns 0.
                    If ExportDataToXls(saveXls.FileName) = 0 Then
                        MsgBox("导出数据完成！", MsgBoxStyle.Information, Me.Text)
                    End If
                End If
            Case 4                                                      '计算
                Dim intIndex As Integer
                Dim intCellChangeCauseBack As Integer

                ' Calculation starts by opening the filter dialog, which may switch the grid to
                ' view mode 2 before the columns are recalculated.
                Call Filter()
                ' The change cause is zeroed during recalculation and restored afterwards, so
                ' Autocaculate runs under cause 0 whatever editing state was active.
                intCellChangeCauseBack = m_intCellChangeCause
                m_intCellChangeCause = 0

                ' Columns from 3 to the second-last are recalculated, so a 10-column grid
                ' recalculates columns 3 to 8.
                For intIndex = 3 To cfgTableData.Cols.Count - 2
                    Autocaculate(m_TBUID, intIndex, cfgTableData)
                Next intIndex

                m_intCellChangeCause = intCellChangeCauseBack
            Case 6                                                      '上报
            Case 9                                                      '全表
                ' Mode 1 reloads the full table and re-enables the editing commands that the
                ' filter and sort views turn off.
                m_intDataViewMode = 1

                ShowDataForm()
                SetEditContextMenuAble(True)

            Case 10 '排序
                Call DataSort()
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Only a confirmed, non-empty filter changes anything. It clears subtotals and the undo
    ''' history, because the grid is rebuilt in mode 2 where editing is disabled.
    ''' </summary>
    Private Sub Filter()

        Dim objForm As frmFilter

        objForm = New frmFilter(m_TBUID, EVALUATE_MODE_PROCEEDS)

        If objForm.ShowDialog = DialogResult.OK Then
            m_strFilter = objForm.Filter
            If m_strFilter <> "" Then
                ClearSubTotal()
                m_Undo.Clear()
                SetRedoUndoEnable()

                m_intDataViewMode = 2
                ShowDataForm()
                SetEditContextMenuAble(False)
            End If
        End If
    End Sub

    '排序
    Private Sub DataSort()
        ' Follows the same sequence as Filter, driven by the sort string from frmSort instead of a
        ' filter.
        Dim objForm As frmSort
        objForm = New frmSort(m_TBUID, EVALUATE_MODE_PROCEEDS)
        If objForm.ShowDialog = DialogResult.OK Then
            m_strSort = objForm.Sort
            If m_strSort <> "" Then
                ClearSubTotal()
                m_Undo.Clear()
                SetRedoUndoEnable()

                m_intDataViewMode = 2
                ShowDataForm()
                SetEditContextMenuAble(False)
            End If
        End If
    End Sub

    '设置编辑相关菜单是否可用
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


    '数据表MouseDown
    Private Sub cfgTableData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cfgTableData.MouseDown
        Dim pt As Point
        Dim dr As DataRow

        ' Clicks on a grid row with no ID in column 1 are ignored, so blank rows get no context
        ' menu.
        If cfgTableData(cfgTableData.Row(), 1) Is Nothing Then
            Exit Sub
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            pt.X = e.X
            pt.Y = e.Y

            ' Recalculate-column is offered only when a single column is selected from row 1 to
            ' the last grid row, that is, a whole column.
            If cfgTableData.Col = cfgTableData.ColSel And cfgTableData.Row = 1 And cfgTableData.RowSel = cfgTableData.Rows.Count - 1 Then
                cmdReCalcCol.Enabled = True
            Else
                cmdReCalcCol.Enabled = False
            End If

            ' For table type 2, the child-row commands depend on the row definition in
            ' Receipts_RowInf; add-child appears only when RWIsAddChildRow is -1, the VB value of
            ' True.
            If m_intTblType = 2 Then
                dr = basGlobalVar.G_DataSet.Tables("Receipts_RowInf").Rows.Find(cfgTableData(cfgTableData.Row, 1))
                If Not dr Is Nothing Then
                    C1cmdDelChildRow.Visible = False
                    If dr("RWIsAddChildRow") = -1 Then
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

                ' Delete-child appears when the row's last grid column is not DBNull.
                If cfgTableData(cfgTableData.Row, cfgTableData.Cols.Count - 1) Is System.DBNull.Value = False Then
                    C1cmdDelChildRow.Visible = True
                    C1cmdDelChildRow.Enabled = True
                Else
                    C1cmdDelChildRow.Visible = False
                End If

            End If

            ' The menu caption follows the main form's current toolbar visibility.
            If G_MainForm.IsMdiToolVisible = True Then
                cmdShowToolHead.Text = "隐藏功能工具栏"
            Else
                cmdShowToolHead.Text = "显示功能工具栏"
            End If

            C1EditMenu.ShowContextMenu(cfgTableData, pt)
        End If
    End Sub


    '菜单显示或者隐藏工具栏快捷菜单 项功能实现
    Private Sub cmdShowToolHead_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowToolHead.Click
        Dim blnClickResult As Boolean = False

        'blnClickResult true为菜单按下 false菜单弹起
        G_MainForm.ChangeMdiFormToolVisible(blnClickResult)
        ' The caption is set from blnClickResult as it stands after ChangeMdiFormToolVisible
        ' returns.
        If blnClickResult = True Then
            cmdShowToolHead.Text = "隐藏功能工具栏"
        Else
            cmdShowToolHead.Text = "显示功能工具栏"
        End If
    End Sub

#End Region

#Region "菜单事件"
    '撤销
    Private Sub mnuUndo_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdUndo.Click
        Me.Cursor = Cursors.WaitCursor
        UnDo()
        Me.Cursor = Cursors.Default
    End Sub
    '重复
    Private Sub mnuRedo_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdRedo.Click
        Me.Cursor = Cursors.WaitCursor
        ReDo()
        Me.Cursor = Cursors.Default
    End Sub
    '复制
    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdCopy.Click
        CopyAndPaste(Keys.C)
    End Sub
    '剪贴
    Private Sub mnuCut_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdCut.Click
        Me.Cursor = Cursors.WaitCursor
        CopyAndPaste(Keys.X)
        Me.Cursor = Cursors.Default
    End Sub
    '粘贴
    Private Sub mnuPaste_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdPaste.Click
        Me.Cursor = Cursors.WaitCursor
        CopyAndPaste(Keys.V)
        Me.Cursor = Cursors.Default
    End Sub

    '查找
    Private Sub mnuFind_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdFind.Click
        ' Find and replace run only while their menu item is visible.
        If C1cmdFind.Visible Then
            FindAndReplace(False)
        End If
    End Sub
    '替换
    Private Sub mnuReplace_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdReplace.Click
        If C1cmdReplace.Visible Then
            FindAndReplace(True)
        End If
    End Sub
    '增加数据行
    Private Sub C1AddData_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1AddData.Click
        Dim intRow As Integer
        intRow = cfgTableData.Row
        ' A row can be added only next to a grid row that already has an ID.
        If cfgTableData(intRow, 1) Is Nothing Then
            Exit Sub
        End If
        AddNewDataRow(intRow)
        ' The undo entry records the anchor row and operation index 4 before AddUndo pushes it.
        m_structUndo.intRow = intRow
        m_structUndo.intIndex = 4
        AddUndo()
    End Sub
    '增加小计
    Private Sub C1AddSubtotal_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1AddSubtotal.Click
        Dim intRow As Integer
        Dim intRowSelect As Integer
        Dim intRowStart As Integer
        Dim intCol As Integer
        Dim intColStart As Integer
        Dim dr As DataRow
        Dim cell As CellStyle

        ' A subtotal needs a selection of more than one row; a single selected row does nothing.
        If cfgTableData.RowSel <> cfgTableData.Row Then
            If cfgTableData.RowSel > cfgTableData.Row Then
                intRowStart = cfgTableData.Row
                intRowSelect = cfgTableData.RowSel
            Else
                intRowStart = cfgTableData.RowSel
                intRowSelect = cfgTableData.Row
            End If
            Try
                ' Each row in the range must be a plain data row. A subtotal line, a row flagged
                ' ReSubTotal, or an ID not found in m_dtTable throws, and the Catch shows
                ' TEXT_WARNING_SUBTOTAL without adding a subtotal.
                For intRow = intRowStart To intRowSelect
                    If CString(cfgTableData(intRow, 0), "") = TEXT_SUBTOTAL Then
                        Throw New Exception
                    End If
                    dr = m_dtTable.Rows.Find(cfgTableData(intRow, 1))
                    If Not dr Is Nothing Then
                        If CInteger(dr("ReSubTotal"), 0) Then
                            Throw New Exception
                        End If
                    Else
                        Throw New Exception
                    End If

                Next
                AddNewSubTotal(intRowStart, intRowSelect)
                ' Undo index 3 records both ends of the subtotalled range.
                m_structUndo.intRow = intRowStart
                m_structUndo.intRowSel = intRowSelect
                m_structUndo.intIndex = 3
                AddUndo()
            Catch ex As Exception
                MsgBox(TEXT_WARNING_SUBTOTAL, MsgBoxStyle.OkOnly, Me.Text)
            End Try
        End If
    End Sub
    '删除数据行
    Private Sub C1cmdDelRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1cmdDelRow.Click
        Call DelRows()
    End Sub

    Private Sub DelRows()
        Dim intRowCodeDecrease As Integer
        Dim intRow As Integer

        Dim intRowStart As Integer
        Dim intRowEnd As Integer
        Dim intRowBackID As Integer
        Dim colUndo As New Microsoft.VisualBasic.Collection
        ' intRowStart takes the larger index and intRowEnd the smaller, so the loop deletes
        ' bottom-up and the indexes of rows still waiting stay valid. Row 4 with RowSel 7 deletes
        ' rows 7, 6, 5, 4.
        If cfgTableData.RowSel > cfgTableData.Row Then
            intRowEnd = cfgTableData.Row
            intRowStart = cfgTableData.RowSel
        Else
            intRowEnd = cfgTableData.RowSel
            intRowStart = cfgTableData.Row
        End If
        intRowCodeDecrease = 0            '数据行代码次序递减值
        For intRow = intRowStart To intRowEnd Step -1
            ' m_structUndo is added to colUndo after each DelRow, so the whole deletion is pushed
            ' as one undo step.
            DelRow(intRow, intRowCodeDecrease)
            colUndo.Add(m_structUndo)
        Next intRow
        AddUndo(colUndo)

        ' Renumbering starts at the topmost deleted position and lowers each non-subtotal row
        ' number in column 0 by intRowCodeDecrease; if that ends at 3, a row numbered 10 becomes
        ' 7. It stops at the first row without an ID.
        For intRow = intRowEnd To cfgTableData.Rows.Count - 1
            If CString(cfgTableData(intRow, 0), "") <> TEXT_SUBTOTAL Then
                If Not cfgTableData(intRow, 1) Is Nothing Then
                    cfgTableData(intRow, 0) = CInteger(cfgTableData(intRow, 0), 0) - intRowCodeDecrease
                Else
                    Exit For
                End If
            End If
        Next intRow

        '必须保证行数大于21 再次处理
        If cfgTableData.Rows.Count < DEFAULT_ROWS_COUNT Then
            cfgTableData.Rows.Count = DEFAULT_ROWS_COUNT
        End If


    End Sub

    '添加撤消单元
    Private Sub AddUndo()
        ' Cause 8 records nothing, and a cell edit (index 1) whose text did not change is also
        ' skipped.
        If m_intCellChangeCause = 8 Then
            Exit Sub
        End If
        If m_structUndo.intIndex = 1 Then
            If m_structUndo.strTextAft = m_structUndo.strTextBef Then           '数据未改变
                Exit Sub
            End If
        End If
        ' Each undo step is a Collection of entries. A single action is wrapped in a one-entry
        ' collection here, matching the multi-entry collection DelRows passes.
        m_ColUndo = New Microsoft.VisualBasic.Collection
        m_ColUndo.Add(m_structUndo)
        m_Undo.Add(m_ColUndo)
        SetRedoUndoEnable()
    End Sub

#End Region

#End Region

End Class
