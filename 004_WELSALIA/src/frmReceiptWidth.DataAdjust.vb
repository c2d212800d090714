' Moves the selected rows of the current table into a table the user picks, as an increase or a
' decrease adjustment. DataAdjust reads the FieldInf metadata to map role codes to column names
' and grid columns for the source and the target. CHKIsSpecialAsserts decides, for each side,
' whether the asset layout or the plain layout applies. The method checks the full-row grid
' selection, asks for the target, and saves and closes any open form on it. It then backs up the
' source values to BK_of_ADJUST, zeroes the source cells, adds a signed twin row to the target and
' saves both forms.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.Math
Imports AxSHDocVw
Imports System.Data.OleDb

Imports C1.Win.C1Chart

Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild

    ''' <summary>
    ''' Runs in a fixed order: read the source field map, check the selection, pick the target, back
    ''' up the rows, read the target field map, then write both sides. Every check that fails before
    ''' the backup leaves the data untouched.
    ''' </summary>
    Private Sub DataAdjust(ByVal intAdjust As Integer, ByVal strText As String)
        '数据调整
        '说明： intAdjust=4  调增
        '       intAdjust=8  调减
        '       strText=调整金额列名称
        Dim frmSelect As New frmTableSelect
        Dim iTargetAdjustType, irow As Integer
        Dim rowOutTable, rowInTable As DataRow
        Dim rowNew As DataRow
        Dim iAdjustType As Integer
        Dim iRowNo As Integer

        Dim dr As DataRow

        Dim strTBUID As String

        ' Names ending in 1 describe the source table (m_TBUID) and names ending in 2 describe the
        ' target. The i* values are grid column indices, computed as FDDisplayNo + 1. The strFD*
        ' values are DataTable column names.
        Dim iZYZE2 As Integer                   '账面原值
        Dim iZYJZ1, iZYJZ2 As Integer           '账面净值

        Dim iPGZE2 As Integer                   '评估原值
        Dim iPGJZ1, iPGJZ2 As Integer           '评估净值

        Dim iTZHZYZ1, iTZHZYZ2 As Integer       '调整后账面原值
        Dim iTZHZYJZ1, iTZHZYJZ2 As Integer     '调整后账面净值
        Dim iTZHZMJZ1 As Integer                '调整后账面值
        Dim iPGZ1 As Integer                    '评估价值
        Dim iBH1, iBH2 As Integer

        Dim strFDName1, strFDName2 As String
        Dim strFDZYZE1, strFDZYZE2 As String
        Dim strFDZYJZ1, strFDZYJZ2 As String

        Dim strFDPGZE1, strFDPGZE2 As String
        Dim strFDPGJZ1, strFDPGJZ2 As String

        Dim strFDTZHZYZ1, strFDTZHZYZ2 As String
        Dim strFDTZHZYJZ1, strFDTZHZYJZ2 As String

        Dim strFDZMJZ1 As String                    '账面价值
        Dim strFDTZHZMJZ1, strFDTZHZMJZ2 As String  '调整后账面值
        Dim strFDPGZ1, strFDPGZ2 As String          '评估价值
        Dim strFDBH2 As String

        Dim objDRV As DataRowView

        Dim dvFieldINF As DataView

        Dim dt As DataTable

        Dim BlnIsMatch As Boolean


        Dim isAssets As Boolean = False
        Dim BlnIsMatchSpecialAssets As Boolean = False
        Dim dtBak As DataTable

        Dim drBak As DataRow

        ' This decides which FieldInf role codes are read for the source, and whether its net
        ' value comes from strFDZYJZ1 (asset layout) or strFDZMJZ1 (plain layout).
        isAssets = Me.CHKIsSpecialAsserts(m_TBUID)

        ' The view is reused for the target table later on, by changing its RowFilter. Sorting by
        ' FDDisplayNo means that when two fields share a role code, the one shown last wins.
        dvFieldINF = New DataView(G_DataSet.Tables("FieldInf"))
        dvFieldINF.RowFilter = "TBUID='" & Me.m_TBUID.ToString & "'"
        dvFieldINF.Sort = "FDDisplayNo"

        ' Looked up by primary key. Only TBAdjustType is read from this row, and it is used for
        ' the table picker.
        dr = G_DataSet.Tables("TableInf").Rows.Find(Me.m_TBUID)
        ' The adjustment direction sets iAdjustType, the flag value (2 for an increase, 1 for a
        ' decrease), and iTargetAdjustType, which is passed to the table picker. An increase
        ' passes TBAdjustType as it stands, a decrease swaps 1 and 2, and any other TBAdjustType
        ' leaves iTargetAdjustType at 0.
        Select Case intAdjust
            Case 4 '调增
                iAdjustType = 2
                iTargetAdjustType = CInteger(dr("TBAdjustType"), 0)
            Case 8 '调减
                Select Case CInteger(dr("TBAdjustType"), 0)
                    Case 1
                        iTargetAdjustType = 2
                    Case 2
                        iTargetAdjustType = 1
                End Select
                iAdjustType = 1
        End Select

        If isAssets = True Then

            '得到字段信息
            For Each objDRV In dvFieldINF
                ' Each FDAnalysisUsed code fills one role variable. A code with no match leaves
                ' its name as Nothing, and its column index as 0.
                Select Case CInteger(objDRV("FDAnalysisUsed"), 0)
                    Case 256
                        strFDName1 = Trim(CString(objDRV("FDName"), ""))
                    Case 513
                        strFDZYZE1 = Trim(CString(objDRV("FDName"), ""))
                    Case 514
                        strFDZYJZ1 = Trim(CString(objDRV("FDName"), ""))
                        iZYJZ1 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                    Case 1025
                        strFDTZHZYZ1 = Trim(CString(objDRV("FDName"), ""))
                        iTZHZYZ1 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                    Case 1026
                        strFDTZHZYJZ1 = Trim(CString(objDRV("FDName"), ""))
                        iTZHZYJZ1 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                    Case 2049
                        strFDPGZE1 = Trim(CString(objDRV("FDName"), ""))
                    Case 2050
                        strFDPGJZ1 = Trim(CString(objDRV("FDName"), ""))
                        iPGJZ1 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                    Case 4097
                        iBH1 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                End Select
            Next

        Else
            '得到字段信息
            For Each objDRV In dvFieldINF
                Select Case CInteger(objDRV("FDAnalysisUsed"), 0)
                    Case 256
                        strFDName1 = Trim(CString(objDRV("FDName"), ""))
                    Case 512
                        strFDZMJZ1 = Trim(CString(objDRV("FDName"), ""))
                    Case 1024
                        strFDTZHZMJZ1 = Trim(CString(objDRV("FDName"), ""))
                        iTZHZMJZ1 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                    Case 2048
                        strFDPGZ1 = Trim(CString(objDRV("FDName"), ""))
                        iPGZ1 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                    Case 4097
                        iBH1 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                End Select
            Next
        End If

        BlnIsMatch = False

        ' The selection must run from column 1 to the last column, meaning whole rows are
        ' selected.
        If Me.cfgTableData.Col = 1 AndAlso Me.cfgTableData.ColSel = Me.cfgTableData.Cols.Count - 1 Then
            ' Walks from Row up to RowSel. When RowSel is less than Row, the loop body does not
            ' run.
            For irow = Me.cfgTableData.Row To Me.cfgTableData.RowSel
                If Me.cfgTableData(irow, 1) IsNot Nothing Then
                    ' Column 1 of the grid holds the primary-key value that finds the matching
                    ' DataRow in m_dtTable.
                    rowOutTable = Me.m_dtTable.Rows.Find(Me.cfgTableData(irow, 1))
                    If rowOutTable IsNot Nothing Then
                        BlnIsMatch = True
                        If isAssets Then
                            ' A decrease is accepted only for a negative net value: -200 passes,
                            ' while 0 or 200 stops the whole action. An increase is refused only
                            ' when the value is exactly 0. A single bad row cancels everything
                            ' before any change is made.
                            If (intAdjust = 8 AndAlso CDouble(rowOutTable(strFDZYJZ1), 0) >= 0) Then
                                MsgBox(TEXT_WARNING_ADJUSTFZ, MsgBoxStyle.OkOnly, Me.Text)
                                Exit Sub
                            End If
                            If (intAdjust = 4 AndAlso CDouble(rowOutTable(strFDZYJZ1), 0) = 0) Then
                                MsgBox(TEXT_WARNING_ADJUSTCXTZ, MsgBoxStyle.OkOnly, Me.Text)
                                Exit Sub
                            End If
                        Else
                            If (intAdjust = 8 AndAlso CDouble(rowOutTable(strFDZMJZ1), 0) >= 0) Then
                                MsgBox(TEXT_WARNING_ADJUSTFZ, MsgBoxStyle.OkOnly, Me.Text)
                                Exit Sub
                            End If
                            If (intAdjust = 4 AndAlso CDouble(rowOutTable(strFDZMJZ1), 0) = 0) Then
                                MsgBox(TEXT_WARNING_ADJUSTCXTZ, MsgBoxStyle.OkOnly, Me.Text)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Next
        End If

        If Not BlnIsMatch Then
            MsgBox(TEXT_WARNING_ADJUSTDATA, MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If

        Try
            If isAssets Then
                ' A missing name or net-value column is thrown to the catch block, which shows the
                ' generic adjustment error.
                If strFDName1 = "" OrElse strFDZYJZ1 = "" Then
                    Throw New Exception
                End If
            Else
                If strFDName1 = "" OrElse strFDZMJZ1 = "" Then
                    Throw New Exception
                End If
            End If

            ' The picker receives iTargetAdjustType, computed above, so the tables it offers
            ' depend on the direction and on the source's TBAdjustType.
            frmSelect = New frmTableSelect(FORM_TBL_SELECT_SINGLE, iTargetAdjustType, 0)

            If frmSelect.ShowDialog() = DialogResult.OK Then

                strTBUID = frmSelect.SelectedTable
                ' Turns the selected identifier into the target table's GUID. A result of Nothing
                ' aborts through the catch block.
                Dim tblidNew As Object = GetTBLID(strTBUID)
                If tblidNew Is Nothing Then
                    Throw New Exception
                End If
                Dim frm As FrmMdiChild = SearchMDIChild(5, tblidNew)

                If frm IsNot Nothing Then
                    If MessageBox.Show("调入表""" & strTBUID & """已经打开，继续进行需要关闭。是否继续？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        CType(frm, FrmDataChild).SaveData(False)
                        CType(frm, FrmDataChild).Close()
                        frm = Nothing
                    Else
                        Exit Sub
                    End If

                End If

                dtBak = New DataTable
                ' Loads the adjustment backup table from the project file. Any non-zero return
                ' code counts as failure.
                If GetOneTableData(G_ProjectFileName, dtBak, "BK_of_ADJUST") <> 0 Then
                    Throw New Exception
                End If

                '添加数据
                For irow = Me.cfgTableData.Row To Me.cfgTableData.RowSel
                    rowOutTable = Me.m_dtTable.Rows.Find(Me.cfgTableData(irow, 1))
                    ' Rows whose key is not found in m_dtTable get no backup entry, and they are
                    ' skipped again in the transfer loop below.
                    If rowOutTable Is Nothing Then Continue For
                    drBak = dtBak.Rows.Find(Me.cfgTableData(irow, 1))
                    rowInTable = Me.m_dtTable.Rows.Find(Me.cfgTableData(irow, 1))
                    If drBak Is Nothing Then
                        drBak = dtBak.NewRow()

                        If isAssets Then
                            drBak!AJROWID = rowInTable!COSRowID
                            drBak!账面原值 = rowInTable(strFDZYZE1)
                            drBak!账面净值 = rowInTable(strFDZYJZ1)
                            drBak!调整后账面原值 = rowInTable(strFDTZHZYZ1)
                            drBak!调整后账面净值 = rowInTable(strFDTZHZYJZ1)
                            drBak!评估原值 = rowInTable(strFDPGZE1)
                            drBak!评估净值 = rowInTable(strFDPGJZ1)
                        Else
                            drBak!AJROWID = rowInTable!COSRowID
                            drBak!账面价值 = rowInTable(strFDZMJZ1)
                            drBak!调整后账面值 = rowInTable(strFDTZHZMJZ1)
                            drBak!评估价值 = rowInTable(strFDPGZ1)
                        End If

                        ' Storing both table GUIDs keeps a record of where the row went.
                        drBak!AJOutTblGuid = Me.m_TBUID
                        drBak!AJInTblGuid = CType(tblidNew, System.Guid)
                        dtBak.Rows.Add(drBak)
                    Else
                        If isAssets Then
                            drBak!AJROWID = rowInTable!COSRowID
                            drBak!账面原值 = rowInTable(strFDZYZE1)
                            drBak!账面净值 = rowInTable(strFDZYJZ1)
                            drBak!调整后账面原值 = rowInTable(strFDTZHZYZ1)
                            drBak!调整后账面净值 = rowInTable(strFDTZHZYJZ1)
                            drBak!评估原值 = rowInTable(strFDPGZE1)
                            drBak!评估净值 = rowInTable(strFDPGJZ1)
                        Else
                            drBak!AJROWID = rowInTable!COSRowID
                            drBak!账面价值 = rowInTable(strFDZMJZ1)
                            drBak!调整后账面值 = rowInTable(strFDTZHZMJZ1)
                            drBak!评估价值 = rowInTable(strFDPGZ1)
                        End If

                        drBak!AJOutTblGuid = Me.m_TBUID
                        drBak!AJInTblGuid = CType(tblidNew, System.Guid)

                    End If
                Next

                ' The project file is written only when rows were added or changed. AcceptChanges
                ' then clears the row states so that a later save sees no pending edits.
                If dtBak.GetChanges IsNot Nothing Then
                    If SavePrj(G_ProjectFileName, dtBak) <> 0 Then
                        Throw New Exception
                    End If
                    dtBak.AcceptChanges()
                End If

                ' The target's layout is judged on its own. The four branches below cover every
                ' combination of source layout and target layout.
                BlnIsMatchSpecialAssets = Me.CHKIsSpecialAsserts(CType(tblidNew, System.Guid))

                ' The same view is now pointed at the target table, so the source field map is no
                ' longer read from it after this line.
                dvFieldINF.RowFilter = "TBUID='" & CType(tblidNew, System.Guid).ToString & "'"
                dvFieldINF.Sort = "FDDisplayNo"

                If BlnIsMatchSpecialAssets = True Then
                    For Each objDRV In dvFieldINF
                        Select Case CInteger(objDRV("FDAnalysisUsed"), 0)
                            Case 256
                                strFDName2 = Trim(CString(objDRV("FDName"), ""))
                            Case 513
                                strFDZYZE2 = Trim(CString(objDRV("FDName"), ""))
                                iZYZE2 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                            Case 514
                                strFDZYJZ2 = Trim(CString(objDRV("FDName"), ""))
                                iZYJZ2 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                            Case 1025
                                strFDTZHZYZ2 = Trim(CString(objDRV("FDName"), ""))
                                iTZHZYZ2 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                            Case 1026
                                strFDTZHZYJZ2 = Trim(CString(objDRV("FDName"), ""))
                                iTZHZYJZ2 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                            Case 2049
                                strFDPGZE2 = Trim(CString(objDRV("FDName"), ""))
                                iPGZE2 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                            Case 2050
                                strFDPGJZ2 = Trim(CString(objDRV("FDName"), ""))
                                iPGJZ2 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                            Case 4097
                                iBH2 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                                strFDBH2 = Trim(CString(objDRV("FDName"), ""))
                        End Select
                    Next
                    ' An asset-layout target needs all seven value columns. The code column
                    ' strFDBH2 is optional and is checked before use.
                    If strFDName2 = "" OrElse strFDZYZE2 = "" OrElse strFDZYJZ2 = "" OrElse strFDTZHZYZ2 = "" OrElse strFDTZHZYJZ2 = "" OrElse strFDPGZE2 = "" OrElse strFDPGJZ2 = "" Then
                        Throw New Exception
                    End If
                Else

                    For Each objDRV In dvFieldINF
                        Select Case CInteger(objDRV("FDAnalysisUsed"), 0)
                            Case 256
                                strFDName2 = Trim(CString(objDRV("FDName"), ""))
                            Case 1024
                                strFDTZHZMJZ2 = Trim(CString(objDRV("FDName"), ""))
                            Case 2048
                                strFDPGZ2 = Trim(CString(objDRV("FDName"), ""))
                            Case 4097
                                iBH2 = CInteger(objDRV("FDDisplayNo"), 0) + 1
                                strFDBH2 = Trim(CString(objDRV("FDName"), ""))
                        End Select
                    Next
                    ' A plain target needs only the name, adjusted-value and appraised-value
                    ' columns.
                    If strFDName2 = "" OrElse strFDTZHZMJZ2 = "" OrElse strFDPGZ2 = "" Then
                        Throw New Exception
                    End If
                End If

                ' The target DataTable is looked up in G_DataSet by the selected identifier
                ' string. The new rows are added to this shared table directly.
                dt = G_DataSet.Tables(strTBUID)
                If dt Is Nothing Then
                    Throw New Exception
                End If

                ' New rows continue the target's numbering: with a current maximum of 12, the
                ' first moved row gets 13 and the next gets 14.
                iRowNo = GetMaxRowNo(dt) + 1

                ' This check always holds here, because BlnIsMatch can only be True when it passed
                ' earlier.
                If Me.cfgTableData.Col = 1 AndAlso Me.cfgTableData.ColSel = Me.cfgTableData.Cols.Count - 1 Then
                    For irow = Me.cfgTableData.Row To Me.cfgTableData.RowSel
                        If Me.cfgTableData(irow, 1) IsNot Nothing Then
                            rowOutTable = Me.m_dtTable.Rows.Find(Me.cfgTableData(irow, 1))

                            If rowOutTable IsNot Nothing Then
                                ' Asset source into asset target. The source grid cells for
                                ' adjusted original value, adjusted net value and appraised net
                                ' value are set to 0.
                                If isAssets And BlnIsMatchSpecialAssets Then
                                    Me.cfgTableData(irow, iTZHZYZ1) = 0
                                    Me.cfgTableData(irow, iTZHZYJZ1) = 0
                                    Me.cfgTableData(irow, iPGJZ1) = 0
                                    rowOutTable("COSDataDescribe") = CType(tblidNew, System.Guid).ToString()
                                    ' The source row is flagged iAdjustType Or 1024 Or 32, and its
                                    ' twin in the target gets iAdjustType Or 1024 Or 16. An
                                    ' increase therefore gives 1058 here and 1042 there; a
                                    ' decrease gives 1057 and 1041. COSDataDescribe on each side
                                    ' holds the other table's GUID, and both rows share COSRowID,
                                    ' which is what pairs them.
                                    rowOutTable("COSDataSource") = iAdjustType Or DB_DATASOURCE_ADJUST Or DB_ADJUST_OUT

                                    ' iBH1 stays 0 when no source field has code 4097. In that
                                    ' case the code cell is not written.
                                    If iBH1 > 0 Then Me.cfgTableData(irow, iBH1) = GetAdjustStr(CType(tblidNew, System.Guid).ToString(), DB_ADJUST_OUT)
                                    rowNew = dt.NewRow()
                                    rowNew!COSRowID = rowOutTable!COSRowID
                                    rowNew!COSRowNo = iRowNo
                                    iRowNo = iRowNo + 1
                                    ' The target row carries the source name. The target's book
                                    ' and original columns are 0, so the moved amount appears only
                                    ' in its adjusted and appraised net columns.
                                    rowNew(strFDName2) = rowOutTable(strFDName1)
                                    rowNew(strFDZYZE2) = 0
                                    rowNew(strFDZYJZ2) = 0
                                    rowNew(strFDTZHZYZ2) = 0
                                    ' A decrease flips the sign. A source net value of -500
                                    ' becomes 500 in the target, while an increase of 300 is
                                    ' copied as 300.
                                    If intAdjust = 8 Then
                                        rowNew(strFDTZHZYJZ2) = -rowOutTable(strFDZYJZ1)
                                    Else
                                        rowNew(strFDTZHZYJZ2) = rowOutTable(strFDZYJZ1)
                                    End If
                                    rowNew(strFDPGZE2) = 0
                                    If intAdjust = 8 Then
                                        rowNew(strFDPGJZ2) = -rowOutTable(strFDZYJZ1)
                                    Else
                                        rowNew(strFDPGJZ2) = rowOutTable(strFDZYJZ1)
                                    End If
                                    If strFDBH2 <> "" Then
                                        rowNew(strFDBH2) = GetAdjustStr(Me.m_TBUID.ToString(), DB_ADJUST_IN)
                                    End If
                                    rowNew!COSDataDescribe = Me.m_TBUID.ToString()
                                    rowNew!COSDataSource = iAdjustType Or DB_DATASOURCE_ADJUST Or DB_ADJUST_IN
                                    dt.Rows.Add(rowNew)
                                    ' Colours the source grid row by direction. Any other
                                    ' iAdjustType leaves the style unchanged.
                                    If iAdjustType = 2 Then
                                        SetRowStyle("AdjustRow", irow, 0)
                                    ElseIf iAdjustType = 1 Then
                                        SetRowStyle("AdjustRow1", irow, 0)
                                    End If
                                ElseIf isAssets And Not BlnIsMatchSpecialAssets Then
                                    Me.cfgTableData(irow, iTZHZYZ1) = 0
                                    Me.cfgTableData(irow, iTZHZYJZ1) = 0
                                    Me.cfgTableData(irow, iPGJZ1) = 0
                                    rowOutTable("COSDataDescribe") = CType(tblidNew, System.Guid).ToString()
                                    rowOutTable("COSDataSource") = iAdjustType Or DB_DATASOURCE_ADJUST Or DB_ADJUST_OUT
                                    If iBH1 > 0 Then Me.cfgTableData(irow, iBH1) = GetAdjustStr(CType(tblidNew, System.Guid).ToString(), DB_ADJUST_OUT)
                                    rowNew = dt.NewRow()
                                    rowNew!COSRowID = rowOutTable!COSRowID
                                    rowNew!COSRowNo = iRowNo
                                    iRowNo = iRowNo + 1
                                    rowNew(strFDName2) = rowOutTable(strFDName1)
                                    ' Only 8 and 4 set the two values. Any other intAdjust leaves
                                    ' them unset in the new row.
                                    If intAdjust = 8 Then
                                        rowNew(strFDTZHZMJZ2) = -rowOutTable(strFDZYJZ1)
                                        rowNew(strFDPGZ2) = -rowOutTable(strFDZYJZ1)
                                    ElseIf intAdjust = 4 Then
                                        rowNew(strFDTZHZMJZ2) = rowOutTable(strFDZYJZ1)
                                        rowNew(strFDPGZ2) = rowOutTable(strFDZYJZ1)
                                    End If
                                    If strFDBH2 <> "" Then
                                        rowNew(strFDBH2) = GetAdjustStr(Me.m_TBUID.ToString(), DB_ADJUST_IN)
                                    End If

                                    rowNew!COSDataDescribe = Me.m_TBUID.ToString()
                                    rowNew!COSDataSource = iAdjustType Or DB_DATASOURCE_ADJUST Or DB_ADJUST_IN
                                    dt.Rows.Add(rowNew)

                                    If iAdjustType = 2 Then
                                        SetRowStyle("AdjustRow", irow, 0)
                                    ElseIf iAdjustType = 1 Then
                                        SetRowStyle("AdjustRow1", irow, 0)
                                    End If
                                ElseIf Not isAssets And BlnIsMatchSpecialAssets Then
                                    Me.cfgTableData(irow, iTZHZMJZ1) = 0
                                    Me.cfgTableData(irow, iPGZ1) = 0
                                    rowOutTable("COSDataDescribe") = CType(tblidNew, System.Guid).ToString()
                                    rowOutTable("COSDataSource") = iAdjustType Or DB_DATASOURCE_ADJUST Or DB_ADJUST_OUT
                                    If iBH1 > 0 Then Me.cfgTableData(irow, iBH1) = GetAdjustStr(CType(tblidNew, System.Guid).ToString(), DB_ADJUST_OUT)
                                    rowNew = dt.NewRow()
                                    rowNew!COSRowID = rowOutTable!COSRowID
                                    rowNew!COSRowNo = iRowNo
                                    iRowNo = iRowNo + 1
                                    rowNew(strFDName2) = rowOutTable(strFDName1)
                                    rowNew(strFDZYZE2) = 0
                                    rowNew(strFDZYJZ2) = 0
                                    rowNew(strFDTZHZYZ2) = 0
                                    If intAdjust = 8 Then
                                        rowNew(strFDTZHZYJZ2) = -rowOutTable(strFDZMJZ1)
                                    ElseIf intAdjust = 4 Then
                                        rowNew(strFDTZHZYJZ2) = rowOutTable(strFDZMJZ1)
                                    End If
                                    rowNew(strFDPGZE2) = 0
                                    If intAdjust = 8 Then
                                        rowNew(strFDPGJZ2) = -rowOutTable(strFDZMJZ1)
                                    Else
                                        rowNew(strFDPGJZ2) = rowOutTable(strFDZMJZ1)
                                    End If
                                    If strFDBH2 <> "" Then
                                        rowNew(strFDBH2) = GetAdjustStr(Me.m_TBUID.ToString(), DB_ADJUST_IN)
                                    End If
                                    rowNew!COSDataDescribe = Me.m_TBUID.ToString()
                                    rowNew!COSDataSource = iAdjustType Or DB_DATASOURCE_ADJUST Or DB_ADJUST_IN
                                    dt.Rows.Add(rowNew)
                                    If iAdjustType = 2 Then
                                        SetRowStyle("AdjustRow", irow, 0)
                                    ElseIf iAdjustType = 1 Then
                                        SetRowStyle("AdjustRow1", irow, 0)
                                    End If
                                ElseIf Not isAssets And Not BlnIsMatchSpecialAssets Then
                                    Me.cfgTableData(irow, iTZHZMJZ1) = 0
                                    Me.cfgTableData(irow, iPGZ1) = 0
                                    rowOutTable("COSDataDescribe") = CType(tblidNew, System.Guid).ToString()
                                    rowOutTable("COSDataSource") = iAdjustType Or DB_DATASOURCE_ADJUST Or DB_ADJUST_OUT
                                    If iBH1 > 0 Then Me.cfgTableData(irow, iBH1) = GetAdjustStr(CType(tblidNew, System.Guid).ToString(), DB_ADJUST_OUT)
                                    rowNew = dt.NewRow()
                                    rowNew!COSRowID = rowOutTable!COSRowID
                                    rowNew!COSRowNo = iRowNo
                                    iRowNo = iRowNo + 1

                                    rowNew(strFDName2) = rowOutTable(strFDName1)
                                    If intAdjust = 8 Then
                                        rowNew(strFDTZHZMJZ2) = -rowOutTable(strFDZMJZ1)
                                        rowNew(strFDPGZ2) = -rowOutTable(strFDZMJZ1)
                                    ElseIf intAdjust = 4 Then
                                        rowNew(strFDTZHZMJZ2) = rowOutTable(strFDZMJZ1)
                                        rowNew(strFDPGZ2) = rowOutTable(strFDZMJZ1)
                                    End If
                                    If strFDBH2 <> "" Then
                                        rowNew(strFDBH2) = GetAdjustStr(Me.m_TBUID.ToString(), DB_ADJUST_IN)
                                    End If

                                    rowNew!COSDataDescribe = Me.m_TBUID.ToString()
                                    rowNew!COSDataSource = iAdjustType Or DB_DATASOURCE_ADJUST Or DB_ADJUST_IN
                                    dt.Rows.Add(rowNew)
                                    If iAdjustType = 2 Then
                                        SetRowStyle("AdjustRow", irow, 0)
                                    ElseIf iAdjustType = 1 Then
                                        SetRowStyle("AdjustRow1", irow, 0)
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Reopens the target table's form once the rows are in G_DataSet. It is saved
                    ' first, and then the source table's form is saved.
                    G_MainForm.CreateChildForm(5, tblidNew, 0, 0, 0, False, False, True)
                    frm = SearchMDIChild(5, tblidNew)
                    CType(frm, FrmDataChild).SaveData(False)
                    frm = SearchMDIChild(5, m_TBUID)
                    CType(frm, FrmDataChild).SaveData(False)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(TEXT_WARNING_ADJUSTERR, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
