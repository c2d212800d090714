' Shows a report-selection screen: a grid (UserCtrlDatacbf) lists the tables of one of three
' report kinds (cost method, market price method or income method), and a side panel
' (UserCtlshotData) switches between them. Checking rows, clicking a node or using the select-all
' and cancel buttons fills m_objSelectTable, a Collection of StructPrintTable entries. Each entry
' holds a table key, its grid row and a page list, and the default page list comes from CountPage.
' ToPreview asks for print settings through frmPrintPageSet and passes a copy of that collection
' to the MDI parent frmMain, which opens the print child form. The grid's HeadName is set whenever
' a list is loaded, and later lookups use it to choose their data source, so a list must be loaded
' before anything is selected.
Imports C1.Win.C1Input
Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid

Imports C1.Win.C1Command


Public Class frmReport

    ''' <summary>
    ''' Gap in pixels that SizeChange leaves around and between the side panel and the grid.
    ''' </summary>
    Public UNIT_MAGIN As Integer = 10
    ''' <summary>
    ''' Width of the side panel when the grid is also visible; otherwise the panel takes the full
    ''' form width.
    ''' </summary>
    Public DEFAULT_SHOT_WIDTH As Integer = 220
    Public UNIT_SPLIT As Integer = 15

    '按钮文字常量
    Const SEE_REPORT_BUTTON As String = "查看报表"
    Const SELECT_ALL_BUTTON As String = "全选"
    Const SELECT_CANCEL_BUTTON As String = "取消全选"
    Const REPORT_CBF_BUTTON As String = "成本法报表"
    Const REPORT_SJF_BUTTON As String = "市价法报表"
    Const REPORT_SYF_BUTTON As String = "收益法报表"

    '按钮索引号
    Const SEE_SEVERAL_TABLE As Integer = 1
    Const SELECT_ALL_TABLE As Integer = 2
    Const SELECT_CANCEL As Integer = 3
    '报表类型
    Const SEE_CBF_REPORT As Integer = 1
    Const SEE_SJF_REPORT As Integer = 2
    Const SEE_SYF_REPORT As Integer = 3

    Const STR_MSG_NOPRINTER As String = "检测到当前系统未安装打印机，请先安装打印机"
    Const CONST_STR_ALL As String = "汇总表"

    Const CONST_STR_T1 As String = "表1"
    Const CONST_STR_T2 As String = "表2"

    ''' <summary>
    ''' Market-method object list loaded from the MAR_Objects table; TreeNodeSelect and CountPage
    ''' look up clicked keys in it while the market list is shown.
    ''' </summary>
    Private m_MarketTbl As DataTable
    ''' <summary>
    ''' Current selection as StructPrintTable entries (TblUID, page string objString, grid row
    ''' iIndex). It holds at most one entry per TblUID, because CollectionAdd replaces any entry
    ''' with the same key. It is created lazily by CollectionAdd, so it can be Nothing until the
    ''' first selection.
    ''' </summary>
    Private m_objSelectTable As Collection

    Private m_blnIsPrintEmptyTbl As Boolean '标识表格是否数据为空也要打印
    Private m_intReportType As Integer  '标识报表类型 1表示成本法 2表示市价法 3表示收益法

#Region "   自定义方法   "

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' style goes into the base form's m_intFormStyle, intType chooses which list Load builds (1 to
    ''' 3, matching the SEE_*_REPORT constants), and blnFlag sets m_blnIsPrintEmptyTbl.
    ''' </summary>
    Public Sub New(ByVal style As Integer, Optional ByVal intType As Integer = 1, Optional ByVal blnFlag As Boolean = False)
        MyBase.New()
        Me.InitializeComponent()
        Me.m_intFormStyle = style
        m_intReportType = intType
        m_blnIsPrintEmptyTbl = blnFlag
    End Sub


    Private Sub frmReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The menu buttons are added before the list is built, because each branch below toggles
        ' the select-all and cancel buttons by index. Any exception during setup is caught and
        ' discarded, which leaves the form open with whatever was filled in up to that point.
        Me.Dock = DockStyle.Fill
        Try
            Me.AddMenuBtn(SEE_REPORT_BUTTON, False, SEE_SEVERAL_TABLE)
            Me.AddMenuBtn(SELECT_ALL_BUTTON, False, SELECT_ALL_TABLE)
            Me.AddMenuBtn(SELECT_CANCEL_BUTTON, False, SELECT_CANCEL)
            Me.SetBtnVisible(SELECT_CANCEL, False)
            SizeChange()
            Select Case m_intReportType
                Case SEE_CBF_REPORT
                    ' Clearing the content alone leaves the rows in place, so the rows are also
                    ' removed before the new list is drawn.
                    Me.UserCtrlDatacbf.c1FlexData.Clear(ClearFlags.Content)
                    Me.UserCtrlDatacbf.c1FlexData.Rows.RemoveRange(0, Me.UserCtrlDatacbf.c1FlexData.Rows.Count)
                    Me.UserCtrlDatacbf.HeadName = REPORT_CBF_BUTTON
                    If G_DataSet IsNot Nothing Then
                        Me.UserCtrlDatacbf.ShowTableView(G_DataSet.Tables("TableInf"), True)
                    End If
                    Me.UserCtrlDatacbf.TableDataRefresh()
                    If m_objSelectTable IsNot Nothing Then
                        Dim i As Integer
                        ' Removes the entries from the last to the first, because removing an
                        ' entry from a VB Collection shifts the indexes after it, and a forward
                        ' loop would skip entries.
                        For i = m_objSelectTable.Count To 1 Step -1
                            m_objSelectTable.Remove(i)
                        Next
                    End If
                    Me.SetBtnVisible(SELECT_ALL_TABLE, True)
                    Me.SetBtnVisible(SELECT_CANCEL, False)
                Case SEE_SJF_REPORT
                    Dim MarketTbl As New DataTable
                    Me.UserCtrlDatacbf.c1FlexData.Clear(ClearFlags.Content)
                    Me.UserCtrlDatacbf.c1FlexData.Rows.RemoveRange(0, Me.UserCtrlDatacbf.c1FlexData.Rows.Count)
                    Me.UserCtrlDatacbf.HeadName = REPORT_SJF_BUTTON
                    ' GetOneTableData returns 0 on success; on any other result the grid stays
                    ' empty but m_MarketTbl still receives the new, empty table.
                    If GetOneTableData(G_ProjectFileName, MarketTbl, "MAR_Objects") = 0 Then
                        Me.UserCtrlDatacbf.ShowsjfTBView(MarketTbl, Me.UserCtrlDatacbf.c1FlexData.Width)
                    End If
                    If m_MarketTbl Is Nothing Then
                        m_MarketTbl = MarketTbl
                    Else
                        ' The previous table's rows are emptied before the field is pointed at the
                        ' new table.
                        m_MarketTbl.Clear()
                        m_MarketTbl = MarketTbl
                    End If
                    If m_objSelectTable IsNot Nothing Then
                        Dim i As Integer
                        For i = m_objSelectTable.Count To 1 Step -1
                            m_objSelectTable.Remove(i)
                        Next
                    End If
                    Me.UserCtrlDatacbf.BackColor = Color.White
                    Me.SetBtnVisible(SELECT_ALL_TABLE, True)
                    Me.SetBtnVisible(SELECT_CANCEL, False)
                Case SEE_SYF_REPORT
                    Me.UserCtrlDatacbf.c1FlexData.Clear(ClearFlags.Content)
                    Me.UserCtrlDatacbf.c1FlexData.Rows.RemoveRange(0, Me.UserCtrlDatacbf.c1FlexData.Rows.Count)
                    Me.UserCtrlDatacbf.HeadName = REPORT_SYF_BUTTON
                    Me.SetBtnVisible(SELECT_ALL_TABLE, True)
                    Me.SetBtnVisible(SELECT_CANCEL, False)
                    If G_DataSet IsNot Nothing Then
                        Me.UserCtrlDatacbf.ShowReceiptTBView(G_DataSet.Tables("Receipts_Inf"))
                    End If
                    Me.UserCtrlDatacbf.TableDataRefresh()
            End Select
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Lays out the two panes below PanelTool and syncs the two menu check marks with their
    ''' visibility. Example, form width 1000 with both panes visible: the panel gets Left 10 and
    ''' Width 220, and the grid gets Left 10+220+10 = 240 and Width 1000-240-10 = 750. Both panes
    ''' get height Me.Height minus the toolbar bottom minus 20.
    ''' </summary>
    Public Sub SizeChange()
        If UserCtlshotData.Visible Then
            UserCtlshotData.Left = UNIT_MAGIN
            UserCtlshotData.Top = PanelTool.Height + PanelTool.Top + UNIT_MAGIN
            If Not UserCtrlDatacbf.Visible Then
                UserCtlshotData.Width = Me.Width - UNIT_MAGIN * 2
            Else
                UserCtlshotData.Width = DEFAULT_SHOT_WIDTH
            End If
            UserCtlshotData.Height = Me.Height - PanelTool.Height - PanelTool.Top - 2 * UNIT_MAGIN
            cmdShowshot.Checked = True
        Else
            cmdShowshot.Checked = False
        End If

        If UserCtrlDatacbf.Visible Then
            UserCtrlDatacbf.Top = PanelTool.Height + PanelTool.Top + UNIT_MAGIN
            If UserCtlshotData.Visible Then
                UserCtrlDatacbf.Left = UserCtlshotData.Left + UserCtlshotData.Width + UNIT_MAGIN
                UserCtrlDatacbf.Width = Me.Width - UserCtrlDatacbf.Left - UNIT_MAGIN
            Else
                UserCtrlDatacbf.Left = UNIT_MAGIN
                UserCtrlDatacbf.Width = Me.Width - UNIT_MAGIN * 2
            End If
            UserCtrlDatacbf.Height = Me.Height - PanelTool.Height - PanelTool.Top - 2 * UNIT_MAGIN
            cmdShowCBF.Checked = True
        Else
            cmdShowCBF.Checked = False
        End If
        ' Repaints the grid so that it redraws after the new bounds are applied.
        UserCtrlDatacbf.Invalidate()
    End Sub

    ''' <summary>
    ''' Hiding or showing the grid, for example from cmdShowCBF_Click, changes the available width,
    ''' so the layout is recomputed here.
    ''' </summary>
    Private Sub UserCtrlDatacbf_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserCtrlDatacbf.VisibleChanged
        SizeChange()
    End Sub

    Private Sub frmReport_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim point As New Point(e.X, e.Y)
        If e.Button = MouseButtons.Right Then
            ' The menu opens at the click position, in form coordinates.
            Me.C1ContextMenu.ShowContextMenu(Me, point)
        End If
    End Sub


    Private Sub cmdShowCBF_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowCBF.Click
        If Me.UserCtrlDatacbf.Visible Then
            Me.UserCtrlDatacbf.Hide()

        Else
            Me.UserCtrlDatacbf.Show()

        End If
    End Sub

    ''' <summary>
    ''' Recomputes the layout on every resize so that both panes keep filling the form.
    ''' </summary>
    Private Sub frmReport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        SizeChange()
    End Sub

    ''' <summary>
    ''' Tag is the primary key of the clicked row in the current list. The page count sets the next
    ''' step: with fewer than 2 pages the row is checked and added directly, and otherwise
    ''' frmPrintPageSelect lets the user choose pages. In both cases the preview opens at once only
    ''' when this leaves exactly one table selected.
    ''' </summary>
    Private Sub UserCtrlDatacbf_TreeNodeSelect(ByVal Tag As Object) Handles UserCtrlDatacbf.TreeNodeSelect '跳到预览窗口
        Dim SelectTbl As DataRow
        Dim PageCount As Integer

        If Me.UserCtrlDatacbf.HeadName = REPORT_CBF_BUTTON Then

            SelectTbl = G_DataSet.Tables("TableInf").Rows.Find(Tag)
            If SelectTbl IsNot Nothing Then
                Dim TblLevel As Integer
                Dim TblName As String
                TblLevel = CInt(RTrim(SelectTbl.Item("TBLevel")))
                TblName = RTrim(SelectTbl.Item("TBUName"))
                ' A level-0 table whose name starts with 表2 always counts as 2 pages; the row
                ' count is not checked for it.
                If TblLevel = 0 And Trim(SelectTbl.Item("TBUName")).StartsWith(CONST_STR_T2) Then
                    PageCount = 2
                Else
                    ' When empty tables are printed too, every table is treated as one page and
                    ' CountPage is skipped.
                    If m_blnIsPrintEmptyTbl Then
                        PageCount = 1
                    Else
                        PageCount = CountPage(Tag)
                    End If

                End If

            End If

        ElseIf Me.UserCtrlDatacbf.HeadName = REPORT_SJF_BUTTON Then
            ' The market tables are stored as SJ_ followed by the trimmed MOName. If that table
            ' cannot be loaded, the click is ignored and the selection is left as it was.
            Dim dr As DataRow = m_MarketTbl.Rows.Find(Tag)
            If dr IsNot Nothing Then
                Dim TbName As String = "SJ_" & Trim(CStr(dr.Item("MOName")))
                Dim tmpTable As New DataTable
                If GetOneTableData(G_ProjectFileName, tmpTable, TbName) <> 0 Then
                    Exit Sub
                End If
                ' A market table always counts as one page, so it always takes the direct-add path
                ' below.
                PageCount = 1
            End If

        ElseIf Me.UserCtrlDatacbf.HeadName = REPORT_SYF_BUTTON Then
            SelectTbl = G_DataSet.Tables("Receipts_Inf").Rows.Find(Tag)
            If SelectTbl IsNot Nothing Then
                Dim TblName As String = RTrim(SelectTbl.Item("RSName"))
                If m_blnIsPrintEmptyTbl Then
                    PageCount = 1
                Else
                    PageCount = Me.CountPage(Tag)
                End If

            End If

        End If

        ' The dialog is created with the page count here, but it is shown only in the ElseIf
        ' branch.
        Dim frm As New frmPrintPageSelect(PageCount)
        If PageCount < 2 Then
            ' Sets the check cell of the current grid row, then runs the check handler with the
            ' key from column 1. That handler adds the entry with all its pages, using
            ' FormatSelectPage.
            Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(Me.UserCtrlDatacbf.c1FlexData.Row) = True
            Me.UserCtrlDatacbf_TreeNodeCheckChanged(Me.UserCtrlDatacbf.c1FlexData.Cols(1).Item(Me.UserCtrlDatacbf.c1FlexData.Row))
            If m_objSelectTable.Count = 1 Then
                Call Me.ToPreview()
            End If
        ElseIf frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Choosing no pages in the dialog unchecks the row and takes it out of the selection,
            ' instead of adding an empty page list.
            If frm.SelectedPageCount < 1 Then
                Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(Me.UserCtrlDatacbf.c1FlexData.Row) = False
                Me.UserCtrlDatacbf_TreeNodeCheckChanged(Me.UserCtrlDatacbf.c1FlexData.Cols(1).Item(Me.UserCtrlDatacbf.c1FlexData.Row))
            Else
                Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(Me.UserCtrlDatacbf.c1FlexData.Row) = True
                ' Adds the entry with the user's page string from the dialog instead of the
                ' default list of all pages.
                Me.CollectionAdd(Tag, Me.UserCtrlDatacbf.c1FlexData.Row, frm.SelectedPage)
                If m_objSelectTable.Count = 1 Then
                    Call Me.ToPreview()
                End If
            End If
        End If
    End Sub

    Private Sub UserCtrlDatacbf_Menu_Click(ByVal intsender As Integer, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles UserCtrlDatacbf.Menu_Click

    End Sub

    Private Sub frmReport_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        Dim intIndex As Integer = 0
        Select Case intClick
            Case SEE_SEVERAL_TABLE '查看报表
                ' Preview needs at least one selected table; with none, a notice is shown and
                ' nothing else happens.
                If m_objSelectTable Is Nothing OrElse m_objSelectTable.Count = 0 Then
                    MsgBox("请选择要查看的报表！", MsgBoxStyle.Information, "提示！")
                Else
                    ToPreview()
                End If

            Case SELECT_ALL_TABLE '全选
                ' Every CollectionAdd call below runs CountPage, which can read table data for
                ' each row, so the wait cursor is shown for the whole loop.
                Me.Cursor = Cursors.WaitCursor
                Me.SetBtnVisible(SELECT_ALL_TABLE, False)
                Me.SetBtnVisible(SELECT_CANCEL, True)
                If Not m_blnIsPrintEmptyTbl Then
                    Select Case m_intReportType
                        Case SEE_CBF_REPORT
                            ' For the cost list, intChkSelectAllPr = 1 checks every row. Otherwise
                            ' only rows whose UserData converts to 1 are checked, which also
                            ' applies to the income list.
                            If G_RegInfo.intChkSelectAllPr = 1 Then
                                Dim i As Integer
                                For i = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                                    Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(i) = True
                                    Call Me.CollectionAdd(Me.UserCtrlDatacbf.c1FlexData.Cols(1).Item(i), i)
                                Next
                            Else
                                Dim i As Integer
                                For i = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                                    If CInteger(Me.UserCtrlDatacbf.c1FlexData.Rows.Item(i).UserData, 0) = 1 Then
                                        Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(i) = True
                                        Call Me.CollectionAdd(Me.UserCtrlDatacbf.c1FlexData.Cols(1).Item(i), i)
                                    End If
                                Next
                            End If
                        Case SEE_SJF_REPORT
                            Dim i As Integer
                            For i = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                                Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(i) = True
                                Call Me.CollectionAdd(Me.UserCtrlDatacbf.c1FlexData.Cols(1).Item(i), i)
                            Next
                        Case SEE_SYF_REPORT
                            Dim i As Integer
                            For i = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                                If CInteger(Me.UserCtrlDatacbf.c1FlexData.Rows.Item(i).UserData, 0) = 1 Then
                                    Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(i) = True
                                    Call Me.CollectionAdd(Me.UserCtrlDatacbf.c1FlexData.Cols(1).Item(i), i)
                                End If
                            Next

                    End Select
                Else
                    ' When empty tables are printed, the report kind does not matter and every row
                    ' is checked.
                    Dim i As Integer
                    For i = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                        Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(i) = True
                        Call Me.CollectionAdd(Me.UserCtrlDatacbf.c1FlexData.Cols(1).Item(i), i)
                    Next
                End If
                Me.Cursor = Cursors.Default

            Case SELECT_CANCEL '取消全选
                Me.SetBtnVisible(SELECT_ALL_TABLE, True)
                Me.SetBtnVisible(SELECT_CANCEL, False)
                Dim i As Integer
                ' Unchecks every row and removes each row's key from the selection, using the key
                ' in column 1.
                For i = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                    Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(i) = False
                    Call Me.CollectionDel(Me.UserCtrlDatacbf.c1FlexData.Cols(1).Item(i))
                Next

        End Select
    End Sub


    ''' <summary>
    ''' Switches the grid to the report kind chosen in the side panel and highlights that choice
    ''' first. Each branch reloads the list, empties the selection and shows the select-all button
    ''' again. Unlike Load, the income branch here also empties the selection.
    ''' </summary>
    Private Sub UserCtlshotData_Button_Click(ByVal intClick As Integer) Handles UserCtlshotData.Button_Click
        UserCtlshotData.SetActiveLab(intClick)
        Select Case intClick
            Case SEE_CBF_REPORT '成本法报表
                Me.UserCtrlDatacbf.c1FlexData.Clear(ClearFlags.Content)
                Me.UserCtrlDatacbf.c1FlexData.Rows.RemoveRange(0, Me.UserCtrlDatacbf.c1FlexData.Rows.Count)
                Me.UserCtrlDatacbf.HeadName = REPORT_CBF_BUTTON
                If G_DataSet IsNot Nothing Then
                    Me.UserCtrlDatacbf.ShowTableView(G_DataSet.Tables("TableInf"), True)
                End If
                Me.UserCtrlDatacbf.TableDataRefresh()
                If m_objSelectTable IsNot Nothing Then
                    Dim i As Integer
                    For i = m_objSelectTable.Count To 1 Step -1
                        m_objSelectTable.Remove(i)
                    Next
                End If
                Me.SetBtnVisible(SELECT_ALL_TABLE, True)
                Me.SetBtnVisible(SELECT_CANCEL, False)


            Case SEE_SJF_REPORT
                Dim MarketTbl As New DataTable
                Me.UserCtrlDatacbf.c1FlexData.Clear(ClearFlags.Content)
                Me.UserCtrlDatacbf.c1FlexData.Rows.RemoveRange(0, Me.UserCtrlDatacbf.c1FlexData.Rows.Count)
                Me.UserCtrlDatacbf.HeadName = REPORT_SJF_BUTTON
                If GetOneTableData(G_ProjectFileName, MarketTbl, "MAR_Objects") = 0 Then
                    Me.UserCtrlDatacbf.ShowsjfTBView(MarketTbl, Me.UserCtrlDatacbf.c1FlexData.Width)
                End If
                If m_MarketTbl Is Nothing Then
                    m_MarketTbl = MarketTbl
                Else
                    m_MarketTbl.Clear()
                    m_MarketTbl = MarketTbl
                End If
                If m_objSelectTable IsNot Nothing Then
                    Dim i As Integer
                    For i = m_objSelectTable.Count To 1 Step -1
                        m_objSelectTable.Remove(i)
                    Next
                End If
                Me.UserCtrlDatacbf.BackColor = Color.White
                Me.SetBtnVisible(SELECT_ALL_TABLE, True)
                Me.SetBtnVisible(SELECT_CANCEL, False)

            Case SEE_SYF_REPORT

                Me.UserCtrlDatacbf.c1FlexData.Clear(ClearFlags.Content)
                Me.UserCtrlDatacbf.c1FlexData.Rows.RemoveRange(0, Me.UserCtrlDatacbf.c1FlexData.Rows.Count)
                Me.UserCtrlDatacbf.HeadName = REPORT_SYF_BUTTON
                If G_DataSet IsNot Nothing Then
                    Me.UserCtrlDatacbf.ShowReceiptTBView(G_DataSet.Tables("Receipts_Inf"))
                End If
                Me.UserCtrlDatacbf.TableDataRefresh()
                If m_objSelectTable IsNot Nothing Then
                    Dim i As Integer
                    For i = m_objSelectTable.Count To 1 Step -1
                        m_objSelectTable.Remove(i)
                    Next
                End If
                Me.SetBtnVisible(SELECT_ALL_TABLE, True)
                Me.SetBtnVisible(SELECT_CANCEL, False)
        End Select
    End Sub


    ''' <summary>
    ''' Uses the check state of the current grid row, not the row of Tag. Unchecked removes Tag from
    ''' the selection, and checked adds it with all its pages.
    ''' </summary>
    Private Sub UserCtrlDatacbf_TreeNodeCheckChanged(ByVal Tag As Object) Handles UserCtrlDatacbf.TreeNodeCheckChanged
        If Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(Me.UserCtrlDatacbf.c1FlexData.Row) = False Then
            Call Me.CollectionDel(Tag)
        ElseIf Me.UserCtrlDatacbf.c1FlexData.Cols.Item(G_RegInfo.intChkDagouflg).Item(Me.UserCtrlDatacbf.c1FlexData.Row) = True Then
            Call Me.CollectionAdd(Tag, Me.UserCtrlDatacbf.c1FlexData.Row)
        End If

    End Sub

    ''' <summary>
    ''' Returns the number of pages a table prints, using the current HeadName to decide which list
    ''' guidTbl belongs to. The result is 0 when a market table cannot be found or loaded.
    ''' </summary>
    Private Function CountPage(ByVal guidTbl As System.Guid) As Integer
        Dim intPage, intOffSet, intTemp As Integer
        Dim SelectTbl As DataRow
        Dim strTableName As String
        If Me.UserCtrlDatacbf.HeadName = REPORT_CBF_BUTTON Then
            SelectTbl = G_DataSet.Tables("TableInf").Rows.Find(guidTbl)
            strTableName = RTrim(CString(SelectTbl.Item("TBUName"), ""))
            ' TBType 0 and 1 use the fixed 40-row page. With an empty table, Fix(-1 / 40) = 0, so
            ' the result is still 1 page.
            If CInteger(SelectTbl.Item("TBType"), 0) = 0 Or CInteger(SelectTbl.Item("TBType"), 0) = 1 Then
                ' Fixed 40 rows per page. For example, 85 rows gives Fix(84 / 40) + 1 = 3 pages.
                intTemp = Fix((G_DataSet.Tables(strTableName).Rows.Count - 1) / 40)
                intTemp = intTemp + 1
                Return intTemp
            Else
                ' When intSysSubtotal is 0, the largest COSSubTotal value (the first row after a
                ' descending sort) is added to the row count; otherwise nothing is added.
                If G_RegInfo.intSysSubtotal = 0 Then
                    Dim dvSort As New DataView(G_DataSet.Tables(strTableName))
                    dvSort.Sort = "COSSubTotal DESC"
                    If dvSort.Count > 0 Then
                        If CInteger(dvSort(0).Item("COSSubTotal"), 0) <> 0 Then
                            intOffSet = CInteger(dvSort(0).Item("COSSubTotal"), 0)
                        End If
                    End If
                Else
                    intOffSet = 0
                End If

                intTemp = G_DataSet.Tables(strTableName).Rows.Count + intOffSet
                ' Rounds up to a whole number of pages. Example: 50 rows plus an offset of 5 is
                ' 55, and with intSysPageRange 20, 55 / 20 = 2.75, giving Fix = 2 and then 3
                ' pages. With 60 the division is exact, and the Else branch gives 3.
                If intTemp / G_RegInfo.intSysPageRange - Fix(intTemp / G_RegInfo.intSysPageRange) > 0 Then
                    intPage = Fix(intTemp / G_RegInfo.intSysPageRange) + 1
                Else
                    intPage = intTemp / G_RegInfo.intSysPageRange
                End If
            End If
        ElseIf Me.UserCtrlDatacbf.HeadName = REPORT_SJF_BUTTON Then
            Dim dr As DataRow
            dr = m_MarketTbl.Rows.Find(guidTbl)
            If dr IsNot Nothing Then
                strTableName = "SJ_" & Trim(CStr(dr.Item("MOName")))
                Dim tmpTable As New DataTable
                ' Exit Function leaves intPage at 0 when the SJ_ table cannot be loaded.
                If GetOneTableData(G_ProjectFileName, tmpTable, strTableName) <> 0 Then
                    Exit Function
                End If
                intPage = 1


            End If
        ElseIf Me.UserCtrlDatacbf.HeadName = REPORT_SYF_BUTTON Then
            SelectTbl = G_DataSet.Tables("Receipts_Inf").Rows.Find(guidTbl)
            strTableName = RTrim(CString(SelectTbl.Item("RSName"), ""))
            ' In the income list, RSType 2 and 3 use the fixed 40-row page, like TBType 0 and 1 in
            ' the cost list.
            If CInteger(SelectTbl.Item("RSType"), 0) = 3 OrElse CInteger(SelectTbl.Item("RSType"), 0) = 2 Then
                intTemp = Fix((G_DataSet.Tables(strTableName).Rows.Count - 1) / 40)
                intTemp = intTemp + 1
                Return intTemp
            Else
                ' The same rounding as in the cost branch, using ReSubTotal as the offset column.
                If G_RegInfo.intSysSubtotal = 0 Then
                    Dim dvSort As New DataView(G_DataSet.Tables(strTableName))
                    dvSort.Sort = "ReSubTotal DESC"
                    If dvSort.Count > 0 Then
                        If CInteger(dvSort(0).Item("ReSubTotal"), 0) <> 0 Then
                            intOffSet = CInteger(dvSort(0).Item("ReSubTotal"), 0)
                        End If
                    End If
                Else
                    intOffSet = 0
                End If

                intTemp = G_DataSet.Tables(strTableName).Rows.Count + intOffSet
                If intTemp / G_RegInfo.intSysPageRange - Fix(intTemp / G_RegInfo.intSysPageRange) > 0 Then
                    intPage = Fix(intTemp / G_RegInfo.intSysPageRange) + 1
                Else
                    intPage = intTemp / G_RegInfo.intSysPageRange
                End If
            End If
        End If

        Return intPage
    End Function

    ''' <summary>
    ''' Builds the default page list "1,2,…,n"; for example, 3 gives "1,2,3". Zero, negative and 1
    ''' all give "1".
    ''' </summary>
    Private Function FormatSelectPage(ByVal intPages As Integer) As String
        Dim strRet As String
        If intPages <= 1 Then
            strRet = "1"
        ElseIf intPages > 1 Then
            strRet = "1"
            For i As Integer = 2 To intPages
                strRet = strRet & "," & i.ToString
            Next
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' Adds or updates the selection entry for objGuid. An empty strToAdd means all pages, as
    ''' counted by CountPage, and is formatted by FormatSelectPage. An existing entry with the same
    ''' key is removed and added again with the new values, which moves it to the end of the
    ''' collection.
    ''' </summary>
    Private Sub CollectionAdd(ByVal objGuid As System.Guid, ByVal iIndex As Integer, Optional ByVal strToAdd As String = "")
        Dim ReOrderStr As String
        Dim blnFlag As Boolean = False
        ' CountPage runs even when strToAdd is given, because the page string decides whether its
        ' result is used.
        Dim SelectPage As Integer = CountPage(objGuid)
        Dim StructInfor As StructPrintTable
        If strToAdd = "" Then
            ReOrderStr = FormatSelectPage(SelectPage)
        Else
            ReOrderStr = strToAdd
        End If
        If m_objSelectTable Is Nothing Then
            m_objSelectTable = New Collection
        End If
        If m_objSelectTable.Count > 0 Then
            Dim i As Integer
            For i = 1 To m_objSelectTable.Count
                StructInfor = m_objSelectTable.Item(i)
                If StructInfor.TblUID.CompareTo(objGuid) = 0 Then
                    m_objSelectTable.Remove(i)
                    StructInfor.TblUID = objGuid
                    StructInfor.objString = ReOrderStr
                    StructInfor.iIndex = iIndex
                    m_objSelectTable.Add(StructInfor)
                    blnFlag = True
                End If
            Next
        End If
        If blnFlag = False Then
            StructInfor.TblUID = objGuid
            StructInfor.objString = ReOrderStr
            StructInfor.iIndex = iIndex
            m_objSelectTable.Add(StructInfor)
        End If

    End Sub
    ''' <summary>
    ''' Removes the first entry whose TblUID matches, searching from the end; a missing key does
    ''' nothing.
    ''' </summary>
    Private Sub CollectionDel(ByVal gGuid As System.Guid)
        If m_objSelectTable IsNot Nothing Then
            Dim structInfo As StructPrintTable
            Dim i As Integer
            For i = m_objSelectTable.Count To 1 Step -1
                structInfo = m_objSelectTable.Item(i)
                If structInfo.TblUID.CompareTo(gGuid) = 0 Then
                    m_objSelectTable.Remove(i)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs only when at least one printer is installed. The column-print option is offered only
    ''' for the cost and income lists. After OK, the selection is copied into a new Collection, so
    ''' the print form gets its own list while the selection here stays as it is.
    ''' </summary>
    Private Sub ToPreview()
        Dim frm As New frmPrintPageSet(m_intReportType)
        Dim i As Integer
        Dim tempMdiParentfrm As frmMain
        If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
            If Me.UserCtrlDatacbf.HeadName = REPORT_CBF_BUTTON OrElse Me.UserCtrlDatacbf.HeadName = REPORT_SYF_BUTTON Then
                frm.ColPrintBtnEnable = True
            Else
                frm.ColPrintBtnEnable = False
            End If
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim ColReOrder As New Collection
                For i = 1 To m_objSelectTable.Count
                    ColReOrder.Add(m_objSelectTable.Item(i))
                Next
                ' The assignment needs MdiParent to be a frmMain.
                tempMdiParentfrm = MdiParent
                Dim intType As Integer
                ' The report kind is taken from HeadName rather than m_intReportType, because the
                ' side panel can switch lists after construction without changing that field.
                If Me.UserCtrlDatacbf.HeadName = REPORT_CBF_BUTTON Then
                    intType = SEE_CBF_REPORT
                ElseIf Me.UserCtrlDatacbf.HeadName = REPORT_SJF_BUTTON Then
                    intType = SEE_SJF_REPORT
                ElseIf Me.UserCtrlDatacbf.HeadName = REPORT_SYF_BUTTON Then
                    intType = SEE_SYF_REPORT
                End If
                tempMdiParentfrm.CreateChildForm(6, ColReOrder, intType, CInt(frm.StartPageNum), CInt(frm.Pageposition), Me.m_blnIsPrintEmptyTbl, CBool(frm.ColPrintSetting), True)

            End If
        ElseIf Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MessageBox.Show(STR_MSG_NOPRINTER, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    ''' <summary>
    ''' Copies the collection into an array and takes the first entry as the candidate. When the
    ''' array holds more than two entries, any entry with a lower iIndex (grid row) replaces it. The
    ''' chosen entry is removed from ColReOrder, using +1 because Collection indexes start at 1, and
    ''' is returned.
    ''' </summary>
    Private Function GetMinStruct(ByVal ColReOrder As Collection) As StructPrintTable
        Dim i, intMinIndex, intTempindex As Integer
        Dim structMin As StructPrintTable
        Dim structInfo() As StructPrintTable
        If ColReOrder IsNot Nothing Then
            For i = 1 To ColReOrder.Count
                ReDim Preserve structInfo(i - 1)
                structInfo(i - 1) = ColReOrder.Item(i)
            Next

            structMin = structInfo(0)
            intTempindex = structMin.iIndex
            intMinIndex = 0
            If structInfo.Length > 2 Then
                For i = 1 To structInfo.Length - 1
                    If intTempindex > structInfo(i).iIndex Then
                        structMin = structInfo(i)
                        intTempindex = structMin.iIndex
                        intMinIndex = i
                    End If
                Next
            End If

            ColReOrder.Remove(intMinIndex + 1)

            Return structMin
        Else

        End If
    End Function

    Private Sub frmReport_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Returns the form to its normal window state every time it is activated.
        Me.WindowState = FormWindowState.Normal

    End Sub
#End Region


End Class
