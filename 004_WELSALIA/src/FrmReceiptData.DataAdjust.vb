' Moves the selected rows of the open schedule into another schedule that the user picks, as an
' adjustment. DataAdjust reads the source schedule's column layout from FieldInf and checks that
' whole rows are selected and that their book values suit the command (4 or 8). It then asks for
' the target table and records each moved row in the BK_of_ADJUST table, which it saves. Next it
' reads the target's layout. For each selected row it zeroes the adjusted and appraised cells in
' the grid, tags the source row as adjusted out, and appends a matching row to the target table
' tagged as adjusted in. Finally the target form and this schedule's form are saved, and any
' failure after the checks ends in one generic warning.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports System.Math
Imports ADODB
Partial Public Class FrmReceiptData
    Inherits FrmMdiChild

    ''' <summary>
    ''' intAdjust picks the command: 4 copies book values into the target unchanged, while 8 negates
    ''' them and is accepted only for negative book values. Column names and grid indices found in
    ''' each layout are kept in the locals below, so the source layout must be read before
    ''' dtvAimFileds is refiltered to the target.
    ''' </summary>
    Private Sub DataAdjust(ByVal intAdjust As Integer, ByVal strText As String)

        Dim dtCount As DataTable
        Dim drRow, drRow1, drCur As DataRow
        Dim resultFlag As Boolean
        Dim brAssets As DataRowView
        Dim dtTemp As DataTable
        Dim dtvAimFileds As DataView
        Dim objTBLID As Object
        Dim strMDIText As String
        Dim frmChind As FrmMdiChild

        Dim frmSelect As New frmTableSelect
        Dim I, r, k, iSGrepID, iPgep, iPyd, iTPgep As Integer
        Dim iPidy, iCRID As Integer
        Dim iStartRow, iEndRow, iRowId As Integer
        Dim INTPjslo, INTPjbmbz, INTPjbmhy, INTPjbmzz, INT_PjsData, INT_PjbmData, iADJUSTYPE As Integer
        Dim STRPjsFir, STRPjboutpz, STRPjbinPz, STRPjbzzpz, STRPjbmhy, STRPjbmbm, STRPjbmzz, STRPjbmvalue, STRPJsvalue, STRPjsGrep As String
        Dim STRPjbpz, STRPjbout, STRPjbGreak As String
        Dim STRPjsBjJz, STRPjsBjYz, STRPjsBjpz, STRPjsBjYzAsserts As String
        Dim STRPjsANpz, STRPjsANyzAsserts, STRPjsANyz As String

        Dim blACC_SP_0072_IsExists As Boolean = False
        Dim blAjustGroup As Boolean = False
        ' True selects the split layout, with separate original and net values (codes 513/514,
        ' 1025/1026, 2049/2050). False selects the single-value layout (codes 512, 1024, 2048).
        ' Every later branch depends on this flag.
        blACC_SP_0072_IsExists = CHKIsSpecialAsserts(m_TBUID)
        ' Fields of this schedule in display order. The same view is refiltered to the target
        ' schedule later on.
        dtvAimFileds = New DataView(G_DataSet.Tables("FieldInf"))
        dtvAimFileds.RowFilter = "TBUID='" & m_TBUID.ToString & "'"
        dtvAimFileds.Sort = "FDDisplayNo"

        ' TableInf row of this schedule, used here only for TBAdjustType. drCur is reused for data
        ' rows further down.
        drCur = G_DataSet.Tables("TableInf").Rows.Find(m_TBUID)

        Select Case intAdjust
            Case 4
                ' Type 2 selects the AdjustRow style and is OR'd into the COSDataSource flags of
                ' both the source row and the target row.
                iADJUSTYPE = 2
                ' Command 4 passes this table's own adjust type to the selection dialog.
                r = CInteger(drCur.Item("TBAdjustType"), 0)

            Case 8
                ' Command 8 swaps types 1 and 2: a table of type 1 passes 2 to the dialog, and
                ' type 2 passes 1. Any other type leaves r at 0.
                Select Case CInteger(drCur.Item("TBAdjustType"), 0)
                    Case 1
                        r = 2
                    Case 2
                        r = 1
                End Select
                iADJUSTYPE = 1 '移动行颜色
        End Select

        If blACC_SP_0072_IsExists Then
            ' The FDAnalysisUsed code marks each field's role. The field name is kept for row
            ' access, and FDDisplayNo + 1 gives its grid column, so display number 3 becomes grid
            ' column 4.
            For Each brAssets In dtvAimFileds

                iSGrepID = CInteger(brAssets.Item("FDAnalysisUsed"), 0)

                Select Case iSGrepID
                    Case 256
                        ' Code 256 is the field whose value is copied into the target's first
                        ' field of the same code.
                        STRPjsFir = Trim(CString(brAssets.Item("FDName"), ""))
                    Case 513
                        STRPjbmbm = Trim(CString(brAssets.Item("FDName"), "")) '账面原值
                    Case 514
                        STRPjsBjYz = Trim(CString(brAssets.Item("FDName"), "")) '账面净值
                        ' Code 514, the net book value, is the value checked against the command
                        ' and moved to the target in the split layout.
                        iPidy = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                    Case 1025
                        STRPjboutpz = Trim(CString(brAssets.Item("FDName"), "")) '调整后账面原值
                        INTPjslo = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                    Case 1026
                        STRPjbmzz = Trim(CString(brAssets.Item("FDName"), "")) '调整后账面净值
                        INTPjbmhy = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                    Case 2049
                        STRPjbmhy = Trim(CString(brAssets.Item("FDName"), "")) '评估原值
                    Case 2050
                        STRPjbout = Trim(CString(brAssets.Item("FDName"), "")) '评估净值
                        k = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                    Case 4097
                        ' Code 4097 is the grid column that receives the adjust-out text. A value
                        ' of 0 means the schedule has no such field.
                        iPgep = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                End Select
            Next
        Else
            ' In the single layout, code 512 holds the one book value that is checked and moved.
            For Each brAssets In dtvAimFileds

                iSGrepID = CInteger(brAssets.Item("FDAnalysisUsed"), 0)

                Select Case iSGrepID
                    Case 256
                        STRPjsFir = Trim(CString(brAssets.Item("FDName"), ""))
                    Case 512
                        STRPJsvalue = Trim(CString(brAssets.Item("FDName"), "")) '账面值
                    Case 1024
                        STRPjbmvalue = Trim(CString(brAssets.Item("FDName"), "")) '调整后账面值
                        iTPgep = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                    Case 2048
                        STRPjbpz = Trim(CString(brAssets.Item("FDName"), "")) '评估值
                        iPyd = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                    Case 4097
                        iPgep = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                End Select
            Next
        End If

        resultFlag = False

        ' Checks run only when the selection spans column 1 through the last column, that is,
        ' whole rows. For any other selection resultFlag stays False and the warning below ends
        ' the call.
        If cfgTableData.Col = 1 AndAlso cfgTableData.ColSel = cfgTableData.Cols.Count - 1 Then
            For iStartRow = cfgTableData.Row To cfgTableData.RowSel
                ' Column 1 holds the row key used with m_dtTable.Rows.Find. Rows with an empty key
                ' are skipped.
                If cfgTableData.Item(iStartRow, 1) Is Nothing Then

                Else

                    drCur = m_dtTable.Rows.Find(cfgTableData.Item(iStartRow, 1))

                    If drCur Is Nothing Then

                    Else

                        ' At least one selected row matched a data row, so the call can go on.
                        resultFlag = True
                        If blACC_SP_0072_IsExists Then

                            ' Command 8 stops the whole call as soon as any selected row has a net
                            ' book value of 0 or more. For example, 250 or 0 is refused and only a
                            ' value such as -250 passes. Nothing has been changed at this point.
                            If intAdjust = 8 AndAlso CDouble(drCur.Item(STRPjsBjYz), 0) >= 0 Then

                                MsgBox(TEXT_WARNING_ADJUSTFZ, MsgBoxStyle.OkOnly, Me.Text)
                                Exit Sub
                            End If
                            ' Command 4 refuses any row whose net book value is exactly 0. Both
                            ' positive and negative values pass.
                            If intAdjust = 4 AndAlso CDouble(drCur.Item(STRPjsBjYz), 0) = 0 Then

                                MsgBox(TEXT_WARNING_ADJUSTCXTZ, MsgBoxStyle.OkOnly, Me.Text)
                                Exit Sub
                            End If

                        Else

                            ' The same two rules apply in the single layout, using the one book
                            ' value field.
                            If intAdjust = 8 AndAlso CDouble(drCur.Item(STRPJsvalue), 0) >= 0 Then

                                MsgBox(TEXT_WARNING_ADJUSTFZ, MsgBoxStyle.OkOnly, Me.Text)
                                Exit Sub
                            End If
                            If intAdjust = 4 AndAlso CDouble(drCur.Item(STRPJsvalue), 0) = 0 Then

                                MsgBox(TEXT_WARNING_ADJUSTCXTZ, MsgBoxStyle.OkOnly, Me.Text)
                                Exit Sub
                            End If

                        End If

                    End If

                End If

            Next
        End If

        ' Reached with resultFlag False when the selection is not whole rows or none of its keys
        ' match a data row.
        If Not resultFlag Then

            MsgBox(TEXT_WARNING_ADJUSTDATA, MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If

        '选择表
        Try

            ' The name field and the book value field must both exist in the source. A missing one
            ' raises an exception, which the handler below turns into the generic warning.
            If blACC_SP_0072_IsExists Then
                If STRPjsFir = "" OrElse STRPjsBjYz = "" Then
                    Throw New Exception
                End If
            Else
                If STRPjsFir = "" OrElse STRPJsvalue = "" Then
                    Throw New Exception
                End If

            End If

            ' Single-table selection dialog, given the adjust type r worked out above.
            frmSelect = New frmTableSelect(FORM_TBL_SELECT_SINGLE, r, 0)

            If frmSelect.ShowDialog() = Windows.Forms.DialogResult.OK Then

                strMDIText = frmSelect.SelectedTable

                ' GetTBLID turns the chosen table name into its Guid. Nothing aborts through the
                ' handler.
                objTBLID = GetTBLID(strMDIText)

                If objTBLID Is Nothing Then

                    Throw New Exception
                End If

                ' Looks for an open form of kind 5 for the target table. If it is open, the user
                ' must agree to save and close it before rows are added to the target's data.
                frmChind = SearchMDIChild(5, objTBLID)

                If frmChind Is Nothing Then

                Else
                    ' The prompt says the target table is already open and must be closed to
                    ' continue. Yes saves it and closes it.
                    If MessageBox.Show("调入表""" & strMDIText & """已经打开，继续进行需要关闭。是否继续？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        CType(frmChind, FrmDataChild).SaveData(False)
                        CType(frmChind, FrmDataChild).Close()
                        frmChind = Nothing
                    Else
                        ' Declining ends the call with nothing changed.
                        Exit Sub
                    End If
                End If

                dtTemp = New DataTable

                ' Loads the adjustment log table. Any non-zero return is treated as failure.
                If GetOneTableData(G_ProjectFileName, dtTemp, "BK_of_ADJUST") <> 0 Then
                    Throw New Exception
                End If

                '建立一张调整表
                For iStartRow = cfgTableData.Row To cfgTableData.RowSel

                    ' Only whole-row selections reach this loop, because resultFlag would
                    ' otherwise have ended the call.
                    drCur = m_dtTable.Rows.Find(cfgTableData.Item(iStartRow, 1))
                    If Not drCur Is Nothing Then

                        ' Looks up an existing log record with the same key, so a row adjusted
                        ' again overwrites its record instead of adding a second one.
                        drRow = dtTemp.Rows.Find(cfgTableData.Item(iStartRow, 1))
                        drRow1 = m_dtTable.Rows.Find(cfgTableData.Item(iStartRow, 1))
                    End If

                    If drRow Is Nothing Then

                        drRow = dtTemp.NewRow

                        ' The log uses fixed column names for each layout: the split layout writes
                        ' six value columns and the single layout writes three, copied from the
                        ' source fields found earlier.
                        If blACC_SP_0072_IsExists Then

                            drRow("AJROWID") = drRow1("COSRowID")
                            drRow("账面原值") = drRow1(STRPjbmbm)
                            drRow("账面净值") = drRow1(STRPjsBjYz)
                            drRow("调整后账面原值") = drRow1(STRPjboutpz)
                            drRow("调整后账面净值") = drRow1(STRPjbmzz)
                            drRow("评估原值") = drRow1(STRPjbmhy)
                            drRow("评估净值") = drRow1(STRPjbout)

                        Else

                            drRow("AJROWID") = drRow1("COSRowID")
                            drRow("账面价值") = drRow1(STRPJsvalue)
                            drRow("调整后账面值") = drRow1(STRPjbmvalue)
                            drRow("评估价值") = drRow1(STRPjbpz)
                        End If

                        ' Each record links the source schedule (out) to the chosen target (in).
                        drRow("AJOutTblGuid") = m_TBUID
                        drRow("AJInTblGuid") = CType(objTBLID, System.Guid)

                        dtTemp.Rows.Add(drRow)
                    Else

                        If blACC_SP_0072_IsExists Then

                            drRow("AJROWID") = drRow1("COSRowID")
                            drRow("账面原值") = drRow1(STRPjbmbm)
                            drRow("账面净值") = drRow1(STRPjsBjYz)
                            drRow("调整后账面原值") = drRow1(STRPjboutpz)
                            drRow("调整后账面净值") = drRow1(STRPjbmzz)
                            drRow("评估原值") = drRow1(STRPjbmhy)
                            drRow("评估净值") = drRow1(STRPjbout)

                        Else

                            drRow("AJROWID") = drRow1("COSRowID")
                            drRow("账面价值") = drRow1(STRPJsvalue)
                            drRow("调整后账面值") = drRow1(STRPjbmvalue)
                            drRow("评估价值") = drRow1(STRPjbpz)
                        End If

                        drRow("AJOutTblGuid") = m_TBUID
                        drRow("AJInTblGuid") = CType(objTBLID, System.Guid)

                    End If
                Next

                ' Saves only when records were added or changed. AcceptChanges after a successful
                ' save marks the rows as saved in memory.
                If Not (dtTemp.GetChanges() Is Nothing) Then
                    'save
                    If SavePrj(G_ProjectFileName, dtTemp) <> 0 Then
                        Throw New Exception
                    End If

                    dtTemp.AcceptChanges()

                End If

                ' From here on the same code tables are read again, but for the target schedule's
                ' layout.
                blAjustGroup = CHKIsSpecialAsserts(CType(objTBLID, System.Guid))
                dtvAimFileds.RowFilter = "TBUID='" & CType(objTBLID, System.Guid).ToString & "'"
                dtvAimFileds.Sort = "FDDisplayNo"

                If blAjustGroup Then
                    For Each brAssets In dtvAimFileds
                        iSGrepID = CInteger(brAssets.Item("FDAnalysisUsed"), 0)
                        Select Case iSGrepID
                            Case 256
                                STRPjbinPz = Trim(CString(brAssets.Item("FDName"), ""))
                            Case 513 '账面原值
                                STRPjbzzpz = Trim(CString(brAssets.Item("FDName"), ""))
                                ' FDDisplayNo + 1 converts each target field to a grid column
                                ' number, as in the source loops.
                                I = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                            Case 514 '账面净值
                                STRPjsBjYzAsserts = Trim(CString(brAssets.Item("FDName"), ""))
                                INTPjbmbz = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                            Case 1025 '调整后账面原值
                                STRPjsBjJz = Trim(CString(brAssets.Item("FDName"), ""))
                                iEndRow = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                            Case 1026 '调整后账面净值
                                STRPjsANyz = Trim(CString(brAssets.Item("FDName"), ""))
                                INTPjbmzz = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                            Case 2049 '评估原值
                                STRPjsANyzAsserts = Trim(CString(brAssets.Item("FDName"), ""))
                                INT_PjbmData = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                            Case 2050 '评估净值
                                STRPjsANpz = Trim(CString(brAssets.Item("FDName"), ""))
                                INT_PjsData = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                            Case 4097
                                ' The target's code-4097 field receives the adjust-in text
                                ' pointing back to the source schedule.
                                iCRID = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                                STRPjsGrep = Trim(CString(brAssets.Item("FDName"), ""))
                        End Select
                    Next
                    ' A split target must have the name field, the original book value field and
                    ' the appraised original value field. Otherwise the handler shows the generic
                    ' warning.
                    If STRPjbinPz = "" OrElse STRPjbzzpz = "" Then
                        Throw New Exception
                    ElseIf STRPjsANyzAsserts = "" Then
                        Throw New Exception
                    End If
                Else
                    ' In the single layout the target needs its name, adjusted book value and
                    ' appraised value fields.
                    For Each brAssets In dtvAimFileds
                        iSGrepID = CInteger(brAssets.Item("FDAnalysisUsed"), 0)
                        Select Case iSGrepID
                            Case 256
                                STRPjbinPz = Trim(CString(brAssets.Item("FDName"), ""))
                            Case 1024 '调整后账面值
                                STRPjsBjpz = Trim(CString(brAssets.Item("FDName"), ""))
                            Case 2048 '评估值
                                STRPjbGreak = Trim(CString(brAssets.Item("FDName"), ""))
                            Case 4097
                                iCRID = CInteger(brAssets.Item("FDDisplayNo"), 0) + 1
                                STRPjsGrep = Trim(CString(brAssets.Item("FDName"), ""))
                        End Select
                    Next
                    ' All three names are required before any row is written to the target.
                    If STRPjbinPz = "" OrElse STRPjsBjpz = "" Then
                        Throw New Exception
                    ElseIf STRPjbGreak = "" Then
                        Throw New Exception
                    End If
                End If

                ' The target's data is looked up by its display name in G_DataSet and must already
                ' be loaded there.
                dtCount = G_DataSet.Tables(strMDIText)
                If dtCount Is Nothing Then
                    Throw New Exception
                End If

                ' New target rows are numbered after the highest existing number. For example, a
                ' maximum of 40 gives 41, 42 and so on, one per moved row.
                iRowId = GetMaxRowNo(dtCount) + 1

                ' The same whole-row condition as the check above, so the rows written here are
                ' the rows that were validated.
                If cfgTableData.Col = 1 AndAlso cfgTableData.ColSel = cfgTableData.Cols.Count - 1 Then
                    For iStartRow = cfgTableData.Row To cfgTableData.RowSel
                        If cfgTableData.Item(iStartRow, 1) Is Nothing Then

                        Else

                            drCur = m_dtTable.Rows.Find(cfgTableData.Item(iStartRow, 1))

                            If Not drCur Is Nothing Then

                                ' Both the source and the target use the split layout.
                                If blACC_SP_0072_IsExists And blAjustGroup Then

                                    ' Zeroes the source's adjusted original value, adjusted net
                                    ' value and appraised net value cells in the grid for this
                                    ' row.
                                    cfgTableData.Item(iStartRow, INTPjslo) = 0
                                    cfgTableData.Item(iStartRow, INTPjbmhy) = 0
                                    cfgTableData.Item(iStartRow, k) = 0
                                    ' The source row points to the target Guid, and its flags
                                    ' combine the adjust type with the adjust and out bits.
                                    drCur.Item("COSDataDescribe") = CType(objTBLID, System.Guid).ToString
                                    drCur.Item("COSDataSource") = iADJUSTYPE Or DB_DATASOURCE_ADJUST Or DB_ADJUST_OUT
                                    If iPgep > 0 Then

                                        ' The source's adjust column shows the text GetAdjustStr
                                        ' builds from the target Guid.
                                        cfgTableData.Item(iStartRow, iPgep) = (GetAdjustStr(CType(objTBLID, System.Guid).ToString, DB_ADJUST_OUT))
                                    End If
                                    '对方目标调整
                                    drRow = dtCount.NewRow
                                    ' The target row keeps the same COSRowID as the source row,
                                    ' which links the two rows.
                                    drRow("COSRowID") = drCur.Item("COSRowID")
                                    drRow("COSRowNo") = iRowId
                                    iRowId = iRowId + 1
                                    drRow(STRPjbinPz) = drCur.Item(STRPjsFir)

                                    ' When both schedules use the split layout, the original-value
                                    ' columns are set to 0. Both net columns take the source book
                                    ' net value, negated for command 8 as in the other branches.
                                    drRow(STRPjbzzpz) = 0
                                    drRow(STRPjsBjYzAsserts) = 0
                                    drRow(STRPjsBjJz) = 0
                                    If intAdjust = 8 Then
                                        drRow(STRPjsANyz) = -drCur.Item(STRPjsBjYz)
                                    Else
                                        drRow(STRPjsANyz) = drCur.Item(STRPjsBjYz)
                                    End If
                                    drRow(STRPjsANyzAsserts) = 0

                                    If intAdjust = 8 Then
                                        ' The appraised net value follows the same sign rule as
                                        ' the adjusted net value.
                                        drRow(STRPjsANpz) = -drCur.Item(STRPjsBjYz)
                                    Else
                                        drRow(STRPjsANpz) = drCur.Item(STRPjsBjYz)
                                    End If

                                    If STRPjsGrep <> "" Then
                                        ' Adjust-in text built from this schedule's Guid, written
                                        ' only when the target has a code-4097 field.
                                        drRow(STRPjsGrep) = GetAdjustStr(m_TBUID.ToString, DB_ADJUST_IN)
                                    End If

                                    ' The target row points back to the source schedule, and its
                                    ' flags carry the in bit instead of the out bit.
                                    drRow("COSDataDescribe") = m_TBUID.ToString
                                    drRow("COSDataSource") = iADJUSTYPE Or DB_DATASOURCE_ADJUST Or DB_ADJUST_IN
                                    dtCount.Rows.Add(drRow)

                                    ' Command 4 (type 2) colours the source row with AdjustRow,
                                    ' and command 8 (type 1) uses AdjustRow1.
                                    If iADJUSTYPE = 2 Then
                                        SetRowStyle("AdjustRow", iStartRow, 0)
                                    Else
                                        If iADJUSTYPE = 1 Then
                                            SetRowStyle("AdjustRow1", iStartRow, 0)
                                        End If
                                    End If

                                ElseIf blACC_SP_0072_IsExists And Not blAjustGroup Then

                                    ' Split source, single target: the same source cells are
                                    ' zeroed as in the branch above.
                                    cfgTableData.Item(iStartRow, INTPjslo) = 0
                                    cfgTableData.Item(iStartRow, INTPjbmhy) = 0
                                    cfgTableData.Item(iStartRow, k) = 0

                                    drCur.Item("COSDataDescribe") = CType(objTBLID, System.Guid).ToString
                                    drCur.Item("COSDataSource") = iADJUSTYPE Or DB_DATASOURCE_ADJUST Or DB_ADJUST_OUT
                                    If iPgep > 0 Then

                                        cfgTableData.Item(iStartRow, iPgep) = (GetAdjustStr(CType(objTBLID, System.Guid).ToString, DB_ADJUST_OUT))
                                    End If
                                    '对方目标调整
                                    drRow = dtCount.NewRow
                                    drRow("COSRowID") = drCur.Item("COSRowID")
                                    drRow("COSRowNo") = iRowId
                                    iRowId = iRowId + 1
                                    drRow(STRPjbinPz) = drCur.Item(STRPjsFir)
                                    ' The source's net book value fills both the adjusted book
                                    ' value and the appraised value of the target. For example,
                                    ' -800 with command 8 gives 800 in each.
                                    If intAdjust = 8 Then
                                        drRow(STRPjsBjpz) = -drCur.Item(STRPjsBjYz)
                                        drRow(STRPjbGreak) = -drCur.Item(STRPjsBjYz)
                                    Else
                                        If intAdjust = 4 Then
                                            drRow(STRPjsBjpz) = drCur.Item(STRPjsBjYz)
                                            drRow(STRPjbGreak) = drCur.Item(STRPjsBjYz)
                                        End If
                                    End If

                                    If STRPjsGrep <> "" Then
                                        drRow(STRPjsGrep) = GetAdjustStr(m_TBUID.ToString, DB_ADJUST_IN)
                                    End If

                                    drRow("COSDataDescribe") = m_TBUID.ToString
                                    drRow("COSDataSource") = iADJUSTYPE Or DB_DATASOURCE_ADJUST Or DB_ADJUST_IN
                                    dtCount.Rows.Add(drRow)

                                    If iADJUSTYPE = 2 Then
                                        SetRowStyle("AdjustRow", iStartRow, 0)
                                    Else
                                        If iADJUSTYPE = 1 Then
                                            SetRowStyle("AdjustRow1", iStartRow, 0)
                                        End If
                                    End If
                                ElseIf Not blACC_SP_0072_IsExists And blAjustGroup Then

                                    ' Single source: only its adjusted value and appraised value
                                    ' cells are zeroed, using the grid columns found for codes
                                    ' 1024 and 2048.
                                    cfgTableData.Item(iStartRow, iTPgep) = 0
                                    cfgTableData.Item(iStartRow, iPyd) = 0
                                    drCur.Item("COSDataDescribe") = CType(objTBLID, System.Guid).ToString
                                    drCur.Item("COSDataSource") = iADJUSTYPE Or DB_DATASOURCE_ADJUST Or DB_ADJUST_OUT
                                    If iPgep > 0 Then

                                        cfgTableData.Item(iStartRow, iPgep) = (GetAdjustStr(CType(objTBLID, System.Guid).ToString, DB_ADJUST_OUT))
                                    End If
                                    '对方目标调整
                                    drRow = dtCount.NewRow
                                    drRow("COSRowID") = drCur.Item("COSRowID")
                                    drRow("COSRowNo") = iRowId
                                    iRowId = iRowId + 1
                                    drRow(STRPjbinPz) = drCur.Item(STRPjsFir)

                                    ' Split target: the original-value columns and the book net
                                    ' column are set to 0, and only the adjusted and appraised net
                                    ' columns receive the source's single book value.
                                    drRow(STRPjbzzpz) = 0
                                    drRow(STRPjsBjYzAsserts) = 0
                                    drRow(STRPjsBjJz) = 0
                                    ' The adjusted and the appraised net value are negated for
                                    ' command 8.
                                    If intAdjust = 8 Then
                                        drRow(STRPjsANyz) = -drCur.Item(STRPJsvalue)
                                    ElseIf intAdjust = 4 Then
                                        drRow(STRPjsANyz) = drCur.Item(STRPJsvalue)
                                    End If
                                    drRow(STRPjsANyzAsserts) = 0

                                    If intAdjust = 8 Then
                                        drRow(STRPjsANpz) = -drCur.Item(STRPJsvalue)
                                    ElseIf intAdjust = 4 Then
                                        drRow(STRPjsANpz) = drCur.Item(STRPJsvalue)
                                    End If

                                    If STRPjsGrep <> "" Then
                                        drRow(STRPjsGrep) = GetAdjustStr(m_TBUID.ToString, DB_ADJUST_IN)
                                    End If

                                    drRow("COSDataDescribe") = m_TBUID.ToString
                                    drRow("COSDataSource") = iADJUSTYPE Or DB_DATASOURCE_ADJUST Or DB_ADJUST_IN
                                    dtCount.Rows.Add(drRow)

                                    If iADJUSTYPE = 2 Then
                                        SetRowStyle("AdjustRow", iStartRow, 0)
                                    Else
                                        If iADJUSTYPE = 1 Then
                                            SetRowStyle("AdjustRow1", iStartRow, 0)
                                        End If
                                    End If

                                ElseIf Not blACC_SP_0072_IsExists And Not blAjustGroup Then

                                    ' Both layouts are single: the source's adjusted and appraised
                                    ' cells are zeroed, and the target's two value columns receive
                                    ' the book value.
                                    cfgTableData.Item(iStartRow, iTPgep) = 0
                                    cfgTableData.Item(iStartRow, iPyd) = 0
                                    drCur.Item("COSDataDescribe") = CType(objTBLID, System.Guid).ToString
                                    drCur.Item("COSDataSource") = iADJUSTYPE Or DB_DATASOURCE_ADJUST Or DB_ADJUST_OUT
                                    If iPgep > 0 Then

                                        cfgTableData.Item(iStartRow, iPgep) = (GetAdjustStr(CType(objTBLID, System.Guid).ToString, DB_ADJUST_OUT))
                                    End If
                                    '对方目标调整
                                    drRow = dtCount.NewRow
                                    drRow("COSRowID") = drCur.Item("COSRowID")
                                    drRow("COSRowNo") = iRowId
                                    iRowId = iRowId + 1
                                    drRow(STRPjbinPz) = drCur.Item(STRPjsFir)
                                    ' For example, a book value of -1200 with command 8 gives 1200
                                    ' in both the adjusted book value and the appraised value of
                                    ' the target.
                                    If intAdjust = 8 Then
                                        drRow(STRPjsBjpz) = -drCur.Item(STRPJsvalue)
                                        drRow(STRPjbGreak) = -drCur.Item(STRPJsvalue)
                                    Else
                                        If intAdjust = 4 Then
                                            drRow(STRPjsBjpz) = drCur.Item(STRPJsvalue)
                                            drRow(STRPjbGreak) = drCur.Item(STRPJsvalue)
                                        End If
                                    End If

                                    If STRPjsGrep <> "" Then
                                        drRow(STRPjsGrep) = GetAdjustStr(m_TBUID.ToString, DB_ADJUST_IN)
                                    End If

                                    drRow("COSDataDescribe") = m_TBUID.ToString
                                    drRow("COSDataSource") = iADJUSTYPE Or DB_DATASOURCE_ADJUST Or DB_ADJUST_IN
                                    dtCount.Rows.Add(drRow)

                                    ' The row colour depends only on the command, whichever layout
                                    ' branch ran.
                                    If iADJUSTYPE = 2 Then
                                        SetRowStyle("AdjustRow", iStartRow, 0)
                                    Else
                                        If iADJUSTYPE = 1 Then
                                            SetRowStyle("AdjustRow1", iStartRow, 0)
                                        End If
                                    End If

                                End If

                            End If

                        End If

                    Next

                    ' Opens the target schedule as a kind-5 child form after its new rows exist,
                    ' and then saves it.
                    G_MainForm.CreateChildForm(5, objTBLID, 0, 0, 0, False, False, True)

                    frmChind = SearchMDIChild(5, objTBLID)
                    CType(frmChind, FrmDataChild).SaveData(False)

                    ' Saves this schedule as well, so the zeroed cells and the out flags on the
                    ' source rows are stored.
                    frmChind = SearchMDIChild(5, m_TBUID)
                    CType(frmChind, FrmDataChild).SaveData(False)
                End If

            End If

        Catch ex As Exception
            ' Every failure after the selection checks ends here, including each deliberate throw
            ' for a missing field or table. Rows already added to the target table or to the
            ' adjustment log before the failure are not removed by this handler.
            MessageBox.Show(TEXT_WARNING_ADJUSTERR, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
