' Builds a two-sided balance-sheet DataTable from the project tables in G_DataSet, and handles
' several main-menu commands. Each builder looks up column names in the TableInf and FieldInf
' metadata by their FDAnalysisUsed tag. It then finds the asset-total and liability-total rows of
' the 表2 table by their label text. Assets fill the left columns; the right columns get the 表2
' liability rows, then the rows of the TBAdjustType 3 table, then a combined total. Format_Num
' cleans label cells and ChkDBNUll cleans numeric cells. The menu handlers show modal dialogs,
' save or discard FieldInf edits after system settings, and start or refocus a single calculator
' process.
Option Strict Off
Option Explicit On

Imports System.Diagnostics
Imports System.IO
Imports System.data.OleDb
Imports System.Runtime.InteropServices


Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills dtAssert_Debt with one row per printed line and returns that line count. The
    ''' unprefixed columns hold assets; the columns whose names start with a space hold liabilities
    ''' and the rows that follow them. A TableInf row with TBAdjustType 3 and a row named 表2 must
    ''' exist, because each lookup reads tblStruct(0) or FieldStruct(0) without checking.
    ''' </summary>
    Private Function RederAstDpt(ByRef dtAssert_Debt As DataTable) As Integer
        Dim i, j, AstRows, DebtRows, rows As Integer

        Dim rowAssert_Debt As DataRow
        Dim rowField As DataRow
        Dim sqlTBUIDStr As String
        Dim tblStruct() As DataRow
        Dim FieldStruct() As DataRow

        Dim dvAst As DataView
        Dim dvDebt As DataView
        Dim strSubjectField As String
        Dim strAstId As String

        dtAssert_Debt.TableName = "资产负债表"
        ' The column set depends on m_Model_Type, and must be created before any row is filled by
        ' name below.
        If m_Model_Type = 3 Then
            AddAssert_Debt_new(dtAssert_Debt)
        Else
            AddAssert_Debt(dtAssert_Debt)
        End If

        Dim strNonSubject_Field As String
        Dim strBeginValue_Field As String
        Dim strEndValue_Field As String
        Dim strAstNonSubject_Field As String
        Dim strAstBeginValue_Field As String
        Dim strAstEndValue_Field As String

        Dim strTBUName As String
        ' Every row is checked, so if several tables have TBAdjustType 3, the last one in TableInf
        ' order is used. If none has it, strTBUName stays Nothing, the Select below matches
        ' nothing, and tblStruct(0) throws.
        For Each rowField In G_DataSet.Tables("TableInf").Rows
            If rowField("TBAdjustType") = 3 Then
                strTBUName = Trim(CStr(rowField("TBUName")))
            End If
        Next

        '表底稿明细帐到TBU名称找到TBUID
        tblStruct = G_DataSet.Tables("TableInf").Select("TBUName= '" & strTBUName & "'")
        sqlTBUIDStr = GetGuidString(tblStruct(0)("TBUID"))
        strSubjectField = "TBUID = '" & sqlTBUIDStr & "'"

        FieldStruct = G_DataSet.Tables("FieldInf").Select(strSubjectField)

        Dim objAnalysisUsed As Object

        ' Each FieldInf field of that table is mapped by its FDAnalysisUsed tag. A tag that no
        ' field carries leaves its variable Nothing. The field tagged 上年数 is what later fills the
        ' right-hand 科目名称 cells.
        For i = 0 To FieldStruct.Length - 1
            objAnalysisUsed = FieldStruct(i)("FDAnalysisUsed")
            Select Case objAnalysisUsed
                Case AnalysisUsed.上年数
                    strBeginValue_Field = RTrim(CStr(FieldStruct(i)("FDName")))
                Case AnalysisUsed.期末数
                    strNonSubject_Field = RTrim(CStr(FieldStruct(i)("FDName")))
                Case AnalysisUsed.调整后帐面值
                    strEndValue_Field = RTrim(CStr(FieldStruct(i)("FDName")))
            End Select
        Next

        tblStruct = G_DataSet.Tables("TableInf").Select("TBUName= '表2'")
        sqlTBUIDStr = GetGuidString(tblStruct(0)("TBUID"))

        strSubjectField = "TBUID = '" & sqlTBUIDStr & "'"
        FieldStruct = G_DataSet.Tables("FieldInf").Select(strSubjectField)

        ' The same tag-to-field mapping for 表2. These names read the dvAst rows, which include
        ' both the asset rows and the liability rows.
        For i = 0 To FieldStruct.Length - 1
            objAnalysisUsed = FieldStruct(i)("FDAnalysisUsed")


            Select Case objAnalysisUsed


                Case AnalysisUsed.上年数
                    strAstBeginValue_Field = RTrim(CStr(FieldStruct(i)("FDName")))
                Case AnalysisUsed.期末数
                    strAstNonSubject_Field = RTrim(CStr(FieldStruct(i)("FDName")))
                Case AnalysisUsed.调整后帐面值
                    strAstEndValue_Field = RTrim(CStr(FieldStruct(i)("FDName")))
            End Select
        Next


        ' In model type 3, 调整后账面值 is filled from the same 期末数 field as 账面价值.
        If m_Model_Type = 3 Then
            strEndValue_Field = strNonSubject_Field
            strAstEndValue_Field = strAstNonSubject_Field
        End If

        tblStruct = G_DataSet.Tables("TableInf").Select("TBUName= '表2'")
        sqlTBUIDStr = GetGuidString(tblStruct(0)("TBUID"))

        ' The 表2 field whose FDDisplayNo is '1' holds the row label text that is searched for the
        ' total rows.
        strSubjectField = "TBUID = '" & sqlTBUIDStr & "' And FDDisplayNo = '1'"
        FieldStruct = G_DataSet.Tables("FieldInf").Select(strSubjectField)

        strSubjectField = Trim(CStr(FieldStruct(0)("FDName")))
        dvAst = New DataView(G_DataSet.Tables(CONST_STR_T2))
        dvAst.Sort = "COSRowNo"

        ' AstRows and DebtRows are 1-based positions in COSRowNo order, and the last match wins.
        ' For example, with "资产总计" at index 29 and "负债总计" at index 49, AstRows=30 and DebtRows=50.
        ' If a label is never found, its count stays 0.
        For i = 0 To dvAst.Count - 1
            strAstId = CStr(dvAst.Item(i).Item(strSubjectField))
            '赋值
            If strAstId.IndexOf("资产总计") >= 0 Then
                AstRows = i + 1
            End If
            If strAstId.IndexOf("负债总计") >= 0 Then
                DebtRows = i + 1
            End If
        Next

        ' The TBAdjustType 3 table, in COSRowNo order. Its last row is printed first on the right,
        ' before the others.
        dvDebt = New DataView(G_DataSet.Tables(strTBUName))
        dvDebt.Sort = "COSRowNo"

        '获取资产负债表的行数
        If AstRows * 2 >= DebtRows + dvDebt.Count + 1 Then
            rows = AstRows

            ' Case one: the asset side is at least as long, so each line shows asset row i on the
            ' left.
            For i = 0 To rows - 1
                rowAssert_Debt = dtAssert_Debt.NewRow
                rowAssert_Debt("序号") = i + 1

                rowAssert_Debt("科目名称") = Format_Num(CString(dvAst.Item(i).Item(strAstBeginValue_Field), ""))
                rowAssert_Debt("账面价值") = ChkDBNUll(dvAst.Item(i).Item(strAstNonSubject_Field))
                rowAssert_Debt("调整后账面值") = ChkDBNUll(dvAst.Item(i).Item(strAstEndValue_Field))

                ' Right-side line i shows 表2 row i+rows, which is a liability row, until the 负债总计
                ' row (index DebtRows-1) has been placed. The right-hand 序号 continues from rows+1.
                If i + 1 + rows <= DebtRows Then
                    rowAssert_Debt(" 序号") = i + 1 + rows
                    ' Any exception while reading this liability row is swallowed, so the
                    ' right-side cells of that line stay unset.
                    Try
                        rowAssert_Debt(" 科目名称") = Format_Num(CString(dvAst.Item(i + rows).Item(strAstBeginValue_Field), ""))
                        rowAssert_Debt(" 账面价值") = ChkDBNUll(dvAst.Item(i + rows).Item(strAstNonSubject_Field))
                        rowAssert_Debt(" 调整后账面值") = ChkDBNUll(dvAst.Item(i + rows).Item(strAstEndValue_Field))
                    Catch ex As Exception

                    End Try
                ElseIf i + 1 + rows > DebtRows Then
                    rowAssert_Debt(" 序号") = i + 1 + rows


                    ' j is the 1-based offset past the liability total. With the numbers above,
                    ' i=20 gives j=1, which places the last dvDebt row. Then i=21..25 give j=2..6,
                    ' which place dvDebt rows 0..4. Later values of j fail the Count-1 test and
                    ' leave the line blank.
                    j = i + 1 + rows - DebtRows
                    If j = 1 Then
                        j = dvDebt.Count - 1
                        rowAssert_Debt(" 科目名称") = dvDebt.Item(j)(strBeginValue_Field)
                        rowAssert_Debt(" 账面价值") = ChkDBNUll(dvDebt.Item(j)(strNonSubject_Field))
                        rowAssert_Debt(" 调整后账面值") = ChkDBNUll(dvDebt.Item(j)(strEndValue_Field))
                    ElseIf j >= 2 Then
                        If j - 2 < dvDebt.Count - 1 Then
                            rowAssert_Debt(" 科目名称") = dvDebt.Item(j - 2)(strBeginValue_Field)
                            rowAssert_Debt(" 账面价值") = ChkDBNUll(dvDebt.Item(j - 2)(strNonSubject_Field))
                            rowAssert_Debt(" 调整后账面值") = ChkDBNUll(dvDebt.Item(j - 2)(strEndValue_Field))
                        End If
                    End If
                    ' The final line is always overwritten with the combined total: the 负债总计 row's
                    ' value plus the last dvDebt row's value, with blanks read as 0 by CDouble.
                    If i + 1 = rows Then
                        rowAssert_Debt(" 科目名称") = "负债及所有者权益总计"
                        rowAssert_Debt(" 账面价值") = CDouble(dvAst.Item(DebtRows - 1)(strAstNonSubject_Field), 0) + CDouble(dvDebt.Item(dvDebt.Count - 1)(strNonSubject_Field), 0)
                        rowAssert_Debt(" 调整后账面值") = CDouble(dvAst.Item(DebtRows - 1)(strAstEndValue_Field), 0) + CDouble(dvDebt.Item(dvDebt.Count - 1)(strEndValue_Field), 0)
                    End If


                End If
                dtAssert_Debt.Rows.Add(rowAssert_Debt)

            Next
        Else
            ' Case two: the right side is longer. For example, AstRows=20, DebtRows=50 and Count=6
            ' give rows=37. That is 30 liability lines, 1 moved last dvDebt row, 5 remaining
            ' dvDebt rows and the total line.
            rows = DebtRows + dvDebt.Count + 1 - AstRows
            For i = 0 To rows - 1
                rowAssert_Debt = dtAssert_Debt.NewRow
                rowAssert_Debt("序号") = i + 1

                ' Asset rows are placed except the asset total, so the left column has blank lines
                ' between the last asset and the bottom line.
                If i + 1 < AstRows Then
                    rowAssert_Debt("科目名称") = Format_Num(CString(dvAst.Item(i).Item(strAstBeginValue_Field), ""))
                    rowAssert_Debt("账面价值") = ChkDBNUll(dvAst.Item(i).Item(strAstNonSubject_Field))
                    rowAssert_Debt("调整后账面值") = ChkDBNUll(dvAst.Item(i).Item(strAstEndValue_Field))
                ElseIf i + 1 = rows Then
                    rowAssert_Debt("科目名称") = Format_Num(CString(dvAst.Item(AstRows - 1).Item(strAstBeginValue_Field), ""))
                    rowAssert_Debt("账面价值") = ChkDBNUll(dvAst.Item(AstRows - 1).Item(strAstNonSubject_Field))
                    rowAssert_Debt("调整后账面值") = ChkDBNUll(dvAst.Item(AstRows - 1).Item(strAstEndValue_Field))
                End If

                ' The right-hand numbering here starts at rows+1, not at AstRows+1.
                rowAssert_Debt(" 序号") = i + 1 + rows
                ' The offset here is AstRows, not rows. With the example above, i=0..29 place 表2
                ' rows 20..49, and i=30 gives j=1.
                If i + 1 + AstRows <= DebtRows Then
                    rowAssert_Debt(" 科目名称") = Format_Num(CString(dvAst.Item(i + AstRows).Item(strAstBeginValue_Field), ""))
                    rowAssert_Debt(" 账面价值") = ChkDBNUll(dvAst.Item(i + AstRows).Item(strAstNonSubject_Field))
                    rowAssert_Debt(" 调整后账面值") = ChkDBNUll(dvAst.Item(i + AstRows).Item(strAstEndValue_Field))
                Else
                    j = i + 1 + AstRows - DebtRows
                    If j = 1 Then
                        j = dvDebt.Count - 1
                        rowAssert_Debt(" 科目名称") = dvDebt.Item(j)(strBeginValue_Field)
                        rowAssert_Debt(" 账面价值") = ChkDBNUll(dvDebt.Item(j)(strNonSubject_Field))
                        rowAssert_Debt(" 调整后账面值") = ChkDBNUll(dvDebt.Item(j)(strEndValue_Field))
                    ElseIf j >= 2 Then
                        If j - 2 < dvDebt.Count - 1 Then
                            rowAssert_Debt(" 科目名称") = dvDebt.Item(j - 2)(strBeginValue_Field)
                            rowAssert_Debt(" 账面价值") = ChkDBNUll(dvDebt.Item(j - 2)(strNonSubject_Field))
                            rowAssert_Debt(" 调整后账面值") = ChkDBNUll(dvDebt.Item(j - 2)(strEndValue_Field))
                        End If
                    End If

                    If i + 1 = rows Then
                        rowAssert_Debt(" 科目名称") = "负债及所有者权益总计"
                        rowAssert_Debt(" 账面价值") = CDouble(dvAst.Item(DebtRows - 1)(strAstNonSubject_Field), 0) + CDouble(dvDebt.Item(dvDebt.Count - 1)(strNonSubject_Field), 0)
                        rowAssert_Debt(" 调整后账面值") = CDouble(dvAst.Item(DebtRows - 1)(strAstEndValue_Field), 0) + CDouble(dvDebt.Item(dvDebt.Count - 1)(strEndValue_Field), 0)
                    End If

                End If
                dtAssert_Debt.Rows.Add(rowAssert_Debt)
            Next
        End If

        ' The caller gets the number of lines added to dtAssert_Debt.
        Return rows
    End Function

    ''' <summary>
    ''' Strips a numbering prefix that ends in "、" only when the label splits into exactly two
    ''' parts. For example, "一、流动资产" becomes "流动资产", while "1、2、3" and a label with no "、" come back
    ''' unchanged. An empty string is returned as is.
    ''' </summary>
    Private Function Format_Num(ByRef strName As String) As String
        Dim strValue() As String
        If strName = "" Then
            Format_Num = strName
            Exit Function
        End If
        strValue = strName.Split("、"c)
        If strValue.Length = 2 Then
            Return strValue(1)
        Else
            Return strName
        End If
    End Function
    ''' <summary>
    ''' The same layout as RederAstDpt, but only the 账面价值 value column is filled. The
    ''' AddAssert_Debt_new column set is always used, and no 调整后帐面值 field is looked up.
    ''' </summary>
    Private Function RederAstDpt_new(ByRef dtAssert_Debt As DataTable) As Integer
        Dim i, j, AstRows, DebtRows, rows As Integer

        Dim rowAssert_Debt As DataRow
        Dim rowField As DataRow
        Dim sqlTBUIDStr As String
        Dim tblStruct() As DataRow
        Dim FieldStruct() As DataRow

        Dim dvAst As DataView
        Dim dvDebt As DataView
        Dim strSubjectField As String
        Dim strAstId As String

        dtAssert_Debt.TableName = "资产负债表"

        AddAssert_Debt_new(dtAssert_Debt)

        Dim strTBUName As String
        For Each rowField In G_DataSet.Tables("TableInf").Rows
            If rowField("TBAdjustType") = 3 Then
                strTBUName = Trim(CStr(rowField("TBUName")))
            End If
        Next

        '表底稿明细帐到TBU名称找到TBUID
        tblStruct = G_DataSet.Tables("TableInf").Select("TBUName= '" & strTBUName & "'")
        sqlTBUIDStr = GetGuidString(tblStruct(0)("TBUID"))
        strSubjectField = "TBUID = '" & sqlTBUIDStr & "'"

        FieldStruct = G_DataSet.Tables("FieldInf").Select(strSubjectField)

        Dim objAnalysisUsed As Object
        Dim strNonSubject_Field As String
        Dim strBeginValue_Field As String
        Dim strAstNonSubject_Field As String
        Dim strAstBeginValue_Field As String
        ' Only the 上年数 and 期末数 tags are mapped here; a field with any other tag is ignored.
        For i = 0 To FieldStruct.Length - 1
            objAnalysisUsed = FieldStruct(i)("FDAnalysisUsed")
            Select Case objAnalysisUsed
                Case AnalysisUsed.上年数
                    strBeginValue_Field = RTrim(CStr(FieldStruct(i)("FDName")))
                Case AnalysisUsed.期末数
                    strNonSubject_Field = RTrim(CStr(FieldStruct(i)("FDName")))
            End Select
        Next

        tblStruct = G_DataSet.Tables("TableInf").Select("TBUName= '表2'")
        sqlTBUIDStr = GetGuidString(tblStruct(0)("TBUID"))

        strSubjectField = "TBUID = '" & sqlTBUIDStr & "'"
        FieldStruct = G_DataSet.Tables("FieldInf").Select(strSubjectField)

        For i = 0 To FieldStruct.Length - 1
            objAnalysisUsed = FieldStruct(i)("FDAnalysisUsed")


            Select Case objAnalysisUsed

                Case AnalysisUsed.上年数
                    strAstBeginValue_Field = RTrim(CStr(FieldStruct(i)("FDName")))
                Case AnalysisUsed.期末数
                    strAstNonSubject_Field = RTrim(CStr(FieldStruct(i)("FDName")))
            End Select
        Next


        tblStruct = G_DataSet.Tables("TableInf").Select("TBUName= '表2'")
        sqlTBUIDStr = GetGuidString(tblStruct(0)("TBUID"))

        strSubjectField = "TBUID = '" & sqlTBUIDStr & "' And FDDisplayNo = '1'"
        FieldStruct = G_DataSet.Tables("FieldInf").Select(strSubjectField)

        strSubjectField = Trim(CStr(FieldStruct(0)("FDName")))


        dvAst = New DataView(G_DataSet.Tables(CONST_STR_T2))


        dvAst.Sort = "COSRowNo"

        For i = 0 To dvAst.Count - 1
            strAstId = CStr(dvAst.Item(i).Item(strSubjectField))
            '赋值
            If strAstId.IndexOf("资产总计") >= 0 Then
                AstRows = i + 1
            End If
            If strAstId.IndexOf("负债总计") >= 0 Then
                DebtRows = i + 1
            End If
        Next
        dvDebt = New DataView(G_DataSet.Tables(strTBUName))
        dvDebt.Sort = "COSRowNo"

        '获取资产负债表的行数
        If AstRows * 2 >= DebtRows + dvDebt.Count + 1 Then
            rows = AstRows

            For i = 0 To rows - 1
                rowAssert_Debt = dtAssert_Debt.NewRow
                rowAssert_Debt("序号") = i + 1

                rowAssert_Debt("科目名称") = Format_Num(CString(dvAst.Item(i).Item(strAstBeginValue_Field), ""))
                rowAssert_Debt("账面价值") = ChkDBNUll(dvAst.Item(i).Item(strAstNonSubject_Field))

                If i + 1 + rows <= DebtRows Then
                    rowAssert_Debt(" 序号") = i + 1 + rows
                    Try
                        rowAssert_Debt(" 科目名称") = Format_Num(CString(dvAst.Item(i + rows).Item(strAstBeginValue_Field), ""))
                        rowAssert_Debt(" 账面价值") = ChkDBNUll(dvAst.Item(i + rows).Item(strAstNonSubject_Field))
                    Catch ex As Exception

                    End Try
                ElseIf i + 1 + rows > DebtRows Then
                    rowAssert_Debt(" 序号") = i + 1 + rows


                    ' j=1 places the last dvDebt row; then j=2 onward places dvDebt rows
                    ' 0..Count-2 in order.
                    j = i + 1 + rows - DebtRows
                    If j = 1 Then
                        j = dvDebt.Count - 1
                        rowAssert_Debt(" 科目名称") = dvDebt.Item(j)(strBeginValue_Field)
                        rowAssert_Debt(" 账面价值") = ChkDBNUll(dvDebt.Item(j)(strNonSubject_Field))
                    ElseIf j >= 2 Then
                        If j - 2 < dvDebt.Count - 1 Then
                            rowAssert_Debt(" 科目名称") = dvDebt.Item(j - 2)(strBeginValue_Field)
                            rowAssert_Debt(" 账面价值") = ChkDBNUll(dvDebt.Item(j - 2)(strNonSubject_Field))
                        End If
                    End If
                    ' The last line's right side is replaced by the sum of the 负债总计 value and the
                    ' last dvDebt row's 期末数 value.
                    If i + 1 = rows Then
                        rowAssert_Debt(" 科目名称") = "负债及所有者权益总计"
                        rowAssert_Debt(" 账面价值") = CDouble(dvAst.Item(DebtRows - 1)(strAstNonSubject_Field), 0) + CDouble(dvDebt.Item(dvDebt.Count - 1)(strNonSubject_Field), 0)
                    End If


                End If
                dtAssert_Debt.Rows.Add(rowAssert_Debt)

            Next
        Else
            ' The line count is the liability lines, plus the dvDebt rows, plus one total line,
            ' counted from the asset total onward.
            rows = DebtRows + dvDebt.Count + 1 - AstRows
            For i = 0 To rows - 1
                rowAssert_Debt = dtAssert_Debt.NewRow
                rowAssert_Debt("序号") = i + 1

                If i + 1 < AstRows Then
                    rowAssert_Debt("科目名称") = Format_Num(CString(dvAst.Item(i).Item(strAstBeginValue_Field), ""))
                    rowAssert_Debt("账面价值") = ChkDBNUll(dvAst.Item(i).Item(strAstNonSubject_Field))
                ElseIf i + 1 = rows Then
                    rowAssert_Debt("科目名称") = Format_Num(CString(dvAst.Item(AstRows - 1).Item(strAstBeginValue_Field), ""))
                    rowAssert_Debt("账面价值") = ChkDBNUll(dvAst.Item(AstRows - 1).Item(strAstNonSubject_Field))
                End If

                rowAssert_Debt(" 序号") = i + 1 + rows
                If i + 1 + AstRows <= DebtRows Then
                    rowAssert_Debt(" 科目名称") = Format_Num(CString(dvAst.Item(i + AstRows).Item(strAstBeginValue_Field), ""))
                    rowAssert_Debt(" 账面价值") = ChkDBNUll(dvAst.Item(i + AstRows).Item(strAstNonSubject_Field))
                Else
                    j = i + 1 + AstRows - DebtRows
                    If j = 1 Then
                        j = dvDebt.Count - 1
                        rowAssert_Debt(" 科目名称") = dvDebt.Item(j)(strBeginValue_Field)
                        rowAssert_Debt(" 账面价值") = ChkDBNUll(dvDebt.Item(j)(strNonSubject_Field))
                    ElseIf j >= 2 Then
                        If j - 2 < dvDebt.Count - 1 Then
                            rowAssert_Debt(" 科目名称") = dvDebt.Item(j - 2)(strBeginValue_Field)
                            rowAssert_Debt(" 账面价值") = ChkDBNUll(dvDebt.Item(j - 2)(strNonSubject_Field))
                        End If
                    End If

                    ' This overwrite happens after the dvDebt placement, so the total replaces
                    ' whatever that step wrote on the final line.
                    If i + 1 = rows Then
                        rowAssert_Debt(" 科目名称") = "负债及所有者权益总计"
                        rowAssert_Debt(" 账面价值") = CDouble(dvAst.Item(DebtRows - 1)(strAstNonSubject_Field), 0) + CDouble(dvDebt.Item(dvDebt.Count - 1)(strNonSubject_Field), 0)
                    End If

                End If
                dtAssert_Debt.Rows.Add(rowAssert_Debt)
            Next
        End If

        Return rows
    End Function

    ''' <summary>
    ''' Turns a cell value into a Double. When G_RegInfo.intSysZero is set, a DBNull becomes 0
    ''' directly. Every other value, and every value when the flag is clear, is converted by CDouble
    ''' with 0 as its second argument.
    ''' </summary>
    Private Function ChkDBNUll(ByVal objTemp As Object) As Double


        If G_RegInfo.intSysZero Then
            If objTemp Is System.DBNull.Value Then
                ChkDBNUll = 0
            Else
                ChkDBNUll = CDouble(objTemp, 0)
            End If
        Else
            ChkDBNUll = CDouble(objTemp, 0)
        End If
    End Function

    Private Sub mnuProtectPrj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProtectPrj.Click
        ' The lock dialog is modal, so the form is disposed only after the user closes it.
        Dim dlg As New frmSysLock

        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub mnuPersonInf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPersonInf.Click
        Call CreateChildForm(4, Nothing, 0, 0, 0, False, False, True)
    End Sub

    ''' <summary>
    ''' After a system-settings dialog, decides what happens to the FieldInf table. On OK with a
    ''' project open, pending FieldInf changes are saved to the project file. On any other result,
    ''' the dialog's edits to FieldInf are rolled back.
    ''' </summary>
    Private Sub mnuSystemSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSystemSet.Click
        Dim dlg As New frmSystemSetting
        Dim result As System.Windows.Forms.DialogResult
        result = dlg.ShowDialog
        If result = DialogResult.OK Then
            If G_ProjectFileName <> "" Then
                If G_DataSet.Tables("FieldInf").GetChanges Is Nothing Then

                Else
                    ' Changes are accepted only when SavePrj returns 0, so a failed save leaves
                    ' them pending for a later save or rollback.
                    If SavePrj(G_ProjectFileName, G_DataSet.Tables("FieldInf")) = 0 Then
                        G_DataSet.Tables("FieldInf").AcceptChanges()
                    End If
                End If

            End If
        Else
            If G_ProjectFileName <> "" Then
                ' RejectChanges restores FieldInf to the state of its last AcceptChanges,
                ' discarding whatever the dialog wrote.
                G_DataSet.Tables("FieldInf").RejectChanges()
            End If
        End If
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub mnuSysInfInOut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSysInfInOut.Click
        Dim bolCancel, bolOK As Boolean
        Dim result As MsgBoxResult
        Dim dlg As frmSysInExport
        ' The import/export dialog needs the project closed. With a project open, answering No
        ' leaves bolOK False, so nothing is shown.
        If G_ProjectFileName <> "" Then
            result = MsgBox("需要关闭项目后进入系统信息导入导出，按'是'将关闭当前项目，是否继续？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSGTITLE_ZCPG)
        End If
        bolOK = False
        If G_ProjectFileName <> "" Then
            If result = MsgBoxResult.Yes Then
                PromptUser_ClosePrj(bolCancel, False)
                ' PromptUser_ClosePrj can still cancel, for example while asking about unsaved
                ' work; the handler then stops without opening the dialog.
                If bolCancel Then
                    Exit Sub
                Else
                    bolOK = True
                End If
            End If
        Else
            bolOK = True
        End If

        If bolOK Then
            ' The main form is repainted before the modal dialog opens, so the area left by the
            ' closed project does not stay stale behind it.
            G_MainForm.Invalidate()
            G_MainForm.Update()

            Me.Cursor = Cursors.WaitCursor
            dlg = New frmSysInExport
            dlg.ShowDialog()
            dlg.Dispose()
        End If
        ' The cursor is reset on every path, including when the dialog was never shown.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' 调用系统计算器
    ''' </summary>
    Private Sub mnuCalcTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCalcTool.Click
        ' The toolbar button is disabled while the process starts and is re-enabled in Finally, so
        ' repeated clicks cannot overlap.
        cmdCalcTool.Enabled = False
        Dim strCalcExePath As String
        Try


            Dim winDir As String = Environment.SystemDirectory
            ' On the Win32Windows platform, calc.exe is looked for in the parent of the system
            ' directory. On NT it is taken from the system directory itself.
            If (Environment.OSVersion.Platform = PlatformID.Win32Windows) Then  '9x
                'windows xp 以上 Process.Start("calc.exe")启动没有问题, 9x 上却有问题, 因此采用此方法.
                winDir = Directory.GetParent(Environment.SystemDirectory).FullName()
            ElseIf (Environment.OSVersion.Platform = PlatformID.Win32NT) Then  'windows nt
            End If
            strCalcExePath = System.IO.Path.Combine(winDir, "calc.exe")
            ' Only one calculator process is kept in m_ProcessCalc. UseShellExecute False starts
            ' the exe directly by its full path, and EnableRaisingEvents lets the Process object
            ' raise its Exited event.
            If m_ProcessCalc Is Nothing Then
                m_ProcessCalc = New Process
                m_ProcessCalc.EnableRaisingEvents = True
                m_ProcessCalc.StartInfo.FileName = strCalcExePath
                m_ProcessCalc.StartInfo.UseShellExecute = False
                m_ProcessCalc.StartInfo.ErrorDialog = False
                m_ProcessCalc.Start()
            Else
                Try
                    ' A later click brings the existing calculator to the front. An
                    ' ArgumentException from AppActivate, for example when no process with that Id
                    ' is running, is ignored.
                    AppActivate(m_ProcessCalc.Id)
                Catch exp As ArgumentException
                End Try
            End If
        Catch er As System.IO.FileNotFoundException
            MessageBox.Show(er.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On a failed start, the Process object is disposed and cleared, so the next click
            ' creates a fresh one.
            If Not m_ProcessCalc Is Nothing Then
                m_ProcessCalc.Dispose()
                m_ProcessCalc = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, MSGTITLE_ZCPG, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not m_ProcessCalc Is Nothing Then
                m_ProcessCalc.Dispose()
                m_ProcessCalc = Nothing
            End If
        Finally
            ' Runs whether the start succeeded or failed, restoring the cursor and the toolbar
            ' button.
            Me.Cursor = Cursors.Default
            cmdCalcTool.Enabled = True
        End Try
    End Sub
End Class
