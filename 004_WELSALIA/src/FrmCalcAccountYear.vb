''' <summary>
''' Shows an aging breakdown of dated amounts held in m_dZlTmp as of the project's base date
''' ("PIBenchmark"), in the C1CalcZL grid. Load writes the fixed layout: row numbers, six age bands
''' and a total row. Each radio button sets m_iAnylyzeMode and calls AnalysisZL, which recomputes
''' the table. The mode picks which of the two amount rows of m_dZlTmp is summed. AnalysisZL uses
''' GetZL to turn each date into fractional years, then tallies counts, amounts and their percentage
''' shares per band.
''' </summary>
Public Class FrmCalcAccountYear
    Dim m_bClose As Boolean
    Private m_iAnylyzeMode As Integer = 1
    Private m_TBUID As Guid

#Region "Form 生成代码"
    Private Sub FrmCalcAccountYear_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iTmp As Integer
        ' Grid rows 1–7 receive their own index in column 0; row 0 is left as the header.
        For iTmp = 1 To 7
            C1CalcZL.Rows(iTmp).Item(0) = iTmp
        Next

        C1CalcZL.Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        C1CalcZL.Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        ' Columns 2–5 hold counts, percentages and amounts, so they are right-aligned, while the
        ' number and label columns are centred.
        C1CalcZL.Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        C1CalcZL.Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        C1CalcZL.Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        C1CalcZL.Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

        C1CalcZL.Rows(1).Item(1) = "一年以内"
        C1CalcZL.Rows(2).Item(1) = "一年～二年"
        C1CalcZL.Rows(3).Item(1) = "二年～三年"
        C1CalcZL.Rows(4).Item(1) = "三年～四年"
        C1CalcZL.Rows(5).Item(1) = "四年～五年"
        C1CalcZL.Rows(6).Item(1) = "五年以上"
        C1CalcZL.Rows(7).Item(1) = "合   计"

        '根据模版设置可选的帐龄分析模式
        If G_ProjectFileName <> "" Then
            ' Only the first TemplateInf row is read; with this template the second analysis mode
            ' cannot be chosen, so only the amounts in row 1 of m_dZlTmp can be used.
            If Trim(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUName")) = "新准则中评协格式" Then
                Me.RadioButton2.Enabled = False
            End If
        End If

    End Sub
#End Region

    Private Sub BtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' CheckedChanged fires on unchecking as well as checking, and neither handler reads
        ' Checked, so both handlers run when the selection moves.
        m_iAnylyzeMode = 2
        AnalysisZL()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        m_iAnylyzeMode = 1
        AnalysisZL()
    End Sub

    Private Sub AnalysisZL()
        Dim dTmp As Double
        Dim iTmp As Integer
        Dim sTmp As String
        ' The first index is the band, 0–5 for the six age ranges and 6 for the total. The second
        ' index holds the count (0), the count share in percent (1), the summed amount (2) and the
        ' amount share (3). Values are kept as strings and start as Nothing.
        Dim Ret(6, 4) As String     '帐龄分析返回的结果

        ' m_dZlTmp is walked by its second dimension. Row 0 holds a date string, and rows 1 and 2
        ' hold the two alternative amounts. Entries with an empty date are skipped and appear in
        ' no band.
        For iTmp = 0 To UBound(m_dZlTmp, 2)
            sTmp = m_dZlTmp(0, iTmp)
            If sTmp <> "" Then
                ' Each age is measured against the base date in the first INF_ProjectInf row.
                ' GetZL never returns a negative value, so every dated entry falls into exactly
                ' one band.
                dTmp = GetZL(CDate(sTmp), CDate(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIBenchmark")))
                ' The bands are half-open: 1.0 goes to "one to two years", and any value of 5 or
                ' more goes to the last band.
                If dTmp >= 0 And dTmp < 1 Then
                    Ret(0, 0) = CStr(CDbl(Ret(0, 0)) + 1)
                    Ret(6, 0) = CStr(CDbl(Ret(6, 0)) + 1)
                    If m_iAnylyzeMode = 1 Then
                        Ret(0, 2) = CStr(CDouble(Ret(0, 2), 0) + CDouble(m_dZlTmp(1, iTmp), 0))
                    Else
                        Ret(0, 2) = CStr(CDouble(Ret(0, 2), 0) + CDouble(m_dZlTmp(2, iTmp), 0))
                    End If
                ElseIf dTmp >= 1 And dTmp < 2 Then
                    Ret(1, 0) = CStr(CDbl(Ret(1, 0)) + 1)
                    Ret(6, 0) = CStr(CDbl(Ret(6, 0)) + 1)
                    If m_iAnylyzeMode = 1 Then
                        Ret(1, 2) = CStr(CDouble(Ret(1, 2), 0) + CDouble(m_dZlTmp(1, iTmp), 0))
                    Else
                        Ret(1, 2) = CStr(CDouble(Ret(1, 2), 0) + CDouble(m_dZlTmp(2, iTmp), 0))
                    End If
                ElseIf dTmp >= 2 And dTmp < 3 Then
                    Ret(2, 0) = CStr(CDbl(Ret(2, 0)) + 1)
                    Ret(6, 0) = CStr(CDbl(Ret(6, 0)) + 1)
                    If m_iAnylyzeMode = 1 Then
                        Ret(2, 2) = CStr(CDouble(Ret(2, 2), 0) + CDouble(m_dZlTmp(1, iTmp), 0))
                    Else
                        Ret(2, 2) = CStr(CDouble(Ret(2, 2), 0) + CDouble(m_dZlTmp(2, iTmp), 0))
                    End If
                ElseIf dTmp >= 3 And dTmp < 4 Then
                    Ret(3, 0) = CStr(CDbl(Ret(3, 0)) + 1)
                    Ret(6, 0) = CStr(CDbl(Ret(6, 0)) + 1)
                    If m_iAnylyzeMode = 1 Then
                        Ret(3, 2) = CStr(CDouble(Ret(3, 2), 0) + CDouble(m_dZlTmp(1, iTmp), 0))
                    Else
                        Ret(3, 2) = CStr(CDouble(Ret(3, 2), 0) + CDouble(m_dZlTmp(2, iTmp), 0))
                    End If
                ElseIf dTmp >= 4 And dTmp < 5 Then
                    Ret(4, 0) = CStr(CDbl(Ret(4, 0)) + 1)
                    Ret(6, 0) = CStr(CDbl(Ret(6, 0)) + 1)
                    If m_iAnylyzeMode = 1 Then
                        Ret(4, 2) = CStr(CDouble(Ret(4, 2), 0) + CDouble(m_dZlTmp(1, iTmp), 0))
                    Else
                        Ret(4, 2) = CStr(CDouble(Ret(4, 2), 0) + CDouble(m_dZlTmp(2, iTmp), 0))
                    End If
                ElseIf dTmp >= 5 Then
                    Ret(5, 0) = CStr(CDbl(Ret(5, 0)) + 1)
                    Ret(6, 0) = CStr(CDbl(Ret(6, 0)) + 1)
                    If m_iAnylyzeMode = 1 Then
                        Ret(5, 2) = CStr(CDouble(Ret(5, 2), 0) + CDouble(m_dZlTmp(1, iTmp), 0))
                    Else
                        Ret(5, 2) = CStr(CDouble(Ret(5, 2), 0) + CDouble(m_dZlTmp(2, iTmp), 0))
                    End If
                End If
            End If
        Next

        '计算各帐龄段的户数占总体户数的百分比
        If Ret(6, 0) <> "" Then
            ' This runs only when at least one dated entry was counted. Example: band counts 3 and
            ' 1 out of 4 give "75.00" and "25.00".
            Ret(0, 1) = Format(CDouble(Ret(0, 0), 0) * 100 / CDouble(Ret(6, 0), 0), "0.00")
            Ret(1, 1) = Format(CDouble(Ret(1, 0), 0) * 100 / CDouble(Ret(6, 0), 0), "0.00")
            Ret(2, 1) = Format(CDouble(Ret(2, 0), 0) * 100 / CDouble(Ret(6, 0), 0), "0.00")
            Ret(3, 1) = Format(CDouble(Ret(3, 0), 0) * 100 / CDouble(Ret(6, 0), 0), "0.00")
            Ret(4, 1) = Format(CDouble(Ret(4, 0), 0) * 100 / CDouble(Ret(6, 0), 0), "0.00")
            Ret(5, 1) = Format(CDouble(Ret(5, 0), 0) * 100 / CDouble(Ret(6, 0), 0), "0.00")
        End If

        ' The total amount is rebuilt from the six band sums rather than being accumulated in the
        ' loop.
        Ret(6, 2) = CStr(CDouble(Ret(0, 2), 0) + CDouble(Ret(1, 2), 0) + CDouble(Ret(2, 2), 0) + CDouble(Ret(3, 2), 0) + CDouble(Ret(4, 2), 0) + CDouble(Ret(5, 2), 0))

        '计算各帐龄段的金额占总体金额的百分比
        If CDbl(Ret(6, 2)) <> 0 Then
            Ret(0, 3) = Format(CDouble(Ret(0, 2), 0) * 100 / CDouble(Ret(6, 2), 0), "0.00")
            Ret(1, 3) = Format(CDouble(Ret(1, 2), 0) * 100 / CDouble(Ret(6, 2), 0), "0.00")
            Ret(2, 3) = Format(CDouble(Ret(2, 2), 0) * 100 / CDouble(Ret(6, 2), 0), "0.00")
            Ret(3, 3) = Format(CDouble(Ret(3, 2), 0) * 100 / CDouble(Ret(6, 2), 0), "0.00")
            Ret(4, 3) = Format(CDouble(Ret(4, 2), 0) * 100 / CDouble(Ret(6, 2), 0), "0.00")
            Ret(5, 3) = Format(CDouble(Ret(5, 2), 0) * 100 / CDouble(Ret(6, 2), 0), "0.00")
        End If

        C1CalcZL.Rows(1).Item(2) = Ret(0, 0)
        C1CalcZL.Rows(2).Item(2) = Ret(1, 0)
        C1CalcZL.Rows(3).Item(2) = Ret(2, 0)
        C1CalcZL.Rows(4).Item(2) = Ret(3, 0)
        C1CalcZL.Rows(5).Item(2) = Ret(4, 0)
        C1CalcZL.Rows(6).Item(2) = Ret(5, 0)
        ' Counts, including the total count, are written as they stand. A band with no entries is
        ' written as Nothing, so its cell shows nothing.
        C1CalcZL.Rows(7).Item(2) = Ret(6, 0)

        ' Earlier figures are cleared first; zero shares and amounts are not written.
        For iTmp = 1 To 6
            C1CalcZL.Rows(iTmp).Item(3) = Nothing
            C1CalcZL.Rows(iTmp).Item(4) = Nothing
            C1CalcZL.Rows(iTmp).Item(5) = Nothing
        Next
        ' Row 7 column 4 is cleared separately because the total amount below is written only when
        ' nonzero. Row 7's share columns are never filled.
        C1CalcZL.Rows(7).Item(4) = Nothing
        If CDbl(Ret(0, 1)) <> 0 Then C1CalcZL.Rows(1).Item(3) = Ret(0, 1)
        If CDbl(Ret(1, 1)) <> 0 Then C1CalcZL.Rows(2).Item(3) = Ret(1, 1)
        If CDbl(Ret(2, 1)) <> 0 Then C1CalcZL.Rows(3).Item(3) = Ret(2, 1)
        If CDbl(Ret(3, 1)) <> 0 Then C1CalcZL.Rows(4).Item(3) = Ret(3, 1)
        If CDbl(Ret(4, 1)) <> 0 Then C1CalcZL.Rows(5).Item(3) = Ret(4, 1)
        If CDbl(Ret(5, 1)) <> 0 Then C1CalcZL.Rows(6).Item(3) = Ret(5, 1)

        If CDbl(Ret(0, 2)) <> 0 Then C1CalcZL.Rows(1).Item(4) = Format(CDouble(Ret(0, 2), 0), "0.00")
        If CDbl(Ret(1, 2)) <> 0 Then C1CalcZL.Rows(2).Item(4) = Format(CDouble(Ret(1, 2), 0), "0.00")
        If CDbl(Ret(2, 2)) <> 0 Then C1CalcZL.Rows(3).Item(4) = Format(CDouble(Ret(2, 2), 0), "0.00")
        If CDbl(Ret(3, 2)) <> 0 Then C1CalcZL.Rows(4).Item(4) = Format(CDouble(Ret(3, 2), 0), "0.00")
        If CDbl(Ret(4, 2)) <> 0 Then C1CalcZL.Rows(5).Item(4) = Format(CDouble(Ret(4, 2), 0), "0.00")
        If CDbl(Ret(5, 2)) <> 0 Then C1CalcZL.Rows(6).Item(4) = Format(CDouble(Ret(5, 2), 0), "0.00")
        If CDbl(Ret(6, 2)) <> 0 Then C1CalcZL.Rows(7).Item(4) = Format(CDouble(Ret(6, 2), 0), "0.00")

        ' An amount share is shown only when its band amount is nonzero, which is the same
        ' condition used for the amount column above.
        If CDbl(Ret(0, 2)) <> 0 Then C1CalcZL.Rows(1).Item(5) = Ret(0, 3)
        If CDbl(Ret(1, 2)) <> 0 Then C1CalcZL.Rows(2).Item(5) = Ret(1, 3)
        If CDbl(Ret(2, 2)) <> 0 Then C1CalcZL.Rows(3).Item(5) = Ret(2, 3)
        If CDbl(Ret(3, 2)) <> 0 Then C1CalcZL.Rows(4).Item(5) = Ret(3, 3)
        If CDbl(Ret(4, 2)) <> 0 Then C1CalcZL.Rows(5).Item(5) = Ret(4, 3)
        If CDbl(Ret(5, 2)) <> 0 Then C1CalcZL.Rows(6).Item(5) = Ret(5, 3)
    End Sub

    '计算从发生日期到基准日的帐龄（年）
    Private Function GetZL(ByVal dateHappenedDate As Date, ByVal dateLineDate As Date) As Double
        ' The age counts whole calendar months only, so the day of the month never changes the
        ' result.
        Dim dZL As Double
        Dim iLineMonth, iLineYear, iHappenMonth, iHappenYear, iMonths, iYears As Integer

        ' A happened date after the base date gives 0, which places that entry in the first band.
        If dateLineDate.Subtract(dateHappenedDate).Days < 0 Then
            dZL = 0
            Return dZL
        Else
            iHappenYear = dateHappenedDate.Year
            iHappenMonth = dateHappenedDate.Month
            iLineYear = dateLineDate.Year
            iLineMonth = dateLineDate.Month
            ' A date in the same year and month as the base date is also 0, even if its day is
            ' later.
            If iLineYear = iHappenYear And iLineMonth = iHappenMonth Then
                dZL = 0
                Return dZL
            Else
                iMonths = iLineMonth - iHappenMonth
                If iMonths >= 0 Then
                    iYears = iLineYear - iHappenYear
                Else
                    ' When the base month is earlier in the year, one year is borrowed. Example: a
                    ' date in 2019-11 against a base date in 2021-03 gives months 3−11 = −8. That
                    ' becomes 1 year and 4 months, or 1 + 4/12 ≈ 1.333.
                    iYears = iLineYear - iHappenYear - 1
                    iMonths = iMonths + 12
                End If
                ' dZL starts at 0, so a zero year or month count adds nothing; the result is the
                ' years plus months/12.
                If iYears > 0 Then dZL = iYears
                If iMonths > 0 Then dZL = dZL + iMonths / 12
                Return dZL
            End If
        End If
    End Function

End Class
