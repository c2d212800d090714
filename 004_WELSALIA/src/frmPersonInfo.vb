' Edits the list of persons kept in table PER_ALLPersonalInf of SysCommon.dat in the current
' directory, shown in an eight-column grid whose hidden column 1 carries each person's APIUID.
' Load reads the table into m_dsPersonInfo, or creates the file when it is missing, and
' ShowDBPersonInf repaints the grid from that DataSet. AfterEdit, Grid_DelRow and FGrid_DelData
' push grid edits back into the DataSet as added, modified or deleted rows. Nothing reaches the
' file until SaveData runs, which happens when the user answers Yes at the prompts raised on
' relate, deactivate and close. The relate button gathers the names of checked persons, passes
' them to frmPerson_RelWithPrj, and then saves the project's INF_EvaluateInf table.
Imports C1.Win.C1FlexGrid
Public Class frmPersonInfo

#Region "输入项目名称长度定义"
    Private Const DEF_FDSTR_MAXLEN16 As Integer = 16 'Byte
    Private Const DEF_FDSTR_MAXLEN64 As Integer = 64 'Byte
    Private Const DEF_FDSTR_MAXLEN255 As Integer = 255 'Byte
#End Region

#Region "用户警告信息"
    Private Const USRWAR_SEL_A_RECORD As String = "请先选择一个人员记录！"
    Private Const USRWAR_PRJ_NOT_OPEN As String = "项目尚未打开，无法关联。"
    Private Const USRWAR_SEL_PERSON_HAS_NOPOST As String = "您选择的人员未分配为填表或评估人员，请先选择人员类型！"
    Private Const USWAR_PERNM_HAS_EXISTED As String = "该人员名称已经存在！请更改名称！"
#End Region

    '菜单按钮定义
    Private Const BTN_RELAPRJ As Integer = 1   '关联项目
    ''' <summary>
    ''' These button IDs are handed to AddMenuBtn and come back as intClick in
    ''' FrmPersonInfo_Button_Click, where Select Case matches them.
    ''' </summary>
    Private Const BTN_DELROW As Integer = 3  '删除行
    Private Const BTN_HELP As Integer = 9   '帮助

    ''' <summary>
    ''' Form width read right after maximizing; grid column widths are percentages of it, e.g. a
    ''' 1000-pixel form gives the name column 150 and each role column 86 (80 + 6).
    ''' </summary>
    Private m_InitWidth As Integer
    ''' <summary>
    ''' Holds PER_ALLPersonalInf with pending row states; Closed disposes it and sets it to Nothing,
    ''' which is why Activated, Closing and Deactivate test it for Nothing first.
    ''' </summary>
    Private m_dsPersonInfo As DataSet
    ''' <summary>
    ''' Set by any grid cell change and cleared after Load and after a save from the relate button;
    ''' only the relate button reads it, while Closing and Deactivate use the DataSet's HasChanges
    ''' instead.
    ''' </summary>
    Private m_datachangeflag As Boolean

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private Sub frmPersonInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim arrTmp As ArrayList
        m_dsPersonInfo = New DataSet

        '设置光标对象 
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        '设置窗口状态
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ' Read after maximizing so the column widths below match the maximized form.
        m_InitWidth = Me.Width

        '设置窗口菜单按钮
        Call Form_AddMenuBtn()

        '设置数据显示表格标题栏
        Call basFlexGird.Initialize(cfgPerson, 30, 8, 1, 1, 30, 0)
        Call basFlexGird.SetColData(cfgPerson, 0, "序号", CInt(m_InitWidth * 5 / 100), CELL_NUMBER, "", "", False, True, True)
        ' Width 0 keeps the APIUID hidden; every other method finds a person's DataRow through
        ' this value with Rows.Find, which needs APIUID to be the table's primary key.
        Call basFlexGird.SetColData(cfgPerson, 1, "APIUID", 0, CELL_OBJECT, "", "", False, False, True)
        Call basFlexGird.SetColData(cfgPerson, 2, "人员名称", CInt(m_InitWidth * 15 / 100), CELL_TEXTSTRING, "", "", False, False, False)
        Call basFlexGird.SetColData(cfgPerson, 3, "联系方式", CInt(m_InitWidth * 22 / 100), CELL_TEXTSTRING, "", "", False, False, False)
        Call basFlexGird.SetColData(cfgPerson, 4, "说明", CInt(m_InitWidth * 30 / 100), CELL_TEXTSTRING, "", "", False, False, False)
        ' Columns 5 to 7 are checkboxes tied to the DB_APIKIND_TYPE_EVA, _FIL and _FUH bits of
        ' APIKind.
        Call basFlexGird.SetColData(cfgPerson, 5, "评估人员", CInt(m_InitWidth * 8 / 100) + 6, CELL_CHECK, "", "", False, False, False)
        Call basFlexGird.SetColData(cfgPerson, 6, "填表人员", CInt(m_InitWidth * 8 / 100) + 6, CELL_CHECK, "", "", False, False, False)
        Call basFlexGird.SetColData(cfgPerson, 7, "复核人员", CInt(m_InitWidth * 8 / 100) + 6, CELL_CHECK, "", "", False, False, False)


        '打开系统数据库，并读取数据，显示数据
        '从系统数据库中读取人员信息
        If System.IO.File.Exists(System.Environment.CurrentDirectory & "\SysCommon.dat") Then
            arrTmp = New ArrayList

            arrTmp.Add("PER_ALLPersonalInf")

            ' Repaints before the read so the maximized form and wait cursor show while loading.
            Me.Invalidate()
            Me.Update()

            ' A return of 0 is treated as success and fills the grid; on any other result the grid
            ' stays empty, and if the table did not load, its schema is added so later Find and
            ' NewRow calls have a table to work on.
            If basDBInOut.GetTableData(System.Environment.CurrentDirectory & "\SysCommon.dat", m_dsPersonInfo, arrTmp) = 0 Then
                '显示人员信息
                Call ShowDBPersonInf()
            ElseIf m_dsPersonInfo.Tables("PER_ALLPersonalInf") Is Nothing Then
                Call basNewPrj.AddSysTables_PersonInf(m_dsPersonInfo)
            End If
        Else
            ' Without the file, a new database holding empty person tables is created instead.
            Call CreateDBPersonal()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Reset after the grid is filled so the load itself is not taken as a user change.
        m_datachangeflag = False
    End Sub
    Private Sub Form_AddMenuBtn()

        Call Me.AddMenuBtn("项目关联", True, BTN_RELAPRJ)               ''关联项目
        Call Me.AddMenuBtn("删除行", True, BTN_DELROW)                  ''删除行

    End Sub
    ''' <summary>
    ''' Dispatches the menu buttons added in Form_AddMenuBtn.
    ''' </summary>
    Private Sub FrmPersonInfo_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click

        Select Case intClick
            Case BTN_DELROW
                Call Grid_DelRow()

            Case BTN_RELAPRJ
                '如果数据发生改变，保存数据
                If m_datachangeflag = True Then
                    ' Yes saves first, No carries on without saving, Cancel abandons the relate
                    ' action.
                    Dim ansmsg As MsgBoxResult = MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, Me.Text)
                    If ansmsg = MsgBoxResult.Yes Then
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        Me.Invalidate()
                        Me.Update()

                        Call SaveData()

                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        m_datachangeflag = False
                    ElseIf ansmsg = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                End If
                '关闭所有子窗体
                Dim childForm As FrmMdiChild
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor 'Set WaitCursor
                ' Table and receipt data windows are closed before any of the checks below, so
                ' they close even when a later check stops the action.
                For Each childForm In basGlobalVar.G_MainForm.MdiChildren

                    If childForm.FormStyle = FORM_TABLE_DATA OrElse childForm.FormStyle = FORM_RECEIPT_DATA Then
                        childForm.Close()
                        childForm = Nothing
                    End If
                Next
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Dim rowID As Integer
                Dim strfillpostnm, strgivepostnm, strmaintancepostnm As String
                Dim r As DataRow
                ' Nothing more happens unless a data row is current; data rows start at 1, below
                ' the title row.
                If cfgPerson.Row > 0 Then
                    If basGlobalVar.G_ProjectFileName = "" Then
                        MsgBox(USRWAR_PRJ_NOT_OPEN, MsgBoxStyle.Information, Me.Text)
                        Exit Sub
                    Else
                        ' A current row with no UID has no person behind it yet, e.g. a blank row
                        ' under the list.
                        If cfgPerson.GetData(cfgPerson.Row, 1) Is Nothing Then
                            MsgBox(USRWAR_SEL_A_RECORD, MsgBoxStyle.Information, Me.Text)
                            Exit Sub
                        Else
                            '要计算你选择的岗位为那些人的填表、评估、复核岗位
                            For rowID = 1 To cfgPerson.Rows.Count - 1
                                ' The name lists are built from every row with any role box
                                ' checked, not only the current row; r is left on the last such
                                ' person found.
                                If (cfgPerson.GetCellCheck(rowID, 5) = CheckEnum.Checked) Or (cfgPerson.GetCellCheck(rowID, 6) = CheckEnum.Checked) Or (cfgPerson.GetCellCheck(rowID, 7) = CheckEnum.Checked) Then
                                    Dim objuid As System.Guid = cfgPerson.GetData(rowID, 1)
                                    r = Me.m_dsPersonInfo.Tables("PER_ALLPersonalInf").Rows.Find(objuid)
                                    ' APIKind is compared for equality, not bit by bit: EVA
                                    ' appends to strgivepostnm, FIL to strfillpostnm, BOTH to
                                    ' both, FUH to strmaintancepostnm, BOTH2 to strmaintancepostnm
                                    ' and strgivepostnm, BOTH3 to strmaintancepostnm and
                                    ' strfillpostnm, ALL to all three; any other value appends
                                    ' nowhere.
                                    If CInteger(r.Item("APIKind"), 0) = DB_APIKIND_TYPE_EVA Then
                                        ' The strings start as Nothing, which VB compares equal to
                                        ' "", so the first name is stored without a separator;
                                        ' persons A then B give "A、B".
                                        If strgivepostnm = "" Then
                                            strgivepostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strgivepostnm = strgivepostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                    ElseIf CInteger(r.Item("APIKind"), 0) = DB_APIKIND_TYPE_FIL Then
                                        If strfillpostnm = "" Then
                                            strfillpostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strfillpostnm = strfillpostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                    ElseIf CInteger(r.Item("APIKind"), 0) = DB_APIKIND_TYPE_BOTH Then
                                        If strgivepostnm = "" Then
                                            strgivepostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strgivepostnm = strgivepostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                        If strfillpostnm = "" Then
                                            strfillpostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strfillpostnm = strfillpostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                    ElseIf CInteger(r.Item("APIKind"), 0) = DB_APIKIND_TYPE_FUH Then
                                        If strmaintancepostnm = "" Then
                                            strmaintancepostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strmaintancepostnm = strmaintancepostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                    ElseIf CInteger(r.Item("APIKind"), 0) = DB_APIKIND_TYPE_BOTH2 Then
                                        If strmaintancepostnm = "" Then
                                            strmaintancepostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strmaintancepostnm = strmaintancepostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                        If strgivepostnm = "" Then
                                            strgivepostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strgivepostnm = strgivepostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                    ElseIf CInteger(r.Item("APIKind"), 0) = DB_APIKIND_TYPE_BOTH3 Then
                                        If strmaintancepostnm = "" Then
                                            strmaintancepostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strmaintancepostnm = strmaintancepostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                        If strfillpostnm = "" Then
                                            strfillpostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strfillpostnm = strfillpostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                    ElseIf CInteger(r.Item("APIKind"), 0) = DB_APIKIND_TYPE_ALL Then
                                        If strmaintancepostnm = "" Then
                                            strmaintancepostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strmaintancepostnm = strmaintancepostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                        If strgivepostnm = "" Then
                                            strgivepostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strgivepostnm = strgivepostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                        If strfillpostnm = "" Then
                                            strfillpostnm = Trim$(r.Item("APIName"))
                                        Else
                                            strfillpostnm = strfillpostnm & "、" & Trim$(r.Item("APIName"))
                                        End If
                                    End If
                                End If
                            Next
                            ' r stays Nothing only when no row had any role box checked.
                            If r Is Nothing Then
                                MsgBox(USRWAR_SEL_PERSON_HAS_NOPOST, MsgBoxStyle.Information, Me.Text)
                                Exit Sub
                            End If
                            ' The APIKind passed is that of the last checked person met in the
                            ' loop, not of the current row.
                            Dim frm As New frmPerson_RelWithPrj(strgivepostnm, strfillpostnm, CInteger(r.Item("APIKind"), 0))
                            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                                ' On OK only the INF_EvaluateInf table of the global project
                                ' DataSet is saved; AcceptChanges runs only on a 0 return, so a
                                ' failed save keeps those changes pending.
                                If basDBInOut.SavePrj(basGlobalVar.G_ProjectFileName, basGlobalVar.G_DataSet.Tables("INF_EvaluateInf")) = 0 Then
                                    basGlobalVar.G_DataSet.Tables("INF_EvaluateInf").AcceptChanges()
                                End If
                            End If
                            r = Nothing
                        End If

                    End If
                End If

        End Select

    End Sub
    Private Sub ShowDBPersonInf()
        Dim r As DataRowView
        Dim AllPersonView As DataView

        ' Rebuilds the grid on every call: rows from 1 down are cleared, then the row count is set
        ' to the view size plus the title row.
        Call cfgPerson.Clear(ClearFlags.Content, 1, 0, cfgPerson.Rows.Count - 1, cfgPerson.Cols.Count - 1)
        ' A DataView shows current rows by default, so rows marked Deleted drop out of the grid
        ' while still waiting in the table for a save.
        AllPersonView = New DataView(m_dsPersonInfo.Tables("PER_ALLPersonalInf"))

        cfgPerson.Rows.Count = AllPersonView.Count + 1
        Dim Int_Count As Integer
        If AllPersonView.Count > 0 Then
            Int_Count = 1
            For Each r In AllPersonView
                ' Column 0 is renumbered from 1 on each repaint, so numbers close up after a
                ' delete.
                Me.cfgPerson.Item(Int_Count, 0) = Int_Count
                Me.cfgPerson.Item(Int_Count, 1) = r.Row("APIUID") '该人员UID
                Me.cfgPerson.Item(Int_Count, 2) = Trim$(CString(r.Row("APIName"), ""))
                ' Each role box is checked when its bit is set in APIKind; e.g. a kind of
                ' DB_APIKIND_TYPE_EVA Or DB_APIKIND_TYPE_FUH checks columns 5 and 7 and leaves 6
                ' clear.
                If (r.Row("APIKind") And DB_APIKIND_TYPE_EVA) = DB_APIKIND_TYPE_EVA Then
                    Me.cfgPerson.SetCellCheck(Int_Count, 5, CheckEnum.Checked)
                End If
                If (r.Row("APIKind") And DB_APIKIND_TYPE_FIL) = DB_APIKIND_TYPE_FIL Then
                    Me.cfgPerson.SetCellCheck(Int_Count, 6, CheckEnum.Checked)
                End If
                If (r.Row("APIKind") And DB_APIKIND_TYPE_FUH) = DB_APIKIND_TYPE_FUH Then
                    Me.cfgPerson.SetCellCheck(Int_Count, 7, CheckEnum.Checked)
                End If

                Me.cfgPerson.Item(Int_Count, 3) = Trim$(CString(r.Row("APIContact"), ""))   '联系方式
                Me.cfgPerson.Item(Int_Count, 4) = Trim$(CString(r.Row("APIDescribe"), ""))   '描述
                Int_Count = Int_Count + 1
            Next
        Else '空数据不做处理
        End If


    End Sub

    ''Grid 菜单删除行
    Private Sub Grid_DelRow()
        Dim r As DataRow
        Dim objApiUID As System.Guid
        Dim selRange As CellRange = cfgPerson.Selection
        ' Moving the selection to the corner and back ends any cell edit in progress, so its
        ' AfterEdit has run before the row is read.
        cfgPerson.Select(0, 0, 0, 0, False)
        cfgPerson.Select(selRange, True)
        ' Deletes only when a single data row is selected; a multi-row selection does nothing.
        If cfgPerson.Row > 0 And cfgPerson.RowSel = cfgPerson.Row Then
            If Not cfgPerson.Item(cfgPerson.Row, 1) Is Nothing Then
                objApiUID = cfgPerson.Item(cfgPerson.Row, 1)
                r = Me.m_dsPersonInfo.Tables("PER_ALLPersonalInf").Rows.Find(objApiUID)
                If Not r Is Nothing Then
                    ' Marks the row Deleted rather than removing it; it leaves the file only when
                    ' SaveData succeeds, and RejectChanges in Deactivate can bring it back.
                    r.Delete()
                    Call ShowDBPersonInf()
                End If
            End If
        End If
        r = Nothing
    End Sub

    '新建人员信息数据库
    Private Sub CreateDBPersonal()
        ' Adds the person table and other system tables to the empty DataSet, then writes them out
        ' as a new SysCommon.dat; the NewDB result does not change what happens next.
        Call basNewPrj.AddSysTables_PersonInf(m_dsPersonInfo)
        Call basNewPrj.AddSysTables_MarSysTables(m_dsPersonInfo)

        If basDBInOut.NewDB(System.Environment.CurrentDirectory & "\SysCommon.dat", m_dsPersonInfo, False) = 0 Then
        End If
    End Sub

    Public Sub SaveData()
        ' One-element array naming the only table SaveData writes.
        Dim tablenms As String() = New String(0) {}
        '保存人员信息到系统库
        If Me.m_dsPersonInfo.HasChanges = True Then
            tablenms(0) = "PER_ALLPersonalInf"
            ' AcceptChanges only after a 0 return, so on failure the pending rows stay marked for
            ' the next attempt.
            If basDBInOut.SavePrj(System.Environment.CurrentDirectory & "\SysCommon.dat", m_dsPersonInfo, tablenms) = 0 Then
                Call m_dsPersonInfo.AcceptChanges()
            End If
        End If
    End Sub

    Private Sub frmPersonInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    End Sub


    Private Sub frmPersonInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim r As MsgBoxResult

        Dim selRange As CellRange = cfgPerson.Selection
        cfgPerson.Select(0, 0, 0, 0, False)
        ' Any exception from re-selecting is swallowed so the save prompt below still appears.
        Try
            cfgPerson.Select(selRange, True)
        Catch ex As Exception

        End Try

        If Not m_dsPersonInfo Is Nothing Then
            ' Yes saves and closes, No closes and the unsaved changes go with the disposed
            ' DataSet, Cancel keeps the form open.
            If Me.m_dsPersonInfo.HasChanges = True Then
                r = MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, Me.Text)
                If r = MsgBoxResult.Yes Then
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    Me.Invalidate()
                    Me.Update()

                    Call SaveData()

                    Me.Cursor = System.Windows.Forms.Cursors.Default
                ElseIf r = MsgBoxResult.Cancel Then
                    e.Cancel = True
                End If

            End If
        End If


    End Sub

    Private Sub frmPersonInfo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If Not m_dsPersonInfo Is Nothing Then
            Call m_dsPersonInfo.Dispose()
            m_dsPersonInfo = Nothing
        End If

    End Sub

    Private Sub frmPersonInfo_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not m_dsPersonInfo Is Nothing Then
            ' Each activation repaints the grid, which also shows rows restored by a RejectChanges
            ' in Deactivate.
            ShowDBPersonInf()
        End If
    End Sub

    Private Sub frmPersonInfo_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Dim r As MsgBoxResult
        Dim selRange As CellRange
        selRange = cfgPerson.Selection
        cfgPerson.Select(0, 0, 0, 0, False)
        cfgPerson.Select(selRange, True)

        If Not m_dsPersonInfo Is Nothing Then
            If Me.m_dsPersonInfo.HasChanges = True Then
                ' Only Yes and No are offered; No calls RejectChanges, which undoes every add,
                ' edit and delete since the last AcceptChanges.
                r = MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text)
                If r = MsgBoxResult.Yes Then
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    Me.Invalidate()
                    Me.Update()

                    Call SaveData()

                    Me.Cursor = System.Windows.Forms.Cursors.Default
                Else
                    Me.m_dsPersonInfo.RejectChanges()
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns True when any current row's APIName equals the given text; single quotes are doubled
    ''' for the filter, so a'b becomes APIName='a''b'. Rows pending deletion are not counted, so
    ''' their names can be reused.
    ''' </summary>
    Public Function IsPersonNameExist(ByVal strEditPersonName As String) As Boolean
        Dim tmpview As DataView
        tmpview = New DataView(Me.m_dsPersonInfo.Tables("PER_ALLPersonalInf"))
        tmpview.RowFilter = "APIName='" & Replace(strEditPersonName, "'", "''") & "'"
        If tmpview.Count > 0 Then
            IsPersonNameExist = True
        Else
            IsPersonNameExist = False
        End If
    End Function

    Private Sub cfgPerson_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgPerson.CellChanged
        ' Raised for any content change; this is the flag the relate button reads.
        m_datachangeflag = True
    End Sub

    Private Sub cfgPerson_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgPerson.AfterEdit

        Dim intAPIKind As Integer
        Dim r, newr As DataRow
        intAPIKind = 0

        ' A row with no UID in column 1 has no DataRow yet and gets one inserted; a row with a UID
        ' is updated or deleted in place.
        If cfgPerson.Item(e.Row, 1) Is Nothing Then
            '如果先按ctrl+v可能出现人员名称为空的情况，但CellChecked属性不会为空，只要将它们改为没有选中、描述置为空白。
            If Trim$(cfgPerson.Item(e.Row, 2)) = "" Then
                ' The row is blanked so a partial paste does not create a nameless person.
                cfgPerson.SetCellCheck(e.Row, 5, CheckEnum.Unchecked)
                cfgPerson.SetCellCheck(e.Row, 7, CheckEnum.Unchecked)
                cfgPerson.SetCellCheck(e.Row, 6, CheckEnum.Unchecked)
                cfgPerson.SetData(e.Row, 3, Nothing)
                cfgPerson.SetData(e.Row, 4, Nothing)
                Exit Sub
            End If
            '加唯一性的判断
            If cfgPerson.Col = 2 Then
                ' The duplicate test runs only when the edited cell is the name; a clash blanks
                ' the whole grid row, so no DataRow is made.
                If IsPersonNameExist(Trim$(cfgPerson.Item(e.Row, 2))) = True Then
                    MsgBox(USWAR_PERNM_HAS_EXISTED, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                    cfgPerson.SetCellCheck(e.Row, 5, CheckEnum.Unchecked)
                    cfgPerson.SetCellCheck(e.Row, 6, CheckEnum.Unchecked)
                    cfgPerson.SetCellCheck(e.Row, 7, CheckEnum.Unchecked)
                    cfgPerson.SetData(e.Row, 3, Nothing)
                    cfgPerson.SetData(e.Row, 4, Nothing)
                    cfgPerson.Item(e.Row, 2) = ""
                    Exit Sub
                End If
            End If
            ' The new GUID is written back to column 1 at once, so the next edit of this row takes
            ' the update branch.
            newr = m_dsPersonInfo.Tables("PER_ALLPersonalInf").NewRow
            newr.Item("APIUID") = System.Guid.NewGuid  '分配新id
            cfgPerson.Item(e.Row, 1) = newr.Item("APIUID")
            newr.Item("APIName") = Trim$(CString(cfgPerson.Item(e.Row, 2), ""))  '人员名称

            ' APIKind is built from 0 out of the three boxes, e.g. columns 5 and 6 checked give
            ' EVA Or FIL.
            If cfgPerson.GetCellCheck(e.Row, 5) = CheckEnum.Checked Then  '评估
                intAPIKind = intAPIKind Or DB_APIKIND_TYPE_EVA
            End If
            If cfgPerson.GetCellCheck(e.Row, 6) = CheckEnum.Checked Then  '填表
                intAPIKind = intAPIKind Or DB_APIKIND_TYPE_FIL
            End If
            If cfgPerson.GetCellCheck(e.Row, 7) = CheckEnum.Checked Then  '维护
                intAPIKind = intAPIKind Or DB_APIKIND_TYPE_FUH
            End If

            newr.Item("APIKind") = intAPIKind   '岗位
            newr.Item("APIContact") = Trim$(CString(cfgPerson.Item(e.Row, 3), ""))
            newr.Item("APIDescribe") = Trim$(CString(cfgPerson.Item(e.Row, 4), ""))

            m_dsPersonInfo.Tables("PER_ALLPersonalInf").Rows.Add(newr)
            newr = Nothing
            ' Repainting fills in the row number for the new person.
            Call ShowDBPersonInf()
        Else

            ' Looks up the person by the UID held in column 1.
            r = m_dsPersonInfo.Tables("PER_ALLPersonalInf").Rows.Find(cfgPerson.Item(e.Row, 1))

            ' Blanking the name of a stored person deletes them; the grid row is cleared but keeps
            ' its place until the next repaint.
            If Trim$(cfgPerson.Item(e.Row, 2)) = "" Then
                '删除此空行
                r.Delete()
                cfgPerson.Item(e.Row, 0) = Nothing
                cfgPerson.Item(e.Row, 1) = Nothing
                cfgPerson.SetCellCheck(e.Row, 5, CheckEnum.Unchecked)
                cfgPerson.SetCellCheck(e.Row, 6, CheckEnum.Unchecked)
                cfgPerson.SetData(e.Row, 3, Nothing)
                cfgPerson.SetData(e.Row, 4, Nothing)
            Else
                '加唯一性的判断
                If cfgPerson.Col = 2 Then
                    ' Only a changed name is tested, so re-entering the same name passes; a clash
                    ' puts back the stored name and leaves the DataRow untouched.
                    If Trim$(cfgPerson.Item(e.Row, 2)) <> Trim$(CString(r.Item("APIName"), "")) AndAlso IsPersonNameExist(Trim$(cfgPerson.Item(e.Row, 2))) = True Then
                        MsgBox(USWAR_PERNM_HAS_EXISTED, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                        cfgPerson.Item(e.Row, 2) = r.Item("APIName")
                        Exit Sub
                    End If
                End If


                ' Every field is copied from the grid on each edit, whichever cell changed;
                ' unchecking a box clears its bit because the kind starts again from 0.
                r.Item("APIName") = Trim$(cfgPerson.Item(e.Row, 2)) '人员名称

                If cfgPerson.GetCellCheck(e.Row, 5) = CheckEnum.Checked Then  '评估
                    intAPIKind = intAPIKind Or DB_APIKIND_TYPE_EVA
                End If
                If cfgPerson.GetCellCheck(e.Row, 6) = CheckEnum.Checked Then  '填表
                    intAPIKind = intAPIKind Or DB_APIKIND_TYPE_FIL
                End If
                If cfgPerson.GetCellCheck(e.Row, 7) = CheckEnum.Checked Then  '维护
                    intAPIKind = intAPIKind Or DB_APIKIND_TYPE_FUH
                End If

                r.Item("APIKind") = intAPIKind   '岗位
                r.Item("APIContact") = Trim$(CString(cfgPerson.Item(e.Row, 3), ""))
                r.Item("APIDescribe") = Trim$(CString(cfgPerson.Item(e.Row, 4), ""))
            End If

        End If


    End Sub

    '键盘时间项函数
    Private Sub cfgPerson_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgPerson.KeyDown

        ' Delete and Backspace both clear the current cell.
        If e.KeyCode = Windows.Forms.Keys.Delete Or e.KeyCode = Windows.Forms.Keys.Back Then
            Call FGrid_DelData()
        End If

    End Sub
    Private Sub FGrid_DelData()
        cfgPerson.Select(cfgPerson.Row, cfgPerson.Col, cfgPerson.RowSel, cfgPerson.ColSel)
        Dim defaultRowID As Integer = cfgPerson.Row
        Dim defaultColID As Integer = cfgPerson.Col
        ' Only the cursor cell (Row, Col) is cleared, even when a range is selected.
        cfgPerson.Item(defaultRowID, defaultColID) = Nothing
        ' AfterEdit is called by hand because clearing a cell from code is not a user edit;
        ' columns 0 and 1 are cleared in the grid only. Clearing the name of a stored person this
        ' way deletes that person.
        If defaultColID > 1 Then
            Call cfgPerson_AfterEdit(cfgPerson, New C1.Win.C1FlexGrid.RowColEventArgs(defaultRowID, defaultColID))
        End If
    End Sub


End Class
