' A user control that lists tables, MO rows or receipts in a five-column C1FlexGrid. Each Show
' method fills the grid and records in m_intStyle which kind it loaded, and TableDataRefresh reads
' that value to decide where to look each row up. Column 1 holds the row's Guid, 2 its name and 3
' its description. G_RegInfo.intChkDagouflg chooses whether column 4 or column 0 is the Boolean
' check column. Clicks raise TreeNodeSelect or TreeNodeCheckChanged with the Guid from column 1.
' The Load handler has to run before any Show method, because it sets the column count and creates
' the HasData and TblNameCol styles.
Imports System
Imports System.Data
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms
Imports WELSALIA.basGlobalVar

Public Class UserCtrlDataList

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Event TreeNodeSelect(ByVal Tag As Object)
    Public Event TreeNodeCheckChanged(ByVal Tag As Object)
    Private m_bLeftClick As Boolean
    Private m_intStyle As Integer
    Private Const CELL_STYLE_NORMAL As String = "Normal"
    Private Const CELL_STYLE_HASDATA As String = "HasData"
    Private Const CELL_STYLE_HASOPEN As String = "HasOpen"
    Private Const SEE_CBF_REPORT As Integer = 1
    Private Const SEE_SJF_REPORT As Integer = 2
    Private Const SEE_SYF_REPORT As Integer = 3
    ''' <summary>
    ''' Sets the type of the check column to Boolean so those cells show as check boxes. When
    ''' intChkDagouflg is 4 that is column 4, otherwise column 0, and every other method here uses
    ''' the same test.
    ''' </summary>
    Private Sub UserCtrlDataList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With c1FlexData
            .Cols.Count = 5
            If (G_RegInfo.intChkDagouflg = 4) Then
                .Cols(4).DataType = GetType(Boolean)
            Else
                .Cols(0).DataType = GetType(Boolean)
            End If
            Dim sty As C1.Win.C1FlexGrid.CellStyle
            sty = .Styles.Add(CELL_STYLE_HASDATA)

            sty.ForeColor = Color.FromArgb(G_RegInfo.intSysDataExistColor)
            sty.TextAlign = TextAlignEnum.LeftCenter
            Dim styTable As CellStyle = c1FlexData.Styles.Add("TblNameCol")
            styTable.TextAlign = TextAlignEnum.LeftCenter
        End With

    End Sub

    ''' <summary>
    ''' Column 0 and column 4 are both shown or both hidden together. The filter keeps only TBLevel
    ''' 0 and 1 rows; level-1 rows then pull in their whole subtree from the TableInf table, while
    ''' level-0 rows get no children.
    ''' </summary>
    Public Sub ShowTableView(ByVal dtTBTable As DataTable, ByVal blnShowCol4 As Boolean)
        m_intStyle = SEE_CBF_REPORT 'CBF 或者shp
        With c1FlexData
            If Not blnShowCol4 Then
                .Cols(4).Visible = False
                .Cols(0).Visible = False
            Else
                .Cols(4).Visible = True
                .Cols(0).Visible = True
            End If
        End With
        Dim drowTable As DataRowView
        Dim intIdx As Integer = 0
        Dim dviewTable As DataView = New DataView(dtTBTable)
        dviewTable.Sort = "TBLevel,TBLevelPosition,TBUName"
        dviewTable.RowFilter = "TBLevel< 2"
        ' Rows are added in TBLevel, TBLevelPosition, TBUName order, and each subtree follows
        ' right after its level-1 parent.
        For Each drowTable In dviewTable
            If basCommon.CInteger(drowTable!TBLevel, 0) = 0 Then
                Call SetTBRowData(drowTable, intIdx)
            Else
                Call SetTBRowData(drowTable, intIdx)
                Call SetChildData(drowTable, intIdx)
            End If
        Next
        c1FlexData.Font = New Font(c1FlexData.Font, FontStyle.Regular)
    End Sub
    ''' <summary>
    ''' Walks the subtree depth-first, finding children in TableInf whose TBUIDUpLevel matches the
    ''' parent's TBUID, ordered by TBLevelPosition. intIdx is passed ByRef, so each row inserted
    ''' anywhere in the recursion moves the shared insert position on. The loop reuses the parameter
    ''' variable, which is harmless because the filter is built before the loop.
    ''' </summary>
    Private Sub SetChildData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)
        If objDataRowView Is Nothing Then
            Exit Sub
        End If
        Dim objCurrDataView As DataView = New DataView(G_DataSet.Tables("TableInf"))
        objCurrDataView.Sort = "TBLevelPosition"
        objCurrDataView.RowFilter = "TBUIDUpLevel='" & basCommon.GetGuidString(CType(objDataRowView!TBUID, Guid)) & "'"
        For Each objDataRowView In objCurrDataView
            Call SetTBRowData(objDataRowView, intIdx)
            Call SetChildData(objDataRowView, intIdx)
        Next
    End Sub
    Private Sub SetTBRowData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)
        Dim intLevel As Integer
        Dim styTable As CellStyle = c1FlexData.Styles("TblNameCol")
        If objDataRowView Is Nothing Then
            Exit Sub
        End If

        ' Converts TBLevel to an outline level, with 0 and 1 both mapping to 0. For example,
        ' TBLevel 3 becomes node level 2, one step below its level-2 parent.
        intLevel = IIf(basCommon.CInteger(objDataRowView!TBLevel, 0) = 0, 0, basCommon.CInteger(objDataRowView!TBLevel, 0) - 1)
        With c1FlexData
            ' Inserts a node row at intIdx, so rows appear in the order they are visited.
            .Rows.InsertNode(intIdx, intLevel)

            .Item(intIdx, 1) = objDataRowView!TBUID
            .Item(intIdx, 2) = basCommon.CString(objDataRowView!TBUName, "")
            ' Forces the name cell to left alignment through the TblNameCol style created in Load.
            c1FlexData.SetCellStyle(intIdx, 2, styTable)
            .Item(intIdx, 3) = basCommon.CString(objDataRowView!TBDescribe, "")
            If G_RegInfo.intChkDagouflg = 4 Then
                .Item(intIdx, 4) = False
            Else
                .Item(intIdx, 0) = False
            End If

            intIdx += 1
        End With

    End Sub

    ''' <summary>
    ''' Reads the grid's current Row and Col rather than the clicked point. A double click raises
    ''' only TreeNodeSelect, because the check-column test needs Clicks = 1.
    ''' </summary>
    Private Sub c1FlexData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles c1FlexData.MouseDown

        If (e.Button = MouseButtons.Left AndAlso e.Clicks = 2) Then
            RaiseEvent TreeNodeSelect(c1FlexData.Item(c1FlexData.Row, 1))
        End If
        Dim ColIdx As Integer
        If (G_RegInfo.intChkDagouflg = 4) Then
            ColIdx = 4
        Else
            ColIdx = 0
        End If
        If (e.Button = MouseButtons.Left AndAlso e.Clicks = 1) AndAlso (c1FlexData.Col = ColIdx) Then
            RaiseEvent TreeNodeCheckChanged(c1FlexData.Item(c1FlexData.Row, 1))
        End If

    End Sub
    ''' <summary>
    ''' Recolours every row by whether its table holds data. Guids are found in TableInf after
    ''' ShowTableView or in Receipts_Inf after ShowReceiptTBView; after ShowsjfTBView the method
    ''' leaves at the first row and changes nothing. Any exception ends the loop silently and leaves
    ''' the later rows as they were.
    ''' </summary>
    Public Sub TableDataRefresh()

        Dim intRowIdx As Integer
        Dim drTB As DataRow
        Dim guidCurr As Guid
        Dim strTableName As String
        Dim strTableText As String

        Try

            For intRowIdx = 0 To c1FlexData.Rows.Count - 1
                guidCurr = CType(c1FlexData.Cols(1).Item(intRowIdx), Guid)
                If m_intStyle = SEE_CBF_REPORT Then
                    drTB = G_DataSet.Tables("TableInf").Rows.Find(guidCurr)
                ElseIf m_intStyle = SEE_SYF_REPORT Then
                    drTB = G_DataSet.Tables("Receipts_Inf").Rows.Find(guidCurr)
                Else
                    Exit Sub
                End If

                strTableName = Trim(c1FlexData.Item(intRowIdx, 2))
                strTableText = Trim(c1FlexData.Item(intRowIdx, 3))
                ' Only rows whose column-2 name is a table in G_DataSet are restyled; the other
                ' rows keep their current style.
                If Not G_DataSet.Tables(strTableName) Is Nothing Then

                    If m_intStyle = SEE_CBF_REPORT Then
                        ' For TBType 0 or 1, the presence of data is decided by
                        ' basCommon.HZtableHasData. Any other type counts as having data when its
                        ' table has at least one row.
                        If basCommon.CInteger(drTB!TBType, 0) = 1 Or basCommon.CInteger(drTB!TBType, 0) = 0 Then
                            If basCommon.HZtableHasData(guidCurr, strTableName) Then
                                SetRowStyle(intRowIdx, CELL_STYLE_HASDATA)
                                ' UserData is set to 1 when data exists but is never cleared here,
                                ' so it stays set after a later refresh finds no data.
                                c1FlexData.Rows(intRowIdx).UserData = 1
                            Else
                                SetRowStyle(intRowIdx, CELL_STYLE_NORMAL)
                            End If
                        Else
                            If G_DataSet.Tables(strTableName).Rows.Count > 0 Then
                                SetRowStyle(intRowIdx, CELL_STYLE_HASDATA)
                                c1FlexData.Rows(intRowIdx).UserData = 1
                            Else
                                SetRowStyle(intRowIdx, CELL_STYLE_NORMAL)
                            End If
                        End If

                    Else

                        If G_DataSet.Tables(strTableName).Rows.Count > 0 Then
                            SetRowStyle(intRowIdx, CELL_STYLE_HASDATA)
                            c1FlexData.Rows(intRowIdx).UserData = 1
                        Else
                            SetRowStyle(intRowIdx, CELL_STYLE_NORMAL)
                        End If

                    End If

                    ' Open-form marking only runs when more than one MDI child exists. A matching
                    ' form must be a table-view style and have both the name and the description
                    ' in its caption, and HasOpen then overrides the data style.
                    If G_MainForm.MdiChildren.Length > 1 Then

                        For Each objFORM As FrmMdiChild In G_MainForm.MdiChildren
                            If (objFORM.FormStyle = FORM_STYLE._5_TABLE_VIEW Or _
                            objFORM.FormStyle = FORM_STYLE._14_POPUP_QUERY_TABLE_VIEW) _
                            Then
                                If objFORM.Text.IndexOf(strTableName) <> -1 Then
                                    If objFORM.Text.IndexOf(strTableText) <> -1 Then
                                        SetRowStyle(intRowIdx, CELL_STYLE_HASOPEN)
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                    End If

                End If

            Next

        Catch ex As Exception

            intRowIdx = 0

        End Try

    End Sub
    ''' <summary>
    ''' Styles columns 1 through Count-2. With five columns that is 1 to 3, so the check columns 0
    ''' and 4 keep their own style.
    ''' </summary>
    Private Sub SetRowStyle(ByVal intRow As Integer, ByVal strStyle As String)
        Dim stySet As C1.Win.C1FlexGrid.CellStyle
        Dim intColIdx As Integer
        stySet = c1FlexData.Styles(strStyle)
        For intColIdx = 1 To c1FlexData.Cols.Count - 2
            c1FlexData.SetCellStyle(intRow, intColIdx, stySet)
        Next
    End Sub

    ''' <summary>
    ''' Inserts flat rows in the DataView's unsorted order. Only column 4 is made visible, and
    ''' column 0 is left as it was. Because m_intStyle becomes SEE_SJF_REPORT, TableDataRefresh
    ''' later does nothing for these rows.
    ''' </summary>
    Public Sub ShowsjfTBView(ByVal dtsjfTable As DataTable, ByVal intc1FlexDataWidth As Integer)
        Dim intIdx As Integer = 0
        Dim drowTable As DataRowView
        m_intStyle = SEE_SJF_REPORT
        Dim dviewTable As DataView = New DataView(dtsjfTable)
        If dviewTable Is Nothing Then Exit Sub

        With c1FlexData
            .Cols(4).Visible = True
        End With

        For Each drowTable In dviewTable
            With c1FlexData
                .Rows.Insert(intIdx)
                .Item(intIdx, 1) = drowTable!MOUID
                .Item(intIdx, 2) = basCommon.CString(drowTable!MOName, "")
                .Item(intIdx, 3) = basCommon.CString(drowTable!MODescribe, "")
                If G_RegInfo.intChkDagouflg = 4 Then
                    .Item(intIdx, 4) = False
                Else
                    .Item(intIdx, 0) = False
                End If
                intIdx += 1
            End With
        Next

    End Sub

    ''' <summary>
    ''' Receipts appear as flat rows sorted by RSNo, and column 3 stays empty.
    ''' </summary>
    Public Sub ShowReceiptTBView(ByVal dtRS As DataTable)
        Dim drowTable As DataRowView
        Dim intIdx As Integer = 0
        m_intStyle = SEE_SYF_REPORT
        ' Moves 200 width units from column 3 to column 2; each call moves another 200.
        c1FlexData.Cols(2).Width = c1FlexData.Cols(2).Width + 200
        c1FlexData.Cols(3).Width = c1FlexData.Cols(3).Width - 200
        Dim dviewTable As DataView = New DataView(dtRS)
        dviewTable.Sort = "RSNo"
        For Each drowTable In dviewTable
            With c1FlexData
                .Rows.Insert(intIdx)
                .Item(intIdx, 1) = drowTable!RSUID
                .Item(intIdx, 2) = basCommon.CString(drowTable!RSName, "")
                If G_RegInfo.intChkDagouflg = 4 Then
                    .Item(intIdx, 4) = False
                Else
                    .Item(intIdx, 0) = False
                End If
                intIdx += 1
            End With
        Next

        c1FlexData.Font = New Font(c1FlexData.Font, FontStyle.Regular)

    End Sub

End Class
