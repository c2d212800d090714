' Helpers for the Excel export that turn stored settings into Excel text, record table fill dates
' and control Excel processes. Number formats are built from a row's decimal count, and bracketed
' field references in formula text are rewritten into A1-style references. Years-and-months text
' is worked out between two dates. Table fill dates are stamped in the shared G_DataSet, where
' TableInf maps a table name to a TBUID and INF_EvaluateInf holds one fill-date row per TBUID. The
' process helpers are meant to be called in order: snapshot existing EXCEL IDs, start Excel, find
' the new ID, then kill it or kill everything outside the snapshot.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports ADODB
Imports Microsoft.VisualBasic
Imports System.Math
Partial Module basExcelIO
    '----------------------------
    'NAME: GetNmFormat
    '----------------------------
    '¹¦ÄÜ£º¸ù¾Ý¾«¶È(RWAfterPoint)È¡µÃÊý×Ö¸ñÊ½£¨Êý¾Ý¼¯ÐÐÐÐÊý¾Ý£©
    '----------------------------
    '²ÎÊý£º
    '       drrow (datarow)Êý¾Ý¼¯ÐÐÊý¾Ý
    '·µ»ØÖµ£º(string) Êý¾Ý¸ñÊ½¿Õ×Ö·û²»È¡Êý¾Ý¸ñÊ½
    '----------------------------

    Private Function GetNmFormat(ByVal drrow As DataRow) As String
        Dim i As Integer
        Dim strFormat As String

        ' Builds the format from the row's RWAfterPoint count, adding one "0" per decimal place,
        ' so 0 gives "#,##0" and 2 gives "#,##0.00".
        If drrow("RWAfterPoint") = 0 Then
            strFormat = "#,##0"
        Else
            strFormat = "#,##0."
            ' Appends the decimal zeros one at a time; a count of 3 runs three passes and gives
            ' "#,##0.000".
            For i = 1 To drrow("RWAfterPoint")
                strFormat = strFormat & "0"
            Next
        End If

        GetNmFormat = strFormat

    End Function

    '----------------
    'Ö±½Ó½«Ïê¸ñ(showformat)ÖÐµÄ¹«Ê½×ª»»Îª¼´½«ÏÔÊ¾ÔÚExcelÖÐµÄ¹«Ê½
    '  ¶ø²»ÐèÒªÔÙÇøÑùÁË
    '--------------

    Private Function FormatFormulaToExcel(ByVal strFormulaInShowFormat As String) As String
        Dim npos As Integer
        Dim npos2 As Integer
        Dim strTmp As String
        Dim strField As String
        Dim strAfter As String
        Dim strReturn As String

        strReturn = ""

        If strFormulaInShowFormat = "" Then
            FormatFormulaToExcel = strReturn
            Exit Function
        Else
            Dim tmpStr As String

            tmpStr = strFormulaInShowFormat   ' Get the showformat
            npos = 1
            ' Each pass replaces the first bracketed field. The loop ends when no "[" is
            ' left, because npos is then 0, or when no "]" follows the first "[".
            Do While npos <> 0   ' Get every numeric field before sum
                ' Both searches start from the beginning of the already rewritten text, so each
                ' pass handles the leftmost field. For "[C5]+[D12]" the first pass gives
                ' "C12+[D12]" and the second gives "C12+D19".
                npos = InStr(1, tmpStr, "[", vbTextCompare)
                npos2 = InStr(1, tmpStr, "]", vbTextCompare)
                If npos < npos2 Then
                    strTmp = Mid(tmpStr, 1, npos - 1)
                    strField = Mid(tmpStr, npos, npos2 - npos + 1)
                    strAfter = Mid(tmpStr, npos2 + 1)
                    strField = strField.Replace("[", "")
                    strField = strField.Replace("]", "")
                    strField = DealOneFieldColRowCell(strField)

                    ' An empty result from DealOneFieldColRowCell clears the whole text. The next
                    ' pass then finds neither bracket and exits, so one bad field makes the whole
                    ' formula "".
                    If (strField = "") Then
                        tmpStr = ""
                    Else
                        tmpStr = strTmp & strField & strAfter
                    End If
                Else
                    Exit Do
                End If
            Loop
            strReturn = tmpStr
            FormatFormulaToExcel = strReturn
        End If
    End Function

    '----------------------------
    'NAME: FormatFormulaToExcel_Income
    '----------------------------
    '¹¦ÄÜ£º
    'Ö±½Ó½«ÊÕÈë(showformat)ÖÐµÄ¹«Ê½×ª»»Îª¼´½«ÏÔÊ¾ÔÚExcelÖÐµÄ¹«Ê½
    '  ¶ø²»ÐèÒªÔÙÇøÑùÁË
    '----------------------------
    '²ÎÊý£º
    '       strFormulaInShowFormat (string) ÌîÐ´Ïê¸ñ»òÊÕÈë¹«Ê½
    '·µ»ØÖµ£º(string) EXCELÖÐÐÐ¹«Ê½(=SUM(¼Ó+¼õ+³Ë+³ý))
    '----------------------------

    Private Function FormatFormulaToExcel_Income(ByVal strFormulaInShowFormat As String) As String
        Dim npos As Integer
        Dim npos2 As Integer
        Dim strTmp As String
        Dim strField As String
        Dim strAfter As String
        Dim strReturn As String

        strReturn = ""

        If strFormulaInShowFormat = "" Then
            FormatFormulaToExcel_Income = strReturn
            Exit Function
        Else
            Dim tmpStr As String

            tmpStr = strFormulaInShowFormat   ' Get the showformat
            npos = 1
            Do While npos <> 0   ' Get every numeric field before sum
                ' Same scan as FormatFormulaToExcel, but fields are only unwrapped and never
                ' offset, so "[C5]+[D6]" becomes "C5+D6".
                npos = InStr(1, tmpStr, "[", vbTextCompare)
                npos2 = InStr(1, tmpStr, "]", vbTextCompare)
                If npos < npos2 Then
                    strTmp = Mid(tmpStr, 1, npos - 1)
                    strField = Mid(tmpStr, npos, npos2 - npos + 1)
                    strAfter = Mid(tmpStr, npos2 + 1)
                    strField = strField.Replace("[", "")
                    strField = strField.Replace("]", "")
                    tmpStr = strTmp & strField & strAfter
                Else
                    Exit Do
                End If

            Loop
            strReturn = tmpStr
            FormatFormulaToExcel_Income = strReturn
        End If
    End Function


    '----------------
    'Ö±½ÓÅÐ¶ÏÊÇ¸ö¼ÆË¸ñ×Ó»¹ÊÇÄ³ÐÐÄ³ÁÐ
    '  ÈôÊÇ¸ö¼ÆË¸ñ×Ó£¨µÚ3¸ö×Ö·û¾ÍÊÇÊý×Ö£©£¬Ôò×ª»»ºóÒ²ÊÇ¸ö¼ÆË¸ñ×Ó£¨¼ÓÉÏÆ«ÒÆÁ¿£©
    '  ÈôÊÇÄ³ÐÐÄ³ÁÐ£¨3¸ö×Ö·û¾ÍÊÇ×Ö·û£©£¬Ôò×ª»»ºóÒ²ÊÇÄ³ÐÐÄ³ÁÐ£¨¼ÓÉÏÆ«ÒÆÁ¿£©
    '--------------
    Private Function DealOneFieldColRowCell(ByVal strFieldColRowCell As String) As String
        Dim iPos As Integer

        ' A field whose text after the first character is numeric is treated as a one-letter
        ' column with a row, such as "C5". Any other field is read as a two-letter column, taking
        ' the row from the third character on, such as "AB5".
        If IsNumeric(Mid(strFieldColRowCell, 2)) Then
            iPos = CInteger(Mid(strFieldColRowCell, 2), 0)
            ' A row of 0, which is the default passed to CInteger, returns "" so the caller drops
            ' the whole formula.
            If iPos = 0 Then
                DealOneFieldColRowCell = ""
                Exit Function
            End If
            ' Adds 7 to the row number, so "C5" becomes "C12" here and "AB5" becomes "AB12" in the
            ' other branch.
            strFieldColRowCell = Mid(strFieldColRowCell, 1, 1) & CStr(iPos + 7)
        Else
            iPos = CInteger(Mid(strFieldColRowCell, 3), 0)
            If iPos = 0 Then
                DealOneFieldColRowCell = ""
                Exit Function
            End If
            strFieldColRowCell = Mid(strFieldColRowCell, 1, 2) & CStr(iPos + 7)
        End If

        DealOneFieldColRowCell = strFieldColRowCell
    End Function



    '--------------
    'ËãËê±ãµÃ×î½üË®
    '-------------------
    Private Function CalcZL(ByVal dateHappenedDate As DateTime, ByVal dateBasicLineDate As DateTime) As String
        Dim iDbHYear As Integer
        Dim iDbHMonth As Integer
        Dim iDbBYear As Integer
        Dim iDbBMonth As Integer
        Dim iCodeNYear As Integer
        Dim iCodeNMonth As Integer
        Dim strYears As String
        Dim strMonths As String
        Dim strReturm As String
        Dim day1 As DateTime
        Dim day2 As DateTime

        strReturm = ""
        day2 = dateHappenedDate
        day1 = dateBasicLineDate

        ' A basis date earlier than the happened date gives "". Only whole days of the difference
        ' are checked here.
        If day1.Subtract(day2).Days < 0 Then
            strReturm = ""
            Return strReturm
        End If

        iDbHYear = day2.Year
        iDbHMonth = day2.Month
        iDbBYear = day1.Year
        iDbBMonth = day1.Month

        ' Dates in the same calendar month give "". The day of the month is never used, so the
        ' result counts calendar months only.
        If iDbBYear = iDbHYear And iDbBMonth = iDbHMonth Then
            strReturm = ""
            Return strReturm
        End If

        ' Borrows a year when the month difference is negative. For a happened month of 11 and a
        ' basis month of 3 two calendar years later, months are -8+12=4 and years are 2-1=1,
        ' giving "1年4月".
        iCodeNMonth = iDbBMonth - iDbHMonth
        If iCodeNMonth >= 0 Then
            iCodeNYear = iDbBYear - iDbHYear
        Else
            iCodeNYear = iDbBYear - iDbHYear - 1
            iCodeNMonth = iCodeNMonth + 12
        End If

        strYears = ""
        strMonths = ""
        ' Zero parts are left out, so an exact year span such as 24 months gives "2年" and a span
        ' under a year gives only the months.
        If iCodeNYear > 0 Then strYears = CStr(iCodeNYear) & "年"
        If iCodeNMonth > 0 Then strMonths = CStr(iCodeNMonth) & "月"

        If Not (strYears = "" And strMonths = "") Then
            strReturm = strYears & strMonths
        End If

        Return strReturm
    End Function
    '------------------------------------------------
    '¹¦ÄÜ£ºÊÕÈë¡¢¹¤³Ì¡¢Ê©¹¤·Ñ¡¢ÒÆµç·Ñ¡¢×Ê½ð¡¢Óö²â·Ñ¡¢¾Æ¾«£¬ÆäËûÖ§³ö¡¢¼¼¸üÔì¼Û±í£¬½ö¹«¹²±Ê¼Ç±í4¡¢¹«¹²±Ê¼Ç±í5
    '·µ»ØÖµ:(integer) 0:³É¹¦ 1:Ê§°Ü
    ' ²ÎÊý£ºarrImportList £ºËùÓÐµÃÊÕÈë¡¢¹¤³Ì¡¢Ê©¹¤·Ñ¡¢ÒÆµç·Ñ¡¢×Ê½ð¡¢Óö²â·Ñ¡¢¾Æ¾«£¬ÆäËûÖ§³ö¡¢¼¼¸üÔì¼Û±íÐèÒªµ¼³öµÄ±í(Ê·µÄ±í²»È¡)

    '»òÓÃÀ´Ö®Ç°¶ÔÊý¾Ý½øÐÐÇåÀí,Ï¸ÄÚ±í²»ÇåÀí!
    '------------------------------------------------
    Public Function ReSetTBFillDate(ByVal arrImportTBList As ArrayList) As Integer
        Dim TBRow() As System.Data.DataRow
        Dim DRNewRow As DataRow, drRow As DataRow
        Dim strTBUname As String
        Try
            ' Each name is trimmed and its single quotes are doubled so it stays a valid string
            ' literal in the Select filter.
            For Each strTBUname In arrImportTBList
                TBRow = G_DataSet.Tables("TableInf").Select("TBUName='" & Trim(strTBUname).Replace("'", "''") & "'")
                ' Names that match no TableInf row, or more than one, are skipped without any
                ' error.
                If TBRow.Length = 1 Then
                    ' Rows.Find needs INF_EvaluateInf to have a primary key, on TBUID here. A
                    ' missing row is added and an existing one is updated, so each table keeps one
                    ' fill-date row. The stored date has no time part.
                    drRow = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(TBRow(0)("TBUID"))
                    If (drRow Is Nothing) Then
                        DRNewRow = G_DataSet.Tables("INF_EvaluateInf").NewRow()
                        DRNewRow("TBUID") = TBRow(0)("TBUID")
                        DRNewRow("EITableFillDate") = Now().Date()
                        G_DataSet.Tables("INF_EvaluateInf").Rows.Add(DRNewRow)
                        DRNewRow = Nothing
                    Else
                        drRow("EITableFillDate") = Now().Date()
                    End If
                End If
            Next
            ReSetTBFillDate = 0
        Catch ex As Exception
            ' Any exception returns -1. Rows changed before the failure stay changed, because
            ' nothing is rolled back.
            ReSetTBFillDate = -1
        Finally
            TBRow = Nothing
            DRNewRow = Nothing
            drRow = Nothing
        End Try

    End Function

    '---------------------------------
    'ÐÞÊÎ¹«Ê½
    'NAME:FormulaChange()
    Private Function FormulaChange(ByVal strFormula As String) As String


    End Function
    Public Function ChangCell(ByVal iRow As Integer, ByVal iCol As Integer) As String
        Dim iFirst As Integer
        Dim strchangCell As String
        strchangCell = ""

        ' Uses floor division to get the first letter. Column 28 gives Int(27/26)=1, so "A", and
        ' 27 Mod 26=1 adds "B", giving "AB" plus the row.
        iFirst = Int((iCol - 1) / 26)
        If iFirst > 0 And iFirst < 26 Then
            strchangCell = Chr(64 + iFirst)
        End If
        iFirst = (iCol - 1) Mod 26
        ' For columns 1 to 26 the first letter is skipped. Column 0 gives a remainder of -1 and
        ' falls back to "A". From column 677 on, the first quotient reaches 26 and the leading
        ' letter is dropped.
        If iFirst >= 0 And iFirst < 26 Then
            strchangCell = strchangCell & Chr(65 + iFirst) & Trim(iRow)
        Else
            strchangCell = "A" & Trim(iRow)
        End If
        Return strchangCell
    End Function


    Private Function MyDebugTime(ByVal iMode As Integer, ByRef timeStart As DateTime, ByRef timeNext As DateTime, _
                                ByRef timeStep As DateTime, ByVal szDisp As String) As Integer
        Dim iRet As Integer
        Dim timeNow As DateTime
        Dim dTotal As Double, dStep As Double
        Dim szShow As String

        timeNow = DateAndTime.Now

        ' Mode 0 resets all three timestamps. Mode 1 measures since the last step. Mode -1
        ' measures since timeNext and resets both timeNext and timeStep. Mode -2 measures since
        ' the start. The caller sees the effect only through the ByRef timestamps.
        Select Case iMode
            Case 0                 '³õÊ¼»¯
                timeStart = timeNow                   ' ×ÜÊ±¼ä¼ÆÊ±£¬³õÊ¼»¯
                timeNext = timeNow              ' Ïû³ýÊ±¼ä¼ÆÊ±£¬³õÊ¼»¯
                timeStep = timeNow             ' ²½¼äÊ±¼ä¼ÆÊ±£¬³õÊ¼»¯
                dTotal = 0
                szShow = "   * ("
            Case 1              '´òÓ¡²½¼äÊ±¼ä
                ' A tick is 100 nanoseconds, so dividing by 10,000,000 gives seconds.
                dStep = (timeNow.Ticks - timeStep.Ticks) / 10000000
                timeStep = timeNow             ' ²½¼äÊ±¼ä¼ÆÊ±£¬ÖØ¸´
                szShow = "   *** ("
            Case -1             '´òÓ¡Ïû³ýÊ±¼ä
                dTotal = (timeNow.Ticks - timeNext.Ticks) / 10000000
                timeNext = timeNow
                timeStep = timeNow  ' ²½¼Ó¼Ó¸´¼ÆÊ±
                szShow = "   ** ("
            Case -2             '´òÓ¡×ÜÊ±¼ä
                dTotal = (timeNow.Ticks - timeStart.Ticks) / 10000000
                szShow = "   * ("
        End Select

        If Not iMode = 1 Then
        End If

        Return iRet

    End Function

    '==========================================================================
    '¹¦ÄÜ£º ·µ»Ø´ò¿ªµÄexcelÓ¦ÓÃ¼¯ºÏ
    '²ÎÊý£ºarrXLSProcessIDList - ·µ»ØÖµ£¨also return in param,excel process id list ,data in ,
    '·µ»ØÖµ£º0:³É¹¦ 1:Ê§°Ü
    '----------------------------------------------------------------------
    Public Function GetXLSProcInSystem(ByRef arrXLSProcessIDList As ArrayList) As Integer
        Dim CurProcess As Process, ArrProcess() As Process
        Try
            ' Adds the IDs of every process named EXCEL to the caller's list without clearing it
            ' first. Returns 0 on success and 1 if listing fails.
            ArrProcess = Process.GetProcessesByName("EXCEL")
            For Each CurProcess In ArrProcess
                arrXLSProcessIDList.Add(CurProcess.Id)
            Next
            GetXLSProcInSystem = 0
        Catch ex As Exception
            GetXLSProcInSystem = 1
        Finally
            CurProcess = Nothing
            ArrProcess = Nothing
        End Try
    End Function
    '=======================================================
    '²ÎÊý£ºarrOldXLSProcessIDList,±»kill½ø³ÌÇ°ÒÑ´æÔÚµÄXLS½ø³Ì
    '=======================================================
    Public Function GetNewXLSProcessID(ByVal arrOldXLSProcessIDList As ArrayList) As Integer
        Dim CurProcess As Process, ArrProcess() As Process
        Dim bExist As Boolean
        Dim idCur As Integer, idTmp As Integer
        Try
            idTmp = 0
            ArrProcess = Process.GetProcessesByName("EXCEL")
            ' Returns the first EXCEL process whose ID is not in the earlier snapshot. If several
            ' are new, the result depends on enumeration order. It returns 0 when none is new or
            ' an error occurs.
            For Each CurProcess In ArrProcess
                bExist = False
                For Each idCur In arrOldXLSProcessIDList
                    If CurProcess.Id = idCur Then
                        bExist = True
                        Exit For
                    End If
                Next
                If bExist = False Then
                    idTmp = CurProcess.Id
                    Exit For
                End If
            Next
            GetNewXLSProcessID = idTmp
        Catch ex As Exception
            GetNewXLSProcessID = 0
        Finally
            CurProcess = Nothing
            ArrProcess = Nothing
        End Try
    End Function
    '==============================
    '²ÎÊý£ºProcessId- XLS½ø³ÌÖµ
    '·µ»ØÖµ£º0:³É¹¦ 1:Ê§°Ü
    '================================
    Public Function KillNewXLSProcById(ByVal ProcessId As Integer) As Integer
        Dim CurProcess As Process, ArrProcess() As Process
        Try
            ArrProcess = Process.GetProcessesByName("EXCEL")
            ' Stops at the first matching ID. An ID that is not found still returns 0, and only a
            ' thrown error, such as a failed Kill, returns 1.
            For Each CurProcess In ArrProcess
                If CurProcess.Id = ProcessId Then CurProcess.Kill() : Exit For
            Next
            KillNewXLSProcById = 0
        Catch ex As Exception
            KillNewXLSProcById = 1
        Finally
            CurProcess = Nothing
            ArrProcess = Nothing
        End Try
    End Function

    '==================================================================
    '¹¦ÄÜ£ºÉ±EXCEL½ø³Ì£¨Ç¿Ó²µÄ£©£¬±ÜÃâÓöµ½EXCEL¾Í¿¨ËÀÔÚ²Ù×÷ÉÏ
    '²ÎÊý£ºarrNotKillXLSProcessIDList- ²»KILLµÄÄÇÐ©ÒÑ¾­´æÔÚµÄkillxls½ø³ÌËùÓÐÏµÍ³ÖÐµÄxlsÒÔÍâµÄ½ø³Ì
    '·µ»ØÖµ£º0:³É¹¦ 1:Ê§°Ü
    '----------------------------------------------------------------------
    Public Function KillXLSProcInSystem(ByVal arrNotKillXLSProcessIDList As ArrayList) As Integer
        Dim CurProcess As Process, ArrProcess() As Process
        Dim bExist As Boolean
        Dim idCur As Integer
        Try
            ArrProcess = Process.GetProcessesByName("EXCEL")
            ' Kills every EXCEL process whose ID is missing from the list, so an empty list kills
            ' them all.
            For Each CurProcess In ArrProcess
                bExist = False
                For Each idCur In arrNotKillXLSProcessIDList
                    If CurProcess.Id = idCur Then
                        bExist = True
                        Exit For
                    End If
                Next
                If bExist = False Then CurProcess.Kill()
            Next
            KillXLSProcInSystem = 0
        Catch ex As Exception
            ' An exception leaves the loop at once, so processes after the failing one are not
            ' killed.
            KillXLSProcInSystem = 1
        End Try
    End Function

    Public Function aaaToExcel(ByRef dsExport As DataSet)

    End Function

End Module
