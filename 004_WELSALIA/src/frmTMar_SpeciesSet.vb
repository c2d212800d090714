''' <summary>
''' Edits the MAR_Species table of a DataSet shared with the caller, through a six-column
''' C1FlexGrid. Load fills the grid with ShowSpeciesData. Each cell edit goes through Grid_EditTbl,
''' which checks the name and writes a new or changed row straight into the table, and then the grid
''' is rebuilt from the table. The Delete key marks the selected rows deleted, and the relate button
''' opens frmTMar_AddObjGuide for the current row. Changes stay pending in the DataSet until OK
''' writes it to SysCommon.dat and accepts them, or Cancel rejects them.
''' </summary>
Public Class frmTMar_SpeciesSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Texts shown by MsgBox when a name fails a check and when asking to confirm a delete.
    ''' </summary>
    Private Const USW_MSNM_IS_NULL As String = "特性名称不能为空！或需要先输入特性名称！"
    Private Const USW_MSNM_IS_INVALID As String = "特性名称中含有非法字符！"
    Private Const USW_MSNM_HAS_EXISTED As String = "特性名称已经存在！请更改特性名称！"
    Private Const USW_MSNM_IS_TOO_LONG As String = "您复制的特性名称已经过长！"
    Private Const USW_MSNM_CONFIRMTODEL As String = "确定要删除选择的特性吗？"

    ''' <summary>
    ''' Grid column indices: 0 holds the running row number, and 1 holds the row's MSUID, which is
    ''' given width 0 in ShowSpeciesData. Grid_EditTbl uses the MSUID cell to tell a new row from an
    ''' existing one.
    ''' </summary>
    Private Const FLEXGRID_COLUMN_MSUID As Integer = 1
    Private Const FLEXGRID_COLUMN_MSROWNO As Integer = 0
    Private Const FLEXGRID_COLUMN_MSNAME As Integer = 2
    Private Const FLEXGRID_COLUMN_MSDESCRIBE As Integer = 3
    Private Const FLEXGRID_COLUMN_MSUSEELESTR As Integer = 4
    Private Const FLEXGRID_COLUMN_MSISAREASTATE As Integer = 5
    ''' <summary>
    ''' Passed as the last constructor argument to frmTMar_AddObjGuide.
    ''' </summary>
    Private Const ADD_SPECIES_ELEMENTS_RELA As Integer = 13           '规定在添加特性后添加因素

    ''' <summary>
    ''' The caller's DataSet, holding MAR_Species; every edit, delete and save in this form acts on
    ''' that same object.
    ''' </summary>
    Private m_dsSJ_SysSpeEle As DataSet

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps a reference to the caller's DataSet rather than a copy, so edits are visible to the
    ''' caller before they are saved.
    ''' </summary>
    Public Sub New(ByRef dtSJ_SystemTables As DataSet)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_dsSJ_SysSpeEle = dtSJ_SystemTables
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmTMar_SpeciesSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' True builds the column headers and formats once; every later refresh passes False and
        ' only refills the cells.
        ShowSpeciesData(True)
    End Sub

    Private Sub cfgSJ_SpeciesList_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgSJ_SpeciesList.AfterEdit
        ' The edit is written to the table first and the grid is then rebuilt from it. This also
        ' puts back the stored value after a rejected edit and renumbers column 0.
        Grid_EditTbl(cfgSJ_SpeciesList.Row, False)
        ShowSpeciesData(False)
    End Sub

    '删除的话就不用考虑是否正在编辑的问题了
    Private Sub cfgSJ_SpeciesList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgSJ_SpeciesList.KeyDown
        Dim drTemp As DataRow
        Dim guidSpeID As Guid
        ' The handler does nothing unless the cursor row or the selection end holds an ID. When
        ' neither does, the grid's own deletion is turned off as well.
        If cfgSJ_SpeciesList(cfgSJ_SpeciesList.Row, FLEXGRID_COLUMN_MSUID) Is Nothing And cfgSJ_SpeciesList(cfgSJ_SpeciesList.RowSel, FLEXGRID_COLUMN_MSUID) Is Nothing Then
            cfgSJ_SpeciesList.AllowDelete = False
        Else
            If e.KeyCode = Keys.Delete Then
                ' The grid's own row removal is switched off on either answer: No leaves the grid
                ' and the dataset untouched, and Yes deletes the rows from the dataset below and
                ' rebuilds the grid from it.
                If MsgBox(USW_MSNM_CONFIRMTODEL, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) = MsgBoxResult.No Then
                    cfgSJ_SpeciesList.AllowDelete = False
                    Exit Sub
                Else
                    cfgSJ_SpeciesList.AllowDelete = False
                End If
                Dim ilinei, irowstart, irowend As Integer
                ' Puts the selection bounds in order whichever way it was dragged: Row 5 with
                ' RowSel 2 gives rows 2 to 5.
                If cfgSJ_SpeciesList.Row < cfgSJ_SpeciesList.RowSel Then
                    irowstart = cfgSJ_SpeciesList.Row
                    irowend = cfgSJ_SpeciesList.RowSel
                Else
                    irowstart = cfgSJ_SpeciesList.RowSel
                    irowend = cfgSJ_SpeciesList.Row
                End If
                For ilinei = irowstart To irowend
                    ' Skips row 0, which holds the column headers.
                    If ilinei > 0 Then
                        If Not cfgSJ_SpeciesList.GetData(ilinei, FLEXGRID_COLUMN_MSUID) Is Nothing Then        'ID不为空
                            guidSpeID = cfgSJ_SpeciesList.GetData(ilinei, FLEXGRID_COLUMN_MSUID)
                            ' Rows.Find needs MSUID to be the primary key of MAR_Species.
                            drTemp = m_dsSJ_SysSpeEle.Tables("MAR_Species").Rows.Find(guidSpeID)
                            If Not drTemp Is Nothing Then
                                ' A row added since the last AcceptChanges is removed at once; any
                                ' other row is only marked Deleted until OK or Cancel.
                                drTemp.Delete()
                            End If
                        End If
                    End If
                Next
                ShowSpeciesData(False)
            End If
        End If
    End Sub

    Private Sub btnRelaElements_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRelaElements.Click
        ' The relate dialog needs a saved species, so a row without an ID gets a warning instead.
        If Not cfgSJ_SpeciesList(cfgSJ_SpeciesList.Row, FLEXGRID_COLUMN_MSUID) Is Nothing Then
            Dim frmTemp As frmTMar_AddObjGuide
            Dim guidSpeID As Guid = cfgSJ_SpeciesList(cfgSJ_SpeciesList.Row, FLEXGRID_COLUMN_MSUID)
            Dim strSpeName As String = Trim(CString(cfgSJ_SpeciesList(cfgSJ_SpeciesList.Row, FLEXGRID_COLUMN_MSNAME), ""))
            frmTemp = New frmTMar_AddObjGuide(m_dsSJ_SysSpeEle, guidSpeID, strSpeName, ADD_SPECIES_ELEMENTS_RELA)
            If frmTemp.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ShowSpeciesData(False)                  '刷新
            Else
            End If
            ' Disposed on either dialog result, because ShowDialog does not dispose the form.
            frmTemp.Dispose()
        Else
            MsgBox("请先选择一个特性！", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Cursor = Cursors.WaitCursor
        ' With no pending changes nothing is written.
        If m_dsSJ_SysSpeEle.HasChanges Then
            ' Only a return of 0 from SavePrj leads to AcceptChanges. Any other value keeps the
            ' changes pending, so a later OK writes them again.
            If SavePrj(Environment.CurrentDirectory & "\SysCommon.dat", m_dsSJ_SysSpeEle, Nothing) = 0 Then
                ' Removes rows marked Deleted for good and makes the current values the state that
                ' Cancel reverts to.
                m_dsSJ_SysSpeEle.AcceptChanges()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Reverts every edit, addition and deletion made since the last accepted save, which
        ' brings deleted rows back.
        m_dsSJ_SysSpeEle.RejectChanges()
    End Sub

    '显示特性表中的所有数据
    Private Sub ShowSpeciesData(Optional ByVal blnIsReLoadHead As Boolean = True)
        Dim drTemp As DataRow
        Dim iBeiJianNum, iNum As Integer
        ' GetChanges returns Nothing when no row is marked Deleted, so the count then stays 0.
        If Not m_dsSJ_SysSpeEle.Tables("MAR_Species").GetChanges(DataRowState.Deleted) Is Nothing Then
            iBeiJianNum = m_dsSJ_SysSpeEle.Tables("MAR_Species").GetChanges(DataRowState.Deleted).Rows.Count       '被删掉了的行的个数
        End If
        ' Rows.Count still includes rows marked Deleted. With 5 rows of which 2 are deleted, iNum
        ' is 3 and the grid gets 4 rows, with row 0 for the headers.
        iNum = m_dsSJ_SysSpeEle.Tables("MAR_Species").Rows.Count - iBeiJianNum      '真正的行数
        If iNum > 0 Then
            Initialize(cfgSJ_SpeciesList, iNum + 1, 6, 1, 1, 0, 0)
            cfgSJ_SpeciesList.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, 0, cfgSJ_SpeciesList.Rows.Count - 1, cfgSJ_SpeciesList.Cols.Count - 1)            '去掉所有的CELL值
        Else
            Initialize(cfgSJ_SpeciesList, iNum + 1, 6, 1, 1, 0, 0)
        End If
        If blnIsReLoadHead Then
            SetColData(cfgSJ_SpeciesList, FLEXGRID_COLUMN_MSROWNO, "序号", 30, CELL_NUMBER, "", "", False, False, True)
            SetColData(cfgSJ_SpeciesList, FLEXGRID_COLUMN_MSUID, "MSUID", 0, CELL_OBJECT, "", "", False, True, True)
            SetColData(cfgSJ_SpeciesList, FLEXGRID_COLUMN_MSNAME, "特性名称", 60, CELL_TEXTSTRING, "", "", False, False, False)
            SetColData(cfgSJ_SpeciesList, FLEXGRID_COLUMN_MSDESCRIBE, "特性描述", 150, CELL_TEXTSTRING, "", "", False, False, False)
            SetColData(cfgSJ_SpeciesList, FLEXGRID_COLUMN_MSUSEELESTR, "关联因素", 100, CELL_TEXTSTRING, "", "", False, False, True)
            SetColData(cfgSJ_SpeciesList, FLEXGRID_COLUMN_MSISAREASTATE, "属于房地产", 70, CELL_CHECK, "", "", False, False, False)
        End If
        Dim i As Integer = 1
        ' i advances only for rows not marked Deleted, so grid rows stay contiguous and end at
        ' iNum.
        For Each drTemp In m_dsSJ_SysSpeEle.Tables("MAR_Species").Rows
            If drTemp.RowState <> DataRowState.Deleted Then
                cfgSJ_SpeciesList(i, FLEXGRID_COLUMN_MSROWNO) = i
                cfgSJ_SpeciesList(i, FLEXGRID_COLUMN_MSUID) = drTemp("MSUID")
                cfgSJ_SpeciesList(i, FLEXGRID_COLUMN_MSNAME) = Trim(CString(drTemp("MSName"), ""))
                cfgSJ_SpeciesList(i, FLEXGRID_COLUMN_MSDESCRIBE) = Trim(CString(drTemp("MSDescribe"), ""))
                cfgSJ_SpeciesList(i, FLEXGRID_COLUMN_MSUSEELESTR) = Trim(CString(drTemp("MSUseEleStr"), ""))
                ' Only a stored value of 1 checks the box; anything else leaves it unset.
                If CInteger(drTemp("MSIsAreaState"), 0) = 1 Then          '属于房地产
                    cfgSJ_SpeciesList.SetCellCheck(i, FLEXGRID_COLUMN_MSISAREASTATE, C1.Win.C1FlexGrid.CheckEnum.Checked)
                End If
                i = i + 1
            End If
        Next
        drTemp = Nothing
    End Sub

    '新添加一行或是编辑当前行
    '直接编辑DATASET
    Public Sub Grid_EditTbl(ByVal iEditRow As Integer, Optional ByVal bCopy As Boolean = False)
        Dim drTemp As DataRow
        Dim guidSpeID As Guid
        Dim drSysSpe As DataRow
        ' The forbidden set includes the apostrophe, which keeps the quoted filter in
        ' IsMarSpeciesNameExist well formed. Both branches test these characters before the name
        ' lookup.
        Dim acForbid() As Char = {"`"c, "~"c, "!"c, "'"c}       '非法字符使用这样的分隔
        ' An empty ID cell means the row is not in the table yet.
        If cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSUID) Is Nothing Then  '如果ID为空则添加一行
            '检查字符串长度不能超过字段长
            Dim strNm As String = RTrim(CStr(cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSNAME)))
            ' A new row with an overlong name gets its name cell opened for editing again, and
            ' nothing is stored.
            If strNm.Length > 250 Then                  '250默认为SDE允许的最大长度
                cfgSJ_SpeciesList.StartEditing(iEditRow, FLEXGRID_COLUMN_MSNAME)
                MsgBox("特性名称过长！", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            '如果MSNAME为空则不保存
            If strNm = "" Then
                ' Blanks the description and the check box so the row looks empty. It keeps no ID,
                ' so the next edit on it is treated as new again.
                cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSDESCRIBE) = ""
                cfgSJ_SpeciesList.SetCellCheck(iEditRow, FLEXGRID_COLUMN_MSISAREASTATE, C1.Win.C1FlexGrid.CheckEnum.None)
                MsgBox(USW_MSNM_IS_NULL, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            If strNm.IndexOfAny(acForbid) <> -1 Then              '如果出现非法字符则不保存
                cfgSJ_SpeciesList.StartEditing(iEditRow, FLEXGRID_COLUMN_MSNAME)        '进入编辑状态
                MsgBox(USW_MSNM_IS_INVALID, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            ' The DataView skips rows marked Deleted, so the name of a deleted species can be used
            ' again.
            If IsMarSpeciesNameExist(strNm) Then
                cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSNAME) = ""
                cfgSJ_SpeciesList.SetCellCheck(iEditRow, FLEXGRID_COLUMN_MSISAREASTATE, C1.Win.C1FlexGrid.CheckEnum.None)
                MsgBox(USW_MSNM_HAS_EXISTED, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            drSysSpe = m_dsSJ_SysSpeEle.Tables("MAR_Species").NewRow
            ' The new ID is also written to the grid cell, so later edits on this row take the
            ' update branch.
            drSysSpe("MSUID") = Guid.NewGuid()
            cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSUID) = drSysSpe("MSUID")
            drSysSpe("MSName") = strNm
            drSysSpe("MSDescribe") = Trim(CString(cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSDESCRIBE), ""))
            drSysSpe("MSUseEleStr") = Trim(CString(cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSUSEELESTR), ""))
            If cfgSJ_SpeciesList.GetCellCheck(iEditRow, FLEXGRID_COLUMN_MSISAREASTATE) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                drSysSpe("MSIsAreaState") = 1
            Else
                drSysSpe("MSIsAreaState") = 0
            End If
            '直接插入DATASET表
            m_dsSJ_SysSpeEle.Tables("MAR_Species").Rows.Add(drSysSpe)
        Else        '更新特性记录
            ' Update branch: the row's ID locates the stored record.
            guidSpeID = cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSUID)
            drTemp = m_dsSJ_SysSpeEle.Tables("MAR_Species").Rows.Find(guidSpeID)
            Dim strNm As String = Trim(CString(cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSNAME), ""))
            ' If no record has this ID, the edit is dropped without a message.
            If Not drTemp Is Nothing Then
                '检查字符串长度不能超过字段长
                If strNm.Length > 250 Then                  '250默认为SDE允许的最大长度
                    ' Each rejection in this branch puts the stored name back in the cell and
                    ' leaves the record unchanged.
                    strNm = Trim(CString(drTemp("MSName"), ""))
                    cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSNAME) = strNm
                    MsgBox("特性名称过长！", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
                '如果MSNAME为空则不保存
                If strNm = "" Then
                    cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSNAME) = Trim(CString(drTemp("MSName"), ""))
                    MsgBox(USW_MSNM_IS_NULL, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
                If strNm.IndexOfAny(acForbid) <> -1 Then              '如果出现非法字符则不保存
                    strNm = Trim(CString(drTemp("MSName"), ""))
                    cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSNAME) = strNm
                    MsgBox(USW_MSNM_IS_INVALID, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
                ' The duplicate check runs only when the name changed; otherwise the record would
                ' match its own name.
                If Trim(CString(drTemp("MSName"), "")) <> strNm Then
                    If IsMarSpeciesNameExist(strNm) Then
                        cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSNAME) = Trim(CString(drTemp("MSName"), ""))
                        MsgBox(USW_MSNM_HAS_EXISTED, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End If
                End If
                ' Only the name, description and flag are written here. MSUseEleStr keeps its
                ' stored value.
                drTemp("MSName") = strNm
                drTemp("MSDescribe") = Trim(CString(cfgSJ_SpeciesList.Rows(iEditRow)(FLEXGRID_COLUMN_MSDESCRIBE), ""))
                If cfgSJ_SpeciesList.GetCellCheck(iEditRow, FLEXGRID_COLUMN_MSISAREASTATE) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    drTemp("MSIsAreaState") = 1
                Else
                    drTemp("MSIsAreaState") = 0
                End If
            End If
        End If
    End Sub

    Private Function IsMarSpeciesNameExist(ByVal strSpeciesName As String) As Boolean
        ' Counts rows whose MSName equals the given name exactly; any match makes it a duplicate.
        Dim dvMarSpe As New DataView(m_dsSJ_SysSpeEle.Tables("MAR_Species"))
        dvMarSpe.RowFilter = "MSName='" & strSpeciesName & "'"
        If dvMarSpe.Count > 0 Then
            Return True
        End If
        Return False
    End Function

End Class
