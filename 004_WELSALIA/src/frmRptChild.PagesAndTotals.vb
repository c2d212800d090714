' Prepares the bound data, page ranges and field formats for this form's C1Report rendering, and
' starts printing. PrintSubtotal and PrintReceiptSubtotal append one subtotal row per group to the
' table in m_DataSetUsed and return how many filler rows the last page needs. ZZLCalculat
' evaluates one table formula through ExpressionParser, feeding it sums that CalculatData takes
' over the whole table or over one page of m_DataViewUsed. The formatting routines build C1Report
' format strings from the G_RegInfo settings. The StartReport handler narrows m_DataViewUsed to
' the rows of the page being previewed. NewThread runs PrintAllReports on its own thread alongside
' a cancel form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1Report
Partial Public Class frmRptChild
    Inherits FrmMdiChild
    '***模块内部变量定义******************************************************************************************************************************
    
    ''' <summary>
    '''   后台打印线程完成事件
    '''   (事件处理中应实现后台打印单个报表完成后的对话框提示和单个报表后台对打印设置窗体中的
    '''    打印列表的删除行操作)
    ''' </summary>
    ''' <param name="strDGName">后台打印完成的报表对象(打印列表中表对象的标识)</param>
    ''' <param name="intMaxPages">完成打印的总页数,主要用于定时刷新线程对话框状态</param>
    ''' <param name="intPageNo">完成打印的页数,主要用于定时刷新线程对话框状态</param>
    ''' <remarks>测算主体模块使用, 除customview.vb主体页面使用外,后台打印线程类可直接生成简易界面</remarks>
    Public Delegate Sub ThreadDoneEventHandler(ByVal strDGName As String, ByVal intMaxPages As Integer, _
                            ByVal intPageNo As Integer)

    '*******************************************************************************************************************************************************

    '**********************************************************************************************************
    '********************************界面中数据的分页问题(DataView类型**************************************
    '********************************界面中数据的分页问题(DataView类型**************************************
    '**********************************************************************************************************

    '*****************************所有计算公式说明**************************************************************************************
    '*如果计算公式算出的数据可变的(不是每页都是固定的值)给计算项赋值时使用: ZZLCalculat
    '*如果计算公式算出的数据是每页都是固定的值,那么引用计算为固定值的单元格可使用:ZZLSubtotal
    '*********************************************************************************************************************************

    '**************************************************************************************************************************
    '***调用基础模块globalRptProtype的指定的子函数
    '**************************************************************************************************************************

    '输入:销售收入表1 Dataview,其余表 DataTable;从第二个表开始有汇总函数
    '输出:固定资产类报表(沉没成本表)
    Public Function PrintSubtotal(ByVal intModRows As Integer) As Integer
        '   1.PrintXXXRows*必须在分页之前处理必须在分页之后处理
        ' (*ReGetForecastYears)
        '  3.重新获取数据 basGlobalVar.GM_ReGetData...需重新获取数据 Dataset->DataView
        '*********************总额的子计数*********************************
        Dim dvTableInf As DataView          '表结构信息
        Dim drTableData As DataRow
        Dim dwTableData As DataView
        Dim drvTableData As DataRowView
        Dim TBUID As System.Guid
        Dim inti As Integer
        Dim intj As Integer
        Dim dblSumValues As Double
        Dim intSubTotal As Integer
        Dim strTemp As String
        '取得表结构信息里记录集,查找表格的ID
        dvTableInf = New DataView(G_DataSet.Tables("TableInf"))
        ' The filter matches on the table name, so if several TableInf rows match, the loop keeps
        ' the last TBUID, and if none match, TBUID is never assigned.
        strTemp = "TBUName = '" & m_TBName & "'"
        dvTableInf.RowFilter = strTemp
        For Each drvTableData In dvTableInf
            TBUID = drvTableData("TBUID")
        Next
        '在字段信息记录集中查找表格字段信息,赋值给全局变量TableFieldinf
        dvTBField = New DataView(G_DataSet.Tables("FieldInf"))
        ' dvTBField is a form-level view, not a local one, and it stays filtered to this table's
        ' fields flagged FDForSubTotal = '1'. These are the only columns summed into each subtotal
        ' row.
        strTemp = "TBUID = '" & Trim(TBUID.ToString) & "'" & "AND FDForSubTotal = '" & "1" & "'"
        dvTBField.RowFilter = strTemp
        dwTableData = New DataView(m_DataSetUsed.Tables(m_TBName))
        ' The descending sort puts the highest group number at row 0, and the loop below treats
        ' that number as the group count, walking groups 1 to that value.
        dwTableData.Sort = "COSSubTotal DESC"
        If dwTableData.Count > 0 Then
            If CInteger(dwTableData(0)("COSSubTotal"), 0) <> 0 Then
                intSubTotal = CInteger(dwTableData(0)("COSSubTotal"), 0) 'Dataset属性Rowcount-1
                ' Filler rows for the last page once the subtotal rows are added. For example,
                ' with m_DetailRows = 20, 45 data rows and 3 groups: (45 + 3) Mod 20 = 8, so 20 -
                ' 8 = 12. When the total is an exact multiple of m_DetailRows, the result is
                ' m_DetailRows itself rather than 0.
                intModRows = m_DetailRows - (m_DataSetUsed.Tables(m_TBName).Rows.Count + intSubTotal) Mod m_DetailRows       '求得最后加计算行后的所要加的实等行数
                For inti = 1 To intSubTotal
                    ' Each pass replaces the filter on the same view. Sorting by COSRowNo makes
                    ' the inner loop finish on the group's highest row number.
                    dwTableData.RowFilter = "COSSubTotal = '" & CStr(inti) & "'"
                    dwTableData.Sort = "COSRowNo"
                    ' A group number with no rows gets no subtotal row, so gaps in the numbering
                    ' are tolerated.
                    If dwTableData.Count = 0 Then
                        '原数据中组号空缺
                    Else
                        drTableData = m_DataSetUsed.Tables(m_TBName).NewRow()
                        drTableData("COSRowID") = System.Guid.NewGuid()
                        ' The group value -1 marks this as a subtotal row. The "COSSubTotal > 0"
                        ' filter in InsertRowColorSet excludes it, and CalculatData skips it when
                        ' summing a page.
                        drTableData("COSSubTotal") = -1
                        For intj = 0 To dvTBField.Count - 1
                            dblSumValues = 0
                            For Each drvTableData In dwTableData
                                ' DBNull cells are skipped, so they add nothing to the sum.
                                If drvTableData(Trim(dvTBField(intj)("FDName"))) IsNot DBNull.Value Then
                                    dblSumValues = dblSumValues + drvTableData(Trim(dvTBField(intj)("FDName")))
                                End If
                                ' This is overwritten on every row and ends with the group's
                                ' largest COSRowNo, so ordering by COSRowNo places the subtotal
                                ' row alongside the group's last row.
                                drTableData("COSRowNo") = drvTableData("COSRowNo")
                            Next
                            drTableData(Trim(dvTBField(intj)("FDName"))) = dblSumValues
                        Next
                        ' The new row goes into the table behind dwTableData. Because its group
                        ' value is -1, no later filter for a positive group number picks it up
                        ' again.
                        m_DataSetUsed.Tables(m_TBName).Rows.Add(drTableData)
                    End If
                Next
            End If
        End If

        ' If the table is empty or its highest group number is 0, the caller's intModRows comes
        ' back unchanged.
        Return intModRows
    End Function

    '输入:销售收入表1 Dataview,其余表 DataTable;从第二个表开始有汇总函数
    '输出:现金流入流出表
    Public Function PrintReceiptSubtotal(ByVal intModRows As Integer) As Integer
        Dim drTableData As DataRow
        Dim dwTableData As DataView
        Dim drvTableData As DataRowView
        Dim inti As Integer
        Dim dblSumValues As Double
        Dim intSubTotal As Integer
        Dim strYear As String

        '*********************收入项目的子计数*********************************
        dwTableData = New DataView(m_DataSetUsed.Tables(m_TBName))

        ' Same approach as PrintSubtotal, but for tables grouped by ReSubTotal and ordered by
        ' RowNo. The summed columns are the forecast-year columns, not fields taken from FieldInf.
        dwTableData.Sort = "ReSubTotal DESC"
        Dim intRowNo As Integer
        If dwTableData.Count > 0 Then
            If CInteger(dwTableData(0)("ReSubTotal"), 0) <> 0 Then
                intSubTotal = CInteger(dwTableData(0)("ReSubTotal"), 0) 'Dataset属性Rowcount-1
                ' Worked the same way as in PrintSubtotal: with m_DetailRows = 20, 30 rows and 2
                ' groups, (32 Mod 20) = 12, so 8 filler rows are returned.
                intModRows = m_DetailRows - (m_DataSetUsed.Tables(m_TBName).Rows.Count + intSubTotal) Mod m_DetailRows  '求得最后加计算行后的所要加的实等行数
                For intRowNo = 1 To intSubTotal '原表格每个项目小计行号
                    dwTableData.RowFilter = "ReSubTotal = '" & CStr(intRowNo) & "'"
                    dwTableData.Sort = "RowNo"
                    If dwTableData.Count = 0 Then
                    Else
                        drTableData = m_DataSetUsed.Tables(m_TBName).NewRow()
                        drTableData("RowID") = System.Guid.NewGuid()
                        drTableData("ReSubTotal") = -1
                        For inti = 1 To m_intForecastYears
                            ' Year columns are named by position; year 3 gives "第3年". Columns 1
                            ' through m_intForecastYears must exist in the table.
                            strYear = "第" & CStr(inti) & "年"
                            dblSumValues = 0
                            For Each drvTableData In dwTableData
                                ' Unlike PrintSubtotal, no DBNull test is made here; every cell is
                                ' passed through CDouble with 0 as its second argument.
                                dblSumValues = dblSumValues + CDouble(drvTableData(strYear), 0)
                                drTableData("RowNo") = drvTableData("RowNo")
                            Next
                            drTableData(strYear) = dblSumValues
                        Next
                        m_DataSetUsed.Tables(m_TBName).Rows.Add(drTableData)
                    End If
                Next
            End If
        End If
        Return intModRows
    End Function

    '****************************************************************************************
    '******读入选中的月份，未选中的内容不打印
    Private Sub DelRecrdonUnselPgs()
        Dim blnIsGetMethod As Boolean = True
        Dim strSplit() As Integer


        Dim dwTableDataTemp As DataView

        ' Whatever the parse of m_strPrintPageSelect yields, the method ends by recomputing the
        ' current table's page count.
        strSplit = StringSplitToInt(m_strPrintPageSelect)       '算出选择的页号数组

        dwTableDataTemp = New DataView()

        If strSplit IsNot Nothing Then

        Else

        End If
        SetPreAndCurTblAllPages()                         '计算表格的总页数

    End Sub

    Private Sub CustomKMPageNumFlag()
        Dim strSplit() As Integer

        strSplit = StringSplitToInt(m_strPrintPageSelect)

        ' When no page selection parses, the flag is cleared and m_intSelectPrintPage becomes
        ' Nothing. Otherwise the parsed page numbers are kept for ZZLSubtotal, which produces one
        ' formula result per entry.
        If strSplit Is Nothing Then
            m_blnCustomKMPageNum = False
        Else
            m_blnCustomKMPageNum = True
        End If
        m_intSelectPrintPage = strSplit

    End Sub
    '*****************************************************************************************************
    Private Sub SetPreAndCurTblAllPages()
        '赋值公共变量的计算项所在的空第一页和计算项所在的末页(在分好页的数据集上进行,不需要刷新)

        If m_DataViewUsed.Count / m_DetailRows - Fix(m_DataViewUsed.Count / m_DetailRows) > 0 Then '计算的页数大于页号的INT值,尚有多余的一行
            '设置公共变量所用的表的总页数
            m_intCurTblPageAll = Fix(m_DataViewUsed.Count / m_DetailRows) + 1
        Else
            '设置公共变量所用的表的总页数
            m_intCurTblPageAll = m_DataViewUsed.Count / m_DetailRows
        End If
    End Sub
    '****************************************************************************************************************
    Private Function GetTblDisplayPageCount(ByVal intTblCurrentReplace As Integer) As Integer
        Dim iSPPCount As Integer                            '某表格要输出的页数
        Dim strPrintPage As String
        Dim intSelPg() As Integer

        ' The result is the number of entries parsed from this table's print-page string, not the
        ' highest page number in it.
        strPrintPage = m_strPrintPage(intTblCurrentReplace)
        intSelPg = StringSplitToInt(strPrintPage)

        iSPPCount = intSelPg.Length

        Return iSPPCount
    End Function
    Private Function GetMinStruct(ByVal ColReOrder As Collection) As StructPrintTable
        Dim i As Integer
        Dim iMinIndex As Integer
        Dim MinTemp As StructPrintTable
        Dim strPtTbsInfoArr() As StructPrintTable
        Dim nFind As Integer

        ' Copies the 1-based Collection into a 0-based array and finds the entry with the smallest
        ' iIndex; on a tie the earlier entry wins. The entry is then removed, so repeated calls
        ' drain the collection in ascending iIndex order. For example, with iIndex values 5, 2 and
        ' 7 it returns the second entry and removes ColReOrder(2).
        If ColReOrder IsNot Nothing Then
            For i = 1 To ColReOrder.Count
                ReDim Preserve strPtTbsInfoArr(i - 1)
                strPtTbsInfoArr(i - 1) = ColReOrder(i)
            Next
            MinTemp = strPtTbsInfoArr(0)

            iMinIndex = MinTemp.iIndex
            nFind = 0
            If strPtTbsInfoArr.Length > 1 Then
                For i = 1 To strPtTbsInfoArr.Length - 1
                    If iMinIndex > strPtTbsInfoArr(i).iIndex Then
                        MinTemp = strPtTbsInfoArr(i)
                        iMinIndex = MinTemp.iIndex
                        nFind = i
                    End If
                Next
            End If

            ' nFind is a 0-based array index, while Collection.Remove counts from 1, hence the +
            ' 1.
            ColReOrder.Remove(nFind + 1)

            Return MinTemp
        Else

        End If

    End Function

    '************************************************************************************************************************************
    '********************固定资产类表的公式计算
    '************************************************************************************************************************************

    '2007-7-31修改,原函数先分页后取计算值，造成数据的重复计算，计算中某些累加的数据是不正确的（期初、建设投资累计）
    '          
    '******************************************************************************************
    '公式的计算函数(每表只有一个单元格中有公式)-----针对每一页t单元格需要动态计算的情况(如公式中有累计函数)
    Private Function ZZLCalculat(Optional ByVal iPage As Integer = 0) As Object
        Dim dbCalResult As Object    '公式计算的结果值
        Dim cpg1 As ExpressionParser.Expression.ExpressionParser
        Dim varArrayData As ArrayList                                       '表达式内的用到的字段数据列表区
        Dim varArraysTemp As ArrayList
        Dim drReg() As DataRow                                              '表达式信息字段信息
        Dim dsTemp As DataSet                                               '临时Dataset
        Dim drField As DataRow
        '********************
        Dim varDataTemp As Object                                           '表达式所要填入的数据
        Dim iTemp As Integer
        '计算补丁变量
        Dim strFdName As String
        Dim strFdFormula As String
        Dim strD As String
        Dim guidFDUID As Guid
        Dim strExcepetion As String

        '
        cpg1 = New ExpressionParser.Expression.ExpressionParser()    '表达式组件
        varArrayData = New ArrayList()
        dsTemp = New DataSet()
        strExcepetion = ""

        '-----------------------------------------------------------------
        '查找运算需要到的字段记录的FDUID号

        drReg = G_DataSet.Tables("FieldInf").Select("TBUID= '" & m_ALLTBUID(intTableCurrent).ToString & "'")

        If drReg.Length > 0 Then
            For iTemp = 0 To drReg.Length - 1
                ' Only the first field of the current table whose FDAnalysisUsed equals 4099 is
                ' used. Its formula is the single one this method evaluates.
                If drReg(iTemp)("FDAnalysisUsed") = 4099 Then
                    guidFDUID = drReg(iTemp)("FDUID")
                    Exit For
                End If
            Next

            ' The formula is read only when exactly one RelationInf row matches both the table and
            ' that field.
            drReg = G_DataSet.Tables("RelationInf").Select("TBUID= '" & m_ALLTBUID(intTableCurrent).ToString & " '" & _
                                                           "and FDUID= '" & guidFDUID.ToString & "'")
            If drReg.Length = 1 Then
                strFdFormula = CString(drReg(0)("REFormula"), "")

                ' Each variable name returned from the formula is looked up with Rows.Find on
                ' FieldInf, so it must equal a value of that table's primary key.
                varArraysTemp = cpg1.GetVariables(strFdFormula)

                If varArraysTemp IsNot Nothing Then
                    For iTemp = 0 To varArraysTemp.Count - 1
                        strD = varArraysTemp(iTemp)

                        drField = G_DataSet.Tables("FieldInf").Rows.Find(strD)

                        ' A variable with no matching FieldInf row stops the evaluation with an
                        ' exception, after its name has been stored in strExcepetion.
                        If drField Is Nothing Then
                            strExcepetion = strD
                            Throw New Exception()
                        Else
                            strFdName = Trim(drField("FDName"))                         '
                            ' With iPage = 0 the value is the field's total over the whole table;
                            ' otherwise it is the total over that page's rows of m_DataViewUsed.
                            varDataTemp = CalculatData(strFdName, iPage)
                            varArrayData.Add(varDataTemp)
                        End If
                    Next
                    '计算表达式的值
                    dbCalResult = cpg1.Evaluate(strFdFormula, varArrayData)
                    ' Keeps at most two decimal places: the result is scaled by 100, converted
                    ' through CInteger, then divided by 100 again.
                    dbCalResult = CInteger(dbCalResult * 100, 0) / 100
                End If
            End If
        End If
        ' Returns Nothing when no 4099 field, no single matching formula, or no variable list is
        ' found.
        Return dbCalResult
    End Function

    Private Function CalculatData(ByVal strFDName As String, Optional ByVal intPageNo As Integer = 0) As Double
        Dim ii As Integer
        Dim dblSumValue As Double
        Dim intFrom As Integer
        Dim intTo As Integer
        ' Page 0 sums the column over every row of the m_TBName table in G_DataSet.
        If intPageNo = 0 Then
            For ii = 0 To G_DataSet.Tables(m_TBName).Rows.Count - 1
                dblSumValue = dblSumValue + CDouble(G_DataSet.Tables(m_TBName).Rows(ii)(strFDName), 0)
            Next
        ElseIf intPageNo > 0 Then
            ' A page covers intSysPageRange consecutive view indexes. With a range of 20, page 3
            ' covers indexes 40 to 59, and the view must hold that many rows.
            intFrom = (intPageNo - 1) * G_RegInfo.intSysPageRange
            intTo = intPageNo * G_RegInfo.intSysPageRange - 1
            For ii = intFrom To intTo
                ' Rows marked -1 are the subtotal rows that PrintSubtotal appends; skipping them
                ' keeps their values from being counted twice.
                If CInteger(m_DataViewUsed(ii)("COSSubTotal"), 0) = -1 Then     '最后面加的合计行
                Else
                    dblSumValue = dblSumValue + CDouble(m_DataViewUsed(ii)(strFDName), 0)
                End If
            Next
        End If
        Return dblSumValue                                                 '返回该字段公式变量的计算 值(表参数值)
    End Function

    '输出需要加颜色的行号数组
    Private Function InsertRowColorSet() As Integer()
        Dim intGroupArray() As Integer
        Dim intGroupArrayTemp() As Integer
        Dim intRowNo As Integer
        Dim dwTableData As DataView
        ' Report type 1 uses the COS columns and type 3 uses the ReSubTotal/RowNo columns; any
        ' other type returns Nothing.
        If m_ReportType = 1 Then
            dwTableData = New DataView(m_DataSetUsed.Tables(m_TBName))
            dwTableData.Sort = "COSRowNo ASC"
            ' Only grouped detail rows are kept: the subtotal rows carry -1 and ungrouped rows 0,
            ' so both are excluded. Row numbers are returned in ascending order.
            dwTableData.RowFilter = "COSSubTotal > 0"
            If dwTableData.Count > 0 Then
                For intRowNo = 0 To dwTableData.Count - 1           '重新赋好组的个数,不是原数据里的组号
                    ReDim Preserve intGroupArrayTemp(intRowNo)
                    intGroupArrayTemp(intRowNo) = CInteger(dwTableData(intRowNo)("COSRowNo"), 0)
                Next
                intGroupArray = intGroupArrayTemp
            Else

            End If
        ElseIf m_ReportType = 3 Then
            dwTableData = New DataView(m_DataSetUsed.Tables(m_TBName))
            dwTableData.Sort = "RowNo ASC"
            dwTableData.RowFilter = "ReSubTotal > 0"
            If dwTableData.Count > 0 Then
                For intRowNo = 0 To dwTableData.Count - 1           '重新赋好组的个数,不是原数据里的组号
                    ReDim Preserve intGroupArrayTemp(intRowNo)
                    intGroupArrayTemp(intRowNo) = CInteger(dwTableData(intRowNo)("RowNo"), 0)
                Next
                intGroupArray = intGroupArrayTemp
            Else

            End If


        Else

        End If

        ' Nothing is also returned when no row passes the filter, so callers must allow for an
        ' empty result.
        Return intGroupArray    '不返回排序好的行号(按所需的排序)
    End Function
    '********************************************************************
    '输出:按选定的月份(Word设置为跨栏显示)
    '1.首先求得有多少计算项
    Private Function ZZLSubtotal() As Double()
        Dim dbCalRslt() As Double
        Dim i As Integer

        ' Entries are evaluated by position 1..n, not by the page numbers stored in them. A
        ' selection of {2, 5} therefore yields ZZLCalculat(1) and ZZLCalculat(2).
        ' CustomKMPageNumFlag must have filled m_intSelectPrintPage before this runs.
        For i = 1 To m_intSelectPrintPage.Length
            ReDim Preserve dbCalRslt(i - 1)
            ' ZZLCalculat returns an Object; with Option Strict Off it is converted to Double on
            ' assignment.
            dbCalRslt(i - 1) = ZZLCalculat(i)
        Next

        Return dbCalRslt

         
    End Function

    '*****************************************************
    '输出需要缩进的行
    Private Function CHKCommentRow() As Integer()                                'New Picture
        Dim dwTableData As New DataView(m_DataSetUsed.Tables(m_TBName))
        Dim iTemp As Integer
        Dim iTempIndex As Integer
        Dim intCommentRows() As Integer
        dwTableData.Sort = "COSRowNo ASC"                                       '附表排序

        If dwTableData.Count > 0 Then
            iTempIndex = 0
            '生成需要改变行
            For iTemp = 0 To dwTableData.Count - 1
                ' Collects the COSRowNo of each row whose COSDataSource equals
                ' DB_DATASOURCE_MEMROW, in ascending row order. The result is Nothing if the table
                ' is empty or nothing matches.
                If CInteger(dwTableData(iTemp)("COSDataSource"), 0) = DB_DATASOURCE_MEMROW Then
                    ReDim Preserve intCommentRows(iTempIndex)
                    intCommentRows(iTempIndex) = CInteger(dwTableData(iTemp)("COSRowNo"), 0)
                    iTempIndex = iTempIndex + 1
                End If
            Next iTemp

            Return intCommentRows
        Else

        End If
    End Function

    '*****************************************************
    '非零的减法运算,结果为0则不显示
    Private Sub ZeroAfterDot(ByRef fldObject As C1.Win.C1Report.Field)
        Dim StrZero As String
        ' intSysDataGroup 1 gives a plain number and 0 gives thousands separators. intSysDotZero 0
        ' then forces two decimals ("00"), while other values show up to two ("##"). For example,
        ' group 0 with dot-zero 0 gives "#,##0.00", which shows 1234.5 as 1,234.50.
        If G_RegInfo.intSysDataGroup = 1 Then
            StrZero = "0."
        ElseIf G_RegInfo.intSysDataGroup = 0 Then
            StrZero = "#,##0."
        End If

        If G_RegInfo.intSysDotZero = 0 Then
            StrZero = StrZero & "00"
            fldObject.Format = StrZero
        Else
            StrZero = StrZero & "##"
            fldObject.Format = StrZero
        End If

    End Sub
    Private Sub NoZeroAfterDot(ByRef fldObject As C1.Win.C1Report.Field)

        ' Integer formats only; an intSysDataGroup value other than 0 or 1 leaves the field's
        ' Format as it was.
        If G_RegInfo.intSysDataGroup = 1 Then
            fldObject.Format = "0"
        ElseIf G_RegInfo.intSysDataGroup = 0 Then
            fldObject.Format = "#,##0"
        End If

    End Sub
    '***********************************************************
    '对ZZL类的固定资产计算项进行条件为空的格式显示
    '非零的减法运算,结果为0则不显示
    'bInt   是否将表格格式按整数保留
    Private Sub ZeroAfterDotOnSubtotal_ZZL(ByVal drfld As DataRowView, ByRef fldreport As C1.Win.C1Report.Field, Optional ByVal bInt As Boolean = False)
        Dim StrZero As String
        Dim iTemp As Integer

        StrZero = "0."

        '*****不显示空表的情况****************************
        If m_blnIsPrintEmptyTbl = False Then
            If IsNumeric(fldreport.Value) = True Then
                ' Near-zero values start from a plain "0." mask with no grouping, and the decimals
                ' added depend on FDDigitsOfDecimal.
                If System.Math.Abs(fldreport.Value) < NEARLY_ZERO Then                     '表格计算项是否为0
                    If G_RegInfo.intSysDotZero = 0 Then
                        If drfld("FDForSubTotal") IsNot DBNull.Value Then
                            ' Only subtotal fields (FDForSubTotal = 1) or the 4099 formula field
                            ' are reformatted; other columns are left alone.
                            If drfld("FDForSubTotal") = 1 OrElse drfld("FDAnalysisUsed") = 4099 Then  '年计算合计
                                If Trim(drfld("FDDigitsOfDecimal")) > 0 Then

                                    ' With intSysDotZero 0, one "0" is added per decimal digit: 2
                                    ' digits give "0.00". A digit count of -1 gives "0.#", and 0
                                    ' leaves "0.".
                                    For iTemp = 1 To CInt(Trim(drfld("FDDigitsOfDecimal")))

                                        StrZero = StrZero & "0"

                                    Next iTemp

                                    fldreport.Format = StrZero
                                Else
                                    If CInteger(drfld("FDDigitsOfDecimal"), 0) = -1 Then
                                        StrZero = StrZero & "#"
                                    End If
                                    fldreport.Format = StrZero
                                End If
                            Else
                                '不是年合计单元格
                            End If
                        End If
                    ElseIf G_RegInfo.intSysDotZero = 1 Then

                        If drfld("FDForSubTotal") IsNot DBNull.Value Then
                            If drfld("FDForSubTotal") = 1 OrElse drfld("FDAnalysisUsed") = 4099 Then  '年计算合计
                                If Trim(drfld("FDDigitsOfDecimal")) > 0 Then

                                    ' With intSysDotZero 1, optional "#" digits are used instead,
                                    ' so 2 digits give "0.##" and -1 gives "0.######".
                                    For iTemp = 1 To CInt(Trim(drfld("FDDigitsOfDecimal")))

                                        StrZero = StrZero & "#"

                                    Next iTemp

                                    fldreport.Format = StrZero
                                Else
                                    If CInteger(drfld("FDDigitsOfDecimal"), 0) = -1 Then
                                        StrZero = StrZero & "######"
                                    End If
                                    fldreport.Format = StrZero
                                End If
                            Else
                                '不是年合计单元格
                            End If
                        End If
                    End If

                    ' With intSysZero 0, a near-zero subtotal or formula field is blanked through
                    ' its Text, whatever format was just set.
                    If G_RegInfo.intSysZero = 0 Then        '是否显示零
                        If drfld("FDForSubTotal") IsNot DBNull.Value Then
                            If drfld("FDForSubTotal") = 1 OrElse drfld("FDAnalysisUsed") = 4099 Then
                                fldreport.Text = ""
                            Else
                                '不是年合计单元格
                            End If
                        End If
                    End If
                Else
                    ' A value whose magnitude equals NEARLY_ZERO exactly passes neither test and
                    ' is not reformatted.
                    If System.Math.Abs(fldreport.Value) > NEARLY_ZERO Then                     '表格计算项是否不为0
                        ' Non-zero values take the grouping setting, so with intSysDataGroup 0 the
                        ' mask starts as "#,##0.".
                        If G_RegInfo.intSysDataGroup = 1 Then
                            StrZero = "0."
                        ElseIf G_RegInfo.intSysDataGroup = 0 Then
                            StrZero = "#,##0."
                        End If

                        If drfld("FDForSubTotal") IsNot DBNull.Value Then
                            If drfld("FDForSubTotal") = 1 OrElse drfld("FDAnalysisUsed") = 4099 Then  '年计算合计
                                If G_RegInfo.intSysDotZero = 0 Then
                                    ' bInt forces the integer path even when decimals are
                                    ' configured. For example, with grouping on and 3 digits, bInt
                                    ' = False gives "#,##0.000", while bInt = True gives "#,##0.".
                                    If Not bInt AndAlso Trim(drfld("FDDigitsOfDecimal")) > 0 Then
                                        For iTemp = 1 To CInt(Trim(drfld("FDDigitsOfDecimal")))

                                            StrZero = StrZero & "0"

                                        Next iTemp

                                        fldreport.Format = StrZero
                                    Else
                                        If CInteger(drfld("FDDigitsOfDecimal"), 0) = -1 Then
                                            StrZero = StrZero & "######"
                                        End If
                                        fldreport.Format = StrZero
                                    End If
                                Else

                                    ' The optional-digit path ignores bInt, so decimals still
                                    ' appear here when FDDigitsOfDecimal is positive.
                                    If Trim(drfld("FDDigitsOfDecimal")) > 0 Then
                                        For iTemp = 1 To CInt(Trim(drfld("FDDigitsOfDecimal")))

                                            StrZero = StrZero & "#"

                                        Next iTemp


                                        fldreport.Format = StrZero
                                    Else
                                        If CInteger(drfld("FDDigitsOfDecimal"), 0) = -1 Then
                                            StrZero = StrZero & "######"
                                        End If
                                        fldreport.Format = StrZero
                                    End If

                                End If
                            Else
                                '不是年合计单元格
                            End If
                        End If

                    End If
                End If
            End If
        End If
    End Sub


    Private Sub frmRptChild_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Widths are refreshed on activation only when the last toolbar action was BAR2_BTN_ROW;
        ' the window is always restored to Normal.
        If m_intBtnClick = BAR2_BTN_ROW Then
            WidthRefresh()
        End If

        Me.WindowState = System.Windows.Forms.FormWindowState.Normal


    End Sub

    Private Sub c1rMainReport_EndReport(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1rMainReport.EndReport
        ' Clears the rendering flag and progress state that the StartReport handler set.
        m_blnPPVISRendering = False
        G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
    End Sub

    Private Sub c1rMainReport_StartReport(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1rMainReport.StartReport
        Dim arrPrintTblsInfo() As String
        Dim iCurTblRowBeg As Integer
        Dim iCurTblRowEnd As Integer
        Dim iCurTblBeginPage As Integer

        ' These are set before the background-print exit below, so EndReport always has a matching
        ' state to clear.
        m_blnPPVISRendering = True
        G_MainForm.m_ProgressBarRaiser = PGBRAISER_RENDERINGPAGES
        If m_blnPrintTask = True Then           '标志后台打印,避免报表渲染事件中的主控件访问   ***20080313
            Exit Sub
        End If

        Dim STRCommonText As String

        ' Page narrowing applies only to report type 1 with table type 2 and to report type 3 with
        ' table type 1.
        If (m_ReportType = 1 And m_TBType = 2) Or (m_ReportType = 3 And m_TBType = 1) Then
            If m_CllPrintTblsInfo IsNot Nothing Then
                If m_DataViewUsed IsNot Nothing Then
                    ' m_CllPrintTblsInfo maps a table UID to a comma-separated list of begin
                    ' pages, read at position m_PageNo - 1.
                    arrPrintTblsInfo = m_CllPrintTblsInfo.Item(m_TBUID.ToString).ToString.Split(",")

                    If arrPrintTblsInfo.Length > 0 Then
                        iCurTblBeginPage = CInt(arrPrintTblsInfo(m_PageNo - 1))
                    End If

                    ' The filter is cleared first so the index arithmetic below refers to the full
                    ' view.
                    m_DataViewUsed.RowFilter = ""

                    iCurTblRowBeg = G_RegInfo.intSysPageRange
                    ' Index of the first row on the begin page: with a range of 20 and begin page
                    ' 3 it is 40. That row's number becomes the filter's lower bound.
                    iCurTblRowEnd = iCurTblRowBeg * (iCurTblBeginPage - 1)

                    If m_ReportType = 1 Then
                        iCurTblRowEnd = CInt(m_DataViewUsed(iCurTblRowEnd)("COSRowNo"))    '小于下限行号之前的最大行号
                    Else
                        iCurTblRowEnd = CInt(m_DataViewUsed(iCurTblRowEnd)("RowNo"))
                    End If

                    ' Upper-bound index: range × begin page, doubled for two-page layout, minus 1
                    ' below. With 20 and page 3 that is index 59, or 119 in two-page mode.
                    If m_blnTowPage Then
                        iCurTblRowBeg = iCurTblRowBeg * iCurTblBeginPage * 2
                    Else
                        iCurTblRowBeg = iCurTblRowBeg * iCurTblBeginPage
                    End If
                    '大于或等于上限行号之后的最小行号(最后必须加一页余量的行)
                    If m_ReportType = 1 Then
                        iCurTblRowBeg = CInt(m_DataViewUsed(iCurTblRowBeg - 1)("COSRowNo"))
                    Else
                        iCurTblRowBeg = CInt(m_DataViewUsed(iCurTblRowBeg - 1)("RowNo"))
                    End If
                    ' On the table's last page the upper bound becomes TMP_NEW_ROWNO16, so rows
                    ' beyond the computed index are still included.
                    If m_PageNo = m_intCurTblPageAll Then
                        iCurTblRowBeg = TMP_NEW_ROWNO16
                    End If

                    If m_ReportType = 1 Then
                        ' Both bounds are inclusive and are row-number values, not view indexes.
                        m_DataViewUsed.RowFilter = String.Format("{0} >= {1} AND {0} <= {2}", "COSRowNo", iCurTblRowEnd, iCurTblRowBeg)
                    Else
                        m_DataViewUsed.RowFilter = String.Format("{0} >= {1} AND {0} <= {2}", "RowNo", iCurTblRowEnd, iCurTblRowBeg)
                    End If

                    With c1rMainReport.DataSource
                        ' The report is rebound to the narrowed view so only this page's rows
                        ' render.
                        .Recordset = m_DataViewUsed
                    End With
                End If
            End If
        End If

        Dim strTBname As String

        ' The "SJ_" prefix is dropped from the table name in the status text.
        strTBname = m_TBName.Replace("SJ_", "")
        ' For report type 3 and above no text is built, so the status label is set to Nothing.
        If m_ReportType < 3 Then
            STRCommonText = String.Format("正在预览'{0}'的第{1}页(共{2}页)", strTBname, m_PageNo, m_intCurTblPageAll)
        Else
        End If

        G_MainForm.lblStatus2.Text = STRCommonText
        G_MainForm.lblStatus2.Refresh()
    End Sub

    Private Sub c1rMainReport_StartPage(ByVal sender As Object, ByVal e As C1.Win.C1Report.ReportEventArgs) Handles c1rMainReport.StartPage
        If m_ReportType = 1 Then        '1为固定资产报表2为无形资产摊销3为流动资金估算\

        Else

        End If
    End Sub

    '20080402添加-----------------------------------------------------------------------------------------------
    '格式化报表字段格式

    '-------------用字符串表达式表达Format函数的格式参数
    Private Function FormatField(ByVal intDot As Integer) As String
        Dim strTemp As String
        Dim iCount As Integer
        ' Same masks as ZeroAfterDot but with intDot decimals. For example, group 1 with dot-zero
        ' 0 and intDot 2 gives "0.00", and intDot 0 gives "0.".
        If G_RegInfo.intSysDataGroup = 1 Then
            strTemp = "0."
        ElseIf G_RegInfo.intSysDataGroup = 0 Then
            strTemp = "#,##0."
        End If

        If G_RegInfo.intSysDotZero = 0 Then
            For iCount = 1 To intDot
                strTemp = strTemp & "0"
            Next
        Else
            For iCount = 1 To intDot
                strTemp = strTemp & "#"
            Next
        End If
        Return strTemp
    End Function
    '------------------------------------------------------------------------------------------------------

    '单个报表打印用,生成新的线程
    ' ----------------------------------------------------------------------------
    ' MODIFY:  2007-12-13
    ' PURPOSE: 生成新的线程,便于取消打印按钮响应, 只用于单个报表打印
    ' ----------------------------------------------------------------------------
    Public Sub NewfrmCancelPrint()
        ' Public entry point; all the thread and cancel-form setup happens in NewThread.
        NewThread()

    End Sub     'new frmCancelPrint
    Private Sub NewThread()
        Dim thrdPrint As Threading.Thread
        Dim strPrinterName As String

        ' The worker thread runs PrintAllReports. The printer name is read here on the calling
        ' thread and passed to the cancel form.
        thrdPrint = New Threading.Thread(AddressOf PrintAllReports)
        strPrinterName = c1rMainReport.Document.PrinterSettings.PrinterName
        ' The cancel form is created only when none exists yet; it receives this form, the thread
        ' and the printer name.
        If m_formCancelPrint Is Nothing Then
            m_formCancelPrint = New frmCancelPrint(Me, thrdPrint, strPrinterName)
        End If
        ' The thread is started only after the cancel form holds a reference to it.
        thrdPrint.Start()

    End Sub     'new thread
    Private Sub ToPrint()
        '******************************************************************************
        '2007-7-11 
        If m_PC Is Nothing Then
            m_PC = New MyPrintController
        End If
        '2007-7-11 
        '******************************************************************************
        c1rMainReport.Document.PrintController = m_PC

        c1rMainReport.Document.Print()

    End Sub     'ToPrint

End Class
