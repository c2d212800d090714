' Shows backup records from a shared table in a C1FlexGrid and lets the user restore, delete or
' annotate them. On load the form picks its menu buttons by whether a project file is open,
' fetches the table through GetBkUpTblDat into m_BKUPDatTbl and fills the grid with DataLoad. The
' button handler, the cell-change handler and the closing check all work on that same table,
' locating rows by the key held in grid column 0. m_intCellChange acts as a flag that tells user
' edits apart from cells written by DataLoad, and on closing any pending table changes lead to a
' save prompt that can call SaveData.
Option Strict Off
Option Explicit On 
Imports System.IO
Imports System.Data
Imports ADODB
Imports C1.Win.C1FlexGrid

Partial Public Class frmBack

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Menu button ids given to AddMenuBtn and received back as intClick in the Button_Click
    ''' handler.
    ''' </summary>
    Private Const MENU_BTN_BACK As Integer = 1
    Private Const MENU_BTN_RENEW As Integer = 2
    Private Const MENU_BTN_DEL As Integer = 3
    Private Const BACK_TYPE_AUTO As String = "自动备份"
    Private Const BACK_TYPE_HAND As String = "手动备份"
    ''' <summary>
    ''' Edit flag: 0 at start, 1 while DataLoad writes cells so CellChanged ignores them, 2 after
    ''' the user edits column 4; closing skips the save prompt while it is 1.
    ''' </summary>
    Dim m_intCellChange As Integer
    ''' <summary>
    ''' Backup table shared by every handler; rows are looked up with Rows.Find using the grid's
    ''' column-0 value.
    ''' </summary>
    Dim m_BKUPDatTbl As DataTable

    Private Sub frmBack_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With no project open only restore and delete are offered; an open project adds the
        ' backup button.
        If basGlobalVar.G_ProjectFileName = "" Then
            AddMenuBtn("恢复", True, MENU_BTN_RENEW)
            AddMenuBtn("删除", True, MENU_BTN_DEL)
        ElseIf basGlobalVar.G_ProjectFileName <> "" Then
            AddMenuBtn("备份", True, MENU_BTN_BACK)
            AddMenuBtn("恢复", True, MENU_BTN_RENEW)
            AddMenuBtn("删除", True, MENU_BTN_DEL)
        End If
        m_BKUPDatTbl = GetBkUpTblDat()

        If m_BKUPDatTbl Is Nothing Then
            '退回到备份管理时进行提示
            If MessageBox.Show("是否退出程序!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                ' A Yes answer leaves Load here, so DataLoad is not run for a missing table.
                Exit Sub
            End If
        End If
        DataLoad()
    End Sub

    Public Sub DataLoad()
        Try
            Dim l_strFilter As String
            Dim l_strRowFilter As String
            Dim IntResult As Integer
            Dim l_intCellchange As Integer
            Dim l_dtvView As DataView
            ' Keeps the caller's flag and sets 1 so the cell writes below are not taken as user
            ' edits; the saved value is put back after the loop.
            l_intCellchange = m_intCellChange
            m_intCellChange = 1
            Dim FileName As String '文件名
            FileName = System.IO.Path.GetFileNameWithoutExtension(basGlobalVar.G_ProjectFileName)
            Dim MDataView As DataView = New DataView(m_BKUPDatTbl)
            If FileName <> "" Then
                ' For project "P1" this shows P1's rows with BKIndex 1 to 20 plus any project's
                ' rows above 20, all with BKXMLDataType 0; apostrophes are doubled for the filter
                ' expression syntax.
                MDataView.RowFilter = "( BKPrjNo='" & Replace(FileName, "'", "''") & "' and BKIndex> 0 and BKIndex< 21 and BKXMLDataType= 0 ) or ( BKIndex >  20 and BKXMLDataType= 0 ) "
                MDataView.Sort = "BKIndex"
            ElseIf FileName = "" Then
                ' Without a project, every positive BKIndex with BKXMLDataType 0 is listed.
                MDataView.RowFilter = "BKIndex> 0 and BKXMLDataType= 0"
                MDataView.Sort = "BKIndex"
            End If

            ' Row 0 is the fixed header, so 3 matching rows give Rows.Count 4.
            If MDataView.Count > 0 Then
                C1FlexBack.Rows.Count = MDataView.Count + 1 '默认是有一行为Fixed
            Else
                C1FlexBack.Rows.Count = 1
            End If
            Dim l_strBKTYPE As String
            For Ir As Integer = 0 To MDataView.Count - 1
                ' Column 0 holds the GUID string that the restore, delete and edit handlers pass
                ' to Rows.Find.
                C1FlexBack(Ir + 1, 0) = GetGuidString(CType(MDataView(Ir)("BKGUID"), Guid))
                C1FlexBack(Ir + 1, 1) = MDataView(Ir)("BKPrjNo")
                C1FlexBack(Ir + 1, 2) = MDataView(Ir)("BKTimeRecord")
                ' BKTYPE 2 is shown as manual backup and 1 as automatic.
                If MDataView(Ir)("BKTYPE") = 2 Then
                    l_strBKTYPE = BACK_TYPE_HAND
                ElseIf MDataView(Ir)("BKTYPE") = 1 Then
                    l_strBKTYPE = BACK_TYPE_AUTO
                End If
                C1FlexBack(Ir + 1, 3) = l_strBKTYPE
                C1FlexBack(Ir + 1, 4) = MDataView(Ir)("BKMarkDescribe")
            Next
            m_intCellChange = l_intCellchange
        Catch ex As Exception
            Dim strTable As String = String.Format("frmBack中的dataload出错！" & ex.Message.ToString)
            Console.WriteLine("frmBack中的dataload出错！" & ex.Message.ToString)
        End Try
    End Sub
#Region "按钮程序"
    Private Sub frmBack_Button_Click(ByVal intClick As Integer) Handles Me.Button_Click
        Dim l_drwDel As DataRow
        Dim L_drwUpdate As DataRow
        Dim Irow As Integer

        Dim Irows As Integer
        Try
            Select Case intClick
                Case MENU_BTN_BACK
                    Console.WriteLine("start to load BackupPrj")
                    DataLoad()
                Case MENU_BTN_RENEW
                    ' The selected grid row's key finds the table row, whose project number and
                    ' index are passed to basBackup.RenewProject under a wait cursor.
                    L_drwUpdate = m_BKUPDatTbl.Rows.Find(C1FlexBack.Item(C1FlexBack.Row, 0))
                    If Not L_drwUpdate Is Nothing Then
                        Cursor = Cursors.WaitCursor
                        Call basBackup.RenewProject(CType(L_drwUpdate("BKPrjNo"), String), CType(L_drwUpdate("BKIndex"), Integer))
                        Cursor = Cursors.Default
                    End If
                Case MENU_BTN_DEL
                    l_drwDel = m_BKUPDatTbl.Rows.Find(C1FlexBack.Item(C1FlexBack.Row, 0))
                    If Not l_drwDel Is Nothing Then
                        Dim l_strFilter As String
                        Dim l_intIndex As Integer
                        Dim l_strPrjNo As String
                        l_intIndex = CType(l_drwDel("BKIndex"), Integer)
                        l_strPrjNo = Trim(CType(l_drwDel("BKPrjNo"), String))
                        ' Selects every row with the same BKIndex and project number, not only the
                        ' row that was found.
                        l_strFilter = CType("BKIndex=" & l_drwDel("BKIndex") & " and BKPrjNo= '" & Replace(l_strPrjNo, "'", "''") & "'", String)
                        Dim DelDataRows() As DataRow = m_BKUPDatTbl.Select(l_strFilter) '删除等于指定备份号的记录。
                        For Irow = 0 To DelDataRows.Length - 1
                            l_drwDel = DelDataRows(Irow)
                            l_drwDel.Delete()
                        Next

                        ' Closes the numbering gap: deleting index 3 of a project holding 1 to 5
                        ' turns 4 and 5 into 3 and 4. Indices 1 to 20 renumber only inside that
                        ' range, while above 20 every higher index of the project moves down.
                        If l_intIndex > 20 Then
                            l_strFilter = "BKIndex>" & l_intIndex & " and BKPrjNo= '" & Replace(l_strPrjNo, "'", "''") & "'"
                            Dim BKDataRows() As DataRow = m_BKUPDatTbl.Select(l_strFilter) '更新大于删除部分的项目号。
                            For Irows = 0 To BKDataRows.Length - 1
                                l_drwDel = BKDataRows(Irows)
                                l_drwDel("BKIndex") = l_drwDel("BKIndex") - 1
                            Next
                        ElseIf l_intIndex > 0 And l_intIndex < 21 Then
                            l_strFilter = "BKIndex>" & l_intIndex & "and BKIndex<21 and BKPrjNo= '" & Replace(l_strPrjNo, "'", "''") & "'"
                            Dim BKDataRows() As DataRow = m_BKUPDatTbl.Select(l_strFilter) '更新大于删除部分的项目号。
                            For Irows = 0 To BKDataRows.Length - 1
                                l_drwDel = BKDataRows(Irows)
                                l_drwDel("BKIndex") = l_drwDel("BKIndex") - 1
                            Next
                        End If
                        ' Deletions and renumbering stay pending in the table until SaveData; the
                        ' grid is rebuilt from the remaining rows.
                        DataLoad()
                    End If
            End Select
        Catch ex As Exception
            ' On failure only restore resets the cursor and reports the message; every case
            ' refreshes the grid.
            Select Case intClick
                Case MENU_BTN_BACK
                Case MENU_BTN_RENEW
                    Cursor = Cursors.Default
                    MessageBox.Show(ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case MENU_BTN_DEL
            End Select
            C1FlexBack.Refresh()
        End Try
    End Sub
#End Region

    Private Sub C1FlexBack_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexBack.CellChanged
        ' Changes made while DataLoad fills the grid are ignored.
        If m_intCellChange = 1 Then

        ElseIf e.Col = 4 Then
            Dim l_drwChange As DataRow

            l_drwChange = m_BKUPDatTbl.Rows.Find(C1FlexBack.Item(C1FlexBack.Row, 0))
            If Not l_drwChange Is Nothing Then
                l_drwChange("BKMarkDescribe") = C1FlexBack.Item(e.Row, e.Col)
                If Trim(CString(l_drwChange("BKMarkDescribe"), "")) <> "" Then
                    l_drwChange("BKTYPE") = 2
                End If
            End If
            m_intCellChange = 2
        End If
    End Sub

    Public Sub SaveData()
        '保存编辑结果
        Dim strPrjFileName As String
        Try
            Dim l_intResult As Integer
            ' strPrjFileName is filled by SetFullFileName from the system backup path, "DataBack"
            ' and ".zbk"; only a 0 result leads to SavePrj writing the whole table.
            l_intResult = SetFullFileName(basGlobalVar.G_RegInfo.strSysBackupPath, "DataBack", ".zbk", strPrjFileName)
            If l_intResult = 0 Then
                SavePrj(strPrjFileName, m_BKUPDatTbl)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmBack_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim BKChanges As DataTable
        ' GetChanges returns Nothing when nothing was edited or deleted, and the form then closes
        ' without asking.
        If m_intCellChange = 1 Or m_BKUPDatTbl Is Nothing Then
        Else
            BKChanges = m_BKUPDatTbl.GetChanges
            If Not BKChanges Is Nothing Then
                ' Yes saves and closes, No closes and drops the changes, Cancel keeps the form
                ' open.
                Select Case MsgBox("数据已经更改！是否保存？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Me.Text)
                    Case MsgBoxResult.Yes
                        SaveData()
                    Case MsgBoxResult.No
                    Case MsgBoxResult.Cancel
                        e.Cancel = True

                End Select
            End If
        End If
    End Sub
End Class
