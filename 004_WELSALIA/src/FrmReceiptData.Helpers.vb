' Generates sample rows for the receipt grid, builds the list of print page numbers, checks a
' table's field definitions for a flagged field, and turns an object into a Double. AddRandomData
' appends rows to m_dtTable and then rebuilds the grid header and contents from that table. The
' page list depends on m_dtTable's row count and on the table type.
Imports System.IO.File
Imports System.Data
Imports ADODB
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Math
Imports WELSALIA.basGlobalVar

Partial Public Class FrmReceiptData
    Inherits FrmMdiChild

    '-----------------------------------------------------------------------------
    '加入随机数据（用于测试系统报表、表查询性能）
    Private Sub AddRandomData(ByVal intNumber As Integer)
        Dim cdrNew As DataRow, rowCount As Integer, nCount1 As Integer
        ' Seeding from the row count makes the same count always yield the same value sequence.
        Dim R1 As New Random(intNumber * 100)  '产生随机种子
        Dim ncurRowNo As Integer
        Dim dblRandom As Double
        ' New rows are numbered from ncurRowNo + 1 upward.
        ncurRowNo = GetCurRowNo(cfgTableData.Rows.Count - 1) - 1    '最后一个行号

        For rowCount = 1 To intNumber
            cdrNew = m_dtTable.NewRow()
            cdrNew("COSRowID") = System.Guid.NewGuid
            cdrNew("COSRowNo") = ncurRowNo + rowCount  '行号

            ' The first two grid columns are skipped; only Double, String or Integer columns are
            ' filled.
            For nCount1 = 2 To cfgTableData.Cols.Count - 1
                If cfgTableData.Cols(nCount1).DataType Is GetType(Double) Or cfgTableData.Cols(nCount1).DataType Is GetType(String) Or cfgTableData.Cols(nCount1).DataType Is GetType(Integer) Then
                    ' Next() is below Int32.MaxValue, so with intNumber = 5 each value is at most
                    ' about 429,496.
                    dblRandom = R1.Next() / (intNumber * 1000)
                    ' Row 0 of the grid holds the field name used as the DataTable column; "0"
                    ' rounds the value to a whole number.
                    cdrNew(Trim(cfgTableData(0, nCount1))) = dblRandom.ToString("0")
                End If
            Next
            m_dtTable.Rows.Add(cdrNew)

        Next
        ' Rebuilding the header and grid after the loop shows the added rows.
        InitTblHead()
        FillcfgTableData_Sub()
    End Sub

    '生成打印页码列表
    Private Function FormatSelectPage() As String
        Dim i As Integer, nPage As Integer
        Dim strPage As String
        If m_intTblType = 2 OrElse m_intTblType = 3 Then
            ' Types 2 and 3 use 40 rows per page; 85 rows give Fix(2.125) = 2, and the remainder 5
            ' makes 3.
            nPage = CInt(Fix(m_dtTable.Rows.Count / 40))
            If m_dtTable.Rows.Count Mod 40 <> 0 Then nPage = nPage + 1
        Else
            ' A fractional quotient rounds up; with a range of 30, 61 rows give 3 pages and 60
            ' rows give 2.
            If m_dtTable.Rows.Count / G_RegInfo.intSysPageRange - Fix(m_dtTable.Rows.Count / G_RegInfo.intSysPageRange) > 0 Then
                nPage = CInt(Fix(m_dtTable.Rows.Count / G_RegInfo.intSysPageRange) + 1)
            Else
                nPage = CInt(m_dtTable.Rows.Count / G_RegInfo.intSysPageRange)
            End If
        End If
        ' Zero rows give nPage 0, but the list is still "1".
        If nPage <= 1 Then
            strPage = "1"
        ElseIf nPage > 1 Then
            strPage = "1"
            For i = 2 To nPage
                strPage = strPage + "," + i.ToString
            Next
        End If
        Return strPage
    End Function

    '判断交易表是否有特殊科目（累计），
    Private Function CHKIsSpecialAsserts(ByVal gTbl As System.Guid) As Boolean
        Dim dvSum As New DataView(G_DataSet.Tables("FieldInf"))
        dvSum.RowFilter = "TBUID='" + gTbl.ToString + "'"
        dvSum.Sort = "FDDisplayNo"
        For Each dr As DataRowView In dvSum
            ' Any matching field sets True; with no match the function returns False.
            If CInteger(dr("FDAnalysisUsed"), 0) = 514 Then
                CHKIsSpecialAsserts = True
            End If
        Next
    End Function
 

    '将字符串转化为数字
    Private Function getStrToDouble(ByVal value As Object) As Double
        If value = Nothing Then Return 0
        ' Non-numeric text makes Double.Parse throw.
        Return Double.Parse(value)
    End Function
 


End Class

    
