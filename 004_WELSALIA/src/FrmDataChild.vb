Imports C1.Win.C1FlexGrid

''' <summary>
''' The cost-method table editor (FormStyle 5): the rows of one project table (TableInf TBUName)
''' in a grid, edited in place. 保存 writes the table into the project file and G_DataSet, then
''' recalculates the cost tables and saves them, as 全部保存 does; 查找 and
''' 替换 open the main window's find dialog on the grid; a table with free rows (TBType 2) also
''' offers 添加行 and 删除行. Only the table's FieldInf fields are shown.
''' </summary>
Public Class FrmDataChild
    Inherits FrmMdiChild

    Private Const BTN_SAVE As Integer = 1
    Private Const BTN_FIND As Integer = 2
    Private Const BTN_REPLACE As Integer = 3
    Private Const BTN_ADDROW As Integer = 4
    Private Const BTN_DELROW As Integer = 5

    Friend WithEvents PanelData As Panel
    Friend WithEvents cfgTableData As ExtFlexGrid

    Protected m_TBUID As Guid
    Protected m_TBName As String
    Protected m_dtTable As DataTable
    Private m_Undo As New clsUndo
    Private m_bReLoad As Boolean = True
    Private m_blnMustClose As Boolean = False

    Public Sub New(ByVal guidUID As Guid, ByVal strTbName As String)
        MyBase.New()
        m_TBUID = guidUID
        Me.Tag = guidUID
        m_TBName = strTbName
        Me.Name = strTbName
        Me.Text = strTbName
        ' The grid sits in a panel, as in the other table windows: frmFind reaches the window as
        ' the grid's Parent.Parent.
        PanelData = New Panel
        PanelData.Dock = DockStyle.Fill
        cfgTableData = New ExtFlexGrid
        cfgTableData.Dock = DockStyle.Fill
        PanelData.Controls.Add(cfgTableData)
        Me.Controls.Add(PanelData)
        PanelData.BringToFront()
        Dim row As DataRow = G_DataSet.Tables("TableInf").Rows.Find(guidUID)
        HeadName = strTbName & "  " & RTrim(CString(row("TBDescribe"), ""))
        AddMenuBtn("保存", True, BTN_SAVE)
        AddMenuBtn("查找", True, BTN_FIND)
        AddMenuBtn("替换", True, BTN_REPLACE)
        If CInteger(row("TBType"), 0) = 2 Then
            AddMenuBtn("添加行", True, BTN_ADDROW)
            AddMenuBtn("删除行", True, BTN_DELROW)
        End If
        LoadTable()
    End Sub

    Public ReadOnly Property DataTable() As DataTable
        Get
            Return m_dtTable
        End Get
    End Property

    Public Property Reload() As Boolean
        Get
            Return m_bReLoad
        End Get
        Set(ByVal value As Boolean)
            m_bReLoad = value
        End Set
    End Property

    Public ReadOnly Property IsNeedClose() As Boolean
        Get
            Return m_blnMustClose
        End Get
    End Property

    Public ReadOnly Property IsDataChanged() As Boolean
        Get
            Return m_dtTable IsNot Nothing AndAlso m_dtTable.GetChanges() IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Fills the grid from the project's copy of the table; row 0 holds the field names, and each
    ''' grid row keeps its DataRow in UserData.
    ''' </summary>
    Protected Overridable Sub LoadTable()
        m_dtTable = G_DataSet.Tables(m_TBName).Copy()
        With cfgTableData
            .Rows.Count = 1
            .Cols.Count = m_dtTable.Columns.Count + 1
            .Rows.Fixed = 1
            .Cols.Fixed = 1
            For c As Integer = 0 To m_dtTable.Columns.Count - 1
                cfgTableData(0, c + 1) = m_dtTable.Columns(c).ColumnName
                .Cols(c + 1).Visible = G_DataSet.Tables("FieldInf").Select("TBUID='" & m_TBUID.ToString & "' AND FDName='" & m_dtTable.Columns(c).ColumnName.Replace("'", "''") & "'").Length > 0
            Next
            For Each dr As DataRow In m_dtTable.Rows
                ShowRow(dr)
            Next
        End With
        m_bReLoad = False
    End Sub

    Private Sub ShowRow(ByVal dr As DataRow)
        Dim r As Integer = cfgTableData.Rows.Count
        cfgTableData.Rows.Count = r + 1
        cfgTableData.Rows(r).UserData = dr
        cfgTableData(r, 0) = r
        For c As Integer = 0 To m_dtTable.Columns.Count - 1
            cfgTableData(r, c + 1) = dr(c)
        Next
    End Sub

    ''' <summary>添加行: a new row below the last, numbered after the highest COSRowNo.</summary>
    Private Sub AddDataRow()
        Dim dr As DataRow = m_dtTable.NewRow()
        dr("COSRowID") = Guid.NewGuid()
        dr("COSRowNo") = GetMaxRowNo(m_dtTable) + 1
        m_dtTable.Rows.Add(dr)
        ShowRow(dr)
        cfgTableData.Select(cfgTableData.Rows.Count - 1, cfgTableData.Col)
    End Sub

    ''' <summary>删除行: the selected rows leave the grid and are marked deleted in the table.</summary>
    Private Sub DelDataRows()
        For r As Integer = Math.Max(cfgTableData.Row, cfgTableData.RowSel) To Math.Max(Math.Min(cfgTableData.Row, cfgTableData.RowSel), 1) Step -1
            CType(cfgTableData.Rows(r).UserData, DataRow).Delete()
            cfgTableData.RemoveItem(r)
        Next
        For r As Integer = 1 To cfgTableData.Rows.Count - 1
            cfgTableData(r, 0) = r
        Next
    End Sub

    ''' <summary>
    ''' A cell changed by typing or by 替换 goes into its DataRow, as in FrmReceiptData; a cell that
    ''' already holds its row's value (the grid being filled, a refused text put back) changes nothing.
    ''' </summary>
    Private Sub cfgTableData_CellChanged(ByVal sender As Object, ByVal e As RowColEventArgs) Handles cfgTableData.CellChanged
        If e.Row < 1 OrElse e.Col < 1 Then Exit Sub
        Dim dc As DataColumn = m_dtTable.Columns(e.Col - 1)
        Dim dr As DataRow = CType(cfgTableData.Rows(e.Row).UserData, DataRow)
        Dim v As Object = cfgTableData(e.Row, e.Col)
        If Equals(v, dr(dc)) Then Exit Sub
        If v Is Nothing OrElse CStr(v) = "" Then
            v = DBNull.Value
        ElseIf dc.DataType Is GetType(Double) OrElse dc.DataType Is GetType(Decimal) OrElse dc.DataType Is GetType(Integer) Then
            If Not IsNumeric(v) Then
                cfgTableData(e.Row, e.Col) = dr(dc)
                Exit Sub
            End If
        End If
        dr(dc) = v
    End Sub

    Public Sub SaveData(Optional ByVal blnIsSaveAllTables As Boolean = False)
        If CheckCurrentSystemExecute(True) Then Exit Sub
        If Not blnIsSaveAllTables Then
            If SavePrj(G_ProjectFileName, m_dtTable) Then
                MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            m_dtTable.AcceptChanges()
        End If
        ' The window's own table goes into G_DataSet, so 全部保存's save and recalculation reach its rows.
        G_DataSet.Tables.Remove(m_TBName)
        G_DataSet.Tables.Add(m_dtTable)
        If blnIsSaveAllTables Then Exit Sub
        ' A window's own save recalculates the cost tables as 全部保存 does, so 表2 and 表1 follow.
        Me.Cursor = Cursors.WaitCursor
        G_MainForm.lblStatus2.Text = "汇总数据中..."
        G_MainForm.lblStatus2.Refresh()
        CaculateAllTable(CACULATE_MENTHOD_HB)
        If SavePrj(G_ProjectFileName, G_DataSet) = 0 Then G_DataSet.AcceptChanges() Else MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, Me.Text)
        G_MainForm.lblStatus2.Text = ""
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub RejectTableDataChanges()
        If m_dtTable Is Nothing Then Exit Sub
        m_dtTable.RejectChanges()
        LoadTable()
    End Sub

    Public Sub ClearUndoRedoAfterSave()
        m_Undo.Clear()
    End Sub

    Public Sub AddUndo(ByVal collectAdd As Collection)
        m_Undo.Add(collectAdd)
    End Sub

    Private Sub FrmDataChild_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        If m_bReLoad Then LoadTable()
        CType(MdiParent, frmMain).SetActiveFind()
    End Sub

    Private Sub FrmDataChild_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        If MdiParent IsNot Nothing Then CType(MdiParent, frmMain).OneChildFormClosed()
    End Sub

    Private Sub FrmDataChild_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        Select Case intClick
            Case BTN_SAVE
                If IsDataChanged Then SaveData(False)
            Case BTN_FIND, BTN_REPLACE
                If cfgTableData.Row > 0 Then CType(MdiParent, frmMain).CreateFindForm(Me, intClick = BTN_REPLACE)
            Case BTN_ADDROW
                AddDataRow()
            Case BTN_DELROW
                If cfgTableData.Row > 0 Then DelDataRows()
        End Select
    End Sub

    Private Sub FrmDataChild_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not IsDataChanged Then Exit Sub
        Select Case MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "保存--" + m_TBName)
            Case MsgBoxResult.Yes
                SaveData(False)
            Case MsgBoxResult.No
                m_blnMustClose = True
                RejectTableDataChanges()
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub
End Class
