' Writes the receipt table in the cfgTableData grid to a new Excel workbook through late-bound COM
' automation and saves it under the given name. For table type 1 it also writes the cfgDataTotal
' totals grid. The sheet layout is fixed: hidden rows 1–2 hold the table UID and a marker value,
' row 3 a merged title, rows 5–6 page and unit labels, row 7 the column headings, and data from
' row 8 down. Sheet column J matches grid column J, and column A holds a serial number.
' m_intTblType decides how many grid columns go out, how number formats are applied, and whether
' totals and page padding are added.
Option Strict Off
Option Explicit On

Imports stdole
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Imports C1.Win.C1Chart
Imports Excel

Partial Public Class FrmReceiptData
	Inherits WELSALIA.FrmMdiChild



    ''' <summary>
    ''' Every failure is shown to the user in a message box before -1 is returned, so callers only
    ''' need to test the return code.
    ''' </summary>
    Private Function ExportDataToXls(ByVal ExportXLSFileName As String) As Integer
        '=========================================================================
        ' 描  述:  把 cfgTableData 中输入的内容导入到Excel
        ' 参  数:  ExportXLSFileName 导出的文件名
        ' 返回值:  0 成功
        '         -1 失败
        '-------------------------------------------------------------------------
        Dim arr_ps As System.Collections.ArrayList
        Dim intXLSProcID As Integer
        Dim XLSApp As Object
        Dim XLSBook As Object
        Dim XLSSheet As Object
        Dim rowTest As DataRow
        Dim I, J, K, nCols As Integer
        Dim lTcik As Long
        Dim strFormat As String
        Dim arrCellValues As System.Array
        Dim arrLengths() As Integer
        Dim arrLowerBounds() As Integer
        Dim arrTotalLengths() As Integer
        Dim arrTotalLowerBounds() As Integer
        Dim nDataRow As Integer

        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            rowTest = G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID)
            ' Type 2 leaves out the grid's last column; other types export every column after
            ' column 0. For example, a 6-column grid gives nCols 4 for type 2 (sheet A–D) and 5
            ' otherwise (A–E).
            If m_intTblType = 2 Then
                nCols = cfgTableData.Cols.Count - 2
            Else
                nCols = cfgTableData.Cols.Count - 1
            End If

        '起动Excel
            arr_ps = New System.Collections.ArrayList
            '检查当前开启的Excel
            Call GetXLSProcInSystem(arr_ps)
            ' arr_ps is filled before this instance starts and is handed to GetNewXLSProcessID
            ' afterwards; the ID that call returns is what Finally passes to KillNewXLSProcById.
            XLSApp = CType(CreateObject("Excel.Application"), Excel.Application)
            With XLSApp
                ' With alerts off, SaveAs at the end replaces an existing file without asking.
                .DisplayAlerts = False
                .UserControl = False
                .Visible = False
                '----用于调试，打开Excel,发布时应设为False-------
                .ScreenUpdating = False
                ' With one sheet per new workbook, Worksheets.Item(1) below is the only sheet, and
                ' it is renamed after the table.
                .SheetsInNewWorkbook = 1
            End With
            '----------------------------------------------------------------------------------------
            intXLSProcID = GetNewXLSProcessID(arr_ps)
            XLSBook = CType(XLSApp.Workbooks.Add, Excel.Workbook)
            '根据字体名称更改字体大小------------20041117-----------------
            If Not (XLSBook.Styles("常规") Is Nothing) Then
                XLSBook.Styles("常规").Font.Name = "宋体"
                XLSBook.Styles("常规").Font.Size = 10
            ElseIf Not (XLSBook.Styles("Normal") Is Nothing) Then
                XLSBook.Styles("Normal").Font.Name = "宋体"
                XLSBook.Styles("Normal").Font.Size = 10
            End If

            lTcik = Now.TimeOfDay.Ticks


            XLSSheet = CType(XLSBook.Worksheets.Item(1), Excel.Worksheet)
            XLSSheet.Name = m_RecTBName
            XLSSheet.Columns(1).HorizontalAlignment = XlHAlign.xlHAlignCenter
            ' A1 gets the table UID and B2 the value 1023; both rows are then hidden, shrunk to
            ' font size 3 and locked.
            XLSSheet.Range(ChangCell(1, 1)).Value = m_TBUID.ToString()
            XLSSheet.Range(ChangCell(2, 2)).Value = 1023

            '隐藏工作表的前两行，用于标识表的类型和表号
            XLSSheet.Rows(1).Hidden = True
            XLSSheet.Rows(2).Hidden = True
            ' ========================= 设置表头 ==================
            XLSSheet.Range(ChangCell(1, 1), ChangCell(2, nCols)).Font.Size = 3

            XLSSheet.Range(ChangCell(1, 1), ChangCell(2, nCols)).Locked = True

            K = 3
            J = 1

            ' The title in row 3 is merged across all nCols columns and given a 30-point row
            ' height.
            With XLSSheet.Range(ChangCell(K, J))
                .Value = m_RecTBName
                .Font.Size = 18
                .Font.Bold = True
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .VerticalAlignment = XlVAlign.xlVAlignCenter
            End With

            XLSSheet.Range(ChangCell(K, J), ChangCell(K, nCols)).Merge()
            XLSSheet.Rows(K).RowHeight = 30


            '页码
            K = 5
            J = nCols
            With XLSSheet.Range(ChangCell(K, J))
                .Value = "第 页"
                .HorizontalAlignment = XlHAlign.xlHAlignRight
            End With

            '单位名称
            K = 6
            J = nCols
            With XLSSheet.Range(ChangCell(K, J))
                ' CSCashUnit in the first Receipts_CS row picks the unit label: 0 uses
                ' strMoneyType and 1 uses strMoneyTypeW. Any other value leaves the cell empty.
                If CInteger(G_DataSet.Tables("Receipts_CS").Rows(0)("CSCashUnit"), 0) = 0 Then
                    .Value = "金额单位:" & G_RegInfo.strMoneyType
                ElseIf CInteger(G_DataSet.Tables("Receipts_CS").Rows(0)("CSCashUnit"), 0) = 1 Then
                    .Value = "金额单位:" & G_RegInfo.strMoneyTypeW
                End If
                .HorizontalAlignment = XlHAlign.xlHAlignRight
            End With


            '资产单位（公章）
            K = 6
            J = 1
            With XLSSheet.Range(ChangCell(K, J))
                .Value = "资产占有单位（公章）"
                .HorizontalAlignment = XlHAlign.xlHAlignLeft
            End With

            '编号
            K = 7
            J = 1
            XLSSheet.Range(ChangCell(K, J)).Value = FLEX_HEAD_NO

            J = 2

            '*****************************数据********************************
            '===================================================================
            I = 0
            ' Grid row R maps to sheet row R+7, so grid rows 1..Rows.Count-1 fill sheet rows 8
            ' onward. Each row's number format comes from GetDoubleFormatStr with that row's
            ' UserData.
            If m_intTblType = 2 Or m_intTblType = 3 Then
                For K = 8 To cfgTableData.Rows.Count - 1 + 7
                    If G_RegInfo.intSysDataGroup = 0 Then
                        strFormat = GetDoubleFormatStr(CInteger(cfgTableData.Rows(K - 7).UserData, 0), 1)
                    Else
                        strFormat = GetDoubleFormatStr(CInteger(cfgTableData.Rows(K - 7).UserData, 0), 0)
                    End If

                    ' J is still 2 here, so column 2's UserData decides whether each row's format
                    ' is applied.
                    If CInteger(cfgTableData.Cols(J).UserData, 0) <> -1 Then
                        XLSSheet.rows(K).NumberFormat = strFormat
                    End If


                    ' Rows whose column-1 key is found in Receipts_RowInf are merged by their
                    ' RWSpecialRow value. A value of 7 merges columns 3 to nCols, and 4–6 merge
                    ' columns 3 to nCols-1.
                    If Not cfgTableData.GetData(K - 7, 1) Is Nothing Then
                        rowTest = G_DataSet.Tables("Receipts_RowInf").Rows.Find(cfgTableData.GetData(K - 7, 1))
                        If Not rowTest Is Nothing Then
                            Select Case CInteger(rowTest("RWSpecialRow"), 0)
                                Case 7
                                    XLSSheet.range(ChangCell(K, 3), ChangCell(K, nCols)).merge()
                                Case 4, 5, 6
                                    XLSSheet.RANGE(ChangCell(K, 3), ChangCell(K, nCols - 1)).MERGE()
                            End Select
                        End If
                    End If
                Next
                ' Row 7 takes the headings from grid row 0. String-typed columns are set to text
                ' format ("@") so their values are not reinterpreted as numbers.
                K = 7
                If m_intTblType = 2 Then
                    For J = 2 To cfgTableData.Cols.Count - 2
                        XLSSheet.Range(ChangCell(K, J)).Value = cfgTableData(0, J)
                        If cfgTableData.Cols(J).DataType Is GetType(String) Then
                            XLSSheet.Columns(J).NumberFormatLocal = "@"
                        End If
                    Next
                ElseIf m_intTblType = 3 Then
                    For J = 2 To cfgTableData.Cols.Count - 1
                        XLSSheet.Range(ChangCell(K, J)).Value = cfgTableData(0, J)
                        If cfgTableData.Cols(J).DataType Is GetType(String) Then
                            XLSSheet.Columns(J).NumberFormatLocal = "@"
                        End If
                    Next
                End If
                ' Column A holds the serial numbers, so it gets an integer format.
                XLSSheet.Columns(1).NumberFormatLocal = "0"
            Else

                ' For other table types, formats are applied per column: Double columns with
                ' UserData other than -1 get a two-argument format from GetDoubleFormatStr, and
                ' all other columns become text.
                For J = 2 To cfgTableData.Cols.Count - 1
                    XLSSheet.Range(ChangCell(K, J)).Value = cfgTableData(0, J)
                    If G_RegInfo.intSysDataGroup = 0 Then
                        strFormat = GetDoubleFormatStr(2, 1)
                    Else
                        strFormat = GetDoubleFormatStr(2, 0)
                    End If
                    If cfgTableData.Cols(J).DataType Is GetType(Double) Then '数值
                        If CInteger(cfgTableData.Cols(J).UserData, 0) <> -1 Then
                            XLSSheet.Columns(J).NumberFormat = strFormat
                        End If
                    Else
                        XLSSheet.Columns(J).NumberFormatLocal = "@"
                    End If
                Next
            End If

            '设置行的属性
            With XLSSheet.Range(ChangCell(K, 1), ChangCell(K, nCols))
                .VerticalAlignment = XlVAlign.xlVAlignCenter
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .WrapText = True
            End With
            XLSSheet.Rows(K).RowHeight = 25
            XLSSheet.Columns(1).ColumnWidth = 5

            ' For type 1, the whole header block, rows 3–7 across all columns, is marked locked.
            If m_intTblType = 1 Then
                K = 3
                J = 1
            XLSSheet.Range(ChangCell(K, J), ChangCell(K + 4, nCols)).Locked = True
            End If


            '====================================================================
            '填充表体
            K = 8
            J = 1
            '边际
            If m_intTblType = 1 Then
                ' nDataRow counts grid rows without the heading row. For example, 11 grid rows
                ' give 10 data rows, written to sheet rows 8–17.
                If m_intDataViewMode = 1 Then
                    nDataRow = cfgTableData.Rows.Count - 1
                Else
                    nDataRow = cfgTableData.Rows.Count - 1
                End If
            Else
                nDataRow = cfgTableData.Rows.Count - 1
            End If

            ' A grid holding only its heading row gives nDataRow 0, so no data range is built or
            ' written.
            If nDataRow > 0 AndAlso nCols > 0 Then
                arrLengths = New Integer() {nDataRow, nCols}
                arrLowerBounds = New Integer() {1, 1}
                arrCellValues = Nothing
                ' A 1-based two-dimensional Object array lets the whole block go to Excel in one
                ' Range assignment instead of one COM call per cell.
                arrCellValues = System.Array.CreateInstance(GetType(Object), arrLengths, arrLowerBounds)
                For K = 1 To nDataRow
                    ' Column A of each row gets the running serial number K.
                    arrCellValues.SetValue(K, K, 1)
                    If m_intTblType = 2 Then
                        For J = 2 To cfgTableData.Cols.Count - 2
                            ' Empty grid cells stay Nothing in the array and end up blank in the
                            ' sheet.
                            If Not cfgTableData(K, J) Is Nothing Then arrCellValues.SetValue(cfgTableData(K, J), K, J)
                        Next J
                    Else
                        For J = 2 To cfgTableData.Cols.Count - 1
                            If Not cfgTableData(K, J) Is Nothing Then arrCellValues.SetValue(cfgTableData(K, J), K, J)
                        Next J
                    End If
                Next K

                ' The target range spans sheet rows 8 to nDataRow+7, which exactly matches the
                ' array's bounds.
                XLSSheet.Range(ChangCell(8, 1) & ":" & ChangCell(nDataRow + 7, nCols)).Value = arrCellValues
                arrCellValues = Nothing

                ' Totals rows follow the data directly. The array is nCols wide, so cfgDataTotal
                ' is expected to have no more than nCols+1 columns.
                If m_intTblType = 1 Then
                    arrTotalLengths = New Integer() {cfgDataTotal.Rows.Count, nCols}
                    arrTotalLowerBounds = New Integer() {1, 1}
                    arrCellValues = System.Array.CreateInstance(GetType(Object), arrTotalLengths, arrTotalLowerBounds)
                    For K = 1 To cfgDataTotal.Rows.Count
                        ' Serials continue after the data. For example, with 10 data rows and 2
                        ' totals rows, sheet rows 18–19 get serials 11–12, and nDataRow becomes
                        ' 12.
                        arrCellValues.SetValue(nDataRow + K, K, 1)
                        For J = 2 To cfgDataTotal.Cols.Count - 1
                            If Not cfgDataTotal(K - 1, J) Is Nothing Then
                                arrCellValues.SetValue(cfgDataTotal(K - 1, J), K, J)
                            End If
                        Next J
                    Next K
                    XLSSheet.range(ChangCell(nDataRow + 7 + 1, 1) & ":" & ChangCell(nDataRow + 7 + cfgDataTotal.Rows.Count, nCols)).value = arrCellValues
                    arrCellValues = Nothing
                    nDataRow = nDataRow + cfgDataTotal.Rows.Count
                End If
            End If

            For J = 2 To nCols
                XLSSheet.Columns(J).ColumnWidth = 20
            Next
            If m_intTblType = 1 Then
                ' For type 1, the bordered area is padded to at least intSysPageRange rows. For
                ' example, with 12 rows and a page range of 20, borders reach row 27.
                nDataRow = IIf(nDataRow > G_RegInfo.intSysPageRange, nDataRow, G_RegInfo.intSysPageRange)
            End If
            K = 7
            J = 1
            ' The grid lines cover the heading row 7 through row 7+nDataRow.
            With XLSSheet.Range(ChangCell(K, J), ChangCell(K + nDataRow, nCols)) '划表格
                .Borders.Weight = XlBorderWeight.xlHairline
                .Borders.LineStyle = XlLineStyle.xlContinuous
                If nDataRow > K Then .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                If nCols > J Then .Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
            End With
            ' The body rows get a uniform 14.25-point height, matching the bordered extent.
            XLSSheet.Rows("8:" & CStr(K + nDataRow)).RowHeight = 14.25#

      '保存
            XLSBook.SaveAs(Filename:=ExportXLSFileName)

            ExportDataToXls = 0

        Catch Excel_err As COMException
            ' COM errors are reported with a message asking the user not to open Excel files
            ' during the export.
            MsgBox("在导出数据文件时请不要试图打开任何Excel文件！", MsgBoxStyle.Critical, "错误：")
            ExportDataToXls = -1
        Catch ex As Exception
            MsgBox("导出数据发生错误！--" & ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            ExportDataToXls = -1
        Finally
            ' Cleanup runs on success and failure alike and releases the sheet, then the workbook,
            ' then the application.
            If Not XLSSheet Is Nothing Then
                NAR(XLSSheet)
            End If

            If Not XLSBook Is Nothing Then
                Try
                    ' The workbook is closed without saving. Any error from Close or Quit is
                    ' ignored so the remaining release steps still run.
                    XLSBook.Close(False)
                Catch ex As Exception

                End Try
                NAR(XLSBook)
            End If

            If Not XLSApp Is Nothing Then
                Try
                    XLSApp.Quit()
                Catch ex As Exception

                End Try
                NAR(XLSApp)
            End If

            ' intXLSProcID stays 0 if the failure happens before it is assigned, and then
            ' KillNewXLSProcById is skipped.
            If intXLSProcID <> 0 Then
                Call KillNewXLSProcById(intXLSProcID)
            End If
            If Not arr_ps Is Nothing Then arr_ps = Nothing
            ' Forcing a collection after the releases clears any leftover managed references to
            ' the COM objects before the cursor is restored.
            System.GC.Collect()
            Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Function

End Class
