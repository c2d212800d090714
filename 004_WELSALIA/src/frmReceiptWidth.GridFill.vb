' Loads the receipt sheet from the shared G_DataSet into the cfgTableData grid, and for
' TBLTYPE_SYBSJLR sheets also into the cfgDataTotal grid of fixed rows. InitTblHead builds the
' columns from the source table: column 0 holds the row number, 1 the row id, 2 the project, and
' data starts at 3; for TBLTYPE_CWZB the last column is a hidden id column. FillcfgTableData_Sub
' relies on that layout when it copies rows from a filtered, sorted DataView, styles them from
' Receipts_RowInf, adds subtotals and locks rows that carry formulas. m_dtTable, m_bReLoad,
' m_strFilter and m_strSort link the fill to PromptSaveCosData, which asks before unsaved changes
' are dropped and makes the next fill reload.
Imports C1.Win.C1FlexGrid

Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild


#Region "表格处理"
    '计算整理数据的小计行和总计行
    Private Sub FillcfgTableData_Sub()
        Dim dr As DataRowView
        Dim drRow As DataRow
        Dim drsFindRow() As DataRow
        Dim dvTable As DataView
        Dim i, j As Integer, intDataRowCount As Integer
        Dim intStartRow As Integer = 0, intSubTotalNo As Integer = 0
        ' Collects the grid row indexes of read and collection rows, so their last visible cell
        ' can be set back to white after the loop.
        Dim objSubTotalRowInf As New ArrayList()
        Dim csSubTotal As CellStyle
        Dim csDefault As C1.Win.C1FlexGrid.CellStyle
        Dim strNumFormat As String
        Dim strSQL As String

        Try
            ' m_dtTable is replaced by a fresh copy only when m_bReLoad is set. Otherwise the copy
            ' keeps its edits from earlier fills.
            If m_bReLoad = True Then
                If Not m_dtTable Is Nothing Then
                    m_dtTable.Dispose()
                    m_dtTable = Nothing
                End If
                m_dtTable = New DataTable()
                m_dtTable = G_DataSet.Tables(m_RecTBName).Copy()
            End If

            dvTable = New DataView(m_dtTable)
            ' Only rows with RowNo above 0 are shown. A filter from m_strFilter is joined to that
            ' condition with And, so it can narrow the rows but never bring back rows without a
            ' number.
            strSQL = "RowNo>0"
            If m_strFilter <> "" Then strSQL = strSQL & " And " & m_strFilter
            dvTable.RowFilter = strSQL
            If m_strSort <> "" Then
                dvTable.Sort = m_strSort
            Else
                dvTable.Sort = "RowNo"

            End If


            If m_intTblType <> TBLTYPE_SYBSJLR Then
                ' Other sheet types only grow the grid here. InitTblHead has set it back to the
                ' header row before each fill, so no rows of an earlier fill stay.
                If cfgTableData.Rows.Count - 1 < dvTable.Count Then
                    cfgTableData.Rows.Count = dvTable.Count + 1
                End If
            Else
                ' Sheets of this type always get at least SPECIAL_ROW_SYF_ROW20 data rows. With
                ' more data there is one spare row beyond the data rows.
                If dvTable.Count >= SPECIAL_ROW_SYF_ROW20 Then
                    cfgTableData.Rows.Count = dvTable.Count + 2
                Else
                    cfgTableData.Rows.Count = SPECIAL_ROW_SYF_ROW20 + 1
                End If

            End If
            ' View mode 2 sets the row count exactly, so here the grid can also shrink, unlike the
            ' growth-only branch above.
            If m_intDataViewMode = 2 Then
                cfgTableData.Rows.Count = dvTable.Count + 1
            End If

            ' j is the grid row being written. Row 0 is the header, so data starts at 1. j can run
            ' ahead of the view position, because each closed subtotal group skips one grid row.
            j = 1
            intDataRowCount = 1
            intStartRow = 0
            intSubTotalNo = 0

            For Each dr In dvTable
                If m_intTblType = TBLTYPE_SYBSJLR Then
                    csSubTotal = cfgTableData.Styles("SubTotalRow")
                    ' Rows in a subtotal group share a nonzero ReSubTotal. For example, values
                    ' 1,1,2 give group 1 on rows 1–2 and a CreatSubTotal(1,1,2) call. j then skips
                    ' to 4, so the group-2 row lands on row 4, and the group is closed after the
                    ' loop with CreatSubTotal(2,4,4).
                    If CInteger(dr("ReSubTotal"), 0) <> 0 Then
                        If intSubTotalNo = 0 Then
                            intSubTotalNo = CInteger(dr("ReSubTotal"), 0)
                        Else
                            If intSubTotalNo <> CInteger(dr("ReSubTotal"), 0) Then
                                CreatSubTotal(intSubTotalNo, intStartRow, (j - 1))
                                j = j + 1
                                intStartRow = j
                                intSubTotalNo = CInteger(dr("ReSubTotal"), 0)
                            End If
                        End If
                        ' Each grouped grid row is registered with its group number and RowID, and
                        ' intStartRow keeps the first row of the open group.
                        AddToSubTotalCollection(cfgTableData.Rows(j), intSubTotalNo, dr("RowID"))
                        If intStartRow = 0 Then intStartRow = j
                    Else
                        ' A row with ReSubTotal 0 ends any open group. It is written on the row
                        ' after the skipped one.
                        If intStartRow <> 0 Then
                            CreatSubTotal(intSubTotalNo, intStartRow, (j - 1))

                            j = j + 1
                            intStartRow = 0
                            intSubTotalNo = 0
                        End If
                    End If
                Else
                    ' Each row gets its own style named from its RowID, so colour, format and
                    ' alignment set here affect only that row.
                    csDefault = cfgTableData.Styles.Add(GetGuidString(dr("RowID")))
                    csDefault.Border.Color = Color.Black
                    csDefault.Border.Width = 1
                    ' Row settings come from Receipts_RowInf, found by RowID as primary key. Rows
                    ' with no entry fall to the light-yellow branch, which uses two decimals.
                    drRow = G_DataSet.Tables("Receipts_RowInf").Rows.Find(dr("RowID"))
                    If Not drRow Is Nothing Then
                        ' Style, merge and UserData address grid row j, where the values below
                        ' are written, as RowNo differs from it under a filter or sort.
                        If drRow("RWSpecialRow") = EnumSpecialRow.RowRead _
                            OrElse drRow("RWSpecialRow") = EnumSpecialRow.RowCollectionResult _
                            OrElse drRow("RWSpecialRow") = EnumSpecialRow.RowCollectionBookBalance Then
                            objSubTotalRowInf.Add(j)
                            csDefault.BackColor = Color.LightGray
                        End If
                        ' Fixed-data rows merge from column 3 to the last visible column, which
                        ' for TBLTYPE_CWZB is one before the hidden id column.
                        If drRow("RWSpecialRow") = EnumSpecialRow.RowFixData Then
                            If m_intTblType = TBLTYPE_CWZB Then
                                cfgTableData.AddMergeCell(j, 3, j, cfgTableData.Cols.Count - 2, True)
                                csDefault.TextAlign = TextAlignEnum.LeftCenter
                                cfgTableData.SetCellStyle(j, 3, csDefault)
                            Else
                                cfgTableData.AddMergeCell(j, 3, j, cfgTableData.Cols.Count - 1, True)
                                csDefault.TextAlign = TextAlignEnum.LeftCenter
                                cfgTableData.SetCellStyle(j, 3, csDefault)
                            End If
                        End If
                        ' UserData keeps the row's number of decimal places (RWAfterPoint, 0 when
                        ' empty). The format string is built from the same value, with the second
                        ' argument 1 only for the YSB data group.
                        cfgTableData.Rows(j).UserData = CInteger(drRow("RWAfterPoint"), 0)
                        If G_RegInfo.intSysDataGroup = EnumSysDataGroup.YSB Then
                            csDefault.Format = GetDoubleFormatStr(CInteger(drRow("RWAfterPoint"), 0), 1)
                        Else
                            csDefault.Format = GetDoubleFormatStr(CInteger(drRow("RWAfterPoint"), 0), 0)
                        End If
                        cfgTableData.Rows(j).Style = csDefault
                        ' The row matching m_RowZXXSID and rows flagged as added child rows are
                        ' made read-only.
                        If m_RowZXXSID.Equals(drRow("RWUID")) OrElse drRow("RWIsAddChildRow") = True Then
                            cfgTableData.Rows(j).AllowEditing = False
                        End If
                    Else
                        csDefault.BackColor = Color.LightYellow
                        cfgTableData.Rows(j).UserData = 2
                        csDefault.Format = "0.00"
                        cfgTableData.Rows(j).Style = csDefault
                    End If
                End If

                ' Grid column i is filled from view column i, so the grid and the source table
                ' must list their columns in the same order.
                cfgTableData(j, 0) = dr("RowNo")
                cfgTableData(j, 1) = dr("RowID")
                For i = 2 To cfgTableData.Cols.Count - 1
                    cfgTableData(j, i) = dr(i)
                Next
                ' A row that has a compute formula for the row area, or for both areas, in
                ' Receipts_RelationInf is locked. Its values come from the formula, not from
                ' typing.
                drsFindRow = G_DataSet.Tables("Receipts_RelationInf").Select(String.Format("{0} = '{1}' And {2} = {3} And ({4} = {5} Or {6} = {7})", _
                                                                                        "RWUID", _
                                                                                        dr("RowID"), _
                                                                                        "RTFormulaUse", _
                                                                                        EnumTFormulaUse.FORMULA_COMPUTE, _
                                                                                        "RTFormulaArea", _
                                                                                        EnumTFormulaArea.FOMULA_AREA_ROW, _
                                                                                        "RTFormulaArea", _
                                                                                        EnumTFormulaArea.FOMULA_AREA_BOTH))
                If drsFindRow.Length > 0 Then
                    cfgTableData.Rows(j).AllowEditing = False
                End If

                j = j + 1
            Next

            ' Closes a group still open at the end of the data, using the last written row j-1.
            If intStartRow <> 0 Then
                CreatSubTotal(intSubTotalNo, intStartRow, (j - 1))
            End If

            '-----------
            '现田对没有行编号的行处理
            '----------------------
            If m_intTblType <> TBLTYPE_SYBSJLR Then

                For i = 0 To objSubTotalRowInf.Count - 1
                    ' The style name joins the GUID of the last looped row with the grid row
                    ' index, so each recorded row gets a distinct style name.
                    csDefault = cfgTableData.Styles.Add(GetGuidString(dr("RowID")) + "-" & objSubTotalRowInf(i))
                    csDefault.BackColor = Color.White
                    If m_intTblType = TBLTYPE_CWZB Then
                        cfgTableData.SetCellStyle(objSubTotalRowInf(i), cfgTableData.Cols.Count - 2, csDefault)
                    Else
                        cfgTableData.SetCellStyle(objSubTotalRowInf(i), cfgTableData.Cols.Count - 1, csDefault)
                    End If
                Next
            Else
                '固定资产设置小数点位数
                strNumFormat = "#.##"
                ' The format set on the data columns here has two decimals, built with the same
                ' YSB switch as the per-row formats.
                If G_RegInfo.intSysDataGroup = EnumSysDataGroup.YSB Then
                    strNumFormat = GetDoubleFormatStr(2, 1)
                Else
                    strNumFormat = GetDoubleFormatStr(2, 0)
                End If

                For i = 2 To cfgTableData.Cols.Count - 1
                    cfgTableData.Cols(i).Format = strNumFormat

                Next
            End If


            '//合计
            If m_intTblType = TBLTYPE_SYBSJLR Then
                '固定行
                dvTable = New DataView(G_DataSet.Tables("Table_FixRow"))
                ' Fixed rows are those of Table_FixRow whose RSUID matches this sheet, ordered by
                ' RowNo. The total grid gets exactly one row per match and no header row.
                dvTable.RowFilter = String.Format("{0} = '{1}'", "RSUID", m_TBUID)
                dvTable.Sort = "RowNo"
                cfgDataTotal.Rows.Count = dvTable.Count
                j = 0
                For Each dr In dvTable
                    cfgDataTotal(j, 1) = dr("RowID")

                    drsFindRow = G_DataSet.Tables("Receipts_RelationInf").Select(String.Format("{0} = '{1}' And {2} = {3} And ({4} = {5} Or {6} = {7})", _
                                                                                        "RWUID", _
                                                                                        dr("RowID"), _
                                                                                        "RTFormulaUse", _
                                                                                        EnumTFormulaUse.FORMULA_COMPUTE, _
                                                                                        "RTFormulaArea", _
                                                                                        EnumTFormulaArea.FOMULA_AREA_ROW, _
                                                                                        "RTFormulaArea", _
                                                                                        EnumTFormulaArea.FOMULA_AREA_BOTH))
                    If drsFindRow.Length > 0 Then
                        cfgDataTotal.Rows(j).AllowEditing = False
                    End If


                    For i = 2 To cfgDataTotal.Cols.Count - 1
                        ' The fixed-row table's columns are offset by one: grid column 2 takes
                        ' data column 3, and so on.
                        cfgDataTotal(j, i) = dr(i + 1)
                    Next
                    j = j + 1
                Next
                ' The total grid is moved down by all but one row height and sized to hold every
                ' fixed row. The data grid then ends where the total grid begins. For example, 3
                ' rows of 20 pixels move the grid down by 40 and make it 60 high.
                cfgDataTotal.Top = cfgDataTotal.Top + cfgDataTotal.Rows.DefaultSize * (dvTable.Count - 1)
                cfgDataTotal.Height = cfgDataTotal.Rows.DefaultSize * dvTable.Count
                cfgTableData.Height = cfgDataTotal.Location.Y
            End If

        Catch ex As Exception
            ' Any failure during the fill is shown in a message box titled with the sheet name,
            ' and the grid stays as far as it got.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, m_RecTBName)

        End Try
    End Sub


    ''' <summary>
    ''' Locks columns by the project's PISubjectLock setting. In declare mode only fields with
    ''' FDForDeclare = 1 are locked, and in full mode every field of this sheet is locked. Grid
    ''' column is FDDisplayNo + 1.
    ''' </summary>
    Private Sub LockTable()
        Dim dvField As DataView
        Dim dr As DataRowView
        Select Case CInteger(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectLock"), 0)
            Case EnumPISubjectLock.SUBJECTLOCKDECLARE

                dvField = New DataView(G_DataSet.Tables("FieldInf"))
                dvField.RowFilter = "TBUID='" & m_TBUID.ToString & "'"
                dvField.Sort = "FDDisplayNo"
                For Each dr In dvField
                    If CInteger(dr.Item("FDForDeclare"), 0) = 1 Then
                        cfgTableData.Cols(CInteger(dr.Item("FDDisplayNo"), 0) + 1).AllowEditing = False
                    End If
                Next
            Case EnumPISubjectLock.SUBJECTLOCKALL
                dvField = New DataView(G_DataSet.Tables("FieldInf"))
                dvField.RowFilter = "TBUID='" & m_TBUID.ToString & "'"
                dvField.Sort = "FDDisplayNo"
                For Each dr In dvField
                    cfgTableData.Cols(CInteger(dr.Item("FDDisplayNo"), 0) + 1).AllowEditing = False
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Builds the column layout and styles that FillcfgTableData_Sub writes into. It must run
    ''' before each fill, since it clears the grid.
    ''' </summary>
    Private Sub InitTblHead()
        Dim csTitle As C1.Win.C1FlexGrid.CellStyle
        Dim i, cols As Integer
        Try
            ' Records table setup as the cause of cell changes while the grid is rebuilt.
            m_intCellChangeCause = EnumChgRData.CHGDATA_INITCFGTABLE
            Me.Text = m_RecTBName


            cfgTableData.Clear()
            ' One grid column per source column. For TBLTYPE_SYBSJLR the last source column is not
            ' given a grid column.
            cols = G_DataSet.Tables(m_RecTBName).Columns.Count
            If m_intTblType = TBLTYPE_SYBSJLR Then
                cols = cols - 1
            End If
            '//初始化表单
            Initialize(cfgTableData, 1, cols, 1, 1, 0, 0)
            '//设置标题样式
            csTitle = cfgTableData.Styles.Add("FirstRow")
            csTitle.TextAlign = TextAlignEnum.CenterCenter
            '//设置第一列
            SetColData(cfgTableData, 0, FLEX_HEAD_NO, 30, ColTypeEnum.CELLTYPE_NO, "", "", False, True, True)
            ' The row id column has width 0, so it is kept but not seen. Freezing two columns
            ' keeps number and id in place while scrolling.
            SetColData(cfgTableData, 1, "RWUID", 0, ColTypeEnum.CELLTYPE_ROWID, "", "", False, False, False)
            SetColData(cfgTableData, 2, "项目", 150, ColTypeEnum.CELLTYPE_Project, "", "", False, False, False)
            '//设置前2列的样式
            cfgTableData.Rows(0).Style = csTitle
            cfgTableData.Cols(0).Style = csTitle

            cfgTableData.Cols.Frozen = 2
            cfgTableData.Cols(2).Style.BackColor = Color.Beige
            cfgTableData.Cols(2).UserData = 32
            '//设置标题列
            If m_intTblType = TBLTYPE_XJFXJWCS Then
                cfgTableData.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
                cfgTableData.Cols(2).AllowEditing = False
            End If
            ' For TBLTYPE_CWZB the last source column becomes a hidden id-type column. This is why
            ' the fill code treats Cols.Count - 2 as the last visible column.
            If m_intTblType = TBLTYPE_CWZB Then

                cfgTableData.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
                For i = 3 To cols - 2

                    SetColData(cfgTableData, i, G_DataSet.Tables(m_RecTBName).Columns(i).ColumnName, 150, ColTypeEnum.CELLTYPE_text, "", "", False, False, False)

                    If G_DataSet.Tables(m_RecTBName).Columns(i).ColumnName = "期末残余价值" Then
                        cfgTableData.Cols(i).Style.BackColor = Color.LightGray
                    End If
                    cfgTableData.Cols(i).Style.Format = ""


                Next
                SetColData(cfgTableData, cols - 1, G_DataSet.Tables(m_RecTBName).Columns(cols - 1).ColumnName, 0, ColTypeEnum.CELLTYPE_ROWID, "", "", False, False, False)

                cfgTableData.Cols(cols - 1).Visible = False
            Else
                For i = 3 To cols - 1
                    SetColData(cfgTableData, i, G_DataSet.Tables(m_RecTBName).Columns(i).ColumnName, 150, ColTypeEnum.CELLTYPE_text, "", "", False, False, False)
                    If m_intTblType = TBLTYPE_SYBSJLR Then
                        cfgTableData.Cols(i).Style.Format = "0.00"
                    ElseIf m_intTblType = TBLTYPE_XJFXJWCS Then
                        If G_DataSet.Tables(m_RecTBName).Columns(i).ColumnName = "直接变现价值" Then
                            cfgTableData.Cols(i).Style.BackColor = Color.LightGray
                        End If
                        cfgTableData.Cols(i).Style.Format = ""

                    End If
                Next
            End If

            '///设置总计行
            If m_intTblType = TBLTYPE_SYBSJLR Then
                '//先将数据清空
                cfgDataTotal.Clear()
                '//初始化固定行表单 
                Initialize(cfgDataTotal, 1, cols, 0, 1, 0, 0)
                '//设置序号
                SetColData(cfgDataTotal, 0, "", 30, ColTypeEnum.CELLTYPE_NO, "", "", False, True, True)
                '//设置行编号
                SetColData(cfgDataTotal, 1, "", 0, ColTypeEnum.CELLTYPE_ROWID, "", "", False, False, False)

                '//设置行项目列
                SetColData(cfgDataTotal, 2, "", 150, ColTypeEnum.CELLTYPE_Project, "", "", False, False, False)

                '//设置前两列的样式
                cfgDataTotal.Cols(0).Style = csTitle
                cfgDataTotal.Cols.Frozen = 2
                cfgDataTotal.Cols(2).AllowEditing = False

                ' Total-grid columns 3 and up are numeric with two decimals, matching the data
                ' grid's layout column for column.
                For i = 3 To cols - 1
                    '//设置具体的列
                    SetColData(cfgDataTotal, i, "", 150, CELL_NUMBER, "", "", False, False, False)
                    cfgDataTotal.Cols(i).Style.Format = "0.00"
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Loads the filler, evaluator and fill date for the sheet whose key is in Tag. It keeps the
    ''' loaded values in m_objOriginEIinf, where index 2 is set only when a date was stored.
    ''' </summary>
    Private Sub LoadEIinf_Sub()

        Dim dr As DataRow
        dr = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Tag)
        If Not dr Is Nothing Then
            txtFillPerson.Text = Trim(CString(dr.Item("EITableFiller"), ""))
            m_objOriginEIinf(0) = txtFillPerson.Text
            txtEvaPerson.Text = Trim(CString(dr.Item("EIEvaluater"), ""))
            m_objOriginEIinf(1) = txtEvaPerson.Text

            If dr("EITableFillDate") IsNot DBNull.Value Then
                dtpFillDate.Value = dr("EITableFillDate")
                m_objOriginEIinf(2) = dtpFillDate.Value.Date
            Else
                dtpFillDate.Value = Now.Date
            End If
        Else
            dtpFillDate.Value = Now.Date
            ' With no record yet, a blank one dated today is added and saved straight to the
            ' project file.
            dr = G_DataSet.Tables("INF_EvaluateInf").NewRow()
            dr.Item("TBUID") = Tag
            dr.Item("EITableFiller") = ""
            dr.Item("EIEvaluater") = ""
            dr.Item("EITableFillDate") = dtpFillDate.Value.Date
            G_DataSet.Tables("INF_EvaluateInf").Rows.Add(dr)
            '//保存到数据库
            If SavePrj(G_ProjectFileName, G_DataSet.Tables("INF_EvaluateInf")) Then
            Else
                ' AcceptChanges runs only when SavePrj returns False. When SavePrj returns True,
                ' the new row keeps its added state.
                dr.AcceptChanges()

            End If

        End If
        dr = Nothing
    End Sub
#End Region

#Region "保存处理"

    ''' <summary>
    ''' Asks about unsaved edits only when the sheet table, the fixed rows or the column widths have
    ''' changed. Otherwise it returns at once and leaves vbMesgBoxReturn untouched.
    ''' </summary>
    Private Sub PromptSaveCosData(ByRef vbMesgBoxReturn As MsgBoxResult, Optional ByVal intSaveType As Integer = 0)
        If m_dtTable Is Nothing Then Exit Sub
        If m_dtTable.GetChanges() Is Nothing AndAlso Not m_chgFDDisplyWidthFlag AndAlso _
            G_DataSet.Tables("Table_FixRow").GetChanges() Is Nothing Then Exit Sub
        ' Save type 1 offers only Yes and No, so the caller cannot cancel.
        If intSaveType = 1 Then
            vbMesgBoxReturn = MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "保存" + "--" + CStr(m_RecTBName))
        Else
            vbMesgBoxReturn = MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "保存" + "--" + CStr(m_RecTBName))
        End If
        Select Case vbMesgBoxReturn
            Case MsgBoxResult.Yes  'Yes='6'
                SaveData(False)

            Case MsgBoxResult.No  'No='7'
                ' Declining sets m_bReLoad, so the next fill copies the table fresh from G_DataSet
                ' instead of reusing m_dtTable.
                m_bReLoad = True
                RejectTableDataChanges()
            Case MsgBoxResult.Cancel  'Cancel='2'
                ' Cancel changes nothing. The caller sees it through the ByRef result.
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Writes changed column widths back to FieldInf. An entry of -1 means unchanged, and entry i
    ''' belongs to grid column i + 2. For example, entry 1 with value 200 takes the header name of
    ''' column 3 and sets that field's FDDisplayWidth to 200.
    ''' </summary>
    Private Sub SetFDDisplayChanges()
        Dim drfindField() As DataRow
        Dim i As Integer
        Dim strFieldName As String
        For i = 0 To m_chgFDDisplyWidth.Length - 1
            If m_chgFDDisplyWidth(i) <> -1 Then
                strFieldName = CString(cfgTableData(0, i + 2), "")

                drfindField = G_DataSet.Tables("FieldInf").Select("TBUID='" + m_TBUID.ToString + "' AND " + _
                                                                      "FDName='" + strFieldName + "'")
                ' The width is written only when exactly one FieldInf row of this sheet has that
                ' name. With no match or duplicates, nothing changes.
                If drfindField.Length = 1 Then
                    drfindField(0).Item("FDDisplayWidth") = m_chgFDDisplyWidth(i)
                End If
            End If
        Next
    End Sub

#End Region

#Region "子函数"
    ''//查询一个guid是否存入treeview
    Private Function searchGuid(ByVal gGuid As Guid, ByVal nodeSelect As TreeNodeCollection, ByRef findTreenode As TreeNode) As Integer

        Dim trNode As TreeNode
        ' Returns 0 and sets findTreenode when some node's Tag equals gGuid, and 1 otherwise. The
        ' search is depth-first, checking each node before its children.
        searchGuid = 1
        For Each trNode In nodeSelect
            ' Guid.CompareTo(Object) treats a Nothing Tag as not equal, but throws
            ' ArgumentException for a Tag that is not a Guid.
            If gGuid.CompareTo(trNode.Tag) = 0 Then
                findTreenode = trNode
                searchGuid = 0
                Exit For
            End If
            ' Called with arguments, the name recurses into the child nodes, while the bare name
            ' assignments set the return value. A hit deeper down also ends this level.
            If searchGuid(gGuid, trNode.Nodes, findTreenode) = 0 Then
                searchGuid = 0
                Exit For
            End If
        Next
    End Function

#End Region

End Class
