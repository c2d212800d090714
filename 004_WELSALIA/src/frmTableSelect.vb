' Presents a checkable grid of tables from the shared dataset and, depending on the mode passed to
' the constructor, exports the checked tables to an Excel workbook, returns one chosen table name,
' or writes the checked names back into a list the caller supplied. On load the grid is filled
' either by ShowTBView, which walks TableInf or Receipts_Inf, or by ShowTblFromExcel. The
' recursive SetTBRowData and SetChildData share a ByRef row index, so nodes are inserted in
' depth-first order. Column 0 holds the check state, column 1 the table name, column 2 its
' description and column 3 its TBUID. btnOk_Click reads these columns, and m_bClose, read by the
' Closing handler, decides whether the form may close afterwards.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports ExpressionParser

Imports System.ComponentModel
Imports System.IO

Partial Public Class frmTableSelect
    Inherits System.Windows.Forms.Form

#Region "Module Varialble Define"
    ''' <summary>
    ''' When greater than zero, only TableInf rows whose TBAdjustType equals this value are shown;
    ''' zero turns the filter off.
    ''' </summary>
    Private m_intAdjust As Integer
    ''' <summary>
    ''' Dialog mode, one of the FORM_TBL_SELECT_ constants: it sets the grid layout and button
    ''' visibility on load and decides what btnOk_Click does.
    ''' </summary>
    Private m_intTytle As Integer
    Private m_strTableName As String
    ''' <summary>
    ''' Data-source mode: EVALUATE_MODE_COSTS and EVALUATE_MODE_SHANGBAO read TableInf, and
    ''' EVALUATE_MODE_PROCEEDS reads Receipts_Inf.
    ''' </summary>
    Private m_intEvaMode As Integer
    Private Const CHECK_BOX_LENGTH As Integer = 20
    ''' <summary>
    ''' The caller's list. It seeds the grid in the FORM_TBL_SELECT_FROM_XLSTABLES mode and is
    ''' cleared and refilled with the checked names on OK, so the caller sees the result in the same
    ''' object.
    ''' </summary>
    Private m_arrTableList As ArrayList
    ''' <summary>
    ''' Read by the Closing handler: when False, the next close is cancelled, which keeps the dialog
    ''' open after the user backs out of the save dialog.
    ''' </summary>
    Private m_bClose As Boolean
#End Region

#Region "Module Constructor Define"
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Public Sub New(ByVal intTytle As Integer, Optional ByVal intEvaMode As Integer = 0, Optional ByVal intAdjust As Integer = 0)
        MyBase.New()
        m_intAdjust = intAdjust
        m_intTytle = intTytle
        m_intEvaMode = intEvaMode
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Used for the FORM_TBL_SELECT_FROM_XLSTABLES mode; only the reference is stored, so later
    ''' changes go to the caller's own list object.
    ''' </summary>
    Public Sub New(ByVal intTytle As Integer, ByRef arrTblList As ArrayList, ByVal intEvaMode As Integer)
        MyBase.New()
        m_intTytle = intTytle
        m_arrTableList = arrTblList
        m_intEvaMode = intEvaMode
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' 窗体载入时动态设置CheckBox列的宽度
    ''' </summary>
    Private Sub frmTableSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_bClose = True
        ' Leaves only the header row, so rows added by ShowTBView or ShowTblFromExcel start at
        ' index 1.
        C1FlexTable.Rows.Count = 1
        C1FlexTable.Tree.Column = 1
        C1FlexTable.SelectionMode = SelectionModeEnum.Row

        Select Case m_intTytle
            Case FORM_TBL_SELECT_MUL
                C1FlexTable.Cols(0).Width = CHECK_BOX_LENGTH
                btnSelectAll.Visible = True
                BtnSelectNone.Visible = True
                BtnSelectDate.Visible = True
                Call ShowTBView()
            Case FORM_TBL_SELECT_SINGLE
                ' Width 0 hides the check column, because single mode returns the highlighted row
                ' instead of the checked rows.
                C1FlexTable.Cols(0).Width = 0
                btnSelectAll.Visible = False
                BtnSelectNone.Visible = False
                Call ShowTBView()
            Case FORM_TBL_SELECT_FROM_XLSTABLES
                Call ShowTblFromExcel()
                btnSelectAll.Visible = True
                BtnSelectNone.Visible = True
            Case FORM_TBL_SELECT_SHANGBAO
                C1FlexTable.Cols(0).Width = CHECK_BOX_LENGTH
                btnSelectAll.Visible = True
                BtnSelectNone.Visible = True
                BtnSelectDate.Visible = True
                Text = "上报表数据准备"
                Call ShowTBView()
        End Select
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim arrTable As New ArrayList
        Dim intRow As Integer, objSaveFileDialog As New SaveFileDialog
        Dim objTmpDataSet As New DataSet()
        Try
            Select Case m_intTytle
                Case FORM_TBL_SELECT_SHANGBAO
                    ' A cell value that converts to True counts as checked; the loop starts at 1
                    ' to skip the header.
                    For intRow = 1 To C1FlexTable.Rows.Count - 1
                        If C1FlexTable(intRow, 0) Then
                            arrTable.Add(Trim(C1FlexTable(intRow, 1)))
                        End If
                    Next
                    With objSaveFileDialog
                        .Filter = "xls files (*.xls)|*.xls"
                        .FilterIndex = 1
                        .RestoreDirectory = True
                        .FileName = "上报表文件_" & System.IO.Path.GetFileNameWithoutExtension(G_ProjectFileName)
                        If (.ShowDialog = Windows.Forms.DialogResult.OK) Then
                            Cursor = Cursors.WaitCursor
                            ' Repainting before the blocking copy and export lets the wait cursor
                            ' show on both forms.
                            Invalidate()
                            Update()
                            G_MainForm.Cursor = Cursors.WaitCursor
                            G_MainForm.Invalidate()
                            G_MainForm.Update()

                            Try
                                ' Overwrites the chosen file with the macro template from the
                                ' working directory; the export then writes into that copy.
                                System.IO.File.Copy(System.IO.Path.Combine(Environment.CurrentDirectory, "上报表---宏模版.xls"), .FileName, True)
                            Catch objException As IOException
                                MsgBox(String.Format("请检查文件'{0}'是否已经打开或正在使用中！", System.IO.Path.GetFileName(.FileName)), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
                                ' Jumps to the outer Catch, which restores this form's cursor; the
                                ' main form's cursor is restored after the Try.
                                Throw New Exception()
                            End Try

                            ' The report export passes the dialog mode as the last argument, while
                            ' the detail export below passes 0; a return value of zero means
                            ' success.
                            If ToExcelFile(.FileName, G_DataSet, arrTable, m_intTytle) = 0 Then
                                MsgBox("上报表导出成功！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                            Else
                                MsgBox("上报表导出发生错误！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Text)
                            End If

                        Else
                            ' Cancelling the save dialog blocks the pending close and skips the
                            ' cursor reset and the m_bClose restore at the end of the method.
                            m_bClose = False
                            Exit Sub
                        End If
                        Cursor = Cursors.Default
                    End With
                Case FORM_TBL_SELECT_MUL
                    For intRow = 1 To C1FlexTable.Rows.Count - 1
                        If C1FlexTable(intRow, 0) Then
                            arrTable.Add(Trim(C1FlexTable(intRow, 1)))
                        End If
                    Next
                    With objSaveFileDialog
                        .Filter = "xls files (*.xls)|*.xls"
                        .FilterIndex = 1
                        .RestoreDirectory = True
                        .FileName = "明细表文件_" & System.IO.Path.GetFileNameWithoutExtension(G_ProjectFileName)

                        ' With nothing checked, only a warning is shown, and m_bClose still ends
                        ' as True.
                        If arrTable.Count > 0 Then
                            If (.ShowDialog = Windows.Forms.DialogResult.OK) Then
                                Cursor = Cursors.WaitCursor
                                Invalidate()
                                Update()
                                G_MainForm.Cursor = Cursors.WaitCursor
                                G_MainForm.Invalidate()
                                G_MainForm.Update()
                                Try
                                    System.IO.File.Copy(System.IO.Path.Combine(Environment.CurrentDirectory, "申报表---宏模版.xls"), .FileName, True)
                                Catch objException As IOException
                                    MsgBox(String.Format("请检查文件'{0}'是否已经打开或正在使用中！", System.IO.Path.GetFileName(.FileName)), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
                                    Throw New Exception()
                                End Try

                                ' Costs mode exports through ToExcelFile and proceeds mode through
                                ' ToExcelFile_Income; in any other mode the template is copied and
                                ' nothing more is written.
                                If m_intEvaMode = EVALUATE_MODE_COSTS Then
                                    If ToExcelFile(.FileName, G_DataSet, arrTable, 0) = 0 Then
                                        MsgBox("成本法明细表数据导出成功！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                                    Else
                                        MsgBox("成本法明细表数据导出发生错误！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Text)
                                    End If
                                ElseIf m_intEvaMode = EVALUATE_MODE_PROCEEDS Then
                                    If ToExcelFile_Income(.FileName, arrTable) = 0 Then
                                        MsgBox("收益法数据导出成功！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                                    Else
                                        MsgBox("收益法数据导出发生错误！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Text)
                                    End If
                                End If

                                Cursor = Cursors.Default
                            Else
                                m_bClose = False
                                Exit Sub
                            End If
                        Else
                            MsgBox("请选择至少一张表进行导出！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Text)
                        End If
                    End With
                Case FORM_TBL_SELECT_SINGLE
                    ' Takes the highlighted row rather than a checked one; the caller reads the
                    ' result afterwards through SelectedTable.
                    m_strTableName = RTrim(CString(C1FlexTable(C1FlexTable.Row, 1), ""))
                Case FORM_TBL_SELECT_FROM_XLSTABLES
                    ' Clears and refills the caller's list, so it ends up holding only the checked
                    ' names, in grid order.
                    m_arrTableList.Clear()
                    For intRow = 1 To C1FlexTable.Rows.Count - 1
                        If C1FlexTable(intRow, 0) Then
                            m_arrTableList.Add(Trim(C1FlexTable(intRow, 1)))
                        End If
                    Next
            End Select
        Catch ex As Exception
            Cursor = Cursors.Default
        End Try
        G_MainForm.Cursor = Cursors.Default
        ' Lets the form close, unless an earlier branch returned with m_bClose False.
        m_bClose = True
    End Sub

    ''' <summary>
    ''' Lists the names from m_arrTableList, each one checked, with details looked up in TableInf by
    ''' TBUName (costs mode) or in Receipts_Inf by RSName (proceeds mode).
    ''' </summary>
    Private Sub ShowTblFromExcel()
        Dim Rows() As DataRow
        Dim intRow As Integer = 1
        Dim strTableName As String

        ' The grid is sized up front for every name, but intRow only advances when a name matches
        ' exactly one row, so unmatched names leave blank rows at the bottom. For example, three
        ' names with one unmatched fill rows 1 and 2 and leave row 3 empty.
        C1FlexTable.Rows.Count = m_arrTableList.Count + 1

        If m_intEvaMode = EVALUATE_MODE_COSTS Then
            For Each strTableName In m_arrTableList
                Rows = G_DataSet.Tables("TableInf").Select("TBUName='" & Trim(strTableName) & "'")
                If Rows.Length = 1 Then
                    With C1FlexTable
                        .Item(intRow, 0) = 1
                        .Item(intRow, 1) = Rows(0)("TBUName")
                        .Item(intRow, 2) = Rows(0)("TBDescribe")
                        intRow += 1
                    End With
                End If
            Next
        ElseIf m_intEvaMode = EVALUATE_MODE_PROCEEDS Then
            For Each strTableName In m_arrTableList
                Rows = G_DataSet.Tables("Receipts_Inf").Select(String.Format("{0}='{1}'", "RSName", Trim(strTableName)))
                If Rows.Length = 1 Then
                    With C1FlexTable
                        .Item(intRow, 0) = 1
                        .Item(intRow, 1) = RTrim(CString(Rows(0)("RSName"), ""))
                        .Item(intRow, 2) = ""
                        intRow += 1
                    End With
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Builds the grid from the dataset according to m_intEvaMode, and does nothing if G_DataSet is
    ''' Nothing.
    ''' </summary>
    Private Sub ShowTBView()
        Dim intIdx As Integer, itr As DataRowView
        Dim dvTemp As DataView
        Dim intTmp As Integer

        If G_DataSet Is Nothing Then Exit Sub
        If m_intEvaMode = EVALUATE_MODE_COSTS Then
            intIdx = 1

            dvTemp = New DataView(G_DataSet.Tables("TableInf"))
            ' Sorting by level first puts all level 0 rows ahead of level 1 rows; the filter keeps
            ' only those two levels as starting points, and deeper rows are reached through
            ' SetChildData.
            dvTemp.Sort = "TBLevel,TBLevelPosition,TBUName"
            dvTemp.RowFilter = "TBLevel< 2"


            For Each itr In dvTemp
                ' Level 0 rows are neither listed nor expanded here; each level 1 row is offered
                ' to SetTBRowData and then followed by its descendants.
                If CInteger(itr("TBLevel"), 0) <> 0 Then
                    Call SetTBRowData(itr, intIdx)
                    Call SetChildData(itr, intIdx)
                End If
            Next

        ElseIf m_intEvaMode = EVALUATE_MODE_SHANGBAO Then
            intIdx = 1

            dvTemp = New DataView(G_DataSet.Tables("TableInf"))
            dvTemp.Sort = "TBLevel,TBLevelPosition,TBUName"
            dvTemp.RowFilter = "TBLevel< 2"

            For Each itr In dvTemp
                If m_intAdjust > 0 Then
                    If CInteger(itr("TBAdjustType"), 0) <> m_intAdjust Then
                        ' Rows whose adjust type differs are skipped. Rows sorted after them
                        ' are still shown.
                        Continue For
                    End If
                End If
                With C1FlexTable
                    ' intTmp is never assigned, so it is 0 and every node is inserted at outline
                    ' level 0.
                    .Rows.InsertNode(intIdx, intTmp)
                    ' Rows start unchecked; RowSelect(True) below checks every row once the walk
                    ' is done.
                    .Item(intIdx, 0) = 0
                    .Item(intIdx, 1) = itr("TBUName")
                    .Item(intIdx, 2) = itr("TBDescribe")
                    .Item(intIdx, 3) = itr("TBUID")
                    intIdx += 1
                End With
                ' Unlike costs mode, level 0 rows are listed here too, but only rows above level 0
                ' get their descendants appended.
                If CInteger(itr("TBLevel"), 0) <> 0 Then
                    Call SetChildData(itr, intIdx)
                End If
            Next

            Call RowSelect(True)

        ElseIf m_intEvaMode = EVALUATE_MODE_PROCEEDS Then
            dvTemp = New DataView(G_DataSet.Tables("Receipts_Inf"))
            ' Keeps only RSType 1 or 3 rows, ordered by type and then RSNo; they are appended as a
            ' flat list, checked, with an empty description.
            dvTemp.RowFilter = String.Format("{0}='{1}' or {0}='{2}'", "RSType", 1, 3)
            dvTemp.Sort = "RSType,RSNo"

            For Each itr In dvTemp
                With C1FlexTable
                    .Rows.Add()
                    .Item(.Rows.Count - 1, 0) = 1
                    .Item(.Rows.Count - 1, 1) = RTrim(CString(itr("RSName"), ""))
                    .Cols(1).Width = 210

                    .Item(.Rows.Count - 1, 2) = ""
                    .Cols(2).Width = 160
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends, depth first, every TableInf row whose TBUIDUpLevel equals the given row's TBUID,
    ''' ordered by TBLevelPosition. The ByRef intIdx is shared by the whole recursion, so rows come
    ''' out in pre-order: after parent A at row 1, children B (position 1, with child C) and D
    ''' (position 2) give B=2, C=3, D=4.
    ''' </summary>
    Private Sub SetChildData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)
        Dim itr As DataRowView
        Dim dvTemp As DataView

        If objDataRowView Is Nothing Then Exit Sub
        dvTemp = New DataView(G_DataSet.Tables("TableInf"))
        dvTemp.Sort = "TBLevelPosition"
        dvTemp.RowFilter = "TBUIDUpLevel='" & GetGuidString(objDataRowView("TBUID")) & "'"

        For Each itr In dvTemp
            Call SetTBRowData(itr, intIdx)
            ' Recursion continues even when SetTBRowData declined to add the child, so descendants
            ' of a skipped table can still appear.
            Call SetChildData(itr, intIdx)
        Next
    End Sub

    ''' <summary>
    ''' Inserts one checked node at intIdx and advances it. This happens only for rows with TBType
    ''' above 0 (any type in shangbao mode) and, when m_intAdjust is set, a matching TBAdjustType;
    ''' otherwise intIdx is left unchanged.
    ''' </summary>
    Private Sub SetTBRowData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)
        Dim intTmp As Integer
        If objDataRowView Is Nothing Then Exit Sub
        If CInteger(objDataRowView("TBType"), 0) > 0 Or m_intEvaMode = EVALUATE_MODE_SHANGBAO Then
            If m_intAdjust > 0 Then
                If CInteger(objDataRowView("TBAdjustType"), 0) <> m_intAdjust Then
                    Exit Sub
                End If
            End If
            With C1FlexTable
                .Rows.InsertNode(intIdx, intTmp)
                .Item(intIdx, 0) = 1
                .Item(intIdx, 1) = objDataRowView("TBUName")
                .Item(intIdx, 2) = objDataRowView("TBDescribe")
                .Item(intIdx, 3) = objDataRowView("TBUID")

                intIdx += 1
            End With
        End If
    End Sub

    Private Sub C1FlexTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexTable.Click
        ' Clicking in the check column toggles that row's check value; clicks in other columns
        ' only select the row.
        If C1FlexTable.Col = 0 Then
            C1FlexTable.Item(C1FlexTable.Row, C1FlexTable.Col) = Not C1FlexTable.Item(C1FlexTable.Row, C1FlexTable.Col)
        End If
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Call RowSelect(True)
    End Sub

    Private Sub RowSelect(ByVal bSelect As Boolean)
        Dim i As Integer
        For i = 1 To C1FlexTable.Rows.Count - 1
            C1FlexTable.Item(i, 0) = bSelect
        Next
    End Sub

    Private Sub BtnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectNone.Click
        Call RowSelect(False)
    End Sub

    Public ReadOnly Property SelectedTable() As String
        Get
            ' Stays Nothing unless OK was pressed in single mode.
            Return m_strTableName

        End Get
    End Property

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    End Sub

    Private Sub frmTableSelect_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancels the close when btnOk_Click left m_bClose False, then resets the flag so the next
        ' close attempt succeeds.
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub

    ''' <summary>
    ''' Checks or unchecks each row whose name matches a DataTable in G_DataSet, depending on
    ''' whether that table holds data; rows with no such table keep their current state.
    ''' </summary>
    Private Sub BtnSelectDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectDate.Click
        Dim intRow As Integer
        Dim strTableName As String
        Dim tableGuid As Guid
        Dim tableRow As DataRow

        For intRow = 1 To C1FlexTable.Rows.Count - 1
            strTableName = Trim(C1FlexTable(intRow, 1))
            ' Column 3 holds the TBUID written by ShowTBView, which is used as the key for
            ' TableInf's Rows.Find.
            tableGuid = C1FlexTable(intRow, 3)
            tableRow = G_DataSet.Tables("TableInf").Rows.Find(tableGuid)

            If (Not G_DataSet.Tables(strTableName) Is Nothing) Then
                ' Types 0 and 1 are tested with HZtableHasData; any other type counts as having
                ' data when its own table has at least one row.
                If (CInteger(tableRow("TBType"), 0) = 1 Or CInteger(tableRow("TBType"), 0) = 0) Then
                    If (HZtableHasData(tableGuid, strTableName)) Then
                        Me.C1FlexTable(intRow, 0) = True
                    Else
                        Me.C1FlexTable(intRow, 0) = False
                    End If
                Else
                    If G_DataSet.Tables(strTableName).Rows.Count > 0 Then
                        Me.C1FlexTable(intRow, 0) = True
                    Else
                        Me.C1FlexTable(intRow, 0) = False
                    End If
                End If

            End If
        Next
    End Sub
End Class
