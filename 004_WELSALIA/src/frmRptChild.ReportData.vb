' Prepares a report's detail table for printing, choosing a path by m_ReportType and m_TBType.
' Some paths pad the table held in m_DataSetUsed with blank rows, and others build a separate
' m_DataSetUsedReplace table holding reduced or text-formatted copies of the rows. When
' m_blnIsPrintEmptyTbl is set it produces an empty form that keeps only row numbers and
' identifying columns. Otherwise it formats the real data, can blank zero values and fills out the
' last page. Each path with work to do ends by setting m_intPageAll from a row count and
' m_DetailRows, so m_TBName, m_DetailRows and the type fields must be set before the call.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Imports System.Math
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing
Imports Microsoft.VisualC

Partial Public Class frmRptChild
    Inherits FrmMdiChild

#Region "窗体级变量定义"

    ''' <summary>
    ''' Row number given to every padding row added below; 32767 is the largest signed 16-bit value.
    ''' </summary>
    Private Const TMP_NEW_ROWNO16 As Integer = &H7FFF    '由于在表格样式下，数据库中的行顺序号需在16位内大于该临时工序号
#End Region

#Region "公共函数"

    Private Sub FormatReportData()
        Dim blnIsExistColNo As Boolean '是否存在名称为“编号”的列，该列是系统的特定列之一
        Dim tmpNewRow As DataRow
        Dim intI As Integer, intCol As Integer, intECol As Integer
        Dim strColID As String   '明细数据列中，作为产品工序数量的标识属性的列名
        Dim tmpRowViewSRC As DataRowView
        Dim tmpDVSRC As DataView
        Dim tmpRowViewDEST As DataRowView
        Dim tmpDVDEST As DataView

        Dim strJFDEName As String   '当前报表对象中，对于的技防明细表格名称（不包含“Jf_”）
        Dim tmpRowView As DataRowView
        Dim tmpDV As DataView
        Dim tmpRow As DataRow, tmpRowOrder As Integer
        Dim intR As Integer

        Dim tmpRows As DataRow, intRowType As Integer, tmpAnalysisUsed As Integer
        Dim intBeginRows As Integer, intBeginCOls As Integer, intPrintRows As Integer
        Dim strPurpose As String, tmpColID As String
        Dim intRow As Integer
        Dim intCol2 As Integer
        ' Stops before any padding or page arithmetic, all of which divides by or takes Mod of
        ' m_DetailRows.
        If m_DetailRows <= 0 Then
            Exit Sub
        End If

        blnIsExistColNo = False
        If Me.m_blnIsPrintEmptyTbl = True Then
            If m_ReportType = 1 Then
                If m_TBType = 0 Or m_TBType = 1 Then
                    '-----------------------判断报表数据集需要替换为“宣传定额”的列及其列序号
                    '-------  1-当前明细表格（及属性行）定义为只有一行属性行，并且该行的属性为“宣传定额需求“时
                    '-------  2-当前明细表格（及属性行）定义为有多行属性，查找其中的“宣传定额需求”的属性所属行，并要判断其每个段位中的属性是否为“宣传定额需求”，如果是，则替换该行该段的属性为“编号”
                    m_DataSetUsedReplace = m_DataSetUsed.Tables(m_TBName).Clone

                    ' Reads this table's field definitions in display order; the field flagged 256
                    ' in FDAnalysisUsed names the one data column kept in the blank form (if
                    ' several match, the last wins), and the loop also records whether the
                    ' numbering column exists.
                    tmpDV = New DataView(G_DataSet.Tables("FieldInf"))
                    tmpDV.RowFilter = "TBUID = '" & m_TBUID.ToString & "'"
                    tmpDV.Sort = "FDDisplayNo"

                    For Each tmpRowView In tmpDV
                        If CInteger(tmpRowView("FDAnalysisUsed"), 0) = 256 Then
                            intECol = tmpRowView("FDDisplayNo")
                            strJFDEName = Trim(tmpRowView("FDName"))
                        End If
                        If Trim(tmpRowView("FDName")) = COSNT_STR_COLNAME Then
                            blnIsExistColNo = True '判断存在“编号”列
                        End If
                    Next

                    tmpDVDEST = New DataView(m_DataSetUsed.Tables(m_TBName))
                    tmpDVDEST.Sort = "COSRowNo"

                    ' Rows are copied in COSRowNo order with a fresh GUID, keeping only the row
                    ' number, the flagged column and the numbering column; every other column
                    ' stays empty, so the printed form shows labels but no figures.
                    For Each tmpRowViewDEST In tmpDVDEST
                        tmpNewRow = m_DataSetUsedReplace.NewRow
                        tmpNewRow("COSRowID") = Guid.NewGuid
                        tmpNewRow("COSRowNo") = tmpRowViewDEST("COSRowNo")
                        tmpNewRow(strJFDEName) = tmpRowViewDEST(strJFDEName)
                        If blnIsExistColNo = True Then
                            '如果宣传定额明细表格原来的定义已存在“编号”列，则补齐“编号”列的值
                            tmpNewRow(COSNT_STR_COLNAME) = tmpRowViewDEST(COSNT_STR_COLNAME)
                        End If
                        m_DataSetUsedReplace.Rows.Add(tmpNewRow)
                    Next
                Else
                    ' For other table types the data is discarded and exactly one page of
                    ' m_DetailRows blank rows is added.
                    m_DataSetUsed.Tables(m_TBName).Clear()
                    For intI = 1 To m_DetailRows '如果明细行数小于最大行，则需要补齐最后一页的行数
                        tmpNewRow = m_DataSetUsed.Tables(m_TBName).NewRow '要求在保存时，需要将每页的最后一行的工序序号设置为最大的工序号（TMP_NEW_ROWNO16）
                        tmpNewRow("COSRowID") = Guid.NewGuid
                        tmpNewRow("COSRowNo") = TMP_NEW_ROWNO16 '这样能保证不被其它的明细行的工序序号覆盖
                        m_DataSetUsed.Tables(m_TBName).Rows.Add(tmpNewRow)
                    Next
                End If
            ElseIf m_ReportType = 2 Then
                '-------------------- 设置为可打印空行
                m_DataSetUsedReplace = m_DataSetUsed.Tables(m_TBName).Clone

                ' The kept column's name is the table name with its first three characters
                ' removed.
                strJFDEName = m_TBName.Remove(0, 3)  '取得“JF_”前缀之后的宣传定额名称
                ' Builds m_DetailRows-2 rows, taking row number and the kept column from source
                ' rows where they exist; e.g. 10 rows per page and 5 source rows give 5 copied
                ' rows plus 3 rows numbered 32767.
                For intI = 1 To m_DetailRows - 2  '倒数第二行为“合计行”，倒数第一行为“说明行”
                    tmpNewRow = m_DataSetUsedReplace.NewRow
                    tmpNewRow("SJCal_RowUID") = Guid.NewGuid
                    If intI <= m_DataSetUsed.Tables(m_TBName).Rows.Count Then
                        tmpNewRow("SJCal_RowNo") = m_DataSetUsed.Tables(m_TBName).Rows(intI - 1)("SJCal_RowNo")
                        tmpNewRow(strJFDEName) = m_DataSetUsed.Tables(m_TBName).Rows(intI - 1)(strJFDEName)
                    Else
                        tmpNewRow("SJCal_RowNo") = TMP_NEW_ROWNO16 '这样能保证不被其它的明细行的工序序号覆盖
                    End If
                    m_DataSetUsedReplace.Rows.Add(tmpNewRow)
                Next
            ElseIf m_ReportType = 3 Then
                If m_TBType = 2 Or m_TBType = 3 Then
                    m_DataSetUsedReplace = m_DataSetUsed.Tables(m_TBName).Clone

                    ' For these table types only RowNo and the 项目 column survive, in RowNo order.
                    tmpDVDEST = New DataView(m_DataSetUsed.Tables(m_TBName))
                    tmpDVDEST.Sort = "RowNo"
                    For Each tmpRowViewDEST In tmpDVDEST
                        tmpNewRow = m_DataSetUsedReplace.NewRow
                        tmpNewRow("RowID") = Guid.NewGuid
                        tmpNewRow("RowNo") = tmpRowViewDEST("RowNo")
                        tmpNewRow("项目") = tmpRowViewDEST("项目")
                        m_DataSetUsedReplace.Rows.Add(tmpNewRow)
                    Next
                ElseIf m_TBType = 1 Then
                    ' Replaces the data with one page of blank rows, as in the report type 1
                    ' branch above.
                    m_DataSetUsed.Tables(m_TBName).Clear()
                    For intI = 1 To m_DetailRows '如果明细行数小于最大行，则需要补齐最后一页的行数
                        tmpNewRow = m_DataSetUsed.Tables(m_TBName).NewRow '要求在保存时，需要将每页的最后一行的工序序号设置为最大的工序号（TMP_NEW_ROWNO16）
                        tmpNewRow("RowID") = Guid.NewGuid
                        tmpNewRow("RowNo") = TMP_NEW_ROWNO16 '这样能保证不被其它的明细行的工序序号覆盖
                        m_DataSetUsed.Tables(m_TBName).Rows.Add(tmpNewRow)
                    Next
                End If
            End If

            '------------- 计算总页码
            If CDbl(m_DataSetUsed.Tables(m_TBName).Rows.Count / m_DetailRows - Fix(m_DataSetUsed.Tables(m_TBName).Rows.Count / m_DetailRows)) > 0 Then
                ' Ceiling division: a non-zero fractional part adds a page, e.g. 25 rows at 10 per
                ' page gives 2.5, so 2+1 = 3 pages. The count comes from the m_DataSetUsed table
                ' even where the rows went into m_DataSetUsedReplace.
                m_intPageAll = Fix(m_DataSetUsed.Tables(m_TBName).Rows.Count / m_DetailRows) + 1 '求总页数
            Else
                ' Exact multiple, e.g. 20 rows at 10 per page gives 2 pages.
                m_intPageAll = m_DataSetUsed.Tables(m_TBName).Rows.Count / m_DetailRows
            End If
        Else
            ' Real data is printed from here on.
            If m_ReportType = 1 Then
                If m_TBType = 2 Then
                    '------- 对于多条记录模式的树型明细表格
                    If m_DataSetUsed.Tables(m_TBName).Rows.Count = 0 Then
                        ' With no rows, one whole page of blank rows is added so the form still
                        ' prints.
                        intBeginRows = Me.m_DetailRows
                    Else
                        If m_DataSetUsed.Tables(m_TBName).Rows.Count Mod m_DetailRows > 0 Then
                            ' Rows missing from the last page, e.g. 23 rows at 10 per page gives
                            ' 10 - 3 = 7.
                            intBeginRows = m_DetailRows - m_DataSetUsed.Tables(m_TBName).Rows.Count Mod m_DetailRows
                        Else
                            intBeginRows = 0
                        End If
                    End If
                    ' When intSysSubtotal is 0, the padding count is passed to PrintSubtotal and
                    ' its return value replaces it.
                    If G_RegInfo.intSysSubtotal = 0 Then intBeginRows = PrintSubtotal(intBeginRows)

                    ' Padding rows carry only a new GUID and the 32767 row number.
                    If intBeginRows > 0 Then
                        For intI = 1 To intBeginRows
                            tmpNewRow = m_DataSetUsed.Tables(m_TBName).NewRow
                            tmpNewRow("COSRowID") = Guid.NewGuid
                            tmpNewRow("COSRowNo") = TMP_NEW_ROWNO16
                            m_DataSetUsed.Tables(m_TBName).Rows.Add(tmpNewRow)
                        Next
                    End If
                End If
            ElseIf m_ReportType = 2 Then
                '--------------------------
                '----- 宣传定额_设置三个属性行的单位值，用 N/100 表示（或者 100/N）
                m_DataSetUsedReplace = m_DataSetUsed.Tables(m_TBName).Clone
                ' The clone is empty, so column types can still be changed; columns from index 5
                ' become strings to hold text such as "12.5/100".
                For intI = 5 To m_DataSetUsed.Tables(m_TBName).Columns.Count - 1
                    m_DataSetUsedReplace.Columns(intI).DataType = GetType(String)
                Next

                ' Columns 0 to 4 are copied unchanged; only the columns from index 5 are
                ' formatted.
                For intR = 0 To m_DataSetUsed.Tables(m_TBName).Rows.Count - 1
                    tmpRow = m_DataSetUsedReplace.NewRow
                    tmpRow("SJCal_RowUID") = m_DataSetUsed.Tables(m_TBName).Rows(intR)("SJCal_RowUID")
                    tmpRow("SJCal_RowType") = m_DataSetUsed.Tables(m_TBName).Rows(intR)("SJCal_RowType")
                    tmpRow("SJCal_MEUID") = m_DataSetUsed.Tables(m_TBName).Rows(intR)("SJCal_MEUID")
                    tmpRow("SJCal_RowNo") = m_DataSetUsed.Tables(m_TBName).Rows(intR)("SJCal_RowNo")
                    tmpRow(4) = m_DataSetUsed.Tables(m_TBName).Rows(intR)(4)
                    ' SJCal_RowType picks the format. Rows with any other type are never added, so
                    ' the replacement can hold fewer rows than the source.
                    strPurpose = Trim(m_DataSetUsed.Tables(m_TBName).Rows(intR)("SJCal_RowType"))

                    If strPurpose = "1" Then  '显示单位数值
                        For intCol = 5 To m_DataSetUsed.Tables(m_TBName).Columns.Count - 1 '显示的单位数值。当该单位值等于0时，不打印
                            ' Values that convert to zero through CDouble are left empty, so a
                            ' zero unit value is not printed.
                            If CDouble(m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol), 0) <> 0 Then
                                If G_RegInfo.intSysDotZero = 0 Then
                                    ' intSysDotZero selects fixed two decimals or trimmed
                                    ' decimals, e.g. 1234.5 prints as "1,234.50" or "1,234.5".
                                    tmpRow(intCol) = (CString(Format(m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol), "##,##0.00"), ""))
                                Else
                                    tmpRow(intCol) = (CString(Format(m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol), "##,##0.##"), ""))
                                End If
                            End If
                        Next
                        m_DataSetUsedReplace.Rows.Add(tmpRow)
                    ElseIf strPurpose = "2" Then  '分子表，N/100
                        For intCol = 5 To m_DataSetUsed.Tables(m_TBName).Columns.Count - 1
                            If m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol) IsNot DBNull.Value Then
                                ' e.g. 12.5 becomes "12.5/100"; null cells stay empty.
                                tmpRow(intCol) = (CString(Trim(m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol)) & "/100", ""))
                            End If
                        Next
                        m_DataSetUsedReplace.Rows.Add(tmpRow)
                    ElseIf strPurpose = "3" Then  '分母表 100/N
                        For intCol = 5 To m_DataSetUsed.Tables(m_TBName).Columns.Count - 1
                            If m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol) IsNot DBNull.Value Then
                                ' e.g. 8 becomes "100/8".
                                tmpRow(intCol) = (CString("100/" & Trim(m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol)), ""))
                            End If
                        Next
                        m_DataSetUsedReplace.Rows.Add(tmpRow)
                    ElseIf strPurpose = "4" Then
                        For intCol = 5 To m_DataSetUsed.Tables(m_TBName).Columns.Count - 1
                            If m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol) IsNot DBNull.Value Then
                                ' CInt rounds before the sign is appended, e.g. 12.6 becomes
                                ' "13%".
                                tmpRow(intCol) = (CString(CInt(m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol)) & "%", ""))
                            End If
                        Next
                        m_DataSetUsedReplace.Rows.Add(tmpRow)
                    ElseIf strPurpose = "5" Then
                        For intCol = 5 To m_DataSetUsed.Tables(m_TBName).Columns.Count - 1
                            If m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol) IsNot DBNull.Value Then
                                If G_RegInfo.intSysDotZero = 0 Then
                                    tmpRow(intCol) = (CString(Format(m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol), "0.00"), ""))
                                Else
                                    tmpRow(intCol) = (CString(Format(m_DataSetUsed.Tables(m_TBName).Rows(intR)(intCol), "0.##"), ""))
                                End If
                                If G_RegInfo.intSysZero = 0 Then
                                    ' With Option Strict Off, the formatted string is converted
                                    ' for the comparison, so "0.00" equals 0 and is blanked when
                                    ' intSysZero is 0.
                                    If tmpRow(intCol) = 0 Then
                                        tmpRow(intCol) = DBNull.Value
                                    End If
                                End If
                            End If
                        Next
                        m_DataSetUsedReplace.Rows.Add(tmpRow)
                    End If
                Next
            ElseIf m_ReportType = 3 Then
                If m_TBType = 1 Then
                    If m_DataSetUsed.Tables(m_TBName).Rows.Count = 0 Then
                        intBeginRows = Me.m_DetailRows
                    Else
                        If m_DataSetUsed.Tables(m_TBName).Rows.Count Mod m_DetailRows > 0 Then
                            intBeginRows = m_DetailRows - m_DataSetUsed.Tables(m_TBName).Rows.Count Mod m_DetailRows
                        Else
                            intBeginRows = 0
                        End If
                    End If
                    ' Same padding as report type 1, but the subtotal step is PrintReceiptSubtotal
                    ' and the keys are RowID and RowNo.
                    If G_RegInfo.intSysSubtotal = 0 Then intBeginRows = PrintReceiptSubtotal(intBeginRows)

                    If intBeginRows > 0 Then
                        For intI = 1 To intBeginRows
                            tmpNewRow = m_DataSetUsed.Tables(m_TBName).NewRow
                            tmpNewRow("RowID") = Guid.NewGuid
                            tmpNewRow("RowNo") = TMP_NEW_ROWNO16
                            m_DataSetUsed.Tables(m_TBName).Rows.Add(tmpNewRow)
                        Next
                    End If
                End If
            ElseIf m_ReportType = 4 Then
                ' Copy keeps the rows, unlike Clone, so the padding below is added to the
                ' replacement and the source table is left untouched.
                m_DataSetUsedReplace = m_DataSetUsed.Tables(m_TBName).Copy
                If m_DataSetUsedReplace.Rows.Count = 0 Then
                    intBeginRows = Me.m_DetailRows
                Else
                    If m_DataSetUsedReplace.Rows.Count Mod m_DetailRows > 0 Then
                        intBeginRows = m_DetailRows - m_DataSetUsedReplace.Rows.Count Mod m_DetailRows
                    Else
                        intBeginRows = 0
                    End If
                End If


                If intBeginRows > 0 Then
                    ' New blank rows are numbered in column 0 after the existing rows, e.g. 13
                    ' rows at 10 per page gets 7 rows numbered 14 to 20.
                    intPrintRows = m_DataSetUsedReplace.Rows.Count '当存在缓存数据时，出口的空行的NO从该变量开始
                    For intI = 1 To intBeginRows
                        tmpNewRow = m_DataSetUsedReplace.NewRow
                        tmpNewRow(0) = intPrintRows + intI
                        m_DataSetUsedReplace.Rows.Add(tmpNewRow)
                    Next
                End If

            ElseIf m_ReportType = 5 Then

            End If

            ' Applies to report types below 4 and works on the m_DataSetUsed table. For type 2 the
            ' replacement was already built above, so only the source is changed. DBNull cells
            ' fail IsNumeric and are skipped.
            If m_ReportType < 4 Then '-------- 将集合为0的数值改为空，仅限于【文档表格】
                If G_RegInfo.intSysZero = 0 Then
                    For intRow = 0 To m_DataSetUsed.Tables(m_TBName).Rows.Count - 1
                        For intCol2 = 0 To m_DataSetUsed.Tables(m_TBName).Columns.Count - 1
                            If IsNumeric(m_DataSetUsed.Tables(m_TBName).Rows(intRow)(intCol2)) Then
                                If m_DataSetUsed.Tables(m_TBName).Rows(intRow)(intCol2) = 0 Then
                                    m_DataSetUsed.Tables(m_TBName).Rows(intRow)(intCol2) = DBNull.Value
                                End If
                            End If
                        Next
                    Next
                End If
            ElseIf m_ReportType = 4 OrElse m_ReportType = 5 Then '将集合为0的数值改为空，仅限于【汇总文档】
                ' Works on m_DataSetUsedReplace. Type 5 does not rebuild that table here, so it
                ' acts on whatever the table holds on entry.
                If G_RegInfo.intSysZero = 0 Then
                    For intRow = 0 To m_DataSetUsedReplace.Rows.Count - 1
                        For intCol2 = 0 To m_DataSetUsedReplace.Columns.Count - 1
                            If IsNumeric(m_DataSetUsedReplace.Rows(intRow)(intCol2)) Then
                                If m_DataSetUsedReplace.Rows(intRow)(intCol2) = 0 Then
                                    m_DataSetUsedReplace.Rows(intRow)(intCol2) = DBNull.Value
                                End If
                            End If
                        Next
                    Next
                End If
            End If

            '------------- 计算总页码
            If m_ReportType < 4 Then
                ' Same ceiling division as in the empty-table branch, on the m_DataSetUsed row
                ' count. For type 2 that count includes source rows whose type was skipped.
                If CDbl(m_DataSetUsed.Tables(m_TBName).Rows.Count / m_DetailRows - Fix(m_DataSetUsed.Tables(m_TBName).Rows.Count / m_DetailRows)) > 0 Then
                    m_intPageAll = Fix(m_DataSetUsed.Tables(m_TBName).Rows.Count / m_DetailRows) + 1 '求总页数
                Else
                    m_intPageAll = m_DataSetUsed.Tables(m_TBName).Rows.Count / m_DetailRows
                End If
            ElseIf m_ReportType = 4 Then
                ' Type 4 counts the padded replacement, which is always a whole multiple of
                ' m_DetailRows here.
                If CDbl(m_DataSetUsedReplace.Rows.Count / m_DetailRows - Fix(m_DataSetUsedReplace.Rows.Count / m_DetailRows)) > 0 Then
                    m_intPageAll = Fix(m_DataSetUsedReplace.Rows.Count / m_DetailRows) + 1 '求总页数
                Else
                    m_intPageAll = m_DataSetUsedReplace.Rows.Count / m_DetailRows
                End If
            ElseIf m_ReportType = 5 Then
                ' Type 5 gets a fixed page count with no row arithmetic.
                m_intPageAll = 100
            End If
        End If
    End Sub

#End Region

End Class
