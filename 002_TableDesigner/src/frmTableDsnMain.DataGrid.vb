' Handles editing in the three flex grids of the table designer: copy, cut and paste, right-click
' menus, cell edits in the data grid, and rebuilding that grid from the dataset. The TBUID in
' column 1 of the current c1fgTblView row selects what ShowDataView reads from TableInf, FieldInf,
' RelationInf and RowInf. ShowDataView also records each data column's FDUID in m_arrFDUID, which
' Grid_DelData and the column-resize handler index with column minus one. Each handler that
' changes data calls m_InputUndo.Backup(m_dataSet) before the change and AddUndo after it. Copy
' and cut record m_CopyRow, m_CopyCol and m_PasteFlexName, which a later paste needs.
Option Strict Off
Option Explicit On 

Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.DateAndTime
Imports C1.Win.C1List
Imports C1.Win.C1Command


Partial Public Class frmTableDsnMain

#Region "拷贝和黏贴处理"
	'拷贝和黏贴处理
	Private Sub CopyAndPaste(ByVal Flex As C1FlexGrid, ByVal KeyCode As System.Windows.Forms.Keys)

		Dim idtobj As System.Windows.Forms.IDataObject
		Dim j, i As Integer
		Dim ObjValue As Object
		Dim FlexName As String
		' Only KeyCode is examined here, so the Ctrl state is not checked in this method.
		Select Case KeyCode

			Case Keys.C  '复制 <Ctrl>_C
				FlexName = Flex.Name
				' For the two definition grids the selection is widened to columns 2 through the
				' last column. m_CopyRow counts rows whichever way the selection was dragged: Row
				' 5 with RowSel 3 gives 3.
				If StrComp(FlexName, "c1fgFldView") = 0 OrElse StrComp(FlexName, "c1fgTblView") = 0 Then
					Flex.Select(Flex.Row, 2, Flex.RowSel, Flex.Cols.Count - 1, True)
					System.Windows.Forms.Clipboard.SetDataObject(Flex.Clip, True)
					m_CopyRow = Math.Abs(Flex.RowSel - Flex.Row) + 1
				ElseIf StrComp(FlexName, "c1fgDataView") = 0 Then
					' The data grid copies the user's own rectangle and records both its row and
					' column counts, because its paste loop walks both.
					Flex.Select(Flex.Row, Flex.Col, Flex.RowSel, Flex.ColSel, False)
					System.Windows.Forms.Clipboard.SetDataObject(Flex.Clip, False)
					m_CopyRow = Math.Abs(Flex.RowSel - Flex.Row) + 1
					m_CopyCol = Math.Abs(Flex.ColSel - Flex.Col) + 1
				End If
				' The source grid's name is kept so that a later paste only lands in the same
				' grid.
				m_PasteFlexName = Flex.Name

            Case Keys.X   '剪切<Ctrl>_X
                ' The backup is taken before anything is removed, so the AddUndo at the end of
                ' this case can restore the state from before the cut.
                m_InputUndo.Backup(m_dataSet)
				Dim strFlexName As String
				strFlexName = Flex.Name
				If StrComp(strFlexName, "c1fgFldView") = 0 Then
					' The clip is put on the clipboard before DelFld runs, so the text survives
					' the deletion.
					Flex.Select(Flex.Row, 2, Flex.RowSel, Flex.Cols.Count - 1, True)
					m_CopyRow = Math.Abs(Flex.RowSel - Flex.Row) + 1
					System.Windows.Forms.Clipboard.SetDataObject(Flex.Clip)
					DelFld()
				ElseIf StrComp(strFlexName, "c1fgTblView") = 0 Then
				ElseIf StrComp(strFlexName, "c1fgDataView") = 0 Then
					' Grid_DelData deletes the RelationInf rows under this selection and redraws
					' the grid, after the text is on the clipboard.
					Flex.Select(Flex.Row, Flex.Col, Flex.RowSel, Flex.ColSel, True)
					System.Windows.Forms.Clipboard.SetDataObject(Flex.Clip, True)
					m_CopyRow = Math.Abs(Flex.RowSel - Flex.Row) + 1
					m_CopyCol = Math.Abs(Flex.ColSel - Flex.Col) + 1
					Grid_DelData()
				End If
				m_PasteFlexName = Flex.Name
				AddUndo()

			Case Keys.V '黏贴 <Ctrl>_V
                m_InputUndo.Backup(m_dataSet)
				' A paste runs only into the grid last copied or cut from. Otherwise only the
				' backup and AddUndo run.
				If StrComp(Flex.Name, m_PasteFlexName) = 0 Then '名称相同，可黏贴
					' Read as UnicodeText: Mono hands a System.String request the text narrowed to Latin-1.
					idtobj = System.Windows.Forms.Clipboard.GetDataObject
					If idtobj.GetDataPresent(Type.GetType("System.String")) Then
						If StrComp(Flex.Name, "c1fgDataView") = 0 Then '数据编辑表格
							' The selection is stretched to the grid's end so that assigning
							' Flex.Clip can spread multi-row, multi-column text from the current
							' cell. It is then collapsed back to the anchor cell.
							Flex.Select(Flex.Row, Flex.Col, Flex.Rows.Count - 1, Flex.Cols.Count - 1, False)
							ObjValue = CStr(idtobj.GetData(DataFormats.UnicodeText))
							Flex.Clip = CStr(idtobj.GetData(DataFormats.UnicodeText))
							Flex.Select(Flex.Row, Flex.Col, False)

                            ' Each pasted cell is committed through Grid_EditData using the copied
                            ' size. A 2×3 block pasted at (4,2) edits rows 4–5 and columns 2–4.
                            For j = 1 To m_CopyRow
                                For i = 1 To m_CopyCol
                                    Grid_EditData(Flex.Row + j - 1, Flex.Col + i - 1)
                                Next i
                            Next j
                            ShowDataView()
                        Else ' 表定义表格
                            ' Definition grids paste from column 2, matching the columns their
                            ' copy used.
                            Flex.Select(Flex.Row, 2, Flex.Rows.Count - 1, Flex.Cols.Count - 1, False)
                            Flex.Clip = CStr(idtobj.GetData(DataFormats.UnicodeText))
                            Flex.Select(Flex.Row, Flex.Col, False)
                            Select Case Flex.Name
                                Case "c1fgFldView"
                                    For i = 1 To m_CopyRow
                                        ' Rows whose column 2 is blank after the paste are not
                                        ' committed.
                                        If RTrim(Flex(Flex.Row + i - 1, 2)) <> "" Then
                                            ' 字段定义表格
                                            Grid_EditFld(Flex.Row + i - 1, True)
                                        End If
                                    Next i
                                    ShowFDView()
                                Case "c1fgTblView"
                                    For i = 1 To m_CopyRow
                                        ' 表定义表格
                                        If RTrim(Flex(Flex.Row + i - 1, 2)) <> "" Then
                                            Grid_EditTbl(Flex.Row + i - 1, True)
                                        End If
                                    Next i
                                    ShowTBView()
                            End Select
                        End If
                    End If
                End If
                ' AddUndo runs even when nothing was pasted.
                AddUndo()
        End Select

    End Sub

#End Region

#Region "表格UI,鼠标右键显示菜单"
	'显示右键菜单
    Private Sub c1fgTblView_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles c1fgTblView.MouseDown
        ' Only the right button opens the menu. The grid is made the active control first so that
        ' menu commands act on it.
        If eventArgs.Button = Windows.Forms.MouseButtons.Right Then
            Dim point As New Point
            point.X = eventArgs.X
            point.Y = eventArgs.Y
            Me.ActiveControl = c1fgTblView
            C1CMenuTbl.ShowContextMenu(c1fgTblView, point)
        End If
    End Sub


	'表格UI,鼠标右键显示菜单
	Private Sub c1fgFldView_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles c1fgFldView.MouseDown
		If eventArgs.Button = Windows.Forms.MouseButtons.Right Then

			Dim point As New Point
			point.X = eventArgs.X
			point.Y = eventArgs.Y

			Me.ActiveControl = c1fgFldView
			C1CMenuFld.ShowContextMenu(c1fgFldView, point)
		End If
	End Sub

	Private Sub c1fgDataView_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles c1fgDataView.MouseDown
		If eventArgs.Button = Windows.Forms.MouseButtons.Right Then
			Dim point As New Point
			point.X = eventArgs.X
			point.Y = eventArgs.Y
			Me.ActiveControl = c1fgDataView
			C1CMenuEdit.ShowContextMenu(c1fgDataView, point)
		End If
	End Sub
#End Region


#Region "表格UI,处理键盘事件"
	'C1Grid控件 键盘事件
	Private Sub c1fgTblView_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles c1fgTblView.KeyDown
		' Ctrl+Tab is marked handled so the grid does not act on it.
		If eventArgs.Control Then
			If eventArgs.KeyCode = Keys.Tab Then
				eventArgs.Handled = True
			End If
		End If
    End Sub
#End Region


#Region "表格UI，编辑数据事件"
	' 编辑数据
    Private Sub c1fgDataView_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgDataView.AfterEdit
        ' AfterEdit events raised while ShowDataView clears the grid are ignored.
        If m_bGirdClear Then Exit Sub
        Debug.WriteLine("用户操作：修改数据")
        Debug.Flush()
        m_InputUndo.Backup(m_dataSet)
        ' After a double-click the cell is overwritten with m_strFormula, and both the formula and
        ' the flag are reset.
        If m_bDbClick Then
            c1fgDataView(c1fgDataView.Row, c1fgDataView.Col) = m_strFormula
            m_strFormula = ""
            m_bDbClick = False
        End If

        ' A blanked cell deletes its record. If the cell was already blank when entered
        ' (m_blnIsNewREFormula, set in EnterCell), the handler exits before AddUndo.
        If RTrim(c1fgDataView(c1fgDataView.Row, c1fgDataView.Col)) = "" Then
            '内容为空，删除记录
            If m_blnIsNewREFormula Then Exit Sub
            Grid_DelData()
        Else
            ' The grid is redrawn only when Grid_EditData returns True.
            If Grid_EditData(c1fgDataView.Row, c1fgDataView.Col) Then
                ShowDataView()
            End If
        End If
        AddUndo()
	End Sub

#End Region


#Region "表格UI，TAB选项卡事件"
	Private Sub TabControl1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabControl1.SelectedIndexChanged
		' Tab index 1 is the data maintenance page. Any other page clears and disables the formula
		' tools.
		If TabControl1.SelectedIndex = 1 Then
			'数据维护页面
			'设置数据维护为活动控件
			Me.ActiveControl = c1fgDataView
			ShowDataView()
		Else
			' 其他页面
			Me.ActiveControl = c1fgFldView
			'禁用公式编辑工具
			btnFxFor.Enabled = False
			txtFormula.Text = ""
			txtFormula.Enabled = False
			'工具开放
            If c1fgFldView.Enabled Then
                cmdNewFld.Enabled = True
                cmdDelFld.Enabled = True
                cmdFDInfo.Enabled = True
            End If
            ShowFDView()
        End If
    End Sub
#End Region


#Region "表格UI，修改列宽事件"
    Private Sub c1fgDataView_AfterResizeColumn(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgDataView.AfterResizeColumn
        Debug.WriteLine("用户操作：改变列宽")
        Debug.Flush()
        Dim drArr() As DataRow
        Dim strTbuid, strFduid As String

        ' A new width is stored only when a table row is selected and a data column (not header
        ' column 0) was resized. Column n maps to m_arrFDUID(n-1).
        strTbuid = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
        If RTrim(strTbuid) <> "" Then
            If eventArgs.Col > 0 Then
                m_InputUndo.Backup(m_dataSet)

                strFduid = m_arrFDUID(eventArgs.Col - 1)
                drArr = m_dataSet.Tables("FieldInf").Select("TBUID='" & strTbuid & "' AND FDUID='" & strFduid & "'")
                ' The width is written only when exactly one FieldInf row matches, and only then
                ' is SetCanAdd called.
                If drArr.Length = 1 Then
                    drArr(0)("FDDisplayWidth") = c1fgDataView.Cols(eventArgs.Col).Width
                    m_InputUndo.SetCanAdd()
                End If
                AddUndo()
            End If
        End If
    End Sub
#End Region


#Region "表格UI，获得焦点事件"
    Private Sub c1fgDataView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgDataView.GotFocus
        '工具开放

        If c1fgDataView.Enabled Then
            cmdCut.Enabled = True
            txtFormula.Enabled = True
            btnFxFor.Enabled = True
        End If

    End Sub

#End Region

#Region "表格UI，改变单元格内容事件"
    '表格UI，改变单元格内容事件
    Private Sub txtFormula_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFormula.TextChanged

        '在edit选中模式下编辑没办法触发afteredit事件
        '增加activecontrol=cifvgdataview的判断
        If Me.ActiveControl Is c1fgDataView Or Me.ActiveControl Is txtFormula Then
            ' The formula box writes into the current cell when the grid or the box is active.
            ' Header row 0 and header column 0 are never written.
            If c1fgDataView.Row > 0 And c1fgDataView.Col > 0 Then
                c1fgDataView.Item(c1fgDataView.Row, c1fgDataView.Col) = txtFormula.Text
            End If
        End If
    End Sub


    Private Sub c1fgDataView_ChangeEdit(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles c1fgDataView.ChangeEdit
        ' Mirrors the in-cell editor text into the formula box while typing.
        If c1fgDataView.Row > 0 And c1fgDataView.Col > 0 Then
            txtFormula.Text = c1fgDataView.Editor.Text
        End If
    End Sub

#End Region

#Region "表格UI,失去焦点 检查错误状态"
    '失去焦点 检查错误状态
    Private Sub c1fgDataView_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles c1fgDataView.EnterCell
        Dim dvRelationInf As System.Data.DataView
        Dim strTbuid, strFduid, strRouid As String
        Dim ErrState As System.Int32

        Try


            '当前数据库中不存在
            If m_dataSet Is Nothing Then Throw New System.Exception()

            dvRelationInf = New System.Data.DataView(m_dataSet.Tables("RelationInf"))

            ' m_bCellChange is cleared on each cell entry. CellChanged sets it again.
            m_bCellChange = False

            ' Records whether the cell was blank on entry. AfterEdit uses this to skip deleting a
            ' blank cell that never held a record.
            If c1fgDataView.Row > 0 And c1fgDataView.Col > 0 Then
                If RTrim(c1fgDataView(c1fgDataView.Row, c1fgDataView.Col)) = "" Then
                    m_blnIsNewREFormula = True
                Else
                    m_blnIsNewREFormula = False
                End If
            End If

            ' Row or column 0 passes this test, so header text is also shown in the formula box.
            If c1fgDataView.Row >= 0 And c1fgDataView.Col >= 0 Then
                '数据维护控件中显示公式
                txtFormula.Text = CStr(c1fgDataView.Item(c1fgDataView.Row, c1fgDataView.Col))
                '获取各种信息
                strTbuid = RTrim(CString(c1fgTblView.GetData(c1fgTblView.Row, 1), ""))
                strFduid = GetFDUID(strTbuid, c1fgDataView.Col)
                strRouid = GetROUID(strTbuid, c1fgDataView.Row)
                '显示错误状态
                If strRouid <> "" Then

                    ' The REFormulaState of the matching RelationInf row picks the error text.
                    ' When there is no match, or no ROUID for the row, the status bar is cleared.
                    dvRelationInf.RowFilter = "TBUID='" & strTbuid & "' AND FDUID='" & strFduid & "' AND ROUID='" & strRouid & "'"
                    If dvRelationInf.Count > 0 Then
                        ErrState = CInteger(dvRelationInf(0)("REFormulaState"), 0)
                        StatusBarPanelErrInfo.Text = GetErrText(ErrState)
                    Else
                        StatusBarPanelErrInfo.Text = ""
                    End If
                Else
                    StatusBarPanelErrInfo.Text = ""
                End If
            Else
                StatusBarPanelErrInfo.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtFormula_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormula.LostFocus
        If RTrim(txtFormula.Text) <> "" Then  '公式不能为空值
            m_InputUndo.Backup(m_dataSet)
            If Grid_EditData(c1fgDataView.Row, c1fgDataView.Col) Then
                ShowDataView()
            End If
            AddUndo()
        End If
    End Sub

    Private Sub c1fgDataView_CellChanged(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgDataView.CellChanged
        ' CellChanged also fires for programmatic writes, such as ShowDataView filling the grid.
        m_bCellChange = True
        ' A replacement from the find dialog (on this grid, Tag FLEXGRID_DATA) is taken into the data as a typed edit is.
        If m_bReplace And m_iReplace = FLEXGRID_DATA Then c1fgDataView_AfterEdit(c1fgDataView, eventArgs)
    End Sub
#End Region


#Region "表格UI，显示数据表格"
    '显示数据表格
    Private Sub ShowDataView()

        Dim rowTb, rowFd, rowRe, rowRow As DataRow
        Dim i, j, rowCnt, rowno As Integer
        Dim dvRE As DataView
        Dim strTbuid, strFormula As String
        Dim style As C1.Win.C1FlexGrid.CellStyle

        ' m_bGirdClear stays True only during Clear, which stops AfterEdit from treating the
        ' emptied cells as user deletions.
        m_bGirdClear = True
        c1fgDataView.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 0, 0, c1fgDataView.Rows.Count - 1, c1fgDataView.Cols.Count - 1)
        m_bGirdClear = False

        Dim iTotalCols As Integer = 0
        strTbuid = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
        If RTrim(strTbuid) <> "" Then

            rowTb = m_dataSet.Tables("TableInf").Rows.Find(strTbuid)
            If Not rowTb Is Nothing Then
                c1fgDataView.Enabled = True
                ' The column count is the table's field count plus one header column. A table with
                ' no fields gets a disabled one-cell grid.
                iTotalCols = m_dataSet.Tables("FieldInf").Select("TBUID='" & strTbuid & "'").Length + 1
                If iTotalCols = 1 Then
                    Initialize(c1fgDataView, 1, 1, 1, 1, 20, 0)
                    '禁用表格编录
                    c1fgDataView.Enabled = False
                Else
                    ' m_arrFDUID holds one slot per field, indexed by FDDisplayNo - 1. Three
                    ' fields give four columns and slots 0 to 2.
                    ReDim m_arrFDUID(iTotalCols - 2)
                    ' 由表相关的字段，获得所有字段的UID
                    If CInteger(rowTb("TBType"), 0) = 2 AndAlso CInteger(rowTb("TBPreDefineWXHkm"), 0) <> 1 Then
                        ' 非矩阵
                        Initialize(c1fgDataView, 2, iTotalCols, 1, 1, 35, 0)
                        ' Tables with TBType 2 and TBPreDefineWXHkm other than 1 get two rows, and
                        ' adding or deleting rows is turned off.
                        c1fgDataView.AllowAddNew = False
                        cmdDataAddRow.Enabled = False
                        cmdDataDelRow.Enabled = False
                    Else
                        ' All other tables get DATAVIEW_MAXROWS rows, and row adding is allowed.
                        Initialize(c1fgDataView, DATAVIEW_MAXROWS, iTotalCols, 1, 1, 35, 0)
                        c1fgDataView.AllowAddNew = True
                        cmdDataAddRow.Enabled = True
                        cmdDataDelRow.Enabled = True
                    End If
                    SetColData(c1fgDataView, 0, RE_COL_HEAD_NO, 30, CELL_NUMBER, "", "", False)
                    ' Each field becomes the column at its FDDisplayNo. Its header is the field
                    ' name followed by the GetFormulaShowFD text in brackets.
                    For Each rowFd In m_dataSet.Tables("FieldInf").Select("TBUID='" & strTbuid & "'")
                        SetColData(c1fgDataView, CInt(rowFd("FDDisplayNo")), RTrim(CStr(rowFd("FDName"))) & "(" & GetFormulaShowFD(GetGuidString(rowFd("FDUID"))) & ")", CDbl(rowFd("FDDisplayWidth")), CELL_TEXTSTRING, "", "", False)
                        m_arrFDUID(CInteger(rowFd("FDDisplayNo"), 0) - 1) = GetGuidString(rowFd("FDUID"))
                    Next

                    If Not m_arrFDUID Is Nothing Then
                        If m_arrFDUID.Length <> 0 Then

                            rowRe = Nothing
                            rowCnt = 1
                            For j = 1 To m_arrFDUID.Length
                                ' For field column j, every RelationInf row of that field is
                                ' placed at the RORowNo of its RowInf row. Relations without a
                                ' RowInf row are skipped.
                                For Each rowRe In m_dataSet.Tables("RelationInf").Select("TBUID='" & strTbuid & "'" & " AND FDUID='" & m_arrFDUID(j - 1) & "'")
                                    rowRow = m_dataSet.Tables("RowInf").Rows.Find(rowRe("ROUID"))
                                    If Not rowRow Is Nothing Then
                                        rowno = CInteger(rowRow("RORowNo"), 0)
                                        c1fgDataView.Item(rowno, 0) = rowno
                                        strFormula = RTrim(CString(rowRe("REFormula"), ""))
                                        ' State 0 is run through ChangeFormulaToShow and shown
                                        ' right-aligned only when that returns 0. Otherwise the
                                        ' cell stays empty. Any other state, including a missing
                                        ' one (default -1), shows the raw formula in the error
                                        ' style.
                                        If CInteger(rowRe("REFormulaState"), -1) = 0 Then ' 正确的公式才转换
                                            If ChangeFormulaToShow(strFormula, strTbuid) = 0 Then
                                                c1fgDataView.Item(rowno, j) = strFormula
                                                style = c1fgDataView.Styles(DATA_STYTLE_RIGHT)
                                                c1fgDataView.SetCellStyle(rowno, j, style)
                                            End If
                                        Else
                                            c1fgDataView.Item(rowno, j) = strFormula
                                            style = c1fgDataView.Styles(DATA_STYTLE_ERR)
                                            c1fgDataView.SetCellStyle(rowno, j, style)
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    Else
                        Initialize(c1fgDataView, 1, 1, 1, 1, 20, 0)
                    End If

                    ' Row headers 1 through m_iMaxRENo are numbered even when those rows hold no
                    ' data.
                    m_iMaxRENo = GetMaxRENo(strTbuid)
                    For i = 1 To m_iMaxRENo
                        c1fgDataView.Item(i, 0) = i
                    Next i
                End If
            Else
                Initialize(c1fgDataView, 1, 1, 1, 1, 20, 0)
                c1fgDataView.Enabled = False
            End If
        Else
            Initialize(c1fgDataView, 1, 1, 1, 1, 20, 0)
            c1fgDataView.Enabled = False
        End If
    End Sub
#End Region

#Region "表格UI，删除数据处理"
    '删除数据处理
    Private Sub Grid_DelData()

        Dim i, RowCnt As Integer
        Dim strTbuid As String
        Dim strFduid As String
        Dim rowRe As DataRow

        ' Every cell in the selection rectangle is visited, whatever the drag direction. Row 6
        ' with RowSel 4 and Col 3 with ColSel 2 covers rows 4–6 and columns 2–3, six cells.
        strTbuid = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")

        If RTrim(strTbuid) <> "" Then
            For RowCnt = System.Math.Min(c1fgDataView.Row, c1fgDataView.RowSel) To System.Math.Max(c1fgDataView.Row, c1fgDataView.RowSel)     ' 所有删除行
                For i = System.Math.Min(c1fgDataView.Col, c1fgDataView.ColSel) To System.Math.Max(c1fgDataView.Col, c1fgDataView.ColSel)     ' 所有删除列
                    strFduid = m_arrFDUID(i - 1)
                    If RTrim(strFduid) <> "" Then
                        rowRe = FindRERow(strTbuid, strFduid, RowCnt)
                        If Not rowRe Is Nothing Then
                            ' SetCanAdd is called only when a relation row was actually deleted.
                            rowRe.Delete()
                            m_InputUndo.SetCanAdd()
                        End If
                    End If
                Next
            Next

            ' The grid is rebuilt from the dataset so that deleted relations disappear from view.
            ShowDataView()
        End If
    End Sub
#End Region


#Region "表格UI，处理键盘事件"
    '表格UI，处理键盘事件
    Private Sub c1fgDataView_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles c1fgDataView.KeyDown
        ' The Delete key deletes the selected cells, with a backup taken before and AddUndo called
        ' after.
        Select Case eventArgs.KeyCode
            Case Keys.Delete
                Debug.WriteLine("用户操作：点击Del删除数据")
                Debug.Flush()
                m_InputUndo.Backup(m_dataSet)
                Grid_DelData()
                AddUndo()
        End Select
    End Sub
#End Region

End Class
