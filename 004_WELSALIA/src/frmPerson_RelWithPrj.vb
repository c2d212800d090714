''' <summary>
''' Lets the user link a person to cost-method tables from TableInf, shown as a tree in clbSelRelTB,
''' and to income tables from Receipts_Inf, shown in clbSelTable, by editing rows of INF_EvaluateInf
''' in the shared G_DataSet. On load both lists are filled, and a table starts ticked when
''' m_strPerNm already appears in its filler or evaluator text. Unticking an item removes the name
''' from that table's row at once. Ticking only takes effect when OK runs Cost and then Income,
''' which append the names and, per tab, a fill date. Cancel rolls the whole INF_EvaluateInf table
''' back. The select-all and date-link checkboxes are shared by both tabs, so each tab's state lives
''' in m_intSelAll, m_intDate and m_arrDate and is restored on every tab switch.
''' </summary>
Public Class frmPerson_RelWithPrj
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' m_strPerNm is the name matched when listing, removed on untick and appended to evaluator
    ''' lists; m_strPerNm1 is appended to filler lists and shown first in the label.
    ''' </summary>
    Dim m_strPerNm, m_strPerNm1 As String
    ''' <summary>
    ''' Tested only by the two untick handlers, to pick which of the row's lists lose m_strPerNm.
    ''' </summary>
    Dim m_intPerKd As Integer
    ''' <summary>
    ''' Works as two bits, 1 for the cost tab and 2 for the income tab; SelAllChanged sets and
    ''' clears them, and the tab-switch handler reads them back into ckbSelAll.
    ''' </summary>
    Dim m_intSelAll As Integer   '判断全选按钮被按的情况 0-未被按过  1-收益法的这个表中被按过 2-成本法的这个表中被按过  3-这个表中被按过  
    Dim m_intDate As Integer     '判断日期关联按钮被按的情况 0-未被按过  1-收益法的这个表中被按过 2-成本法的这个表中被按过  3-这个表中被按过
    Dim m_arrDate(1) As Date     '用来保存表的填写日期  成本法放在0 收益法放在1
    ''' <summary>
    ''' Set while a tab switch restores ckbSelAll, so its CheckedChanged handler does not tick or
    ''' untick a whole list.
    ''' </summary>
    Dim m_Ignore As Boolean = False

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub
    ''' <summary>
    ''' Only stores the names and kind; nothing reads them before Load, so setting them before
    ''' InitializeComponent changes nothing on screen.
    ''' </summary>
    Public Sub New(ByVal strEvaPersonName As String, ByVal strFilPersonName As String, ByVal intPersonKind As Integer)
        MyBase.New()
        '该调用是 Windows 窗体设计器所必需的。
        m_strPerNm = strEvaPersonName
        m_strPerNm1 = strFilPersonName
        m_intPerKd = intPersonKind
        InitializeComponent()


    End Sub

#End Region

#Region "窗体加载事件"
    Private Sub frmPerson_RelWithPrj_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '初始化
        m_intSelAll = 0
        ' Both per-tab states start cleared on every load, so no date is written unless the link
        ' is ticked again.
        m_intDate = 0
        ' Both tabs start on today's date with no time part, which the picker shows when the link
        ' is first ticked.
        m_arrDate(0) = Now.Date
        m_arrDate(1) = Now.Date

        lblSelPersonNm.Text = ""
        ' The filler name comes first in the label, then the evaluator name, each shown only when
        ' non-empty.
        If m_strPerNm1 <> "" Then
            lblSelPersonNm.Text &= m_strPerNm1 & "(填表人员 ) "
        End If
        If m_strPerNm <> "" Then
            lblSelPersonNm.Text &= "  " & m_strPerNm & "(评估人员) "
        End If

        ' Cost tables are listed before income tables; both listings read INF_EvaluateInf to
        ' decide each tick.
        ShowTable(G_DataSet.Tables("TableInf"))

        ShowIncomeTable()

    End Sub
#End Region

#Region "checklistbox选择事件"
    ''' <summary>
    ''' ItemCheck fires before the state changes, with e.NewValue as the coming state. Only
    ''' unticking acts, and it edits the row at once, so only Cancel's RejectChanges undoes it.
    ''' Ticking waits for OK. Clearing select-all fires this once per item.
    ''' </summary>
    Private Sub clbSelRelTB_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clbSelRelTB.ItemCheck
        If e.NewValue = CheckState.Unchecked Then
            Dim drEvaInf As DataRow
            Dim arTableData As DataRow()
            Dim gidTBID As System.Guid
            Dim intPosition, intIndex, intLast As Integer
            Dim strFiller(), strCheck As String
            Dim strEvaluater(), strFillerEva As String
            Dim strTBNm As String = ""
            ' Item text is spaces, name, "(", description; the name is the part before the first
            ' "(" with spaces trimmed, e.g. "   T01(Assets)" gives IndexOf 6, Mid(…,1,6) "   T01",
            ' then "T01". With no "(" at a position above 0 the name stays empty.
            intPosition = CString(clbSelRelTB.Items(e.Index), "").IndexOf("(")
            If intPosition > 0 Then
                strTBNm = Trim(Mid(CString(clbSelRelTB.Items(e.Index), ""), 1, intPosition))
            End If
            ' Single quotes are doubled so the name stays inside the Select filter's string
            ' literal.
            arTableData = G_DataSet.Tables("TableInf").Select("TBUName='" & strTBNm.Replace("'", "''") & "'")
            ' Acts only on a unique name match; zero or several matches leave every row untouched.
            If arTableData.Length = 1 Then
                gidTBID = arTableData(0).Item("TBUID")
                ' Rows.Find needs a primary key on INF_EvaluateInf; a table with no row there has
                ' no names to remove.
                drEvaInf = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(gidTBID)
                If Not drEvaInf Is Nothing Then
                    ' m_intPerKd is a bit set: 2 marks a filler and 1 an evaluator, so 3 removes
                    ' the name from both lists.
                    If (m_intPerKd And DB_APIKIND_TYPE_FIL) = DB_APIKIND_TYPE_FIL Then '填表
                        strFillerEva = Trim(CString(drEvaInf.Item("EITableFiller"), ""))
                        ' Names in the list are separated by "、"; each entry equal to m_strPerNm
                        ' is cut out of the stored text.
                        strFiller = Trim(CString(drEvaInf.Item("EITableFiller"), "")).Split("、"c)
                        If strFiller.Length > 0 Then
                            For intIndex = 0 To strFiller.Length - 1
                                If strFiller(intIndex).Equals(m_strPerNm) Then
                                    ' InStr gives the 1-based start of the first occurrence of the
                                    ' name in the trimmed list text.
                                    intPosition = InStr(strFillerEva, strFiller(intIndex))
                                    ' Example: "Li、Wang" has two entries; removing "Wang" gives
                                    ' InStr 4, Remove(2,5) drops "、Wang" and leaves "Li"; removing
                                    ' "Li" gives InStr 1, Remove(0,3) drops "Li、" and leaves
                                    ' "Wang".
                                    If strFiller.Length > 1 Then
                                        If intPosition > 1 Then
                                            ' Not the first name: start one character early, at
                                            ' the 0-based index of the separator before it, and
                                            ' drop separator plus name.
                                            drEvaInf.Item("EITableFiller") = Trim(CString(drEvaInf.Item("EITableFiller"), "")).Remove(intPosition - 2, strFiller(intIndex).Length + 1)
                                        Else
                                            ' First name: drop the name and the separator after
                                            ' it.
                                            drEvaInf.Item("EITableFiller") = Trim(CString(drEvaInf.Item("EITableFiller"), "")).Remove(intPosition - 1, strFiller(intIndex).Length + 1)
                                        End If
                                    Else
                                        ' Sole name: dropping just the name leaves an empty list.
                                        drEvaInf.Item("EITableFiller") = Trim(CString(drEvaInf.Item("EITableFiller"), "")).Remove(intPosition - 1, strFiller(intIndex).Length)
                                    End If
                                End If
                            Next
                        End If
                        strFiller = Nothing
                    End If

                    ' Same removal as above, applied to the evaluator list when the kind has the
                    ' evaluator bit.
                    If (m_intPerKd And DB_APIKIND_TYPE_EVA) = DB_APIKIND_TYPE_EVA Then '评估
                        strCheck = Trim(CString(drEvaInf.Item("EIEvaluater"), ""))
                        strEvaluater = Trim(CString(drEvaInf.Item("EIEvaluater"), "")).Split("、"c)
                        If strEvaluater.Length > 0 Then
                            For intIndex = 0 To strEvaluater.Length - 1
                                If strEvaluater(intIndex).Equals(m_strPerNm) Then
                                    intPosition = InStr(strCheck, strEvaluater(intIndex))
                                    If strEvaluater.Length > 1 Then
                                        If intPosition > 1 Then
                                            drEvaInf.Item("EIEvaluater") = Trim(CString(drEvaInf.Item("EIEvaluater"), "")).Remove(intPosition - 2, strEvaluater(intIndex).Length + 1)
                                        Else
                                            drEvaInf.Item("EIEvaluater") = Trim(CString(drEvaInf.Item("EIEvaluater"), "")).Remove(intPosition - 1, strEvaluater(intIndex).Length + 1)
                                        End If
                                    Else
                                        drEvaInf.Item("EIEvaluater") = Trim(CString(drEvaInf.Item("EIEvaluater"), "")).Remove(intPosition - 1, strEvaluater(intIndex).Length)
                                    End If
                                End If
                            Next
                        End If
                        strEvaluater = Nothing
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Income variant of the untick handler: the item text is the income table name itself, so no
    ''' "(" parsing is needed.
    ''' </summary>
    Private Sub clbSelTable_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clbSelTable.ItemCheck
        If e.NewValue = CheckState.Unchecked Then
            Dim drEvaInf As DataRow
            Dim arIncomeData As DataRow()
            Dim gidTBID As System.Guid
            Dim intIndex, intPosition As Integer
            Dim strFiller(), strCheck As String
            Dim strEvaluater(), strFillerEva As String
            Dim strTBNm As String = Trim(CString(clbSelTable.Items(e.Index), ""))
            arIncomeData = G_DataSet.Tables("Receipts_Inf").Select("RSName='" & strTBNm.Replace("'", "''") & "'")
            If arIncomeData.Length = 1 Then
                ' The income table's RSUID is looked up in INF_EvaluateInf just as a cost table's
                ' TBUID is, so both kinds share that table's key.
                gidTBID = arIncomeData(0).Item("RSUID")
                drEvaInf = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(gidTBID)
                If Not drEvaInf Is Nothing Then
                    If (m_intPerKd And DB_APIKIND_TYPE_FIL) = DB_APIKIND_TYPE_FIL Then '填表
                        strFillerEva = Trim(CString(drEvaInf.Item("EITableFiller"), ""))
                        strFiller = Trim(CString(drEvaInf.Item("EITableFiller"), "")).Split("、"c)
                        If strFiller.Length > 0 Then
                            For intIndex = 0 To strFiller.Length - 1
                                If strFiller(intIndex).Equals(m_strPerNm) Then
                                    intPosition = InStr(strFillerEva, strFiller(intIndex))
                                    If strFiller.Length > 1 Then
                                        If intPosition > 1 Then
                                            drEvaInf.Item("EITableFiller") = Trim(CString(drEvaInf.Item("EITableFiller"), "")).Remove(intPosition - 2, strFiller(intIndex).Length + 1)
                                        Else
                                            drEvaInf.Item("EITableFiller") = Trim(CString(drEvaInf.Item("EITableFiller"), "")).Remove(intPosition - 1, strFiller(intIndex).Length + 1)
                                        End If
                                    Else
                                        drEvaInf.Item("EITableFiller") = Trim(CString(drEvaInf.Item("EITableFiller"), "")).Remove(intPosition - 1, strFiller(intIndex).Length)
                                    End If
                                End If
                            Next
                        End If
                        strFiller = Nothing
                    End If

                    If (m_intPerKd And DB_APIKIND_TYPE_EVA) = DB_APIKIND_TYPE_EVA Then '评估
                        strCheck = Trim(CString(drEvaInf.Item("EIEvaluater"), ""))
                        strEvaluater = Trim(CString(drEvaInf.Item("EIEvaluater"), "")).Split("、"c)
                        If strEvaluater.Length > 0 Then
                            For intIndex = 0 To strEvaluater.Length - 1
                                If strEvaluater(intIndex).Equals(m_strPerNm) Then
                                    intPosition = InStr(strCheck, strEvaluater(intIndex))
                                    If strEvaluater.Length > 1 Then
                                        If intPosition > 1 Then
                                            drEvaInf.Item("EIEvaluater") = Trim(CString(drEvaInf.Item("EIEvaluater"), "")).Remove(intPosition - 2, strEvaluater(intIndex).Length + 1)
                                        Else
                                            drEvaInf.Item("EIEvaluater") = Trim(CString(drEvaInf.Item("EIEvaluater"), "")).Remove(intPosition - 1, strEvaluater(intIndex).Length + 1)
                                        End If
                                    Else
                                        drEvaInf.Item("EIEvaluater") = Trim(CString(drEvaInf.Item("EIEvaluater"), "")).Remove(intPosition - 1, strEvaluater(intIndex).Length)
                                    End If
                                End If
                            Next
                        End If
                        strEvaluater = Nothing
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "显示成本法所需表的私有方法"
    ''' <summary>
    ''' Adds every descendant of one cost table below it, depth-first, so each child is followed at
    ''' once by its own children before its next sibling.
    ''' </summary>
    Private Sub SetChildData(ByVal objDataRowView As DataRowView, ByVal dtTBSource As DataTable)
        If objDataRowView Is Nothing Then Exit Sub

        ' A fresh unfiltered view is used, so rows of any level are reached through their parent
        ' id, unlike the TBLevel filter in ShowTable.
        Dim dv As New DataView(dtTBSource)
        dv.Sort = "TBLevelPosition"

        Dim gidTBID As System.Guid
        gidTBID = objDataRowView.Item("TBUID")

        ' Children are the rows whose TBUIDUpLevel holds this row's TBUID as text, ordered by
        ' TBLevelPosition.
        dv.RowFilter = "TBUIDUpLevel='" & gidTBID.ToString & "'"
        For Each drv As DataRowView In dv
            Dim drEvaInf As DataRow
            drEvaInf = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(drv.Row.Item("TBUID"))
            Dim strFiller, strCheck, strTB As String
            strFiller = ""
            strCheck = ""
            Dim bCheck As Boolean = False
            If Not drEvaInf Is Nothing Then
                strFiller = Trim(CString(drEvaInf.Item("EITableFiller"), ""))
                strCheck = Trim(CString(drEvaInf.Item("EIEvaluater"), ""))
                ' A substring test: the item starts ticked when m_strPerNm occurs anywhere in
                ' either list, not only as a whole entry.
                If InStr(strFiller, m_strPerNm) > 0 OrElse InStr(strCheck, m_strPerNm) > 0 Then
                    bCheck = True
                Else
                    bCheck = False
                End If
            End If
            drEvaInf = Nothing
            strTB = Trim(CString(drv.Row.Item("TBUName"), ""))
            ' Every descendant gets three leading spaces whatever its depth; the Trim in the
            ' handlers and in Cost strips them again.
            clbSelRelTB.Items.Add("   " & strTB & "(" & Trim(CString(drv.Row.Item("TBDescribe"), "")) & ")", bCheck)

            ' Recursion ends at rows with no children, where the filtered view is empty.
            SetChildData(drv, dtTBSource)
        Next
    End Sub
#End Region

#Region "全选按钮点击事件"
    Private Sub ckbSelAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbSelAll.CheckedChanged

        ' Skipped while a tab switch restores the checkbox, so restoring it never rewrites a
        ' list's check marks.
        If m_Ignore Then Exit Sub

        Dim intIndex As Integer

        ' Ticking all only sets check marks; names are written at OK. Unticking all fires
        ' ItemCheck per item and removes m_strPerNm from every row of the shown tab at once.
        If ckbSelAll.Checked Then '全选被选中 
            SelAllChanged(True)
            If TabControl1.SelectedIndex = 0 Then '目前是在成本法
                For intIndex = 0 To clbSelRelTB.Items.Count - 1
                    clbSelRelTB.SetItemChecked(intIndex, True)
                Next
            ElseIf TabControl1.SelectedIndex = 1 Then '目前是在收益法
                For intIndex = 0 To clbSelTable.Items.Count - 1
                    clbSelTable.SetItemChecked(intIndex, True)
                Next
            End If
        Else '全选没有被选中 
            SelAllChanged(False)
            If TabControl1.SelectedIndex = 0 Then '目前是在成本法
                For intIndex = 0 To clbSelRelTB.Items.Count - 1
                    clbSelRelTB.SetItemChecked(intIndex, False)
                Next
            ElseIf TabControl1.SelectedIndex = 1 Then '目前是在收益法
                For intIndex = 0 To clbSelTable.Items.Count - 1
                    clbSelTable.SetItemChecked(intIndex, False)
                Next
            End If
        End If
    End Sub
#End Region

#Region "日期关联按钮选择时间"
    ''' <summary>
    ''' Not guarded by m_Ignore; when a tab switch sets the box, the state already matches, so
    ''' SelDateChanged leaves m_intDate as it is.
    ''' </summary>
    Private Sub ckbFillDateRel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbFillDateRel.CheckedChanged
        If ckbFillDateRel.CheckState = CheckState.Checked Then
            SelDateChanged(True)
            dtpFillDate.Visible = True
            If TabControl1.SelectedIndex = 0 Then
                ' Shows the date last kept for the shown tab; setting Value fires TextChanged,
                ' which writes the same value back.
                dtpFillDate.Value = m_arrDate(0)
            ElseIf TabControl1.SelectedIndex = 1 Then
                dtpFillDate.Value = m_arrDate(1)
            End If
        Else
            SelDateChanged(False)
            dtpFillDate.Visible = False
        End If
    End Sub
#End Region

#Region "确定按钮选择事件"
    ''' <summary>
    ''' Cost and Income each catch their own errors, so Income still runs when Cost fails.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Me.Cursor = Cursors.WaitCursor
        Cost()
        Income()
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' For each ticked cost table, this adds this dialog's names to filler and evaluator and, when
    ''' the cost tab's date link is on, sets the cost date. It creates the row when missing.
    ''' </summary>
    Private Sub Cost()
        ' An exception ends the loop; rows already changed keep their changes and the message is
        ' only logged.
        Try
            If clbSelRelTB.CheckedItems.Count > 0 Then

                Dim intIndex, intPosition As Integer
                Dim arTableData As DataRow()
                Dim drEvaInf, drNew As DataRow
                Dim gidTBID As System.Guid
                Dim strTBNm As String
                ' CheckedItems holds every ticked item, including ones ticked at load that the
                ' user never touched, so their rows get the names too.
                For intIndex = 0 To clbSelRelTB.CheckedItems.Count - 1
                    strTBNm = ""
                    ' Same name parsing as the untick handler: the text before the first "(",
                    ' trimmed.
                    intPosition = CString(clbSelRelTB.CheckedItems(intIndex), "").IndexOf("(")
                    If intPosition > 0 Then
                        strTBNm = Trim(Mid(CString(clbSelRelTB.CheckedItems(intIndex), ""), 1, intPosition))
                    End If
                    arTableData = G_DataSet.Tables("TableInf").Select("TBUName='" & strTBNm.Replace("'", "''") & "'")
                    If arTableData.Length = 1 Then
                        gidTBID = arTableData(0).Item("TBUID")
                        drEvaInf = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(gidTBID)
                        If Not (drEvaInf Is Nothing) Then
                            ' Each list keeps its names and gets each of this dialog's names appended once,
                            ' so other fillers or evaluators stay.
                            drEvaInf.Item("EITableFiller") = AddName(Trim(CString(drEvaInf.Item("EITableFiller"), "")), m_strPerNm1)
                            drEvaInf.Item("EIEvaluater") = AddName(Trim(CString(drEvaInf.Item("EIEvaluater"), "")), m_strPerNm)
                            ' Each tab's bit in m_intDate decides whether a date is written: 1 for
                            ' Cost and 2 for Income.
                            If (m_intDate And 1) = 1 Then
                                drEvaInf.Item("EITableFillDate") = m_arrDate(0)
                            End If
                        Else
                            ' No row yet for this table: a new one gets the names exactly as
                            ' given, without AddName, keyed by the table's TBUID.
                            drNew = G_DataSet.Tables("INF_EvaluateInf").NewRow()
                            drNew.Item("TBUID") = gidTBID
                            drNew.Item("EITableFiller") = m_strPerNm1
                            drNew.Item("EIEvaluater") = m_strPerNm
                            ' With the cost bit off, the new row's EITableFillDate is left unset.
                            If (m_intDate And 1) = 1 Then
                                drNew.Item("EITableFillDate") = m_arrDate(0)
                            End If
                            G_DataSet.Tables("INF_EvaluateInf").Rows.Add(drNew)
                            drNew = Nothing
                        End If
                        drEvaInf = Nothing
                    End If
                    arTableData = Nothing
                Next
            End If
        Catch ex As Exception
            WriteDebugInformation("函数Cost出错！" & ex.Message.ToString, enumDebugInfo.DebugError)
        End Try

    End Sub
    ''' <summary>
    ''' Same as Cost for income tables: matched by RSName, keyed by RSUID, dated only when bit 2 of
    ''' m_intDate is set, with m_arrDate(1).
    ''' </summary>
    Private Sub Income()
        Try
            If clbSelTable.CheckedItems.Count > 0 Then
                Dim intIndex As Integer
                Dim arIncomeData As DataRow()
                Dim drEvaInf, drNew As DataRow
                Dim gidTBID As System.Guid
                Dim strTBNm As String
                For intIndex = 0 To clbSelTable.CheckedItems.Count - 1
                    strTBNm = Trim(CString(clbSelTable.CheckedItems(intIndex), ""))
                    arIncomeData = G_DataSet.Tables("Receipts_Inf").Select("RSName='" & strTBNm.Replace("'", "''") & "'")
                    If arIncomeData.Length = 1 Then
                        gidTBID = arIncomeData(0).Item("RSUID")
                        drEvaInf = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(gidTBID)
                        If Not (drEvaInf Is Nothing) Then
                            drEvaInf.Item("EITableFiller") = AddName(Trim(CString(drEvaInf.Item("EITableFiller"), "")), m_strPerNm1)
                            drEvaInf.Item("EIEvaluater") = AddName(Trim(CString(drEvaInf.Item("EIEvaluater"), "")), m_strPerNm)
                            If (m_intDate And 2) = 2 Then
                                drEvaInf.Item("EITableFillDate") = m_arrDate(1)
                            End If
                        Else
                            drNew = G_DataSet.Tables("INF_EvaluateInf").NewRow()
                            drNew.Item("TBUID") = gidTBID
                            drNew.Item("EITableFiller") = m_strPerNm1
                            drNew.Item("EIEvaluater") = m_strPerNm
                            If (m_intDate And 2) = 2 Then
                                drNew.Item("EITableFillDate") = m_arrDate(1)
                            End If
                            G_DataSet.Tables("INF_EvaluateInf").Rows.Add(drNew)
                            drNew = Nothing
                        End If
                        drEvaInf = Nothing
                    End If
                    arIncomeData = Nothing
                Next
            End If
        Catch ex As Exception
            WriteDebugInformation("函数Income出错！" & ex.Message.ToString, enumDebugInfo.DebugError)
        End Try
    End Sub

    ''' <summary>
    ''' Merges names into a "、" list. Example: AddName("Li、Wang", "Wang、Zhao") keeps "Wang" once and
    ''' returns "Li、Wang、Zhao".
    ''' </summary>
    Private Function AddName(ByVal strList As String, ByVal strName As String) As String
        ' An empty list returns strName unchanged, without splitting or removing repeats.
        If strList = "" Then Return strName
        ' strName may itself be a list: each of its names not in strList yet is appended.
        For Each strOne As String In CString(strName, "").Split("、"c)
            ' Entries are compared whole against the split list, so "Li" is still appended to
            ' "Lily"; empty parts from doubled separators are skipped.
            If strOne <> "" AndAlso Array.IndexOf(strList.Split("、"c), strOne) < 0 Then strList = strList & "、" & strOne
        Next
        Return strList
    End Function
#End Region

#Region "取消按键点击事件"
    ''' <summary>
    ''' RejectChanges undoes every pending change in INF_EvaluateInf since its last AcceptChanges,
    ''' including untick removals and rows added by Cost or Income, which are removed.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        G_DataSet.Tables("INF_EvaluateInf").RejectChanges()  '返回更改前的状态
    End Sub
#End Region

#Region "标签切换事件"
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        '全选按钮
        m_Ignore = True
        ' Each checkbox is set from the newly shown tab's bit; m_Ignore stops ckbSelAll from
        ' re-ticking or clearing the whole list.
        If TabControl1.SelectedIndex = 0 Then '成本法
            If m_intSelAll = 1 Or m_intSelAll = 3 Then
                ckbSelAll.Checked = True
            Else
                ckbSelAll.Checked = False
            End If
            ' ckbFillDateRel is set from the tab's date bit, and its handler fires only when the
            ' box actually flips.
            If m_intDate = 1 Or m_intDate = 3 Then
                ckbFillDateRel.Checked = True
                ' Shows this tab's saved date when its link is on; the picker keeps its previous
                ' value and visibility when the link is off.
                dtpFillDate.Value = m_arrDate(0)
            Else
                ckbFillDateRel.Checked = False
            End If
        ElseIf TabControl1.SelectedIndex = 1 Then '收益法
            If m_intSelAll = 2 Or m_intSelAll = 3 Then
                ckbSelAll.Checked = True
            Else
                ckbSelAll.Checked = False
            End If
            If m_intDate = 2 Or m_intDate = 3 Then
                ckbFillDateRel.Checked = True
                dtpFillDate.Value = m_arrDate(1)
            Else
                ckbFillDateRel.Checked = False
            End If
        End If
        ' Cleared again so later clicks on ckbSelAll by the user act normally.
        m_Ignore = False

    End Sub
#End Region

#Region "显示选择表的私有方法"
    ''' <summary>
    ''' Fills the cost list: level-1 tables as roots, each followed by its descendants through
    ''' SetChildData.
    ''' </summary>
    Private Sub ShowTable(ByVal dtTBSource As DataTable)
        If dtTBSource Is Nothing Then Exit Sub

        Dim dv As New DataView(dtTBSource)
        ' Sorting by TBLevel puts level-0 rows first, and they are skipped below, so roots appear
        ' by TBLevelPosition and then name.
        dv.Sort = "TBLevel,TBLevelPosition,TBUName"
        ' Rows of level 2 and deeper are left out here and reached only through their parents in
        ' SetChildData.
        dv.RowFilter = "TBLevel< 2"
        clbSelRelTB.Items.Clear()
        For Each drv As DataRowView In dv
            ' Level 0 is skipped, so only level-1 rows act as roots; a blank level counts as 0
            ' through CInteger's default.
            If CInteger(drv.Item("TBLevel"), 0) > 0 Then
                Dim drEvaInf As DataRow
                drEvaInf = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(drv.Row.Item("TBUID"))
                Dim strFiller, strCheck, strTB As String
                strFiller = ""
                strCheck = ""
                Dim bCheck As Boolean = False
                If Not drEvaInf Is Nothing Then
                    strFiller = Trim(CString(drEvaInf.Item("EITableFiller"), ""))
                    strCheck = Trim(CString(drEvaInf.Item("EIEvaluater"), ""))
                    ' Same substring test as SetChildData decides the starting tick.
                    If InStr(strFiller, m_strPerNm) > 0 OrElse InStr(strCheck, m_strPerNm) > 0 Then
                        bCheck = True
                    Else
                        bCheck = False
                    End If
                End If
                drEvaInf = Nothing
                strTB = Trim(CString(drv.Row.Item("TBUName"), ""))
                ' Roots get one leading space and descendants three, so children show indented.
                clbSelRelTB.Items.Add(" " & strTB & "(" & Trim(CString(drv.Row.Item("TBDescribe"), "")) & ")", bCheck)

                SetChildData(drv, dtTBSource)
            End If
        Next
    End Sub
#End Region

#Region "收益法显示"
    ''' <summary>
    ''' Fills the income list by RSNo with bare names, ticked by the same substring test; the list
    ''' is cleared even when Receipts_Inf has no rows.
    ''' </summary>
    Private Sub ShowIncomeTable()
        Dim drv As DataRowView
        Dim dv As New DataView(G_DataSet.Tables("Receipts_Inf"))
        dv.Sort = "RSNo"
        clbSelTable.Items.Clear()
        If dv.Count > 0 Then
            For Each drv In dv
                Dim drEvaInf As DataRow
                drEvaInf = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(drv.Item("RSUID"))
                Dim strFiller, strCheck, strTB As String
                strFiller = ""
                strCheck = ""
                Dim bCheck As Boolean = False
                If Not drEvaInf Is Nothing Then
                    strFiller = Trim(CString(drEvaInf.Item("EITableFiller"), ""))
                    strCheck = Trim(CString(drEvaInf.Item("EIEvaluater"), ""))
                    If InStr(strFiller, m_strPerNm) > 0 OrElse InStr(strCheck, m_strPerNm) > 0 Then
                        bCheck = True
                    Else
                        bCheck = False
                    End If
                End If
                drEvaInf = Nothing
                strTB = Trim(CString(drv.Row.Item("RSName"), ""))
                ' The item text is only the name, which both income handlers use as the RSName
                ' filter value.
                clbSelTable.Items.Add(strTB, bCheck)
            Next
            drv = Nothing
            dv = Nothing
        End If
    End Sub
#End Region

#Region "修改全选"
    ''' <summary>
    ''' Keeps each tab's select-all flag apart. Example: at 2 (income only), ticking on the cost tab
    ''' gives 3; then unticking on the income tab gives 1. Ticking a tab already set, or unticking
    ''' one already clear, changes nothing.
    ''' </summary>
    Private Sub SelAllChanged(ByVal blnCheck As Boolean)
        If blnCheck = True Then  '现在被选中
            If TabControl1.SelectedIndex = 0 Then '目前是在成本法
                Select Case m_intSelAll
                    Case 0 '未被按过                
                        m_intSelAll = 1
                    Case 2
                        m_intSelAll = 3
                End Select
            ElseIf TabControl1.SelectedIndex = 1 Then '目前是在收益法   
                Select Case m_intSelAll
                    Case 0 '未被按过                
                        m_intSelAll = 2
                    Case 1
                        m_intSelAll = 3
                End Select
            End If
        Else  '现在没有被选中
            If TabControl1.SelectedIndex = 0 Then
                Select Case m_intSelAll
                    Case 1
                        m_intSelAll = 0
                    Case 3
                        m_intSelAll = 2
                End Select
            ElseIf TabControl1.SelectedIndex = 1 Then
                Select Case m_intSelAll
                    Case 2
                        m_intSelAll = 0
                    Case 3
                        m_intSelAll = 1
                End Select
            End If
        End If
    End Sub
#End Region

#Region "修改日期关联"
    ''' <summary>
    ''' Same two-bit bookkeeping for the date link, which Cost and Income read to decide whether to
    ''' write a date.
    ''' </summary>
    Private Sub SelDateChanged(ByVal blnCheck As Boolean)
        If blnCheck = True Then  '现在被选中
            If TabControl1.SelectedIndex = 0 Then '目前是在成本法
                Select Case m_intDate
                    Case 0 '未被按过                
                        m_intDate = 1
                    Case 2
                        m_intDate = 3
                End Select
            ElseIf TabControl1.SelectedIndex = 1 Then '目前是在收益法   
                Select Case m_intDate
                    Case 0 '未被按过                
                        m_intDate = 2
                    Case 1
                        m_intDate = 3
                End Select
            End If
        Else  '现在没有被选中
            If TabControl1.SelectedIndex = 0 Then
                Select Case m_intDate
                    Case 1
                        m_intDate = 0
                    Case 3
                        m_intDate = 2
                End Select
            ElseIf TabControl1.SelectedIndex = 1 Then
                Select Case m_intDate
                    Case 2
                        m_intDate = 0
                    Case 3
                        m_intDate = 1
                End Select
            End If
        End If
    End Sub
#End Region

#Region "日期改变事件"
    ''' <summary>
    ''' Saves the picker value into the shown tab's slot; it also fires when code sets Value during
    ''' a tab switch, which writes back the same date.
    ''' </summary>
    Private Sub dtpFillDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFillDate.TextChanged
        If TabControl1.SelectedIndex = 0 Then
            m_arrDate(0) = dtpFillDate.Value
        ElseIf TabControl1.SelectedIndex = 1 Then
            m_arrDate(1) = dtpFillDate.Value
        End If
    End Sub
#End Region

End Class
