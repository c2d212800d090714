' Handles the report preview window's toolbar commands: zoom, paging through pages and tables,
' resetting column widths, editing, page setup and printing. Paging works on two levels. Within a
' table it steps either m_PageNo, checked against the number of entries in that table's
' comma-separated page list in m_CllPrintTblsInfo, or the preview's zero-based StartPage. At a
' table's edge it moves intTableCurrent and rebuilds c1rMainReport through Report_Load, then
' points ppv at the new document. m_intPageStart, when nonzero, is raised or lowered by
' GetTblDisplayPageCount as tables change, and PrintAllReports walks every table and then puts
' that navigation state back.
Imports System.Drawing.Printing
Imports C1.Win.C1Report
Imports C1.Win.C1Command

Partial Public Class frmRptChild
    Inherits FrmMdiChild

    '当有页面新的需要被渲染到预览窗体中时，调用此委托和事件，传输参数为文档名和渲染页面数

    '报表类型，用 m_TBType-1 对应该 Report 控件 intRPTNO 中的编号
    '1 ... 数据表报表窗体 
    '2 ... 记录单报表窗体
    '3 ... 图表报表窗体
    '所有表的编号
    '数据表的编号
    '数据表名称

    '=0 , 表示当前查阅的是自定义报表规则
    '=1,  表示当前查阅的是系统的工程
    '=2,  表示当前查阅的是系统的标准数据
    '通过此方法获得的是系统报表的页边距和纸张大小方向等设置
    '被System.Drawing.Printing.PrintDocument              REPORT.document.optins里的设置所取代
    '在此只是作为一个引用中转作用。

    '所有的报表,独立报告或图表报告都是  m_intPageAll=1
    '数据表报告对应于m_intPageAll = inttable.rows.count-1
    '当前的表格，他的编号就是intTableCurrent
    'm_intPageStart= 此页码 前面所有表格所占的页数
    '当前显示的表的总页数
    '上一个表的总页数
    '数组大小 = m_intPageAll -1
    '说明：m_strPrintPage(m_intPageAll-1)="1,3,4-9(1),10,11,"，记录的是
    '[m_strPrintPage的所有Index]任意区间约束内容，比如GetReportFirst(),GetReportLast(),GetReportPrev(),GetReportNext()
    '等等被浏览到的报表页面都要渲染成BMP时，需要一个元素约束页码的根据，否则，所有的报表所有页都必须渲染。
    '是否正在预览渲染按钮中,防止在渲染时再次点击渲染按钮
    '是否打印白表
    '当前预览页码
    '是否是一页显示两页
    '待打印的表格集合

    '起始页码
    '进度窗体

    '点击相应按钮的值

    Private Sub frmRptChild_Button_Click(ByVal intClick As Integer) Handles Me.Button_Click

        '打印按钮对话框
        Dim PrintDlg As System.Windows.Forms.PrintDialog

        ' Every exception raised by a command is swallowed by the empty Catch below, so a failed
        ' save or load leaves the preview where it was. The Finally only disposes the print
        ' dialog, which stays Nothing for every command but printing.
        Try
            Dim pageset As System.Windows.Forms.PageSetupDialog
            Dim rst As System.Windows.Forms.DialogResult
            ' The clicked code is kept in m_intBtnClick, so it is still known after this handler
            ' returns.
            m_intBtnClick = intClick
            Dim pos As Point

            Dim c1ds As C1.Win.C1Report.DataSource

            Select Case intClick
                Case BAR1_BTN_ZOOM  '缩放按钮
                    ' The menu position is built from GetBtnsWidth for this button code and from
                    ' GetBtnsY, so the menu opens at the zoom button.
                    pos.X = GetBtnsWidth(intClick)
                    pos.Y = GetBtnsY()
                    C1ZoomMenu.ShowContextMenu(Me, pos)
                Case 2  '放大按钮
                    ' Zooming in adds one PPV_ZOOM_SCOPE step, and only while the zoom is still
                    ' under PPV_ZOOM_MAX.
                    If ppv.Zoom < PPV_ZOOM_MAX Then
                        ppv.Zoom = ppv.Zoom + PPV_ZOOM_SCOPE
                    End If
                Case 3  '缩小按钮
                    ' Zooming out removes one PPV_ZOOM_SCOPE step, and only while the zoom is
                    ' still above PPV_ZOOM_MIN.
                    If ppv.Zoom > PPV_ZOOM_MIN Then
                        ppv.Zoom = ppv.Zoom - PPV_ZOOM_SCOPE
                    End If
                Case BAR1_BTN_PREVIOUS_PAGE  '上一页
                    Me.Cursor = Cursors.WaitCursor
                    ' Data-sheet (1) and chart (3) reports that have page-list info page by
                    ' m_PageNo against the count of entries in the table's page list. Every other
                    ' case pages the preview's StartPage directly, in the Else branch below.
                    If (m_ReportType = 1 OrElse m_ReportType = 3) AndAlso Not m_CllPrintTblsInfo Is Nothing Then

                        Dim intTotalPage As Integer
                        Dim strTotalPage As String
                        If Not m_TBUID.ToString Is Nothing Then
                            ' The page count is the number of pieces produced by splitting the
                            ' page list on commas, so "1,3,5" gives 3. A list with no comma counts
                            ' as a single page.
                            strTotalPage = m_CllPrintTblsInfo.Item(m_TBUID.ToString).ToString
                            If strTotalPage.IndexOf(",") = -1 Then
                                intTotalPage = 1
                            Else
                                intTotalPage = strTotalPage.Split(",").Length
                            End If
                        End If
                        ' On the first page, Previous moves back to the previous table instead. On
                        ' the very first table nothing happens.
                        If m_PageNo = 1 Then

                            If intTableCurrent > 0 Then
                                ' Switching tables reloads the report, so it is refused while the
                                ' preview is still rendering. The cursor is reset here because
                                ' Exit Sub skips the reset at the end of this Case.
                                If m_blnPPVISRendering = True Then
                                    Me.Cursor = Cursors.Default
                                    MessageBox.Show(BUZY_MSG, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                                intTableCurrent = intTableCurrent - 1

                                strTotalPage = m_CllPrintTblsInfo.Item(m_ALLTBUID(intTableCurrent).ToString).ToString
                                If strTotalPage.IndexOf(",") = -1 Then
                                    intTotalPage = 1
                                Else
                                    intTotalPage = strTotalPage.Split(",").Length
                                End If
                                ' Going back lands on the last page of the previous table, so
                                ' m_PageNo takes that table's page-list count.
                                m_PageNo = intTotalPage

                                ' The count is read after the decrement, so it removes the pages
                                ' of the table being returned to. For example, a start of 4 with a
                                ' 3-page previous table goes back to 1. A start of 0 is never
                                ' changed.
                                If m_intPageStart <> 0 Then
                                    m_intPageStart = m_intPageStart - GetTblDisplayPageCount(intTableCurrent)
                                End If

                                ' Report_Load rebuilds c1rMainReport for the table id and its page
                                ' list. The preview must then be given the new document and
                                ' invalidated to redraw.
                                Report_Load(m_ALLTBUID(intTableCurrent), m_strPrintPage(intTableCurrent))
                                ppv.Document = c1rMainReport.Document
                                ppv.InvalidatePreview()
                            End If
                        ElseIf m_PageNo > 1 Then
                            m_PageNo = m_PageNo - 1

                            ' For these type combinations only the data source's recordset is
                            ' cleared before invalidating, and StartPage is not moved. The other
                            ' types step StartPage back and show the new position in the main
                            ' form's status bar.
                            If (m_ReportType = 1 AndAlso m_TBType <> 0) OrElse (m_ReportType = 3 AndAlso m_TBType = 1) Then

                                ''清楚数据源
                                c1ds = c1rMainReport.DataSource
                                c1ds.Recordset = Nothing
                                c1ds = Nothing

                            Else
                                ''定位到上一页
                                ppv.StartPage = ppv.StartPage - 1

                                ' The status text removes "SJ_" from the table name. With m_TBName
                                ' "SJ_Data" on page 2 of 3 it reads 正在预览'Data'的第2页(共3页).
                                Dim strTable As String = m_TBName.Replace("SJ_", "")
                                Dim strStatu As String = String.Format("正在预览'{0}'的第{1}页(共{2}页)", strTable, m_PageNo, intTotalPage)
                                G_MainForm.lblStatus2.Text = strStatu
                                G_MainForm.lblStatus2.Refresh()

                            End If
                            ' Both branches end here, so the preview redraws for the new m_PageNo.
                            ppv.InvalidatePreview()

                        End If

                    Else

                        ' Without page-list info the position is the preview's zero-based
                        ' StartPage. At page 0, Previous moves to the previous table if there is
                        ' one.
                        If ppv.StartPage = 0 Then
                            If intTableCurrent <> 0 Then
                                If m_blnPPVISRendering = True Then
                                    Me.Cursor = Cursors.Default
                                    MessageBox.Show(BUZY_MSG, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If

                                intTableCurrent = intTableCurrent - 1

                                If m_intPageStart <> 0 Then
                                    m_intPageStart = m_intPageStart - GetTblDisplayPageCount(intTableCurrent)
                                End If

                                Report_Load(m_ALLTBUID(intTableCurrent), m_strPrintPage(intTableCurrent))
                                ppv.Document = c1rMainReport.Document
                                ppv.InvalidatePreview()
                                ' StartPage is zero-based, so m_intCurTblPageAll - 1 opens the
                                ' reloaded table on its last page. It is set after the new
                                ' document is assigned, because the reload and reassignment come
                                ' first.
                                ppv.StartPage = m_intCurTblPageAll - 1
                            End If
                        Else
                            ' This guard keeps StartPage from going below 0.
                            If ppv.StartPage > 0 Then
                                ppv.StartPage = ppv.StartPage - 1
                            End If
                        End If

                    End If
                    Me.Cursor = Cursors.Default

                Case BAR1_BTN_NEXT_PAGE  '下一页
                    Me.Cursor = Cursors.WaitCursor

                    ' Next mirrors Previous, with the same split between page-list paging and
                    ' StartPage paging.
                    If (m_ReportType = 1 OrElse m_ReportType = 3) AndAlso Not m_CllPrintTblsInfo Is Nothing Then

                        Dim intTotalPage As Integer
                        Dim strTotalPage As String
                        If Not m_TBUID.ToString Is Nothing Then

                            strTotalPage = m_CllPrintTblsInfo.Item(m_TBUID.ToString).ToString
                            If strTotalPage.IndexOf(",") = -1 Then
                                intTotalPage = 1
                            Else
                                intTotalPage = strTotalPage.Split(",").Length
                            End If
                        End If
                        ' On the last page of the current table, Next moves to the next table if
                        ' there is one and opens it on page 1.
                        If intTotalPage = m_PageNo Then
                            If intTableCurrent < m_ALLTBUID.Length - 1 Then
                                If m_blnPPVISRendering = True Then
                                    Me.Cursor = Cursors.Default
                                    MessageBox.Show(BUZY_MSG, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                                ' The current table's count must be read before intTableCurrent is
                                ' advanced, since GetTblDisplayPageCount takes the table index.
                                ' For example, a start of 1 and a 3-page table give the next table
                                ' a start of 4.
                                Dim pageNum As Integer = GetTblDisplayPageCount(intTableCurrent)
                                intTableCurrent = intTableCurrent + 1
                                If m_intPageStart <> 0 Then
                                    m_intPageStart = m_intPageStart + pageNum
                                End If
                                ' The page-list count of the table being left is kept in
                                ' m_intPreTblPageAll.
                                m_intPreTblPageAll = intTotalPage
                                Report_Load(m_ALLTBUID(intTableCurrent), m_strPrintPage(intTableCurrent))
                                ppv.Document = c1rMainReport.Document
                                ppv.InvalidatePreview()
                                m_PageNo = 1
                            End If
                        Else
                            ' Within a table, Next advances only while m_PageNo is positive and
                            ' still short of the last page.
                            If m_PageNo > 0 AndAlso m_PageNo <> intTotalPage Then
                                m_PageNo = m_PageNo + 1

                                ' As with Previous, these type combinations only clear the
                                ' recordset before invalidating. The others step StartPage forward
                                ' and update the status bar.
                                If (m_ReportType = 1 AndAlso m_TBType <> 0) OrElse (m_ReportType = 3 AndAlso m_TBType = 1) Then

                                    ''清楚数据源
                                    c1ds = c1rMainReport.DataSource
                                    c1ds.Recordset = Nothing
                                    c1ds = Nothing

                                Else
                                    ppv.StartPage = ppv.StartPage + 1

                                    Dim strTable As String = m_TBName.Replace("SJ_", "")
                                    Dim strStatu As String = String.Format("正在预览'{0}'的第{1}页(共{2}页)", strTable, m_PageNo, intTotalPage)
                                    G_MainForm.lblStatus2.Text = strStatu
                                    G_MainForm.lblStatus2.Refresh()

                                End If
                                ppv.InvalidatePreview()

                            End If
                        End If

                    Else
                        ' At the last zero-based StartPage, Next moves on to the next table and
                        ' shows its first page. Otherwise StartPage steps forward, capped at
                        ' 10000.
                        If ppv.StartPage = m_intCurTblPageAll - 1 Then
                            If intTableCurrent < m_ALLTBUID.Length - 1 Then
                                If m_blnPPVISRendering = True Then
                                    Me.Cursor = Cursors.Default
                                    MessageBox.Show(BUZY_MSG, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                                Dim pageNum As Integer = GetTblDisplayPageCount(intTableCurrent)
                                intTableCurrent = intTableCurrent + 1
                                If m_intPageStart <> 0 Then
                                    m_intPageStart = m_intPageStart + pageNum
                                End If
                                m_intPreTblPageAll = m_intCurTblPageAll
                                Report_Load(m_ALLTBUID(intTableCurrent), m_strPrintPage(intTableCurrent))
                                ppv.Document = c1rMainReport.Document
                                ppv.InvalidatePreview()
                                ppv.StartPage = 0
                            End If
                        Else
                            If ppv.StartPage < 10000 Then
                                ppv.StartPage = ppv.StartPage + 1
                            End If

                        End If

                    End If
                    Me.Cursor = Cursors.Default

                Case BAR2_BTN_ROWDEFAULT ' 按原始宽度显示
                    ' Copies the default display width into the print width of every FieldInf row
                    ' of the current table. The rows are matched by the table id as a quoted
                    ' string.
                    Dim drRows() As DataRow = G_DataSet.Tables("FieldInf").Select("TBUID='" & m_TBUID.ToString & "'  ")

                    For Each avRow As DataRow In drRows
                        avRow("FDDisplayWidthPrint") = avRow("FDDisplayWidthDefault")
                    Next
                    ' SavePrj returns nonzero on failure. The Throw is caught by the empty Catch,
                    ' so AcceptChanges and the refresh are skipped and the width edits stay
                    ' pending in G_DataSet.
                    If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                        MessageBox.Show("保存工程文件失败。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Throw New Exception
                    End If
                    ' AcceptChanges runs only after a successful save and marks the width edits as
                    ' no longer pending.
                    G_DataSet.AcceptChanges()
                    WidthRefresh()
                Case BAR1_BTN_REFERLSH ' 刷新
                    ' Refresh reloads the current table with its page list and saves nothing.
                    WidthRefresh()
                Case BAR2_BTN_ROW  ' 编辑
                    Me.Cursor = Cursors.WaitCursor

                    ' Editing opens the width form through the MDI parent, with code 5 for report
                    ' type 1 and code 14 for type 3. Type 2 does nothing here.
                    Select Case m_ReportType
                        Case 1
                            DirectCast(Me.MdiParent, frmMain).CreateChildWidthForm(5, m_TBUID, 0, 0, 0, False, False, True)

                            Me.Cursor = Cursors.Default

                        Case 2

                        Case 3

                            DirectCast(Me.MdiParent, frmMain).CreateChildWidthForm(14, m_TBUID, 0, 0, 0, False, False, True)
                            Me.Cursor = Cursors.Default

                            ' For chart reports the preview is repainted once the width form call
                            ' returns.
                            ppv.Refresh()

                    End Select

                Case BAR2_BTN_SETTING  '页面设置
                    '新一种不利用WMI的调用打印设置的方法
                    pageset = New System.Windows.Forms.PageSetupDialog()
                    ' The dialog works on the report's own document. Only margins may be changed;
                    ' orientation, paper and printer are locked.
                    pageset.Document = c1rMainReport.Document
                    pageset.AllowMargins = True
                    pageset.AllowOrientation = False
                    pageset.AllowPaper = False
                    pageset.AllowPrinter = False

                    ' PageSetupDialogEx.ShowDialog is given m_ReportMargins along with the dialog.
                    ' Only an OK result rebuilds the report.
                    rst = PageSetupDialogEx.ShowDialog(pageset, Me, m_ReportMargins)
                    If rst = DialogResult.OK Then

                        ' The row filter on m_DataViewUsed is cleared first, so the view exposes
                        ' all its rows while CreateReportDefinitions rebuilds the report.
                        m_DataViewUsed.RowFilter = ""
                        CreateReportDefinitions()
                        ppv.Document = c1rMainReport.Document
                        ppv.InvalidatePreview()

                    End If


                Case BAR2_BTN_PRINT  '打印按钮

                    PrintDlg = New PrintDialog
                    ' Printing is refused while the preview renders. Exit Sub still runs the
                    ' Finally, which disposes the dialog just created.
                    If m_blnPPVISRendering = True Then
                        System.Windows.Forms.MessageBox.Show(BUZY_MSG, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        PrintDlg.Document = c1rMainReport.Document
                    End If


                    ' Only whole-document printing is offered: no page ranges, no selection and no
                    ' print-to-file. The dialog starts from the printer settings the main form
                    ' holds.
                    PrintDlg.AllowSomePages = False
                    PrintDlg.AllowPrintToFile = False

                    PrintDlg.AllowSelection = False
                    PrintDlg.PrinterSettings = CType(Me.MdiParent, frmMain).GetPrinterSettings

                    If PrintDlg.ShowDialog = DialogResult.OK Then

                        Me.Cursor = Cursors.WaitCursor

                        ' For types 1 and 3, any earlier cancel-print form is disposed and the
                        ' chosen printer settings are copied onto the report document before
                        ' NewfrmCancelPrint is called. Other report types are printed right here
                        ' by PrintAllReports.
                        If m_ReportType = 1 OrElse m_ReportType = 3 Then

                            If Not m_formCancelPrint Is Nothing Then
                                m_formCancelPrint.Dispose()
                                m_formCancelPrint = Nothing
                            End If

                            c1rMainReport.Document.PrinterSettings = PrintDlg.PrinterSettings
                            NewfrmCancelPrint()

                        Else
                            PrintAllReports()
                        End If

                        Me.Cursor = Cursors.Default
                    End If
                ' Code 8 is accepted but runs nothing.
                Case 8  '打印机设置

            End Select
        Catch ex As Exception
        Finally
            If Not PrintDlg Is Nothing Then
                PrintDlg.Dispose()
                PrintDlg = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the current table with its page list and points the preview at the rebuilt document.
    ''' Both the width-reset and refresh buttons end here.
    ''' </summary>
    Public Sub WidthRefresh()
        Report_Load(m_ALLTBUID(intTableCurrent), m_strPrintPage(intTableCurrent))
        ppv.Document = c1rMainReport.Document
        ppv.InvalidatePreview()
    End Sub
    '打印所有报表
    Private Sub PrintAllReports()
        ' Prints every table from the first, then restores the table index, page number and start
        ' page the preview was showing. The outer Finally brings the window back even when
        ' printing throws.
        Try
            Dim strTitle As String
            Dim intTotal As Integer
            Dim intTotalPage As Integer
            Dim strTotalPage As String
            Dim intTableCurrentCopy As Integer
            Dim intM_intPageStartCopy As Integer
            Dim intPageNoCopy As Integer
            Dim blnSetZero As Boolean

            Try
                ' The preview stays minimized and hidden while each table is loaded and printed.
                ' The print thread hands window calls to the window's own thread.
                Me.Invoke(Sub()
                              Me.WindowState = FormWindowState.Minimized
                              Me.Hide()
                          End Sub)
                ' The preview's position is saved because the loop below drives intTableCurrent,
                ' m_PageNo and m_intPageStart. The For also leaves intTableCurrent one past the
                ' last table.
                intTableCurrentCopy = intTableCurrent
                intM_intPageStartCopy = m_intPageStart
                intPageNoCopy = m_PageNo

                ' Printing numbers pages from m_intPageOriginStart rather than from the start of
                ' the table on screen.
                m_intPageStart = m_intPageOriginStart
                m_PageNo = 1
                ' G_PrintisLastDoc stays False until the last table is reached. blnSetZero marks
                ' that table for the per-page handling below.
                G_PrintisLastDoc = False
                blnSetZero = False
                For intTableCurrent = 0 To m_ALLTBUID.Length - 1

                    If intTableCurrent = m_ALLTBUID.Length - 1 Then
                        G_PrintisLastDoc = True
                        blnSetZero = True
                    End If

                    ' For data-sheet reports each table is reloaded with its page list, starting
                    ' at page 1.
                    If m_ReportType = 1 Then
                        m_PageNo = 1
                        Report_Load(m_ALLTBUID(intTableCurrent), m_strPrintPage(intTableCurrent))

                        ' These tables print in one pass without a page list. intTotalPage here
                        ' is taken from the display page count of the table just loaded.
                        If m_TBType = 0 OrElse m_TBType = 1 OrElse m_blnIsPrintEmptyTbl = True OrElse m_CllPrintTblsInfo Is Nothing Then

                            '主要作用：当被打印的表格没有数据时，也要刷新一下进度，以免用户误以为程序异常。
                            intTotalPage = GetTblDisplayPageCount(intTableCurrent)
                            ' ThreadDone reports the document name, the page count and the current
                            ' page, which is 1 on this one-pass path.
                            RaiseEvent ThreadDone(c1rMainReport.Document.DocumentName, intTotalPage, m_PageNo)

                            ToPrint()

                        Else

                            ' The page count comes from the comma-separated page list, the same
                            ' way as in navigation.
                            If Not m_ALLTBUID(intTableCurrent).ToString Is Nothing Then
                                strTotalPage = m_CllPrintTblsInfo.Item(m_ALLTBUID(intTableCurrent).ToString).ToString
                                If strTotalPage.IndexOf(",") = -1 Then
                                    intTotalPage = 1
                                Else
                                    intTotalPage = strTotalPage.Split(",").Length
                                End If
                            End If

                            ' The For drives m_PageNo itself, so each pass handles one page of the
                            ' list with m_PageNo set to it.
                            For m_PageNo = 1 To intTotalPage

                                ' On the last table, G_PrintisLastDoc is False for the earlier
                                ' pages and turns True only on its final page. A one-page table
                                ' runs both assignments and ends True.
                                If blnSetZero = True Then
                                    If m_PageNo = 1 Then
                                        G_PrintisLastDoc = False
                                    End If
                                    If m_PageNo = intTotalPage Then
                                        G_PrintisLastDoc = True
                                    End If
                                End If


                                ' The title is captured on page 1 and later pages are renamed from
                                ' it, so "Report" becomes "Report-2", then "Report-3". Renaming
                                ' from the saved title keeps the suffixes from piling up into
                                ' "Report-2-3".
                                If m_PageNo = 1 Then
                                    strTitle = c1rMainReport.ReportName
                                Else
                                    c1rMainReport.ReportName = strTitle & "-" & m_PageNo
                                End If

                                ' The last page clears the data source's recordset, reports
                                ' progress and calls ToPrint.
                                If m_PageNo = intTotalPage Then
                                    ''清楚数据源

                                    Dim c1ds As C1.Win.C1Report.DataSource = c1rMainReport.DataSource

                                    c1ds.Recordset = Nothing
                                    c1ds = Nothing

                                    RaiseEvent ThreadDone(c1rMainReport.Document.DocumentName, intTotalPage, m_PageNo)

                                    ToPrint()
                                Else
                                    ' In this branch m_TBType is never 0, because that case took
                                    ' the one-pass path. So every page before the last is cleared,
                                    ' reported and printed the same way.
                                    If m_PageNo > 0 AndAlso m_PageNo <> intTotalPage Then

                                        If m_ReportType = 1 AndAlso m_TBType <> 0 Then

                                            ''清楚数据源

                                            Dim c1ds As C1.Win.C1Report.DataSource = c1rMainReport.DataSource

                                            c1ds.Recordset = Nothing
                                            c1ds = Nothing

                                            RaiseEvent ThreadDone(c1rMainReport.Document.DocumentName, intTotalPage, m_PageNo)

                                            ToPrint()

                                        End If
                                    End If
                                End If

                            Next

                        End If

                    ElseIf m_ReportType = 3 Then
                        ' Chart reports follow the same scheme. Here types 3 and 2, an empty-table
                        ' print or missing page info take the one-pass path.
                        m_PageNo = 1
                        Report_Load(m_ALLTBUID(intTableCurrent), m_strPrintPage(intTableCurrent))
                        If m_TBType = 3 OrElse m_TBType = 2 OrElse m_blnIsPrintEmptyTbl = True OrElse m_CllPrintTblsInfo Is Nothing Then
                            intTotalPage = GetTblDisplayPageCount(intTableCurrent)
                            RaiseEvent ThreadDone(c1rMainReport.Document.DocumentName, intTotalPage, m_PageNo)

                            ToPrint()
                        Else

                            If Not m_ALLTBUID(intTableCurrent).ToString Is Nothing Then

                                strTotalPage = m_CllPrintTblsInfo.Item(m_ALLTBUID(intTableCurrent).ToString).ToString
                                If strTotalPage.IndexOf(",") = -1 Then
                                    intTotalPage = 1
                                Else
                                    intTotalPage = strTotalPage.Split(",").Length
                                End If
                            End If

                            For m_PageNo = 1 To intTotalPage
                                If blnSetZero = True Then
                                    If m_PageNo = 1 Then
                                        G_PrintisLastDoc = False
                                    End If
                                    If m_PageNo = intTotalPage Then
                                        G_PrintisLastDoc = True
                                    End If
                                End If
                                ' The same title capture keeps the chart page names as "title-N"
                                ' rather than stacking suffixes.
                                If m_PageNo = 1 Then
                                    strTitle = c1rMainReport.ReportName
                                Else
                                    c1rMainReport.ReportName = strTitle & "-" & m_PageNo
                                End If

                                If m_PageNo = intTotalPage Then
                                    ''清楚数据源

                                    Dim c1ds As C1.Win.C1Report.DataSource = c1rMainReport.DataSource

                                    c1ds.Recordset = Nothing
                                    c1ds = Nothing

                                    RaiseEvent ThreadDone(c1rMainReport.Document.DocumentName, intTotalPage, m_PageNo)

                                    ToPrint()
                                Else
                                    If m_PageNo > 0 AndAlso m_PageNo <> intTotalPage Then

                                        ' Types 3 and 2 took the one-pass path, so this test holds
                                        ' for every page before the last.
                                        If m_ReportType = 3 AndAlso m_TBType <> 3 AndAlso m_TBType <> 2 Then

                                            ''清楚数据源

                                            Dim c1ds As C1.Win.C1Report.DataSource = c1rMainReport.DataSource

                                            c1ds.Recordset = Nothing
                                            c1ds = Nothing

                                            RaiseEvent ThreadDone(c1rMainReport.Document.DocumentName, intTotalPage, m_PageNo)

                                            ToPrint()

                                        End If
                                    End If
                                End If
                            Next

                        End If

                    Else
                        ' Other report types load the table without a page list and print the
                        ' whole document at once.
                        Report_Load(m_ALLTBUID(intTableCurrent), Nothing)
                        ' Mono's preview (ppv) leaves its own print controller on the document: print to the printer.
                        If c1rMainReport.Document.PrintController.IsPreview Then c1rMainReport.Document.PrintController = New StandardPrintController
                        c1rMainReport.Document.Print()
                    End If

                    ' After each table, a nonzero start page moves on by that table's page count,
                    ' so the next table continues the numbering. A start of 0 stays 0.
                    If m_intPageStart <> 0 Then
                        intTotal = GetTblDisplayPageCount(intTableCurrent)
                        m_intPageStart = m_intPageStart + intTotal
                    End If
                Next

                ' The saved position is put back. Types other than 1 and 3 also reload the shown
                ' table, since c1rMainReport still holds the last table printed.
                m_intPageStart = intM_intPageStartCopy
                intTableCurrent = intTableCurrentCopy
                m_PageNo = intPageNoCopy
                If m_ReportType = 1 OrElse m_ReportType = 3 Then

                Else
                    Report_Load(m_ALLTBUID(intTableCurrent), Nothing)
                End If

            Catch ex As Exception
                ' On failure the same state is restored, but no table is reloaded and the error is
                ' not reported.
                m_intPageStart = intM_intPageStartCopy
                intTableCurrent = intTableCurrentCopy
                m_PageNo = intPageNoCopy
            End Try

        Finally
            ' This runs even when printing throws, so the form always comes back maximized and
            ' visible. Mono lays a maximized child docked to fill (Me.Dock) out again without end:
            ' there it comes back normal, which fills the same area. The progress box, shown on
            ' this window's thread, goes as printing ends.
            Me.Invoke(Sub()
                          Me.WindowState = If(Environment.OSVersion.Platform = PlatformID.Win32NT, FormWindowState.Maximized, FormWindowState.Normal)
                          Me.Visible = True
                          If m_formCancelPrint IsNot Nothing Then m_formCancelPrint.Hide()
                      End Sub)
        End Try
    End Sub

    '200%
    Private Sub c1cmdZoom200_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom200.Click
        ' Zoom is a scale factor, so 2 shows pages at 200%.
        ppv.Zoom = 2
    End Sub

    '100%
    Private Sub c1cmdZoom100_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom100.Click
        ppv.Zoom = 1
    End Sub

    '75%
    Private Sub c1cmdZoom75_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom75.Click
        ppv.Zoom = 0.75
    End Sub

    '50%
    Private Sub c1cmdZoom50_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom50.Click
        ppv.Zoom = 0.5
    End Sub

    '25%
    Private Sub c1cmdZoom25_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdZoom25.Click
        ' The 25% entry uses PPV_ZOOM_MIN, the same floor at which the zoom-out button stops.
        ppv.Zoom = PPV_ZOOM_MIN
    End Sub

    '适应窗口
    Private Sub c1cmdFitWindow_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdFitWindow.Click
        ' Fit-to-window shows a single page per view and lets the preview choose the zoom.
        ppv.Rows = 1
        ppv.Columns = 1
        ppv.AutoZoom = True
    End Sub

    '单页
    Private Sub c1cmdOnePage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdOnePage.Click
        ' m_blnTowPage records the single-page layout. Unless the table's last page is current,
        ' the recordset is cleared and the preview invalidated before the layout changes.
        m_blnTowPage = False

        If m_PageNo > 0 AndAlso m_PageNo <> m_intCurTblPageAll Then
            ''清楚数据源
            Dim c1ds As C1.Win.C1Report.DataSource = c1rMainReport.DataSource
            c1ds.Recordset = Nothing
            c1ds = Nothing
            ppv.InvalidatePreview()
        End If

        ppv.Rows = 1
        ppv.Columns = 1
        ppv.AutoZoom = True

    End Sub

    '对页
    Private Sub c1cmdTwoPage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1cmdTwoPage.Click

        ' m_blnTowPage records the facing-page layout, with the same recordset clearing as the
        ' single-page command when the table's last page is not current.
        m_blnTowPage = True

        If m_PageNo > 0 AndAlso m_PageNo <> m_intCurTblPageAll Then
            ''清楚数据源
            Dim c1ds As C1.Win.C1Report.DataSource = c1rMainReport.DataSource
            c1ds.Recordset = Nothing
            c1ds = Nothing
            ppv.InvalidatePreview()
        End If

        ppv.Rows = 1
        ' One row of two columns shows two pages side by side, and AutoZoom scales them to fit.
        ppv.Columns = 2
        ppv.AutoZoom = True

    End Sub
End Class
