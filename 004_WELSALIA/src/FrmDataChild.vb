Imports C1.Win.C1FlexGrid

''' <summary>
''' The cost-method table editor (FormStyle 5): the rows of one project table (TableInf TBUName)
''' in a grid, edited in place. 保存 writes the table into the project file and G_DataSet; 查找 and
''' 替换 open the main window's find dialog on the grid.
''' </summary>
Public Class FrmDataChild
    Inherits FrmMdiChild

    Private Const BTN_SAVE As Integer = 1
    Private Const BTN_FIND As Integer = 2
    Private Const BTN_REPLACE As Integer = 3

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

    ''' <summary>Fills the grid from the project's copy of the table; row 0 holds the field names.</summary>
    Protected Overridable Sub LoadTable()
        m_dtTable = G_DataSet.Tables(m_TBName).Copy()
        With cfgTableData
            .Rows.Count = 1
            .Cols.Count = m_dtTable.Columns.Count + 1
            .Rows.Fixed = 1
            .Cols.Fixed = 1
            For c As Integer = 0 To m_dtTable.Columns.Count - 1
                cfgTableData(0, c + 1) = m_dtTable.Columns(c).ColumnName
                .Cols(c + 1).Visible = m_dtTable.Columns(c).DataType IsNot GetType(Guid)
            Next
            .Rows.Count = m_dtTable.Rows.Count + 1
            For r As Integer = 0 To m_dtTable.Rows.Count - 1
                cfgTableData(r + 1, 0) = r + 1
                For c As Integer = 0 To m_dtTable.Columns.Count - 1
                    cfgTableData(r + 1, c + 1) = m_dtTable.Rows(r)(c)
                Next
            Next
        End With
        m_bReLoad = False
    End Sub

    Private Sub cfgTableData_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles cfgTableData.AfterEdit
        If e.Row < 1 OrElse e.Col < 1 Then Exit Sub
        Dim dc As DataColumn = m_dtTable.Columns(e.Col - 1)
        Dim v As Object = cfgTableData(e.Row, e.Col)
        If v Is Nothing OrElse CStr(v) = "" Then
            v = DBNull.Value
        ElseIf dc.DataType Is GetType(Double) OrElse dc.DataType Is GetType(Decimal) OrElse dc.DataType Is GetType(Integer) Then
            If Not IsNumeric(v) Then
                cfgTableData(e.Row, e.Col) = m_dtTable.Rows(e.Row - 1)(dc)
                Exit Sub
            End If
        End If
        m_dtTable.Rows(e.Row - 1)(dc) = v
    End Sub

    Public Sub SaveData(Optional ByVal blnIsSaveAllTables As Boolean = False)
        If CheckCurrentSystemExecute(True) Then Exit Sub
        If Not blnIsSaveAllTables Then
            If SavePrj(G_ProjectFileName, m_dtTable) Then Exit Sub
            m_dtTable.AcceptChanges()
        End If
        G_DataSet.Tables.Remove(m_TBName)
        G_DataSet.Tables.Add(m_dtTable.Copy())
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
                CType(MdiParent, frmMain).CreateFindForm(Me, intClick = BTN_REPLACE)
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
