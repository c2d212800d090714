' Lets the user edit a grid of formulas for the table selected in c1fgTblView and keeps them in
' m_dataSet; it also saves window layout and recent files in the registry and prints the tables.
' Each formula cell maps to a RelationInf record, reached through the RowInf record that holds
' that grid row's number for the table, and column c of c1fgDataView maps to field UID
' m_arrFDUID(c - 1). Inserting or deleting a row shifts RORowNo values so grid rows and RowInf
' stay aligned, then calls ReCheckFormular. The row commands call m_InputUndo.Backup before
' changing data and AddUndo afterwards. The formula dialogs pass their results to the next cell
' edit through m_strFormula, m_intREIsCalcNull, m_intROIsAllowEdit and m_bDbClick, and printing
' moves through the tables using m_CurrentPrintTBUID and m_iCurrentPage.
Option Strict Off
Option Explicit On 
Partial Public Class frmTableDsnMain
	Inherits System.Windows.Forms.Form

#Region "私有常量"

#End Region

#Region "数据成员"
    'Redo,Undo接口实现

    '打印用
    '输出到的 PageSettings 对象

    '当前预览页面数
    '当前打印的表结构的 UID
#End Region

#Region "事件过程和函数"

#Region "调整单元格内容"
    ''' <summary>
    ''' Stores the text of one data grid cell in RelationInf. It returns True only when the edit
    ''' created a new RowInf record for its row and formulas were rechecked; every early exit and
    ''' every update of an existing record returns False. A cell with no record gets a new
    ''' RelationInf row, an existing record is updated, and clearing a cell that has a record is
    ''' passed to Grid_DelData.
    ''' </summary>
    Private Function Grid_EditData(ByVal intEditRow As Integer, ByVal intEditCol As Integer) As Boolean

        Dim drInsert As System.Data.DataRow
        Dim drValue As System.Data.DataRow
        Dim intGridRow As Integer
        Dim strValue As String
        Dim strToDBValue As String
        Dim intResult As Integer
        Dim intReturnCount As Integer
        Dim cs As C1.Win.C1FlexGrid.CellStyle
        Dim strFDUID As String
        Dim strROUID As String
        Dim strTBUID As String
        Dim strEditValue As String
        Dim bEdit As Boolean
        Dim bDataChange As Boolean

        bDataChange = False
        strTBUID = basCommon.CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")

        ' Accepts only indexes from 1 to Count - 1. Column 0 carries the row number written below,
        ' and the field lookup uses intEditCol - 1, so column 1 is the first field.
        If intEditCol < 1 Or intEditRow < 1 Or intEditCol > c1fgDataView.Cols.Count - 1 Or intEditRow > c1fgDataView.Rows.Count - 1 Then Exit Function

        If Not m_arrFDUID Is Nothing Then
            strFDUID = m_arrFDUID(intEditCol - 1)

            ' FindRERow returns Nothing both when the row number has no RowInf record and when
            ' there is no single RelationInf match, so both cases take the insert path.
            drValue = FindRERow(strTBUID, strFDUID, intEditRow)
            If drValue Is Nothing Then

                strValue = RTrim(basCommon.CString(c1fgDataView(intEditRow, intEditCol), ""))
                ' An empty cell without a record stores nothing and returns False.
                If RTrim(strValue) = "" Then Exit Function

                ' Column positions are 0 table UID, 1 field UID, 2 a fresh GUID for this record, 3
                ' formula text, 4 zero, 5 formula state and 6 row UID.
                drInsert = m_dataSet.Tables("RelationInf").NewRow
                drInsert(0) = GetGUIDByStr(strTBUID)
                drInsert(1) = GetGUIDByStr(strFDUID)
                drInsert(2) = System.Guid.NewGuid()

                strEditValue = RTrim(basCommon.CString(c1fgDataView(intEditRow, intEditCol), ""))

                ' Text that passes CheckFormula is converted by ChangeFormulaToDB. A result of 0
                ' stores the converted text with the normal style. Any other result keeps the
                ' typed text, stores the code as the state and gives the cell the error style.
                ' intGridRow, which is passed to this call, is later stored as REFormulaType.
                If CheckFormula(strEditValue) Then
                    strToDBValue = strEditValue
                    intResult = ChangeFormulaToDB(strToDBValue, strTBUID, intReturnCount, intGridRow)
                    drInsert(5) = intResult
                    If intResult = 0 Then
                        drInsert(3) = strToDBValue
                        cs = c1fgDataView.Styles(DATA_STYTLE_RIGHT)
                    Else
                        drInsert(3) = strEditValue
                        cs = c1fgDataView.Styles(DATA_STYTLE_ERR)
                    End If
                Else
                    drInsert(3) = strEditValue
                    ' FORMULAR_ERR_DEFINE marks text that failed CheckFormula, as opposed to a
                    ' non-zero code returned by ChangeFormulaToDB.
                    drInsert(5) = FORMULAR_ERR_DEFINE
                    cs = c1fgDataView.Styles(DATA_STYTLE_ERR)
                End If

                drInsert(4) = 0

                ' When the grid row has no RowInf record yet, one is created with a new GUID, and
                ' bEdit records that the row structure changed.
                strROUID = GetROUID(strTBUID, intEditRow)
                bEdit = False
                If strROUID = "" Then
                    strROUID = System.Guid.NewGuid().ToString()
                    Call AddNewRowUID(strROUID, strTBUID, intEditRow)
                    bEdit = True
                End If

                drInsert(6) = GetGUIDByStr(strROUID)
                ' This must be stored before the gap-filling loop below, which reuses intGridRow
                ' as its counter.
                drInsert("REFormulaType") = intGridRow
                ' One insert uses the dialog's m_intREIsCalcNull, which is then reset to 0 so the
                ' next new cell does not inherit it.
                drInsert("RECalcNull") = m_intREIsCalcNull
                m_intREIsCalcNull = 0

                m_dataSet.Tables("RelationInf").Rows.Add(drInsert)

                c1fgDataView.Rows(intEditRow).Item(0) = intEditRow
                ' Rows that were skipped over also get RowInf records, so row numbers stay
                ' contiguous. For example, with m_iMaxRENo = 3, an edit on row 6 gives rows 4 and
                ' 5 new records and numbers, row 6 already got its record above, and m_iMaxRENo
                ' becomes 6. AddNewRowUID ignores numbers that are already recorded.
                If intEditRow > m_iMaxRENo + 1 Then
                    For intGridRow = m_iMaxRENo + 1 To intEditRow - 1
                        strROUID = System.Guid.NewGuid().ToString
                        Call AddNewRowUID(strROUID, strTBUID, intGridRow)
                        c1fgDataView.Item(intGridRow, 0) = intGridRow

                    Next
                End If
                If intEditRow > m_iMaxRENo Then m_iMaxRENo = intEditRow

                ' A new row triggers ReCheckFormular with FORMULAR_ROW_ADD and returns True
                ' without styling the cell here. An edit on an existing row only restyles this
                ' cell.
                If bEdit Then
                    '年月日的重算
                    ReCheckFormular(strTBUID, FORMULAR_ROW_ADD, False)
                    bDataChange = True
                Else
                    c1fgDataView.SetCellStyle(intEditRow, intEditCol, cs)
                End If

                m_InputUndo.SetCanAdd()

            Else
                ' In the update path, only the record's text and state change, plus REFormulaType
                ' when conversion succeeds; REFormulaType keeps its old value when conversion
                ' fails.
                strEditValue = RTrim(basCommon.CString(c1fgDataView.Item(intEditRow, intEditCol), ""))

                If strEditValue <> "" Then
                    If CheckFormula(strEditValue) Then
                        strToDBValue = strEditValue
                        intResult = ChangeFormulaToDB(strToDBValue, strTBUID, intReturnCount, intGridRow)
                        drValue("REFormulaState") = intResult
                        If intResult = 0 Then
                            drValue("REFormula") = strToDBValue
                            cs = c1fgDataView.Styles(DATA_STYTLE_RIGHT)
                            drValue("REFormulaType") = intGridRow
                        Else
                            drValue("REFormula") = strEditValue
                            cs = c1fgDataView.Styles(DATA_STYTLE_ERR)
                        End If
                    Else
                        drValue("REFormula") = strEditValue
                        drValue("REFormulaState") = FORMULAR_ERR_DEFINE
                        cs = c1fgDataView.Styles(DATA_STYTLE_ERR)
                    End If

                    c1fgDataView.SetCellStyle(intEditRow, intEditCol, cs)

                    ' The undo point is offered only when m_bCellChange is set.
                    If m_bCellChange Then
                        m_InputUndo.SetCanAdd()
                    End If
                Else
                    ' Clearing a cell that has a record is passed to Grid_DelData, and the
                    ' function still returns False.
                    Grid_DelData()

                End If

            End If

        End If

        Return bDataChange

    End Function
    '根据主键获取记录
    Private Function FindRERow(ByVal strTBUID As String, ByVal strFDUID As String, ByVal iRowNo As Integer) As System.Data.DataRow

        ' The lookup has two steps: the grid row number gives a ROUID through RowInf (TBUID,
        ' RORowNo), then RelationInf is searched by TBUID, FDUID and that ROUID. Exactly one match
        ' is required; zero or several matches give Nothing.
        Dim drFind As System.Data.DataRow
        Dim arrRowInf() As System.Data.DataRow
        Dim dvRowInf As System.Data.DataView
        Dim strROUID As String

        dvRowInf = New System.Data.DataView(m_dataSet.Tables("RowInf"))
        dvRowInf.RowFilter = "TBUID='" & strTBUID & "' AND RORowNo=" & CStr(iRowNo)
        If dvRowInf.Count > 0 Then
            strROUID = GetGuidString(dvRowInf(0)("ROUID"))
            arrRowInf = m_dataSet.Tables("RelationInf").Select("TBUID='" & strTBUID & "' AND FDUID='" & strFDUID & "'" _
                                                      & " AND ROUID='" & strROUID & "'")
            If arrRowInf.Length = 1 Then
                drFind = arrRowInf(0)
            Else
                drFind = Nothing
            End If
        Else
            ' Leaving here returns Nothing, the same as a missing match.
            Exit Function
        End If

        Return drFind

    End Function

    Private Function GetROUID(ByVal strTBUID As String, ByVal iRow As Integer) As String
        ' Returns the ROUID recorded for the row number, taking the first one if the view holds
        ' several. When nothing matches, strROUID is never assigned and the function returns
        ' Nothing. VB's = operator treats Nothing as equal to "", so callers' = "" tests cover
        ' both that case and the caught error.
        Dim dvRowInf As System.Data.DataView
        Dim strROUID As String

        Try
            dvRowInf = New System.Data.DataView(m_dataSet.Tables("RowInf"))
            dvRowInf.RowFilter = "TBUID='" & strTBUID & "' AND RORowNo=" & CStr(iRow)

            If dvRowInf.Count > 0 Then
                strROUID = GetGuidString(dvRowInf(0)("ROUID"))
            End If
        Catch ex As System.Exception
            strROUID = ""
        End Try

        Return strROUID

    End Function

    Private Sub AddNewRowUID(ByVal strROUID As String, ByVal strTBUID As String, ByVal iRow As Integer)

        ' Adds a RowInf record (0 row UID, 1 table UID, 2 row number, 3 zero) only when the table
        ' has none for iRow, so a number is never recorded twice. If a record already exists,
        ' strROUID is discarded and nothing changes.
        Dim drInsert As System.Data.DataRow
        Dim strOldROUID As String

        strOldROUID = GetROUID(strTBUID, iRow)
        If strOldROUID = "" Then

            drInsert = m_dataSet.Tables("RowInf").NewRow
            drInsert(0) = GetGUIDByStr(strROUID)
            drInsert(1) = GetGUIDByStr(strTBUID)
            drInsert(2) = iRow
            drInsert(3) = 0
            m_dataSet.Tables("RowInf").Rows.Add(drInsert)
            m_InputUndo.SetCanAdd()
        End If
    End Sub
#End Region

#Region "数值计算方法调整"
    Private Sub c1fgDataView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgDataView.DoubleClick
        ' Opens frmFormula for the current cell, passing the table UID, the cell text and the
        ' record's REUID, or "" when the cell has no record yet. An empty table UID ends the
        ' handler here. On OK, the results wait in fields until the grid's edit handling uses
        ' them.
        Dim strTBUID As String
        Dim strFDUID As String
        Dim dr As System.Data.DataRow
        Dim dlgFormula As frmFormula
        Dim strREUID As String

        strTBUID = RTrim(basCommon.CString(c1fgTblView.GetData(c1fgTblView.Row, 1), ""))
        If strTBUID = "" Then Exit Sub


        strFDUID = m_arrFDUID(c1fgDataView.Col - 1)

        dr = FindRERow(strTBUID, strFDUID, c1fgDataView.Row)
        If dr Is Nothing Then
            strREUID = ""
        Else
            strREUID = GetGuidString(dr("REUID"))
        End If

        dlgFormula = New frmFormula(strTBUID, RTrim(CStr(c1fgDataView(c1fgDataView.Row, c1fgDataView.Col))), strREUID)
        ' The values are held in fields, and m_bDbClick is set only for a non-empty formula.
        If dlgFormula.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_strFormula = dlgFormula.GetFormula
            m_intREIsCalcNull = CInt(dlgFormula.GetREInf)
            m_intROIsAllowEdit = CInt(dlgFormula.GetROInf)
            If m_strFormula <> "" Then m_bDbClick = True
            ' Mono gives the focus back to the grid only after this handler, too late for the grid
            ' to open its editor on the cell after the double click.
            c1fgDataView.Focus()
        End If

    End Sub

    Private Sub cmdDataAddRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDataAddRow.Click
        ' Inserts a data row at the cursor. Inside the used rows, DataRowChange with iCurRow - 1
        ' moves every RowInf number at or above iCurRow up by one before the new record takes
        ' iCurRow; for example, with numbers 1 to 5, inserting at 3 turns the old 3, 4 and 5 into
        ' 4, 5 and 6. Past the last used row, the gap from m_iMaxRENo to iCurRow - 1 is filled
        ' first, and AddNewRowUID skips numbers already present.
        Dim strTBUID As String
        Dim iCurRow As Integer
        Dim iCurCol As Integer
        Dim iRowNo As Integer
        Dim strRowUID As String

        System.Diagnostics.Debug.WriteLine("用户操作：钩稽关系插入行")
        System.Diagnostics.Debug.Flush()

        strTBUID = RTrim(basCommon.CString(c1fgTblView.GetData(c1fgTblView.Row, 1), ""))

        iCurRow = c1fgDataView.Row
        iCurCol = c1fgDataView.Col

        If strTBUID <> "" Then
            ' The backup is taken before any change so that AddUndo at the end pairs with the
            ' state before the insert.
            m_InputUndo.Backup(m_dataSet)
            If iCurRow <= m_iMaxRENo Then
                Call DataRowChange(strTBUID, iCurRow - 1, False)
            Else
                For iRowNo = m_iMaxRENo To iCurRow - 1
                    strRowUID = System.Guid.NewGuid().ToString()
                    Call AddNewRowUID(strRowUID, strTBUID, iRowNo)
                Next
            End If

            strRowUID = System.Guid.NewGuid().ToString()
            Call AddNewRowUID(strRowUID, strTBUID, iCurRow)
            ' Formulas are rechecked after the RowInf numbering is final and before the grid is
            ' redrawn.
            ReCheckFormular(strTBUID, FORMULAR_ROW_ADD, False)

            ' The grid row is inserted before ShowDataView redraws, and the cursor is then
            ' restored to the same row and column.
            c1fgDataView.Rows.Insert(iCurRow)

            Call ShowDataView()

            c1fgDataView.Row = iCurRow
            c1fgDataView.Col = iCurCol

            Call AddUndo()

        End If
    End Sub

    Private Sub cmdDataDelRow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDataDelRow.Click
        ' Deletes rows from the top of the selection to its bottom, whichever order Row and RowSel
        ' are in.
        Dim iCurRow As Integer
        Dim iCurCol As Integer
        Dim strTBUID As String
        Dim bAddUndo As Boolean
        Dim iRowNo As Integer

        System.Diagnostics.Debug.WriteLine("用户操作：钩稽关系删除行")
        System.Diagnostics.Debug.Flush()

        iCurRow = Math.Min(c1fgDataView.Row, c1fgDataView.RowSel)
        iCurCol = c1fgDataView.Col
        strTBUID = RTrim(basCommon.CString(c1fgTblView.GetData(c1fgTblView.Row, 1), ""))

        bAddUndo = False

        If strTBUID <> "" Then
            m_InputUndo.Backup(m_dataSet)
            ' Each pass deletes iCurRow, not iRowNo, because DelOneRow shifts later rows down by
            ' one. Selecting rows 2 to 4 therefore deletes row 2 three times, which removes the
            ' original rows 2, 3 and 4.
            For iRowNo = iCurRow To Math.Max(c1fgDataView.Row, c1fgDataView.RowSel)
                Call DelOneRow(strTBUID, iCurRow, bAddUndo)
            Next

            ' bAddUndo is set only when at least one row was removed; otherwise there is no redraw
            ' and no undo point.
            If bAddUndo = True Then
                Call ShowDataView()

                c1fgDataView.Row = iCurRow
                c1fgDataView.Col = iCurCol
                ' After the redraw, the formula box shows the text of the row that moved into the
                ' cursor position.
                txtFormula.Text = CStr(c1fgDataView(iCurRow, iCurCol))
                Call AddUndo()
            End If

        End If
    End Sub

    Private Sub DelOneRow(ByVal strTBUID As String, ByVal iDelRow As Integer, ByRef bDel As Boolean)

        ' Rows.Find looks the ROUID up through RowInf's primary key. A row number without a RowInf
        ' record is skipped silently. bDel is only ever set to True, so the caller starts it at
        ' False and learns whether any call deleted a row.
        Dim drDel As System.Data.DataRow
        Dim strROUID As String


        strROUID = GetROUID(strTBUID, iDelRow)
        If Not strROUID = "" Then
            drDel = m_dataSet.Tables("RowInf").Rows.Find(strROUID)
            If Not drDel Is Nothing Then
                drDel.Delete()
                m_InputUndo.SetCanAdd()
                bDel = True
                ' Renumbering runs after Delete. DataTable.Select returns only current rows by
                ' default, so the deleted record itself is not shifted; deleting row 3 of 5 turns
                ' 4 and 5 into 3 and 4.
                Call DataRowChange(strTBUID, iDelRow, True)
                ReCheckFormular(strTBUID, FORMULAR_ROW_DEL, False)

            End If
        End If

    End Sub

    '数据行号变化
    Private Sub DataRowChange(ByVal strTBUID As String, ByVal iCurRow As Integer, ByVal bDel As Boolean)
        Dim ArrDr() As System.Data.DataRow
        Dim I As Integer
        Dim iStep As Integer

        ' Only RowInf numbers strictly greater than iCurRow move, by +1 for an insert or -1 for a
        ' delete; row iCurRow itself is untouched.
        If bDel Then
            iStep = -1
        Else
            iStep = 1
        End If

        ArrDr = m_dataSet.Tables("RowInf").Select("TBUID='" & strTBUID & "' And RORowNo>" & CStr(iCurRow))

        If Not ArrDr Is Nothing Then
            For I = 0 To ArrDr.Length - 1
                ArrDr(I)("RORowNo") = basCommon.CInteger(ArrDr(I)("RORowNo"), 0) + iStep
                m_InputUndo.SetCanAdd()
            Next
        End If
    End Sub


    Private Sub btnFxFor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFxFor.Click
        ' Does the same as the double click, but only when a cell in column 1 or later is current,
        ' and it applies the chosen formula at once.
        Dim strTBUID As String
        Dim strFDUID As String
        Dim dr As System.Data.DataRow
        Dim dlgFormula As frmFormula
        Dim strREUID As String

        strTBUID = RTrim(basCommon.CString(c1fgTblView.GetData(c1fgTblView.Row, 1), ""))

        If strTBUID <> "" Then
            If c1fgDataView.Row >= 0 And c1fgDataView.Col > 0 Then
                strFDUID = m_arrFDUID(c1fgDataView.Col - 1)
                dr = FindRERow(strTBUID, strFDUID, c1fgDataView.Row)
                If dr Is Nothing Then
                    strREUID = ""
                Else
                    strREUID = GetGuidString(dr("REUID"))
                End If

                dlgFormula = New frmFormula(strTBUID, RTrim(CStr(c1fgDataView(c1fgDataView.Row, c1fgDataView.Col))), strREUID)
                ' The values are held in fields, and m_bDbClick is set only for a non-empty
                ' formula.
                If dlgFormula.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    m_strFormula = dlgFormula.GetFormula
                    m_intREIsCalcNull = CInt(dlgFormula.GetREInf)
                    m_intROIsAllowEdit = CInt(dlgFormula.GetROInf)
                    If m_strFormula <> "" Then m_bDbClick = True
                    ' No cell edit follows the button, so the formula goes in through AfterEdit now
                    ' (it waited for the next edit, of whatever cell).
                    If m_bDbClick Then c1fgDataView_AfterEdit(c1fgDataView, New C1.Win.C1FlexGrid.RowColEventArgs(c1fgDataView.Row, c1fgDataView.Col))
                End If

            End If
        End If
    End Sub

#End Region

    '解决管理数据中，公式内容被钩稽关系列表内容锁定的问题
    Private Sub C1fgDataView_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgDataView.BeforeEdit
        ' Removes any combo list from the column before editing so the cell opens a plain editor;
        ' nothing here puts the list back.
        c1fgDataView.Cols(c1fgDataView.Col).ComboList = Nothing
    End Sub

#Region "窗口注册表操作"
    Private Sub ReadFromReg()
        Dim lngTop As Long
        Dim lngLeft As Long
        Dim lngHeight As Long
        Dim lngWidth As Long
        Dim strVersion As String
        Dim strWindowState As String
        Dim strRecentFile1 As String
        Dim strRecentFile2 As String
        Dim strRecentFile3 As String
        Dim strRecentFile4 As String
        Dim strTplSavePath As String
        Dim objReg As clsRegistry

        ' Each registry value is applied only when its read returns 0.
        objReg = New clsRegistry
        If objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "Version", strVersion) = 0 Then
            G_RegInfo.strVersion = strVersion
        End If
        If objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowShowMode", strWindowState) = 0 Then
            G_RegInfo.strWindowState = strWindowState
            '获取窗口位置及大小信息
            '当窗口正常显示是，保存的是窗口的位置及大小信息
            '否则就不保存以上信息，而仅仅保存窗口的显示状态

            If RTrim(strWindowState) = "Normal" Then
                ' Position and size are used only when the saved mode is "Normal", matching
                ' WriteToReg, which saves them only in that state. A failed read leaves the local
                ' at 0, and that 0 is still copied into G_RegInfo below.
                If objReg.GetRegKeyInt64("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowLeft", lngLeft) = 0 Then
                    Me.Left = lngLeft
                End If
                If objReg.GetRegKeyInt64("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowTop", lngTop) = 0 Then
                    Me.Top = lngTop
                End If
                If objReg.GetRegKeyInt64("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowHeight", lngHeight) = 0 Then
                    Me.Height = lngHeight
                End If
                If objReg.GetRegKeyInt64("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowWidth", lngWidth) = 0 Then
                    Me.Width = lngWidth
                End If
                '窗口正常显示，设定窗口的状态为正常
                Me.WindowState = FormWindowState.Normal

                G_RegInfo.lngWindowLeft = lngLeft
                G_RegInfo.lngWindowTop = lngTop
                G_RegInfo.lngWindowHeight = lngHeight
                G_RegInfo.lngWindowWidth = lngWidth
            ElseIf RTrim(strWindowState) = "Maximized" Then
                Me.WindowState = FormWindowState.Maximized
            ElseIf RTrim(strWindowState) = "Minimized" Then
                Me.WindowState = FormWindowState.Minimized
            Else
                ' Any other saved mode text opens a normal window centred on the screen.
                Me.WindowState = FormWindowState.Normal
                Me.StartPosition = FormStartPosition.CenterScreen
            End If
        End If

        ' The stored path is appended to the item's existing caption, and the item is enabled when
        ' the resulting caption is not blank.
        If objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "RecentlyUsedFileList1", strRecentFile1) = 0 Then
            G_RegInfo.strRecentFileList1 = Trim(strRecentFile1)

            Me.cmdRecFile1.Text = Me.cmdRecFile1.Text & G_RegInfo.strRecentFileList1
            If RTrim(cmdRecFile1.Text) <> "" Then
                Me.cmdRecFile1.Enabled = True
            End If
        End If
        If objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "RecentlyUsedFileList2", strRecentFile2) = 0 Then
            G_RegInfo.strRecentFileList2 = Trim(strRecentFile2)
            Me.cmdRecFile2.Text = Me.cmdRecFile2.Text & G_RegInfo.strRecentFileList2
            If RTrim(Me.cmdRecFile2.Text) <> "" Then
                Me.cmdRecFile2.Enabled = True
            End If
        End If
        If objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "RecentlyUsedFileList3", strRecentFile3) = 0 Then
            G_RegInfo.strRecentFileList3 = Trim(strRecentFile3)
            Me.cmdRecFile3.Text = Me.cmdRecFile3.Text & G_RegInfo.strRecentFileList3
            If RTrim(Me.cmdRecFile3.Text) <> "" Then
                Me.cmdRecFile3.Enabled = True
            End If
        End If
        If objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "RecentlyUsedFileList4", strRecentFile4) = 0 Then
            G_RegInfo.strRecentFileList4 = Trim(strRecentFile4)
            Me.cmdRecFile4.Text = Me.cmdRecFile4.Text & G_RegInfo.strRecentFileList4
            If RTrim(Me.cmdRecFile4.Text) <> "" Then
                Me.cmdRecFile4.Enabled = True
            End If
        End If

        If objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "TemplatePath", strTplSavePath) = 0 Then
            G_RegInfo.strTplSavePath = strTplSavePath
        End If

        ' The default template folder is used only when no value was read; an empty string read
        ' from the registry is kept as it is.
        If G_RegInfo.strTplSavePath Is Nothing Then
            G_RegInfo.strTplSavePath = Environment.CurrentDirectory & "\Template"
        End If

        objReg = Nothing
    End Sub

    Private Sub WriteToReg()
        Dim lngTop As Long
        Dim lngLeft As Long
        Dim lngHeight As Long
        Dim lngWidth As Long
        Dim strWindowState As String
        Dim objReg As clsRegistry

        objReg = New clsRegistry

        ' Bounds are saved only for a normal window, so a maximized or minimized window keeps its
        ' last normal bounds.
        If Me.WindowState = FormWindowState.Normal Then
            lngLeft = Me.Left
            lngTop = Me.Top
            lngHeight = Me.Height
            lngWidth = Me.Width
            objReg.SetRegKeyInt64("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowLeft", lngLeft)
            objReg.SetRegKeyInt64("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowTop", lngTop)
            objReg.SetRegKeyInt64("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowHeight", lngHeight)
            objReg.SetRegKeyInt64("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowWidth", lngWidth)
        End If

        ' The mode is stored as the enum name (Normal, Maximized or Minimized), which are the
        ' texts ReadFromReg compares against.
        strWindowState = Me.WindowState.ToString()
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "WindowShowMode", CString(strWindowState, ""))
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "RecentlyUsedFileList1", CString(G_RegInfo.strRecentFileList1, ""))
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "RecentlyUsedFileList2", CString(G_RegInfo.strRecentFileList2, ""))
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "RecentlyUsedFileList3", CString(G_RegInfo.strRecentFileList3, ""))
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "RecentlyUsedFileList4", CString(G_RegInfo.strRecentFileList4, ""))
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0", "TemplatePath", CString(G_RegInfo.strTplSavePath, ""))
        objReg = Nothing
    End Sub
#End Region

#Region "控件工具"
#Region "打印预览"
#Region " Print Preview "

    Private Sub cmdPrintView_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintView.Click

        ' The preview uses m_pDoc, so its pages come from m_pDoc_PrintPage just as a real print
        ' does. Any failure shows PRINT_PREVIEW_ERROR, and the dialog is disposed in every case.
        Dim PPD As New System.Windows.Forms.PrintPreviewDialog


        System.Diagnostics.Debug.WriteLine("用户操作：点击打印预览")
        System.Diagnostics.Debug.Flush()

        Try
            ' Use the same PrintDocument class as for printing:
            PPD.Document = m_pDoc
            ' Mono's print dialog leaves its own print controller on the document, with which Mono's
            ' preview would print to the printer instead of laying out the pages.
            m_pDoc.PrintController = New System.Drawing.Printing.StandardPrintController

            PPD.ShowDialog()

        Catch ex As Exception

            MessageBox.Show(PRINT_PREVIEW_ERROR, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            PPD.Dispose()
        End Try

    End Sub

#End Region

#End Region

#Region " Print button "

    '设置页面大小及边距
    Private Sub cmdPageSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPageSet.Click
        ' The dialog starts from the document's default page settings. Only OK writes them back,
        ' and m_pDoc_PrintPage reads them for paper size and margins.
        Dim PSD As New System.Windows.Forms.PageSetupDialog

        System.Diagnostics.Debug.WriteLine("用户操作：点击页面设置")
        System.Diagnostics.Debug.Flush()

        With PSD

            .Document = m_pDoc
            ' Use default settings to start with
            .PageSettings = m_pDoc.DefaultPageSettings

        End With

        If PSD.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            m_pDoc.DefaultPageSettings = PSD.PageSettings

        End If

        PSD.Dispose()

    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        Dim PD As New System.Windows.Forms.PrintDialog
        Dim iAllPages As Integer

        PD.Document = m_pDoc
        PD.AllowSomePages = True

        System.Diagnostics.Debug.WriteLine("用户操作：点击打印")
        System.Diagnostics.Debug.Flush()

        ' The page range offered runs from 1 to the GetAllPages count. If the count is 0 or less,
        ' the dialog keeps its default limits.
        iAllPages = basPrintTB.GetAllPages()
        If iAllPages > 0 Then
            PD.PrinterSettings.MinimumPage = 1
            PD.PrinterSettings.FromPage = 1

            PD.PrinterSettings.MaximumPage = iAllPages
            PD.PrinterSettings.ToPage = iAllPages

        End If

        ' Mono's preview leaves its own print controller on the document: print to the printer.
        If m_pDoc.PrintController.IsPreview Then m_pDoc.PrintController = New System.Drawing.Printing.StandardPrintController
        If PD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Print raises PrintPage once for each page.
            m_pDoc.Print()
        End If

        PD.Dispose()

    End Sub

    Private Sub m_pDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles m_pDoc.PrintPage
        ' Renders one page per call, taking the table from m_CurrentPrintTBUID and counting pages
        ' in m_iCurrentPage. Neither value is reset here, so both must hold their start values
        ' when a run begins.
        Dim iWidth As Integer, iHeight As Integer
        Dim iLeft As Integer, itop As Integer

        Dim iTmp As Integer

        Dim iMorePages As Integer

        If m_dataSet Is Nothing Then Exit Sub

        With m_pDoc.DefaultPageSettings
            ' The printable area is the paper size minus the margins. For example, an 850 by 1100
            ' sheet with 100 on every margin gives 650 wide and 900 high, and landscape swaps this
            ' to 900 wide and 650 high.
            iHeight = .PaperSize.Height - .Margins.Top - .Margins.Bottom
            iWidth = .PaperSize.Width - .Margins.Left - .Margins.Right

            iLeft = .Margins.Left
            itop = .Margins.Top
        End With
        If m_pDoc.DefaultPageSettings.Landscape = True Then
            iTmp = iHeight
            iHeight = iWidth
            iWidth = iTmp
        End If
        basPrintTB.SetPage(iHeight, iWidth, iLeft, itop)
        ' Text is measured in points only under Mono, which is detected by the Mono.Runtime type,
        ' and only when output goes to the printer rather than the preview.
        basPrintTB.m_bTextInPoints = Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not m_pDoc.PrintController.IsPreview

        ' An empty UID starts with the first TableInf row; with no tables, nothing is printed.
        If m_CurrentPrintTBUID = "" Then
            If m_dataSet.Tables("TableInf").Rows.Count = 0 Then Exit Sub
            m_CurrentPrintTBUID = GetGuidString(m_dataSet.Tables("TableInf").Rows(0)("TBUID"))

        End If

        ' For a page range, pages before FromPage are passed through PrintTable with False and
        ' counted, moving to the next table whenever one ends. With a counter of 1 and FromPage 3,
        ' two pages are skipped.
        If e.PageSettings.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages Then
            Do While m_iCurrentPage < e.PageSettings.PrinterSettings.FromPage
                iMorePages = basPrintTB.PrintTable(m_CurrentPrintTBUID, e, False)
                If iMorePages = 0 Then
                    Call GetNextTBUID()
                End If
                m_iCurrentPage = m_iCurrentPage + 1
            Loop
        End If

        iMorePages = basPrintTB.PrintTable(m_CurrentPrintTBUID, e, True)
        m_iCurrentPage = m_iCurrentPage + 1
        ' A PrintTable result of 1 means the current table continues on the next page. Otherwise
        ' the next table starts on a fresh page, and the run ends only when GetNextTBUID leaves
        ' the UID empty.
        If iMorePages = 1 Then

            e.HasMorePages = True

        Else
            Call GetNextTBUID()
            If m_CurrentPrintTBUID = "" Then

                e.HasMorePages = False

            Else
                Dim dv As New DataView(m_dataSet.Tables("FieldInf"))
                e.HasMorePages = True
            End If
        End If


        ' Once page ToPage is printed, the counter exceeds it and the run stops, even if tables
        ' remain.
        If e.PageSettings.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages Then
            If m_iCurrentPage > e.PageSettings.PrinterSettings.ToPage Then
                e.HasMorePages = False
            End If

        End If

    End Sub
#End Region
#End Region
#End Region
End Class
