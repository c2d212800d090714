' Prints a table's design page by page from the shared m_dataSet as a 25-row grid: a numbered
' first column, then one column per field sized in proportion to its display width. A print
' handler calls SetPage first, then PrintTable once per page. The first call loads the layout into
' module fields, and each later call advances m_iCurrentPage. The return value tells whether
' another page follows. GetAllPages applies the same page formula to every live table so the total
' is known in advance.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports ExpressionParser.clsExParser

Module basPrintTB

    ''' <summary>
    ''' Column layout kept across calls: slot 0 is the row-number column and slots 1..m_iColCount
    ''' are the fields in FDDisplayNo order.
    ''' </summary>
    Private m_stCol() As stPrintColumn
    Private m_iColCount As Integer
    ''' <summary>
    ''' Page count of the loaded table; 0 means none is loaded, so the next PrintTable call loads
    ''' one.
    ''' </summary>
    Private m_iPage As Integer
    Private m_iCurrentPage As Integer
    Private m_iDataCount As Integer
    Private m_iMarginLeft As Integer
    Private m_iMarginTop As Integer
    Private m_iPrintAreaWidth As Integer
    Private m_iPrintAreaHeight As Integer
    Private m_iTableTop As Integer
    Public m_bTextInPoints As Boolean

    Private Const HEAD_FONT_SIZE As Integer = 28
    Private Const ROW_HEAD_FONT_SIZE As Integer = 12
    Private Const ROW_FONT_SIZE As Integer = 10
    Private Const PAGE_HEAD_HEIGHT As Integer = 40
    Private Const COL_HEAD_HEIGHT As Integer = 50
    Private Const COL_HEIGHT As Integer = 18
    Private Const LINE_HEAD_WIDTH As Integer = 50
    Private Const LINE_MARGIN As Integer = 5
    ''' <summary>
    ''' Rows per page. It drives the page counts, the row window in PrintData and a grid 50 + 18 *
    ''' 25 = 500 units tall below the table top.
    ''' </summary>
    Private Const MAX_LINES As Integer = 25 '最大行数

    Private Const LINE_HEAD_NAME As String = "序号"
    ''' <summary>
    ''' Fixed top of the grid; the title is centered in the band between the top margin and this
    ''' line.
    ''' </summary>
    Private Const TABLE_HEAD_TOP As Integer = 180
    Private Const PRINT_FONT As String = "宋体"
    Private Const FOOT_HEIGHT As Integer = 25
    Private Const FOOT_TEXT As String = "共{0}页 第{1}页"


    ''' <summary>
    ''' Returns 1 while pages remain. After the last page it returns 0 and clears the fields, so the
    ''' next call starts afresh. With bPrint False the counter still advances without drawing. With
    ''' 30 rows, the first call loads, draws page 1 and returns 1; the second draws page 2 and
    ''' returns 0.
    ''' </summary>
    Public Function PrintTable(ByVal strTBUID As String, ByVal e As PrintPageEventArgs, ByVal bPrint As Boolean) As Integer
        If m_iPage = 0 Then
            GetTableInfo(strTBUID)
        End If
        If m_iColCount > 0 Then
            If bPrint Then
                PrintColHead(strTBUID, e)
                PrintData(strTBUID, e)
            End If
        End If
        If m_iCurrentPage = m_iPage Then
            m_iPage = 0
            m_iTableTop = 0
            m_iColCount = 0
            Return 0
        Else
            m_iCurrentPage = m_iCurrentPage + 1
            Return 1
        End If
    End Function

    Private Sub GetTableInfo(ByVal strTBUID As String)
        Dim tblRelationInf As New DataView(m_dataSet.Tables("RelationInf"))
        Dim tblFieldInf As New DataView(m_dataSet.Tables("FieldInf"))
        Dim drOneTB As DataRow
        Dim iCol As Integer
        Dim iTotalWidth As Integer

        '根据最大行号算页数
        m_iDataCount = GetMaxRENo(strTBUID)
        ' For 30 rows, Fix(1.2) + 1 = 2 pages; a table with no rows still gets one page.
        m_iPage = Fix(m_iDataCount / MAX_LINES) + 1
        m_iColCount = 0
        m_iCurrentPage = 1

        ' This first pass only sums FDDisplayWidth and counts fields, giving the divisor for the
        ' proportional widths below.
        For Each drOneTB In m_dataSet.Tables("FieldInf").Select("TBUID='" & strTBUID & "'")
            iTotalWidth = iTotalWidth + CInteger(drOneTB("FDDisplayWidth"), 0)
            m_iColCount = m_iColCount + 1
        Next

        If m_iColCount > 0 Then
            ReDim m_stCol(m_iColCount + 1)
            m_stCol(0).Name = LINE_HEAD_NAME
            m_stCol(0).X = m_iMarginLeft
            m_stCol(0).Width = LINE_HEAD_WIDTH

            tblFieldInf.Sort = "FDDisplayNo"
            tblFieldInf.RowFilter = "TBUID='" & strTBUID & "'"
            iCol = 1
            ' Each column starts where the previous one ends. With a print width of 650 and
            ' display widths 100 and 300 (total 400), the widths are 600 * 100 / 400 = 150 and
            ' 450. They start at margin + 50 and margin + 200.
            For Each drvOneFD As System.Data.DataRowView In tblFieldInf
                m_stCol(iCol).X = m_stCol(iCol - 1).X + m_stCol(iCol - 1).Width
                m_stCol(iCol).Name = RTrim(CString(drvOneFD("FDName"), ""))
                m_stCol(iCol).strFDUID = GetGuidString(drvOneFD("FDUID"))
                m_stCol(iCol).Width = (m_iPrintAreaWidth - LINE_HEAD_WIDTH) * CInteger(drvOneFD("FDDisplayWidth"), 0) / iTotalWidth
                m_stCol(iCol).Alignment = StringAlignment.Near
                iCol = iCol + 1
            Next
            m_iTableTop = TABLE_HEAD_TOP
            m_iCurrentPage = 1
        End If

    End Sub

    Private Sub PrintColHead(ByVal strTBUID As String, ByVal e As PrintPageEventArgs)
        Dim drOneTB As DataRow
        Dim pen As New System.Drawing.Pen(Color.Black)
        Dim iTempOne As Integer

        '输出表格名称
        drOneTB = m_dataSet.Tables("TableInf").Rows.Find(strTBUID)
        If Not drOneTB Is Nothing Then
            PrintString(e, CString(drOneTB("TBUName"), ""), HEAD_FONT_SIZE, m_iMarginLeft, m_iMarginTop, m_iPrintAreaWidth, (m_iTableTop - m_iMarginTop), StringAlignment.Center)
        End If

        '表格网络线
        e.Graphics.DrawLine(pen, m_iMarginLeft, m_iTableTop, m_iMarginLeft + m_iPrintAreaWidth, m_iTableTop)
        ' Draws the header's bottom edge and the bottom of each of the 25 row slots on every page,
        ' however many rows the page holds.
        For iTempOne = 0 To MAX_LINES
            e.Graphics.DrawLine(pen, m_iMarginLeft, m_iTableTop + COL_HEAD_HEIGHT + COL_HEIGHT * iTempOne, m_iMarginLeft + m_iPrintAreaWidth, m_iTableTop + COL_HEAD_HEIGHT + COL_HEIGHT * iTempOne)
        Next
        e.Graphics.DrawLine(pen, m_iMarginLeft, m_iTableTop, m_iMarginLeft, m_iTableTop + COL_HEAD_HEIGHT + COL_HEIGHT * MAX_LINES)

        ' Draws the right edges of column 0 through the next-to-last field; the last field ends at
        ' the print-area edge drawn after the loop, up to rounding.
        For iTempOne = 0 To m_iColCount - 1
            e.Graphics.DrawLine(pen, m_stCol(iTempOne).X + m_stCol(iTempOne).Width, m_iTableTop, m_stCol(iTempOne).X + m_stCol(iTempOne).Width, m_iTableTop + COL_HEAD_HEIGHT + COL_HEIGHT * MAX_LINES)
        Next
        e.Graphics.DrawLine(pen, m_iMarginLeft + m_iPrintAreaWidth, m_iTableTop, m_iMarginLeft + m_iPrintAreaWidth, m_iTableTop + COL_HEAD_HEIGHT + COL_HEIGHT * MAX_LINES)
        pen.Dispose()
    End Sub

    Private Sub PrintString(ByVal e As PrintPageEventArgs, ByVal strPrint As String, ByVal iFontSize As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal iType As System.Drawing.StringAlignment)
        Dim iLine, iChar As Integer
        Dim fntPrint As New System.Drawing.Font(PRINT_FONT, iFontSize)
        Dim rectf As New RectangleF()
        Dim sf As New StringFormat(StringFormatFlags.MeasureTrailingSpaces)
        sf.LineAlignment = System.Drawing.StringAlignment.Center
        sf.Alignment = iType

        ' Near and Far text keeps LINE_MARGIN of padding from the cell's left or right border;
        ' centered text uses the full cell.
        If iType = System.Drawing.StringAlignment.Far Then
            rectf.X = X
            rectf.Width = Width - LINE_MARGIN
        ElseIf iType = System.Drawing.StringAlignment.Near Then
            rectf.X = X + LINE_MARGIN
            rectf.Width = Width - LINE_MARGIN
        Else
            rectf.X = X
            rectf.Width = Width
        End If
        rectf.Y = Y
        rectf.Height = Height

        ' The 9999-wide box measures the text on one unwrapped line. The font then drops one size
        ' at a time until the text fits the cell or reaches size 2.
        While (e.Graphics.MeasureString(strPrint, fntPrint, New SizeF(9999, rectf.Height), sf, iLine, iChar)).Width > rectf.Width
            If iFontSize > 2 Then
                iFontSize = iFontSize - 1
                fntPrint.Dispose()
                fntPrint = New System.Drawing.Font(PRINT_FONT, iFontSize)
            Else
                Exit While
            End If
        End While
        ' On a printer page Mono's libgdiplus places text in points, not in the page's hundredths of an
        ' inch, and clips it to the right area: the text goes there unclipped, in points.
        If m_bTextInPoints Then
            sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoClip
            ' 0.72 turns hundredths of an inch into points, since an inch is 72 points: a cell 100
            ' units wide becomes 72 points.
            rectf = New RectangleF(rectf.X * 0.72F, rectf.Y * 0.72F, rectf.Width * 0.72F, rectf.Height * 0.72F)
        End If
        e.Graphics.DrawString(strPrint, fntPrint, System.Drawing.Brushes.Black, rectf, sf)
        fntPrint.Dispose()
        sf.Dispose()
    End Sub

    Private Sub PrintData(ByVal strTBUID As String, ByVal e As PrintPageEventArgs)
        Dim tblRelationInf As New DataView(m_dataSet.Tables("RelationInf"))
        Dim tblRowDeep As New DataView(m_dataSet.Tables("RowInf"))
        Dim iTempOne, iTempTwo As Integer
        Dim iLastLine As Integer
        Dim drowOneRO As DataRowView

        ' Last row number on this page, capped by the row count: with 30 rows, page 1 ends at 25
        ' and page 2 at 30.
        iLastLine = IIf(m_iCurrentPage * MAX_LINES > m_iDataCount, m_iDataCount, m_iCurrentPage * MAX_LINES)
        '输出行序号
        For iTempOne = 1 To iLastLine - (m_iCurrentPage - 1) * MAX_LINES
            ' Numbers continue across pages: on page 2, slots 1..5 show 26..30.
            PrintString(e, CString(iTempOne + (m_iCurrentPage - 1) * MAX_LINES, ""), ROW_FONT_SIZE, m_stCol(0).X, m_iTableTop + COL_HEAD_HEIGHT + COL_HEIGHT * (iTempOne - 1), m_stCol(0).Width, COL_HEIGHT, StringAlignment.Center)
        Next

        '输出列头
        PrintString(e, m_stCol(0).Name, ROW_HEAD_FONT_SIZE, m_stCol(0).X, m_iTableTop, m_stCol(0).Width, COL_HEAD_HEIGHT, StringAlignment.Center)
        For iTempOne = 1 To m_iColCount
            ' Each field header shows the field name, then GetFormulaShowFD's result for that
            ' field in parentheses.
            PrintString(e, m_stCol(iTempOne).Name & "(" & GetFormulaShowFD(m_stCol(iTempOne).strFDUID) & ")", ROW_HEAD_FONT_SIZE, m_stCol(iTempOne).X, m_iTableTop, m_stCol(iTempOne).Width, COL_HEAD_HEIGHT, StringAlignment.Center)
        Next

        '输出数据
        tblRowDeep.Sort = "RORowNo"
        ' Only rows in this page's window are visited, e.g. RORowNo in (25, 30] on page 2.
        tblRowDeep.RowFilter = "TBUID='" & strTBUID & "' And RORowNo>" & (m_iCurrentPage - 1) * MAX_LINES & " And RORowNo<=" & iLastLine
        For iTempTwo = 0 To tblRowDeep.Count - 1
            For iTempOne = 1 To m_iColCount
                tblRelationInf.RowFilter = "TBUID='" & strTBUID & "' And FDUID='" & m_stCol(iTempOne).strFDUID & _
                                      "' And ROUID='" & GetGuidString(tblRowDeep(iTempTwo)("ROUID")) & "'"

                ' A cell prints only when exactly one RelationInf entry matches. Its slot is
                ' RORowNo minus the page offset, so a gap in row numbers leaves an empty slot.
                If tblRelationInf.Count = 1 Then
                    Dim iRORowNo As Integer
                    Dim strContent As String
                    iRORowNo = CInteger(tblRowDeep(iTempTwo)("RORowNo"), 0) - (m_iCurrentPage - 1) * MAX_LINES
                    strContent = RTrim(CString(tblRelationInf(0)("REFormula"), ""))
                    ' With REFormulaState 0 the formula is converted for display; a nonzero result
                    ' from the conversion brings back the stored text.
                    If CInteger(tblRelationInf(0)("REFormulaState"), 0) = 0 Then
                        If ChangeFormulaToShow(strContent, strTBUID) <> 0 Then
                            strContent = RTrim(CString(tblRelationInf(0)("REFormula"), ""))
                        End If
                    End If
                    PrintString(e, strContent, ROW_FONT_SIZE, m_stCol(iTempOne).X, m_iTableTop + COL_HEAD_HEIGHT + COL_HEIGHT * (iRORowNo - 1), m_stCol(iTempOne).Width, COL_HEIGHT, m_stCol(iTempOne).Alignment)
                End If
            Next
        Next

        '输出页脚
        PrintString(e, String.Format(FOOT_TEXT, m_iPage, m_iCurrentPage), ROW_FONT_SIZE, m_iMarginLeft, m_iMarginTop + m_iPrintAreaHeight - FOOT_HEIGHT, m_iPrintAreaWidth, FOOT_HEIGHT, StringAlignment.Far)
    End Sub

    ''' <summary>
    ''' Must run before the first PrintTable call, since GetTableInfo divides m_iPrintAreaWidth
    ''' among the columns.
    ''' </summary>
    Public Sub SetPage(ByVal iPrintAreaHeight As Integer, ByVal iPrintAreaWidth As Integer, ByVal iMarginLeft As Integer, ByVal iMarginTop As Integer)
        m_iPrintAreaHeight = iPrintAreaHeight
        m_iPrintAreaWidth = iPrintAreaWidth
        m_iMarginLeft = iMarginLeft
        m_iMarginTop = iMarginTop
    End Sub

    Public Function GetAllPages() As Integer
        Dim strTBUID As String
        Dim tblRelationInf As New DataView(m_dataSet.Tables("RelationInf"))
        Dim tblFieldInf As New DataView(m_dataSet.Tables("FieldInf"))
        Dim drowOneRO As DataRowView
        Dim drOneTB As DataRow
        Dim MaxRENo, iPages As Integer
        iPages = 0


        '根据最大行号算页数
        For Each drOneTB In m_dataSet.Tables("TableInf").Rows
            ' Only tables whose rows are not deleted or detached, and that have at least one
            ' field, add Fix(MaxRENo / 25) + 1 pages.
            If drOneTB.RowState <> DataRowState.Deleted And drOneTB.RowState <> DataRowState.Detached Then
                strTBUID = RTrim(GetGuidString(drOneTB("TBUID")))
                tblFieldInf.RowFilter = "TBUID='" & strTBUID & "'"
                If tblFieldInf.Count > 0 Then
                    MaxRENo = GetMaxRENo(strTBUID)
                    iPages = iPages + Fix(MaxRENo / MAX_LINES) + 1
                End If
            End If
        Next
        Return iPages
    End Function

    ''' <summary>
    ''' One printed column: left edge X and Width in page units, header Name, the FDUID matched
    ''' against RelationInf, and text alignment.
    ''' </summary>
    Structure stPrintColumn
        Dim X As Integer
        Dim Width As Integer
        Dim Name As String
        Dim strFDUID As String
        Dim Alignment As System.Drawing.StringAlignment
    End Structure

End Module
