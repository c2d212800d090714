' Keeps the detail grid cfgTableData, the totals grid cfgDataTotal and the backing DataTable
' m_dtTable in step while the user edits, sorts, resizes, scrolls and deletes. In the grids, row 0
' holds the field names, column 0 holds the row number or TEXT_SUBTOTAL, and column 1 holds each
' row's Guid RowID, which EditData and EditRowNo use to find the matching DataRow. An edit starts
' with StartEdit, which captures the selection and its clip text into m_structUndo and sets
' m_intCellChangeCause, and ends with AddUndo pushing that record. The table type m_intTblType (1
' income, 2 expenditure, 3 assets and liabilities) decides which cells EnterCell, FGrid_DelData
' and LockRow allow to change. Column width and horizontal scroll position are mirrored from
' cfgTableData to cfgDataTotal so both grids stay aligned.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports ADODB
Imports C1.Win.C1Command
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid

Partial Public Class FrmReceiptData
    Inherits FrmMdiChild

#Region "Constants"

#End Region

#Region "Variant"

#End Region

#Region "Control Defined"
#End Region

#Region "属性定义"

#End Region

#Region "私有函数"
    ''
    ' 根据交款日期和基准期日计算缴纳时间
    ' @param intRow
    Private Sub CaculateZL(ByVal intRow As Integer)
        Dim dateJK, dateJZ As Date
        Dim intYearJK, intMonthJK, intYearJZ, intMonthJZ, intYear, intMonth As Integer
        Dim strYear, strMonth As String

        ' The payment date comes from the given row, and the benchmark is always read from the
        ' first row of INF_ProjectInf. The result is the whole years and months between them,
        ' written as text into the m_intFldZl column.
        dateJK = CDate(cfgTableData(intRow, m_intFldDate))
        dateJZ = CDate(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIBenchmark"))
        ' 日期比较
        If dateJZ.Subtract(dateJK).Days < 0 Then
            ' A benchmark that falls before the payment date leaves the cell empty instead of
            ' showing a negative period.
            cfgTableData(intRow, m_intFldZl) = ""
            Exit Sub
        End If

        intYearJK = dateJK.Year     ' 年份
        intMonthJK = dateJK.Month   ' 月份
        intYearJZ = dateJZ.Year
        intMonthJZ = dateJZ.Month

        If intYearJZ = intYearJK And intMonthJZ = intMonthJK Then
            cfgTableData(intRow, m_intFldZl) = ""
            Exit Sub
        End If

        ' Months are borrowed from the year when negative. For example, payment 2019-11 and
        ' benchmark 2021-03 give -8 months, which becomes 4 months with 2021-1-2019 = 1 year,
        ' shown as "1年4月". An exact 12-month gap gives "1年" with no month part.
        intMonth = intMonthJZ - intMonthJK

        If intMonth >= 0 Then
            intYear = intYearJZ - intYearJK
        Else
            intYear = intYearJZ - 1 - intYearJK
            intMonth = intMonth + 12
        End If
        strYear = ""
        strMonth = ""
        If intYear > 0 Then
            strYear = CStr(intYear) + "年"
        End If
        If intMonth > 0 Then
            strMonth = CStr(intMonth) + "月"
        End If

        If strYear = "" And strMonth = "" Then Exit Sub
        cfgTableData(intRow, m_intFldZl) = strYear + strMonth

    End Sub

    ''
    ' 调整列宽
    Private Sub cfgTableData_AfterResizeColumn(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgTableData.AfterResizeColumn
        Dim strFDName, strText As String, lrsData() As DataRow
        strFDName = Trim(CString(cfgTableData(0, e.Col), ""))
        ' 找到该字段
        lrsData = G_DataSet.Tables("FieldInf").Select("TBUID='" & m_TBUID.ToString & "' AND FDName='" & strFDName.Replace("'", "''") & "'")
        If lrsData.Length = 1 Then
            ' m_chgFDDisplyWidth is indexed from grid column 2, and -1 means the width has not
            ' been changed yet in this session. In that case the "before" width for undo comes
            ' from the stored FDDisplayWidth instead.
            If m_chgFDDisplyWidth(e.Col - 2) = -1 Then
                m_structUndo.strTextBef = CStr(lrsData(0)("FDDisplayWidth")) '@= Undo前
            Else
                m_structUndo.strTextBef = CStr(m_chgFDDisplyWidth(e.Col - 2)) '@= Undo前
            End If
            m_structUndo.strTextAft = cfgTableData.Cols(e.Col).Width '@= Undo后
            m_structUndo.intCol = e.Col                  '@= 第几列
            m_structUndo.intIndex = 2                   '@= Gid值
            AddUndo()                                            '@= 放入撤销存储单元
            m_chgFDDisplyWidth(e.Col - 2) = cfgTableData.Cols(e.Col).Width
            m_chgFDDisplyWidthFlag = True
        End If
        ' This line runs whether or not the field was found, so the totals column always takes the
        ' new width and the two grids' columns stay lined up.
        cfgDataTotal.Cols(e.Col).Width = cfgTableData.Cols(e.Col).Width

        cfgTableData.Refresh()
        cfgTableData.Update()
    End Sub

    ''
    ' 表格滚动
    Private Sub cfgTableData_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles cfgTableData.AfterScroll
        Dim bFlag As Boolean

        Dim cfgCol As C1.Win.C1FlexGrid.Column

        ' 如果没有表体列则不往下执行
        If cfgDataTotal.Cols.Count < 1 OrElse cfgTableData.Cols.Count < 1 Then
            Exit Sub
        End If
        ' The sender's name decides which grid is leading. When cfgTableData scrolls, cfgDataTotal
        ' follows it; when any other grid scrolls, cfgTableData follows that grid.
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        grid.Update()

        Dim numSbWidth, numColWidth As Integer

        Dim rectBounds As Rectangle = grid.Bounds
        Dim rectClient As Rectangle = grid.ClientRectangle


        ' 获取水平滚动条的位置
        Dim ptCorrentPosition As System.Drawing.Point = grid.ScrollPosition
        Dim numBHScroll As Integer = ptCorrentPosition.X

        ' 检查在滚动完该grid后，是否还有垂直滚动条。
        ' 如果有的话，修正岔口最后一列的宽度。
        If grid.Name = "cfgTableData" Then
            numSbWidth = SystemInformation.VerticalScrollBarWidth

            ' 是否出现垂直滚动条
            If (rectBounds.Width - rectClient.Width) >= numSbWidth Then
                bFlag = True
            Else
                bFlag = False
            End If

            ' 如果有垂直滚动条，修正最后一列的宽度
            If bFlag Then
                ' 单元格不同就会有差异，所以只调整最后一个粘带单元格
                cfgCol = cfgDataTotal.Cols(cfgDataTotal.Cols.Count - 1)
                numColWidth = cfgTableData.Cols(cfgTableData.Cols.Count - 1).Width
                ' The last totals column is widened by the scroll bar width so it reaches past the
                ' bar on the detail grid. For example, a last column of 80 with a bar of 17
                ' becomes 97.
                cfgCol.Width = numColWidth + numSbWidth
            End If

            ' 更新被粘贴grid的滚动位置
            ' 因为修正了宽度的话，有可能已经显示于grid的右端。
            ' 必须再移动回去。
            cfgDataTotal.ScrollPosition = New Point(numBHScroll, cfgDataTotal.ScrollPosition.Y)
        Else
            ' Only the horizontal position is copied; each grid keeps its own vertical position.
            cfgTableData.ScrollPosition = New Point(numBHScroll, cfgTableData.ScrollPosition.Y)
        End If

    End Sub

    ''
    ' 结构赋初值
    ' @param sender grid
    ' @param e grid行号
    Private Sub cfgTableData_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgTableData.StartEdit
        ' Selecting the current range first makes Clip return the text of exactly that range,
        ' which becomes the undo "before" text. Setting the cause to edit lets the CellChanged
        ' handlers act on the change instead of skipping it.
        m_structUndo.intRow = cfgTableData.Row
        m_structUndo.intCol = cfgTableData.Col
        m_structUndo.intRowSel = cfgTableData.RowSel
        m_structUndo.intColSel = cfgTableData.ColSel
        cfgTableData.Select(cfgTableData.Row, cfgTableData.Col, cfgTableData.RowSel, cfgTableData.ColSel)
        m_structUndo.strTextBef = cfgTableData.Clip
        m_structUndo.intIndex = CInt(eUndoCmd.EditCell)
        m_intCellChangeCause = CInt(Enum_CellChangeCause.cccEdit)
    End Sub

    ''
    ' 结构赋初值
    ' @param sender
    ' @param e
    Private Sub cfgDataTotal_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgDataTotal.StartEdit
        ' Without this, cfgDataTotal_CellChanged would treat the change as grid-driven and ignore
        ' it.
        m_intCellChangeCause = CInt(Enum_CellChangeCause.cccEdit)
    End Sub

    ''
    ' 移动光标
    ' @param sender
    ' @param e
    Private Sub cfgTableData_EnterCell(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cfgTableData.EnterCell
        Dim lrsFormula() As DataRow
        Dim frmP As frmMain
        ' A parent that is not frmMain makes the cast fail. Like any other error here, the failure
        ' is swallowed by the empty Catch, so editability stays as the previous cell left it.
        frmP = CType(ParentForm, frmMain)

        Try
            ' 设置查找、替换的初始值
            frmP.SetFindCol()
            ' 仅当gridData有效时（至少一行）才进行如下处理
            ' 否则：程序“当grid没有数据，点击备注和末记，提示错误” 就是调用此函数并读取grid的值造成的
            If cfgTableData.Row >= 0 Then
                If m_intTblType = 2 Then ' 支出
                    ' 如果是应缴的零或空，置单元格不可编辑
                    If cfgTableData.Col = 2 AndAlso cfgTableData(cfgTableData.Row, cfgTableData.Cols.Count - 1) Is DBNull.Value Then
                        cfgTableData.Cols(2).AllowEditing = False
                    Else
                        cfgTableData.Cols(2).AllowEditing = True
                    End If
                End If

                ' 当前行不是第一行时
                If cfgTableData.Row > 1 Then
                    ' 上一行的第一列为空则不能编辑本行
                    If cfgTableData(cfgTableData.Row - 1, 1) Is Nothing Then
                        cfgTableData.AllowEditing = False
                    Else
                        cfgTableData.AllowEditing = True
                    End If
                Else
                    cfgTableData.AllowEditing = True
                End If

                '仅当资产负债可编辑 期末残余价值和直接变现价值  2016-5-25
                If cfgTableData.Row > 0 Then
                    If m_intTblType <> 1 Then ' 非收入
                        Dim guidRowID As Guid
                        ' Under Option Strict Off, the RowID in column 1 is converted to a Guid
                        ' and compared with the special row IDs.
                        guidRowID = cfgTableData(cfgTableData.Row, 1) '列号为1
                        ' On the three special rows, only the 期末残余价值 and 直接变现价值 columns are
                        ' editable. On all other rows those two columns are locked and the rest
                        ' are open.
                        If (m_RowQMCZBXJZID.Equals(guidRowID)) OrElse (m_RowYYZCBXJZID.Equals(guidRowID)) OrElse (m_RowFJYXZCBXID.Equals(guidRowID)) Then
                            If cfgTableData(0, cfgTableData.Col) <> "期末残余价值" AndAlso cfgTableData(0, cfgTableData.Col) <> "直接变现价值" Then
                                cfgTableData.AllowEditing = False
                            Else
                                cfgTableData.AllowEditing = True
                            End If
                        Else
                            If (m_RowXZHJID.Equals(guidRowID)) Then
                                '输入预算为汇总时，默认显示可更新列
                                cfgTableData.Col = 3
                            End If
                            If cfgTableData(0, cfgTableData.Col) <> "期末残余价值" AndAlso cfgTableData(0, cfgTableData.Col) <> "直接变现价值" Then
                                cfgTableData.AllowEditing = True
                            Else
                                cfgTableData.AllowEditing = False
                            End If
                        End If
                    End If
                End If

                ' 面向以后年度的不可编辑。再度强调加入此项处理
                If m_intTblType <> 1 Then ' 非收入
                    ' This check runs last, so a 以后年度 column stays locked whatever the earlier
                    ' rules decided.
                    If cfgTableData(0, cfgTableData.Col) = "以后年度" Then
                        cfgTableData.AllowEditing = False
                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''
    ' 清零小计行数
    ' @param sender
    ' @param e
    Private Sub cfgTableData_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles cfgTableData.BeforeSort
        ClearSubTotal()
    End Sub

    ''
    ' 排序
    ' @param sender
    ' @param e
    Private Sub cfgTableData_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles cfgTableData.AfterSort
        Dim iCount As Integer

        ' After sorting, column 0 is renumbered 1, 2, 3… in the new display order.
        For iCount = 1 To cfgTableData.Rows.Count - 1
            cfgTableData(iCount, 0) = iCount
        Next

        ' Undo填空处理
        m_Undo.Clear()
        SetRedoUndoEnable()
    End Sub

    ''
    ' 自动计算，设置
    ' @iRow grid行号
    ' @iCol grid列号
    ' @bAddUndo 是否加入撤销
    Private Sub EditData(ByVal iRow As Integer, ByVal iCol As Integer, ByVal bAddUndo As Boolean)
        Dim rs() As DataRow, rs1 As DataRow
        ' Rows.Find looks the row up by the primary key of m_dtTable, using the RowID from grid
        ' column 1. The target column is the trimmed header text from row 0.
        If m_dtTable Is Nothing Then
            Exit Sub
        End If
        ' 修改datatable中的值，与grid对应
        If cfgTableData(iRow, 1) IsNot Nothing Then
            rs1 = m_dtTable.Rows.Find(cfgTableData(iRow, 1))
            If rs1 IsNot Nothing Then

                If cfgTableData(iRow, iCol) IsNot Nothing Then
                    rs1(Trim(CString(cfgTableData(0, iCol), ""))) = Trim(CStr(cfgTableData(iRow, iCol)))
                Else
                    ' An emptied grid cell is stored as DBNull rather than an empty string.
                    rs1(Trim(CString(cfgTableData(0, iCol), ""))) = DBNull.Value
                End If

                '如果填了该行小计列的值 则应重新计算小计
                If m_intTblType = 1 Then ' 收入
                    ' For income tables, a positive ReSubTotal on the edited row names the
                    ' subtotal group that CaculateSubTotal recomputes.
                    If basCommon.CInteger(rs1("ReSubTotal"), 0) > 0 Then
                        CaculateSubTotal(basCommon.CInteger(rs1("ReSubTotal"), 0))
                    End If
                End If

                If bAddUndo = True Then
                    m_structUndo.intInfection = 0
                    AddUndo()
                End If
            End If
        Else '新增行并成为该行memo值的第一个非空值输入时  插入rowid 新值
            If m_intTblType = 1 Then '仅收入新增 2014-10-27
                '@= 新行时增加undo/redo处理
                Dim rs2 As DataRow
                ' A row with no RowID gets a new DataRow and a fresh Guid. The Guid is written
                ' back into grid column 1, so later edits on this row take the Find path above.
                rs2 = m_dtTable.NewRow
                rs2("RowID") = System.Guid.NewGuid
                cfgTableData(iRow, 1) = rs2("RowID")
                rs2(RTrim(CString(cfgTableData(0, iCol), ""))) = RTrim(CStr(cfgTableData(iRow, iCol)))
                m_dtTable.Rows.Add(rs2)
                cfgTableData(iRow, 0) = GetCurRowNo(iRow)
                If bAddUndo = True Then
                    ' The undo record marks this as an added row, with start and end row both set
                    ' to iRow, so undo can remove the row again.
                    m_structUndo.intInfection = CInt(eUndoCmd.AddRow)
                    m_structUndo.objInfection1 = iRow                    '@=起行
                    m_structUndo.objInfection2 = iRow                    '@=止行
                    AddUndo()                                            '@= 放入撤销存储单元
                Else
                    m_structUndo.intInfection = 0                        '@= 感染行数
                End If
            End If
        End If
    End Sub

    ''
    ' 小计
    Private Sub SubTotal(ByVal iCol As Integer)
        Dim dSum As Double
        Dim iToRowIndex, iRowIndex As Integer
        Dim cfgCol As C1.Win.C1FlexGrid.Column

        ' Income tables are skipped; they are subtotalled through ReSubTotal in EditData instead.
        If m_intTblType = 1 Then ' 收入
            Exit Sub
        End If

        dSum = 0
        cfgCol = cfgDataTotal.Cols(iCol)

        ' UserData = 1 on a totals column marks it as summed.
        If CInteger(cfgCol.UserData, 0) = 1 Then  ' 需要小计

            If m_strFilter = "" AndAlso m_strSort = "" Then
                iToRowIndex = cfgTableData.Rows.Count - 1
            Else
                iToRowIndex = cfgTableData.Rows.Count - 1
            End If

            ' 小计，第0行为表头，从第1行开始
            For iRowIndex = 1 To iToRowIndex
                ' Rows marked TEXT_SUBTOTAL in column 0 are excluded so subtotals are not counted
                ' twice, and non-numeric cells count as 0. For example, data rows 10 and 20 plus a
                ' subtotal row of 30 give 30.
                If CString(cfgTableData(iRowIndex, 0), "") <> TEXT_SUBTOTAL Then
                    dSum = dSum + CDouble(cfgTableData(iRowIndex, iCol), 0)
                End If
            Next

            ' 写入合计行
            cfgDataTotal(0, iCol) = dSum
        End If
    End Sub

    ''
    ' 平衡关系。第一列（即1行1列）是内置变化的信息
    ' 赋值=1的列，即可小计的列
    ' @param iCol
    Private Sub Balance(ByVal iCol As Integer)
        ' All three row indexes must point at real data rows, index 1 or higher, before the
        ' balance can be computed.
        If m_intRowZCZJ < 1 OrElse m_intRowFZZJ < 1 Then
            Exit Sub
        End If

        If m_intRowJZC < 1 Then
            Exit Sub
        End If

        Dim iRowIndex As Integer
        Dim cfgCol As C1.Win.C1FlexGrid.Column
        Dim csStyle As C1.Win.C1FlexGrid.CellStyle

        cfgCol = cfgDataTotal.Cols(iCol)
        csStyle = cfgDataTotal.Styles("平衡关系")

        ' Only columns flagged with UserData = 1 are balance-checked.
        If CInteger(cfgCol.UserData, 0) = 1 Then  ' 需要进行平衡关系验证

            ' Balance equals total assets minus total liabilities minus net worth. For example,
            ' 100 - 60 - 40 = 0 balances, while 100 - 60 - 30 = 10 gets the 平衡关系 style, which a
            ' balance of 0 removes again.
            cfgDataTotal(0, iCol) = CDouble(cfgTableData(m_intRowZCZJ, iCol), 0) - CDouble(cfgTableData(m_intRowFZZJ, iCol), 0) - CDouble(cfgTableData(m_intRowJZC, iCol), 0)
            If CDouble(cfgDataTotal(0, iCol), 0) <> 0 Then
                cfgDataTotal.SetCellStyle(0, iCol, csStyle)
            Else
                cfgDataTotal.SetCellStyle(0, iCol, CType(Nothing, C1.Win.C1FlexGrid.CellStyle))
            End If
        End If

    End Sub

    ''
    ' 合计行编辑，并只针对定制列，小计、平衡关系、
    ' @param sender
    ' @param e
    Private Sub cfgDataTotal_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgDataTotal.CellChanged
        Dim lrsHB As DataRow '合并行

        Try
            If m_dtFormulaInf Is Nothing Then Exit Sub

            ' Changes made by code rather than by an edit are ignored, so values the program
            ' writes into the totals grid do not trigger formula recalculation.
            If (m_intCellChangeCause = CInt(Enum_CellChangeCause.cccGrid) _
            Or m_intCellChangeCause = CInt(Enum_CellChangeCause.ccUnKnown)) Then
                Exit Sub
            End If
            '  更新datatable
            Dim r As Guid = cfgDataTotal(e.Row, 1)
            ' The row is found in Table_FixRow by the Guid in column 1. DataRow column e.Col + 1
            ' is used, so the table columns are offset by one from the grid columns.
            lrsHB = G_DataSet.Tables("Table_FixRow").Rows.Find(r)
            If lrsHB IsNot Nothing Then '不是合并行可能没有才null 调试窗口结果
                lrsHB(e.Col + 1) = cfgDataTotal(e.Row, e.Col)
            End If

            '汇总公式处理
            Autocaculate(cfgDataTotal(e.Row, 1), e.Col, Me.cfgDataTotal)
        Catch ex As Exception

        Finally
        End Try
    End Sub

    ''
    ' 删除
    Private Sub FGrid_DelData()
        Dim iRow, iCol As Integer
        Dim iStartRow, iEndRow, iStartCol, iEndCol As Integer
        Dim aryRow() As Integer

        If m_intTblType = 2 Then ' 支出
            ' 当清除范围内有不可修改内容时，不处理
            If Math.Min(cfgTableData.Col, cfgTableData.ColSel) <= 2 AndAlso Math.Max(cfgTableData.Col, cfgTableData.ColSel) >= 2 Then
                ' For expenditure tables, only the cursor row's last column is consulted here.
                If cfgTableData(cfgTableData.Row, cfgTableData.Cols.Count - 1) Is DBNull.Value Then
                    MessageBox.Show("删除范围内有不可删除内容！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If
        ElseIf m_intTblType = 3 Then ' 资产负债
            ' 当清除范围包括本期时，不处理
            If Math.Min(cfgTableData.Col, cfgTableData.ColSel) <= 2 AndAlso Math.Max(cfgTableData.Col, cfgTableData.ColSel) >= 2 Then
                ' For assets and liabilities tables, any selection that includes column 2 is
                ' refused outright.
                MessageBox.Show("删除范围内有不可删除内容！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

        ' The undo capture mirrors cfgTableData_StartEdit, so a delete can be undone like an edit,
        ' with the clip text from before and after the delete.
        m_structUndo.intRow = cfgTableData.Row
        m_structUndo.intCol = cfgTableData.Col
        m_structUndo.intRowSel = cfgTableData.RowSel
        m_structUndo.intColSel = cfgTableData.ColSel
        cfgTableData.Select(cfgTableData.Row, cfgTableData.Col, cfgTableData.RowSel, cfgTableData.ColSel)
        m_structUndo.strTextBef = cfgTableData.Clip
        m_structUndo.intIndex = CInt(eUndoCmd.EditCell)
        m_intCellChangeCause = 3

        iStartRow = Math.Min(cfgTableData.Row, cfgTableData.RowSel)
        iEndRow = Math.Max(cfgTableData.Row, cfgTableData.RowSel)
        iStartCol = Math.Min(cfgTableData.Col, cfgTableData.ColSel)
        iEndCol = Math.Max(cfgTableData.Col, cfgTableData.ColSel)
        For iRow = iStartRow To iEndRow
            ' Rows whose own AllowEditing is False keep their values; only cells in editable rows
            ' are set to Nothing.
            If cfgTableData.Rows(iRow).AllowEditing = True Then
                For iCol = iStartCol To iEndCol
                    cfgTableData(iRow, iCol) = Nothing     ' Null值
                Next
            End If
        Next

        ' The clip is read again after clearing to supply the undo "after" text.
        m_structUndo.strTextAft = cfgTableData.Clip
        AddUndo()

    End Sub

    ''
    ' 增加单元类型
    Private Sub AddFlexCellType()
        Dim csTmp As C1.Win.C1FlexGrid.CellStyle
        ' These named styles are what SetRowStyle looks up by name. SubTotalRow and TotalRow take
        ' their colors from the SUBTOTAL_BACKCOLOR and TOTAL_BACKCOLOR constants.
        csTmp = cfgTableData.Styles.Add("CellNormal")
        csTmp.BackColor = Color.White
        csTmp.ForeColor = Color.Black

        csTmp = cfgTableData.Styles.Add("CellFocus")
        csTmp.BackColor = Color.DarkBlue
        csTmp.ForeColor = Color.White

        csTmp = cfgTableData.Styles.Add("RowFocus")
        csTmp.BackColor = Color.LightYellow
        csTmp.ForeColor = Color.Black

        csTmp = cfgTableData.Styles.Add("SubTotalRow")
        csTmp.BackColor = SUBTOTAL_BACKCOLOR
        csTmp.ForeColor = Color.Black

        csTmp = cfgTableData.Styles.Add("TotalRow")
        csTmp.BackColor = TOTAL_BACKCOLOR
        csTmp.ForeColor = Color.Black

        csTmp = cfgTableData.Styles.Add("WorkRow")
        csTmp.ForeColor = Color.Black
    End Sub

    ''
    ' 设置行style
    ' @param strStyle style字符串
    ' @param intRow grid行号
    ' @param intCurCol grid列号
    Private Sub SetRowStyle(ByVal strStyle As String, ByVal intRow As Integer, Optional ByVal intCurCol As Integer = 0)
        Dim iCol As Integer
        Dim csStyle As C1.Win.C1FlexGrid.CellStyle

        csStyle = cfgTableData.Styles(strStyle)
        ' A column between 1 and the last column styles that single cell. A column of 0, or one
        ' out of range, styles the whole row from column 1, leaving the row-number column 0
        ' unchanged.
        If intCurCol > 0 AndAlso intCurCol < cfgTableData.Cols.Count Then
            cfgTableData.SetCellStyle(intRow, intCurCol, csStyle)
        Else
            For iCol = 1 To cfgTableData.Cols.Count - 1
                cfgTableData.SetCellStyle(intRow, iCol, csStyle)
            Next
        End If
    End Sub

    ''
    ' 编辑行号
    Private Sub EditRowNo(ByVal intRow As Integer)
        Dim rs As DataRow

        ' Rows whose column 0 is not a positive number are skipped, including TEXT_SUBTOTAL and
        ' "*" rows, because CInteger turns those into 0.
        If CInteger(cfgTableData(intRow, 0), 0) < 1 Then Return
        ' 修改datatable中的值，与grid对应
        If cfgTableData(intRow, 1) IsNot Nothing Then
            rs = m_dtTable.Rows.Find(cfgTableData(intRow, 1))
            If rs IsNot Nothing Then
                rs("RowNo") = CInteger(cfgTableData(intRow, 0), 0)
            End If
        End If
    End Sub

    ''
    ' 默认锁定行
    Private Sub LockRow()
        Dim bIsLock As Boolean

        If m_dtTable Is Nothing Then
            Exit Sub
        End If

        ' Only expenditure tables in view mode 1 are resized and locked here.
        If m_intTblType <> 2 Then ' 支出
            Exit Sub
        End If

        If m_intDataViewMode <> 1 Then Exit Sub

        ' The last used row is the number of subtotal rows plus the non-deleted data rows. For
        ' example, 2 subtotals and 5 data rows give 7, so the grid gets 9 rows: header row 0, rows
        ' 1–7, and row 8 as the blank entry row.
        Dim iEndRow As Integer = GetMaxSubTotal() + GetRowCount(m_dtTable)
        cfgTableData.Rows.Count = iEndRow + 2


        Dim iRow As Integer
        For iRow = 1 To iEndRow + 1
            ' Non-subtotal rows up to and including the entry row are made editable; subtotal rows
            ' keep whatever editability they already had.
            If Trim(CString(cfgTableData(iRow, 0), "")) <> TEXT_SUBTOTAL Then
                If bIsLock = False Then
                    cfgTableData.Rows(iRow).AllowEditing = True
                End If
            End If
        Next

        ' 其余行不可编辑
        For iRow = iEndRow + 2 To cfgTableData.Rows.Count - 1
            cfgTableData.Rows(iRow).AllowEditing = False
        Next
        ' The row just past the data is marked "*" in column 0 as the place where new rows are
        ' entered.
        cfgTableData(iEndRow + 1, 0) = "*"

    End Sub

    ''
    ' 由于额外增加属性，故改写 CtrGrid 的GetRowCount
    ' @param dtTBl 结构控制的数据
    ' @return i行数
    Private Function GetRowCount(ByVal dtTBl As DataTable) As Integer
        Dim lrs As DataRow
        Dim i As Integer

        ' A table of Nothing counts as 0 rows.
        If dtTBl Is Nothing Then
            Return 0
        Else
            i = 0
            For Each lrs In dtTBl.Rows

                ' 不计已删除的行
                If lrs.RowState <> DataRowState.Deleted Then
                    i = i + 1
                End If
            Next
        End If

        Return i
    End Function
#End Region

End Class
