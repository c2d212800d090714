' Helpers for the receipt form. One fills the shared table m_dtTable with generated rows, then
' rebuilds and redraws the grid. One turns the table's row count into a comma-separated page list
' for the report. One scans a table's field definitions in G_DataSet for an analysis value. The
' row generator needs the grid's header row to name the table's columns.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.Win.C1Report
Imports WELSALIA.ZZTOOL
Imports VB = Microsoft.VisualBasic


Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild


    '为Excel导入的全部数据所用，用以临时建立数据，以对新数据进行编码。
    Private Sub AddRandomData(ByVal intNumber As Integer)
        Dim i As Integer
        Dim dr As DataRow
        Dim j As Integer
        Dim intStartCOSRowNo As Integer

        '以开始生成的数字作为随机数发生器的种子

        Dim rRandom As New Random(intNumber * 100)

        ' New rows are numbered from this start plus one up to the start plus intNumber.
        intStartCOSRowNo = Me.GetCurRowNo(cfgTableData.Rows.Count - 1) - 1
    

        For i = 1 To intNumber

            dr = m_dtTable.NewRow

            dr("COSRowID") = System.Guid.NewGuid
            dr("COSRowNo") = intStartCOSRowNo + i
            ' Columns 0 and 1 are skipped; the trimmed header text in row 0 is used as the
            ' DataTable column name.
            For j = 2 To cfgTableData.Cols.Count - 1

                If cfgTableData.Cols(j).DataType Is GetType(Double) Or _
                    cfgTableData.Cols(j).DataType Is GetType(String) Or _
                    cfgTableData.Cols(j).DataType Is GetType(Int32) Then

                    ' With intNumber 5, a draw of 50000 is divided by 5000 and stored as "10".
                    dr(Trim(cfgTableData(0, j))) = (rRandom.Next / (intNumber * 1000)).ToString("0")

                End If

            Next

            m_dtTable.Rows.Add(dr)

        Next


        '初始化网格的结构
        InitTblHead()
        '显示数据
        FillcfgTableData_Sub()
    End Sub


    '返回一个字符串：报表格式的页码选择动态参数
    Private Function FormatSelectPage() As String
        Dim i As Integer
        Dim k As Integer
        Dim strPage As String

        If m_intTblType = 2 OrElse m_intTblType = 3 Then
            ' Types 2 and 3 fit 40 rows on a page; a part page counts as one. With 80 rows this
            ' gives 2 pages.
            i = Fix(m_dtTable.Rows.Count / 40)
            If m_dtTable.Rows.Count Mod 40 <> 0 Then i = i + 1
        Else

            ' Other types page by intSysPageRange and round up: 45 rows at 20 per page gives 2.25,
            ' so 3 pages.
            If m_dtTable.Rows.Count / G_RegInfo.intSysPageRange - Fix(m_dtTable.Rows.Count / G_RegInfo.intSysPageRange) > 0 Then
                i = Fix(m_dtTable.Rows.Count / G_RegInfo.intSysPageRange) + 1
            Else
                i = m_dtTable.Rows.Count / G_RegInfo.intSysPageRange
            End If
        End If


        ' An empty table still yields "1".
        If i <= 1 Then
            FormatSelectPage = "1"
        ElseIf i > 1 Then

            strPage = "1"
            For k = 2 To i

                strPage = strPage & "," & k.ToString
            Next
            FormatSelectPage = strPage

        End If

    End Function

    '判断一个表是否有特殊的项目，如是,返回True,如否,返回False
    Private Function CHKIsSpecialAsserts(ByVal gTbl As System.Guid) As Boolean
        Dim strFilter As String
        Dim datViewFld As DataView
        Dim rowViewFld As DataRowView

        datViewFld = New DataView(G_DataSet.Tables("FieldInf"))
        strFilter = "TBUID='" & gTbl.ToString & "'"


        datViewFld.RowFilter = strFilter
        datViewFld.Sort = "FDDisplayNo"


        For Each rowViewFld In datViewFld

            ' The loop never stops early, and the result stays False unless some field matches.
            If CInteger(rowViewFld.Item("FDAnalysisUsed"), 0) = 514 Then CHKIsSpecialAsserts = True


        Next

    End Function
End Class
