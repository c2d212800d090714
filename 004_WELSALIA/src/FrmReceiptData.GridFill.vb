' Shows one receipt table in a C1FlexGrid and keeps its evaluator details and column widths in
' step with the shared G_DataSet. InitTblHead builds the grid columns from the table's schema, and
' FillcfgTableData_Sub then writes a filtered, sorted copy of the table into those columns. The
' fill loop copies one view column per grid column, so the columns must exist before it runs. For
' table type 1, the fill also closes subtotal groups and fills a separate totals grid from
' Table_FixRow. PromptSaveCosData checks the working copy m_dtTable, m_chgFDDisplyWidthFlag and
' Table_FixRow for changes, and can set m_bReLoad so that the next fill copies the table again.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports ADODB

Partial Public Class FrmReceiptData
    Inherits FrmMdiChild

    '将本标识定义的行的序号变为排序数(一般表尾部分)

    '所关联的数据库报表表名

    '报表主键

    '绑定数据表

    '如果修改了字段名的长度，将作标记

    '当前单元格值变化的原因(フラグ)

    '数据显示方式

    '评估人员信息(原始数据,用于保存时判断)

    '记录是否被重新装载

    '表类型 1:附表一 2: 附表二 3:附表三

    '表的筛选条件

    '表的排序字段

    '基础数据行主键


#Region " 初期化関数 "

    ''' <summary>
    ''' 表示内容の設定
    ''' （本関数はＬｏａｄＴａｂｌｅＤａｔａｖｂから直接または間接に呼ばれる）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillcfgTableData_Sub()
        Dim drv As DataRowView
        Dim dr As DataRow
        Dim drs() As DataRow
        Dim dvSub As DataView
        ' lngDispRow is the grid row being written next; lngCalcRow is the first grid row of the
        ' open subtotal group, or 0 while no group is open.
        Dim lngDispRow, lngDispCol, lngCalcRow As Integer
        Dim intinc As Integer
        Dim intSort As Integer
        Dim intCnt As Integer
        Dim arrSpecRows As New ArrayList
        Dim vstyDataRows As CellStyle
        Dim vstrFilter As String
        Dim vstySpecRow As CellStyle
        Dim vstrFormat As String
        Dim intSubTotal As Integer
        Dim intColCnt As Integer
        Try
            ' When m_bReLoad is False, the existing m_dtTable with its unsaved edits is shown
            ' again instead of being copied afresh.
            If m_bReLoad Then   ''如果需要重新载入，则重新复制一次数据
                If Not m_dtTable Is Nothing Then
                    m_dtTable.Dispose()
                    m_dtTable = Nothing
                End If
                m_dtTable = New DataTable

                ' Copy gives a separate table with its own row states, so grid edits stay out of
                ' G_DataSet until saved and PromptSaveCosData can detect them with GetChanges.
                m_dtTable = G_DataSet.Tables(m_RecTBName).Copy
            End If

            dvSub = New DataView(m_dtTable)

            '显示数据只有序号大于0的数据
            vstrFilter = "RowNo>0"
            ' The extra filter is joined with And: m_strFilter "A>3" gives "RowNo>0 And A>3". Rows
            ' with RowNo of 0 or less never appear.
            If m_strFilter <> "" Then
                vstrFilter = vstrFilter & " And " & m_strFilter
            End If

            dvSub.RowFilter = vstrFilter

            ''设定排序
            If m_strSort <> "" Then
                ' A non-empty m_strSort replaces the default RowNo order.
                dvSub.Sort = m_strSort
            Else
                dvSub.Sort = "RowNo"
            End If

            '??基础数据显示,如果行数不够，添加行
            If m_intTblType <> 1 Then
                '初回表示数据多于初期行数，再追加行
                If cfgTableData.Rows.Count - 1 < dvSub.Count Then
                    ' For types other than 1 the grid only grows, keeping row 0 for the header: 10
                    ' view rows on a 6-row grid give 11 rows.
                    cfgTableData.Rows.Count = dvSub.Count + 1
                End If
            Else
                '修正表４不足行数的时候，设置行数多２
                If dvSub.Count >= SPECIAL_ROW_SYF_ROW20 Then
                    ' Table type 1 keeps at least SPECIAL_ROW_SYF_ROW20 data rows; at or above
                    ' that count it gets the header plus one row to spare.
                    cfgTableData.Rows.Count = dvSub.Count + 2
                Else
                    cfgTableData.Rows.Count = SPECIAL_ROW_SYF_ROW20 + 1
                End If

            End If

            ''如果输入模式，则为排好序的数据，增加一空行便于追加行
            If m_intDataViewMode = 2 Then
                ' In mode 2 this replaces the sizes set above with exactly one header row plus one
                ' row per record, so it can also shrink the grid.
                cfgTableData.Rows.Count = dvSub.Count + 1
            End If

            intinc = 1
            ' Data starts at grid row 1, below the header row.
            lngDispRow = 1
            lngCalcRow = 0

            '当前的计算行
            intSubTotal = 0

            For Each drv In dvSub
                If m_intTblType = 1 Then
                    vstySpecRow = cfgTableData.Styles.Item("SubTotalRow")
                    '小计行
                    '?附表一如果为小计行，此行有序号,将变色
                    If CInteger(drv("ReSubTotal"), 0) <> 0 Then
                        ' A non-zero ReSubTotal puts the record in the group with that value. When
                        ' the value changes, the previous group is closed over lngCalcRow to
                        ' lngDispRow-1 and one grid row is skipped. With groups 5,5,7: rows 1 and
                        ' 2 hold group 5, CreatSubTotal(5,1,2) runs, and the 7 record is written
                        ' at row 4.
                        If intSubTotal = 0 Then
                            intSubTotal = CInteger(drv("ReSubTotal"), 0)
                        Else
                            If intSubTotal <> CInteger(drv("ReSubTotal"), 0) Then
                                '上一个小计行更新
                                CreatSubTotal(intSubTotal, lngCalcRow, lngDispRow - 1)
                                lngDispRow = lngDispRow + 1
                                lngCalcRow = lngDispRow
                                intSubTotal = CInteger(drv("ReSubTotal"), 0)
                            End If

                        End If

                        ''将当前小计行数据加入到小计的集合(主要是记录相应的小计明细行是那些行)
                        AddToSubTotalCollection(cfgTableData.Rows.Item(lngDispRow), intSubTotal, drv("RowID"))

                        ' The first record of a new group fixes where the group's range begins.
                        If lngCalcRow = 0 Then
                            lngCalcRow = lngDispRow
                        End If
                    Else
                        '如果小计行结束，重置小计行标识
                        If lngCalcRow <> 0 Then
                            '????　结算最后一行
                            CreatSubTotal(intSubTotal, lngCalcRow, lngDispRow - 1)
                            ' A record without ReSubTotal closes the open group, skips one grid
                            ' row after it and resets the group state.
                            lngDispRow = lngDispRow + 1
                            lngCalcRow = 0
                            intSubTotal = 0
                        End If
                    End If
                Else
                    ' Styles, merges and UserData in this branch index the grid by lngDispRow, the
                    ' row the values are written to, which differs from RowNo under a filter or sort.
                    vstyDataRows = cfgTableData.Styles.Add(GetGuidString(drv("RowID")))
                    With vstyDataRows.Border
                        .Color = Color.Black
                        .Width = 1
                    End With


                    ''设定表头部分特殊行
                    ''(只有线的属性设定；格式只设定数据部分列); 表头不能输入现值
                    ''获取当前行
                    dr = G_DataSet.Tables("Receipts_RowInf").Rows.Find(drv("RowID"))
                    ' Receipts_RowInf is searched by its primary key. A record with no row info is
                    ' styled light yellow with two decimals.
                    If Not dr Is Nothing Then
                        '表尾部分及表头部分特殊行
                        If dr("RWSpecialRow") = 4 OrElse dr("RWSpecialRow") = 5 OrElse dr("RWSpecialRow") = 6 Then
                            '取特殊行
                            arrSpecRows.Add(lngDispRow)
                            ' Rows of special type 4, 5 or 6 are shaded grey and their grid rows
                            ' are kept, so the loop after the fill can reset their last column.
                            vstyDataRows.BackColor = Color.LightGray
                        End If

                        ''Specialrowセル値
                        If dr("RWSpecialRow") = 7 Then
                            ' A type 7 row merges from column 3 to the last data column. For type
                            ' 2 the last grid column is the one InitTblHead hides, so the merge
                            ' stops one column earlier.
                            If m_intTblType = 2 Then
                                Call cfgTableData.AddMergeCell(lngDispRow, 3, lngDispRow, cfgTableData.Cols.Count - 2, True)
                                vstyDataRows.TextAlign = TextAlignEnum.LeftCenter
                                cfgTableData.SetCellStyle(lngDispRow, 3, vstyDataRows)
                            Else
                                Call cfgTableData.AddMergeCell(lngDispRow, 3, lngDispRow, cfgTableData.Cols.Count - 1, True)
                                vstyDataRows.TextAlign = TextAlignEnum.LeftCenter
                                cfgTableData.SetCellStyle(lngDispRow, 3, vstyDataRows)
                            End If
                        End If

                        ''数据部分设定格式
                        cfgTableData.Rows(lngDispRow).UserData = CInteger(dr("RWAfterPoint"), 0)
                        ' Row UserData keeps the decimal places from RWAfterPoint (0 when empty).
                        ' The same count builds the row format, with the second argument of
                        ' GetDoubleFormatStr chosen by intSysDataGroup.
                        If G_RegInfo.intSysDataGroup = 0 Then
                            vstyDataRows.Format = GetDoubleFormatStr(CInteger(dr("RWAfterPoint"), 0), 1)
                        Else
                            vstyDataRows.Format = GetDoubleFormatStr(CInteger(dr("RWAfterPoint"), 0), 0)
                        End If
                        cfgTableData.Rows(lngDispRow).Style = vstyDataRows
                        ' The row matching m_RowZXXSID and rows with RWIsAddChildRow = -1 (VB
                        ' True) become read-only.
                        If m_RowZXXSID.Equals(dr("RWUID")) OrElse dr("RWIsAddChildRow") = -1 Then
                            cfgTableData.Rows(lngDispRow).AllowEditing = False
                        End If

                    Else
                        vstyDataRows.BackColor = Color.LightYellow

                        ' UserData 2 matches the "0.00" format given to rows that have no row
                        ' info.
                        cfgTableData.Rows(lngDispRow).UserData = 2
                        vstyDataRows.Format = "0.00"
                        cfgTableData.Rows(lngDispRow).Style = vstyDataRows
                    End If
                End If
                ''固定部分填值
                cfgTableData.Item(lngDispRow, 0) = drv("RowNo") '序号
                ' Column 1 carries the RowID, so a grid row can be traced back to its record.
                cfgTableData.Item(lngDispRow, 1) = drv("RowID") 'GUID为隐藏列

                ''数据部分填值
                For lngDispCol = 2 To cfgTableData.Cols.Count - 1
                    ' From column 2 on, grid column n takes view column n by position, so the
                    ' table's column order must match the grid's.
                    cfgTableData.Item(lngDispRow, lngDispCol) = drv(lngDispCol)
                Next

                '有计算公式则相应行设定不可更改：
                Dim relationInf As DataTable = G_DataSet.Tables("Receipts_RelationInf")

                ' The filter reads, for example, RWUID = '<id>' And RTFormulaUse = 1 And
                ' (RTFormulaArea = 1 Or RTFormulaArea = 2). Any match means the row is calculated
                ' by a formula and is locked.
                drs = relationInf.Select(String.Format("{0} = '{1}' And {2} = {3} And ({4} = {5} Or {6} = {7})", "RWUID", drv("RowID"), "RTFormulaUse", 1, "RTFormulaArea", 1, "RTFormulaArea", 2))
                If drs.Length > 0 Then
                    cfgTableData.Rows(lngDispRow).AllowEditing = False
                End If

                lngDispRow = lngDispRow + 1

            Next

            ''重新排列最后留下的加计行(附表1小计行)
            If lngCalcRow <> 0 Then
                ' A group still open after the last record is closed here.
                CreatSubTotal(intSubTotal, lngCalcRow, lngDispRow - 1)
            End If

            ''基础数据行需要特殊行，特殊行的行号恢复序号
            If m_intTblType <> 1 Then


                For intSort = 0 To arrSpecRows.Count - 1
                    ' drv still holds the last record. Adding the grid row number to its RowID
                    ' gives each special row its own style name, and that style turns the row's
                    ' last data column white over the grey row style.
                    vstyDataRows = cfgTableData.Styles.Add(GetGuidString(drv("RowID")) & "-" & arrSpecRows(intSort))
                    vstyDataRows.BackColor = Color.White

                    If m_intTblType = 2 Then
                        cfgTableData.SetCellStyle(arrSpecRows(intSort), cfgTableData.Cols.Count - 2, vstyDataRows)
                    Else
                        cfgTableData.SetCellStyle(arrSpecRows(intSort), cfgTableData.Cols.Count - 1, vstyDataRows)
                    End If

                Next

            End If

            If m_intTblType = 1 Then
                vstrFormat = "#.##"

                ' Type 1 data columns use a fixed two decimals, with the second argument again
                ' chosen by intSysDataGroup.
                If G_RegInfo.intSysDataGroup = 0 Then
                    vstrFormat = GetDoubleFormatStr(2, 1)
                Else
                    vstrFormat = GetDoubleFormatStr(2, 0)
                End If

                For intColCnt = 2 To cfgTableData.Cols.Count - 1
                    cfgTableData.Cols(intColCnt).Format = vstrFormat
                Next
            End If

            ''取附表一合计数据
            If m_intTblType = 1 Then
                ' The totals grid shows the Table_FixRow records of this table (m_TBUID) in RowNo
                ' order, starting at row 0 with no header row.
                dvSub = New DataView(G_DataSet.Tables("Table_FixRow"))
                dvSub.RowFilter = String.Format("{0} = '{1}'", "RSUID", m_TBUID)
                dvSub.Sort = "RowNo"

                '显示记录数定位
                cfgDataTotal.Rows.Count = dvSub.Count

                intCnt = 0
                For Each drv In dvSub

                    cfgDataTotal.Item(intCnt, 1) = drv("RowID")

                    '有计算公式则相应行设定不可更改：
                    Dim relationInf As DataTable = G_DataSet.Tables("Receipts_RelationInf")

                    drs = relationInf.Select(String.Format("{0} = '{1}' And {2} = {3} And ({4} = {5} Or {6} = {7})", "RWUID", drv("RowID"), "RTFormulaUse", 1, "RTFormulaArea", 1, "RTFormulaArea", 2))
                    If drs.Length > 0 Then
                        cfgDataTotal.Rows(intCnt).AllowEditing = False
                    End If

                    For intColCnt = 2 To cfgDataTotal.Cols.Count - 1
                        ' Unlike the main grid, totals column n takes view column n+1.
                        cfgDataTotal.Item(intCnt, intColCnt) = drv(intColCnt + 1)
                    Next
                    intCnt = intCnt + 1
                Next

                ''调整显示画面
                cfgDataTotal.Top = cfgDataTotal.Top + cfgDataTotal.Rows.DefaultSize * (dvSub.Count - 1)
                ' With 3 rows of height 20, the totals grid moves down 40 and becomes 60 high; the
                ' main grid then ends where the totals grid begins.
                cfgDataTotal.Height = cfgDataTotal.Rows.DefaultSize * dvSub.Count
                cfgTableData.Height = cfgDataTotal.Location.Y
            End If
        Catch ex As Exception
            ' Any error is shown with the table name as the title, and the grid keeps whatever was
            ' filled before it.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, m_RecTBName)
        End Try

    End Sub

    ''' <summary>
    ''' 锁定表
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LockTable()
        Dim dvSub As DataView
        Dim drv As DataRowView
        Dim intLockType As Integer

        '否存在审核确认信息。
        intLockType = CInteger(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectLock"), 0)

        ''该调查表是否已被锁定
        Select Case intLockType
            ' PISubjectLock comes from the first INF_ProjectInf row. Value 1 locks only fields
            ' with FDForDeclare = 1, value 2 locks every field of the table, and other values lock
            ' nothing. FDDisplayNo 2 maps to grid column 3.
            Case 1  ''部分列需要锁定
                dvSub = New DataView(G_DataSet.Tables("FieldInf"))
                dvSub.RowFilter = "TBUID='" & m_TBUID.ToString & "'"
                dvSub.Sort = "FDDisplayNo"
                For Each drv In dvSub
                    If CInteger(drv("FDForDeclare"), 0) = 1 Then
                        cfgTableData.Cols(CInteger(drv("FDDisplayNo"), 0) + 1).AllowEditing = False

                    End If
                Next

            Case 2  '' 全锁定
                dvSub = New DataView(G_DataSet.Tables("FieldInf"))
                dvSub.RowFilter = "TBUID='" & m_TBUID.ToString & "'"
                dvSub.Sort = "FDDisplayNo"
                For Each drv In dvSub
                    cfgTableData.Cols(CInteger(drv("FDDisplayNo"), 0) + 1).AllowEditing = False
                Next
        End Select
    End Sub

    ''' <summary>
    ''' 初始化截面　表头部分等的初始显示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitTblHead()
        Dim lngCols As Integer
        Dim lngInCnt As Integer
        Dim vstyHeader As CellStyle

        ' Errors in this method are caught and dropped silently, leaving the grid partly set up.
        Try
            ''缓冲数据载入中...
            m_intCellChangeCause = ChangeCauseFlg.System '将数据输入入表中
            '设置窗体标题
            Text = m_RecTBName

            '清空原来数据
            cfgTableData.Clear()

            ''取列数(去掉自增量列)
            lngCols = G_DataSet.Tables(m_RecTBName).Columns.Count

            ' For type 1 the table's last column gets no grid column, so lngCols becomes the grid
            ' column count.
            If m_intTblType = 1 Then
                lngCols = lngCols - 1
            End If

            '--- Initialize Grid
            Initialize(cfgTableData, 1, lngCols, 1, 1, 0, 0)
            '为了防止用户强行改变固定列或行的大小，需要设定其宽度
            ''设定表头
            vstyHeader = cfgTableData.Styles.Add("FirstRow")
            vstyHeader.TextAlign = TextAlignEnum.CenterCenter

            ' Column 0 holds the row number, column 1 the hidden row GUID (width 0), and column 2
            ' the item name. Data columns start at index 3.
            SetColData(cfgTableData, 0, FLEX_HEAD_NO, 30, CELL_NUMBER, "", "", False, True, True)
            SetColData(cfgTableData, 1, "RWUID", 0, CELL_OBJECT, "", "", False, False, False)
            SetColData(cfgTableData, 2, "项目", 150, CELL_TEXTSTRING, "", "", False, False, False)

            cfgTableData.Rows(0).Style = vstyHeader
            cfgTableData.Cols(0).Style = vstyHeader


            ''冻结列
            cfgTableData.Cols.Frozen = 2
            cfgTableData.Cols(2).Style.BackColor = Color.Beige
            cfgTableData.Cols(2).UserData = 32

            ''表示数据定位(调整区块画面)
            If (m_intTblType = 3) Then
                ' Type 3 allows free merging and makes the item column read-only.
                cfgTableData.AllowMerging = AllowMergingEnum.Free
                cfgTableData.Cols(2).AllowEditing = False
            End If

            If m_intTblType = 2 Then
                '基础数据传感器区域需要合并

                cfgTableData.AllowMerging = AllowMergingEnum.Free
                '数据部分(直接变现价值不能输入)
                For lngInCnt = 3 To lngCols - 2
                    ' For type 2 the data columns stop at lngCols-2, because the last column is
                    ' set up hidden below.
                    SetColData(cfgTableData, lngInCnt, G_DataSet.Tables(m_RecTBName).Columns(lngInCnt).ColumnName, 150, CELL_DOUBLE, "", "", False, False, False)
                    '??第4个所得税等可以输入
                    '?基础数据的固定蓝色部分固定宽度,无法更改
                    If G_DataSet.Tables(m_RecTBName).Columns(lngInCnt).ColumnName = "期末残余价值" Then
                        cfgTableData.Cols(lngInCnt).Style.BackColor = Color.LightGray
                    End If
                    ' Clearing the column format leaves number formatting to the row styles set
                    ' during the fill.
                    cfgTableData.Cols(lngInCnt).Style.Format = ""
                Next

                ''设定自增量不显示
                SetColData(cfgTableData, lngCols - 1, G_DataSet.Tables(m_RecTBName).Columns(lngCols - 1).ColumnName, 0, CELL_OBJECT, "", "", False, False, False)
                cfgTableData.Cols(lngCols - 1).Visible = False
            Else
                '数据部分
                For lngInCnt = 3 To lngCols - 1
                    SetColData(cfgTableData, lngInCnt, G_DataSet.Tables(m_RecTBName).Columns(lngInCnt).ColumnName, 150, CELL_DOUBLE, "", "", False, False, False)
                    Select Case m_intTblType
                        '附表一数据显示
                        Case 1
                            ' Type 1 data columns show two decimals.
                            cfgTableData.Cols(lngInCnt).Style.Format = "0.00"
                        Case 3
                            If G_DataSet.Tables(m_RecTBName).Columns(lngInCnt).ColumnName = "直接变现价值" Then
                                cfgTableData.Cols(lngInCnt).Style.BackColor = Color.LightGray
                            End If
                            cfgTableData.Cols(lngInCnt).Style.Format = ""
                    End Select
                Next
            End If

            ''如果是附表一，初始化合计行
            If m_intTblType = 1 Then
                ' The totals grid copies the main grid's layout with empty headers, and its item
                ' column is read-only.
                cfgDataTotal.Clear()
                Initialize(cfgDataTotal, 1, lngCols, 0, 1, 0, 0)
                SetColData(cfgDataTotal, 0, "", 30, CELL_NUMBER, "", "", False, True, True)
                SetColData(cfgDataTotal, 1, "", 0, CELL_OBJECT, "", "", False, False, False)
                SetColData(cfgDataTotal, 2, "", 150, CELL_TEXTSTRING, "", "", False, False, False)

                cfgDataTotal.Cols(0).Style = vstyHeader
                '冻结列
                cfgDataTotal.Cols.Frozen = 2

                cfgDataTotal.Cols(2).AllowEditing = False

                For lngInCnt = 3 To lngCols - 1
                    SetColData(cfgDataTotal, lngInCnt, "", 150, CELL_NUMBER, "", "", False, False, False)
                    cfgDataTotal.Cols(lngInCnt).Style.Format = "0.00"
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 装载评估人员信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadEIinf_Sub()
        Dim drEI As DataRow

        ' The form's Tag is the key into INF_EvaluateInf. The values loaded are kept in
        ' m_objOriginEIinf so that later edits can be compared with them.
        drEI = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Tag)
        If Not drEI Is Nothing Then
            txtFillPerson.Text = Trim(CString(drEI("EITableFiller"), ""))
            m_objOriginEIinf(0) = txtFillPerson.Text
            txtEvaPerson.Text = Trim(CString(drEI("EIEvaluater"), ""))
            m_objOriginEIinf(1) = txtEvaPerson.Text
            ' When no fill date is stored, today is shown but m_objOriginEIinf(2) is left
            ' unchanged.
            If Not drEI("EITableFillDate") Is System.DBNull.Value Then
                dtpFillDate.Value = CDate(drEI("EITableFillDate"))
                m_objOriginEIinf(2) = dtpFillDate.Value.Date
            Else
                dtpFillDate.Value = Now.Date
            End If
        Else
            dtpFillDate.Value = Now.Date
            ' A missing record is created with empty names and today's date and saved at once.
            ' AcceptChanges runs only when SavePrj returns 0, so after a failed save the row stays
            ' in the Added state.
            drEI = G_DataSet.Tables("INF_EvaluateInf").NewRow
            drEI.Item("TBUID") = Tag
            drEI.Item("EITableFiller") = ""
            drEI.Item("EIEvaluater") = ""
            drEI.Item("EITableFillDate") = dtpFillDate.Value.Date
            G_DataSet.Tables("INF_EvaluateInf").Rows.Add(drEI)
            '直接保存一次
            If SavePrj(G_ProjectFileName, G_DataSet.Tables("INF_EvaluateInf")) = 0 Then
                drEI.AcceptChanges()
            End If
        End If
        drEI = Nothing
    End Sub
#End Region


#Region " 数据振分関数 "

    ''' <summary>
    ''' データテーブルの内容に修正がある場合は"強制終了"の責任を負う
    ''' </summary>
    ''' <param name="vbMesgBoxReturn">保存実行：True／保存実行せず：False</param>
    ''' <param name="intSaveType">保存タイプ(0:保存もしなく、取り消しもしない 1:保存するか取り消すしかない)</param>
    ''' <remarks></remarks>
    Private Sub PromptSaveCosData(ByRef vbMesgBoxReturn As MsgBoxResult, Optional ByVal intSaveType As Integer = 0)
        ' With nothing changed, the method returns without asking and vbMesgBoxReturn keeps its
        ' incoming value.
        If m_dtTable Is Nothing Then Exit Sub
        If m_dtTable.GetChanges Is Nothing AndAlso Not m_chgFDDisplyWidthFlag AndAlso G_DataSet.Tables("Table_FixRow").GetChanges Is Nothing Then Exit Sub
        ' Save type 1 offers only Yes or No; otherwise Cancel is also offered. The caller reads
        ' the answer through the ByRef parameter.
        If intSaveType = 1 Then
            vbMesgBoxReturn = MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "保存--" + m_RecTBName)
        Else
            vbMesgBoxReturn = MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "保存--" + m_RecTBName)
        End If

        Select Case vbMesgBoxReturn
            Case MsgBoxResult.Yes
                SaveData(False)
            Case MsgBoxResult.No
                ' After No, the edits are rejected and m_bReLoad is set, so the next fill copies
                ' the table again from G_DataSet.
                m_bReLoad = True
                RejectTableDataChanges()
            Case MsgBoxResult.Cancel

        End Select

    End Sub

    ''' <summary>
    ''' 根据修改的数据调整字段属性
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFDDisplayChanges()
        Dim vdrs() As DataRow
        Dim k As Integer
        Dim vstrFDName As String

        ' An entry of -1 means the width is unchanged. Entry k belongs to grid column k+2, whose
        ' header text in row 0 is the field name.
        For k = 0 To m_chgFDDisplyWidth.Length - 1
            If m_chgFDDisplyWidth(k) <> -1 Then
                ''更新字段名
                vstrFDName = CString(cfgTableData(0, k + 2), "")

                ' Single quotes in the name are doubled for the filter, and only a single matching
                ' field is updated; zero or several matches are skipped.
                vdrs = G_DataSet.Tables("FieldInf").Select("TBUID='" & m_TBUID.ToString & "' AND FDName='" & vstrFDName.Replace("'", "''") & "'")
                If vdrs.Length = 1 Then
                    vdrs(0).Item("FDDisplayWidth") = m_chgFDDisplyWidth(k)
                End If
            End If
        Next
    End Sub
#End Region


    Private Function searchGuid(ByVal gGuid As Guid, ByVal nodeSelect As TreeNodeCollection, ByRef findTreenode As TreeNode) As Integer
        Dim ntd As TreeNode
        ' Depth-first search returning 0 when found and 1 otherwise. findTreenode is set only on a
        ' match, and the first match in tree order wins.
        searchGuid = 1

        For Each ntd In nodeSelect
            If gGuid.CompareTo(ntd.Tag) = 0 Then  ''TreeView中存储的Cell key 等于传过来的GUID参数
                findTreenode = ntd
                searchGuid = 0
                Exit For
            Else
                ' The child nodes are searched before the next sibling, and a match deeper in the
                ' tree ends the outer loop as well.
                If searchGuid(gGuid, ntd.Nodes, findTreenode) = 0 Then '在子节点中继续搜索
                    searchGuid = 0
                    Exit For
                End If
            End If
        Next

    End Function

End Class
