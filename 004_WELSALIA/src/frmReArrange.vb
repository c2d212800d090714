' Lists the adjusted rows of the project's detail tables in a C1FlexGrid tree. For each row the
' user ticks, it writes the backed-up values from the BK_of_ADJUST table back into the source
' table, removes the moved copy and the backup row, then saves and recalculates. Load first makes
' sure the MDI child forms are closed; ExcuteReArrange then picks the direction (in or out) from
' G_RegInfo and calls ShowItems. ShowItems walks TableInf through SetChildData, SetTBRowData and
' ShowArrangeRecord, which share a ByRef row counter to fill the grid in order. The form-level
' m_ArrangeType decides which COSDataSource bit selects rows and which columns are filled.
' m_dtBKofArrangement holds the backup table that ShowItems loads, GetBackArrangeRecord edits and
' SavandUpdate saves, so ShowItems must run before OK is pressed.
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util.BaseControls
Imports C1.Win.C1Command

Public Class frmReArrange

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' Current direction, ARRANGETYPE_IN or ARRANGETYPE_OUT; set by ExcuteReArrange and the
    ''' radio-button handlers and read by SetTBRowData, ShowArrangeRecord and btnOk_Click. While it
    ''' is still 0 no Select branch matches, so nothing is listed or restored.
    ''' </summary>
    Private m_ArrangeType As Integer '调整方式
    '*************************************** 
    '常量定义
    '***************************************
    Private Const ARRANGETYPE_IN As Integer = 1
    ''' <summary>
    ''' These values are also written to G_RegInfo.intSysReArrangeType so the chosen direction is
    ''' remembered; ExcuteReArrange turns a stored 0 into ARRANGETYPE_IN.
    ''' </summary>
    Private Const ARRANGETYPE_OUT As Integer = 2
    Private Const FLEX_COLCAP_TBLNM As String = "表名"
    Private Const FLEX_COLCAP_ITEMNM As String = "科目"
    ''' <summary>
    ''' FLEX_COLCAP_ACCOUNTVALUE and FLEX_COLCAP_ASSESSVALUE double as column names of the backup
    ''' table in GetBackArrangeRecord, so their text must match those columns exactly.
    ''' </summary>
    Private Const FLEX_COLCAP_ACCOUNTVALUE As String = "账面价值"  ' 0.24	2001-6-24 Add For 添加账面价值和评估价值的字段信息，用于查询重分类时重建账面价值和评估价值
    Private Const FLEX_COLCAP_AFTERARRANGEVALUE As String = "调整后价值" ' 0.24	2001-6-24 Add For 添加账面价值和评估价值的字段信息，用于查询重分类时重建账面价值和评估价值
    Private Const FLEX_COLCAP_ASSESSVALUE As String = "评估价值"  ' 0.24	2001-6-24 Add For 添加账面价值和评估价值的字段信息，用于查询重分类时重建账面价值和评估价值
    Private Const FLEX_COLCAP_ARRANGEKIND As String = "调整方式" ' 0.24	2001-6-24 Add For 调整方式分为，重分类科目调整、负值调整、无少计算重分类科目调整 调整方式
    Private Const FLEX_COLCAP_MEMO As String = "备注"
    ''' <summary>
    ''' The two texts GetAdjustType places in grid column 9.
    ''' </summary>
    Private Const TEXT_ADJUST_FZ As String = "负值调整"
    Private Const TEXT_ADJUST_CF As String = "重分类调整"

    ''' <summary>
    ''' Shown by SavandUpdate when SavePrj returns nonzero for the backup table.
    ''' </summary>
    Private Const ERR_MSG_STRING_1 As String = "保存到调整备份表出错！"


    ''' <summary>
    ''' Width given to grid column 0, the tick-box column, each time the grid is reset.
    ''' </summary>
    Private Const CHECK_BOX_LENGTH As Integer = 20 ' 0.24	2001-6-23 Add For 修正带Check标记在恢复调整信息时表单刷新的问题


    ''' <summary>
    ''' Holds the BK_of_ADJUST backup table: created once, refilled by ShowItems, searched and
    ''' edited by GetBackArrangeRecord, then saved by SavandUpdate. GetBackArrangeRecord calls
    ''' Rows.Find on it, so the loaded table needs a primary key on the row GUID.
    ''' </summary>
    Dim m_dtBKofArrangement As DataTable ' 0.24	2001-7-18 Add For 修正科目恢复时数据库恢复不同步的问题 

    ''' <summary>
    ''' Any error raised here, including the exception ShowItems throws when the backup table cannot
    ''' be read, lands in ErrHandler. The handler restores the cursor and shows the read error; the
    ''' form stays open with whatever rows were listed before the error.
    ''' </summary>
    Private Sub frmReArrange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler

        Me.Cursor = Cursors.WaitCursor

        ' 首先检查是否有下层子窗体是未关闭的
        ' 0.31	2001-12-1 位置：Form_Load()
        '           For : 添加窗体是否关闭的检测
        If CHKAllMdiFrmIsClsed() = False Then
            Select Case MessageBox.Show("执行恢复调整需要关闭所有的子窗体" & vbNewLine & _
            "是否关闭所有的子窗体？", _
            "提示", _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Exclamation, _
            MessageBoxDefaultButton.Button1)

                Case Windows.Forms.DialogResult.Yes
                    Dim objFrom As FrmMdiChild
                    ' MdiChildren returns an array, so closing forms inside the loop does not
                    ' disturb the iteration; ExcuteReArrange then runs without checking the
                    ' children again.
                    For Each objFrom In G_MainForm.MdiChildren
                        objFrom.Close()
                        objFrom = Nothing
                    Next
                    ExcuteReArrange()
                Case Windows.Forms.DialogResult.No
                    Me.Close()
            End Select
        Else
            If CHKAllMdiFrmIsClsed() = True Then
                ExcuteReArrange()
            End If
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHandler:
        Me.Cursor = Cursors.Default
        MessageBox.Show("读取调整备份表出错！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Wired to rbtnArrangeOut's CheckedChanged, the same event as the handler below. Each acts
    ''' only when its own button is checked, so whichever button ends up checked decides which
    ''' direction reloads the grid.
    ''' </summary>
    Private Sub rbtnArrangeIn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnArrangeOut.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        If rbtnArrangeIn.Checked Then
            m_ArrangeType = ARRANGETYPE_IN
            G_RegInfo.intSysReArrangeType = m_ArrangeType
            ' Rows.Count = 1 keeps only the header row. ShowItems inserts from row 1 onward, so
            ' without this reset the old rows would stay below the new ones.
            C1FlexTable.Rows.Count = 1
            C1FlexTable.Tree.Column = 1
            C1FlexTable.SelectionMode = SelectionModeEnum.Row

            ' 0.24	2001-6-23 Add For 修正带Check标记在恢复调整信息时表单刷新的问题
            C1FlexTable.Cols(0).Width = CHECK_BOX_LENGTH

            ShowItems()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same steps as the handler above for the out direction; storing the direction in G_RegInfo
    ''' lets ExcuteReArrange reopen with it.
    ''' </summary>
    Private Sub rbtnarrangeOut_checkedchanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnArrangeOut.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        If rbtnArrangeOut.Checked Then
            m_ArrangeType = ARRANGETYPE_OUT
            G_RegInfo.intSysReArrangeType = m_ArrangeType
            C1FlexTable.Rows.Count = 1
            C1FlexTable.Tree.Column = 1
            C1FlexTable.SelectionMode = SelectionModeEnum.Row
            ' 0.24	2001-6-23 Add For 修正带Check标记在恢复调整信息时表单刷新的问题
            C1FlexTable.Cols(0).Width = CHECK_BOX_LENGTH
            ShowItems()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A click in column 0 of the grid flips that cell's tick value. Rows start at 0, which reads
    ''' as unchecked, and btnOk_Click later reads the cell through CBool, where any nonzero value
    ''' counts as ticked.
    ''' </summary>
    Private Sub C1FlexTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1FlexTable.Click
        If C1FlexTable.Rows.Count > 1 Then
            If C1FlexTable.Col = 0 Then
                C1FlexTable(C1FlexTable.Row, C1FlexTable.Col) = Not C1FlexTable(C1FlexTable.Row, C1FlexTable.Col)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the backup table, then walks the TableInf entries in TBLevel, TBLevelPosition order,
    ''' passing intRow by reference so every data table appends after the previous one. Example: if
    ''' the first data table contributes three records they land at rows 1, 2 and 3, intRow becomes
    ''' 4, and the next table starts there. A nonzero result from GetOneTableData becomes an
    ''' exception for the caller's error handler.
    ''' </summary>
    Private Sub ShowItems()

        Dim objTblView As DataView
        Dim objFDView As DataView
        Dim objTblRow As DataRowView
        Dim intRow As Integer
        intRow = 1

        '****************************************************
        '从调整备份表中读取调整记录
        '****************************************************
        If m_dtBKofArrangement Is Nothing Then
            m_dtBKofArrangement = New DataTable
        End If

        If GetOneTableData(G_ProjectFileName, m_dtBKofArrangement, "BK_of_ADJUST") <> 0 Then
            Throw New System.Exception
        End If

        objFDView = New DataView(m_dtBKofArrangement)

        objTblView = New DataView(G_DataSet.Tables("TableInf"))
        objTblView.Sort = "TBLevel,TBLevelPosition"
        ' The filter admits levels 0 and 1, and the loop then skips level 0, so only level-1
        ' entries start the recursion.
        objTblView.RowFilter = "TBLevel < 2"

        For Each objTblRow In objTblView
            If CInteger(objTblRow("TBLevel"), 0) <> 0 Then
                SetChildData(objTblRow, intRow)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Visits the children of one TableInf entry, meaning the rows whose TBUIDUpLevel equals its
    ''' TBUID, in TBLevelPosition order. Entries with TBType &gt; 0 are data tables whose rows get
    ''' listed; any other entry is recursed into, so tables at any depth below level 1 are reached
    ''' in tree order.
    ''' </summary>
    Private Sub SetChildData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)

        Dim objUpTblRowView As DataRowView
        Dim objTblRowView As DataRowView
        Dim objTblView As DataView
        If objDataRowView Is Nothing Then Exit Sub

        objTblView = New DataView(G_DataSet.Tables("TableInf"))
        objTblView.Sort = "TBLevelPosition"
        objTblView.RowFilter = "TBUIDUpLevel='" & GetGuidString(CType(objDataRowView("TBUID"), System.Guid)) & "'"

        For Each objTblRowView In objTblView
            If CInteger(objTblRowView("TBType"), 0) > 0 Then ' 左边类型

                SetTBRowData(objTblRowView, intIdx)

            Else
                SetChildData(objTblRowView, intIdx)
            End If
        Next objTblRowView

    End Sub

    ''' <summary>
    ''' Lists the rows of one data table, named by its TBUName, whose COSDataSource carries both the
    ''' adjust bit and the bit for the current direction. blnFlag is computed once per table and
    ''' tells ShowArrangeRecord which column layout to use. Example: with ARRANGETYPE_IN, a row that
    ''' has DB_DATASOURCE_ADJUST and DB_ADJUST_OUT set but not DB_ADJUST_IN is skipped.
    ''' </summary>
    Private Sub SetTBRowData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)
        Dim objTblView As DataView
        Dim objRowView As DataRowView
        Dim strTblNm As String
        Dim blnFlag As Boolean
        Dim intResult As Integer
        Dim str As String

        If objDataRowView Is Nothing Then Exit Sub

        strTblNm = Trim(CType(objDataRowView("TBUName"), String))
        blnFlag = CHKIsSpecialAsserts(CType(objDataRowView("TBUID"), System.Guid))
        objTblView = New DataView(G_DataSet.Tables(strTblNm))

        For Each objRowView In objTblView
            Select Case m_ArrangeType
                Case ARRANGETYPE_IN
                    If (CInteger(objRowView("COSDataSource"), 0) And DB_DATASOURCE_ADJUST) <> 0 Then
                        If (CInteger(objRowView("COSDataSource"), 0) And DB_ADJUST_IN) <> 0 Then
                            ShowArrangeRecord(objRowView, intIdx, blnFlag)
                        End If
                    End If
                Case ARRANGETYPE_OUT
                    If (CInteger(objRowView("COSDataSource"), 0) And DB_DATASOURCE_ADJUST) <> 0 Then
                        If (CInteger(objRowView("COSDataSource"), 0) And DB_ADJUST_OUT) <> 0 Then
                            ShowArrangeRecord(objRowView, intIdx, blnFlag)
                        End If
                    End If
            End Select
        Next objRowView

    End Sub

    ''' <summary>
    ''' Inserts one top-level node at intidx and advances intidx for the next record. For the in
    ''' direction, tables without the ZJZ field (blnFlag False) put single values in columns 3, 5
    ''' and 7, while tables with it fill paired values in columns 3 to 8. For the out direction only
    ''' column 3 (and column 4 for ZJZ tables) is filled, and the remaining value columns stay
    ''' empty. Column 9 takes the adjustment text, column 10 the memo, and hidden columns 11 and 12
    ''' the row GUID and COSDataDescribe.
    ''' </summary>
    Private Sub ShowArrangeRecord(ByVal objRowView As DataRowView, ByRef intidx As Integer, ByVal blnFlag As Boolean)
        Dim strTblNm As String
        Dim intAnalyType As Integer
        If objRowView Is Nothing Then Exit Sub


        With C1FlexTable
            Select Case m_ArrangeType
                Case ARRANGETYPE_IN
                    If blnFlag = False Then
                        If Not objRowView Is Nothing Then
                            .Rows.InsertNode(intidx, 0)
                            .Item(intidx, 0) = 0
                            .Item(intidx, 1) = objRowView.DataView.Table.TableName
                            .Item(intidx, 2) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_KM))
                            .Item(intidx, 3) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_ZJ))
                            .Item(intidx, 4) = ""
                            .Item(intidx, 5) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_TZZJ))
                            .Item(intidx, 6) = ""
                            .Item(intidx, 7) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_PJ))
                            .Item(intidx, 8) = ""
                            .Item(intidx, 9) = GetAdjustType(objRowView) ' 0.24	2001-6-24 Add For 显示调整方式

                            .Item(intidx, 10) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_BZ))
                            ' Hidden column 11 is what GetBackArrangeRecord casts to a Guid and
                            ' looks up in the backup and data tables, so it must hold the COSRowID
                            ' GUID.
                            .Item(intidx, 11) = objRowView("COSRowID")
                            .Cols(11).Visible = False

                            .Item(intidx, 12) = objRowView("COSDataDescribe")
                            .Cols(12).Visible = False

                            intidx = intidx + 1

                        End If
                    Else
                        If Not objRowView Is Nothing Then
                            .Rows.InsertNode(intidx, 0)
                            .Item(intidx, 0) = 0
                            .Item(intidx, 1) = objRowView.DataView.Table.TableName
                            .Item(intidx, 2) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_KM))

                            .Item(intidx, 3) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_ZY))
                            .Item(intidx, 4) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_ZJZ))
                            .Item(intidx, 5) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_TZZY))
                            .Item(intidx, 6) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_TZZJZ))
                            .Item(intidx, 7) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_PY))
                            .Item(intidx, 8) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_PJZ))
                            .Item(intidx, 9) = GetAdjustType(objRowView) ' 0.24	2001-6-24 Add For 显示调整方式
                            .Item(intidx, 10) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_BZ))
                            .Item(intidx, 11) = objRowView("COSRowID")
                            .Cols(11).Visible = False
                            .Item(intidx, 12) = objRowView("COSDataDescribe")
                            .Cols(12).Visible = False
                            intidx = intidx + 1
                        End If
                    End If
                Case ARRANGETYPE_OUT
                    If blnFlag = False Then
                        If Not objRowView Is Nothing Then
                            .Rows.InsertNode(intidx, 0)
                            .Item(intidx, 0) = 0
                            .Item(intidx, 1) = objRowView.DataView.Table.TableName
                            .Item(intidx, 2) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_KM))
                            .Item(intidx, 3) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_ZJ))
                            .Item(intidx, 4) = ""
                            .Item(intidx, 5) = ""
                            .Item(intidx, 6) = ""
                            .Item(intidx, 7) = ""
                            .Item(intidx, 8) = ""
                            .Item(intidx, 9) = GetAdjustType(objRowView) ' 0.24	2001-6-24 Add For 显示调整方式

                            .Item(intidx, 10) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_BZ))
                            .Item(intidx, 11) = objRowView("COSRowID")
                            .Cols(11).Visible = False
                            .Item(intidx, 12) = objRowView("COSDataDescribe")
                            .Cols(12).Visible = False
                            intidx = intidx + 1
                        End If
                    Else
                        If Not objRowView Is Nothing Then
                            .Rows.InsertNode(intidx, 0)
                            .Item(intidx, 0) = 0
                            .Item(intidx, 1) = objRowView.DataView.Table.TableName
                            .Item(intidx, 2) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_KM))
                            .Item(intidx, 3) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_ZY))
                            .Item(intidx, 4) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_ZJZ))
                            .Item(intidx, 5) = ""
                            .Item(intidx, 6) = ""
                            .Item(intidx, 7) = ""
                            .Item(intidx, 8) = ""
                            .Item(intidx, 9) = GetAdjustType(objRowView) ' 0.24	2001-6-24 Add For 显示调整方式
                            .Item(intidx, 10) = objRowView(GetFDNm(objRowView.DataView.Table.TableName, ANALYSIS_FD_BZ))

                            .Item(intidx, 11) = objRowView("COSRowID")
                            .Cols(11).Visible = False
                            .Item(intidx, 12) = objRowView("COSDataDescribe")
                            .Cols(12).Visible = False

                            intidx = intidx + 1
                        End If
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Maps a table name and an FDAnalysisUsed code to that field's FDName. It finds the single
    ''' TableInf row with that TBUName, then scans its FieldInf rows; when several fields share the
    ''' code, the last one scanned wins. It returns Nothing when the name matches zero or several
    ''' tables, when the table has fewer than two FieldInf rows, or when no field carries the code.
    ''' </summary>
    Private Function GetFDNm(ByVal strTblNm As String, ByVal intAnalyisType As Integer) As String

        Dim objDataRowTbl() As DataRow
        Dim objDataRowFd() As DataRow

        Dim i As Integer

        objDataRowTbl = G_DataSet.Tables("TableInf").Select("TBUName='" & strTblNm & "'")
        If objDataRowTbl.Length = 1 Then

            Dim strTblID As String
            strTblID = GetGuidString(CType(objDataRowTbl(0)("TBUID"), System.Guid))
            objDataRowFd = G_DataSet.Tables("FieldInf").Select("TBUID='" & strTblID & "' ")
            If objDataRowFd.Length > 1 Then
                For i = 0 To objDataRowFd.Length - 1

                    If CInteger(objDataRowFd(i)("FDAnalysisUsed"), 0) = intAnalyisType Then
                        GetFDNm = Trim(CStr(objDataRowFd(i)("FDName")))
                    End If
                Next
            Else
                GetFDNm = Nothing
            End If
        Else
            GetFDNm = Nothing
        End If
    End Function

    ' 0.24	2001-6-24 Add For 显示调整方式
    Private Function GetAdjustType(ByVal objRowView As DataRowView) As Object
        ' Returns Nothing unless the adjust bit is set. Otherwise it returns the negative-value
        ' text when DB_ADJUST_FZ is set, which wins when DB_ADJUST_CF is also set, then the
        ' reclassification text, and Nothing when neither bit is set. The inner tests use the And
        ' result directly as a condition, so any nonzero result counts as true.
        If (CInteger(objRowView("COSDataSource"), 0) And DB_DATASOURCE_ADJUST) <> 0 Then  '是否允许调整
            If CInteger(objRowView("COSDataSource"), 0) And DB_ADJUST_FZ Then  ' 负值调整
                GetAdjustType = TEXT_ADJUST_FZ
            ElseIf CInteger(objRowView("COSDataSource"), 0) And DB_ADJUST_CF Then  ' 重分类调整
                GetAdjustType = TEXT_ADJUST_CF
            Else
                GetAdjustType = Nothing
            End If
        Else
            GetAdjustType = Nothing
        End If
    End Function

    ''' <summary>
    ''' Restores every ticked row in grid order, then saves; both direction branches do the same,
    ''' and with m_ArrangeType at 0 only SavandUpdate runs. Grid rows are not removed while looping,
    ''' so the indexes stay valid. An exception from GetBackArrangeRecord jumps to ErrHandler and
    ''' skips SavandUpdate, so rows restored before it stay changed in memory but unsaved.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        On Error GoTo ErrHandler
        Dim intRowCnt As Integer
        Select Case m_ArrangeType
            Case ARRANGETYPE_IN
                For intRowCnt = 1 To C1FlexTable.Rows.Count - 1
                    If CBool(C1FlexTable.Item(intRowCnt, 0)) Then
                        GetBackArrangeRecord(intRowCnt)
                    End If
                Next
            Case ARRANGETYPE_OUT
                For intRowCnt = 1 To C1FlexTable.Rows.Count - 1
                    If CBool(C1FlexTable.Item(intRowCnt, 0)) Then
                        GetBackArrangeRecord(intRowCnt)
                    End If
                Next
        End Select

        ' 0.24	2001-6-24 Modi For 修正在无恢复记录时要求用户执行Point Cal.的bug
        SavandUpdate()
        Exit Sub

ErrHandler:
        MessageBox.Show("恢复调者过程出错！！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' Returns False when any MDI child of the main form is not yet disposed (later children cannot
    ''' set it back to True), and True when there are none. The loop variable is typed FrmMdiChild,
    ''' so each child is cast to that type.
    ''' </summary>
    Private Function CHKAllMdiFrmIsClsed() As Boolean
        Dim frm As FrmMdiChild, bln As Boolean
        CHKAllMdiFrmIsClsed = True
        For Each frm In G_MainForm.MdiChildren
            If frm.IsDisposed = False Then
                CHKAllMdiFrmIsClsed = False
            End If
            frm = Nothing
        Next

    End Function
    ''' <summary>
    ''' Restores the remembered direction from G_RegInfo, checks the matching radio button and sets
    ''' m_ArrangeType; a stored value other than 0, 1 or 2 leaves m_ArrangeType unchanged. Setting
    ''' Checked may raise the CheckedChanged handlers, which reset and list the grid themselves. The
    ''' reset below runs before ShowItems, so that listing cannot double the rows.
    ''' </summary>
    Private Sub ExcuteReArrange()
        If G_RegInfo.intSysReArrangeType = 0 Then G_RegInfo.intSysReArrangeType = ARRANGETYPE_IN

        If G_RegInfo.intSysReArrangeType = ARRANGETYPE_IN Then
            rbtnArrangeIn.Checked = True
            m_ArrangeType = ARRANGETYPE_IN
        ElseIf G_RegInfo.intSysReArrangeType = ARRANGETYPE_OUT Then
            rbtnArrangeOut.Checked = True
            m_ArrangeType = ARRANGETYPE_OUT
        End If
        C1FlexTable.Rows.Count = 1
        C1FlexTable.Tree.Column = 1
        C1FlexTable.SelectionMode = SelectionModeEnum.Row
        ' 0.24	2001-6-23 Add For 修正带Check标记在恢复调整信息时表单刷新的问题
        C1FlexTable.Cols(0).Width = CHECK_BOX_LENGTH
        ShowItems()

    End Sub
    ''' <summary>
    ''' Scans the table's FieldInf rows in FDDisplayNo order and keeps the FDName of the last field
    ''' found for each of the ZJ, TZZJ and BZ codes. strReturnType is matched against the string
    ''' form of those codes, so passing CType(ANALYSIS_FD_BZ, String) returns the BZ field name. Any
    ''' other strReturnType, or a code no field carries, returns Nothing.
    ''' </summary>
    Private Function GetFDName(ByVal guidTbl As Guid, ByVal strReturnType As String) As String
        Dim strtmpTeStCh As String, strtmpTeStPg As String, strtmpTeStNet As String, strtmpTeStAs As String
        Dim objViewFD As DataView, objRowViewFD As DataRowView
        Dim intAnalysisUsed As Integer
        Dim strtmpTeStFD As String

        objViewFD = New DataView(G_DataSet.Tables("FieldInf"))
        objViewFD.RowFilter = "TBUID='" & guidTbl.ToString & "'"
        objViewFD.Sort = "FDDisplayNo"

        For Each objRowViewFD In objViewFD

            intAnalysisUsed = CInteger(objRowViewFD("FDAnalysisUsed"), 0)

            If intAnalysisUsed = ANALYSIS_FD_ZJ Then
                strtmpTeStAs = Trim(CString(objRowViewFD("FDName"), ""))
            ElseIf intAnalysisUsed = ANALYSIS_FD_TZZJ Then
                strtmpTeStNet = Trim(CString(objRowViewFD("FDName"), ""))
            ElseIf intAnalysisUsed = ANALYSIS_FD_BZ Then
                strtmpTeStFD = Trim(CString(objRowViewFD("FDName"), ""))
            End If

        Next

        Select Case strReturnType
            Case CType(ANALYSIS_FD_ZJ, String)
                GetFDName = strtmpTeStAs
            Case CType(ANALYSIS_FD_TZZJ, String)
                GetFDName = strtmpTeStNet
            Case CType(ANALYSIS_FD_BZ, String)
                GetFDName = strtmpTeStFD
        End Select

    End Function
    ''' <summary>
    ''' Saves the backup table first and accepts its changes only when SavePrj returns 0, so a
    ''' failed save keeps the deletions pending. If the project data set changed, it saves it, runs
    ''' CaculateAllTable with CACULATE_MENTHOD_HB, and saves again because the recalculation changes
    ''' data after the first save. A nonzero first data-set save skips the recalculation and shows
    ''' no message. The main form's status label names each stage and is cleared at the end.
    ''' </summary>
    Private Sub SavandUpdate()
        Me.Cursor = Cursors.WaitCursor
        G_MainForm.lblStatus2.Text = "更新数据中..."
        G_MainForm.lblStatus2.Refresh()

        If m_dtBKofArrangement.GetChanges IsNot Nothing Then
            If SavePrj(G_ProjectFileName, m_dtBKofArrangement) <> 0 Then
                MessageBox.Show(ERR_MSG_STRING_1, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                m_dtBKofArrangement.AcceptChanges()
            End If
        End If

        If G_DataSet.HasChanges Then
            If SavePrj(G_ProjectFileName, G_DataSet, Nothing) = 0 Then
                G_DataSet.AcceptChanges()

                G_MainForm.lblStatus2.Text = "汇总数据中..."
                G_MainForm.lblStatus2.Refresh()
                CaculateAllTable(CACULATE_MENTHOD_HB, "")
                If SavePrj(G_ProjectFileName, G_DataSet, Nothing) = 0 Then
                    G_DataSet.AcceptChanges()
                Else
                    MessageBox.Show("保存汇总数据出错！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If
        G_MainForm.lblStatus2.Text = ""
        G_MainForm.lblStatus2.Refresh()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' True when any FieldInf row of the table has FDAnalysisUsed = ANALYSIS_FD_ZJZ, otherwise the
    ''' default False. This flag selects the paired-value layout in ShowArrangeRecord and the paired
    ''' field set in GetBackArrangeRecord.
    ''' </summary>
    Private Function CHKIsSpecialAsserts(ByVal gTbl As System.Guid) As Boolean
        Dim intAnalysisUsed As Integer
        Dim objViewFD As DataView, objRowViewFD As DataRowView
        Dim intError As Integer

        objViewFD = New DataView(G_DataSet.Tables("FieldInf"))
        objViewFD.RowFilter = "TBUID='" & gTbl.ToString & "'"
        objViewFD.Sort = "FDDisplayNo"

        For Each objRowViewFD In objViewFD
            intAnalysisUsed = CInteger(objRowViewFD("FDAnalysisUsed"), 0)

            If intAnalysisUsed = ANALYSIS_FD_ZJZ Then
                CHKIsSpecialAsserts = True
            End If

        Next

    End Function
    ''' <summary>
    ''' Undoes one adjustment for grid row intRowCnt. The GUID in hidden column 11 is the key shared
    ''' by the backup row, the row in the out table (AJOutTblGuid) and the row in the in table
    ''' (AJInTblGuid). The out-table row is overwritten from the backup, or re-created if it is
    ''' gone. The in-table row is then deleted and the backup row marked deleted, so SavandUpdate
    ''' saves both. Exceptions are rethrown to btnOk_Click.
    ''' </summary>
    Private Sub GetBackArrangeRecord(ByVal intRowCnt As Integer)
        Dim bln调出资产 As Boolean
        Dim bln调入资产 As Boolean
        Dim objRowFm As DataRow, objRowTB As DataRow, objRowArrange As DataRow
        Dim guidArrange As Guid, strFmNm As String, strTBNm As String
        Try
            guidArrange = CType(C1FlexTable.Rows(intRowCnt)(11), System.Guid)

            objRowArrange = m_dtBKofArrangement.Rows.Find(guidArrange)
            ' A GUID with no backup row is reported and skipped, and btnOk_Click goes on with the
            ' next ticked row.
            If objRowArrange Is Nothing Then
                MessageBox.Show("调整备份表中无此数据信息！！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub
            End If
            If Not objRowArrange Is Nothing Then
                bln调出资产 = CHKIsSpecialAsserts(CType(objRowArrange("AJOutTblGuid"), System.Guid))
                bln调入资产 = CHKIsSpecialAsserts(CType(objRowArrange("AJInTblGuid"), System.Guid))
                ' Both table GUIDs must be in TableInf; otherwise Rows.Find returns Nothing,
                ' indexing it raises an exception, and the whole restore ends in btnOk_Click's
                ' handler.
                strTBNm = Trim(CType(G_DataSet.Tables("TableInf").Rows.Find(objRowArrange("AJInTblGuid"))("TBUName"), String))
                strFmNm = Trim(CType(G_DataSet.Tables("TableInf").Rows.Find(objRowArrange("AJOutTblGuid"))("TBUName"), String))

            End If
            ' The field set written depends only on the out table: ZJZ tables get the six paired
            ' values, others the three single values, read from the backup columns named by the
            ' caption constants.
            If bln调出资产 = True Then
                objRowFm = G_DataSet.Tables(strFmNm).Rows.Find(guidArrange)
                If Not objRowFm Is Nothing Then
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_ZY)) = objRowArrange("账面原值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_ZJZ)) = objRowArrange("账面净值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_TZZY)) = objRowArrange("调整后账面原值") ' 0.24	2001-7-18 Add For 修正科目恢复时数据库恢复不同步的问题 
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_TZZJZ)) = objRowArrange("调整后账面净值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_PY)) = objRowArrange("评估原值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_PJZ)) = objRowArrange("评估净值")
                    ' Setting COSDataSource to 0 clears every adjustment bit, so SetTBRowData no
                    ' longer lists the row; the memo is cleared too.
                    objRowFm("COSDataSource") = 0
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_BZ)) = ""
                Else
                    objRowFm = G_DataSet.Tables(strFmNm).NewRow
                    ' The new row takes the adjustment GUID as its key, so later lookups by the
                    ' same GUID find it; PrimaryKey(0) takes the first key column as the whole
                    ' key.
                    objRowFm(G_DataSet.Tables(strFmNm).PrimaryKey(0)) = guidArrange
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_KM)) = C1FlexTable(intRowCnt, 2)

                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_ZY)) = objRowArrange("账面原值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_ZJZ)) = objRowArrange("账面净值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_TZZY)) = objRowArrange("调整后账面原值") ' 0.24	2001-7-18 Add For 修正科目恢复时数据库恢复不同步的问题 
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_TZZJZ)) = objRowArrange("调整后账面净值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_PY)) = objRowArrange("评估原值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_PJZ)) = objRowArrange("评估净值")
                    objRowFm("COSDataSource") = 0

                    G_DataSet.Tables(strFmNm).Rows.Add(objRowFm)
                End If
            ElseIf bln调出资产 = False Then
                objRowFm = G_DataSet.Tables(strFmNm).Rows.Find(guidArrange)
                If Not objRowFm Is Nothing Then
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_ZJ)) = objRowArrange(FLEX_COLCAP_ACCOUNTVALUE) ' 0.24	2001-7-18 Modi For 修正科目恢复时数据库恢复不同步的问题 
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_TZZJ)) = objRowArrange("调整后账面值") ' 0.24	2001-7-18 Modi For 修正科目恢复时数据库恢复不同步的问题 
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_PJ)) = objRowArrange(FLEX_COLCAP_ASSESSVALUE) ' 0.24	2001-7-18 Modi For 修正科目恢复时数据库恢复不同步的问题 
                    objRowFm("COSDataSource") = 0
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_BZ)) = ""
                Else
                    objRowFm = G_DataSet.Tables(strFmNm).NewRow
                    objRowFm(G_DataSet.Tables(strFmNm).PrimaryKey(0)) = guidArrange
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_KM)) = C1FlexTable(intRowCnt, 2)
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_ZJ)) = objRowArrange(FLEX_COLCAP_ACCOUNTVALUE)   ' 0.24	2001-7-18 Modi For 修正科目恢复时数据库恢复不同步的问题 
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_TZZJ)) = objRowArrange("调整后账面值")
                    objRowFm(GetFDNm(strFmNm, ANALYSIS_FD_PJ)) = objRowArrange(FLEX_COLCAP_ASSESSVALUE)
                    objRowFm("COSDataSource") = 0
                    G_DataSet.Tables(strFmNm).Rows.Add(objRowFm)
                End If
            End If
            ' Deleting the in-table copy after restoring the out side completes the reversal; if
            ' no copy exists this step is skipped.
            objRowTB = G_DataSet.Tables(strTBNm).Rows.Find(guidArrange)
            If Not objRowTB Is Nothing Then
                objRowTB.Delete()
            End If
            ' Delete marks the loaded backup row as deleted rather than dropping it, so GetChanges
            ' in SavandUpdate reports a change and the backup table gets saved.
            objRowArrange.Delete()

        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
