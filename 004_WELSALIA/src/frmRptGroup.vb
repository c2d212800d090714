''' <summary>
''' Builds, previews and prints four analysis reports from the main project's and its subsidiaries'
''' T2 and T5 data held in shared global datasets. On load, InitializeReportData merges those
''' sources into two working tables, m_DataTableT2 and m_DataTableT5, and computes growth amounts,
''' rates and coefficient-weighted figures row by row. The report-type menu sets m_ReportType and
''' refills the sub-item combo through SetComboSubItems. RefreshReport then runs RefreshReportData,
''' which copies, filters, renumbers and pads the chosen table and fills m_ReportElement, and only
''' after that CreateReportDefinitions, which turns m_ReportElement and m_DataViewUsed into C1Report
''' header, detail and footer sections for the ppv preview. While a report prints,
''' c1rMainReport_PrintSection shrinks detail fonts so values fit their cells.
''' </summary>
Public Class frmRptGroup
    Inherits WELSALIA.FrmMdiChild
    ''' <summary>
    ''' One report column. FieldName is both the detail field's name and the caption printed in the
    ''' column header. FieldWidth is in twips and is used directly as the field width. FieldText is
    ''' the detail field's expression, either a bracketed column name or a calculated expression.
    ''' FieldFormat, when not empty, becomes the detail field's number format.
    ''' </summary>
    Private Structure StructFieldElement
        Dim FieldName As String
        Dim FieldWidth As Integer
        Dim FieldText As String
        Dim FieldAlign As C1.Win.C1Report.FieldAlignEnum
        Dim FieldFormat As String
    End Structure
    ''' <summary>
    ''' The whole layout that RefreshReportData prepares and CreateReportDefinitions consumes:
    ''' title, page orientation, the column header's height counted in detail-row units, and the
    ''' ordered field list whose widths are laid left to right.
    ''' </summary>
    Private Structure StructReportElement
        Dim ReportTitle As String
        Dim ReportOrientation As C1.Win.C1Report.OrientationEnum
        Dim ReportFieldTitleHeight As Integer
        Dim FieldArray() As StructFieldElement
    End Structure

    ''' <summary>
    ''' Report type codes held in m_ReportType; each picks one Case in RefreshReport and
    ''' RefreshReportData and one menu handler below.
    ''' </summary>
    Private Const ANAYSIS_TYPE_00 As Integer = 0
    Private Const ANAYSIS_TYPE_01 As Integer = 1
    Private Const ANAYSIS_TYPE_02 As Integer = 2
    Private Const ANAYSIS_TYPE_03 As Integer = 3

    ''' <summary>
    ''' Size of FieldArray per report type. For type 00 this is the minimum (index, subject, book
    ''' value, appraised value), and one is added for each ticked column check box, so type 00 has 4
    ''' to 8 fields.
    ''' </summary>
    Private Const ANAYSIS_COLNUM_00 As Integer = 4
    Private Const ANAYSIS_COLNUM_01 As Integer = 16
    Private Const ANAYSIS_COLNUM_02 As Integer = 9
    Private Const ANAYSIS_COLNUM_03 As Integer = 16

    ''' <summary>
    ''' Report names that RefreshReport assigns to HeadName; CreateReportDefinitions copies HeadName
    ''' into the report's ReportName.
    ''' </summary>
    Private Const TITLE_STRING_00 As String = "评估结果统计表"
    Private Const TITLE_STRING_01 As String = "固定资产分析表"
    Private Const TITLE_STRING_02 As String = "明细科目增值分析表"
    Private Const TITLE_STRING_03 As String = "净资产折合分析表"

    ''' <summary>
    ''' Subject-name suffix that marks the net-asset line. Subsidiary T2 rows whose subject ends
    ''' with it get the overlap calculations, and report type 03 filters on it with a Like pattern.
    ''' </summary>
    Private Const T2KM_STRING_JZC As String = "净资产"

    ''' <summary>
    ''' Button ids passed to AddMenuBtn in InitializeReportForm and received back as intClick in
    ''' frmRptGroup_Button_Click; the two lists must stay in step.
    ''' </summary>
    Private Const BAR1_BTN_REPORTTYPE As Integer = 1
    Private Const BAR1_BTN_ZOOM As Integer = 2
    Private Const BAR1_BTN_ZOOM_OUT As Integer = 3
    Private Const BAR1_BTN_ZOOM_IN As Integer = 4
    Private Const BAR1_BTN_PREVIOUS_PAGE As Integer = 5
    Private Const BAR1_BTN_NEXT_PAGE As Integer = 6

    Private Const BAR2_BTN_PRINT As Integer = 7
    Private Const BAR2_BTN_HELP As Integer = 8

    ''' <summary>
    ''' PPC_MARGIN is in pixels around the preview control. PPC_FIELD_MARGIN is the twips of inner
    ''' padding on left- or right-aligned cells. PPC_DETAIL_T2_ROWS is the fallback rows per page
    ''' for type 00, and PPC_DETAIL_LINEWIDTH is the cell border width.
    ''' </summary>
    Private Const PPC_MARGIN As Integer = 10
    Private Const PPC_FIELD_MARGIN As Integer = 50
    Private Const PPC_DETAIL_T2_ROWS As Integer = 37
    Private Const PPC_DETAIL_LINEWIDTH As Integer = 10
    ''' <summary>
    ''' Twips per inch; every report width, height and margin below is in twips, so inch values are
    ''' multiplied by this.
    ''' </summary>
    Private Const CONST_INCH_TWIPS As Integer = 1440
    Private Const PPC_REPORT_FONTNAME As String = "宋体"
    ''' <summary>
    ''' Detail text starts at 8 points and c1rMainReport_PrintSection lowers it in 0.5-point steps
    ''' to no less than 6.5 points when a value is wider than its cell.
    ''' </summary>
    Private Const PPC_REPORT_FONTSIZE As Double = 8.0#
    Private Const PPC_REPORT_SMALL_FONTSIZE As Double = 6.5#
    Private Const PPC_TITLE_FONTNAME As String = "黑体"
    Private Const PPC_TITLE_FONTSIZE As Double = 18.0#
    Private Const PPC_REPORT_FONTSIZE_MINUS_STEP As Double = 0.5#

    ''' <summary>
    ''' Preview zoom factors: each toolbar or mouse step adds or removes 0.05, limited to 0.25 and
    ''' 2, and the preview opens at 0.7.
    ''' </summary>
    Private Const PPV_ZOOM_SCOPE As Double = 0.05
    Private Const PPV_ZOOM_INIT As Double = 0.7
    Private Const PPV_ZOOM_MAX As Double = 2
    Private Const PPV_ZOOM_MIN As Double = 0.25
    Private Const PPV_NO_COL_WIDTH As Integer = 30

    ''' <summary>
    ''' Index value given to padding rows. It is the largest Int16, so in the Int16 index column
    ''' padding rows sort after every real row, and the index field's expression prints them blank.
    ''' </summary>
    Private Const TMP_NEW_ROWNO16 As Int32 = 32767

    ''' <summary>
    ''' Column names of the T2 and T5 working tables. The same strings also appear as literals in
    ''' RowFilter, Sort and "[...]" field expressions (for example "序号 ASC" and "[被投资企业名称]"), so
    ''' renaming one constant means changing those literals too.
    ''' </summary>
    Private Const TITLE_FIELD_INDEX As String = "序号"
    Private Const TITLE_FIELD_PJNAME As String = "项目名称"
    Private Const TITLE_FIELD_KMNAME As String = "科目名称"
    Private Const TITLE_FIELD_AFNAME As String = "被投资企业名称"
    Private Const TITLE_FIELD_PICLIENT As String = "评估机构"
    Private Const TITLE_FIELD_STOCKFLG As String = "汇总范围"
    Private Const TITLE_FIELD_PIEVALUATEMODE As String = "评估方法"
    Private Const TITLE_FIELD_COEF As String = "折至总公司投资比例"
    Private Const TITLE_FIELD_ZM As String = "账面价值"
    Private Const TITLE_FIELD_ZM01 As String = "账面原值"
    Private Const TITLE_FIELD_ZM02 As String = "账面净值"
    Private Const TITLE_FIELD_PG As String = "评估价值"
    Private Const TITLE_FIELD_PG01 As String = "评估原值"
    Private Const TITLE_FIELD_PG02 As String = "评估净值"
    Private Const TITLE_FIELD_OL As String = "重复净资产"
    Private Const TITLE_FIELD_OL_JZC As String = "净资产*"
    Private Const TITLE_FIELD_OL_ZZE As String = "增减额*"
    Private Const TITLE_FIELD_OL_ZZL As String = "增减率*"
    Private Const TITLE_FIELD_OL_ZH01 As String = "账面净资产折至集团"
    Private Const TITLE_FIELD_OL_ZH02 As String = "评估后净资产折至集团"
    Private Const TITLE_FIELD_OL_ZH03 As String = "净资产增减额折至集团*"
    Private Const TITLE_FIELD_OL_ZH04 As String = "净资产增减率折至集团*"
    Private Const TITLE_FIELD_TZ As String = "调整值"
    Private Const TITLE_FIELD_TZ_ZM As String = "调整后帐面值"
    Private Const TITLE_FIELD_ZZE As String = "增值额"
    Private Const TITLE_FIELD_ZZL As String = "增值率"
    Private Const TITLE_FIELD_ZZE01 As String = "原值增值额"
    Private Const TITLE_FIELD_ZZE02 As String = "净值增值额"
    Private Const TITLE_FIELD_ZZL01 As String = "原值增值率"
    Private Const TITLE_FIELD_ZZL02 As String = "净值增值率"
    Private Const TITLE_FIELD_ZH01 As String = "增值额折至集团"
    Private Const TITLE_FIELD_ZH02 As String = "原值增减值折至集团"
    Private Const TITLE_FIELD_ZH03 As String = "净值增减值折至集团"

    ''' <summary>
    ''' Current report type, one of the ANAYSIS_TYPE_xx codes; RefreshReport and RefreshReportData
    ''' branch on it.
    ''' </summary>
    Private m_ReportType As Integer
    ''' <summary>
    ''' Per-refresh copy of T2 or T5 that the report renders. Working on a copy lets padding rows be
    ''' added and zeros blanked without changing the source tables, which are reused for every
    ''' refresh.
    ''' </summary>
    Private m_DataTableUsed As DataTable
    ''' <summary>
    ''' DefaultView of m_DataTableUsed carrying the filter and sort for the current selection;
    ''' CreateReportDefinitions hands it to the report as its Recordset.
    ''' </summary>
    Private m_DataViewUsed As DataView
    ''' <summary>
    ''' Filled by RefreshReportData and read by CreateReportDefinitions; if RefreshReportData skips
    ''' a branch, the previous report's field list is still here.
    ''' </summary>
    Private m_ReportElement As StructReportElement
    ''' <summary>
    ''' Working tables built by InitializeReportData: T2 holds book, appraised and adjusted values
    ''' with growth figures per subject, and T5 holds original and net values per subject, for the
    ''' main project and each included subsidiary.
    ''' </summary>
    Private m_DataTableT2 As DataTable
    Private m_DataTableT5 As DataTable

    ''' <summary>
    ''' Cleared by SetComboSubItems while it rebinds the combo, so the selection changes caused by
    ''' rebinding do not rebuild the report; the combo handler checks it.
    ''' </summary>
    Private m_RefreshFlag As Boolean

    ''' <summary>
    ''' Detail rows per page, also the block size that padding fills up to; set by RefreshReport
    ''' before each rebuild.
    ''' </summary>
    Private m_DetailRows As Integer
    ''' <summary>
    ''' Height of one detail row in twips, derived in CreateReportDefinitions from the page length
    ''' and m_DetailRows; header and footer heights are multiples of it.
    ''' </summary>
    Private m_DetailHeight As Double

    ''' <summary>
    ''' Creates empty tables up front so the Clear and Reset calls in InitializeReportData and
    ''' RefreshReportData always have an object to act on.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是Windows窗体设计器所必需的。
        InitializeComponent()
        m_DataTableUsed = New DataTable
        m_DataViewUsed = New DataView
        m_DataTableT2 = New DataTable("T2")
        m_DataTableT5 = New DataTable("T5")
    End Sub

    ''' <summary>
    ''' Load sequence: toolbar and layout first, then the working tables, then the default report
    ''' type, combo list and first report. Any exception is swallowed, so a failure leaves the form
    ''' open without a report.
    ''' </summary>
    Private Sub frmChild_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lets combo selection changes refresh the report until SetComboSubItems clears the flag
        ' during rebinding.
        m_RefreshFlag = True

        Try
            InitializeReportForm()
            labName.Width = 400
            ' Must run before SetComboSubItems and RefreshReport, because both read the global
            ' project data and the working tables it builds.
            InitializeReportData()

            m_ReportType = ANAYSIS_TYPE_00
            ' Marks the first analysis menu command as checked so the menu matches the type 00
            ' default set just above.
            c1clGroupAnalysis1.Command.Checked = True
            SetComboSubItems()
            RefreshReport()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays out the tool panel, check boxes and preview whenever the form size changes.
    ''' </summary>
    Private Sub frmChild_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        SetFormLayout()
    End Sub

    ''' <summary>
    ''' Dispatches toolbar clicks by the id given to AddMenuBtn; errors in any action are swallowed.
    ''' </summary>
    Private Sub frmRptGroup_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        Dim BtnPoint As System.Drawing.Point
        Try
            Select Case intClick
                Case BAR1_BTN_REPORTTYPE  ''选择统计表类型
                    ' The two menu buttons pop their context menus at the point that GetBtnsWidth
                    ' and GetBtnsY return for the clicked button.
                    BtnPoint.X = GetBtnsWidth(intClick)
                    BtnPoint.Y = GetBtnsY()
                    C1AnalysisTableMenu.ShowContextMenu(Me, BtnPoint)
                Case BAR1_BTN_ZOOM  ''缩放
                    BtnPoint.X = GetBtnsWidth(intClick)
                    BtnPoint.Y = GetBtnsY()
                    C1ZoomMenu.ShowContextMenu(Me, BtnPoint)
                Case BAR1_BTN_ZOOM_OUT  ''放大
                    ' The limit is tested before stepping, so zoom stops at the first value at or
                    ' past PPV_ZOOM_MAX; the next step below mirrors this at PPV_ZOOM_MIN.
                    If ppv.Zoom < PPV_ZOOM_MAX Then ppv.Zoom = ppv.Zoom + PPV_ZOOM_SCOPE
                Case BAR1_BTN_ZOOM_IN ''缩小
                    If ppv.Zoom > PPV_ZOOM_MIN Then ppv.Zoom = ppv.Zoom - PPV_ZOOM_SCOPE
                Case BAR1_BTN_PREVIOUS_PAGE ''前一页
                    ' StartPage never goes below 0; going forward is capped only at 10000, not at
                    ' the page count.
                    If ppv.StartPage > 0 Then ppv.StartPage -= 1
                Case BAR1_BTN_NEXT_PAGE ''后一页
                    If ppv.StartPage < 10000 Then ppv.StartPage += 1
                Case BAR2_BTN_PRINT ''打印
                    ' The dialog starts from the document's current printer settings and allows
                    ' page ranges but not printing to file or a selection.
                    Dim prtDlg As New PrintDialog
                    prtDlg.PrinterSettings = ppv.Document.PrinterSettings
                    prtDlg.AllowSomePages = True
                    prtDlg.AllowPrintToFile = False
                    prtDlg.AllowSelection = False

                    ' Only on OK are the chosen settings copied back and the document printed;
                    ' Cancel leaves the previous settings in place.
                    If prtDlg.ShowDialog = DialogResult.OK Then
                        ppv.Document.PrinterSettings = prtDlg.PrinterSettings
                        ppv.Document.Print()
                    End If
                Case BAR2_BTN_HELP    '帮助
            End Select
        Catch ex As Exception
        End Try

    End Sub

#Region "用The Report 进行预览＆打印...等功能的实现代码。"

    ''' <summary>
    ''' The zoom menu entries set absolute factors; the step buttons and mouse clicks then move from
    ''' whichever factor was set last.
    ''' </summary>
    Private Sub c1cmdZoom200_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom200.Click
        '变更放大比例
        ppv.Zoom = 2.0
    End Sub

    Private Sub c1cmdZoom100_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom100.Click
        '变更放大比例
        ppv.Zoom = 1.0
    End Sub

    Private Sub c1cmdZoom75_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom75.Click
        '变更放大比例
        ppv.Zoom = 3 / 4
    End Sub

    Private Sub c1cmdZoom50_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom50.Click
        '变更放大比例
        ppv.Zoom = 1 / 2
    End Sub

    Private Sub c1cmdZoom25_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom25.Click
        '变更放大比例
        ppv.Zoom = 1 / 4
    End Sub

    ''' <summary>
    ''' Identical to the one-page entry: one page in a 1 by 1 grid with AutoZoom fitting it to the
    ''' window.
    ''' </summary>
    Private Sub c1cmdFitWindow_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdFitWindow.Click
        ppv.Rows = 1
        ppv.Columns = 1
        ppv.AutoZoom = True
    End Sub

    Private Sub c1cmdOnePage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdOnePage.Click
        ppv.Rows = 1
        ppv.Columns = 1
        ppv.AutoZoom = True
    End Sub

    ''' <summary>
    ''' Shows two pages side by side, with AutoZoom fitting both into the window.
    ''' </summary>
    Private Sub c1cmdTwoPage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdTwoPage.Click
        ppv.Rows = 1
        ppv.Columns = 2
        ppv.AutoZoom = True
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the report on demand with the current type, combo selection and column check boxes.
    ''' </summary>
    Private Sub ubRefresh_BtnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ubRefresh.BtnClick
        RefreshReport()
    End Sub

    ''' <summary>
    ''' Type 00 is the only type that uses the four optional column check boxes, so they are shown
    ''' here and hidden by the other three handlers.
    ''' </summary>
    Private Sub c1cmdGroup01_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdGroup01.Click
        chkT2Col1.Visible = True
        chkT2Col2.Visible = True
        chkT2Col3.Visible = True
        chkT2Col4.Visible = True
        ' The four commands act as one exclusive group: each handler checks its own command and
        ' clears the other three.
        c1cmdGroup01.Checked = True
        c1cmdGroup02.Checked = False
        c1cmdGroup03.Checked = False
        c1cmdGroup04.Checked = False
        m_ReportType = ANAYSIS_TYPE_00
        ' Refills the combo for the new type before refreshing, because RefreshReportData reads
        ' the combo's selection.
        SetComboSubItems()
        RefreshReport()
    End Sub

    ''' <summary>
    ''' Type 01 reads T5, so the combo is refilled with the main project's T5 subjects before the
    ''' refresh.
    ''' </summary>
    Private Sub c1cmdGroup02_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdGroup02.Click
        chkT2Col1.Visible = False
        chkT2Col2.Visible = False
        chkT2Col3.Visible = False
        chkT2Col4.Visible = False
        c1cmdGroup01.Checked = False
        c1cmdGroup02.Checked = True
        c1cmdGroup03.Checked = False
        c1cmdGroup04.Checked = False
        m_ReportType = ANAYSIS_TYPE_01
        SetComboSubItems()
        RefreshReport()
    End Sub

    ''' <summary>
    ''' Type 02 reads T2 filtered by subject, so the combo is refilled with the main project's T2
    ''' subjects.
    ''' </summary>
    Private Sub c1cmdGroup03_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdGroup03.Click
        chkT2Col1.Visible = False
        chkT2Col2.Visible = False
        chkT2Col3.Visible = False
        chkT2Col4.Visible = False
        c1cmdGroup01.Checked = False
        c1cmdGroup02.Checked = False
        c1cmdGroup03.Checked = True
        c1cmdGroup04.Checked = False
        m_ReportType = ANAYSIS_TYPE_02
        SetComboSubItems()
        RefreshReport()
    End Sub

    ''' <summary>
    ''' Type 03 has no sub-item, so the combo and refresh button are hidden and SetComboSubItems is
    ''' not called; it makes them visible again when another type is chosen.
    ''' </summary>
    Private Sub c1cmdGroup04_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdGroup04.Click
        cmbSubItem.Visible = False
        ubRefresh.Visible = False
        chkT2Col1.Visible = False
        chkT2Col2.Visible = False
        chkT2Col3.Visible = False
        chkT2Col4.Visible = False
        c1cmdGroup01.Checked = False
        c1cmdGroup02.Checked = False
        c1cmdGroup03.Checked = False
        c1cmdGroup04.Checked = True
        m_ReportType = ANAYSIS_TYPE_03
        RefreshReport()
    End Sub

    ''' <summary>
    ''' A user selection rebuilds the report at once, but only while m_RefreshFlag is set, so
    ''' selections made during SetComboSubItems are ignored.
    ''' </summary>
    Private Sub cmbSubItem_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSubItem.SelectedValueChanged
        If m_RefreshFlag Then
            RefreshReport()
            ' Moves focus off the combo to the refresh button after the rebuild.
            ubRefresh.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs as each section prints. For detail sections it shrinks each field's font until its
    ''' formatted text fits the field width or the font reaches 6.5 points. The field objects are
    ''' shared by every detail row, so the size is recomputed per row.
    ''' </summary>
    Private Sub c1rMainReport_PrintSection(ByVal sender As Object, ByVal e As C1.Win.C1Report.ReportEventArgs) Handles c1rMainReport.PrintSection
        ' Font shrinking applies only when the intSysAutoReduce setting is 0; otherwise detail
        ' text keeps the report font.
        If G_RegInfo.intSysAutoReduce = 0 Then
            If e.Section = C1.Win.C1Report.SectionTypeEnum.Detail Then
                Dim oField As C1.Win.C1Report.Field
                Dim iBarCode As Integer
                Dim oGraphics As Graphics
                Dim dblFontSize As Double
                Dim oSizeF As System.Drawing.SizeF
                Dim strText As String

                ' The form's Graphics is used only to measure text; it is disposed in the Finally
                ' together with the measuring font.
                oGraphics = Me.CreateGraphics
                Dim oFont As New System.Drawing.Font(PPC_REPORT_FONTNAME, 8)

                Try
                    For Each oField In c1rMainReport.Sections.Detail.Fields
                        ' Empty fields are skipped and keep whatever size they last had.
                        If oField.Value Is Nothing Then Continue For
                        iBarCode = 0
                        ' Resets to 8 points first, so a size reduced for a long value on an
                        ' earlier row does not carry over to this one.
                        oField.Font.Size = 8

                        ' Formats the value the same way the field prints it, so the measured
                        ' width matches the printed text.
                        If oField.Format IsNot Nothing And oField.Format <> "" Then
                            strText = CString(Format(oField.Value, oField.Format), "")
                        Else
                            strText = oField.Value.ToString
                        End If
                        oSizeF = oGraphics.MeasureString(strText, oFont)

                        dblFontSize = 8
                        ' Field width is in twips and the measured text is in pixels, so the width
                        ' is converted with DpiX/1440. At 96 DPI an 864-twip field is 57.6 pixels;
                        ' text measuring 70 pixels at 8 points tries 7.5, 7 and 6.5 and then stops
                        ' at 6.5 even if it is still too wide.
                        Do While oSizeF.Width >= oField.Width * oGraphics.DpiX / 1440 AndAlso _
                            dblFontSize > PPC_REPORT_SMALL_FONTSIZE
                            dblFontSize = dblFontSize - PPC_REPORT_FONTSIZE_MINUS_STEP
                            oFont.Dispose()
                            oFont = New System.Drawing.Font(PPC_REPORT_FONTNAME, dblFontSize)
                            oSizeF = oGraphics.MeasureString(strText, oFont)
                        Loop
                        ' The size applies only to the current detail row, because the next row
                        ' resets it to 8.
                        oField.Font.Size = dblFontSize
                    Next
                Catch ex As Exception
                Finally
                    oFont.Dispose()
                    oGraphics.Dispose()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Left click zooms in and right click zooms out by one step, with the same limits as the
    ''' toolbar buttons.
    ''' </summary>
    Private Sub ppv_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ppv.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If ppv.Zoom < PPV_ZOOM_MAX Then ppv.Zoom = ppv.Zoom + PPV_ZOOM_SCOPE
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            If ppv.Zoom > PPV_ZOOM_MIN Then ppv.Zoom = ppv.Zoom - PPV_ZOOM_SCOPE
        End If
    End Sub

    ''' <summary>
    ''' Lays out the form: fills its parent, stretches the tool panel, lines up the combo and check
    ''' boxes, and sizes the preview to fill what is left.
    ''' </summary>
    Private Sub SetFormLayout()
        Me.Dock = DockStyle.Fill

        PanelToolEx.Width = CInteger(Me.Width, 0)
        ' Only visible controls are positioned. Type 03 hides the combo, and types 01 to 03 hide
        ' the check boxes.
        If cmbSubItem.Visible Then
            cmbSubItem.Left = PanelToolEx.Left + 10
            cmbSubItem.Width = 200
        End If
        If chkT2Col1.Visible Then
            ' The check boxes are chained left to right, each starting where the previous one
            ' ends, beginning 10 pixels after the combo.
            chkT2Col1.Left = cmbSubItem.Left + cmbSubItem.Width + 10
            chkT2Col2.Left = chkT2Col1.Left + chkT2Col1.Width
            chkT2Col3.Left = chkT2Col2.Left + chkT2Col2.Width
            chkT2Col4.Left = chkT2Col3.Left + chkT2Col3.Width
        End If
        ubRefresh.Dock = DockStyle.Right

        ppv.Left = Me.Left + PPC_MARGIN
        ' The preview sits below the header and both tool panels with a PPC_MARGIN gap; its height
        ' subtracts the same panels and a margin on each side.
        ppv.Top = Me.Top + Me.panHead.Height + PanelTool.Height + PanelToolEx.Height + PPC_MARGIN
        ppv.Width = Me.Width - 2 * PPC_MARGIN
        ppv.Height = Me.Height - Me.panHead.Height - PanelTool.Height - PanelToolEx.Height - 2 * PPC_MARGIN

    End Sub

    ''' <summary>
    ''' Adds the toolbar buttons, whose ids come back through Button_Click, sizes the extra tool
    ''' panel and sets the initial zoom.
    ''' </summary>
    Private Sub InitializeReportForm()
        AddMenuBtn("分析菜单▼", True, BAR1_BTN_REPORTTYPE)
        AddMenuBtn("缩放▼", True, BAR1_BTN_ZOOM)
        AddMenuBtn("放大", True, BAR1_BTN_ZOOM_OUT)
        AddMenuBtn("缩小", True, BAR1_BTN_ZOOM_IN)
        AddMenuBtn("前一页", True, BAR1_BTN_PREVIOUS_PAGE)
        AddMenuBtn("后一页", True, BAR1_BTN_NEXT_PAGE)
        AddMenuBtn("打印", False, BAR2_BTN_PRINT)

        ' The extra tool panel holding the combo, check boxes and refresh button is made 2 pixels
        ' taller than the main tool panel.
        PanelToolEx.Height = PanelTool.Height + 2
        PanelToolEx.DockPadding.Left = 12
        PanelToolEx.DockPadding.Right = 22

        SetFormLayout()
        ' Initial zoom of 0.7, from which the step buttons move.
        ppv.Zoom = PPV_ZOOM_INIT
    End Sub

    ''' <summary>
    ''' Builds m_DataTableT2 and m_DataTableT5. Rows come first from the main project, then from
    ''' each subsidiary with GroupAddFlag above 0, in ascending GroupAddFlag order. The index column
    ''' numbers rows continuously across all projects. Subsidiary rows also carry group-info values
    ''' and coefficient-weighted results. Any exception is shown in a message box, and the tables
    ''' keep whatever rows were added before it.
    ''' </summary>
    Private Sub InitializeReportData()
        Dim bolT2Calc As Boolean
        Dim dblT2Proportion, dblT2Overlap As Double
        Dim oDataRow As DataRow
        Dim oDataRowView As DataRowView
        Dim oDataView As New DataView
        Dim iIndex, iLenght, iFilialeIndex As Integer
        Dim strT2KMIsh, strProjectID, strFilialeID, strT2PIEvaluateMode As String
        Dim obj As StructFiliale
        Dim oException As Exception
        Dim dblT2PIEvaluateType As Double
        Try
            ' The main project's PIUID names its tables in G_DataSetFilialeT2 and
            ' G_DataSetFilialeT5 and is stored in PJNAME for its T2 rows. If it is empty, nothing
            ' is built and both tables stay as they were.
            strFilialeID = G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIUID").ToString
            If strFilialeID <> "" Then
                ' Clear followed by Reset drops rows and columns, so the schema below can be added
                ' again without duplicate-column errors.
                m_DataTableT2.Clear()
                m_DataTableT2.Reset()
                m_DataTableT5.Clear()
                m_DataTableT5.Reset()
                ' T2 schema: text columns describe the row, and Double columns hold amounts, the
                ' coefficient, growth figures and the net-asset overlap results used by type 03.
                With m_DataTableT2
                    .Columns.Add(TITLE_FIELD_INDEX, GetType(Int16))
                    .Columns.Add(TITLE_FIELD_PJNAME, GetType(String))
                    .Columns.Add(TITLE_FIELD_KMNAME, GetType(String))
                    .Columns.Add(TITLE_FIELD_AFNAME, GetType(String))
                    .Columns.Add(TITLE_FIELD_PICLIENT, GetType(String))
                    .Columns.Add(TITLE_FIELD_STOCKFLG, GetType(String))
                    .Columns.Add(TITLE_FIELD_PIEVALUATEMODE, GetType(String))
                    .Columns.Add(TITLE_FIELD_COEF, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZM, GetType(Double))
                    .Columns.Add(TITLE_FIELD_PG, GetType(Double))
                    .Columns.Add(TITLE_FIELD_TZ, GetType(Double))
                    .Columns.Add(TITLE_FIELD_TZ_ZM, GetType(Double))
                    .Columns.Add(TITLE_FIELD_OL, GetType(Double))
                    .Columns.Add(TITLE_FIELD_OL_JZC, GetType(Double))
                    .Columns.Add(TITLE_FIELD_OL_ZZE, GetType(Double))
                    .Columns.Add(TITLE_FIELD_OL_ZZL, GetType(Double))
                    .Columns.Add(TITLE_FIELD_OL_ZH01, GetType(Double))
                    .Columns.Add(TITLE_FIELD_OL_ZH02, GetType(Double))
                    .Columns.Add(TITLE_FIELD_OL_ZH03, GetType(Double))
                    .Columns.Add(TITLE_FIELD_OL_ZH04, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZZE, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZZL, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZH01, GetType(Double))
                End With
                ' T5 schema: there is no PJNAME column, so T5 reports can filter only by subject,
                ' and values are split into original and net amounts.
                With m_DataTableT5
                    .Columns.Add(TITLE_FIELD_INDEX, GetType(Int16))
                    .Columns.Add(TITLE_FIELD_KMNAME, GetType(String))
                    .Columns.Add(TITLE_FIELD_AFNAME, GetType(String))
                    .Columns.Add(TITLE_FIELD_PICLIENT, GetType(String))
                    .Columns.Add(TITLE_FIELD_STOCKFLG, GetType(String))
                    .Columns.Add(TITLE_FIELD_PIEVALUATEMODE, GetType(String))
                    .Columns.Add(TITLE_FIELD_COEF, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZM01, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZM02, GetType(Double))
                    .Columns.Add(TITLE_FIELD_PG01, GetType(Double))
                    .Columns.Add(TITLE_FIELD_PG02, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZZE01, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZZL01, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZZE02, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZZL02, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZH02, GetType(Double))
                    .Columns.Add(TITLE_FIELD_ZH03, GetType(Double))
                End With

                ' Exchange sort of the shared G_FilialeProject array by ascending GroupAddFlag,
                ' swapping whole entries. It reorders the global array in place, which sets the
                ' order in which subsidiary rows are appended below.
                For iIndex = 0 To G_FilialeProject.Length - 1
                    For iFilialeIndex = iIndex + 1 To G_FilialeProject.Length - 1
                        If G_FilialeProject(iIndex).GroupAddFlag > G_FilialeProject(iFilialeIndex).GroupAddFlag Then
                            obj = G_FilialeProject(iIndex)
                            G_FilialeProject(iIndex) = G_FilialeProject(iFilialeIndex)
                            G_FilialeProject(iFilialeIndex) = obj
                        End If
                    Next
                Next

                ' Running row number for the index column. It continues through the subsidiary
                ' loop so every T2 row has a unique, increasing index; T5 restarts it at 0.
                iLenght = 0
                ' Main project's T2 rows in COSRowNo order.
                oDataView.Table = G_DataSetFilialeT2.Tables(strFilialeID)
                oDataView.Sort = "COSRowNo ASC"
                For Each oDataRowView In oDataView
                    iLenght += 1
                    oDataRow = m_DataTableT2.NewRow
                    oDataRow.Item(TITLE_FIELD_INDEX) = iLenght
                    oDataRow.Item(TITLE_FIELD_PJNAME) = strFilialeID
                    ' Subject name and institution come from the main project's info row and are
                    ' trimmed on both sides; DBNull leaves the column empty.
                    If G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName") Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_AFNAME) = RTrim(LTrim(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName")))
                    End If
                    If G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution") Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_PICLIENT) = RTrim(LTrim(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution")))
                    End If
                    ' Main project rows are marked as not in the group scope, with no evaluation
                    ' mode and no coefficient, so no coefficient-weighted columns are computed for
                    ' them.
                    oDataRow.Item(TITLE_FIELD_STOCKFLG) = "否"
                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = ""

                    ' Finds the G_FilialeProject entry for the main project, whose field-name
                    ' members say which T2 columns hold the subject, book, appraised and adjusted
                    ' values. If none matches, iIndex ends at Length and the next line throws,
                    ' which the Catch reports.
                    For iIndex = 0 To G_FilialeProject.Length - 1
                        If G_FilialeProject(iIndex).ProjectGuid.Equals(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIUID")) Then Exit For
                    Next
                    ' Subject name kept in strT2KMIsh; the subsidiary loop uses the same variable
                    ' for the net-asset suffix test.
                    strT2KMIsh = Trim(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2KMFldName))
                    oDataRow.Item(TITLE_FIELD_KMNAME) = strT2KMIsh
                    If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2ZMFldName) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_ZM) = oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2ZMFldName)
                    End If
                    If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2PGFldName) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_PG) = oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2PGFldName)
                    End If
                    ' Adjustment = adjusted book value minus book value; for example 110 adjusted
                    ' against 100 book gives 10.
                    If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2TZZMFldName) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_TZ_ZM) = oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2TZZMFldName)
                        oDataRow.Item(TITLE_FIELD_TZ) = oDataRow.Item(TITLE_FIELD_TZ_ZM) - oDataRow.Item(TITLE_FIELD_ZM)
                    End If

                    ' Growth amount = appraised minus adjusted book value, and rate = amount /
                    ' |adjusted book| × 100. For example 120 against 100 gives 20 and 20.
                    ' Appraised −40 against adjusted −50 gives 10 and 10/50×100 = 20, because the
                    ' absolute value keeps the sign of the change. A zero or missing base leaves
                    ' the rate empty.
                    If oDataRow.Item(TITLE_FIELD_PG) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_TZ_ZM) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_ZZE) = oDataRow.Item(TITLE_FIELD_PG) - oDataRow.Item(TITLE_FIELD_TZ_ZM)
                    End If
                    If oDataRow.Item(TITLE_FIELD_ZZE) Is System.DBNull.Value = False Then
                        If oDataRow.Item(TITLE_FIELD_TZ_ZM) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_TZ_ZM) <> 0 Then
                            oDataRow.Item(TITLE_FIELD_ZZL) = oDataRow.Item(TITLE_FIELD_ZZE) / Math.Abs(oDataRow.Item(TITLE_FIELD_TZ_ZM)) * 100
                        End If
                    End If

                    m_DataTableT2.Rows.Add(oDataRow)
                Next

                'T2表保存，对于子公司是否需要进行归集，的数据处理
                For iIndex = 0 To G_FilialeProject.Length - 1
                    ' Only subsidiaries flagged for grouping contribute rows; the flag order from
                    ' the sort above decides their position.
                    If G_FilialeProject(iIndex).GroupAddFlag > 0 Then
                        ' Looks up the subsidiary's group settings (linkage flag, proportion,
                        ' overlap, evaluation type) by PIUID in INF_GroupInf. Only the first
                        ' matching row is used, and a subsidiary with no match adds no rows.
                        oDataView.Table = G_DataSetGroup.Tables("INF_GroupInf")
                        strProjectID = G_FilialeProject(iIndex).ProjectGuid.ToString
                        oDataView.RowFilter = "PIUID='" & strProjectID & "'"

                        ' Defaults are reset for each subsidiary so values from the previous one
                        ' do not leak into a subsidiary whose group row has DBNull fields.
                        bolT2Calc = False
                        dblT2Proportion = 0
                        dblT2Overlap = 0
                        strT2PIEvaluateMode = ""

                        If oDataView.Count > 0 Then
                            If oDataView(0).Item("GILinkageFlag") Is System.DBNull.Value = False Then
                                bolT2Calc = oDataView(0).Item("GILinkageFlag")
                            End If
                            If oDataView(0).Item("GIProportion") Is System.DBNull.Value = False Then
                                dblT2Proportion = oDataView(0).Item("GIProportion")
                            End If
                            If oDataView(0).Item("GIOverlap") Is System.DBNull.Value = False Then
                                dblT2Overlap = oDataView(0).Item("GIOverlap")
                            End If
                            If oDataView(0).Item("GIEvaluateType") Is System.DBNull.Value = False Then
                                strT2PIEvaluateMode = oDataView(0).Item("GIEvaluateType")
                            End If
                            ' The same view is switched to the subsidiary's own T2 table, keyed by
                            ' its GUID string, in COSRowNo order.
                            oDataView.Table = G_DataSetFilialeT2.Tables(strProjectID)
                            oDataView.Sort = "COSRowNo ASC"

                            For Each oDataRowView In oDataView
                                iLenght += 1
                                oDataRow = m_DataTableT2.NewRow
                                oDataRow.Item(TITLE_FIELD_INDEX) = iLenght
                                oDataRow.Item(TITLE_FIELD_PJNAME) = strProjectID
                                If G_FilialeProject(iIndex).ProjectName Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_AFNAME) = G_FilialeProject(iIndex).ProjectName
                                End If
                                If G_FilialeProject(iIndex).ProjectClient Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_PICLIENT) = G_FilialeProject(iIndex).ProjectClient
                                End If
                                ' The linkage flag becomes the yes or no text of the scope column
                                ' for every row of this subsidiary.
                                oDataRow.Item(TITLE_FIELD_STOCKFLG) = IIf(bolT2Calc, "是", "否")
                                ' Val turns the stored evaluation type into a number: 0, 1 and 2
                                ' map to the three method names and anything else to blank. An
                                ' empty or non-numeric string gives 0, so a missing type shows the
                                ' first method.
                                dblT2PIEvaluateType = Val(strT2PIEvaluateMode)
                                If dblT2PIEvaluateType = 0 Then
                                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = "成本法"
                                ElseIf dblT2PIEvaluateType = 1 Then
                                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = "权益法"
                                ElseIf dblT2PIEvaluateType = 2 Then
                                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = "现场勘察法"
                                Else
                                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = ""
                                End If
                                ' The proportion is stored as a percentage and converted to a
                                ' fraction; for example 60 becomes 0.6.
                                oDataRow.Item(TITLE_FIELD_COEF) = dblT2Proportion / 100

                                strT2KMIsh = Trim(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2KMFldName))
                                oDataRow.Item(TITLE_FIELD_KMNAME) = strT2KMIsh
                                If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2ZMFldName) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_ZM) = oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2ZMFldName)
                                End If
                                If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2PGFldName) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_PG) = oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2PGFldName)
                                End If
                                If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2TZZMFldName) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_TZ_ZM) = oDataRowView.Item(G_FilialeProject(iIndex).ProjectT2TZZMFldName)
                                    oDataRow.Item(TITLE_FIELD_TZ) = oDataRow.Item(TITLE_FIELD_TZ_ZM) - oDataRow.Item(TITLE_FIELD_ZM)
                                End If

                                If oDataRow.Item(TITLE_FIELD_PG) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_TZ_ZM) Is System.DBNull.Value = False Then
                                    ' Same growth amount and rate as for the main project, using
                                    ' this subsidiary's field-name mapping.
                                    oDataRow.Item(TITLE_FIELD_ZZE) = oDataRow.Item(TITLE_FIELD_PG) - oDataRow.Item(TITLE_FIELD_TZ_ZM)
                                End If
                                If oDataRow.Item(TITLE_FIELD_ZZE) Is System.DBNull.Value = False Then
                                    If oDataRow.Item(TITLE_FIELD_TZ_ZM) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_TZ_ZM) <> 0 Then
                                        oDataRow.Item(TITLE_FIELD_ZZL) = oDataRow.Item(TITLE_FIELD_ZZE) / Math.Abs(oDataRow.Item(TITLE_FIELD_TZ_ZM)) * 100
                                    End If
                                    If oDataRow.Item(TITLE_FIELD_COEF) Is System.DBNull.Value = False Then
                                        ' Growth amount weighted by the coefficient; for example
                                        ' an amount of 20 with coefficient 0.6 gives 12.
                                        oDataRow.Item(TITLE_FIELD_ZH01) = oDataRow.Item(TITLE_FIELD_ZZE) * oDataRow.Item(TITLE_FIELD_COEF)
                                    End If
                                End If

                                ' Net-asset lines of subsidiaries get the overlap figures. For
                                ' example, appraised 500, overlap 100 and book 300 give net assets
                                ' 400, change 100 and ratio 100/300 ≈ 0.333. With coefficient 0.6
                                ' the weighted values are 180 for book, 240 for net assets and 60
                                ' for the change, and 60/180 ≈ 0.333 for the ratio.
                                If strT2KMIsh.EndsWith(T2KM_STRING_JZC) Then
                                    oDataRow.Item(TITLE_FIELD_OL) = dblT2Overlap
                                    If oDataRow.Item(TITLE_FIELD_COEF) Is System.DBNull.Value = False Then
                                        If oDataRow.Item(TITLE_FIELD_PG) Is System.DBNull.Value = False Then
                                            oDataRow.Item(TITLE_FIELD_OL_JZC) = oDataRow.Item(TITLE_FIELD_PG) - oDataRow.Item(TITLE_FIELD_OL)
                                        End If
                                        If oDataRow.Item(TITLE_FIELD_OL_JZC) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM) Is System.DBNull.Value = False Then
                                            oDataRow.Item(TITLE_FIELD_OL_ZZE) = oDataRow.Item(TITLE_FIELD_OL_JZC) - oDataRow.Item(TITLE_FIELD_ZM)
                                            If oDataRow.Item(TITLE_FIELD_ZM) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM) <> 0 Then
                                                ' Kept as a plain ratio, not multiplied by 100 as
                                                ' the ZZL columns are; a zero or missing book value
                                                ' leaves it empty.
                                                oDataRow.Item(TITLE_FIELD_OL_ZZL) = oDataRow.Item(TITLE_FIELD_OL_ZZE) / Math.Abs(oDataRow.Item(TITLE_FIELD_ZM))
                                            End If

                                        End If

                                        If oDataRow.Item(TITLE_FIELD_COEF) Is System.DBNull.Value = False Then
                                            If oDataRow.Item(TITLE_FIELD_ZM) Is System.DBNull.Value = False Then
                                                oDataRow.Item(TITLE_FIELD_OL_ZH01) = oDataRow.Item(TITLE_FIELD_ZM) * oDataRow.Item(TITLE_FIELD_COEF)
                                            End If
                                            If oDataRow.Item(TITLE_FIELD_OL_JZC) Is System.DBNull.Value = False Then
                                                oDataRow.Item(TITLE_FIELD_OL_ZH02) = oDataRow.Item(TITLE_FIELD_OL_JZC) * oDataRow.Item(TITLE_FIELD_COEF)
                                            End If
                                            If oDataRow.Item(TITLE_FIELD_OL_ZZE) Is System.DBNull.Value = False Then
                                                oDataRow.Item(TITLE_FIELD_OL_ZH03) = oDataRow.Item(TITLE_FIELD_OL_ZZE) * oDataRow.Item(TITLE_FIELD_COEF)
                                            End If
                                            If oDataRow.Item(TITLE_FIELD_OL_ZH03) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_OL_ZH01) Is System.DBNull.Value = False Then
                                                If oDataRow.Item(TITLE_FIELD_OL_ZH01) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_OL_ZH01) <> 0 Then
                                                    ' The weighted ratio divides by the absolute
                                                    ' weighted book value and is left empty when that
                                                    ' value is zero.
                                                    oDataRow.Item(TITLE_FIELD_OL_ZH04) = oDataRow.Item(TITLE_FIELD_OL_ZH03) / Math.Abs(oDataRow.Item(TITLE_FIELD_OL_ZH01))
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                m_DataTableT2.Rows.Add(oDataRow)
                            Next
                        End If
                    End If
                Next

                'T5表保存，对于子公司是否需要进行归集，的数据处理
                iLenght = 0
                ' T5 rows start with the main project, numbered from 1 again, in COSRowNo order.
                oDataView.Table = G_DataSetFilialeT5.Tables(strFilialeID)
                oDataView.Sort = "COSRowNo ASC"
                For Each oDataRowView In oDataView
                    iLenght += 1
                    oDataRow = m_DataTableT5.NewRow
                    oDataRow.Item(TITLE_FIELD_INDEX) = iLenght
                    If G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName") Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_AFNAME) = RTrim(LTrim(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName")))
                    End If
                    If G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution") Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_PICLIENT) = RTrim(LTrim(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution")))
                    End If
                    oDataRow.Item(TITLE_FIELD_STOCKFLG) = "否"
                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = ""

                    ' Same main-project lookup as for T2, this time to read the T5 field-name
                    ' members.
                    For iIndex = 0 To G_FilialeProject.Length - 1
                        If G_FilialeProject(iIndex).ProjectGuid.Equals(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIUID")) Then Exit For
                    Next

                    If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5KMFldName) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_KMNAME) = Trim(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5KMFldName))
                    End If
                    If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5ZM1FldName) Is System.DBNull.Value = False Then
                        ' Val reads only the leading numeric part of the stored value, so each
                        ' amount becomes a Double whatever type the source column has.
                        oDataRow.Item(TITLE_FIELD_ZM01) = Val(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5ZM1FldName))
                    End If
                    If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5ZM2FldName) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_ZM02) = Val(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5ZM2FldName))
                    End If
                    If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5PG1FldName) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_PG01) = Val(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5PG1FldName))
                    End If
                    If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5PG2FldName) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_PG02) = Val(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5PG2FldName))
                    End If

                    ' Original-value growth = appraised original minus book original, and rate =
                    ' growth / |book original| × 100; for example 150 against 100 gives 50 and 50.
                    ' A zero book value leaves the rate empty.
                    If oDataRow.Item(TITLE_FIELD_PG01) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM01) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_ZZE01) = oDataRow.Item(TITLE_FIELD_PG01) - oDataRow.Item(TITLE_FIELD_ZM01)
                    End If
                    If oDataRow.Item(TITLE_FIELD_ZZE01) Is System.DBNull.Value = False Then
                        If oDataRow.Item(TITLE_FIELD_ZM01) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM01) <> 0 Then
                            oDataRow.Item(TITLE_FIELD_ZZL01) = oDataRow.Item(TITLE_FIELD_ZZE01) / Math.Abs(oDataRow.Item(TITLE_FIELD_ZM01)) * 100
                        End If
                    End If

                    ' Net-value growth and rate follow the same rule using the net amounts.
                    If oDataRow.Item(TITLE_FIELD_PG02) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM02) Is System.DBNull.Value = False Then
                        oDataRow.Item(TITLE_FIELD_ZZE02) = oDataRow.Item(TITLE_FIELD_PG02) - oDataRow.Item(TITLE_FIELD_ZM02)
                    End If
                    If oDataRow.Item(TITLE_FIELD_ZZE02) Is System.DBNull.Value = False Then
                        If oDataRow.Item(TITLE_FIELD_ZM02) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM02) <> 0 Then
                            oDataRow.Item(TITLE_FIELD_ZZL02) = oDataRow.Item(TITLE_FIELD_ZZE02) / Math.Abs(oDataRow.Item(TITLE_FIELD_ZM02)) * 100
                        End If
                    End If

                    m_DataTableT5.Rows.Add(oDataRow)
                Next

                ' Subsidiary T5 rows follow the T2 pattern but take no overlap, since T5 has no
                ' net-asset columns.
                For iIndex = 0 To G_FilialeProject.Length - 1
                    If G_FilialeProject(iIndex).GroupAddFlag > 0 Then
                        oDataView.Table = G_DataSetGroup.Tables("INF_GroupInf")
                        strProjectID = G_FilialeProject(iIndex).ProjectGuid.ToString
                        oDataView.RowFilter = "PIUID='" & strProjectID & "'"
                        bolT2Calc = False
                        dblT2Proportion = 0
                        strT2PIEvaluateMode = ""

                        If oDataView.Count > 0 Then
                            If oDataView(0).Item("GILinkageFlag") Is System.DBNull.Value = False Then
                                bolT2Calc = oDataView(0).Item("GILinkageFlag")
                            End If
                            If oDataView(0).Item("GIProportion") Is System.DBNull.Value = False Then
                                dblT2Proportion = oDataView(0).Item("GIProportion")
                            End If
                            If oDataView(0).Item("GIEvaluateType") Is System.DBNull.Value = False Then
                                strT2PIEvaluateMode = oDataView(0).Item("GIEvaluateType")
                            End If
                            oDataView.Table = G_DataSetFilialeT5.Tables(strProjectID)
                            oDataView.Sort = "COSRowNo ASC"

                            For Each oDataRowView In oDataView
                                iLenght += 1
                                oDataRow = m_DataTableT5.NewRow
                                oDataRow.Item(TITLE_FIELD_INDEX) = iLenght
                                If G_FilialeProject(iIndex).ProjectName Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_AFNAME) = G_FilialeProject(iIndex).ProjectName
                                End If
                                If G_FilialeProject(iIndex).ProjectClient Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_PICLIENT) = G_FilialeProject(iIndex).ProjectClient
                                End If
                                oDataRow.Item(TITLE_FIELD_STOCKFLG) = IIf(bolT2Calc, "是", "否")

                                dblT2PIEvaluateType = Val(strT2PIEvaluateMode)
                                If dblT2PIEvaluateType = 0 Then
                                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = "成本法"
                                ElseIf dblT2PIEvaluateType = 1 Then
                                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = "权益法"
                                ElseIf dblT2PIEvaluateType = 2 Then
                                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = "现场勘察法"
                                Else
                                    oDataRow.Item(TITLE_FIELD_PIEVALUATEMODE) = ""
                                End If
                                oDataRow.Item(TITLE_FIELD_COEF) = dblT2Proportion / 100
                                If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5KMFldName) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_KMNAME) = Trim(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5KMFldName))
                                End If
                                If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5ZM1FldName) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_ZM01) = Val(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5ZM1FldName))
                                End If
                                If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5ZM2FldName) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_ZM02) = Val(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5ZM2FldName))
                                End If
                                If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5PG1FldName) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_PG01) = Val(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5PG1FldName))
                                End If
                                If oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5PG2FldName) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_PG02) = Val(oDataRowView.Item(G_FilialeProject(iIndex).ProjectT5PG2FldName))
                                End If

                                If oDataRow.Item(TITLE_FIELD_PG01) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM01) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_ZZE01) = oDataRow.Item(TITLE_FIELD_PG01) - oDataRow.Item(TITLE_FIELD_ZM01)
                                End If
                                If oDataRow.Item(TITLE_FIELD_ZZE01) Is System.DBNull.Value = False Then
                                    If oDataRow.Item(TITLE_FIELD_ZM01) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM01) <> 0 Then
                                        oDataRow.Item(TITLE_FIELD_ZZL01) = oDataRow.Item(TITLE_FIELD_ZZE01) / Math.Abs(oDataRow.Item(TITLE_FIELD_ZM01)) * 100
                                    End If
                                End If

                                If oDataRow.Item(TITLE_FIELD_PG02) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM02) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_ZZE02) = oDataRow.Item(TITLE_FIELD_PG02) - oDataRow.Item(TITLE_FIELD_ZM02)
                                End If
                                If oDataRow.Item(TITLE_FIELD_ZZE02) Is System.DBNull.Value = False Then
                                    If oDataRow.Item(TITLE_FIELD_ZM02) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_ZM02) <> 0 Then
                                        oDataRow.Item(TITLE_FIELD_ZZL02) = oDataRow.Item(TITLE_FIELD_ZZE02) / Math.Abs(oDataRow.Item(TITLE_FIELD_ZM02)) * 100
                                    End If
                                End If

                                ' Each growth amount is weighted by the subsidiary's coefficient;
                                ' for example 50 × 0.6 gives 30.
                                If oDataRow.Item(TITLE_FIELD_ZZE01) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_COEF) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_ZH02) = oDataRow.Item(TITLE_FIELD_ZZE01) * oDataRow.Item(TITLE_FIELD_COEF)
                                End If
                                If oDataRow.Item(TITLE_FIELD_ZZE02) Is System.DBNull.Value = False And oDataRow.Item(TITLE_FIELD_COEF) Is System.DBNull.Value = False Then
                                    oDataRow.Item(TITLE_FIELD_ZH03) = oDataRow.Item(TITLE_FIELD_ZZE02) * oDataRow.Item(TITLE_FIELD_COEF)
                                End If
                                m_DataTableT5.Rows.Add(oDataRow)
                            Next
                        End If
                    End If
                Next
            End If
        Catch oException
            ' Errors are shown to the user; the tables keep the rows added so far and the report
            ' renders from them.
            MsgBox(oException.Message)
        Finally
            oDataView = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Prepares one refresh. It picks the number format, copies the source table for the current
    ''' type, filters and renumbers it through m_DataViewUsed, pads it to whole pages for types 01
    ''' to 03, fills m_ReportElement, and then optionally blanks zeros. Exceptions are swallowed,
    ''' leaving whatever state was reached.
    ''' </summary>
    Private Sub RefreshReportData()
        Dim iListItem, iRowIndex, iColIndex, iLineIndex As Integer
        Dim strNumberFormat As String
        Dim iLenght As Integer
        Dim dblReportColumnTextWidth, dblReportColumnNumberWidth As Double
        Dim oDataRow As DataRow
        Dim oException As Exception
        Try
            ' intSysDataGroup 1 gives no thousands separator and 0 gives one; intSysDotZero 0
            ' forces two decimals, otherwise up to two. For example 1234.5 prints as "#,##0.00" →
            ' 1,234.50 or "0.##" → 1234.5.
            If G_RegInfo.intSysDataGroup = 1 Then
                strNumberFormat = "0." & IIf(G_RegInfo.intSysDotZero = 0, "00", "##")
            ElseIf G_RegInfo.intSysDataGroup = 0 Then
                strNumberFormat = "#,##0." & IIf(G_RegInfo.intSysDotZero = 0, "00", "##")
            End If

            ' Empties the previous copy; each branch then replaces m_DataTableUsed with a fresh
            ' copy of T2 or T5.
            m_DataTableUsed.Clear()
            m_DataTableUsed.Reset()
            Select Case m_ReportType
                Case ANAYSIS_TYPE_00
                    ' Type 00: the selected project's T2 lines on a portrait page, titled with the
                    ' project's display name.
                    m_ReportElement.ReportTitle = cmbSubItem.SelectedItem.NameStr.ToString() & TITLE_STRING_00
                    m_ReportElement.ReportOrientation = C1.Win.C1Report.OrientationEnum.Portrait
                    m_ReportElement.ReportFieldTitleHeight = 2
                    If cmbSubItem.SelectedValue.ToString <> "" Then
                        m_DataTableUsed = m_DataTableT2.Copy
                        m_DataViewUsed = m_DataTableUsed.DefaultView
                        ' Filters to the selected project by comparing PJNAME with the combo
                        ' value; the combo holds project GUID strings for this type.
                        m_DataViewUsed.RowFilter = TITLE_FIELD_PJNAME & "='" & cmbSubItem.SelectedValue.ToString & "'"
                        m_DataViewUsed.Sort = "序号 ASC"
                        ' Renumbers the visible rows 1, 2, 3 and so on. Each row's original index
                        ' is at least its position plus one and indexes are unique, so the sorted
                        ' view keeps its order while it is rewritten.
                        For iRowIndex = 0 To m_DataViewUsed.Count - 1
                            m_DataViewUsed(iRowIndex)(TITLE_FIELD_INDEX) = iRowIndex + 1
                        Next

                        ' Counts the ticked optional columns; the count decides the field count
                        ' and how width is split between the text column and the number columns.
                        iColIndex = 0
                        If chkT2Col1.Checked Then iColIndex += 1
                        If chkT2Col2.Checked Then iColIndex += 1
                        If chkT2Col3.Checked Then iColIndex += 1
                        If chkT2Col4.Checked Then iColIndex += 1
                        ' With n ticked columns, text width = (1.8 + (4 − n) × 0.2) inches and
                        ' each of the n + 2 number columns gets (4.3 − (4 − n) × 0.2)/(n + 2)
                        ' inches. For n = 4 that is 2592 and 1032 twips; for n = 0 it is 3744 and
                        ' 2520 twips. Adding the 576-twip index, the total is always 9360 twips
                        ' (6.5 inches).
                        dblReportColumnTextWidth = (1.8 + (4 - iColIndex) * 0.2) * CONST_INCH_TWIPS
                        dblReportColumnNumberWidth = ((4.3 - (4 - iColIndex) * 0.2) / (iColIndex + 2)) * CONST_INCH_TWIPS

                        iRowIndex = 0
                        ' Sized for the four fixed fields plus the ticked ones; all formats are
                        ' cleared so text columns get no number format.
                        ReDim m_ReportElement.FieldArray(ANAYSIS_COLNUM_00 + iColIndex - 1)
                        For iRowIndex = 0 To UBound(m_ReportElement.FieldArray)
                            m_ReportElement.FieldArray(iRowIndex).FieldFormat = ""
                        Next
                        iColIndex = 0
                        ' The index field prints a constant 1, which the running sum set in
                        ' CreateReportDefinitions turns into consecutive row numbers.
                        m_ReportElement.FieldArray(0).FieldName = TITLE_FIELD_INDEX
                        m_ReportElement.FieldArray(0).FieldWidth = 576
                        m_ReportElement.FieldArray(0).FieldText = "1"
                        m_ReportElement.FieldArray(0).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        iColIndex = iColIndex + 1
                        m_ReportElement.FieldArray(iColIndex).FieldWidth = dblReportColumnTextWidth
                        m_ReportElement.FieldArray(iColIndex).FieldAlign = C1.Win.C1Report.FieldAlignEnum.LeftMiddle
                        m_ReportElement.FieldArray(iColIndex).FieldName = TITLE_FIELD_KMNAME
                        m_ReportElement.FieldArray(iColIndex).FieldText = "[" & TITLE_FIELD_KMNAME & "]"
                        iColIndex = iColIndex + 1
                        m_ReportElement.FieldArray(iColIndex).FieldWidth = dblReportColumnNumberWidth
                        m_ReportElement.FieldArray(iColIndex).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(iColIndex).FieldName = TITLE_FIELD_ZM
                        m_ReportElement.FieldArray(iColIndex).FieldText = "[" & TITLE_FIELD_ZM & "]"
                        m_ReportElement.FieldArray(iColIndex).FieldFormat = strNumberFormat
                        ' Optional columns go in a fixed order: adjustment and adjusted book value
                        ' after book value, then growth amount and growth rate after appraised
                        ' value.
                        If chkT2Col1.Checked Then
                            iColIndex = iColIndex + 1
                            m_ReportElement.FieldArray(iColIndex).FieldWidth = dblReportColumnNumberWidth
                            m_ReportElement.FieldArray(iColIndex).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                            m_ReportElement.FieldArray(iColIndex).FieldName = TITLE_FIELD_TZ
                            m_ReportElement.FieldArray(iColIndex).FieldText = "[" & TITLE_FIELD_TZ & "]"
                            m_ReportElement.FieldArray(iColIndex).FieldFormat = strNumberFormat
                        End If
                        If chkT2Col2.Checked Then
                            iColIndex = iColIndex + 1
                            m_ReportElement.FieldArray(iColIndex).FieldWidth = dblReportColumnNumberWidth
                            m_ReportElement.FieldArray(iColIndex).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                            m_ReportElement.FieldArray(iColIndex).FieldName = TITLE_FIELD_TZ_ZM
                            m_ReportElement.FieldArray(iColIndex).FieldText = "[" & TITLE_FIELD_TZ_ZM & "]"
                            m_ReportElement.FieldArray(iColIndex).FieldFormat = strNumberFormat
                        End If
                        iColIndex = iColIndex + 1
                        m_ReportElement.FieldArray(iColIndex).FieldWidth = dblReportColumnNumberWidth
                        m_ReportElement.FieldArray(iColIndex).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(iColIndex).FieldName = TITLE_FIELD_PG
                        m_ReportElement.FieldArray(iColIndex).FieldText = "[" & TITLE_FIELD_PG & "]"
                        m_ReportElement.FieldArray(iColIndex).FieldFormat = strNumberFormat
                        If chkT2Col3.Checked Then
                            iColIndex = iColIndex + 1
                            m_ReportElement.FieldArray(iColIndex).FieldWidth = dblReportColumnNumberWidth
                            m_ReportElement.FieldArray(iColIndex).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                            m_ReportElement.FieldArray(iColIndex).FieldName = TITLE_FIELD_ZZE
                            m_ReportElement.FieldArray(iColIndex).FieldText = "[" & TITLE_FIELD_ZZE & "]"
                            m_ReportElement.FieldArray(iColIndex).FieldFormat = strNumberFormat
                        End If
                        If chkT2Col4.Checked Then
                            iColIndex = iColIndex + 1
                            m_ReportElement.FieldArray(iColIndex).FieldWidth = dblReportColumnNumberWidth
                            m_ReportElement.FieldArray(iColIndex).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                            m_ReportElement.FieldArray(iColIndex).FieldName = TITLE_FIELD_ZZL
                            m_ReportElement.FieldArray(iColIndex).FieldText = "[" & TITLE_FIELD_ZZL & "]"
                            m_ReportElement.FieldArray(iColIndex).FieldFormat = strNumberFormat
                        End If

                    End If
                ' Type 01: T5 rows whose subject equals the selected subject, from the main
                ' project and every included subsidiary, on a landscape page.
                Case ANAYSIS_TYPE_01
                    m_ReportElement.ReportTitle = cmbSubItem.SelectedItem.NameStr.ToString() & "评估结果分析表"
                    m_ReportElement.ReportOrientation = C1.Win.C1Report.OrientationEnum.Landscape
                    m_ReportElement.ReportFieldTitleHeight = 2
                    If cmbSubItem.SelectedValue.ToString <> "" Then
                        m_DataTableUsed.Clear()
                        m_DataTableUsed.Reset()
                        m_DataTableUsed = m_DataTableT5.Copy
                        m_DataViewUsed = m_DataTableUsed.DefaultView
                        ' The combo value for this type is the subject text itself, so the filter
                        ' matches T5 rows with that exact subject.
                        m_DataViewUsed.RowFilter = TITLE_FIELD_KMNAME & "='" & cmbSubItem.SelectedValue.ToString & "'"
                        m_DataViewUsed.Sort = "序号 ASC"
                        For iRowIndex = 0 To m_DataViewUsed.Count - 1
                            m_DataViewUsed(iRowIndex)(TITLE_FIELD_INDEX) = iRowIndex + 1
                        Next

                        ' Pads the view to a whole number of pages. With 30 rows per page, 45 rows
                        ' get 15 blank rows (60 in all), 30 rows get none, and an empty view gets
                        ' 30, so one blank page still prints.
                        If m_DataViewUsed.Count = 0 Then
                            iLenght = m_DetailRows
                        Else
                            If m_DataViewUsed.Count Mod m_DetailRows > 0 Then
                                iLenght = m_DetailRows - m_DataViewUsed.Count Mod m_DetailRows
                            Else
                                iLenght = 0
                            End If
                        End If
                        If iLenght > 0 Then
                            iRowIndex = m_DataViewUsed.Count
                            For iLineIndex = 1 To iLenght
                                oDataRow = m_DataViewUsed.Table.NewRow
                                ' Padding rows get the maximum index so they sort after the real
                                ' rows and print a blank index.
                                oDataRow(TITLE_FIELD_INDEX) = TMP_NEW_ROWNO16
                                ' The subject is set to the filter value so the padding rows pass
                                ' the view's RowFilter.
                                oDataRow(TITLE_FIELD_KMNAME) = cmbSubItem.SelectedValue.ToString
                                m_DataViewUsed.Table.Rows.Add(oDataRow)
                            Next
                        End If

                        ' Sixteen fixed fields; the per-field widths below add up to 14976 twips
                        ' (10.4 inches).
                        ReDim m_ReportElement.FieldArray(ANAYSIS_COLNUM_01 - 1)
                        For iColIndex = 0 To UBound(m_ReportElement.FieldArray)
                            m_ReportElement.FieldArray(iColIndex).FieldFormat = ""
                        Next
                        m_ReportElement.FieldArray(0).FieldName = TITLE_FIELD_INDEX
                        m_ReportElement.FieldArray(0).FieldWidth = 576
                        ' Prints a blank for padding rows and 1 for real rows; the running sum on
                        ' the index field then counts only real rows.
                        m_ReportElement.FieldArray(0).FieldText = "=IIf([序号]=" & TMP_NEW_ROWNO16.ToString & ","" "",""1"")"
                        m_ReportElement.FieldArray(0).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        m_ReportElement.FieldArray(1).FieldName = TITLE_FIELD_AFNAME
                        m_ReportElement.FieldArray(1).FieldWidth = 2304
                        m_ReportElement.FieldArray(1).FieldText = "[被投资企业名称]"
                        m_ReportElement.FieldArray(1).FieldAlign = C1.Win.C1Report.FieldAlignEnum.LeftMiddle
                        m_ReportElement.FieldArray(2).FieldName = TITLE_FIELD_PICLIENT
                        m_ReportElement.FieldArray(2).FieldWidth = 864
                        m_ReportElement.FieldArray(2).FieldText = "[评估机构]"
                        m_ReportElement.FieldArray(2).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        m_ReportElement.FieldArray(3).FieldName = TITLE_FIELD_STOCKFLG
                        m_ReportElement.FieldArray(3).FieldWidth = 864
                        m_ReportElement.FieldArray(3).FieldText = "[汇总范围]"
                        m_ReportElement.FieldArray(3).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        ' Here FieldName is only the header caption, so it can differ from the
                        ' data column; the binding comes from FieldText.
                        m_ReportElement.FieldArray(4).FieldName = "整体评估方法"
                        m_ReportElement.FieldArray(4).FieldWidth = 864
                        m_ReportElement.FieldArray(4).FieldText = "[评估方法]"
                        m_ReportElement.FieldArray(4).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        m_ReportElement.FieldArray(5).FieldName = TITLE_FIELD_COEF
                        m_ReportElement.FieldArray(5).FieldWidth = 864
                        m_ReportElement.FieldArray(5).FieldText = "[折至总公司投资比例]"
                        m_ReportElement.FieldArray(5).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(6).FieldName = TITLE_FIELD_ZM01
                        m_ReportElement.FieldArray(6).FieldWidth = 864
                        m_ReportElement.FieldArray(6).FieldText = "[账面原值]"
                        m_ReportElement.FieldArray(6).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(6).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(7).FieldName = TITLE_FIELD_ZM02
                        m_ReportElement.FieldArray(7).FieldWidth = 864
                        m_ReportElement.FieldArray(7).FieldText = "[账面净值]"
                        m_ReportElement.FieldArray(7).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(7).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(8).FieldName = TITLE_FIELD_PG01
                        m_ReportElement.FieldArray(8).FieldWidth = 864
                        m_ReportElement.FieldArray(8).FieldText = "[评估原值]"
                        m_ReportElement.FieldArray(8).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(8).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(9).FieldName = TITLE_FIELD_PG02
                        m_ReportElement.FieldArray(9).FieldWidth = 864
                        m_ReportElement.FieldArray(9).FieldText = "[评估净值]"
                        m_ReportElement.FieldArray(9).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(9).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(10).FieldName = TITLE_FIELD_ZZE01
                        m_ReportElement.FieldArray(10).FieldWidth = 864
                        m_ReportElement.FieldArray(10).FieldText = "[原值增值额]"
                        m_ReportElement.FieldArray(10).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(10).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(11).FieldName = TITLE_FIELD_ZZE02
                        m_ReportElement.FieldArray(11).FieldWidth = 864
                        m_ReportElement.FieldArray(11).FieldText = "[净值增值额]"
                        m_ReportElement.FieldArray(11).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(11).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(12).FieldName = TITLE_FIELD_ZZL01
                        m_ReportElement.FieldArray(12).FieldWidth = 864
                        m_ReportElement.FieldArray(12).FieldText = "[原值增值率]"
                        m_ReportElement.FieldArray(12).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(12).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(13).FieldName = TITLE_FIELD_ZZL02
                        m_ReportElement.FieldArray(13).FieldWidth = 864
                        m_ReportElement.FieldArray(13).FieldText = "[净值增值率]"
                        m_ReportElement.FieldArray(13).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(13).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(14).FieldName = TITLE_FIELD_ZH02
                        m_ReportElement.FieldArray(14).FieldWidth = 864
                        m_ReportElement.FieldArray(14).FieldText = "[原值增减值折至集团]"
                        m_ReportElement.FieldArray(14).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(14).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(15).FieldName = TITLE_FIELD_ZH03
                        m_ReportElement.FieldArray(15).FieldWidth = 864
                        m_ReportElement.FieldArray(15).FieldText = "[净值增减值折至集团]"
                        m_ReportElement.FieldArray(15).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(15).FieldFormat = strNumberFormat
                    End If

                ' Type 02: T2 rows whose subject equals the selected subject, across all included
                ' projects, with growth amount, weighted growth and rate.
                Case ANAYSIS_TYPE_02
                    m_ReportElement.ReportTitle = cmbSubItem.SelectedItem.NameStr.ToString() & "增值分析表"
                    m_ReportElement.ReportOrientation = C1.Win.C1Report.OrientationEnum.Landscape
                    m_ReportElement.ReportFieldTitleHeight = 2
                    If cmbSubItem.SelectedValue.ToString <> "" Then
                        m_DataTableUsed.Clear()
                        m_DataTableUsed.Reset()
                        m_DataTableUsed = m_DataTableT2.Copy
                        m_DataViewUsed = m_DataTableUsed.DefaultView
                        ' Filters by subject, not by project, so the main project's and
                        ' subsidiaries' rows for the same subject appear together.
                        m_DataViewUsed.RowFilter = TITLE_FIELD_KMNAME & "='" & cmbSubItem.SelectedValue.ToString & "'"
                        m_DataViewUsed.Sort = "序号 ASC"
                        For iRowIndex = 0 To m_DataViewUsed.Count - 1
                            m_DataViewUsed(iRowIndex)(TITLE_FIELD_INDEX) = iRowIndex + 1
                        Next


                        If m_DataViewUsed.Count = 0 Then
                            iLenght = m_DetailRows
                        Else
                            If m_DataViewUsed.Count Mod m_DetailRows > 0 Then
                                iLenght = m_DetailRows - m_DataViewUsed.Count Mod m_DetailRows
                            Else
                                iLenght = 0
                            End If
                        End If
                        If iLenght > 0 Then
                            iRowIndex = m_DataViewUsed.Count
                            For iLineIndex = 1 To iLenght
                                oDataRow = m_DataViewUsed.Table.NewRow
                                oDataRow(TITLE_FIELD_INDEX) = TMP_NEW_ROWNO16
                                oDataRow(TITLE_FIELD_KMNAME) = cmbSubItem.SelectedValue.ToString
                                m_DataViewUsed.Table.Rows.Add(oDataRow)
                            Next
                        End If

                        ' Nine fields whose widths add up to 14400 twips (10 inches).
                        ReDim m_ReportElement.FieldArray(ANAYSIS_COLNUM_02 - 1)
                        For iColIndex = 0 To UBound(m_ReportElement.FieldArray)
                            m_ReportElement.FieldArray(iColIndex).FieldFormat = ""
                        Next
                        m_ReportElement.FieldArray(0).FieldName = TITLE_FIELD_INDEX
                        m_ReportElement.FieldArray(0).FieldWidth = 576
                        m_ReportElement.FieldArray(0).FieldText = "=IIf([序号]=" & TMP_NEW_ROWNO16.ToString & ","" "",""1"")"
                        m_ReportElement.FieldArray(0).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        m_ReportElement.FieldArray(1).FieldName = TITLE_FIELD_AFNAME
                        m_ReportElement.FieldArray(1).FieldWidth = 3456
                        m_ReportElement.FieldArray(1).FieldText = "[被投资企业名称]"
                        m_ReportElement.FieldArray(1).FieldAlign = C1.Win.C1Report.FieldAlignEnum.LeftMiddle
                        m_ReportElement.FieldArray(2).FieldName = TITLE_FIELD_PICLIENT
                        m_ReportElement.FieldArray(2).FieldWidth = 864
                        m_ReportElement.FieldArray(2).FieldText = "[评估机构]"
                        m_ReportElement.FieldArray(2).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        m_ReportElement.FieldArray(3).FieldName = TITLE_FIELD_STOCKFLG
                        m_ReportElement.FieldArray(3).FieldWidth = 864
                        m_ReportElement.FieldArray(3).FieldText = "[汇总范围]"
                        m_ReportElement.FieldArray(3).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        m_ReportElement.FieldArray(4).FieldName = TITLE_FIELD_PIEVALUATEMODE
                        m_ReportElement.FieldArray(4).FieldWidth = 864
                        m_ReportElement.FieldArray(4).FieldText = "[评估方法]"
                        m_ReportElement.FieldArray(4).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                        m_ReportElement.FieldArray(5).FieldName = TITLE_FIELD_COEF
                        m_ReportElement.FieldArray(5).FieldWidth = 864
                        m_ReportElement.FieldArray(5).FieldText = "[折至总公司投资比例]"
                        m_ReportElement.FieldArray(5).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(6).FieldName = TITLE_FIELD_ZZE
                        m_ReportElement.FieldArray(6).FieldWidth = 2304
                        m_ReportElement.FieldArray(6).FieldText = "[增值额]"
                        m_ReportElement.FieldArray(6).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(6).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(7).FieldName = TITLE_FIELD_ZH01
                        m_ReportElement.FieldArray(7).FieldWidth = 2304
                        m_ReportElement.FieldArray(7).FieldText = "[增值额折至集团]"
                        m_ReportElement.FieldArray(7).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(7).FieldFormat = strNumberFormat
                        m_ReportElement.FieldArray(8).FieldName = TITLE_FIELD_ZZL
                        m_ReportElement.FieldArray(8).FieldWidth = 2304
                        m_ReportElement.FieldArray(8).FieldText = "[增值率]"
                        m_ReportElement.FieldArray(8).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        m_ReportElement.FieldArray(8).FieldFormat = strNumberFormat
                    End If
                ' Type 03: net-asset lines from all projects, titled with the main project's
                ' subject name; no combo selection is involved.
                Case ANAYSIS_TYPE_03
                    m_ReportElement.ReportTitle = "各子公司净资产折至" & RTrim(LTrim(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"))) & "分析汇总表"
                    m_ReportElement.ReportOrientation = C1.Win.C1Report.OrientationEnum.Landscape
                    m_ReportElement.ReportFieldTitleHeight = 2
                    m_DataTableUsed.Clear()
                    m_DataTableUsed.Reset()
                    m_DataTableUsed = m_DataTableT2.Copy
                    m_DataViewUsed = m_DataTableUsed.DefaultView
                    ' Like with a leading wildcard keeps subjects ending in the suffix, matching
                    ' the EndsWith test that produced the overlap figures. Main-project rows also
                    ' match but carry no coefficient-weighted values.
                    m_DataViewUsed.RowFilter = TITLE_FIELD_KMNAME & " Like '*" & T2KM_STRING_JZC & "'"
                    m_DataViewUsed.Sort = "序号 ASC"
                    For iRowIndex = 0 To m_DataViewUsed.Count - 1
                        m_DataViewUsed(iRowIndex)(TITLE_FIELD_INDEX) = iRowIndex + 1
                    Next
                    If m_DataViewUsed.Count = 0 Then
                        iLenght = m_DetailRows
                    Else
                        If m_DataViewUsed.Count Mod m_DetailRows > 0 Then
                            iLenght = m_DetailRows - m_DataViewUsed.Count Mod m_DetailRows
                        Else
                            iLenght = 0
                        End If
                    End If
                    If iLenght > 0 Then
                        iRowIndex = m_DataViewUsed.Count
                        For iLineIndex = 1 To iLenght
                            oDataRow = m_DataViewUsed.Table.NewRow
                            oDataRow(TITLE_FIELD_INDEX) = TMP_NEW_ROWNO16
                            ' Padding rows get the bare suffix as subject, which the Like filter
                            ' still matches.
                            oDataRow(TITLE_FIELD_KMNAME) = T2KM_STRING_JZC
                            m_DataViewUsed.Table.Rows.Add(oDataRow)
                        Next
                    End If
                    ' Sixteen fields, 14976 twips in all; the starred columns are explained by the
                    ' footer note that CreateReportDefinitions adds for this type.
                    ReDim m_ReportElement.FieldArray(ANAYSIS_COLNUM_03 - 1)
                    For iColIndex = 0 To UBound(m_ReportElement.FieldArray)
                        m_ReportElement.FieldArray(iColIndex).FieldFormat = ""
                    Next
                    m_ReportElement.FieldArray(0).FieldName = TITLE_FIELD_INDEX
                    m_ReportElement.FieldArray(0).FieldWidth = 576
                    m_ReportElement.FieldArray(0).FieldText = "=IIf([序号]=" & TMP_NEW_ROWNO16.ToString & ","" "",""1"")"
                    m_ReportElement.FieldArray(0).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                    m_ReportElement.FieldArray(1).FieldName = TITLE_FIELD_AFNAME
                    m_ReportElement.FieldArray(1).FieldWidth = 2304
                    m_ReportElement.FieldArray(1).FieldText = "[被投资企业名称]"
                    m_ReportElement.FieldArray(1).FieldAlign = C1.Win.C1Report.FieldAlignEnum.LeftMiddle
                    m_ReportElement.FieldArray(2).FieldName = TITLE_FIELD_PICLIENT
                    m_ReportElement.FieldArray(2).FieldWidth = 864
                    m_ReportElement.FieldArray(2).FieldText = "[评估机构]"
                    m_ReportElement.FieldArray(2).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                    m_ReportElement.FieldArray(3).FieldName = TITLE_FIELD_STOCKFLG
                    m_ReportElement.FieldArray(3).FieldWidth = 864
                    m_ReportElement.FieldArray(3).FieldText = "[汇总范围]"
                    m_ReportElement.FieldArray(3).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                    m_ReportElement.FieldArray(4).FieldName = TITLE_FIELD_PIEVALUATEMODE
                    m_ReportElement.FieldArray(4).FieldWidth = 864
                    m_ReportElement.FieldArray(4).FieldText = "[评估方法]"
                    m_ReportElement.FieldArray(4).FieldAlign = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                    m_ReportElement.FieldArray(5).FieldName = TITLE_FIELD_COEF
                    m_ReportElement.FieldArray(5).FieldWidth = 864
                    m_ReportElement.FieldArray(5).FieldText = "[折至总公司投资比例]"
                    m_ReportElement.FieldArray(5).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(6).FieldName = TITLE_FIELD_ZM
                    m_ReportElement.FieldArray(6).FieldWidth = 864
                    m_ReportElement.FieldArray(6).FieldText = "[账面价值]"
                    m_ReportElement.FieldArray(6).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(6).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(7).FieldName = TITLE_FIELD_PG
                    m_ReportElement.FieldArray(7).FieldWidth = 864
                    m_ReportElement.FieldArray(7).FieldText = "[评估价值]"
                    m_ReportElement.FieldArray(7).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(7).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(8).FieldName = TITLE_FIELD_OL
                    m_ReportElement.FieldArray(8).FieldWidth = 864
                    m_ReportElement.FieldArray(8).FieldText = "[重复净资产]"
                    m_ReportElement.FieldArray(8).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(8).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(9).FieldName = TITLE_FIELD_OL_JZC
                    m_ReportElement.FieldArray(9).FieldWidth = 864
                    m_ReportElement.FieldArray(9).FieldText = "[净资产*]"
                    m_ReportElement.FieldArray(9).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(9).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(10).FieldName = TITLE_FIELD_OL_ZZE
                    m_ReportElement.FieldArray(10).FieldWidth = 864
                    m_ReportElement.FieldArray(10).FieldText = "[增减额*]"
                    m_ReportElement.FieldArray(10).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(10).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(11).FieldName = TITLE_FIELD_OL_ZZL
                    m_ReportElement.FieldArray(11).FieldWidth = 864
                    m_ReportElement.FieldArray(11).FieldText = "[增减率*]"
                    m_ReportElement.FieldArray(11).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(11).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(12).FieldName = TITLE_FIELD_OL_ZH01
                    m_ReportElement.FieldArray(12).FieldWidth = 864
                    m_ReportElement.FieldArray(12).FieldText = "[账面净资产折至集团]"
                    m_ReportElement.FieldArray(12).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(12).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(13).FieldName = TITLE_FIELD_OL_ZH02
                    m_ReportElement.FieldArray(13).FieldWidth = 864
                    m_ReportElement.FieldArray(13).FieldText = "[评估后净资产折至集团]"
                    m_ReportElement.FieldArray(13).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(13).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(14).FieldName = TITLE_FIELD_OL_ZH03
                    m_ReportElement.FieldArray(14).FieldWidth = 864
                    m_ReportElement.FieldArray(14).FieldText = "[净资产增减额折至集团*]"
                    m_ReportElement.FieldArray(14).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(14).FieldFormat = strNumberFormat
                    m_ReportElement.FieldArray(15).FieldName = TITLE_FIELD_OL_ZH04
                    m_ReportElement.FieldArray(15).FieldWidth = 864
                    m_ReportElement.FieldArray(15).FieldText = "[净资产增减率折至集团*]"
                    m_ReportElement.FieldArray(15).FieldAlign = C1.Win.C1Report.FieldAlignEnum.RightMiddle
                    m_ReportElement.FieldArray(15).FieldFormat = strNumberFormat
            End Select

            ' When intSysZero is 0, every Double cell equal to zero in the copy becomes DBNull so
            ' it prints blank. Filtered-out rows are changed too, but they are not shown.
            If G_RegInfo.intSysZero = 0 Then
                For iColIndex = 0 To m_DataTableUsed.Columns.Count - 1
                    If m_DataTableUsed.Columns(iColIndex).DataType.FullName = "System.Double" Then
                        For iListItem = 0 To m_DataTableUsed.Rows.Count - 1
                            If m_DataTableUsed.Rows(iListItem).Item(iColIndex) Is System.DBNull.Value = False Then
                                If m_DataTableUsed.Rows(iListItem).Item(iColIndex) = 0 Then m_DataTableUsed.Rows(iListItem).Item(iColIndex) = System.DBNull.Value
                            End If
                        Next
                    End If
                Next
            End If
        Catch oException
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds c1rMainReport from m_ReportElement and m_DataViewUsed: A4 layout, then a page
    ''' header with title and column captions, a page footer with the page count, and one bordered
    ''' detail field per column. It returns with a beep, changing nothing, while the report is busy.
    ''' </summary>
    Private Sub CreateReportDefinitions()
        Dim dblReportWidth, dblFieldWidth, dblFieldLeft As Double
        Dim iFieldNumber, iColIndex, iFieldIndex As Integer
        Dim strFldName, strFieldText As String
        Dim oException As Object
        Dim oTextBoxField As C1.Win.C1Report.Field
        Dim oSectionDetail, oSectionHeader, oSectionFooter As C1.Win.C1Report.Section
        Dim oDataSource As C1.Win.C1Report.DataSource
        If c1rMainReport.IsBusy Then
            Beep()
            Exit Sub
        End If
        Try
            With c1rMainReport
                ' Clear discards the previous fields and sections before new ones are added; the
                ' base font and the report name from HeadName are set afterwards.
                .Clear()
                .Font.Name = PPC_REPORT_FONTNAME
                .Font.Size = PPC_REPORT_FONTSIZE
                .ReportName = HeadName
            End With

            With c1rMainReport.Layout
                ' Orientation comes from RefreshReportData: portrait for type 00, landscape for
                ' the others.
                .Orientation = m_ReportElement.ReportOrientation
                .PaperSize = Printing.PaperKind.A4
                .MarginBottom = 720

                dblReportWidth = 0
                If .Orientation = C1.Win.C1Report.OrientationEnum.Landscape Then
                    ' PaperSize is in hundredths of an inch, so × 1440 / 100 gives twips. In
                    ' landscape the paper's height becomes the usable width and its width becomes
                    ' the page length kept in dblReportWidth, both minus margins; for example 1169
                    ' hundredths is 16833.6 twips.
                    .Width = (CONST_INCH_TWIPS * c1rMainReport.Document.DefaultPageSettings.PaperSize.Height / 100) - .MarginLeft - .MarginRight
                    dblReportWidth = (CONST_INCH_TWIPS * c1rMainReport.Document.DefaultPageSettings.PaperSize.Width / 100) - .MarginTop - .MarginBottom
                Else
                    .Width = (CONST_INCH_TWIPS * c1rMainReport.Document.DefaultPageSettings.PaperSize.Width / 100) - .MarginLeft - .MarginRight
                    dblReportWidth = (CONST_INCH_TWIPS * c1rMainReport.Document.DefaultPageSettings.PaperSize.Height / 100) - .MarginTop - .MarginBottom
                End If
            End With

            ' Splits the page length into m_DetailRows + 7 equal slices: 6 for the page header (3
            ' for the title, 1 gap, 2 for captions), 1 for the footer, and one per detail row. For
            ' example 30 rows use 37 slices.
            m_DetailHeight = dblReportWidth / (m_DetailRows + 6 + 1)

            ' For even row counts and the listed odd ones, each slice is reduced by 0.02 twip, so
            ' the summed section heights come out slightly below the computed page length.
            If m_DetailRows Mod 2 = 0 Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf m_DetailRows = 23 Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf m_DetailRows = 33 Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf m_DetailRows = 31 Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf m_DetailRows = 35 Then
                m_DetailHeight = m_DetailHeight - 0.02
            ElseIf m_DetailRows = 39 Then
                m_DetailHeight = m_DetailHeight - 0.02
            End If


            ' Binds the report to the filtered, sorted view, so padding rows and renumbering done
            ' in RefreshReportData show up in the output.
            oDataSource = c1rMainReport.DataSource
            oDataSource.Recordset = m_DataViewUsed

            ' The page header spans 4 slices for the title area plus the caption height, which is
            ' 2 slices for every type here.
            oSectionHeader = c1rMainReport.Sections(C1.Win.C1Report.SectionTypeEnum.PageHeader)

            ''Toplevel Header
            oSectionHeader.Height = m_DetailHeight * (4 + m_ReportElement.ReportFieldTitleHeight)
            oSectionHeader.Visible = True

            iFieldNumber = c1rMainReport.Layout.Width
            dblFieldWidth = c1rMainReport.Layout.Width / 2

            ''报表头
            c1rMainReport.Font.Name = PPC_TITLE_FONTNAME
            ' The report font is switched to the bold title font only while the title field is
            ' added and is restored before the column captions.
            c1rMainReport.Font.Size = PPC_TITLE_FONTSIZE
            c1rMainReport.Font.Bold = True

            strFieldText = m_ReportElement.ReportTitle
            strFldName = "FldHdr1"
            strFieldText = Trim(strFieldText)
            ' Title spans the full layout width and three slices at the top; Calculated is off, so
            ' the text prints literally.
            oTextBoxField = oSectionHeader.Fields.Add(strFldName, strFieldText, 0, 0, c1rMainReport.Layout.Width, m_DetailHeight * 3)
            oTextBoxField.Calculated = False
            oTextBoxField.Align = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
            oTextBoxField.Width = c1rMainReport.Layout.Width

            c1rMainReport.Font.Name = PPC_REPORT_FONTNAME
            c1rMainReport.Font.Size = PPC_REPORT_FONTSIZE
            c1rMainReport.Font.Bold = False
            ' Caption cells are placed left to right; each cell's left edge is the sum of the
            ' widths before it, and all sit at the fifth slice.
            iFieldIndex = 0
            dblFieldWidth = 0
            dblFieldLeft = 0
            For iColIndex = 0 To UBound(m_ReportElement.FieldArray)
                iFieldIndex = iFieldIndex + 1
                dblFieldLeft = dblFieldLeft + dblFieldWidth
                dblFieldWidth = CInteger(m_ReportElement.FieldArray(iColIndex).FieldWidth, 0)
                strFldName = "FldCol" & CStr(iFieldIndex)
                strFieldText = Trim(m_ReportElement.FieldArray(iColIndex).FieldName)
                ' The caption text is the field's FieldName, which is why FieldName doubles as the
                ' column heading.
                oTextBoxField = oSectionHeader.Fields.Add(strFldName, strFieldText, dblFieldLeft, m_DetailHeight * 4, dblFieldWidth, m_ReportElement.ReportFieldTitleHeight * m_DetailHeight)
                oTextBoxField.Calculated = False
                oTextBoxField.Align = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
                oTextBoxField.Width = dblFieldWidth
                oTextBoxField.BorderStyle = C1.Win.C1Report.BorderStyleEnum.Solid
                oTextBoxField.BorderColor = Color.Black
                oTextBoxField.LineWidth = PPC_DETAIL_LINEWIDTH
            Next

            oSectionHeader = Nothing

            ' The footer is one slice high across the full layout width.
            oSectionFooter = c1rMainReport.Sections(C1.Win.C1Report.SectionTypeEnum.PageFooter)
            oSectionFooter.Visible = True
            oSectionFooter.Height = m_DetailHeight
            iFieldNumber = c1rMainReport.Layout.Width
            ' Type 03 adds a left-aligned note about the starred columns; it shares the footer's
            ' space with the centered page counter added next.
            If m_ReportType = ANAYSIS_TYPE_03 Then
                strFldName = "FldFtr2"
                strFieldText = "注：所有带（*）的字段的值均为剔除重复后的值"
                oTextBoxField = oSectionFooter.Fields.Add(strFldName, strFieldText, 0, 0, iFieldNumber, m_DetailHeight)
                oTextBoxField.Calculated = False
                oTextBoxField.Align = C1.Win.C1Report.FieldAlignEnum.LeftMiddle
                oTextBoxField.Width = iFieldNumber
            End If
            strFldName = "FldFtr1"
            ' A calculated expression, so Pages and Page are evaluated into "total pages, current
            ' page" text.
            strFieldText = """共 "" & Pages & "" 页第 "" & Page & "" 页"""
            oTextBoxField = oSectionFooter.Fields.Add(strFldName, strFieldText, 0, 0, iFieldNumber, m_DetailHeight)
            oTextBoxField.Calculated = True
            oTextBoxField.Align = C1.Win.C1Report.FieldAlignEnum.CenterMiddle
            oTextBoxField.Width = iFieldNumber
            oSectionFooter = Nothing

            ' One detail row is one slice high, matching the slice count used for the page split.
            oSectionDetail = c1rMainReport.Sections(C1.Win.C1Report.SectionTypeEnum.Detail)
            oSectionDetail.Height = m_DetailHeight
            oSectionDetail.Visible = True
            iFieldIndex = 0
            dblFieldWidth = 0
            dblFieldLeft = 0
            For iColIndex = 0 To UBound(m_ReportElement.FieldArray)
                iFieldIndex = iFieldIndex + 1
                dblFieldLeft = dblFieldLeft + dblFieldWidth
                dblFieldWidth = CInteger(m_ReportElement.FieldArray(iColIndex).FieldWidth, 0)
                strFldName = Trim(m_ReportElement.FieldArray(iColIndex).FieldName)
                strFieldText = Trim(m_ReportElement.FieldArray(iColIndex).FieldText)
                ' Detail fields are named after FieldName and evaluate FieldText, because
                ' Calculated is on.
                oTextBoxField = oSectionDetail.Fields.Add(strFldName, strFieldText, dblFieldLeft, 0, dblFieldWidth, m_DetailHeight)
                oTextBoxField.Calculated = True
                oTextBoxField.Align = m_ReportElement.FieldArray(iColIndex).FieldAlign
                ' Right-aligned numbers get padding on the right and left-aligned text on the
                ' left; centered cells get none.
                Select Case oTextBoxField.Align
                    Case C1.Win.C1Report.FieldAlignEnum.RightMiddle
                        oTextBoxField.MarginRight = PPC_FIELD_MARGIN
                    Case C1.Win.C1Report.FieldAlignEnum.LeftMiddle
                        oTextBoxField.MarginLeft = PPC_FIELD_MARGIN
                End Select
                oTextBoxField.Width = dblFieldWidth
                oTextBoxField.BorderStyle = C1.Win.C1Report.BorderStyleEnum.Solid
                oTextBoxField.BorderColor = Color.Black
                oTextBoxField.LineWidth = PPC_DETAIL_LINEWIDTH

                ' The index field is made a running sum over the group, turning the 1 printed per
                ' real row into row numbers.
                If strFldName = TITLE_FIELD_INDEX Then
                    oTextBoxField.RunningSum = C1.Win.C1Report.RunningSumEnum.Group
                End If
                ' Only fields with a format set in RefreshReportData get one;
                ' c1rMainReport_PrintSection uses the same format when measuring.
                If Trim(m_ReportElement.FieldArray(iColIndex).FieldFormat) <> "" Then
                    oTextBoxField.Format = Trim(m_ReportElement.FieldArray(iColIndex).FieldFormat)
                End If
            Next

            oSectionDetail = Nothing
        Finally
            If Err.Description.Length > 0 Then
                oException = Err.Description
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Refills the sub-item combo for the current type. Type 00 lists included subsidiary projects
    ''' as GUID string and name pairs. Types 01 and 02 list the main project's T5 or T2 subject
    ''' names in COSRowNo order, with each subject as both value and text. The first item is
    ''' selected, and m_RefreshFlag blocks refreshes until the Finally.
    ''' </summary>
    Private Sub SetComboSubItems()
        Dim oDataView As DataView
        Dim i As Integer
        Dim strT2KM, strProjectID As String
        Dim oDataRowView As DataRowView
        Dim oException As Exception
        Dim arrList As New ArrayList
        Try
            ' Stops cmbSubItem_SelectedValueChanged from rebuilding the report while the list is
            ' rebound below.
            m_RefreshFlag = False
            cmbSubItem.Visible = True
            ubRefresh.Visible = True

            ' The data source is removed first, because the Items collection cannot be cleared
            ' while a DataSource is set.
            cmbSubItem.DataSource = Nothing
            cmbSubItem.Items.Clear()

            arrList.Clear()
            If m_ReportType = ANAYSIS_TYPE_00 Then
                For i = 0 To G_FilialeProject.Length - 1
                    ' Only named projects with a nonzero GroupAddFlag are offered.
                    If G_FilialeProject(i).ProjectName <> "" And G_FilialeProject(i).GroupAddFlag <> 0 Then
                        arrList.Add(New clsListItem(GetGuidString(G_FilialeProject(i).ProjectGuid), G_FilialeProject(i).ProjectName))
                    End If
                Next
            Else
                ' The main project's tables are chosen by PIUID: T5 for type 01 and T2 otherwise.
                ' With an empty PIUID no view is made and the subject list stays empty.
                strProjectID = G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIUID").ToString
                If strProjectID <> "" Then
                    If m_ReportType = ANAYSIS_TYPE_01 Then
                        oDataView = New DataView(G_DataSetFilialeT5.Tables(strProjectID))
                    Else
                        oDataView = New DataView(G_DataSetFilialeT2.Tables(strProjectID))
                    End If
                    oDataView.Sort = "COSRowNo ASC"
                End If
                strT2KM = ""
                ' The main project's entry supplies the name of the subject column in its own
                ' table.
                For i = 0 To G_FilialeProject.Length - 1
                    If G_FilialeProject(i).ProjectGuid.Equals(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIUID")) Then
                        If m_ReportType = ANAYSIS_TYPE_01 Then
                            strT2KM = G_FilialeProject(i).ProjectT5KMFldName
                        Else
                            strT2KM = G_FilialeProject(i).ProjectT2KMFldName
                        End If
                        Exit For
                    End If
                Next
                If Not (oDataView Is Nothing) And strT2KM <> "" Then
                    For Each oDataRowView In oDataView
                        ' Every non-empty subject is added once per row, so a subject that appears
                        ' on several rows appears that many times in the list.
                        If Not IsDBNull(oDataRowView.Item(strT2KM)) AndAlso oDataRowView.Item(strT2KM) <> "" Then arrList.Add(New clsListItem(Trim(oDataRowView.Item(strT2KM)), Trim(oDataRowView.Item(strT2KM))))
                    Next
                End If
            End If

            ' Binds through the list items' NameStr for display and GuidStr for value;
            ' RefreshReportData reads both back.
            cmbSubItem.DataSource = arrList
            With cmbSubItem
                .DisplayMember = "NameStr"
                .ValueMember = "GuidStr"
                ' Selecting the first item gives RefreshReportData a selection to work with; with
                ' an empty list nothing is selected.
                If cmbSubItem.Items.Count > 0 Then cmbSubItem.SelectedIndex = 0
            End With

        Catch oException
        Finally
            ' Turns refreshes back on even if filling the list failed.
            m_RefreshFlag = True
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the report for the current type: it sets the report name, decides rows per page,
    ''' then runs RefreshReportData, CreateReportDefinitions and finally the preview binding. The
    ''' order matters, because each step reads what the previous one produced.
    ''' </summary>
    Private Sub RefreshReport()
        Select Case m_ReportType
            Case ANAYSIS_TYPE_00
                HeadName = TITLE_STRING_00
            Case ANAYSIS_TYPE_01
                HeadName = TITLE_STRING_01
            Case ANAYSIS_TYPE_02
                HeadName = TITLE_STRING_02
            Case ANAYSIS_TYPE_03
                HeadName = TITLE_STRING_03
        End Select
        m_DetailRows = 0
        If m_ReportType = ANAYSIS_TYPE_00 Then
            For iRowNumber As Integer = 0 To m_DataTableT2.Rows.Count - 1
                ' For type 00, rows per page equals the index of the first T2 row whose subject
                ' contains 资产总计; main project rows come first and are numbered from 1, so if that
                ' line is row 40 each page is sized for 40 rows.
                If m_DataTableT2.Rows(iRowNumber).Item(TITLE_FIELD_KMNAME).IndexOf("资产总计") >= 0 Then
                    m_DetailRows = m_DataTableT2.Rows(iRowNumber).Item(TITLE_FIELD_INDEX)
                    Exit For
                End If
            Next
            ' Falls back to PPC_DETAIL_T2_ROWS (37) when no such line exists.
            If m_DetailRows = 0 Then
                m_DetailRows = PPC_DETAIL_T2_ROWS
            End If
        Else
            ' Other types take rows per page from the intSysPageRange setting, which also sets the
            ' padding block size.
            m_DetailRows = G_RegInfo.intSysPageRange
        End If
        RefreshReportData()
        CreateReportDefinitions()
        ' Shows the freshly built document in the preview control.
        ppv.Document = c1rMainReport.Document
    End Sub

    ''' <summary>
    ''' Returns the window to Normal state each time the form is activated.
    ''' </summary>
    Private Sub frmRptGroup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.WindowState = FormWindowState.Normal
    End Sub
End Class
