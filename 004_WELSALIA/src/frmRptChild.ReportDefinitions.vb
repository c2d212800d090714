' Builds the whole C1Report layout for the form's print preview in one pass, branching on
' m_ReportType 1 to 5 for the different kinds of table. It first picks the field list and print
' widths (type 1 only), sets fonts, orientation, margins and the height of one row band, then
' sorts, filters and numbers a DataView and binds it as the recordset. It then fills the page
' header (title, subtitle, date, page number, unit and column captions), the page footer (page
' subtotals, totals, fixed rows, signature lines and an offset page number) and the detail
' section. Column positions are accumulated left to right in InsCol and intStart, and footer and
' detail cells share running FldPageTotalN indexes so that report scripts built here as strings
' can sum each column per page.
Imports C1.Win.C1Report
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class frmRptChild
    Inherits FrmMdiChild

#Region "设计报表"
#Region "创建报表定义"
    '创建资产评估明细表报表定义
    Public Sub CreateReportDefinitions()
        Dim strRptIdent As String           '用于填充标识的临时变量
        Dim strRptText As String            '用于填充文本的临时变量
        Dim strTmpFld As String             '临时变量
        Dim dblPageHeight As Double         '表体区域的高度
        Dim dblPrice As Double              '评估单价、数量、评估价值
        Dim dtePrtTmp As Date               '暂时保存日期
        Dim intIndex As Integer             '数据行序号
        Dim intRowIdx As Integer            '列序号
        Dim intPrintWidthTotal As Integer   '打印列宽度合计
        Dim intColCount As Integer          '列数
        Dim intFixRowCount As Integer       '固定行数
        Dim fldTmp As C1.Win.C1Report.Field      '临时域
        Dim rptPage As C1.Win.C1Report.C1Report         '报表
        Dim rptSection As C1.Win.C1Report.Section               '报表节

        Dim dblCharaterUnit As Double       '用于区分字体大小
        Dim strRowFilter As String          '字段过滤条件
        Dim strGrpTxt As String             '分组ID
        Dim strRptGrpFld As String          '分组名称
        Dim strSingleRecrd As String        '分组域标识
        Dim dblGroupLeft As Double          '分组域左边位置
        Dim dblGroupWidth As Double         '分组域宽度
        Dim dblColTop As Double             '列标题顶部位置
        Dim dblColHeight As Double          '列标题高度
        ' Left edge of the next field; every column loop adds the previous width to it before
        ' placing a field.
        Dim InsCol As Integer
        ' Reused for several widths: half or a third of the layout width for header and footer
        ' fields, and the width of the previous column inside the column loops.
        Dim intStart As Integer
        Dim blnIsRela As Boolean            '是否含有关系行
        Dim blnIsDouble As Boolean          '判断列是否为整型域

        Dim dImgHeight As Double            '印章的高度
        Dim dImgWidth As Double             '印章的宽度
        Dim dv As DataView
        Dim dvFix As DataView
        Dim drv As DataRowView
        Dim drvFix As DataRowView
        ' Top of the current fixed row in the type 3 footer; it starts at 0 and grows by one band
        ' per fixed row.
        Dim intFixRowHeight As Integer
        Dim intPrintWidth As Integer
        Dim intFieldIdx As Integer
        Dim intPageLeft As Integer
        Dim intPageStartNo As Integer
        Dim intColNum As Integer

        Dim strFormat As String
        Dim strPageText As String
        ' VBScript text for the header's OnPrint event that swaps in custom page numbers.
        Dim strPageScript As String
        Dim intu As Integer
        Dim i As Integer
        Dim dblValues() As Double
        Dim strDetailTotal As String
        Dim strSpeciesName As String

        ' Accumulates OnPage script lines that reset or set the page subtotal cells; it is
        ' assigned to the report's OnPage event once the subtotal row is built.
        Dim strOnPage As String
        ' Accumulates the detail-section script that adds each row's value into the page subtotal
        ' cells.
        Dim strSumRowsVisible As String
        Dim OnPrintStr As String
        Dim strFooterOnPrint As String
        Dim strTotalHide As String
        Dim strTotalShow As String
        Dim strOnPrintTemp As String
        Dim strColType As String
        Dim objType As Object
        Dim objErr As Object

        ' A call made while c1rMainReport reports IsBusy returns at once with a beep, before
        ' anything is cleared, so the layout being rendered is left as it is.
        If Me.c1rMainReport.IsBusy Then
            Beep()
            Exit Sub
        End If

        Try
            ' Only type 1 reads field definitions from FieldInf; dv stays Nothing for the other
            ' types, and every later use of dv sits inside a type 1 branch.
            If (m_ReportType = 1) Then
                '计算当前打印列的印刷宽度
                dv = New DataView(G_DataSet.Tables("FieldInf"))
                blnIsRela = False

                ' In column-print mode the field set is this table's FieldInf rows with
                ' FDForDeclare = 1; otherwise it is the rows with FDPrintFlag of 1 or more. In
                ' both cases TBUID is matched as quoted text.
                If (m_blnIsColPrint) Then
                    strRowFilter = String.Format("{0}='{1}' AND {2}={3}", "TBUID", m_TBUID.ToString, "FDForDeclare", 1)
                    ' The filter is narrowed to fields that carry a print group only to test
                    ' whether any exist; blnIsRela becomes True only when at least one does and
                    ' PrintGroupInf is present with rows, which later selects the two-level
                    ' grouped caption layout.
                    dv.RowFilter = String.Format("({0}) AND ({1} IS NOT NULL)", strRowFilter, "FDPrintGroupID")
                    If (dv.Count > 0) Then
                        If (G_DataSet.Tables("PrintGroupInf") IsNot Nothing) Then
                            If (G_DataSet.Tables("PrintGroupInf").Rows.Count > 0) Then
                                blnIsRela = True
                            End If
                        End If
                    Else : blnIsRela = False
                    End If
                    ' The group condition is dropped again so dv holds every selected field,
                    ' grouped or not, for the width total and for all later column loops.
                    dv.RowFilter = strRowFilter
                Else
                    strRowFilter = String.Format("{0}='{1}' AND {2}>={3}", "TBUID", m_TBUID.ToString, "FDPrintFlag", 1)
                    dv.RowFilter = String.Format("({0}) AND ({1} IS NOT NULL)", strRowFilter, "FDPrintGroupID")
                    If (dv.Count > 0) Then
                        If (G_DataSet.Tables("PrintGroupInf") IsNot Nothing) Then
                            If (G_DataSet.Tables("PrintGroupInf").Rows.Count > 0) Then
                                blnIsRela = True
                            End If
                        End If
                    Else : blnIsRela = False
                    End If
                    ' Same reset as in the column-print branch, so dv ends up with the full field
                    ' set whichever mode was used.
                    dv.RowFilter = strRowFilter
                End If

                ' Fields are laid out in FDDisplayNo order, and the caption, footer and detail
                ' loops all walk dv in this same order, which is what keeps their cells aligned
                ' under one running index.
                dv.Sort = "FDDisplayNo"
                ' With no printable fields the method returns before the report is cleared, so the
                ' previous layout stays; the Finally block still runs.
                If (dv.Count <= 0) Then
                    Exit Sub
                Else
                    ' intPrintWidthTotal is the total that every type 1 column width is divided by, so
                    ' it must cover every field that gets a column below; print widths of 1 or less
                    ' add nothing.
                    intPrintWidthTotal = PPV_NO_COL_WIDTH
                    For Each drv In dv
                        If (drv("FDDisplayWidthPrint") <= 1) Then
                            intPrintWidth = 0
                        Else
                            intPrintWidth = drv("FDDisplayWidthPrint")
                        End If

                        intPrintWidthTotal = intPrintWidthTotal + intPrintWidth
                    Next
                End If
            ElseIf (m_ReportType = 2) Then
            ElseIf (m_ReportType = 3) Then
            End If

            rptPage = Me.c1rMainReport
            ' Clear removes the layout of any earlier call, so the method can be run again for
            ' another table or report type and always builds from an empty report.
            rptPage.Clear()
            rptPage.Font.Name = PPC_REPORT_FONTNAME

            If (m_ReportType = 1) Then
                ' Type 1 uses 10.5 points only for level-0 tables whose name starts with
                ' CONST_STR_T1; every other type 1 table prints at 8 points, and types 2 to 5
                ' start at 10.5.
                If (m_TBLevel = 0) And (m_TBName.StartsWith(CONST_STR_T1)) Then
                    rptPage.Font.Size = 10.5
                Else
                    rptPage.Font.Size = 8
                End If
            ElseIf (m_ReportType = 2) Then
                rptPage.Font.Size = 10.5
            ElseIf (m_ReportType = 3) Then
                rptPage.Font.Size = 10.5
            ElseIf (m_ReportType = 4) Then
                rptPage.Font.Size = 10.5
            ElseIf (m_ReportType = 5) Then
                rptPage.Font.Size = 10.5
            End If
            ' The report name is built from m_TBName, so each table is given its own name.
            rptPage.ReportName = "ZCPG_Printing_" & m_TBName
            ' rptPage was only a short alias for c1rMainReport; the later code works on
            ' c1rMainReport directly.
            rptPage = Nothing

            '报表布局
            With Me.c1rMainReport.Layout
                ' Only type 5 prints portrait; every other type prints landscape on A4.
                If (m_ReportType = 5) Then
                    .Orientation = OrientationEnum.Portrait
                Else : .Orientation = OrientationEnum.Landscape
                End If
                .PaperSize = PaperKind.A4
                ' Each margin is multiplied by CONST_INCH_TWIPS and divided by 100, the same
                ' scaling applied below to PaperSize, whose values are in hundredths of an inch.
                .MarginTop = CONST_INCH_TWIPS * m_ReportMargins.Top / 100
                .MarginLeft = CONST_INCH_TWIPS * m_ReportMargins.Left / 100
                .MarginRight = CONST_INCH_TWIPS * m_ReportMargins.Right / 100
                .MarginBottom = CONST_INCH_TWIPS * m_ReportMargins.Bottom / 100

                '设置纸张大小
                dblPageHeight = 0
                ' In landscape the paper's Height becomes the printable width and its Width the
                ' printable height. Layout.Width and dblPageHeight are what remains after the
                ' margins, and every field position below is a fraction or multiple of one of
                ' them.
                If .Orientation = OrientationEnum.Landscape Then
                    .Width = CONST_INCH_TWIPS * c1rMainReport.Document.DefaultPageSettings.PaperSize.Height / 100 - .MarginLeft - .MarginRight
                    dblPageHeight = CONST_INCH_TWIPS * c1rMainReport.Document.DefaultPageSettings.PaperSize.Width / 100 - .MarginTop - .MarginBottom
                Else
                    .Width = CONST_INCH_TWIPS * c1rMainReport.Document.DefaultPageSettings.PaperSize.Width / 100 - .MarginLeft - .MarginRight
                    dblPageHeight = CONST_INCH_TWIPS * c1rMainReport.Document.DefaultPageSettings.PaperSize.Height / 100 - .MarginTop - .MarginBottom
                End If
            End With

            '计算m_DetailHeight
            If (m_ReportType < 3) Then
                ' The printable height is split into equal row bands: m_DetailRows detail rows, 9
                ' header bands and the footer's bands (6 for types 1 and 2). Example: 10,500 units
                ' of height with 20 detail rows on type 1 gives 10500 / (20 + 9 + 6) = 300 per
                ' band.
                m_DetailHeight = dblPageHeight / (m_DetailRows + 9 + 6)
            ElseIf (m_ReportType = 3) Then
                ' Type 3's footer grows with the Table_FixRow rows whose RSUID equals m_TBUID, the
                ' same count later used as intFixRowCount for its footer height; type 4 counts 1
                ' footer band and type 5 counts 2.
                m_DetailHeight = dblPageHeight / (m_DetailRows + 9 + G_DataSet.Tables("Table_FixRow").Select(String.Format("{0} = '{1}'", "RSUID", m_TBUID)).Length + 4)
            ElseIf (m_ReportType = 4) Then
                m_DetailHeight = dblPageHeight / (m_DetailRows + 9 + 1)
            ElseIf (m_ReportType = 5) Then
                m_DetailHeight = dblPageHeight / (m_DetailRows + 9 + 2)
            End If

            ' Even row counts, and the odd counts listed below (some only for type 1 or 5, or for
            ' level-0 CONST_STR_T2 tables of type 1), lose 0.02 per band, so the bands add up to
            ' slightly less than dblPageHeight; 20 rows of 300 become 299.98 each. Other odd
            ' counts keep the exact quotient.
            If ((m_DetailRows Mod 2) = 0) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 21) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 23) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 25) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 29) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 33) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 31) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 35) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 37) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 39) And ((m_ReportType = 5) Or (m_ReportType = 1)) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 41) And ((m_ReportType = 1) And (m_TBLevel = 0) And (m_TBName.StartsWith(CONST_STR_T2))) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 43) And ((m_ReportType = 1) And (m_TBLevel = 0) And (m_TBName.StartsWith(CONST_STR_T2))) Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf (m_DetailRows = 49) And ((m_ReportType = 1) And (m_TBLevel = 0) And (m_TBName.StartsWith(CONST_STR_T2))) Then
                m_DetailHeight = m_DetailHeight - 0.02
            End If

            '报表数据源设置
            With Me.c1rMainReport.DataSource
                ' m_DataViewUsed is the row source for the detail section. Type 1 normally reads
                ' the table named m_TBName from m_DataSetUsed; only an empty-table print of table
                ' types 0 and 1 switches to m_DataSetUsedReplace.
                If m_ReportType = 1 Then
                    '如果打印空表，则应该打印机构ID号相匹配的模板，否则打印当前空表
                    If m_blnIsPrintEmptyTbl Then
                        If m_TBType = 0 OrElse m_TBType = 1 Then
                            m_DataViewUsed = m_DataSetUsedReplace.DefaultView
                        Else
                            m_DataViewUsed = m_DataSetUsed.Tables(m_TBName).DefaultView
                        End If
                    Else
                        m_DataViewUsed = m_DataSetUsed.Tables(m_TBName).DefaultView
                    End If
                    ' Default row orders are COSRowNo for type 1, SJCal_RowNo for type 2, RowNo
                    ' for type 3 and 序号 for type 4; type 5 keeps whatever sort its view already
                    ' has.
                    m_DataViewUsed.Sort = "COSRowNo ASC"
                ElseIf (m_ReportType = 2) Then
                    m_DataViewUsed = m_DataSetUsedReplace.DefaultView
                    m_DataViewUsed.Sort = "SJCal_RowNo ASC"
                ElseIf (m_ReportType = 3) Then
                    ' For type 3 the replacement set is used only for empty-table prints of table
                    ' types 2 and 3, the opposite pair from type 1.
                    If m_blnIsPrintEmptyTbl Then
                        If m_TBType = 2 OrElse m_TBType = 3 Then
                            m_DataViewUsed = m_DataSetUsedReplace.DefaultView
                        Else
                            m_DataViewUsed = m_DataSetUsed.Tables(m_TBName).DefaultView
                        End If
                    Else
                        m_DataViewUsed = m_DataSetUsed.Tables(m_TBName).DefaultView
                    End If
                    m_DataViewUsed.Sort = "RowNo"
                ElseIf (m_ReportType = 4) Then
                    m_DataViewUsed = m_DataSetUsedReplace.DefaultView
                    m_DataViewUsed.Sort = "序号 ASC"
                ElseIf (m_ReportType = 5) Then
                    m_DataViewUsed = m_DataSetUsedReplace.DefaultView
                End If

                ' A non-empty m_TableSortStr replaces the default sort and a non-empty
                ' m_TableFilterStr filters the view; both are applied before numbering, so the
                ' serial numbers follow the order and the rows the report will show.
                If (m_TableSortStr <> "") Then
                    m_DataViewUsed.Sort = m_TableSortStr
                End If

                If (m_TableFilterStr <> "") Then
                    m_DataViewUsed.RowFilter = m_TableFilterStr
                End If

                If (m_ReportType = 1) Then
                    ' Serial numbers are written into each row's ROW_FIELD_INDEX column in view
                    ' order. Rows with COSSubTotal = -1 get 小计 and no number, rows whose COSRowNo
                    ' equals TMP_NEW_ROWNO16 stay blank, and every other row takes the next
                    ' number. Example: normal, normal, subtotal, normal rows become 1, 2, 小计, 3.
                    intIndex = 1
                    For Each drv In m_DataViewUsed
                        ' Every row is reset to a blank first, so numbers left by an earlier call
                        ' or sort are overwritten, and the blank is what tells the check below
                        ' that no 小计 label was set.
                        drv(ROW_FIELD_INDEX) = " "
                        If (drv("COSSubTotal") IsNot System.DBNull.Value) Then
                            If (drv("COSSubTotal") = -1) Then
                                drv(ROW_FIELD_INDEX) = "小计"
                            End If
                        End If
                        ' A row is numbered only while it is still blank, so 小计 rows never use up
                        ' a number.
                        If (drv(ROW_FIELD_INDEX) = " ") And (Not CInteger(drv("COSRowNo"), 0) = TMP_NEW_ROWNO16) Then
                            drv(ROW_FIELD_INDEX) = intIndex
                            intIndex = intIndex + 1
                        End If
                    Next
                ElseIf (m_ReportType = 3) Then
                    ' Type 3 numbers rows the same way using ReSubTotal and RowNo, but recognises
                    ' 小计 rows only for table type 1; for other table types every row except
                    ' TMP_NEW_ROWNO16 gets a number.
                    intIndex = 1
                    For Each drv In m_DataViewUsed
                        drv(ROW_FIELD_INDEX) = " "
                        If (m_TBType = 1) Then
                            If (drv("ReSubTotal") IsNot System.DBNull.Value) Then
                                If (drv("ReSubTotal") = -1) Then
                                    drv(ROW_FIELD_INDEX) = "小计"
                                End If
                            End If
                        End If
                        If (drv(ROW_FIELD_INDEX) = " ") And (Not CInteger(drv("RowNo"), 0) = TMP_NEW_ROWNO16) Then
                            drv(ROW_FIELD_INDEX) = intIndex
                            intIndex = intIndex + 1
                        End If
                    Next
                End If

                ' DelRecrdonUnselPgs is called only after the numbering pass, and only for types 1
                ' and 3; type 2 sets m_intCurTblPageAll to 1 instead.
                If (m_ReportType = 1) OrElse (m_ReportType = 3) Then
                    '记录隐藏计算，设置 m_DataViewUsed 指针、计算小计
                    DelRecrdonUnselPgs()
                ElseIf m_ReportType = 2 Then
                    m_intCurTblPageAll = 1
                End If

                ' The view is bound last, after sorting, filtering and numbering, so the report
                ' reads the rows in the state prepared above.
                .Recordset = m_DataViewUsed
            End With

            '创建 Section
            rptSection = Me.c1rMainReport.Sections(SectionTypeEnum.PageHeader)
            ' The header is exactly the 9 bands counted in m_DetailHeight: title in bands 0 to 2,
            ' date in 3, table name in 4, page number in 5, subtitle and unit in 6, and column
            ' captions in 7 and 8.
            rptSection.Height = m_DetailHeight * 9
            rptSection.Visible = True

            '创建标题域
            intStart = Me.c1rMainReport.Layout.Width / 2

            ' intStart now holds half the layout width, used as the width and left edge of the
            ' right-hand header fields. The report font switches to the bold title settings only
            ' around FldHdr1 and goes back to body settings before the other header fields are
            ' added.
            Me.c1rMainReport.Font.Name = PPC_TITLE_FONTNAME
            Me.c1rMainReport.Font.Size = PPC_TITLE_FONTSIZE
            Me.c1rMainReport.Font.Bold = True
            ' Title text is TBDescribe from TableInf for type 1, the object's MOName plus 项目 for
            ' type 2 (a placeholder for empty-table prints), the table name for type 3 and the
            ' replacement table's name for types 4 and 5.
            If m_ReportType = 1 Then
                strTmpFld = CStr(G_DataSet.Tables("TableInf").Rows.Find(m_TBUID)("TBDescribe"))
            ElseIf m_ReportType = 2 Then
                If (m_blnIsPrintEmptyTbl) Then
                    strTmpFld = "XX XX"
                Else
                    strTmpFld = RTrim(CStr(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MOName"))) & "项目"
                End If
            ElseIf (m_ReportType = 3) Then
                strTmpFld = m_TBName
            ElseIf (m_ReportType = 4) Then
                strTmpFld = m_DataSetUsedReplace.TableName
            ElseIf (m_ReportType = 5) Then
                strTmpFld = m_DataSetUsedReplace.TableName
            End If

            strRptIdent = "FldHdr1"
            strRptText = Trim(strTmpFld)

            ' The title spans the full layout width and the first three bands, centred both ways.
            fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, 0, 0, Me.c1rMainReport.Layout.Width, m_DetailHeight * 3)
            fldTmp.Calculated = True
            fldTmp.Align = FieldAlignEnum.CenterMiddle
            fldTmp.Width = Me.c1rMainReport.Layout.Width

            '创建副标题域
            Me.c1rMainReport.Font.Name = PPC_REPORT_FONTNAME

            ' The body size is set again because the title changed it; type 3 now drops to 8
            ' points although it started at 10.5 above, while type 1 repeats its earlier choice.
            If (m_ReportType = 1) Then
                If (m_TBLevel = 0) And (m_TBName.StartsWith(CONST_STR_T1)) Then
                    Me.c1rMainReport.Font.Size = 10.5
                    dblCharaterUnit = PPC_REPORT_FONTSIZE_T1
                Else
                    Me.c1rMainReport.Font.Size = 8
                    dblCharaterUnit = 8
                End If
            ElseIf (m_ReportType = 2) Then
                Me.c1rMainReport.Font.Size = 10.5
            ElseIf (m_ReportType = 3) Then
                Me.c1rMainReport.Font.Size = 8
                dblCharaterUnit = 8
            ElseIf (m_ReportType = 4) Then
                Me.c1rMainReport.Font.Size = 10.5
            ElseIf (m_ReportType = 5) Then
                Me.c1rMainReport.Font.Size = 10.5
            End If

            Me.c1rMainReport.Font.Bold = False

            '添加印章
            If (G_RegInfo.intSysGraph = 1) Then
                If (G_RegInfo.intSysGraphWidth * 567 + G_RegInfo.intSysGraphPositionX * 150 <= Me.c1rMainReport.Layout.Width) Then
                    dImgWidth = G_RegInfo.intSysGraphWidth * 567
                Else : dImgWidth = (Me.c1rMainReport.Layout.Width - G_RegInfo.intSysGraphPositionX * 150)
                End If
                If (G_RegInfo.intSysGraphHeight * 567 + G_RegInfo.intSysGraphPositionY * 150 <= rptSection.Height) Then
                    dImgHeight = G_RegInfo.intSysGraphHeight * 567
                Else : dImgHeight = (rptSection.Height - G_RegInfo.intSysGraphPositionY * 150)
                End If
                ' The picture field has no name and no text and is placed at the configured X and
                ' Y settings, each scaled by 150.
                fldTmp = rptSection.Fields.Add("", "", G_RegInfo.intSysGraphPositionX * 150, G_RegInfo.intSysGraphPositionY * 150, dImgWidth, dImgHeight)
                If (Not G_RegInfo.strSysGraphPath = "") Then
                    ' The picture is assigned only when the configured path is not empty and does
                    ' not name an existing directory; otherwise the field stays blank.
                    If Not Directory.Exists(G_RegInfo.strSysGraphPath) Then
                        fldTmp.Picture = G_RegInfo.strSysGraphPath
                        fldTmp.PictureAlign = CType(11, PictureAlignEnum)
                    End If
                End If
            End If

            ' Subtitle labels: types 1, 3 and 4 use 被评估单位 for the 新准则中评协格式 template and 资产占有单位名称
            ' otherwise, followed by PIAssetFirm unless an empty table is printed; type 2 shows
            ' the object's name and type 5 the firm as 企业名称.
            Select Case m_ReportType
                Case 1, 3, 4
                    strTmpFld = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIAssetFirm"), "")
                    If (m_blnIsPrintEmptyTbl = True) Then        '打印空表
                        If (Trim(CStr(G_DataSet.Tables("TemplateInf").Rows(0)("TEUName"))) = "新准则中评协格式") Then
                            strRptText = "被评估单位： "
                        Else
                            strRptText = "资产占有单位名称： "
                        End If
                    Else
                        If (Trim(CStr(G_DataSet.Tables("TemplateInf").Rows(0)("TEUName"))) = "新准则中评协格式") Then
                            strRptText = "被评估单位： " & RTrim(strTmpFld)
                        Else
                            strRptText = "资产占有单位名称： " & RTrim(strTmpFld)
                        End If
                    End If
                Case 2
                    strSpeciesName = CString(m_DataSetUsed.Tables("MAR_Species").Rows.Find(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MSUID"))("MSName"), "")
                    strTmpFld = CString(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MOName"), "")
                    If (m_blnIsPrintEmptyTbl = True) Then
                        strRptText = "评估对象名称："
                    Else
                        strRptText = "评估对象名称：" & RTrim(strTmpFld)
                    End If
                Case 5
                    strTmpFld = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIAssetFirm"), "")
                    If (m_blnIsPrintEmptyTbl = True) Then
                        strRptText = "企业名称： "
                    Else
                        strRptText = "企业名称： " & RTrim(strTmpFld)
                    End If
            End Select

            strRptIdent = "FldHdr2"
            ' The subtitle fills the left half of band 6, opposite the unit field placed on the
            ' right half.
            fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * 6, intStart, m_DetailHeight)
            fldTmp.Calculated = True
            fldTmp.Align = FieldAlignEnum.LeftTop
            fldTmp.Width = intStart

            ' Type 1 centres the benchmark date across band 3 and right-aligns the table name in
            ' band 4; an empty-table print shows only blank year, month and day slots.
            If (m_ReportType = 1) Then
                dtePrtTmp = CDate(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIBenchmark"), ""))
                strRptIdent = "FldHdr3"

                If (m_blnIsPrintEmptyTbl = True) Then
                    strRptText = "评估基准日：      年   月   日"
                Else
                    strRptText = "评估基准日： " & dtePrtTmp.ToString(" yyyy年 MM月 dd日")
                End If
                fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * 3, Me.c1rMainReport.Layout.Width, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.CenterTop
                fldTmp.Width = Me.c1rMainReport.Layout.Width

                strRptIdent = "FldHdr4"
                strRptText = RTrim(m_TBName)
                fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * 4, intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.RightTop
                fldTmp.Width = intStart
            End If

            ' Types 3 and 5 always print the real benchmark date, even for empty tables, and put a
            ' single blank in band 4.
            If ((m_ReportType = 5) OrElse (m_ReportType = 3)) Then
                dtePrtTmp = CDate(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIBenchmark"), ""))
                strRptIdent = "FldHdr3"
                strRptText = "评估基准日： " & dtePrtTmp.ToString(" yyyy年 MM月 dd日")
                fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * 3, Me.c1rMainReport.Layout.Width, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.CenterMiddle
                fldTmp.PictureAlign = CType(7, PictureAlignEnum)
                fldTmp.Width = Me.c1rMainReport.Layout.Width

                strRptIdent = "FldHdr4"
                strRptText = " "
                fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * 4, intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.RightTop
                fldTmp.Width = intStart
            End If

            strRptIdent = "FldHdr5"
            ' FldHdr5 carries the page number. Empty-table prints get blank slots; format 1 shows
            ' only the page, any other format also the total.
            If (m_blnIsPrintEmptyTbl = True) Then
                If (G_RegInfo.intSysPageFormat = 1) Then
                    strRptText = "第   页"
                Else : strRptText = "共   页第   页"
                End If
            Else
                ' With custom numbering the field text is empty and an OnPrint script fills it, so
                ' report page n shows m_intSelectPrintPage(n - 1). Example: selected pages 3, 7
                ' and 9 in format 1 give "if page =1 then fldhdr5.text = "第 3 页"", then branches
                ' for pages 2 and 3 showing 7 and 9.
                If m_blnCustomKMPageNum = True Then     '自定义科目明细表页码
                    If G_RegInfo.intSysPageFormat = 1 Then
                        strRptText = ""
                        strPageText = "第 " & m_intSelectPrintPage(0) & " 页"
                        strPageScript = "if page =1 then " & vbCrLf & "fldhdr5.text = """ & strPageText & """" & vbCrLf
                        For intu = 1 To m_intSelectPrintPage.Length - 1
                            strPageText = "第 " & m_intSelectPrintPage(intu) & " 页"
                            strPageScript = strPageScript & "elseif page = " & intu + 1 & " then " & vbCrLf & " fldhdr5.text = """ & strPageText & """" & vbCrLf
                        Next
                        strPageScript = strPageScript & "end if "
                    ElseIf G_RegInfo.intSysPageFormat = 2 Then
                        strRptText = ""
                        ' Format 2 adds m_intPageAll, the table's whole page count rather than the
                        ' number of selected pages, so a partial print still reads 共 N 页 for the
                        ' full table.
                        strPageText = "共 " & m_intPageAll & " 页第 " & m_intSelectPrintPage(0) & " 页"
                        strPageScript = "if page =1 then " & vbCrLf & "fldhdr5.text = """ & strPageText & """" & vbCrLf
                        For intu = 1 To m_intSelectPrintPage.Length - 1
                            strPageText = "共 " & m_intPageAll & " 页第 " & m_intSelectPrintPage(intu) & " 页"
                            strPageScript = strPageScript & "elseif page = " & intu + 1 & " then " & vbCrLf & " fldhdr5.text = """ & strPageText & """" & vbCrLf
                        Next
                        strPageScript = strPageScript & "end if "
                    End If
                    ' The script is attached only for table type 0 or a print task; otherwise the
                    ' custom-numbered header keeps its empty text.
                    If (m_TBType = 0) OrElse (m_blnPrintTask = True) Then
                        rptSection.OnPrint = strPageScript
                    End If
                ElseIf m_blnCustomKMPageNum = False Then '正常页码打印
                    ' Without custom numbering the text is a report expression rather than a
                    ' literal; with Calculated set below, Page and Pages are evaluated on each
                    ' page, so page 2 of 5 in format 2 reads 共 5 页第 2 页.
                    If G_RegInfo.intSysPageFormat = 1 Then
                        strRptText = """第 "" & Page & "" 页"""
                    Else
                        strRptText = """共 "" & Pages & "" 页第 "" & Page & "" 页"""
                    End If
                End If
            End If
            ' Type 4 moves the page number down to band 6; types 1 to 3 use band 5 on the right
            ' half.
            If (m_ReportType = 4) Then
                fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * 6, intStart, m_DetailHeight)
            ElseIf (m_ReportType < 4) Then
                fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * 5, intStart, m_DetailHeight)
            End If
            fldTmp.Calculated = True
            fldTmp.Align = FieldAlignEnum.RightTop
            fldTmp.Width = intStart

            strRptIdent = "FldHdr6"
            ' FldHdr6 carries the unit: type 1 level-0 CONST_STR_T1 tables use strMoneyTypeW and
            ' other type 1 tables strMoneyType; type 2 prints 元 or 元/㎡ from the species'
            ' MSIsAreaState; type 3 chooses by CSCashUnit in the first Receipts_CS row.
            If (m_ReportType = 1) Then               '创建单位域
                If (m_TBLevel = 0) And (m_TBName.StartsWith(CONST_STR_T1)) Then
                    strRptText = "金额单位：" & G_RegInfo.strMoneyTypeW
                Else
                    strRptText = "金额单位：" & G_RegInfo.strMoneyType
                End If
            ElseIf (m_ReportType = 2) Then
                If (CInt(m_DataSetUsed.Tables("MAR_Species").Rows.Find(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MSUID"))("MSIsAreaState")) = 1) Then
                    strRptText = "单位  （元）"
                Else
                    strRptText = "单位  （元 / ㎡）"
                End If
            ElseIf (m_ReportType = 3) Then
                If (G_DataSet.Tables("Receipts_CS").Rows(0)("CSCashUnit") = 0) Then
                    strRptText = "金额单位：" & G_RegInfo.strMoneyType
                Else : strRptText = "金额单位：" & G_RegInfo.strMoneyTypeW
                End If
            ElseIf m_ReportType = 5 Then
                strRptText = "金额单位：" & G_RegInfo.strMoneyType
            End If

            fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * 6, intStart, m_DetailHeight)
            fldTmp.Calculated = True
            fldTmp.Align = FieldAlignEnum.RightTop
            fldTmp.Width = intStart

            '创建列域
            intRowIdx = 0
            ' Captions start at the left edge; InsCol is the left of the next column and intStart
            ' the width of the previous one, so each loop adds intStart to InsCol before computing
            ' the new width.
            InsCol = 0

            If (m_ReportType = 1) Then
                ' The serial column takes 30 parts of the same intPrintWidthTotal as the data columns.
                intStart = CInteger(PPV_NO_COL_WIDTH / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)
            ElseIf (m_ReportType = 2) Then
                ' Types 2 and 3 use the fixed PPV_SJF_NO_COL_WIDTH for the serial column, and
                ' types 4 and 5 take the share m_dblTZBColWidthRate(0) of the layout width.
                intStart = PPV_SJF_NO_COL_WIDTH
            ElseIf m_ReportType = 3 Then
                intStart = PPV_SJF_NO_COL_WIDTH
            ElseIf m_ReportType = 4 Then
                intStart = CInteger(m_dblTZBColWidthRate(0) * (Me.c1rMainReport.Layout.Width), 0)
            ElseIf m_ReportType = 5 Then
                intStart = CInteger(m_dblTZBColWidthRate(0) * (Me.c1rMainReport.Layout.Width), 0)
            End If

            '序号列
            strRptIdent = "FldCol0"
            strRptText = "序号"
            ' The serial caption occupies bands 7 and 8 at the far left; its width seeds intStart
            ' so the first data column starts right after it.
            fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight * 7, intStart, m_DetailHeight * 2)
            fldTmp.Calculated = False
            fldTmp.Align = FieldAlignEnum.CenterMiddle
            fldTmp.Width = intStart
            fldTmp.BorderStyle = BorderStyleEnum.Solid
            fldTmp.BorderColor = Color.Black
            fldTmp.LineWidth = 10

            If (m_ReportType = 1) Then
                ' With print groups the captions form two levels: a group caption in band 7
                ' spanning consecutive fields of one group, and those fields' own captions in band
                ' 8. Fields without a group keep a caption two bands high.
                If blnIsRela Then
                    '创建字段行
                    strGrpTxt = ""
                    ' strGrpTxt holds the open group's ID and dblGroupLeft and dblGroupWidth its
                    ' extent. A group caption is emitted when a field with no group or another
                    ' group follows, or after the loop. Example: A and B in group G, then C
                    ' ungrouped: G's caption starts at A's left edge and is as wide as A plus B.
                    For Each drv In dv
                        intRowIdx = intRowIdx + 1
                        InsCol = InsCol + intStart
                        If (drv("FDDisplayWidthPrint") <= 1) Then
                            intPrintWidth = 0
                        Else
                            intPrintWidth = drv("FDDisplayWidthPrint")
                        End If

                        ' Widths are shares of intPrintWidthTotal: if it totals 600 and a field's print
                        ' width is 150, the column gets a quarter of Layout.Width. Print widths of
                        ' 1 or less count as 0 and give a zero-width column.
                        intStart = CInteger(intPrintWidth / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)

                        strRptIdent = "FldCol" & intRowIdx
                        ' A | in FDPrintName becomes a line break in the caption; a blank print
                        ' name falls back to FDName.
                        strRptText = RTrim(CString(drv("FDPrintName"), ""))
                        strRptText = strRptText.Replace("|", vbCrLf)
                        If (Trim(strRptText) = "") Then
                            strRptText = RTrim(CString(drv("FDName"), ""))
                        End If

                        If (IsDBNull(drv("FDPrintGroupID"))) Then
                            dblColTop = m_DetailHeight * 7
                            dblColHeight = m_DetailHeight * 2
                            If Not strGrpTxt = "" Then                                              '是否有分组
                                ' An ungrouped field closes any open group: its caption is written
                                ' with the accumulated width and the group state is cleared before
                                ' this field's own two-band caption is added.
                                fldTmp = rptSection.Fields.Add(strSingleRecrd, strRptGrpFld, dblGroupLeft, m_DetailHeight * 7, dblGroupWidth, m_DetailHeight)
                                fldTmp.Calculated = False
                                fldTmp.Align = FieldAlignEnum.CenterMiddle
                                fldTmp.BorderStyle = BorderStyleEnum.Solid
                                fldTmp.BorderColor = Color.Black
                                fldTmp.LineWidth = 10

                                strGrpTxt = ""
                                dblGroupWidth = 0
                            End If
                        Else
                            '如果有分组
                            If (strGrpTxt = "") Then
                                ' The group name is looked up in PrintGroupInf by the GUID parsed
                                ' from the stored ID text, and the caption's field name joins Grp,
                                ' that name and this field's index minus one.
                                strGrpTxt = drv("FDPrintGroupID").ToString              '得到分组ID
                                strRptGrpFld = CString(G_DataSet.Tables("PrintGroupInf").Rows.Find(GetGUIDByStr(strGrpTxt))("PGIFDGroupName"), "")
                                strSingleRecrd = "Grp" & strRptGrpFld & (intRowIdx - 1)
                                dblGroupLeft = InsCol
                                dblGroupWidth = dblGroupWidth + intStart
                            ElseIf strGrpTxt.Equals(GetGuidString(CType(drv("FDPrintGroupID"), Guid))) Then      '分组ID是否发生变化
                                dblGroupWidth = dblGroupWidth + intStart
                            Else
                                ' A different group closes the open one with its accumulated width
                                ' and starts a new group at this column's left edge.
                                fldTmp = rptSection.Fields.Add(strSingleRecrd, strRptGrpFld, dblGroupLeft, m_DetailHeight * 7, dblGroupWidth, m_DetailHeight)
                                fldTmp.Calculated = False
                                fldTmp.Align = FieldAlignEnum.CenterMiddle
                                fldTmp.BorderStyle = BorderStyleEnum.Solid
                                fldTmp.BorderColor = Color.Black
                                fldTmp.LineWidth = 10

                                strGrpTxt = drv("FDPrintGroupID").ToString
                                strRptGrpFld = CString(G_DataSet.Tables("PrintGroupInf").Rows.Find(GetGUIDByStr(strGrpTxt))("PGIFDGroupName"), "")
                                strSingleRecrd = "Grp" & strRptGrpFld & (intRowIdx - 1)
                                dblGroupWidth = 0
                                dblGroupLeft = InsCol
                                dblGroupWidth = dblGroupWidth + intStart
                            End If

                            dblColTop = m_DetailHeight * 8
                            dblColHeight = m_DetailHeight
                        End If

                        fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, InsCol, dblColTop, intStart, dblColHeight)
                        fldTmp.Calculated = False
                        fldTmp.Align = FieldAlignEnum.CenterMiddle
                        fldTmp.Width = intStart
                        fldTmp.BorderStyle = BorderStyleEnum.Solid
                        fldTmp.BorderColor = Color.Black
                        fldTmp.LineWidth = 10
                    Next

                    ' A group still open after the last field is closed here, so a run of grouped
                    ' fields at the right end also gets its caption.
                    If Not strGrpTxt = "" Then                                              '是否有分组
                        fldTmp = rptSection.Fields.Add(strSingleRecrd, strRptGrpFld, dblGroupLeft, m_DetailHeight * 7, dblGroupWidth, m_DetailHeight)
                        fldTmp.Calculated = False
                        fldTmp.Align = FieldAlignEnum.CenterMiddle
                        fldTmp.BorderStyle = BorderStyleEnum.Solid
                        fldTmp.BorderColor = Color.Black
                        fldTmp.LineWidth = 10

                        strGrpTxt = ""
                        dblGroupWidth = 0
                    End If
                Else
                    ' Without groups every caption is the trimmed FDName, two bands high, with
                    ' widths computed exactly as in the grouped loop.
                    For Each drv In dv
                        intRowIdx = intRowIdx + 1
                        InsCol = InsCol + intStart
                        If (drv("FDDisplayWidthPrint") <= 1) Then
                            intPrintWidth = 0
                        Else
                            intPrintWidth = drv("FDDisplayWidthPrint")
                        End If

                        intStart = CInteger(intPrintWidth / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)

                        strRptIdent = "FldCol" & intRowIdx
                        strRptText = RTrim(CStr(drv("FDName")))

                        fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight * 7, intStart, m_DetailHeight * 2)
                        fldTmp.Calculated = False
                        fldTmp.Align = FieldAlignEnum.CenterMiddle
                        fldTmp.Width = intStart
                        fldTmp.BorderStyle = BorderStyleEnum.Solid
                        fldTmp.BorderColor = Color.Black
                        fldTmp.LineWidth = 10
                    Next
                End If
            ElseIf (m_ReportType = 2) Then
                ' Type 2 lays out M0RelaCount + 1 columns from a unit of (Layout.Width - 500) / (2
                ' × M0RelaCount + 1): the 项目 column takes one unit, each other column two.
                ' Example: M0RelaCount 2 and width 10,500 give a unit of 2,000, so widths 2,000,
                ' 4,000 and 4,000 fill the 10,000 left after 500.
                For intu = 0 To m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("M0RelaCount")
                    intRowIdx = intRowIdx + 1
                    InsCol = InsCol + intStart
                    strRptIdent = "FldCol" & intRowIdx
                    If (intRowIdx = 1) Then
                        strRptText = "项目"
                        intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("M0RelaCount") * 2 + 1), 0)
                    Else
                        ' Captions after the first come from the replacement table's column 3 +
                        ' intRowIdx, so report column 2 shows the name of column 5.
                        strRptText = m_DataSetUsedReplace.Columns(3 + intRowIdx).ColumnName
                        intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("M0RelaCount") * 2 + 1) * 2, 0)
                    End If

                    fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight * 7, intStart, m_DetailHeight * 2)
                    fldTmp.Calculated = False
                    fldTmp.Align = FieldAlignEnum.CenterMiddle
                    fldTmp.Width = intStart
                    fldTmp.BorderStyle = BorderStyleEnum.Solid
                    fldTmp.BorderColor = Color.Black
                    fldTmp.LineWidth = 10
                Next
            ElseIf (m_ReportType = 3) Then
                ' Type 3 takes the table's column count minus 1 (table type 3) or minus 2 (types 1
                ' and 2) and shows columns 2 through that count, each (Layout.Width - 500) /
                ' (intColCount - 1) wide. Example: 8 columns in a type 1 table give intColCount 6,
                ' so columns 2 to 6 share the width in 5 equal parts.
                If (m_TBType = 3) Then
                    intColCount = G_DataSet.Tables(m_TBName).Columns.Count - 1
                ElseIf (m_TBType = 2) OrElse (m_TBType = 1) Then
                    intColCount = G_DataSet.Tables(m_TBName).Columns.Count - 2
                End If

                For i = 2 To intColCount
                    intRowIdx = intRowIdx + 1
                    InsCol = InsCol + intStart
                    intStart = (Me.c1rMainReport.Layout.Width - 500) / (intColCount - 1)
                    strRptIdent = "FldCol" & intRowIdx
                    strRptText = G_DataSet.Tables(m_TBName).Columns(i).ColumnName
                    fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight * 7, intStart, m_DetailHeight * 2)
                    fldTmp.Calculated = False
                    fldTmp.Align = FieldAlignEnum.CenterMiddle
                    fldTmp.Width = intStart
                    fldTmp.BorderStyle = BorderStyleEnum.Solid
                    fldTmp.BorderColor = Color.Black
                    fldTmp.LineWidth = 10
                Next
            ElseIf (m_ReportType = 4) OrElse (m_ReportType = 5) Then
                ' Types 4 and 5 show every column of the replacement table after the first, each
                ' m_dblTZBColWidthRate(i) of the layout width, so the rate array is indexed like
                ' the columns, with index 0 kept for the serial column.
                For i = 1 To m_DataSetUsedReplace.Columns.Count - 1
                    intRowIdx = i
                    InsCol = InsCol + intStart
                    strRptIdent = "FldCol" & intRowIdx
                    strRptText = m_DataSetUsedReplace.Columns(i).ColumnName
                    intStart = CInteger(m_dblTZBColWidthRate(i) * (Me.c1rMainReport.Layout.Width), 0)
                    fldTmp = rptSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight * 7, intStart, m_DetailHeight * 2)
                    fldTmp.Calculated = False
                    fldTmp.Align = FieldAlignEnum.CenterMiddle
                    fldTmp.Width = intStart
                    fldTmp.BorderStyle = BorderStyleEnum.Solid
                    fldTmp.BorderColor = Color.Black
                    fldTmp.LineWidth = 10
                Next
            End If

            rptSection = Nothing

            '创建页脚
            Dim rptTotalSection As C1.Win.C1Report.Section = Me.c1rMainReport.Sections(SectionTypeEnum.PageFooter)
            ' The page footer repeats on each page and, depending on type, holds the page subtotal
            ' and total rows, fixed rows, signature lines and an offset page number.
            rptTotalSection.Visible = True
            If m_ReportType = 1 Then
                ' Type 1 tables above level 0 get the subtotal, total and filler lines; level-0
                ' tables get the institution lines in the Else branch below.
                If m_TBLevel > 0 Then
                    '创建Section
                    rptTotalSection.Height = m_DetailHeight * 6
                    strSumRowsVisible = ""

                    ' Only table type 2 gets the page subtotal row in band 0 and the total row in
                    ' band 1.
                    If m_TBType = 2 Then
                        '创建金额小计行
                        intRowIdx = 0
                        InsCol = 0
                        ' The leading 本页小计 field is added with zero width; the 小  计 cell on the
                        ' field with FDDisplayNo 1 is widened by the serial share instead, so it
                        ' spans both the serial column and the first data column.
                        intStart = 0
                        strRptIdent = "FldPageTotal"
                        strRptText = "本页小计"
                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                        fldTmp.Align = FieldAlignEnum.CenterMiddle
                        fldTmp.Width = intStart
                        fldTmp.BorderStyle = BorderStyleEnum.Solid
                        fldTmp.BorderColor = Color.Black
                        fldTmp.LineWidth = 10

                        ' The field name and value array kept for the FDAnalysisUsed 4099 column
                        ' are cleared first, so a table without such a column leaves them empty.
                        m_strZZLRptFldName = ""
                        m_dblZZLRptFldValue = Nothing

                        For Each drv In dv
                            If (drv("FDDisplayNo") = 1) Then
                                intRowIdx = intRowIdx + 1
                                InsCol = InsCol + intStart
                                If (drv("FDDisplayWidthPrint") <= 1) Then
                                    intPrintWidth = 0
                                Else
                                    intPrintWidth = drv("FDDisplayWidthPrint")
                                End If
                                intStart = CInteger(PPV_NO_COL_WIDTH / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0) + CInteger(intPrintWidth / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)

                                ' Cells are named FldPageTotal plus the same running index the
                                ' detail loop later gives FldDetailCol, which lets the detail
                                ' script add FldDetailColN into FldPageTotalN.
                                strRptIdent = "FldPageTotal" & intRowIdx
                                strRptText = "小  计"
                                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                                fldTmp.Calculated = True
                                fldTmp.Align = FieldAlignEnum.CenterMiddle
                                fldTmp.Width = intStart
                                fldTmp.BorderStyle = BorderStyleEnum.Solid
                                fldTmp.BorderColor = Color.Black
                                fldTmp.LineWidth = 10
                            Else
                                intRowIdx = intRowIdx + 1
                                InsCol = InsCol + intStart
                                If (drv("FDDisplayWidthPrint") <= 1) Then
                                    intPrintWidth = 0
                                Else
                                    intPrintWidth = drv("FDDisplayWidthPrint")
                                End If
                                intStart = CInteger(intPrintWidth / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)

                                strRptIdent = "FldPageTotal" & intRowIdx
                                If (m_blnIsPrintEmptyTbl = False) Then
                                    ' A column without FDForSubTotal, or one that is neither
                                    ' summed nor flagged 4099, gets an empty cell.
                                    If (drv("FDForSubTotal") Is DBNull.Value) Then
                                        strRptText = ""
                                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                                        fldTmp.Calculated = True
                                    ElseIf (drv("FDForSubTotal") = 1) Then
                                        ' Summed columns start at 0, and the OnPage line added
                                        ' here resets the cell to 0 on every new page, so each
                                        ' page's subtotal covers only its own rows.
                                        strRptText = 0
                                        strOnPage = strOnPage & vbCrLf & strRptIdent & " = 0"
                                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                                        fldTmp.Calculated = True
                                        ' The column counts as whole-number only if its value in
                                        ' the first row of G_DataSet's table of that name is an
                                        ' Integer; any exception, such as a table with no rows,
                                        ' counts as not whole-number. Whole-number cells then get
                                        ' the IS_INT format after ZeroAfterDotOnSubtotal_ZZL.
                                        Try
                                            If G_DataSet.Tables(m_TBName).Rows(0).Item(RTrim(CStr(drv("FDName")))).GetType Is GetType(Integer) Then
                                                blnIsDouble = True
                                            Else
                                                blnIsDouble = False
                                            End If
                                        Catch ex As Exception
                                            blnIsDouble = False
                                        End Try
                                        ZeroAfterDotOnSubtotal_ZZL(drv, fldTmp, blnIsDouble)
                                        If blnIsDouble = True Then
                                            fldTmp.Format = IS_INT
                                        End If
                                    ElseIf drv("FDAnalysisUsed") = 4099 Then
                                        strOnPage = strOnPage & vbCrLf & strRptIdent & " = 0"

                                        dblValues = ZZLSubtotal()
                                        If m_blnPrintTask = True Then
                                            strOnPage = strOnPage & vbCrLf & _
                                             "if page = 1 then" & vbCrLf & _
                                             strRptIdent & " =" & dblValues(0)
                                            If m_intSelectPrintPage.Length > 1 Then
                                                For intu = 2 To m_intSelectPrintPage.Length
                                                    strOnPage = strOnPage & vbCrLf & "elseif page = " & intu & " then" & vbCrLf & _
                                                     strRptIdent & "=" & dblValues(intu - 1)
                                                Next
                                            End If
                                            strOnPage = strOnPage & vbCrLf & "end if "
                                        End If
                                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                                        fldTmp.Calculated = True
                                        ZeroAfterDotOnSubtotal_ZZL(drv, fldTmp, False)
                                        ' The value array and the cell's name are stored in
                                        ' m_dblZZLRptFldValue and m_strZZLRptFldName; with more
                                        ' than one such column only the last one is kept.
                                        m_dblZZLRptFldValue = dblValues
                                        m_strZZLRptFldName = strRptIdent
                                    Else
                                        strRptText = ""
                                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                                        fldTmp.Calculated = True
                                    End If
                                Else
                                    ' Empty-table prints get blank subtotal cells and add no reset
                                    ' lines to the OnPage script.
                                    strRptText = ""
                                    fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                                    fldTmp.Calculated = True
                                End If
                                ' Every subtotal cell after the label is right-aligned with a
                                ' right margin of 50, matching the numeric detail cells above it.
                                fldTmp.Align = FieldAlignEnum.RightMiddle
                                fldTmp.MarginRight = 50
                                fldTmp.Width = intStart
                                fldTmp.BorderStyle = BorderStyleEnum.Solid
                                fldTmp.BorderColor = Color.Black
                                fldTmp.LineWidth = 10
                            End If
                        Next
                        ' The accumulated reset and per-page lines become the report's OnPage
                        ' script, replacing any script assigned earlier.
                        Me.c1rMainReport.OnPage = strOnPage

                        '创建合计行
                        intRowIdx = 0
                        InsCol = 0
                        intStart = 0
                        strRptIdent = "FldTotal"
                        strRptText = "合计"
                        ' The total row in band 1 mirrors the subtotal row but holds fixed values:
                        ' CalculatData gives the table total for summed columns and ZZLCalculat(0)
                        ' for 4099 columns. Each field's name is collected into one script that
                        ' hides the row and another that shows it.
                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight, intStart, m_DetailHeight)
                        fldTmp.Calculated = True
                        fldTmp.Align = FieldAlignEnum.CenterMiddle
                        fldTmp.Width = intStart
                        fldTmp.BorderStyle = BorderStyleEnum.Transparent
                        fldTmp.BorderColor = Color.Black
                        fldTmp.LineWidth = 10
                        strTotalHide = strRptIdent & ".Visible = False"
                        strTotalShow = strRptIdent & ".Visible = True"

                        For Each drv In dv
                            If (drv("FDDisplayNo") = 1) Then
                                intRowIdx = intRowIdx + 1
                                InsCol = InsCol + intStart
                                If (drv("FDDisplayWidthPrint") <= 1) Then
                                    intPrintWidth = 0
                                Else
                                    intPrintWidth = drv("FDDisplayWidthPrint")
                                End If
                                ' As in the subtotal row, the 合  计 cell on the FDDisplayNo 1 field
                                ' also covers the serial column's share.
                                intStart = CInteger(intPrintWidth / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0) + CInteger(PPV_NO_COL_WIDTH / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)
                                strRptIdent = "FldTotal" & intRowIdx
                                strTotalHide = strTotalHide & vbCrLf & strRptIdent & ".Visible = False"
                                strTotalShow = strTotalShow & vbCrLf & strRptIdent & ".Visible = True"
                                strRptText = "合  计"
                                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight, intStart, m_DetailHeight)
                                fldTmp.Calculated = True
                                fldTmp.Align = FieldAlignEnum.CenterMiddle
                                fldTmp.Width = intStart
                                fldTmp.BorderStyle = BorderStyleEnum.Solid
                                fldTmp.BorderColor = Color.Black
                                fldTmp.LineWidth = 10
                            Else
                                intRowIdx = intRowIdx + 1
                                InsCol = InsCol + intStart
                                If (drv("FDDisplayWidthPrint") <= 1) Then
                                    intPrintWidth = 0
                                Else
                                    intPrintWidth = drv("FDDisplayWidthPrint")
                                End If
                                intStart = CInteger(intPrintWidth / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)
                                strRptIdent = "FldTotal" & intRowIdx
                                strTotalHide = strTotalHide & vbCrLf & strRptIdent & ".Visible = False"
                                strTotalShow = strTotalShow & vbCrLf & strRptIdent & ".Visible = True"
                                If (m_blnIsPrintEmptyTbl = False) Then
                                    If (drv("FDForSubTotal") Is DBNull.Value) Then
                                        strRptText = " "
                                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight, intStart, m_DetailHeight)
                                        fldTmp.Calculated = True
                                    ElseIf (drv("FDForSubTotal") = 1) Then
                                        strRptText = CStr(CalculatData(RTrim(CStr(drv("FDName"))), 0))
                                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight, intStart, m_DetailHeight)
                                        fldTmp.Calculated = True
                                        Try
                                            If G_DataSet.Tables(m_TBName).Rows(0).Item(RTrim(CStr(drv("FDName")))).GetType Is GetType(Integer) Then
                                                blnIsDouble = True
                                            Else
                                                blnIsDouble = False
                                            End If
                                        Catch ex As Exception
                                            blnIsDouble = False
                                        End Try
                                        ZeroAfterDotOnSubtotal_ZZL(drv, fldTmp, blnIsDouble)
                                        If blnIsDouble = True Then
                                            fldTmp.Format = IS_INT
                                        End If
                                    ElseIf (drv("FDAnalysisUsed") = 4099) Then
                                        strRptText = CStr(ZZLCalculat(0))
                                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight, intStart, m_DetailHeight)
                                        fldTmp.Calculated = True
                                        ZeroAfterDotOnSubtotal_ZZL(drv, fldTmp, False)
                                    Else
                                        strRptText = " "
                                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight, intStart, m_DetailHeight)
                                        fldTmp.Calculated = True
                                    End If
                                Else
                                    strRptText = " "
                                    fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, m_DetailHeight, intStart, m_DetailHeight)
                                    fldTmp.Calculated = True
                                End If
                                fldTmp.Align = FieldAlignEnum.RightMiddle
                                fldTmp.MarginRight = 50
                                fldTmp.Width = intStart
                                fldTmp.BorderStyle = BorderStyleEnum.Solid
                                fldTmp.BorderColor = Color.Black
                                fldTmp.LineWidth = 10
                            End If
                        Next

                        ' Totals appear only if the print includes the table's last page; then
                        ' they show on the last printed page (Page equal to the number of selected
                        ' pages) and are hidden on the rest, otherwise they are hidden everywhere.
                        ' Example: pages 4, 5, 6 of 6 show totals on report page 3; pages 1 and 2
                        ' of 6 never show them.
                        If (m_intSelectPrintPage(m_intSelectPrintPage.Length - 1) = m_intPageAll) Then
                            strFooterOnPrint = "If Page <> " & m_intSelectPrintPage.Length & " Then" & vbCrLf & _
                                        "   " & strTotalHide & vbCrLf & _
                                        "Else" & vbCrLf & _
                                        "   " & strTotalShow & vbCrLf & _
                                        "End If"
                        Else
                            strFooterOnPrint = strTotalHide
                        End If
                        ' The visibility script is attached only for a print task; otherwise the
                        ' total fields keep their default visibility.
                        If (m_blnPrintTask = True) Then
                            rptTotalSection.OnPrint = strFooterOnPrint
                        End If
                    End If

                    ' Signature lines use half widths: filler and evaluator side by side in band
                    ' 3, fill date on the left of band 4.
                    intStart = Me.c1rMainReport.Layout.Width / 2

                    '填表人
                    strTmpFld = ""
                    ' Names come from the INF_EvaluateInf row keyed by m_TBUID; a missing row, a
                    ' null value or an empty-table print leaves them blank after the label.
                    If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID) Is Nothing) And Not (m_blnIsPrintEmptyTbl) Then
                        If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EITableFiller") Is DBNull.Value) Then
                            strTmpFld = CStr(G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EITableFiller"))
                        End If
                    End If

                    strRptIdent = "FldFtr1"
                    If (m_blnIsPrintEmptyTbl = True) Then
                        '如果打印空表，相关内容全部空白处理
                        If (Trim(CStr(G_DataSet.Tables("TemplateInf").Rows(0)("TEUName"))) = "新准则中评协格式") Then
                            strRptText = "被评估单位填表人： "
                        Else
                            strRptText = "资产占有单位填表人："
                        End If
                    Else
                        If (Trim(CStr(G_DataSet.Tables("TemplateInf").Rows(0)("TEUName"))) = "新准则中评协格式") Then
                            strRptText = "被评估单位填表人： " & strTmpFld
                        Else
                            strRptText = "资产占有单位填表人： " & strTmpFld
                        End If
                    End If
                    fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * 3, intStart, m_DetailHeight)
                    fldTmp.Calculated = True
                    fldTmp.Align = FieldAlignEnum.LeftTop
                    fldTmp.Width = intStart

                    '评估人员
                    strTmpFld = ""
                    If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID) Is Nothing) And Not (m_blnIsPrintEmptyTbl) Then
                        If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EIEvaluater") Is DBNull.Value) Then
                            strTmpFld = CStr(G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EIEvaluater"))
                        End If
                    End If

                    strRptIdent = "FldFtr2"
                    If (m_blnIsPrintEmptyTbl = True) Then
                        strRptText = "评估人员： "
                    Else : strRptText = "评估人员： " & strTmpFld
                    End If
                    fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * 3, intStart, m_DetailHeight)
                    fldTmp.Calculated = True
                    fldTmp.Align = FieldAlignEnum.LeftTop
                    fldTmp.Width = intStart

                    '填表日期
                    If (Not G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID) Is Nothing) Then
                        If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EITableFillDate") Is DBNull.Value) Then
                            dtePrtTmp = CDate(G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EITableFillDate"))
                        End If
                    End If

                    ' The fill date is printed only when the row and its date exist and the table
                    ' is not printed empty; otherwise the blank year, month and day template
                    ' stays.
                    strRptIdent = "FldFtr3"
                    strRptText = "填表日期：     年   月   日"
                    If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID) Is Nothing) And Not (m_blnIsPrintEmptyTbl) Then
                        If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EITableFillDate") Is DBNull.Value) Then
                            strRptText = "填表日期： " & dtePrtTmp.ToString(" yyyy年 MM月 dd日")
                        End If
                    End If
                    fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * 4, intStart, m_DetailHeight)
                    fldTmp.Calculated = True
                    fldTmp.Align = FieldAlignEnum.LeftTop
                    fldTmp.Width = intStart
                Else
                    '创建Section
                    rptTotalSection.Height = m_DetailHeight * 6
                    ' Level-0 tables sign in bands 1 and 2: the institution and, except for the
                    ' 新准则中评协格式 template, the signing appraiser in band 1; CONST_STR_T1 tables also
                    ' get the legal representative and project lead in band 2.
                    intStart = Me.c1rMainReport.Layout.Width / 2
                    strTmpFld = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution"), "")
                    strRptIdent = "FldFtr1"
                    If (m_blnIsPrintEmptyTbl = True) Then
                        strRptText = "评估机构： "
                    Else : strRptText = "评估机构： " & strTmpFld
                    End If
                    fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight, intStart, m_DetailHeight)
                    fldTmp.Calculated = True
                    fldTmp.Align = FieldAlignEnum.LeftTop
                    fldTmp.Width = intStart

                    strTmpFld = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIEvaluater"), "")
                    strRptIdent = "FldFtr2"
                    If (m_blnIsPrintEmptyTbl = True) Then
                        strRptText = "签字注册资产评估师： "
                    Else : strRptText = "签字注册资产评估师： " & strTmpFld
                    End If

                    '新准则评协格式无此项
                    If (Trim(CStr(G_DataSet.Tables("TemplateInf").Rows(0)("TEUName"))) <> "新准则中评协格式") Then
                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight, intStart, m_DetailHeight)
                        fldTmp.Calculated = True
                        fldTmp.Align = FieldAlignEnum.LeftTop
                        fldTmp.Width = intStart
                    End If

                    If (m_TBName.StartsWith(CONST_STR_T1)) Then
                        strTmpFld = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIJuridicalPerson"), "")
                        strRptIdent = "FldFtr3"
                        If (m_blnIsPrintEmptyTbl = True) Then
                            strRptText = "法定代表人： "
                        Else : strRptText = "法定代表人： " & strTmpFld
                        End If
                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * 2, intStart, m_DetailHeight)
                        fldTmp.Calculated = True
                        fldTmp.Align = FieldAlignEnum.LeftTop
                        fldTmp.Width = intStart

                        strTmpFld = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIFunctionary"), "")
                        strRptIdent = "FldFtr5"
                        If (m_blnIsPrintEmptyTbl = True) Then
                            strRptText = "项目负责人： "
                        Else : strRptText = "项目负责人： " & strTmpFld
                        End If
                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * 2, intStart, m_DetailHeight)
                        fldTmp.Calculated = True
                        fldTmp.Align = FieldAlignEnum.LeftTop
                        fldTmp.Width = intStart
                    End If
                End If
            ElseIf m_ReportType = 2 Then
                '创建Section
                rptTotalSection.Height = m_DetailHeight * 6
                ' Type 2 splits band 3 of its footer into thirds for unit price, quantity or area,
                ' and assessed value, all read from the MAR_Objects row of m_TBUID with null read
                ' as 0.
                intStart = Me.c1rMainReport.Layout.Width / 3
                dblPrice = 0
                dblPrice = CDouble(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MOUnitPrice"), 0)
                strRptIdent = "FldFtr1"
                ' intSysDotZero 0 keeps two decimals, any other value up to two; intSysZero 0
                ' blanks a zero. Example: 1234.5 prints as 1,234.50 or 1,234.5, and 0 prints as
                ' nothing when zeros are suppressed.
                If (G_RegInfo.intSysDotZero = 0) Then
                    strTmpFld = Format(dblPrice, "##,##0.00")
                Else : strTmpFld = Format(dblPrice, "##,##0.##")
                End If
                If (G_RegInfo.intSysZero = 0) Then
                    If (dblPrice = 0) Then
                        strTmpFld = ""
                    End If
                End If
                If m_blnIsPrintEmptyTbl Then
                    ' MSIsAreaState 1 labels the price in 元; any other value labels it in 元/㎡.
                    If (CInt(m_DataSetUsed.Tables("MAR_Species").Rows.Find(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MSUID"))("MSIsAreaState")) = 1) Then
                        strRptText = "评估单价 （元）：  "
                    Else
                        strRptText = "评估单价 （元 / ㎡）：  "
                    End If
                Else
                    If (m_DataSetUsed.Tables("MAR_Species").Rows.Find(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MSUID"))("MSIsAreaState") = 1) Then
                        strRptText = "评估单价 （元）：  " & strTmpFld
                    Else
                        strRptText = "评估单价 （元 / ㎡）：  " & strTmpFld
                    End If
                End If
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * 3, intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart

                dblPrice = CDouble(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MOAccount"), 0)
                strRptIdent = "FldFtr2"
                If (G_RegInfo.intSysDotZero = 0) Then
                    strTmpFld = Format(dblPrice, "##,##0.00")
                Else : strTmpFld = Format(dblPrice, "##,##0.##")
                End If
                If (G_RegInfo.intSysZero = 0) Then
                    If (dblPrice = 0) Then
                        strTmpFld = ""
                    End If
                End If
                If (m_blnIsPrintEmptyTbl) Then
                    ' MSIsAreaState 1 labels the second value as an area in ㎡; otherwise it is
                    ' labelled as a plain quantity.
                    If (CInt(m_DataSetUsed.Tables("MAR_Species").Rows.Find(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MSUID"))("MSIsAreaState")) = 1) Then
                        strRptText = "面积 （㎡）：  "
                    Else
                        strRptText = "数量：  "
                    End If
                Else
                    If (CInt(m_DataSetUsed.Tables("MAR_Species").Rows.Find(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MSUID"))("MSIsAreaState")) = 1) Then
                        strRptText = "面积 （㎡）：  " & strTmpFld
                    Else
                        strRptText = "数量：  " & strTmpFld
                    End If
                End If
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * 3, intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart

                dblPrice = CDouble(m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("MOEvaPrice"), 0)
                strRptIdent = "FldFtr3"
                If (G_RegInfo.intSysDotZero = 0) Then
                    strTmpFld = Format(dblPrice, "##,##0.00")
                Else : strTmpFld = Format(dblPrice, "##,##0.##")
                End If
                If (G_RegInfo.intSysZero = 0) Then
                    If (dblPrice = 0) Then
                        strTmpFld = ""
                    End If
                End If
                If m_blnIsPrintEmptyTbl Then
                    strRptText = "评估价值 （元）： "
                Else
                    strRptText = "评估价值 （元）： " & strTmpFld
                End If
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intStart * 2, m_DetailHeight * 3, intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart

            ElseIf m_ReportType = 3 Then
                ' Type 3's footer is intFixRowCount + 4 bands: subtotal in band 0, fixed rows in
                ' bands 1 to intFixRowCount, the page number in the next band, then institution
                ' and legal representative, then evaluator and fill date.
                strDetailTotal = String.Format("{0} = '{1}'", "RSUID", m_TBUID)
                intFixRowCount = G_DataSet.Tables("Table_FixRow").Select(strDetailTotal).Length
                rptTotalSection.Height = m_DetailHeight * (intFixRowCount + 4)
                strSumRowsVisible = ""

                If m_TBType = 1 Then
                    '创建金额小计行
                    intRowIdx = 0
                    InsCol = 0
                    ' The 本页小计 label spans the serial column plus data column 2, which has no
                    ' subtotal cell; subtotal cells start at table column 3.
                    intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (intColCount - 1), 0) + PPV_SJF_NO_COL_WIDTH
                    strRptIdent = "FldPageTotal"
                    strRptText = "本页小计"
                    fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                    fldTmp.Align = FieldAlignEnum.CenterMiddle
                    fldTmp.BorderStyle = BorderStyleEnum.Solid
                    fldTmp.BorderColor = Color.Black
                    fldTmp.LineWidth = 10

                    m_strZZLRptFldName = ""
                    m_dblZZLRptFldValue = Nothing
                    ' Cell i = 3 becomes FldPageTotal1, matching detail column 3, which the detail
                    ' loop names FldDetailCol2 and adds into FldPageTotal(2 - 1).
                    For i = 3 To intColCount
                        intRowIdx = intRowIdx + 1
                        InsCol = InsCol + intStart
                        intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (intColCount - 1), 0)
                        strRptIdent = "FldPageTotal" & intRowIdx
                        If (m_blnIsPrintEmptyTbl = False) Then
                            If (i > 2) Then
                                strRptText = 0
                                strOnPage = strOnPage & vbCrLf & strRptIdent & " = 0"
                                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                                fldTmp.Calculated = True
                            Else
                                strRptText = ""
                                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                                fldTmp.Calculated = True
                            End If
                        Else
                            strRptText = ""
                            fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                            fldTmp.Calculated = True
                        End If
                        fldTmp.Align = FieldAlignEnum.RightMiddle
                        fldTmp.MarginRight = 50
                        fldTmp.Width = intStart
                        fldTmp.BorderStyle = BorderStyleEnum.Solid
                        fldTmp.BorderColor = Color.Black
                        fldTmp.LineWidth = 10
                    Next
                    Me.c1rMainReport.OnPage = strOnPage

                    '动态固定行（报表资产）
                    dvFix = New DataView(G_DataSet.Tables("Table_FixRow"))
                    ' Fixed rows come from Table_FixRow rows with RSUID = m_TBUID in RowNo order;
                    ' column 3 of each row is its label and columns 4 to the last hold its values.
                    dvFix.RowFilter = String.Format("{0} = '{1}'", "RSUID", m_TBUID)
                    dvFix.Sort = "RowNo"
                    intFieldIdx = G_DataSet.Tables("Table_FixRow").Columns.Count - 1
                    intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (intColCount - 1), 0)
                    intRowIdx = 0
                    For Each drvFix In dvFix
                        InsCol = 0
                        For i = 3 To intFieldIdx
                            intRowIdx = intRowIdx + 1
                            If (i = 3) Then                  '检测行
                                ' The first fixed row lands in band 1, just below the subtotal
                                ' row, and each later one a band lower.
                                intFixRowHeight = m_DetailHeight + intFixRowHeight
                                ' The label cell is widened by the serial width, like the 本页小计
                                ' label; the value cells reset intStart to one column width, which
                                ' the next row's label widens again.
                                intStart = intStart + PPV_SJF_NO_COL_WIDTH
                                strRptIdent = "FixRow" & intRowIdx
                                strRptText = CStr(drvFix(i))
                                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, intFixRowHeight, intStart, m_DetailHeight)
                                fldTmp.Calculated = True
                                fldTmp.Align = FieldAlignEnum.CenterMiddle
                                fldTmp.BorderStyle = BorderStyleEnum.Solid
                                fldTmp.BorderColor = Color.Black
                                fldTmp.LineWidth = 10
                            Else
                                InsCol = InsCol + intStart
                                strRptIdent = "FixRow" & intRowIdx
                                intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (intColCount - 1), 0)
                                ' Empty-table prints keep the row labels but blank the values.
                                If (m_blnIsPrintEmptyTbl = True) Then
                                    strRptText = " "
                                Else
                                    strRptText = CString(drvFix(i), "")
                                End If
                                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, InsCol, intFixRowHeight, intStart, m_DetailHeight)
                                fldTmp.Calculated = True
                                fldTmp.Align = FieldAlignEnum.RightMiddle
                                fldTmp.BorderStyle = BorderStyleEnum.Solid
                                fldTmp.BorderColor = Color.Black
                                fldTmp.LineWidth = 10
                            End If
                        Next
                    Next
                End If
                intStart = Me.c1rMainReport.Layout.Width / 2
                strTmpFld = ""
                ' The institution name is filled only for non-empty prints and only when
                ' PIInstitution is not null.
                If Not m_blnIsPrintEmptyTbl Then
                    If Not (G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution") Is DBNull.Value) Then
                        strTmpFld = CStr(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIInstitution"))
                    End If
                End If
                strRptIdent = "FldFtr1"
                If (m_blnIsPrintEmptyTbl = True) Then
                    strRptText = "评估机构： "
                Else : strRptText = "评估机构： " & strTmpFld
                End If
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * (intFixRowCount + 2), intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart

                strTmpFld = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PIJuridicalPerson"), "")
                strRptIdent = "FldFtr3"
                If (m_blnIsPrintEmptyTbl = True) Then
                    strRptText = "法定代表人： "
                Else : strRptText = "法定代表人： " & strTmpFld
                End If
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * (intFixRowCount + 2), intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart

                strTmpFld = ""
                If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID) Is Nothing) And Not (m_blnIsPrintEmptyTbl) Then
                    If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EIEvaluater") Is DBNull.Value) Then
                        strTmpFld = CStr(G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EIEvaluater"))
                    End If
                End If
                strRptIdent = "FldFtr2"
                If (m_blnIsPrintEmptyTbl = True) Then
                    strRptText = "评估人员： "
                Else : strRptText = "评估人员： " & strTmpFld
                End If
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight * (intFixRowCount + 3), intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart

                If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID) Is Nothing) Then
                    If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EITableFillDate") Is DBNull.Value) Then
                        dtePrtTmp = CDate(G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EITableFillDate"))
                    End If
                End If
                strRptIdent = "FldFtr3"
                strRptText = "填表日期：     年   月   日"
                If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID) Is Nothing) And Not (m_blnIsPrintEmptyTbl) Then
                    If Not (G_DataSet.Tables("INF_EvaluateInf").Rows.Find(m_TBUID)("EITableFillDate") Is DBNull.Value) Then
                        strRptText = "填表日期： " & dtePrtTmp.ToString(" yyyy年 MM月 dd日")
                    End If
                End If
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight * (intFixRowCount + 3), intStart, m_DetailHeight)
                fldTmp.Calculated = True
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart
            ElseIf m_ReportType = 4 Then
                ' Type 4 has no footer band.
                rptTotalSection.Height = 0
            ElseIf m_ReportType = 5 Then
                ' Type 5 prints two fixed signature captions in band 1 with no names filled in.
                rptTotalSection.Height = m_DetailHeight * 2
                intStart = Me.c1rMainReport.Layout.Width / 2

                strRptIdent = "FldFtr1"
                strRptText = "企业会计主管： "
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, 0, m_DetailHeight, intStart, m_DetailHeight)
                fldTmp.Calculated = False
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart

                strRptIdent = "FldFtr2"
                strRptText = "企业负责人： "
                fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intStart, m_DetailHeight, intStart, m_DetailHeight)
                fldTmp.Calculated = False
                fldTmp.Align = FieldAlignEnum.LeftTop
                fldTmp.Width = intStart
            End If

            ' A non-zero m_intPageStart adds FldFtr4 with the expression Page + start - 1, so the
            ' first page shows the start number: with a start of 5, page 3 shows 7. Empty-table
            ' prints never get it.
            If Not m_blnIsPrintEmptyTbl Then
                If (m_intPageStart <> 0) Then
                    intPageStartNo = m_intPageStart
                    strRptIdent = "FldFtr4"
                    strRptText = "Page + " & intPageStartNo & "- 1 "
                    intStart = Me.c1rMainReport.Layout.Width / 3
                    '设置页码的位置
                    Select Case m_intPageNumPos
                        Case 1
                            intPageLeft = intStart * 0
                        Case 2
                            intPageLeft = intStart * 1
                        Case 3
                            intPageLeft = intStart * 2
                    End Select
                    ' Type 3 uses band intFixRowCount + 1 of its taller footer; the other types
                    ' use band 5.
                    If (m_ReportType = 3) Then
                        ' Type 3 places the page number on the free band between its fixed rows
                        ' and the two signature lines.
                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intPageLeft, m_DetailHeight * (intFixRowCount + 1), intStart, m_DetailHeight)
                    Else
                        fldTmp = rptTotalSection.Fields.Add(strRptIdent, strRptText, intPageLeft, m_DetailHeight * 5, intStart, m_DetailHeight)
                    End If

                    fldTmp.Calculated = True
                    fldTmp.Width = intStart
                    Select Case m_intPageNumPos
                        Case 1
                            fldTmp.Align = FieldAlignEnum.LeftTop
                        Case 2
                            fldTmp.Align = FieldAlignEnum.CenterTop
                        Case 3
                            fldTmp.Align = FieldAlignEnum.RightTop
                    End Select
                End If
            End If

            rptTotalSection = Nothing

            '创建正文行
            Dim rptDetailSectioin As C1.Win.C1Report.Section = Me.c1rMainReport.Sections(SectionTypeEnum.Detail)
            ' Each detail row is one band high, the unit every other section is measured in.
            rptDetailSectioin.Height = m_DetailHeight
            rptDetailSectioin.Visible = True
            strSumRowsVisible = ""
            OnPrintStr = "Dim iLen, iCnt, uStr, testuStr" & vbCrLf & "On Error GoTo 0"
            '序号字段
            intRowIdx = 0
            InsCol = 0
            ' The serial cell is bound to [Index] for types 1 and 3, to SJCal_RowNo for type 2 and
            ' to 序号 for types 4 and 5, with the same widths as the serial caption so the columns
            ' line up with the header.
            If m_ReportType = 1 Then
                intStart = CInteger(PPV_NO_COL_WIDTH / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)
                strRptText = "[Index]"
            ElseIf m_ReportType = 2 Then
                intStart = PPV_SJF_NO_COL_WIDTH
                strRptText = "[SJCal_RowNo]"
            ElseIf m_ReportType = 3 Then
                intStart = PPV_SJF_NO_COL_WIDTH
                strRptText = "[Index]"
            ElseIf m_ReportType = 4 OrElse m_ReportType = 5 Then
                intStart = CInteger(m_dblTZBColWidthRate(0) * (Me.c1rMainReport.Layout.Width), 0)
                strRptText = "[序号]"
            End If

            ' It is named ROW_FIELD_INDEX, the same name as the column filled during numbering.
            strRptIdent = ROW_FIELD_INDEX
            fldTmp = rptDetailSectioin.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
            fldTmp.Calculated = True
            fldTmp.Align = FieldAlignEnum.CenterMiddle
            fldTmp.Width = intStart
            fldTmp.BorderStyle = BorderStyleEnum.Solid
            fldTmp.BorderColor = Color.Black
            fldTmp.LineWidth = 10

            If (m_ReportType = 1) Then
                For Each drv In dv
                    If (m_TBType = 0) OrElse (m_TBType = 1) Then
                        If (CInteger(drv("FDAnalysisUsed"), 0) = 256) Then
                            intColNum = CInt(drv("FDDisplayNo"))
                        End If
                    End If
                Next
                ' Detail columns repeat the caption loop's walk over dv, so FldDetailColN sits
                ' under FldColN with the same left edge and width, and shows the data column named
                ' by FDName.
                For Each drv In dv
                    intRowIdx = intRowIdx + 1
                    InsCol = InsCol + intStart
                    If (drv("FDDisplayWidthPrint") <= 1) Then
                        intPrintWidth = 0
                    Else
                        intPrintWidth = drv("FDDisplayWidthPrint")
                    End If
                    intStart = CInteger(intPrintWidth / intPrintWidthTotal * Me.c1rMainReport.Layout.Width, 0)
                    strRptIdent = "FldDetailCol" & intRowIdx
                    strRptText = "[" & Trim(CStr(drv("FDName"))) & "]"
                    fldTmp = rptDetailSectioin.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                    fldTmp.Calculated = True
                    objType = drv("FDType")
                    ' FDType 5 columns get a decimal format and FDType 2 a whole-number one, both
                    ' right-aligned with a 50 margin; every other type is left-aligned text.
                    Select Case objType
                        Case 5
                            fldTmp.Align = FieldAlignEnum.RightMiddle
                            fldTmp.MarginRight = 50
                            ' intSysDataGroup 1 drops thousands separators. FDDigitsOfDecimal -1
                            ' allows up to six optional decimals; a positive count N appends N
                            ' zeros when intSysDotZero is 0, or N # marks otherwise. Example: 2
                            ' digits with separators and fixed decimals gives #,##0.00. A count of
                            ' 0 leaves the format unset.
                            If G_RegInfo.intSysDataGroup = 1 Then
                                strFormat = "0."
                            ElseIf G_RegInfo.intSysDataGroup = 0 Then
                                strFormat = "#,##0."
                            End If
                            If drv("FDDigitsOfDecimal") = -1 Then
                                fldTmp.Format = strFormat & "######"
                            Else
                                If G_RegInfo.intSysDotZero = 0 Then
                                    If CDbl(Trim(CStr(drv("FDDigitsOfDecimal")))) > 0 Then
                                        For i = 1 To CInt(Trim(CStr(drv("FDDigitsOfDecimal"))))
                                            strFormat = strFormat & "0"
                                        Next
                                        fldTmp.Format = strFormat
                                    End If
                                Else
                                    If CDbl(Trim(CStr(drv("FDDigitsOfDecimal")))) > 0 Then
                                        For i = 1 To CInt(Trim(CStr(drv("FDDigitsOfDecimal"))))
                                            strFormat = strFormat & "#"
                                        Next
                                        fldTmp.Format = strFormat
                                    End If
                                End If
                            End If
                        Case 2
                            fldTmp.Align = FieldAlignEnum.RightMiddle
                            fldTmp.MarginRight = 50
                            If G_RegInfo.intSysDataGroup = 1 Then
                                fldTmp.Format = "0"
                            ElseIf G_RegInfo.intSysDataGroup = 0 Then
                                fldTmp.Format = "#,##0"
                            End If
                        Case Else
                            fldTmp.Align = FieldAlignEnum.LeftMiddle
                            fldTmp.MarginLeft = 50
                    End Select
                    ' For table type 2 each summed column appends FldPageTotalN = FldPageTotalN +
                    ' [FDName] to the script, using the running index shared with the subtotal
                    ' cells.
                    If m_TBType = 2 Then
                        If drv("FDForSubTotal") IsNot DBNull.Value AndAlso drv("FDForSubTotal") = 1 Then
                            strOnPrintTemp = "FldPageTotal" & intRowIdx
                            strSumRowsVisible = strSumRowsVisible & vbCrLf & _
                                          strOnPrintTemp & " = " & strOnPrintTemp & " + " & strRptText
                        End If
                    End If
                    fldTmp.Calculated = True
                    fldTmp.Width = intStart
                    fldTmp.BorderStyle = BorderStyleEnum.Solid
                    fldTmp.BorderColor = Color.Black
                    fldTmp.LineWidth = 10
                    fldTmp.WordWrap = False
                    OnPrintStr = OnPrintStr & vbCrLf & _
                           "If (" & strRptIdent & ".Width - " & 50 & ") < " & _
                           " iLen * " & dblCharaterUnit & " * " & 10 & _
                           " Then " & vbCrLf & "  " & _
                           strRptIdent & ".Font.Size = Int((" & strRptIdent & ".Width - " & 50 & _
                           ")/ iLen / " & 10 & _
                           ")" & vbCrLf & "Else" & vbCrLf & "  " & strRptIdent & _
                           ".Font.Size = " & dblCharaterUnit & vbCrLf & "End If"
                    fldTmp.Font.Name = PPC_REPORT_FONTNAME
                    fldTmp.Font.Size = 8
                Next
                ' The sums are wrapped so that rows labelled 小计 in the Index column are not added
                ' into the page subtotal.
                If (m_TBType = 2) Then
                    strSumRowsVisible = "If [Index] <> ""小计"" Then " & strSumRowsVisible & vbCrLf & "End If"
                End If
            ElseIf (m_ReportType = 2) Then
                ' Widths repeat the type 2 caption loop; values come from the replacement table's
                ' column 3 + intRowIdx, so the first report column reads column 4 under the 项目
                ' caption.
                For intu = 0 To m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("M0RelaCount")
                    intRowIdx = intRowIdx + 1
                    InsCol = InsCol + intStart
                    If intRowIdx = 1 Then
                        intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("M0RelaCount") * 2 + 1), 0)
                    Else
                        intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (m_DataSetUsed.Tables("MAR_Objects").Rows.Find(m_TBUID)("M0RelaCount") * 2 + 1) * 2, 0)
                    End If
                    strRptIdent = "FldDetailCol" & intRowIdx
                    strRptText = "[" & RTrim(m_DataSetUsedReplace.Columns(3 + intRowIdx).ColumnName) & "]"
                    fldTmp = rptDetailSectioin.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                    fldTmp.Calculated = True
                    If intRowIdx = 1 Then
                        fldTmp.Align = FieldAlignEnum.LeftMiddle
                        fldTmp.MarginRight = 50
                        fldTmp.MarginLeft = 50
                    Else
                        fldTmp.Align = FieldAlignEnum.RightMiddle
                        fldTmp.MarginRight = 50
                        fldTmp.MarginLeft = 50
                    End If
                    fldTmp.Width = intStart
                    fldTmp.BorderStyle = BorderStyleEnum.Solid
                    fldTmp.BorderColor = Color.Black
                    fldTmp.LineWidth = 10
                Next
            ElseIf (m_ReportType = 3) Then
                ' Type 3 columns repeat the caption widths. Double columns are right-aligned,
                ' formatted by ZeroAfterDot, tagged 1 and, for table type 1, added into
                ' FldPageTotal(intRowIdx - 1); String columns are left-aligned and other types
                ' keep the default alignment.
                For i = 2 To intColCount
                    intRowIdx = intRowIdx + 1
                    InsCol = InsCol + intStart
                    intStart = CInteger((Me.c1rMainReport.Layout.Width - 500) / (intColCount - 1), 0)
                    strRptIdent = "FldDetailCol" & intRowIdx
                    strRptText = "[" & G_DataSet.Tables(m_TBName).Columns(i).ColumnName & "]"
                    fldTmp = rptDetailSectioin.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                    fldTmp.Calculated = True
                    strColType = G_DataSet.Tables(m_TBName).Columns(i).DataType.ToString
                    If strColType = GetType(Double).ToString Then
                        fldTmp.Align = FieldAlignEnum.RightMiddle
                        fldTmp.MarginRight = 50
                        ZeroAfterDot(fldTmp)
                        If (m_TBType = 1) Then
                            strOnPrintTemp = "FldPageTotal" & (intRowIdx - 1)
                            strSumRowsVisible = strSumRowsVisible & vbCrLf & _
                               strOnPrintTemp & " = " & strOnPrintTemp & " + " & strRptText
                        End If
                        fldTmp.Tag = 1
                    ElseIf strColType = GetType(String).ToString Then
                        fldTmp.Align = FieldAlignEnum.LeftMiddle
                        fldTmp.MarginLeft = 50
                    End If
                    fldTmp.Calculated = True
                    fldTmp.BorderStyle = BorderStyleEnum.Solid
                    fldTmp.BorderColor = Color.Black
                    fldTmp.LineWidth = 10
                    fldTmp.WordWrap = False
                    OnPrintStr = OnPrintStr & vbCrLf & _
                           "If (" & strRptIdent & ".Width - " & 50 & ") < " & _
                           " iLen * " & dblCharaterUnit & " * " & 10 & _
                           " Then " & vbCrLf & "  " & _
                           strRptIdent & ".Font.Size = Int((" & strRptIdent & ".Width - " & 50 & _
                           ")/ iLen / " & 10 & _
                           ")" & vbCrLf & "Else" & vbCrLf & "  " & strRptIdent & _
                           ".Font.Size = " & dblCharaterUnit & vbCrLf & "End If"
                    fldTmp.Font.Name = PPC_REPORT_FONTNAME
                    fldTmp.Font.Size = 8
                Next
                If (m_TBType = 1) Then
                    strSumRowsVisible = "If [Index] <> ""小计"" Then " & strSumRowsVisible & vbCrLf & "End If"
                End If

            ElseIf m_ReportType = 4 OrElse m_ReportType = 5 Then
                intStart = intStart
                ' Alignment follows the column's .NET type name: String left, Double right with
                ' ZeroAfterDot, Int32 right except the type 5 column named " 序号" with its leading
                ' space, which is centred.
                For i = 1 To m_DataSetUsedReplace.Columns.Count - 1
                    InsCol = InsCol + intStart
                    intStart = CInteger(m_dblTZBColWidthRate(i) * (Me.c1rMainReport.Layout.Width), 0)
                    strRptIdent = "FldDetailCol" & i
                    strRptText = "[" & RTrim(m_DataSetUsedReplace.Columns(i).ColumnName) & "]"
                    fldTmp = rptDetailSectioin.Fields.Add(strRptIdent, strRptText, InsCol, 0, intStart, m_DetailHeight)
                    fldTmp.Calculated = True
                    If m_DataSetUsedReplace.Columns(i).DataType.Name = "String" Then
                        fldTmp.Align = FieldAlignEnum.LeftMiddle
                        fldTmp.MarginLeft = 50
                    ElseIf m_DataSetUsedReplace.Columns(i).DataType.Name = "Double" Then
                        fldTmp.Align = FieldAlignEnum.RightMiddle
                        fldTmp.MarginRight = 50
                        ZeroAfterDot(fldTmp)
                    ElseIf m_DataSetUsedReplace.Columns(i).DataType.Name = "Integer" Then
                        fldTmp.Align = FieldAlignEnum.RightMiddle
                        fldTmp.MarginRight = 50
                    ElseIf m_DataSetUsedReplace.Columns(i).DataType.Name = "Int32" Then
                        fldTmp.MarginRight = 50
                        If ((m_ReportType = 5) AndAlso (m_DataSetUsedReplace.Columns(i).ColumnName = " 序号")) Then
                            fldTmp.Align = FieldAlignEnum.CenterMiddle
                        Else
                            fldTmp.Align = FieldAlignEnum.RightMiddle
                        End If
                    End If
                    fldTmp.BorderStyle = BorderStyleEnum.Solid
                    fldTmp.BorderColor = Color.Black
                    fldTmp.LineWidth = 10
                Next
            End If

            ' The per-row summing script is appended to whatever OnPrint script the detail section
            ' already has, and only when some column is summed.
            If Not strSumRowsVisible = "" Then
                rptDetailSectioin.OnPrint = rptDetailSectioin.OnPrint & vbCrLf & strSumRowsVisible
            End If
            rptDetailSectioin = Nothing

        Finally
            If Err.Description.Length > 0 Then
                objErr = Err.Description
            End If
        End Try

    End Sub
#End Region
#End Region
End Class
