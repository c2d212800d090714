' Edits the list of other project files attached to the current project as group members, and
' copies their figures into the current project's group table. On load, InitializeGroupData reads
' INF_GroupInf and the group table from G_ProjectFileName. InitializeFilialeData then scans the
' data directory for .zpg files built from the same template and caches each file's TBReckonMode 2
' and 5 tables in G_DataSetFilialeT2 and G_DataSetFilialeT5 under the project GUID, and
' FillcfgFilialeList mirrors INF_GroupInf into the grid. Grid edits reach INF_GroupInf only
' through cfgFilialeList_CellChanged, which uses the hidden column 7 as the row key. SaveData
' writes INF_GroupInf back and UpdateGroupData writes linked values into the group table, while
' m_DataLoadFlag and m_intCellChangeCause keep grid changes made by code from being handled as
' user edits.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Public Class frmGroupSet
    Inherits FrmMdiChild

    '常量定义
    Private Const TITLE_FORM = "集团公司数据以及分析"

    ''' <summary>
    ''' Button identifiers registered with AddMenuBtn in InitializeGroupForm and dispatched on in
    ''' frmChild_Button_Click; both places must use the same values.
    ''' </summary>
    Private Const BTN_ADD = 1
    Private Const BTN_DELETE = 2
    Private Const BTN_SAVE = 3
    Private Const BTN_ANALYSIS = 4
    Private Const BTN_UPDATE = 5
    Private Const BTN_HELP = 6

    ''' <summary>
    ''' Row number matched against COSRowNo in UpdateGroupData to pick the one row of a member
    ''' project's T2 table whose value field is read.
    ''' </summary>
    Private Const DAT_FILIALE_DATAROW = 66
    Private Const DAT_FILIALE_TBNAME = "表2"
    Private Const DAT_FILIALE_ROW = 66
    Private Const DAT_FILIALE_FLD = "评估值"

    Private Const GRID_FLD_LIST0 = "序号"
    Private Const GRID_FLD_LIST1 = "子项目名称"
    Private Const GRID_FLD_LIST2 = "投资比例%"
    Private Const GRID_FLD_LIST3 = "重复净资产"
    Private Const GRID_FLD_LIST4 = "评估方法"
    Private Const GRID_FLD_LIST5 = "数据联动"
    Private Const GRID_FLD_LIST6 = "说明"
    ''' <summary>
    ''' Eight grid columns: 0 to 6 are shown, and column 7 has width 0 and holds the GIIndex of the
    ''' INF_GroupInf row that the grid row displays.
    ''' </summary>
    Private Const GRID_FLD_COUNT = 8

    Private Const MSG_ERR_GETFILIALEDATA = "无法获得子公司信息和数据！"
    Private Const MSG_ERR_NOSUCH_FILIALE = "输入的子项目名称为无效名称，请重新输入！"
    Private Const MSG_ERR_EXIST_FILIALE = "该子项目名称已经在列表中，请重新选择！"
    Private Const MSG_INF_GROUPFLAG = "本公司以及所有子公司的集团标记都未设置，无法进行分析！"
    ''' <summary>
    ''' Text written to the group table's 备注 column by UpdateGroupData, where {0} is the member
    ''' project name and {1} is the method name chosen from GIEvaluateType.
    ''' </summary>
    Private Const MSG_CONTEXT_STRING = "{0} 子公司按照{1}核算"
    Private Const WARNING_NO_PRINTER As String = "检测到当前系统未安装打印机，请先安装打印机"

    '变量定义
    Private m_GroupItem() As basGlobalVar.StructGroupItem
    ''' <summary>
    ''' Name of the first TableInf entry with TBReckonMode=1 in the current project. It is empty
    ''' when there is no such entry, and then no group data is loaded and UpdateGroupData does
    ''' nothing.
    ''' </summary>
    Private m_GroupTableName As String
    ''' <summary>
    ''' Field names in the group table, each found through FieldInf by an FDAnalysisUsed code.
    ''' UpdateGroupData writes the member name into the first field and the scaled member value into
    ''' the second.
    ''' </summary>
    Private m_GroupKMFldName As String
    Private m_GroupPGFldName As String
    ''' <summary>
    ''' Pipe-separated names of all loaded projects except the current one, built once in
    ''' InitializeGroupForm. AddRow refuses to add a row when it is empty.
    ''' </summary>
    Private m_FilialeList As String
    ''' <summary>
    ''' Pipe-separated choices for column 4, listed in the order that maps to GIEvaluateType 0, 1
    ''' and 2.
    ''' </summary>
    Private m_MethodList As String
    ''' <summary>
    ''' Set to 1 while code writes into the grid, so that cfgFilialeList_CellChanged ignores those
    ''' writes. At 0 a cell change counts as a user edit.
    ''' </summary>
    Private m_DataLoadFlag As Integer
    ''' <summary>
    ''' TEUID of the current project's template. InitializeFilialeData keeps only project files
    ''' whose TemplateInf carries the same value.
    ''' </summary>
    Private m_CurrentTemplateID As System.Guid
    ''' <summary>
    ''' Highest GIIndex handed out so far; AddRow gives each new row this value plus one as its key.
    ''' </summary>
    Private m_MaxIndex As Integer
    ''' <summary>
    ''' Set to 1 during load and to 2 while a toolbar command runs. SetFGCombolist rebuilds the name
    ''' dropdown only when it is 0.
    ''' </summary>
    Private m_intCellChangeCause As Integer

    ''' <summary>
    ''' The calls here must run in order. The datasets must exist before InitializeGroupData fills
    ''' G_DataSetGroup. InitializeFilialeData needs m_CurrentTemplateID and INF_GroupInf from that
    ''' step to set GroupAddFlag. InitializeGroupForm needs G_FilialeProject from
    ''' InitializeFilialeData to build the name list.
    ''' </summary>
    Private Sub frmChild_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' New datasets are created on every load and replace any held in these module-level
        ' variables.
        G_DataSetGroup = New System.Data.DataSet
        G_DataSetFilialeT2 = New System.Data.DataSet
        G_DataSetFilialeT5 = New System.Data.DataSet
        m_GroupTableName = ""
        m_GroupKMFldName = ""
        m_GroupPGFldName = ""
        ' Leaves one empty entry in m_GroupItem when InitializeGroupData finds no group data.
        ReDim m_GroupItem(0)
        ' Keeps SetFGCombolist idle while the form and grid are being built; the value returns to
        ' 0 near the end of the load.
        m_intCellChangeCause = 1
        Call InitializeGroupData()
        ' Marks the freshly loaded rows as unchanged, so HasChanges in the closing and analysis
        ' paths reports only edits made after loading.
        G_DataSetGroup.AcceptChanges()
        Call InitializeFilialeData()

        m_MaxIndex = 0

        If Not G_DataSetGroup.Tables("INF_GroupInf") Is Nothing AndAlso G_DataSetGroup.Tables("INF_GroupInf").Rows.Count > 0 Then
            ' Takes the GIIndex of the last row, which assumes the row with the largest key comes
            ' back last. With keys 1, 2 and 5 in that order, m_MaxIndex becomes 5 and the next
            ' added row gets 6.
            m_MaxIndex = CInt(G_DataSetGroup.Tables("INF_GroupInf").Rows(G_DataSetGroup.Tables("INF_GroupInf").Rows.Count - 1).Item("GIIndex"))
        End If

        Call InitializeGroupForm()
        cfgFilialeList.AllowAddNew = False
        cfgFilialeList.Cols(0).AllowEditing = False
        cfgFilialeList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.RowsUniform
        cfgFilialeList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.WindowState = FormWindowState.Maximized
        ' Filled after InitializeGroupForm so that the columns and their types exist before values
        ' are written.
        Call FillcfgFilialeList()
        ' Clearing the flag first lets the following call actually build the dropdown for the cell
        ' that is current after loading.
        m_intCellChangeCause = 0
        Call SetFGCombolist()
    End Sub

    ''' <summary>
    ''' Runs one toolbar command. Exceptions are caught and dropped, so a failing command shows
    ''' nothing unless the called method shows its own message.
    ''' </summary>
    Private Sub frmChild_Button_Click(ByVal intClick As Integer) Handles Me.Button_Click
        Dim objFrmOutputRptGroup As frmRptGroup

        Try
            ' Blocks SetFGCombolist while the commands below rebuild the grid, since a rebuild can
            ' move the current cell.
            m_intCellChangeCause = 2

            Select Case intClick
                Case BTN_ADD
                    ' The data row is added first and the whole grid is then rebuilt from
                    ' INF_GroupInf, so the new row appears in the grid with a blank name.
                    Call AddRow(cfgFilialeList.Rows.Count)
                    Call FillcfgFilialeList()
                Case BTN_DELETE
                    ' Row and RowSel are the two ends of the selection, and row 0 is the header,
                    ' which is never deleted. The range is passed low end first, so a selection
                    ' from row 4 back to row 2 becomes DelRow(2, 4).
                    If cfgFilialeList.Row > 0 And cfgFilialeList.RowSel > 0 Then
                        If cfgFilialeList.Row <= cfgFilialeList.RowSel Then
                            Call DelRow(cfgFilialeList.Row, cfgFilialeList.RowSel)
                        Else
                            Call DelRow(cfgFilialeList.RowSel, cfgFilialeList.Row)
                        End If
                        Call FillcfgFilialeList()
                    End If
                Case BTN_SAVE
                    Call SaveData()
                Case BTN_ANALYSIS
                    ' HasChanges covers every table in G_DataSetGroup, so pending changes in the
                    ' group table also raise this prompt.
                    Select Case G_DataSetGroup.HasChanges()
                        Case True
                            ' Only Yes saves. No goes on to the analysis with the changes still
                            ' pending, and Cancel stops the analysis.
                            Select Case MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Me.Text)
                                Case MsgBoxResult.Yes
                                    Call SaveData()
                                Case MsgBoxResult.Cancel
                                    m_intCellChangeCause = 0
                                    Exit Sub
                            End Select
                    End Select

                    '检查是否安装打印机
                    If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                        MessageBox.Show(WARNING_NO_PRINTER, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        ' The analysis form opens only if each of the T2 and T5 datasets holds at
                        ' least one cached member table; otherwise the user gets the group-mark
                        ' message.
                        If G_DataSetFilialeT2.Tables.Count > 0 And G_DataSetFilialeT5.Tables.Count > 0 Then
                            Dim objMainFrom As frmMain
                            objMainFrom = Me.MdiParent
                            ' Opens the analysis through the MDI parent's CreateChildForm and
                            ' passes this form's Tag.
                            objMainFrom.CreateChildForm(21, Me.Tag, 0, 0, 0, False, False, True)
                        Else
                            MsgBox(MSG_INF_GROUPFLAG, MsgBoxStyle.OKOnly, Me.Text)
                        End If
                    End If


                Case BTN_UPDATE
                    Call UpdateGroupData()
                Case BTN_HELP
            End Select
            m_intCellChangeCause = 0

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Releases the module-level datasets once the form has closed and sets each of them to
    ''' Nothing.
    ''' </summary>
    Private Sub frmChild_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If Not G_DataSetGroup Is Nothing Then
            G_DataSetGroup.Dispose()
            G_DataSetGroup = Nothing
        End If

        If Not G_DataSetFilialeT2 Is Nothing Then
            G_DataSetFilialeT2.Dispose()
            G_DataSetFilialeT2 = Nothing
        End If

        If Not G_DataSetFilialeT5 Is Nothing Then
            G_DataSetFilialeT5.Dispose()
            G_DataSetFilialeT5 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Before closing, offers to save pending changes. Yes saves and may keep the form open, No
    ''' discards the edits, and Cancel keeps the form open.
    ''' </summary>
    Private Sub frmChild_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        e.Cancel = False
        If G_DataSetGroup.HasChanges() Then
            Select Case MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Me.Text)
                Case MsgBoxResult.Yes
                    Call SaveData()
                    ' SaveData accepts changes only after SavePrj succeeds, so changes still
                    ' pending here mean the save failed, and closing is cancelled. With no project
                    ' file name nothing is saved and the form closes.
                    If G_ProjectFileName <> "" AndAlso Not G_DataSetGroup.Tables("INF_GroupInf").GetChanges Is Nothing Then
                        e.Cancel = True
                    End If
                Case MsgBoxResult.No
                    ' RejectChanges acts on the whole dataset, so every table returns to its last
                    ' accepted state.
                    G_DataSetGroup.RejectChanges()
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub cfgFilialeList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgFilialeList.KeyDown
        If e.KeyCode = Keys.Delete Then
        End If
    End Sub

    ''' <summary>
    ''' Copies one user edit from the grid into the matching INF_GroupInf row. The row is found by
    ''' Rows.Find with the GIIndex stored in hidden column 7, which relies on GIIndex being the
    ''' table's primary key. If no row matches, the edit is not stored, and errors are swallowed.
    ''' </summary>
    Private Sub cfgFilialeList_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgFilialeList.CellChanged
        Dim rowGroupinf As System.Data.DataRow
        Dim intFilialeIndex As Integer
        Dim strFilialeGuid As String
        Dim strMethodName As String
        Dim guidTemp As System.Guid
        Dim intRowCounter As Integer
        Dim intColCounter As Integer

        Try
            ' Writes made by FillcfgFilialeList, and this handler's own cell clearing, also raise
            ' CellChanged; the flag turns those into no-ops.
            If m_DataLoadFlag = 0 Then
                If e.Row > 0 Then
                    rowGroupinf = G_DataSetGroup.Tables("INF_GroupInf").Rows.Find(cfgFilialeList.Item(e.Row, 7))
                    If Not rowGroupinf Is Nothing Then

                        Select Case e.Col
                            Case 0
                                Exit Sub
                            Case 1
                                strFilialeGuid = ""
                                ' Looks the typed name up among all loaded projects. The loop does
                                ' not stop early, so when two projects share a name, the GUID of
                                ' the last one is used.
                                For intFilialeIndex = 0 To G_FilialeProject.Length - 1
                                    If G_FilialeProject(intFilialeIndex).ProjectName = Trim(cfgFilialeList.Item(e.Row, e.Col)) Then
                                        strFilialeGuid = G_FilialeProject(intFilialeIndex).ProjectGuid.ToString
                                    End If
                                Next intFilialeIndex

                                If strFilialeGuid = "" Then
                                    MsgBox(MSG_ERR_NOSUCH_FILIALE, MsgBoxStyle.OKOnly, Me.Text)
                                    ' The cell is cleared with the flag raised so that clearing it
                                    ' does not run this handler again. The data row keeps whatever
                                    ' PIUID it held before.
                                    m_DataLoadFlag = 1
                                    cfgFilialeList.Item(e.Row, e.Col) = ""
                                    m_DataLoadFlag = 0
                                    Exit Sub
                                End If

                                ' Rejects a name that any other grid row already holds; names are
                                ' compared after trimming.
                                For intRowCounter = 1 To cfgFilialeList.Rows.Count - 1
                                    If intRowCounter <> e.Row And Trim(cfgFilialeList.Item(intRowCounter, e.Col)) = Trim(cfgFilialeList.Item(e.Row, e.Col)) Then
                                        MsgBox(MSG_ERR_EXIST_FILIALE, MsgBoxStyle.OKOnly, Me.Text)
                                        m_DataLoadFlag = 1
                                        cfgFilialeList.Item(e.Row, e.Col) = ""
                                        m_DataLoadFlag = 0
                                        Exit Sub
                                    End If
                                Next intRowCounter

                                ' The member link is stored only at this point, so a row's PIUID
                                ' stays DBNull until a valid and unique name has been picked.
                                rowGroupinf.Item("PIUID") = New Guid(strFilialeGuid)
                            Case 2
                                ' Val reads the leading number of the text, so "12.5%" is stored
                                ' as 12.5 and text with no leading digits as 0. Column 3 is
                                ' handled the same way.
                                rowGroupinf.Item("GIProportion") = Val(cfgFilialeList.Item(e.Row, e.Col))
                            Case 3
                                rowGroupinf.Item("GIOverlap") = Val(cfgFilialeList.Item(e.Row, e.Col))
                            Case 4
                                strMethodName = Trim(cfgFilialeList.Item(e.Row, e.Col))
                                ' Maps the dropdown text to GIEvaluateType 0, 1 or 2, in the same
                                ' order as m_MethodList. Any other text leaves the stored value
                                ' unchanged.
                                If strMethodName = "成本法" Then
                                    rowGroupinf.Item("GIEvaluateType") = 0
                                ElseIf strMethodName = "权益法" Then
                                    rowGroupinf.Item("GIEvaluateType") = 1
                                ElseIf strMethodName = "现场勘察法" Then
                                    rowGroupinf.Item("GIEvaluateType") = 2
                                End If

                            Case 5
                                ' The checkbox is stored as the Boolean GILinkageFlag, which
                                ' decides whether UpdateGroupData copies this member's value.
                                If cfgFilialeList.GetCellCheck(e.Row, e.Col) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                                    rowGroupinf.Item("GILinkageFlag") = True
                                Else
                                    rowGroupinf.Item("GILinkageFlag") = False
                                End If
                            Case 6
                                rowGroupinf.Item("GIContext") = Trim(cfgFilialeList.Item(e.Row, e.Col))
                        End Select
                    End If

                End If
            End If

        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the name dropdown whenever the current cell changes, so it reflects names picked in
    ''' other rows.
    ''' </summary>
    Private Sub cfgFilialeList_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgFilialeList.EnterCell
        Call SetFGCombolist()
    End Sub

    ''' <summary>
    ''' Sets up the grid for GRID_FLD_COUNT columns, giving each column its header, cell type and
    ''' width. When the grid is wider than 600, widths are shares of the grid width that sum to
    ''' 100%, so a width of 1000 gives 50, 200, 100, 200, 120, 80 and 250. Narrower grids get fixed
    ''' widths.
    ''' </summary>
    Private Sub SetFormLayout()
        Call Initialize(cfgFilialeList, 1, GRID_FLD_COUNT, 1, 1, 30, 0)

        If cfgFilialeList.Width > 600 Then
            Call SetColData(cfgFilialeList, 0, GRID_FLD_LIST0, CInt(cfgFilialeList.Width * 0.05), CELL_NUMBER, "", "", False, True, False)
            Call SetColData(cfgFilialeList, 1, GRID_FLD_LIST1, CInt(cfgFilialeList.Width * 0.2), CELL_COMBO, m_FilialeList, "", False, False, False)
            Call SetColData(cfgFilialeList, 2, GRID_FLD_LIST2, CInt(cfgFilialeList.Width * 0.1), CELL_DOUBLE, "", "", False, False, False)
            Call SetColData(cfgFilialeList, 3, GRID_FLD_LIST3, CInt(cfgFilialeList.Width * 0.2), CELL_DOUBLE, "", "", False, False, False)
            Call SetColData(cfgFilialeList, 4, GRID_FLD_LIST4, CInt(cfgFilialeList.Width * 0.12), CELL_COMBO, m_MethodList, "", False, False, False)
            Call SetColData(cfgFilialeList, 5, GRID_FLD_LIST5, CInt(cfgFilialeList.Width * 0.08), CELL_CHECK, "", "", False, False, False)
            Call SetColData(cfgFilialeList, 6, GRID_FLD_LIST6, CInt(cfgFilialeList.Width * 0.25), CELL_TEXTSTRING, "", "", False, False, False)
            ' Hidden key column read back by CellChanged, DelRow and FillcfgFilialeList; it must
            ' stay in the grid even at width 0.
            Call SetColData(cfgFilialeList, 7, GRID_FLD_LIST0, 0, CELL_NUMBER, "", "", False, False, False)
        Else
            Call SetColData(cfgFilialeList, 0, GRID_FLD_LIST0, 30, CELL_NUMBER, "", "", False, True, False)
            Call SetColData(cfgFilialeList, 1, GRID_FLD_LIST1, 120, CELL_COMBO, m_FilialeList, "", False, False, False)
            Call SetColData(cfgFilialeList, 2, GRID_FLD_LIST2, 60, CELL_DOUBLE, "", "", False, False, False)
            Call SetColData(cfgFilialeList, 3, GRID_FLD_LIST3, 120, CELL_DOUBLE, "", "", False, False, False)
            Call SetColData(cfgFilialeList, 4, GRID_FLD_LIST4, 72, CELL_COMBO, m_MethodList, "", False, False, False)
            Call SetColData(cfgFilialeList, 5, GRID_FLD_LIST5, 48, CELL_CHECK, "", "", False, False, False)
            Call SetColData(cfgFilialeList, 6, GRID_FLD_LIST6, 150, CELL_TEXTSTRING, "", "", False, False, False)
            Call SetColData(cfgFilialeList, 7, GRID_FLD_LIST0, 0, CELL_NUMBER, "", "", False, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets the title, registers the toolbar buttons with their BTN_ ids, builds both dropdown
    ''' lists and then lays out the grid. The layout must come last because it hands those lists to
    ''' columns 1 and 4.
    ''' </summary>
    Private Sub InitializeGroupForm()
        Me.labName.Width = 400
        Me.HeadName = TITLE_FORM
        Call AddMenuBtn("添加", True, BTN_ADD)
        Call AddMenuBtn("删除", True, BTN_DELETE)
        Call AddMenuBtn("保存", True, BTN_SAVE)
        Call AddMenuBtn("分析", True, BTN_ANALYSIS)
        Call AddMenuBtn("更新", False, BTN_UPDATE)
        cfgFilialeList.Dock = DockStyle.Fill
        ' Must run after InitializeFilialeData, because the list is built from G_FilialeProject.
        m_FilialeList = GetFilialeList()
        m_MethodList = "成本法|权益法|现场勘察法"
        ' Named style that SetFGCombolist later fetches by name and refills for the current cell
        ' in column 1. It starts out holding the full name list.
        Dim ComboList As C1.Win.C1FlexGrid.CellStyle = cfgFilialeList.Styles.Add("Combolist")
        ComboList.ComboList = m_FilialeList
        Call SetFormLayout()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Finds the current project's group table and its two special fields in the metadata of
    ''' G_DataSet. It then loads INF_GroupInf and that table from the project file into
    ''' G_DataSetGroup and collects code texts into m_GroupItem. Nothing is loaded when the table or
    ''' the name field is missing, and exceptions are swallowed at whatever point they occur.
    ''' </summary>
    Private Sub InitializeGroupData()
        Dim intCounter1 As Integer
        Dim rowTable As System.Data.DataRowView
        Dim aryNameArray As System.Collections.ArrayList
        Dim viewTemp As System.Data.DataView
        Dim strGroupTableCode As String
        Dim strMenuItemText As String
        Dim strTemp As String

        aryNameArray = New System.Collections.ArrayList
        Try
            ' Row 0 of TemplateInf in G_DataSet supplies the template ID; if that table is empty,
            ' the exception skips the rest of this method.
            m_CurrentTemplateID = G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUID")
            viewTemp = New System.Data.DataView
            strTemp = ""
            viewTemp.Table = G_DataSet.Tables("TableInf")
            ' The first table with TBReckonMode=1 is taken as the group table. Its TBUID is quoted
            ' so that it can go straight into the FieldInf filters below.
            viewTemp.RowFilter = "TBReckonMode=1"
            If viewTemp.Count > 0 Then
                m_GroupTableName = Trim(viewTemp.Item(0).Item("TBUName"))
                strTemp = "'" & GetGuidString(viewTemp.Item(0).Item("TBUID")) & "'"
            End If

            viewTemp.Table = G_DataSet.Tables("FieldInf")
            ' Within that table, the first field with FDAnalysisUsed=256 becomes the column
            ' UpdateGroupData fills with member names, and the first with 2048 becomes the value
            ' column.
            viewTemp.RowFilter = "TBUID=" & strTemp & " AND FDAnalysisUsed=256"
            If viewTemp.Count > 0 Then
                m_GroupKMFldName = Trim(viewTemp.Item(0).Item("FDName"))
            End If

            viewTemp.RowFilter = "TBUID=" & strTemp & " AND FDAnalysisUsed=2048"

            If viewTemp.Count > 0 Then
                m_GroupPGFldName = Trim(viewTemp.Item(0).Item("FDName"))
            End If

            viewTemp = Nothing

            If m_GroupTableName <> "" And m_GroupKMFldName <> "" Then
                aryNameArray.Clear()
                aryNameArray.Add("INF_GroupInf")
                aryNameArray.Add(m_GroupTableName)

                ' Clear and Reset empty the dataset and drop its tables and schema, so
                ' GetTableData fills it from scratch.
                G_DataSetGroup.Clear()
                G_DataSetGroup.Reset()

                ' GetTableData reports failure with any non-zero result.
                If GetTableData(G_ProjectFileName, G_DataSetGroup, aryNameArray) <> 0 Then
                    aryNameArray = Nothing
                    MsgBox(MSG_ERR_GETFILIALEDATA, MsgBoxStyle.OKOnly, Me.Text)
                    Exit Sub
                End If

                strMenuItemText = ""
                intCounter1 = 0
                viewTemp = New DataView(G_DataSetGroup.Tables(m_GroupTableName))
                For Each rowTable In viewTemp
                    strGroupTableCode = Trim(rowTable.Item(m_GroupKMFldName))

                    ' An entry is added only when its code text does not already occur in the
                    ' pipe-joined string of earlier codes, so a repeated code keeps the COSRowID
                    ' of its first row.
                    If strMenuItemText.IndexOf(strGroupTableCode) = -1 Then
                        ReDim Preserve m_GroupItem(intCounter1)
                        m_GroupItem(intCounter1).RowGuid = rowTable.Item("COSRowID")
                        m_GroupItem(intCounter1).ItemText = strGroupTableCode
                        strMenuItemText = strMenuItemText & "|" & strGroupTableCode
                        intCounter1 = intCounter1 + 1
                    End If
                Next rowTable
            End If


            aryNameArray = Nothing
            Exit Sub
        Catch ex As System.Exception
        Finally
            If Not viewTemp Is Nothing Then viewTemp = Nothing
            If Not aryNameArray Is Nothing Then aryNameArray = Nothing
        End Try



    End Sub

    ''' <summary>
    ''' Scans the .zpg files of the system data directory and registers each file built from the
    ''' current template in G_FilialeProject. For each accepted file it records the project's name,
    ''' client, evaluation mode and GroupAddFlag, plus the names of its TBReckonMode 2 and 5 tables
    ''' and their special fields. It then copies those two tables into G_DataSetFilialeT2 and
    ''' G_DataSetFilialeT5 under the project's GUID string. If the current project's own file is
    ''' found, it is included and flagged -1, and any error ends the scan silently.
    ''' </summary>
    Private Sub InitializeFilialeData()
        Dim arrTemp As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim dataSetTemp As System.Data.DataSet
        Dim dataViewTemp As System.Data.DataView
        Dim dataTableResult As System.Data.DataTable
        Dim viewTemp As System.Data.DataView
        Dim viewRowTemp As System.Data.DataRowView

        Dim intI As Integer
        Dim strDirectoryFiles() As String
        Dim strProjectFileName As String

        Dim strFilialeT2GUID As String
        Dim strFilialeT5GUID As String
        Dim dblTemp As Double

        Try
            ' GetFiles without a search option looks only at the top level of the directory.
            strDirectoryFiles = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
            G_DataSetFilialeT2.Clear()
            G_DataSetFilialeT2.Reset()
            G_DataSetFilialeT5.Clear()
            G_DataSetFilialeT5.Reset()

            intI = 0
            ' One scratch dataset is reused for every file and is cleared and reset before each
            ' load.
            dataSetTemp = New System.Data.DataSet
            viewTemp = New System.Data.DataView

            For Each strProjectFileName In strDirectoryFiles
                arrTemp.Clear()
                arrTemp.Add("TemplateInf")
                arrTemp.Add("INF_ProjectInf")
                arrTemp.Add("TableInf")
                arrTemp.Add("FieldInf")


                dataSetTemp.Clear()
                dataSetTemp.Reset()
                If GetTableData(strProjectFileName, dataSetTemp, arrTemp) = 0 Then
                    If Not dataSetTemp Is Nothing Then
                        ' Files built from another template are skipped.
                        If dataSetTemp.Tables("TemplateInf").Rows(0).Item("TEUID").Equals(m_CurrentTemplateID) Then

                            strFilialeT2GUID = ""
                            strFilialeT2GUID = dataSetTemp.Tables("INF_ProjectInf").Rows(0).Item("PIUID").ToString
                            strFilialeT5GUID = strFilialeT2GUID
                            ' Skips a project whose GUID string already names a table in either
                            ' cached dataset.
                            If G_DataSetFilialeT2.Tables.IndexOf(strFilialeT2GUID) = -1 And G_DataSetFilialeT5.Tables.IndexOf(strFilialeT5GUID) = -1 Then

                                ' intI advances only for accepted files, so G_FilialeProject holds
                                ' no gaps.
                                ReDim Preserve G_FilialeProject(intI)
                                G_FilialeProject(intI).ProjectFileName = strProjectFileName
                                G_FilialeProject(intI).GroupAddFlag = 0
                                If dataSetTemp.Tables("INF_ProjectInf").Rows.Count > 0 Then
                                    With G_FilialeProject(intI)
                                        .ProjectGuid = dataSetTemp.Tables("INF_ProjectInf").Rows(0).Item("PIUID")
                                    End With
                                    G_FilialeProject(intI).ProjectName = Trim(dataSetTemp.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"))
                                    If Not dataSetTemp.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution") Is DBNull.Value Then
                                        G_FilialeProject(intI).ProjectClient = Trim(dataSetTemp.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution"))
                                    End If
                                    If Not dataSetTemp.Tables("INF_ProjectInf").Rows(0).Item("PIEvaluateMode") Is DBNull.Value Then
                                        ' Values 0, 1 and 2 become the three method names; any
                                        ' other value sets no name.
                                        dblTemp = Val(dataSetTemp.Tables("INF_ProjectInf").Rows(0).Item("PIEvaluateMode"))
                                        If dblTemp = 0 Then
                                            G_FilialeProject(intI).ProjectEvaluateMode = "成本法"
                                        ElseIf dblTemp = 1 Then
                                            G_FilialeProject(intI).ProjectEvaluateMode = "收益法"
                                        ElseIf dblTemp = 2 Then
                                            G_FilialeProject(intI).ProjectEvaluateMode = "市场法"
                                        End If
                                    End If

                                    ' GroupAddFlag becomes the GIIndex of the INF_GroupInf row
                                    ' that already links this project, or 0 when no row does.
                                    ' SaveData recomputes it the same way after each save.
                                    dataViewTemp = New System.Data.DataView(G_DataSetGroup.Tables("INF_GroupInf"))
                                    dataViewTemp.RowFilter = "PIUID='" & G_FilialeProject(intI).ProjectGuid.ToString & "'"
                                    If dataViewTemp.Count <= 0 Then
                                        G_FilialeProject(intI).GroupAddFlag = 0
                                    Else
                                        G_FilialeProject(intI).GroupAddFlag = dataViewTemp.Item(0).Item("GIIndex")
                                    End If

                                    ' -1 marks the current project itself, which DelRow leaves
                                    ' alone because it only resets positive flags.
                                    If G_FilialeProject(intI).ProjectGuid.Equals(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIUID")) Then
                                        G_FilialeProject(intI).GroupAddFlag = -1
                                    End If
                                    dataViewTemp = Nothing
                                End If

                                ' The first table with TBReckonMode 2 and the first with 5 are the
                                ' two tables copied below, and their quoted TBUIDs feed the
                                ' FieldInf filters.
                                viewTemp.Table = dataSetTemp.Tables("TableInf")
                                viewTemp.RowFilter = "TBReckonMode=2"
                                strFilialeT2GUID = ""
                                strFilialeT5GUID = ""
                                If viewTemp.Count > 0 Then
                                    G_FilialeProject(intI).ProjectT2Name = Trim(viewTemp.Item(0).Item("TBUName"))
                                    strFilialeT2GUID = "'" & GetGuidString(viewTemp.Item(0).Item("TBUID")) & "'"
                                End If

                                viewTemp.RowFilter = "TBReckonMode=5"
                                If viewTemp.Count > 0 Then
                                    G_FilialeProject(intI).ProjectT5Name = Trim(viewTemp.Item(0).Item("TBUName"))
                                    strFilialeT5GUID = "'" & GetGuidString(viewTemp.Item(0).Item("TBUID")) & "'"
                                End If

                                ' Each field name comes from the first FieldInf row in that table
                                ' with the given FDAnalysisUsed code; a code with no match leaves
                                ' its name unset.
                                viewTemp.Table = dataSetTemp.Tables("FieldInf")

                                If strFilialeT2GUID <> "" Then
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT2GUID & " AND FDAnalysisUsed=256"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT2KMFldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT2GUID & " AND FDAnalysisUsed=512"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT2ZMFldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT2GUID & " AND FDAnalysisUsed=1024"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT2TZZMFldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT2GUID & " AND FDAnalysisUsed=2048"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT2PGFldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                End If

                                If strFilialeT5GUID <> "" Then
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT5GUID & " AND FDAnalysisUsed=256"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT5KMFldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT5GUID & " AND FDAnalysisUsed=513"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT5ZM1FldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT5GUID & " AND FDAnalysisUsed=514"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT5ZM2FldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT5GUID & " AND FDAnalysisUsed=2049"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT5PG1FldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                    viewTemp.RowFilter = "TBUID=" & strFilialeT5GUID & " AND FDAnalysisUsed=2050"
                                    If viewTemp.Count > 0 Then
                                        G_FilialeProject(intI).ProjectT5PG2FldName = Trim(viewTemp.Item(0).Item("FDName"))
                                    End If
                                End If

                                ' The scratch dataset is emptied again and then reloaded with only
                                ' the two data tables.
                                dataSetTemp.Clear()
                                dataSetTemp.Reset()
                                arrTemp.Clear()

                                If G_FilialeProject(intI).ProjectT2Name <> "" Then arrTemp.Add(G_FilialeProject(intI).ProjectT2Name)
                                If G_FilialeProject(intI).ProjectT5Name <> "" Then arrTemp.Add(G_FilialeProject(intI).ProjectT5Name)

                                ' The load is skipped when neither table was found.
                                If arrTemp.Count > 0 And GetTableData(strProjectFileName, dataSetTemp, arrTemp) = 0 Then

                                    If G_FilialeProject(intI).ProjectT2Name <> "" Then
                                        dataTableResult = dataSetTemp.Tables(G_FilialeProject(intI).ProjectT2Name).Copy
                                        ' Each copy is renamed to the project GUID string so that
                                        ' UpdateGroupData can find a member's table from its
                                        ' PIUID. If a table of that name is already cached, the
                                        ' copy is dropped.
                                        dataTableResult.TableName = GetGuidString(G_FilialeProject(intI).ProjectGuid)
                                        If G_DataSetFilialeT2.Tables.IndexOf(dataTableResult.TableName) < 0 Then
                                            G_DataSetFilialeT2.Tables.Add(dataTableResult)
                                        End If
                                    End If

                                    If G_FilialeProject(intI).ProjectT5Name <> "" Then
                                        dataTableResult = dataSetTemp.Tables(G_FilialeProject(intI).ProjectT5Name).Copy
                                        dataTableResult.TableName = GetGuidString(G_FilialeProject(intI).ProjectGuid)
                                        If G_DataSetFilialeT5.Tables.IndexOf(dataTableResult.TableName) < 0 Then
                                            G_DataSetFilialeT5.Tables.Add(dataTableResult)
                                        End If
                                    End If

                                End If
                                ' Counted inside the duplicate check, so a skipped file reuses the
                                ' same slot.
                                intI = intI + 1
                            End If
                        End If
                    End If
                End If
            Next strProjectFileName

            dataSetTemp = Nothing
            arrTemp = Nothing
            Exit Sub

        Catch ex As System.Exception
        Finally
            If Not viewTemp Is Nothing Then viewTemp = Nothing
            If Not dataSetTemp Is Nothing Then dataSetTemp = Nothing
            If Not arrTemp Is Nothing Then arrTemp = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Joins the names of all G_FilialeProject entries except the current project with "|", the
    ''' C1FlexGrid combo list format. With projects A (current), B and C it returns "B|C". With only
    ''' the current project it returns "", which blocks AddRow.
    ''' </summary>
    Private Function GetFilialeList() As String
        Dim intCounter As Integer
        Dim strTemp As String

        strTemp = ""
        For intCounter = 0 To G_FilialeProject.Length - 1
            If Not G_FilialeProject(intCounter).ProjectGuid.Equals(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIUID")) Then
                If strTemp = "" Then
                    strTemp = G_FilialeProject(intCounter).ProjectName
                Else
                    strTemp = strTemp & "|" & G_FilialeProject(intCounter).ProjectName
                End If
            End If

        Next intCounter

        GetFilialeList = strTemp

    End Function

    ''' <summary>
    ''' Joins the m_GroupItem texts with "|" in array order, so items X and Y give "X|Y".
    ''' </summary>
    Private Function GetGroupItemList() As String
        Dim intCounter As Integer
        Dim strTemp As String

        strTemp = ""
        For intCounter = 0 To m_GroupItem.Length - 1
            If strTemp = "" Then
                strTemp = m_GroupItem(intCounter).ItemText
            Else
                strTemp = strTemp & "|" & m_GroupItem(intCounter).ItemText
            End If

        Next intCounter

        GetGroupItemList = strTemp
    End Function

    ''' <summary>
    ''' Rebuilds the grid from INF_GroupInf. All data rows are removed, and one grid row is created
    ''' for each table row not marked Deleted and filled in table order, with a running number in
    ''' column 0 and the row's GIIndex in column 7. With rows keyed 3 (deleted), 5 and 8, the grid
    ''' shows rows 1 and 2 holding keys 5 and 8. m_DataLoadFlag stays raised meanwhile, so
    ''' CellChanged ignores these writes.
    ''' </summary>
    Private Sub FillcfgFilialeList()
        Dim rowGroupinf As System.Data.DataRow
        Dim intRowCounter As Integer
        Dim intRowCounter1 As Integer
        Dim intFillRowCounter As Integer
        Dim dblTemp As Double
        Dim intFilialeCounter As Integer

        Try
            ' Removing rows from the bottom up keeps the indexes of the rows still to be removed
            ' valid.
            If cfgFilialeList.Rows.Count > 1 Then
                For intRowCounter1 = cfgFilialeList.Rows.Count - 1 To 1 Step -1
                    cfgFilialeList.RemoveItem(intRowCounter1)
                Next intRowCounter1
            End If

            If G_DataSetGroup.Tables("INF_GroupInf").Rows.Count > 0 Then
                m_DataLoadFlag = 1
                ' When INF_GroupInf has no rows this block is skipped, and only the header row
                ' left by the removal above remains.
                cfgFilialeList.Rows.Count = 1
                For intRowCounter = 0 To G_DataSetGroup.Tables("INF_GroupInf").Rows.Count - 1
                    If G_DataSetGroup.Tables("INF_GroupInf").Rows(intRowCounter).RowState <> DataRowState.Deleted Then
                        cfgFilialeList.Rows.Count = cfgFilialeList.Rows.Count + 1
                    End If
                Next intRowCounter

                intFillRowCounter = 0
                For Each rowGroupinf In G_DataSetGroup.Tables("INF_GroupInf").Rows
                    If rowGroupinf.RowState <> DataRowState.Deleted Then
                        intFillRowCounter = intFillRowCounter + 1

                        cfgFilialeList.Item(intFillRowCounter, 0) = intFillRowCounter

                        ' A row with no PIUID, such as one just added, shows a blank name, and so
                        ' does a PIUID that matches no loaded project.
                        If Not rowGroupinf.Item("PIUID") Is DBNull.Value Then
                            cfgFilialeList.Item(intFillRowCounter, 1) = ""
                            For intFilialeCounter = 0 To G_FilialeProject.Length - 1
                                If G_FilialeProject(intFilialeCounter).ProjectGuid.Equals(rowGroupinf.Item("PIUID")) Then
                                    cfgFilialeList.Item(intFillRowCounter, 1) = G_FilialeProject(intFilialeCounter).ProjectName
                                    Exit For
                                End If
                            Next intFilialeCounter
                        End If

                        If Not rowGroupinf.Item("GIProportion") Is DBNull.Value Then cfgFilialeList.Item(intFillRowCounter, 2) = rowGroupinf.Item("GIProportion")
                        If Not rowGroupinf.Item("GIOverlap") Is DBNull.Value Then cfgFilialeList.Item(intFillRowCounter, 3) = rowGroupinf.Item("GIOverlap")
                        If Not rowGroupinf.Item("GIEvaluateType") Is DBNull.Value Then
                            dblTemp = Val(rowGroupinf.Item("GIEvaluateType"))
                            If dblTemp = 0 Then
                                cfgFilialeList.Item(intFillRowCounter, 4) = "成本法"
                            ElseIf dblTemp = 1 Then
                                cfgFilialeList.Item(intFillRowCounter, 4) = "权益法"
                            ElseIf dblTemp = 2 Then
                                cfgFilialeList.Item(intFillRowCounter, 4) = "现场勘察法"
                            End If
                        End If

                        If Not rowGroupinf.Item("GILinkageFlag") Is DBNull.Value Then
                            If CType(rowGroupinf.Item("GILinkageFlag"), Boolean) Then
                                ' Only a flag that is set checks the box.
                                cfgFilialeList.SetCellCheck(intFillRowCounter, 5, C1.Win.C1FlexGrid.CheckEnum.Checked)
                            End If
                        End If

                        If Not rowGroupinf.Item("GIContext") Is DBNull.Value Then cfgFilialeList.Item(intFillRowCounter, 6) = Trim(rowGroupinf.Item("GIContext"))

                        ' Key that the other handlers use to find this row again.
                        cfgFilialeList.Item(intFillRowCounter, 7) = rowGroupinf.Item("GIIndex")
                    End If
                Next rowGroupinf

                m_DataLoadFlag = 0
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes INF_GroupInf to the project file when it has pending changes and a project file is
    ''' open, then recomputes GroupAddFlag for every loaded project. A failed SavePrj raises an
    ''' exception that is shown in a message box, and the changes stay pending.
    ''' </summary>
    Private Sub SaveData()
        Dim viewGroupFlag As System.Data.DataView
        Dim intI As Integer

        Try
            ' Does nothing when INF_GroupInf has no pending changes or no project file name is
            ' set.
            If G_DataSetGroup.Tables("INF_GroupInf").GetChanges Is Nothing = False Then
                If G_ProjectFileName <> "" Then
                    If SavePrj(G_ProjectFileName, G_DataSetGroup.Tables("INF_GroupInf")) <> 0 Then
                        Throw New Exception("保存数据失败！")
                    End If

                    ' Runs only after SavePrj succeeds; otherwise the changes stay pending.
                    ' AcceptChanges covers every table in G_DataSetGroup, including the group
                    ' table.
                    G_DataSetGroup.AcceptChanges()
                    ' After the save, each project's GroupAddFlag is set to the GIIndex of the row
                    ' that links it, or 0, and the current project is set to -1, matching
                    ' InitializeFilialeData.
                    viewGroupFlag = New DataView(G_DataSetGroup.Tables("INF_GroupInf"))

                    For intI = 0 To G_FilialeProject.Length - 1
                        viewGroupFlag.RowFilter = "PIUID='" & G_FilialeProject(intI).ProjectGuid.ToString & "'"
                        If viewGroupFlag.Count <= 0 Then
                            G_FilialeProject(intI).GroupAddFlag = 0
                        Else
                            G_FilialeProject(intI).GroupAddFlag = viewGroupFlag.Item(0).Item("GIIndex")
                        End If

                        If G_FilialeProject(intI).ProjectGuid.Equals(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIUID")) Then
                            G_FilialeProject(intI).GroupAddFlag = -1
                        End If
                    Next intI

                    viewGroupFlag = Nothing
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a blank INF_GroupInf row, which the grid shows only after FillcfgFilialeList.
    ''' Nothing is added when there is no other project to pick.
    ''' </summary>
    Private Sub AddRow(ByVal iRowNo As Integer)
        Dim rowGroupinf As System.Data.DataRow
        Try

            If m_FilialeList = "" Then
                Exit Sub
            End If

            rowGroupinf = G_DataSetGroup.Tables("INF_GroupInf").NewRow
            ' With m_MaxIndex at 5 the new row gets GIIndex 6. m_MaxIndex becomes 6 only after
            ' Rows.Add succeeds, so a failed add does not use up a key.
            rowGroupinf.Item("GIIndex") = m_MaxIndex + 1
            ' Fresh COSRowID that UpdateGroupData uses to find or create this member's row in the
            ' group table.
            rowGroupinf.Item("COSRowID") = System.Guid.NewGuid
            rowGroupinf.Item("GIProportion") = 0
            rowGroupinf.Item("GIEvaluateType") = 0
            G_DataSetGroup.Tables("INF_GroupInf").Rows.Add(rowGroupinf)
            m_MaxIndex = m_MaxIndex + 1
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the INF_GroupInf rows shown in grid rows iStartRowNo to iEndRowNo. First, each
    ''' project with a positive GroupAddFlag whose GUID is the PIUID of one of those rows has its
    ''' flag reset to 0. Then each row found by its hidden GIIndex is deleted, and grid rows whose
    ''' key is not positive are skipped.
    ''' </summary>
    Private Sub DelRow(ByVal iStartRowNo As Integer, ByVal iEndRowNo As Integer)
        Dim intI As Integer
        Dim intRowIndex As Integer
        Dim intJ As Integer
        Dim guidTemp As System.Guid

        Try
            With G_DataSetGroup.Tables("INF_GroupInf")
                For intI = 0 To G_FilialeProject.Length - 1
                    If G_FilialeProject(intI).GroupAddFlag > 0 Then
                        For intJ = iStartRowNo To iEndRowNo
                            intRowIndex = 0
                            intRowIndex = cfgFilialeList.Item(intJ, 7)
                            If intRowIndex > 0 Then
                                If Not .Rows.Find(intRowIndex).Item("PIUID") Is DBNull.Value Then
                                    guidTemp = .Rows.Find(intRowIndex).Item("PIUID")
                                    If G_FilialeProject(intI).ProjectGuid.Equals(guidTemp) Then
                                        G_FilialeProject(intI).GroupAddFlag = 0
                                        Exit For
                                    End If
                                End If
                            End If
                        Next intJ
                    End If
                Next intI

                For intJ = iStartRowNo To iEndRowNo
                    intRowIndex = 0
                    intRowIndex = cfgFilialeList.Item(intJ, 7)
                    If intRowIndex > 0 Then
                        ' Delete marks a loaded row as Deleted, which FillcfgFilialeList then
                        ' skips and which stays a pending change; a row added since the last
                        ' AcceptChanges is removed outright.
                        .Rows.Find(intRowIndex).Delete()
                    End If
                Next intJ
            End With
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles each INF_GroupInf row with the linkage flag set. It reads the member's value from
    ''' row DAT_FILIALE_DATAROW of the cached T2 table, scales it by GIProportion percent, and
    ''' writes it with the member name and a note into the group table row whose COSRowID matches
    ''' the member row, appending that row when it is missing. The group table is then passed to
    ''' SavePrj if it changed. Nothing happens without a group table, and errors are swallowed.
    ''' </summary>
    Private Sub UpdateGroupData()
        Dim rowGroupInf As System.Data.DataRowView
        Dim viewGroupInf As System.Data.DataView
        Dim viewTemp As System.Data.DataView
        Dim strContext As String
        Dim rowTemp As System.Data.DataRow
        Dim strFilialeName As String
        Dim strPGDataFieldName As String
        Dim dblPGData As Double
        Dim dblTemp As Double
        Dim rowT2Data As System.Data.DataView
        Dim intI As Integer

        Try
            If m_GroupTableName <> "" Then
                viewTemp = New System.Data.DataView
                viewTemp.Table = G_DataSetGroup.Tables(m_GroupTableName)

                viewGroupInf = New System.Data.DataView
                viewGroupInf.Table = G_DataSetGroup.Tables("INF_GroupInf")
                ' A DataView with default settings leaves out rows marked Deleted, so removed
                ' members are not copied.
                For Each rowGroupInf In viewGroupInf
                    If Not rowGroupInf.Item("GILinkageFlag") Is DBNull.Value AndAlso CType(rowGroupInf.Item("GILinkageFlag"), Boolean) Then
                        dblPGData = 0
                        strFilialeName = ""
                        strPGDataFieldName = ""
                        ' Finds the member's name and its T2 value field as recorded by
                        ' InitializeFilialeData.
                        For intI = 0 To G_FilialeProject.Length - 1
                            If G_FilialeProject(intI).ProjectGuid.Equals(rowGroupInf.Item("PIUID")) Then
                                strFilialeName = G_FilialeProject(intI).ProjectName
                                strPGDataFieldName = G_FilialeProject(intI).ProjectT2PGFldName
                                Exit For
                            End If
                        Next intI

                        If Not G_DataSetFilialeT2 Is Nothing Then
                            ' The member table is looked up by the GUID string it was renamed to
                            ' in InitializeFilialeData. The value stays 0 when the row or the
                            ' field is missing or null.
                            rowT2Data = New DataView(G_DataSetFilialeT2.Tables(GetGuidString(rowGroupInf.Item("PIUID"))))
                            rowT2Data.RowFilter = "COSRowNo=" & DAT_FILIALE_DATAROW

                            If rowT2Data.Count > 0 And strPGDataFieldName <> "" Then
                                If Not rowT2Data.Item(0).Item(strPGDataFieldName) Is DBNull.Value Then
                                    dblPGData = rowT2Data.Item(0).Item(strPGDataFieldName)
                                End If
                            End If

                        End If

                        ' Builds the note from GIEvaluateType, and an unset or unknown type leaves
                        ' it empty. Member "B" with type 1 gives "B 子公司按照权益法核算".
                        strContext = ""
                        If Not rowGroupInf.Item("GIEvaluateType") Is DBNull.Value Then
                            dblTemp = Val(rowGroupInf.Item("GIEvaluateType"))
                            If dblTemp = 0 Then
                                strContext = String.Format(MSG_CONTEXT_STRING, strFilialeName, "成本法")
                            ElseIf dblTemp = 1 Then
                                strContext = String.Format(MSG_CONTEXT_STRING, strFilialeName, "权益法")
                            ElseIf dblTemp = 2 Then
                                strContext = String.Format(MSG_CONTEXT_STRING, strFilialeName, "现场勘察法")
                            End If
                        End If

                        If Not rowGroupInf.Item("COSRowID") Is DBNull.Value Then
                            viewTemp.RowFilter = "COSRowID='" & GetGuidString(rowGroupInf.Item("COSRowID")) & "'"
                            If viewTemp.Count > 0 Then
                                If Not viewTemp.Table.Columns(m_GroupKMFldName) Is Nothing Then
                                    viewTemp.Item(0).Item(m_GroupKMFldName) = strFilialeName
                                End If
                                If m_GroupPGFldName <> "" Then
                                    ' Value times proportion in percent: a member value of
                                    ' 2,000,000 with GIProportion 60 writes 1,200,000.
                                    viewTemp.Item(0).Item(m_GroupPGFldName) = dblPGData * rowGroupInf.Item("GIProportion") / 100
                                End If
                                If Not viewTemp.Table.Columns("备注") Is Nothing Then
                                    viewTemp.Item(0).Item("备注") = strContext
                                End If
                            Else
                                ' Sorting by COSRowNo in descending order puts the largest row
                                ' number first, so the appended row gets the next number. With 12
                                ' as the largest it gets 13, and an empty table gives 1.
                                viewTemp.RowFilter = ""
                                viewTemp.Sort = "COSRowNo DESC"

                                rowTemp = G_DataSetGroup.Tables(m_GroupTableName).NewRow
                                rowTemp.Item("COSRowID") = rowGroupInf.Item("COSRowID")
                                If viewTemp.Count > 0 Then
                                    rowTemp.Item("COSRowNo") = viewTemp.Item(0).Item("COSRowNo") + 1
                                Else
                                    rowTemp.Item("COSRowNo") = 1
                                End If

                                If Not viewTemp.Table.Columns(m_GroupKMFldName) Is Nothing Then
                                    rowTemp.Item(m_GroupKMFldName) = strFilialeName
                                End If
                                If m_GroupPGFldName <> "" Then
                                    rowTemp.Item(m_GroupPGFldName) = dblPGData * rowGroupInf.Item("GIProportion") / 100
                                End If

                                If Not viewTemp.Table.Columns("备注") Is Nothing Then
                                    rowTemp.Item("备注") = strContext
                                End If

                                G_DataSetGroup.Tables(m_GroupTableName).Rows.Add(rowTemp)
                            End If

                        End If

                    End If
                Next rowGroupInf

                ' Only the group table is saved here; INF_GroupInf is left to SaveData.
                If Not G_DataSetGroup.Tables(m_GroupTableName).GetChanges Is Nothing Then
                    SavePrj(G_ProjectFileName, G_DataSetGroup.Tables(m_GroupTableName))
                End If


            End If
        Catch ex As System.Exception
        End Try
    End Sub

    '为子项目列表添加下拉列表左边
    Private Function FGCombolist() As String
        ' Builds the dropdown for a name cell. It starts from all candidate names and removes each
        ' name already entered in any grid row. If the current cell already holds a name, that
        ' name was removed too, so it is put back at the front wrapped in pipes. With candidates
        ' "B|C|D", B in this row and C in another, the result is "|B|D". Outside column 1 or on
        ' the header row the function returns Nothing.
        Dim iCounter As Integer
        Dim strItem As String
        Dim strTextTemp As String
        Dim strSelText As String

        If cfgFilialeList.Row >= 1 Then
            If cfgFilialeList.Col = 1 Then
                strTextTemp = m_FilialeList
                strSelText = Trim(cfgFilialeList.Rows(cfgFilialeList.Row).Item(1))
                If strSelText = "" Then
                    For iCounter = 1 To cfgFilialeList.Rows.Count - 1
                        strItem = Trim(cfgFilialeList.Rows(iCounter).Item(1))
                        If strItem <> "" Then
                            If strTextTemp.IndexOf(strItem) <> -1 Then
                                strTextTemp = RemoveListItem(strTextTemp, strItem)
                            End If
                        End If
                    Next iCounter
                Else
                    For iCounter = 1 To cfgFilialeList.Rows.Count - 1
                        strItem = Trim(cfgFilialeList.Rows(iCounter).Item(1))
                        If strItem <> "" Then
                            If strTextTemp.IndexOf(strItem) <> -1 Then
                                strTextTemp = RemoveListItem(strTextTemp, strItem)
                            End If
                        End If
                    Next iCounter

                    strSelText = "|" & strSelText & "|"
                    strTextTemp = strTextTemp.Insert(0, strSelText)
                End If
                FGCombolist = strTextTemp
            End If
        End If
    End Function

    ''' <summary>
    ''' Splits on "|", drops the first exact match and joins the rest again. "B|C|D" without "C"
    ''' gives "B|D", and a name not in the list leaves it unchanged.
    ''' </summary>
    Private Function RemoveListItem(ByVal strList As String, ByVal strItem As String) As String
        Dim aryItems As New System.Collections.ArrayList(strList.Split("|"c))
        aryItems.Remove(strItem)
        Return String.Join("|", CType(aryItems.ToArray(GetType(String)), String()))
    End Function

    ''' <summary>
    ''' Puts a freshly built name list into the shared "Combolist" style and applies that style to
    ''' the current cell. It acts only when the current cell is in column 1 and m_intCellChangeCause
    ''' is 0, so grid rebuilds during load and toolbar commands skip it. Since all cells share the
    ''' one style object, every cell using it sees the latest list.
    ''' </summary>
    Private Sub SetFGCombolist()
        ' A row or column below 0 means there is no current cell.
        If cfgFilialeList.Row < 0 OrElse cfgFilialeList.Col < 0 Then Exit Sub

        If m_intCellChangeCause = 0 Then
            If cfgFilialeList.Col = 1 Then

                Dim ComboList As C1.Win.C1FlexGrid.CellStyle = cfgFilialeList.Styles.Item("Combolist")
                ComboList.ComboList = FGCombolist()
                cfgFilialeList.SetCellStyle(cfgFilialeList.Row, cfgFilialeList.Col, ComboList)
            End If
        End If
    End Sub


End Class
