' Builds a hidden Excel workbook from the form's report grid and saves it under the given file
' name, returning 0 on success and -1 after showing an error message. The grid is written onto a
' fixed sheet layout: two hidden key rows, a title row, page and money-unit captions, a header at
' row 7 and data from row 8, so grid row r lands on sheet row r + 7. The table type m_intTblType
' decides how many grid columns are copied, whether number formats go by row or by column, which
' title rows are merged, and whether the cfgDataTotal rows are appended. Excel is started
' late-bound, and a process list captured before it starts lets cleanup end the exact instance
' this export created.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report
Imports AxSHDocVw

Imports ADODB

Partial Public Class frmReceiptWidth
    Inherits WELSALIA.FrmMdiChild

    ''' <summary>
    ''' Sheet column 1 gets a sequence number in place of grid column 1, which holds the row key;
    ''' for c of 2 and up, sheet column c takes grid column c.
    ''' </summary>
    Private Function ExportDataToXls(ByVal ExportXLSFileName As String) As Integer
        Dim aryXLSProc As ArrayList
        Dim iXLSProcID As Integer
        ' These are declared As Object, so every Excel call is late-bound through COM and the
        ' Excel enum values reach it as plain integers.
        Dim XLSApll, XLSBook, XLSSheet As Object
        Dim RowRec, RowData As DataRow
        Dim RowCount As Integer
        Dim ColRange As Integer
        Dim ColulmnCount As Integer
        Dim RelateRow As Integer
        Dim lTemp As Long
        Dim tempRows As Integer
        Dim strDotFormat As String

        Try
            Me.Cursor = Cursors.WaitCursor

            RowRec = G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID)

            ' Type 2 leaves out the grid's last column. For example, with 6 grid columns type 2
            ' exports sheet columns 1 to 4, and any other type exports columns 1 to 5.
            If m_intTblType = 2 Then
                ColulmnCount = cfgTableData.Cols.Count - 2
            Else
                ColulmnCount = cfgTableData.Cols.Count - 1
            End If

            aryXLSProc = New ArrayList
            ' This snapshot of the Excel processes is taken before CreateObject, so the comparison
            ' after it can find the one process just started.
            GetXLSProcInSystem(aryXLSProc)

            XLSApll = CreateObject("Excel.Application")
            ' With alerts off, SaveAs overwrites an existing file without a prompt.
            ' SheetsInNewWorkbook = 1 makes Workbooks.Add create only the single sheet used below.
            XLSApll.DisplayAlerts = False
            XLSApll.UserControl = False
            XLSApll.Visible = False
            XLSApll.ScreenUpdating = False
            XLSApll.SheetsInNewWorkbook = 1
            iXLSProcID = GetNewXLSProcessID(aryXLSProc)
            XLSBook = XLSApll.Workbooks.Add()
            ' The default font is set on the workbook's base style, looked up under its localized
            ' name first and then under "Normal".
            If XLSBook.Styles("常规") IsNot Nothing Then
                XLSBook.Styles("常规").Font.Name = "宋体"
                XLSBook.Styles("常规").Font.Size = 10
            ElseIf XLSBook.Styles("Normal") IsNot Nothing Then
                XLSBook.Styles("Normal").Font.Name = "宋体"
                XLSBook.Styles("Normal").Font.Size = 10

            End If


            lTemp = Now.TimeOfDay.Ticks
            XLSSheet = XLSBook.Worksheets.Item(1)
            XLSSheet.Name = m_RecTBName

            XLSSheet.Columns(1).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            ' Rows 1 and 2 carry the table UID and a marker value. They are hidden, shrunk and
            ' locked so they stay out of the visible report.
            XLSSheet.Range(ChangCell(1, 1)).Value = m_TBUID.ToString
            XLSSheet.Range(ChangCell(2, 2)).Value = 1023
            XLSSheet.Rows(1).Hidden = True
            XLSSheet.Rows(2).Hidden = True

            XLSSheet.Range(ChangCell(1, 1), ChangCell(2, ColulmnCount)).Font.Size = 3
            XLSSheet.Range(ChangCell(1, 1), ChangCell(2, ColulmnCount)).Locked = True

            RowCount = 3 '-- 行计数 2009-6-19 --'
            ColRange = 1 '-- 行范围 2009-6-19 --'


            With XLSSheet.Range(ChangCell(RowCount, ColRange))
                .Value = m_RecTBName
                .Font.Size = 18
                .Font.Bold = True
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            End With
            ' The title cell is merged across the full export width, so it centres over all
            ' columns.
            XLSSheet.Range(ChangCell(RowCount, ColRange), ChangCell(RowCount, ColulmnCount)).Merge() '-- 每行合并单元格--'
            XLSSheet.Rows(RowCount).RowHeight = 30

            RowCount = 5 '-- 行计数 2009-6-19 --'
            ColRange = ColulmnCount '-- 行范围 2009-6-21 --'

            With XLSSheet.Range(ChangCell(RowCount, ColRange))
                .Value = "第 页"
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            End With

            RowCount = 6 '-- 行计数 2009-6-19 --'
            ColRange = ColulmnCount '-- 行范围 2009-6-21 --'

            With XLSSheet.Range(ChangCell(RowCount, ColRange))
                ' Only unit codes 0 and 1 produce a caption; any other value leaves the cell
                ' empty. The code reads the first row of Receipts_CS, so that table must hold at
                ' least one row.
                If CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSCashUnit"), 0) = 0 Then
                    .Value = "金额单位:" + G_RegInfo.strMoneyType
                ElseIf CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSCashUnit"), 0) = 1 Then
                    .Value = "金额单位:" + G_RegInfo.strMoneyTypeW
                End If

                .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            End With

            RowCount = 6 '-- 行计数 2009-6-19 --'
            ColRange = 1 '-- 行范围 2009-6-21 --'

            With XLSSheet.Range(ChangCell(RowCount, ColRange))
                .Value = "资产占有单位（公章）"
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With

            RowCount = 7 '-- 行计数 2009-6-19 --'
            ColRange = 1 '-- 行范围 2009-6-21 --'

            XLSSheet.Range(ChangCell(RowCount, ColRange)).Value = FLEX_HEAD_NO
            ColRange = 2
            RelateRow = 0
            ' For types 2 and 3, numeric formats are set on whole sheet rows from each grid row's
            ' UserData, not on columns.
            If m_intTblType = 2 Or m_intTblType = 3 Then

                ' The range 8 to Rows.Count + 6 covers grid rows 1 to Rows.Count - 1. With 11 grid
                ' rows, sheet rows 8 to 17 are formatted.
                For RowCount = 8 To cfgTableData.Rows.Count - 1 + 7
                    If G_RegInfo.intSysDataGroup = 0 Then
                        strDotFormat = GetDoubleFormatStr(CInteger(cfgTableData.Rows(RowCount - 7).UserData, 0), 1)
                    Else
                        strDotFormat = GetDoubleFormatStr(CInteger(cfgTableData.Rows(RowCount - 7).UserData, 0), 0)
                    End If

                    ' A UserData of -1 suppresses the row format. The test reads column 2, because
                    ' ColRange is set to 2 just before this loop.
                    If CInteger(cfgTableData.Cols(ColRange).UserData, 0) <> -1 Then
                        XLSSheet.rows(RowCount).NumberFormat = strDotFormat
                    End If

                    '-- 导出时对标题行的处理 2009-9-4 --'
                    If cfgTableData.GetData(RowCount - 7, 1) IsNot Nothing Then
                        ' Grid column 1 is used as the key into Receipts_RowInf. Special-row code
                        ' 7 merges sheet columns 3 to the last column, and codes 4 to 6 stop one
                        ' column short, which leaves the last column on its own.
                        RowData = G_DataSet.Tables("Receipts_RowInf").Rows.Find(cfgTableData.GetData(RowCount - 7, 1))
                        If RowData IsNot Nothing Then
                            Select Case CInteger(RowData.Item("RWSpecialRow"), 0)
                                Case 7
                                    XLSSheet.range(ChangCell(RowCount, 3), ChangCell(RowCount, ColulmnCount)).merge()
                                Case 4, 5, 6
                                    XLSSheet.RANGE(ChangCell(RowCount, 3), ChangCell(RowCount, ColulmnCount - 1)).MERGE()
                            End Select
                        End If
                    End If

                Next
                ' The loop above used RowCount as its counter, so it is set back to the header
                ' row.
                RowCount = 7

                If m_intTblType = 2 Then
                    For ColRange = 2 To cfgTableData.Cols.Count - 2
                        XLSSheet.Range(ChangCell(RowCount, ColRange)).Value = cfgTableData(0, ColRange)
                        If cfgTableData.Cols(ColRange).DataType Is GetType(String) Then
                            ' The "@" text format keeps string cells as text, so Excel does not
                            ' turn them into numbers or dates.
                            XLSSheet.Columns(ColRange).NumberFormatLocal = "@"
                        End If
                    Next
                ElseIf m_intTblType = 3 Then
                    For ColRange = 2 To cfgTableData.Cols.Count - 1
                        XLSSheet.Range(ChangCell(RowCount, ColRange)).Value = cfgTableData(0, ColRange)
                        If cfgTableData.Cols(ColRange).DataType Is GetType(String) Then
                            XLSSheet.Columns(ColRange).NumberFormatLocal = "@"
                        End If
                    Next

                End If
                ' Column 1 holds the sequence numbers and shows them as plain integers.
                XLSSheet.Columns(1).NumberFormatLocal = "0"
            Else
                ' Other table types, type 1 among them, format whole columns instead. Double
                ' columns get the format from GetDoubleFormatStr(2, …) unless their UserData is
                ' -1, and every non-Double column becomes text.
                For ColRange = 2 To cfgTableData.Cols.Count - 1
                    XLSSheet.Range(ChangCell(RowCount, ColRange)).Value = cfgTableData(0, ColRange)
                    If G_RegInfo.intSysDataGroup = 0 Then
                        strDotFormat = GetDoubleFormatStr(2, 1)
                    Else
                        strDotFormat = GetDoubleFormatStr(2, 0)
                    End If

                    '-1.5.0 金额分组处理

                    If cfgTableData.Cols(ColRange).DataType Is GetType(Double) Then
                        If CInteger(cfgTableData.Cols(ColRange).UserData, 0) <> -1 Then
                            XLSSheet.Columns(ColRange).NumberFormat = strDotFormat
                        End If
                    Else
                        XLSSheet.Columns(ColRange).NumberFormatLocal = "@"
                    End If
                Next
            End If

            ' RowCount is 7 here on every path, so this styles the header row.
            With XLSSheet.Range(ChangCell(RowCount, 1), ChangCell(RowCount, ColulmnCount))
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .WrapText = True
            End With

            XLSSheet.Rows(RowCount).RowHeight = 25
            XLSSheet.Columns(1).ColumnWidth = 5

            '-- 增加偏移量来确定单元格位置 2009-6-19 --'
            If m_intTblType = 1 Then
                RowCount = 3
                ColRange = 1
                '-- 如果是利润表设定 2009-6-21 --'
                XLSSheet.Range(ChangCell(RowCount, ColRange), ChangCell(RowCount + 4, ColulmnCount)).Locked = True
            End If

            RowCount = 8
            ColRange = 1

            ' tempRows is the number of grid data rows, which excludes header row 0.
            If m_intTblType = 1 Then
                If m_intDataViewMode = 1 Then
                    tempRows = cfgTableData.Rows.Count - 1
                Else
                    tempRows = cfgTableData.Rows.Count - 1
                End If
            Else
                tempRows = cfgTableData.Rows.Count - 1
            End If

            ' With no data rows or no columns, nothing below the header is written.
            If tempRows > 0 AndAlso ColulmnCount > 0 Then
                Dim aryDim(1) As Integer

                aryDim(0) = tempRows
                aryDim(1) = ColulmnCount

                Dim aryDimValue(1) As Integer

                aryDimValue(0) = 1
                aryDimValue(1) = 1

                Dim aryExportData As Array
                aryExportData = Nothing
                ' Both lower bounds are 1, so the indices match the 1-based rows and columns of
                ' the target range. Assigning a 2-D array to a Range writes the whole block in one
                ' COM call instead of one call per cell.
                aryExportData = Array.CreateInstance(GetType(Object), aryDim, aryDimValue)

                For RowCount = 1 To tempRows
                    ' Column 1 receives the sequence numbers 1 to tempRows.
                    aryExportData.SetValue(RowCount, RowCount, 1)
                    If m_intTblType = 2 Then
                        For ColRange = 2 To cfgTableData.Cols.Count - 2

                            ' Empty grid cells are left as Nothing, which gives blank Excel cells.
                            If Not cfgTableData.Item(RowCount, ColRange) Is Nothing Then

                                '2009-6-21 修改导出为文本的问题'
                                aryExportData.SetValue(cfgTableData.Item(RowCount, ColRange), RowCount, ColRange)
                            End If
                        Next
                    Else
                        For ColRange = 2 To cfgTableData.Cols.Count - 1
                            If Not cfgTableData.Item(RowCount, ColRange) Is Nothing Then
                                aryExportData.SetValue(cfgTableData.Item(RowCount, ColRange), RowCount, ColRange)
                            End If
                        Next
                    End If
                Next

                '-- 如果采用导出为文本类型的话引起整天的崩溃 2009-6-21 --'
                XLSSheet.Range(ChangCell(8, 1) + ":" + ChangCell(tempRows + 7, ColulmnCount)).Value = aryExportData
                aryExportData = Nothing

                '-- 汇总行导出 2009-9-3 --'
                If m_intTblType = 1 Then
                    ReDim aryDim(1)
                    ' The totals grid has no header row, so every one of its rows is exported;
                    ' array row i takes totals row i - 1.
                    aryDim(0) = cfgDataTotal.Rows.Count
                    aryDim(1) = ColulmnCount

                    ReDim aryDimValue(1)

                    aryDimValue(0) = 1
                    aryDimValue(1) = 1

                    '-- 申明导出数据 2009-9-1 --'
                    aryExportData = Array.CreateInstance(GetType(Object), aryDim, aryDimValue)

                    '-- 处理汇总数据 2009-9-1 --'
                    For RowCount = 1 To cfgDataTotal.Rows.Count
                        ' Numbering continues after the data rows. For example, with 12 data rows
                        ' the two totals rows are numbered 13 and 14.
                        aryExportData.SetValue(tempRows + RowCount, RowCount, 1)
                        For ColRange = 2 To cfgDataTotal.Cols.Count - 1
                            If Not cfgDataTotal(RowCount - 1, ColRange) Is Nothing Then
                                aryExportData.SetValue(cfgDataTotal(RowCount - 1, ColRange), RowCount, ColRange)
                            End If
                        Next
                    Next

                    '-- 汇总行目前是当作数据进行导出 2009-9-18 --'
                    '-- 汇总行放在末尾 2009-9-18 --'
                    XLSSheet.range(ChangCell(tempRows + 7 + 1, 1) + ":" + ChangCell(tempRows + 7 + cfgDataTotal.Rows.Count, ColulmnCount)).value = aryExportData
                    aryExportData = Nothing

                    ' tempRows now counts the totals rows as well, so the borders and row heights
                    ' below cover them.
                    tempRows += cfgDataTotal.Rows.Count
                End If
            End If

            '-- 设置列宽 2009-6-19 --'
            For ColRange = 2 To ColulmnCount
                ' Every exported column except column 1, which was set to width 5 earlier, gets
                ' width 20.
                XLSSheet.Columns(ColRange).ColumnWidth = 20
            Next


            If m_intTblType = 1 Then
                ' For type 1 the bordered area spans at least intSysPageRange rows. For example,
                ' 12 data rows plus 2 totals with a page range of 30 gives a border over rows 7 to
                ' 37.
                tempRows = IIf(tempRows > G_RegInfo.intSysPageRange, tempRows, G_RegInfo.intSysPageRange)

            Else
            End If

            RowCount = 7
            ColRange = 1

            With XLSSheet.Range(ChangCell(RowCount, ColRange), ChangCell(RowCount + tempRows, ColulmnCount)) '这里是要导出的行

                .Borders.Weight = Excel.XlBorderWeight.xlHairline
                .Borders.LineStyle = Excel.XlLineStyle.xlContinuous

                ' RowCount is 7 here, so inner horizontal lines are set only when tempRows exceeds
                ' 7, and inner vertical lines only when more than one column is exported.
                If tempRows > RowCount Then
                    .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                End If
                If ColulmnCount > ColRange Then
                    .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                End If
            End With

            ' Data rows from 8 to the end of the bordered area get a height of 14.25.
            XLSSheet.Rows("8:" + CStr(RowCount + tempRows)).RowHeight = 14.25

            ' Saving is the last step, so a failure at any earlier step ends the method before
            ' this call writes a file.
            XLSBook.SaveAs(Filename:=ExportXLSFileName)

            ExportDataToXls = 0

        Catch ex As System.Runtime.InteropServices.COMException
            ' Any COM failure from Excel is reported with this one fixed message, and the method
            ' returns -1.
            MsgBox("在导出数据文件时请不要试图打开任何Excel文件！", MsgBoxStyle.Critical, "错误：")
            ExportDataToXls = -1
        Catch ex As Exception
            MsgBox("导出数据发生错误！--" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            ExportDataToXls = -1
        Finally
            ' Cleanup runs after both success and failure. The sheet, book and application are
            ' released in that order, and the book is closed with its changes discarded. Close and
            ' Quit each sit in their own Try, so a failure there does not stop the later steps.
            If XLSSheet IsNot Nothing Then NAR(XLSSheet)
            If XLSBook IsNot Nothing Then
                Try
                    XLSBook.Close(False)
                Catch ex As Exception
                End Try
                NAR(XLSBook)
            End If

            If XLSApll IsNot Nothing Then
                Try
                    XLSApll.Quit()
                Catch ex As Exception
                End Try
                NAR(XLSApll)
            End If
            ' A process ID of 0 means no new Excel process was found, so nothing is killed.
            ' Otherwise the process this export started is ended, even if Quit failed.
            If iXLSProcID <> 0 Then KillNewXLSProcById(iXLSProcID)
            If aryXLSProc IsNot Nothing Then aryXLSProc = Nothing

            ' A forced collection lets any leftover COM wrappers be finalized before the cursor is
            ' restored.
            System.GC.Collect()
            Me.Cursor = Cursors.Default
        End Try
    End Function

End Class
