' Handles the table tree grid of the main designer form. It loads a template file into the shared
' in-memory DataSet m_dataSet, asks whether to save it, closes it, and edits its TableInf rows
' through c1fgTblView. ShowTBView rebuilds the grid from TableInf, and the hidden column 1 of each
' row carries that table's TBUID, which the other handlers use to find the DataRow again. Editing
' handlers follow one order: m_InputUndo.Backup snapshots the data set, the change is applied,
' AddUndo records it, and the grid is usually redrawn. m_bGirdClear is raised while the grid is
' cleared by code so that AfterEdit ignores those edits, and the table commands are re-enabled
' from the selected row's TBLevel on EnterCell, GotFocus and LostFocus.
Option Strict Off
Option Explicit On
Imports TableDesigner.basCommon
Imports TableDesigner.basCreateImage
Imports TableDesigner.basMain
Imports TableDesigner.basDBio
Imports TableDesigner.basFormulaEdit

Partial Public Class frmTableDsnMain
    Inherits System.Windows.Forms.Form

#Region "程序主体"
#Region "通用Private函数"
    '==================================================文件菜单
    Private Function PromptMsgSaveDialog() As MsgBoxResult
        '显示保存提示消息
        '------------------------------------------
        Dim strFileName As String
        Dim FName As String

        ' The user is asked only when the data set has unsaved changes. Otherwise the function
        ' returns its default value, which matches none of Yes, No or Cancel, so callers treat it
        ' as "nothing to do".
        If m_dataSet.HasChanges Then
            '询问是否保存
            PromptMsgSaveDialog = MsgBox(USR_IS_SAVE, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, Me.Text)
            Select Case PromptMsgSaveDialog
                Case MsgBoxResult.Yes
                    '保存数据文件
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    ' Invalidate followed by Update repaints the form at once, so the wait cursor
                    ' shows before the save blocks the UI thread.
                    Me.Invalidate()
                    Me.Update()

                    ' An empty m_strTMPFileName means the data has no file yet. The name is built
                    ' from TEUName in the first TemplateInf row under the configured save path,
                    ' and a backslash is inserted only when the path does not already end with
                    ' one.
                    If m_strTMPFileName = "" Then
                        FName = RTrim(CStr(m_dataSet.Tables("TemplateInf").Rows(0)("TEUName")))
                        If Strings.Right(G_RegInfo.strTplSavePath, 1) = "\" Then
                            strFileName = G_RegInfo.strTplSavePath & FName & ".tpl"
                        Else
                            strFileName = G_RegInfo.strTplSavePath & "\" & FName & ".tpl"
                        End If
                        '文件   为原始模板文件另存为
                        While System.IO.File.Exists(strFileName)
                            strFileName = Mid(RTrim(strFileName), 1, Len(RTrim(strFileName)) - 4) & "1.tpl"
                        End While
                        ' The path is stored before saving, so later saves go to this same file
                        ' even if this save does not return 0.
                        m_strTMPFileName = strFileName
                        ' SaveToDB returns 0 on success. Only then does AcceptChanges clear
                        ' HasChanges and the path go to SetRecFileList. The third argument is True
                        ' for this first save and False for a save to an existing file.
                        If SaveToDB(m_strTMPFileName, m_dataSet, True) = 0 Then
                            m_dataSet.AcceptChanges()
                            SetRecFileList(m_strTMPFileName)
                        End If
                    Else
                        ' When G_FromZCPGFileName is set, SetTmpModifiedTable runs before every
                        ' save to an existing file.
                        If G_FromZCPGFileName <> "" Then
                            SetTmpModifiedTable()
                        End If
                        If SaveToDB(m_strTMPFileName, m_dataSet, False) = 0 Then
                            Debug.WriteLine("保存成功完成!")
                            Debug.Flush()
                            m_dataSet.AcceptChanges()
                        End If
                    End If
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                ' No discards the changes by closing the template. Cancel leaves everything as it
                ' is, and the caller sees the returned value.
                Case MsgBoxResult.No
                    '不保存数据文件，清除数据
                    AfterCloseTplEvent()
                Case MsgBoxResult.Cancel
                Case Else
            End Select
        Else
            '不作保存处理
        End If
    End Function

    ''' <summary>
    ''' Clear drops the rows and Reset drops the tables and schema, so OpenDB rebuilds the data set
    ''' from nothing. The file name is kept, and the three grids are enabled, whatever OpenDB
    ''' returns.
    ''' </summary>
    Private Sub DataLoad(ByVal strDBFileName As String)
        '将strDBFileName指向的文件加载到内存数据库中
        m_dataSet.Clear()
        '进行准确的清除数据的工作
        m_dataSet.Reset()
        m_strTMPFileName = strDBFileName
        If OpenDB(strDBFileName, m_dataSet, OPEN_ALL_TABLE) = 0 Then
            ' Accepting right after loading means the loaded rows do not count as changes, so
            ' PromptMsgSaveDialog will not ask about an unedited file.
            m_dataSet.AcceptChanges()
        End If
        ''根据表内容进行表、字段视图显示
        ShowTBView()
        c1fgTblView.Enabled = True
        c1fgFldView.Enabled = True
        c1fgDataView.Enabled = True
    End Sub

    ''关闭模板事件
    Private Sub AfterCloseTplEvent()
        Dim fgBase As C1.Win.C1FlexGrid.C1FlexGrid

        ' Emptying m_strTMPFileName makes the next save go through the new-file naming branch of
        ' PromptMsgSaveDialog.
        m_strTMPFileName = ""
        m_dataSet.Clear()
        m_dataSet.Reset()
        ' m_bGirdClear stays True while grids are cleared by code, so AfterEdit does not write
        ' these changes back to the data set.
        m_bGirdClear = True
        c1fgFldView.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, 0, c1fgFldView.Rows.Count - 1, c1fgFldView.Cols.Count - 1)
        ' Outline levels are reset to 0 so no indentation remains once the rows are emptied.
        For intIdx As Integer = 1 To c1fgTblView.Rows.Count - 1
            c1fgTblView.Rows.Item(intIdx).Node.Level = 0
        Next
        c1fgTblView.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, 0, c1fgTblView.Rows.Count - 1, c1fgFldView.Cols.Count - 2)
        '清除数据记录
        c1fgDataView.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 0, 0, c1fgDataView.Rows.Count - 1, c1fgDataView.Cols.Count - 1)
        '第一行
        fgBase = c1fgDataView
        Initialize(fgBase, 1, 2, 1, 1, 20, 0)
        c1fgDataView = fgBase

        ' From here the grids and commands stay disabled until DataLoad enables the grids again.
        m_bGirdClear = False
        c1fgTblView.Enabled = False
        c1fgFldView.Enabled = False
        c1fgDataView.Enabled = False
        SetEnable(False)

        Me.Text = FORM_TEXT
    End Sub

    ''' <summary>
    ''' Empties the undo history and turns the undo command off through SetUndoCom(False).
    ''' </summary>
    Private Sub UndoClear()
        m_InputUndo.Clear()
        SetUndoCom(False)
    End Sub
#End Region

#Region "通用函数"
#Region "Table页面"
    ''' <summary>
    ''' Row 0 is the header and is kept. Every other row is expanded and set to outline level 0, so
    ''' the tree is flat before ShowTBView fills it again.
    ''' </summary>
    Private Sub Table_Init()
        Dim i As Integer
        '初始化表页面
        '---------------------------------------
        m_bGirdClear = True
        c1fgTblView.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, 0, c1fgTblView.Rows.Count - 1, c1fgTblView.Cols.Count - 1)
        For i = 1 To c1fgTblView.Rows.Count - 1
            c1fgTblView.Rows.Item(i).Node.Expanded = True
            c1fgTblView.Rows.Item(i).Node.Level = 0
        Next

        m_bGirdClear = False
    End Sub

    ''' <summary>
    ''' EditTBData receives True here and False from the info and double-click handlers. In each
    ''' case it sits between Backup and AddUndo so the dialog's changes form one undo step.
    ''' </summary>
    Private Sub cmdNewTbl_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdNewTbl.Click
        Debug.WriteLine("用户操作：新建表")
        Debug.Flush()
        m_InputUndo.Backup(m_dataSet)
        EditTBData(True)
        AddUndo()
    End Sub

    Private Sub cmdTBInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdTBInfo.Click
        Debug.WriteLine("用户操作：显示表信息")
        Debug.Flush()
        m_InputUndo.Backup(m_dataSet)
        EditTBData(False)
        AddUndo()
    End Sub

    Private Sub c1fgTblView_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles c1fgTblView.DoubleClick
        '编辑修改表数据
        Debug.WriteLine("用户操作：双击表信息")
        Debug.Flush()
        m_InputUndo.Backup(m_dataSet)
        EditTBData(False)
        AddUndo()
    End Sub

    ''' <summary>
    ''' A double-click on column 3, the table type column written by SetTBRowData, opens the table
    ''' dialog. Setting Cancel stops the grid's own handling of that double-click.
    ''' </summary>
    Private Sub c1fgTblView_BeforeDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles c1fgTblView.BeforeDoubleClick
        If c1fgTblView.Col = 3 Then
            m_InputUndo.Backup(m_dataSet)
            EditTBData(False)
            AddUndo()
            eventArgs.Cancel = True
        End If
    End Sub

    Private Sub cmdDelTbl_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdDelTbl.Click
        Dim strGUID As String
        Dim objDataRow As DataRow
        Dim strUpGradeUID As String
        Dim bTableMXY As Boolean

        Debug.WriteLine("用户操作：删除表")
        Debug.Flush()
        ' Rows 1 and 2 are never deleted by this command.
        If c1fgTblView.Row < 3 Then
            Exit Sub
        End If
        '根据表ID（隐含列1）来删除表数据
        strGUID = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
        bTableMXY = False
        If RTrim(CStr(strGUID <> "")) Then
            '备份此时对话框状态
            m_InputUndo.Backup(m_dataSet)

            objDataRow = m_dataSet.Tables("TableInf").Rows.Find(strGUID)
            ' If the GUID is not found, strUpGradeUID stays Nothing and bTableMXY stays False for
            ' ReCheckFormular.
            If Not (objDataRow Is Nothing) Then
                strUpGradeUID = GetGuidString(objDataRow("TBUIDUpLevel"))
                ' bTableMXY records whether the deleted table had TBType 1.
                If CInteger(objDataRow("TBType"), 0) = 1 Then
                    bTableMXY = True
                End If
            End If
            ' Positions are adjusted before the table and its subtables are removed. Formulas are
            ' then rechecked against the former parent, AddUndo records the step, and the tree is
            ' redrawn.
            RowsLeverPositionChange(c1fgTblView.Row, False)
            '2.删除此表的所有子表
            DelChildTbl(strGUID)
            ReCheckFormular(strUpGradeUID, FORMULAR_TB_DEL, bTableMXY)
            AddUndo()
            '刷新显示
            ShowTBView()
        End If
    End Sub

    ''' <summary>
    ''' Edits made while m_bGirdClear is set come from code and are ignored.
    ''' </summary>
    Private Sub c1fgTblView_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgTblView.AfterEdit
        Dim str As String

        If m_bGirdClear Then
            Exit Sub
        End If
        Debug.WriteLine("用户操作：修改表数据事件")
        Debug.Flush()
        ' Column 1 holds the hidden TBUID. An edit there sets the cell to an empty string and
        ' returns without touching the data set.
        If c1fgTblView.Col = 1 Then
            c1fgTblView.Item(c1fgTblView.Row, c1fgTblView.Col) = ""
            Exit Sub
        End If
        '备份此时对话框状态
        m_InputUndo.Backup(m_dataSet)
        ' Grid_EditTbl writes the edited grid row back into TableInf between the undo backup and
        ' AddUndo. ShowTBView then redraws the whole tree from the data.
        Grid_EditTbl(c1fgTblView.Row, False)

        AddUndo()
        '刷新显示
        If c1fgTblView.Col = 3 Then
        End If

        ShowTBView()
    End Sub

    Private Sub c1fgTblView_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles c1fgTblView.EnterCell
        Dim objDataRow As DataRow
        Dim strGUID As String
        Dim i As Integer
        Dim fontColor As C1.Win.C1FlexGrid.CellStyle

        ' Entering a cell clears m_bCellChange and refreshes the right-hand view. Tab index 1
        ' shows the data view, and any other tab shows the field view.
        m_bCellChange = False
        If TabControl1.SelectedIndex = 1 Then
            ShowDataView()
        Else
            ShowFDView()
        End If
        ' Every column of the current row gets the ROWS_FOCUS style, which is taken from
        ' c1fgDataView's style collection.
        For i = 1 To c1fgTblView.Cols.Count - 1
            fontColor = c1fgDataView.Styles(ROWS_FOCUS)
            c1fgTblView.SetCellStyle(c1fgTblView.Row, i, fontColor)
        Next i
        strGUID = RTrim(CString(c1fgTblView.GetData(c1fgTblView.Row, 1), ""))
        ' Command rules by the selected row: with no TBUID, only New is enabled; at TBLevel 0,
        ' only Info is enabled. Above level 9 the states are left as they were. Any other level
        ' enables Info, New and Delete. Up and Down stay off on row 3 or when G_FromZCPGFileName
        ' is set.
        If strGUID <> "" Then
            objDataRow = m_dataSet.Tables("TableInf").Rows.Find(strGUID)
            If Not objDataRow Is Nothing Then
                StatusBarPanelTBName.Text = RTrim(CString(objDataRow("TBUName"), ""))
            Else
                StatusBarPanelTBName.Text = ""
                ' When the TBUID is not found in TableInf, the status bar is cleared and the
                ' command states are left unchanged.
                Exit Sub
            End If
            If objDataRow("TBLevel") = 0 Then
                cmdNewTbl.Enabled = False
                cmdDelTbl.Enabled = False
                cmdShowSub.Enabled = False
                cmdHideSub.Enabled = False

                cmdUpgrd.Enabled = False
                cmdDowngrd.Enabled = False
                cmdTBInfo.Enabled = True

            ElseIf objDataRow("TBLevel") > 9 Then
                Exit Sub
            Else

                cmdTBInfo.Enabled = True
                cmdNewTbl.Enabled = True
                cmdDelTbl.Enabled = True

                SetEnableShowHideCMD()
                If c1fgTblView.Row = 3 Then
                    cmdUpgrd.Enabled = False
                    cmdDowngrd.Enabled = False
                Else
                    If G_FromZCPGFileName = "" Then
                        SetEnableUpDownCMD()
                    Else
                        cmdUpgrd.Enabled = False
                        cmdDowngrd.Enabled = False
                    End If
                End If
            End If
        Else
            StatusBarPanelTBName.Text = ""
            cmdNewTbl.Enabled = True
            cmdDelTbl.Enabled = False
            cmdShowSub.Enabled = False
            cmdHideSub.Enabled = False

            cmdUpgrd.Enabled = False
            cmdDowngrd.Enabled = False
            cmdTBInfo.Enabled = False
        End If
    End Sub

    Private Sub c1fgTblView_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles c1fgTblView.GotFocus
        Dim objDataRow As DataRow
        Dim strGUID As String

        ' Cut and the formula box are turned off while the table grid has focus.
        cmdCut.Enabled = False
        txtFormula.Text = ""
        txtFormula.Enabled = False
        btnFxFor.Enabled = False
        If c1fgTblView.Enabled = True Then
            ' A row without a TBUID disables every table command here, New included, unlike
            ' EnterCell, which leaves New enabled.
            If c1fgTblView(c1fgTblView.Row, 1) = "" Then
                cmdNewTbl.Enabled = False
                cmdDelTbl.Enabled = False
                cmdShowSub.Enabled = False
                cmdHideSub.Enabled = False

                cmdUpgrd.Enabled = False
                cmdDowngrd.Enabled = False
                cmdTBInfo.Enabled = False

            Else
                ' After Reset the data set has no tables, and this check keeps the TableInf lookup
                ' from running in that state. Unlike EnterCell, this branch does not check
                ' G_FromZCPGFileName before enabling Up and Down.
                If m_dataSet.Tables.Count > 0 Then
                    strGUID = RTrim(CString(c1fgTblView.GetData(c1fgTblView.Row, 1), ""))
                    objDataRow = m_dataSet.Tables("TableInf").Rows.Find(strGUID)
                    If Not objDataRow Is Nothing Then
                        If objDataRow("TBLevel") = 0 Then
                            cmdNewTbl.Enabled = False
                            cmdDelTbl.Enabled = False
                            cmdShowSub.Enabled = False
                            cmdHideSub.Enabled = False

                            cmdUpgrd.Enabled = False
                            cmdDowngrd.Enabled = False
                            cmdTBInfo.Enabled = True
                        ElseIf objDataRow("TBLevel") > 9 Then
                            Exit Sub
                        Else
                            cmdTBInfo.Enabled = True
                            cmdNewTbl.Enabled = True
                            cmdDelTbl.Enabled = True

                            SetEnableShowHideCMD()
                            If c1fgTblView.Row = 3 Then
                                cmdUpgrd.Enabled = False
                                cmdDowngrd.Enabled = False
                            Else
                                SetEnableUpDownCMD()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub c1fgTblView_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles c1fgTblView.LostFocus
        ' With the table grid unfocused, none of its table commands are available. Mono gives the
        ' focus to an open menu of the main menu (another window); the commands stay for it.
        If Form.ActiveForm IsNot Me Then Exit Sub
        cmdNewTbl.Enabled = False
        cmdDelTbl.Enabled = False
        cmdShowSub.Enabled = False
        cmdHideSub.Enabled = False

        cmdUpgrd.Enabled = False
        cmdDowngrd.Enabled = False
        cmdTBInfo.Enabled = False
    End Sub

    Private Sub c1fgTblView_CellChanged(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgTblView.CellChanged
        ' m_bCellChange records that a cell changed since the last EnterCell, which resets it to
        ' False.
        m_bCellChange = True
        ' When m_bReplace is set and m_iReplace is FLEXGRID_TABLE, each changed cell is stored
        ' immediately as its own undo step.
        If m_bReplace Then
            If m_iReplace = FLEXGRID_TABLE Then
                '备份此时对话框状态
                m_InputUndo.Backup(m_dataSet)
                Grid_EditTbl(eventArgs.Row, False)
                AddUndo()
            End If
        End If
    End Sub

    '======================================================显示表视图
    Private Sub ShowTBView()
        Dim objDataView As DataView
        Dim objDataRowView As DataRowView
        Dim intIdx As Integer

        ' A missing data set leaves the grid as it is.
        If m_dataSet Is Nothing Then
            '未定义数据集，退出
            Exit Sub
        End If

        Table_Init()
        intIdx = 1
        objDataView = New DataView(m_dataSet.Tables("TableInf"))
        ' The filter keeps TBLevel 0 and 1, sorted by level and then by position. Level 0 rows are
        ' written as they are. Each level 1 row is followed at once by its whole subtree, through
        ' SetChildData.
        objDataView.Sort = "TBLevel,TBLevelPosition"
        objDataView.RowFilter = "TBLevel< 2"
        ' Worked example: a level 0 row R, and level 1 rows A at position 1 and B at position 2,
        ' where A has a child A1. These fill grid rows 1 R, 2 A, 3 A1 and 4 B, because intIdx is
        ' passed ByRef and goes up by one for each row written.
        For Each objDataRowView In objDataView
            If CInteger(objDataRowView("TBLevel"), 0) = 0 Then
                SetTBRowData(objDataRowView, intIdx)
            Else
                SetTBRowData(objDataRowView, intIdx)
                SetChildData(objDataRowView, intIdx)
            End If
        Next
        ' A current row below 1 would point at the header, so it is moved to the first data row
        ' before the side view is refreshed.
        c1fgTblView.Row = IIf(c1fgTblView.Row < 1, 1, c1fgTblView.Row)

        If TabControl1.SelectedIndex = 1 Then
            ShowDataView()
        Else
            ShowFDView()
        End If


    End Sub

    ''' <summary>
    ''' Writes the rows whose TBUIDUpLevel equals this row's TBUID, in TBLevelPosition order. Each
    ''' child is written and then its own children, depth first, so a subtree always sits directly
    ''' under its parent. A row whose TBUIDUpLevel matches no row reached from the shown roots is
    ''' never written.
    ''' </summary>
    Private Sub SetChildData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)
        Dim objDataRowView1 As DataRowView
        Dim objDataView As DataView

        If objDataRowView Is Nothing Then
            Exit Sub
        End If

        objDataView = New DataView(m_dataSet.Tables("TableInf"))
        objDataView.Sort = "TBLevelPosition"
        objDataView.RowFilter = "TBUIDUpLevel='" & GetGuidString(objDataRowView("TBUID")) & "'"
        For Each objDataRowView1 In objDataView
            SetTBRowData(objDataRowView1, intIdx)
            SetChildData(objDataRowView1, intIdx)
        Next
    End Sub

    Private Sub SetTBRowData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)
        Dim fgTB As C1.Win.C1FlexGrid.C1FlexGrid

        If objDataRowView Is Nothing Then
            Exit Sub
        End If
        fgTB = c1fgTblView

        ' Column 1 receives the TBUID, which the other handlers read back to find the DataRow.
        fgTB.SetData(intIdx, 1, GetGuidString(objDataRowView("TBUID")))
        ' The row whose TBUID matches G_FromZCPGTableId is selected, and its grid index is stored
        ' as a string in G_FromTblViewIndex.
        If (G_FromZCPGTableId <> "") And (G_FromZCPGTableId = GetGuidString(objDataRowView("TBUID"))) Then
            G_FromTblViewIndex = CStr(intIdx)
            c1fgTblView.Select(intIdx, 1)
        End If

        fgTB(intIdx, 0) = intIdx
        fgTB(intIdx, 2) = objDataRowView("TBUName")
        ' TBType 0, 1 and 2 map to the three type captions. Any other value leaves column 3 as
        ' Table_Init cleared it.
        If Val(objDataRowView("TBType")) = 0 Then
            fgTB(intIdx, 3) = TABLAE_KIND_HZ
        ElseIf Val(objDataRowView("TBType")) = 1 Then
            fgTB(intIdx, 3) = TABLAE_KIND_MXY
        ElseIf Val(objDataRowView("TBType")) = 2 Then
            fgTB(intIdx, 3) = TABLAE_KIND_MXW
        End If

        ' When G_FromZCPGFileName is set, the type column cannot be edited in the grid.
        If G_FromZCPGFileName <> "" Then
            c1fgTblView.Cols(3).AllowEditing = False
        End If
        '根据表的级次设置其前面空出的行列数
        fgTB.Rows.Item(intIdx).Node.Level = IIf(CInteger(objDataRowView("TBLevel"), 0) = 0, 0, CInteger(objDataRowView("TBLevel"), 0) - 1)
        fgTB(intIdx, 4) = objDataRowView("TBDescribe")
        intIdx = intIdx + 1
        fgTB = Nothing
    End Sub
#End Region
#End Region

#Region "CommandEvent"

    '=====================================================调整表的等级
    Private Sub cmdDowngrd_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdDowngrd.Click
        Dim objDataRow As DataRow
        Dim strGUID As String
        Dim intLevel As Integer
        Dim strPartentUIDStr As String

        Debug.WriteLine("用户操作：点击表降级")
        Debug.Flush()
        ' Only rows after row 3 can be moved down, and the command states are refreshed after
        ' every attempt.
        If c1fgTblView.Row > 3 Then
            strGUID = RTrim(CString(c1fgTblView.GetData(c1fgTblView.Row, 1), ""))
            If strGUID <> "" Then


                objDataRow = m_dataSet.Tables("TableInf").Rows.Find(strGUID)
                If Not objDataRow Is Nothing Then
                    ' intLevel starts at this table's TBLevel and is passed ByRef to
                    ' GetChildLever. ChangeGrade moves the grid row in only when the result is
                    ' below 9.
                    intLevel = CInteger(objDataRow("TBLevel"), 0)
                    '检查自身子表的级次
                    GetChildLever(strGUID, intLevel)

                    '判断子表的最大级次，避免超限
                    If intLevel < 9 Then
                        ChangeGrade(c1fgTblView, FLEXGIRD_MOVEIN)
                    End If
                    ' The grid move is detected by comparison: the data is changed only when the
                    ' row's outline level now exceeds TBLevel minus 1. The backup is therefore
                    ' taken after the grid moved but before TableInf changes.
                    If CInteger(objDataRow("TBLevel"), 0) - 1 < c1fgTblView.Rows(c1fgTblView.Row).Node.Level Then
                        '进行数据的备份
                        m_InputUndo.Backup(m_dataSet)
                        strPartentUIDStr = GetGuidString(objDataRow("TBUIDUpLevel"))
                        RowsLeverPositionChange(c1fgTblView.Row, False)
                        ChangeChildGrade(strGUID, False)

                        ' The new parent is the row SearchUpGradTBUID finds one outline level
                        ' higher, above the current row. GetLeverPosition then gives this table
                        ' its position under that parent.
                        objDataRow("TBUIDUpLevel") = GetGUIDByStr(SearchUpGradTBUID(c1fgTblView.Rows(c1fgTblView.Row).Node.Level - 1, c1fgTblView.Row))
                        objDataRow("TBLevelPosition") = GetLeverPosition(c1fgTblView.Rows(c1fgTblView.Row).Node.Level, GetGuidString(objDataRow("TBUIDUpLevel")), c1fgTblView.Row)

                        ' The old parent is rechecked with FORMULAR_TB_GRADECHANGE_CHECKRIGHT and the moved table
                        ' with FORMULAR_TB_GRADECHANGE_CHECKERR.
                        ReCheckFormular(strPartentUIDStr, FORMULAR_TB_GRADECHANGE_CHECKRIGHT, False)

                        ReCheckFormular(strGUID, FORMULAR_TB_GRADECHANGE_CHECKERR, False)
                        ' SetCanAdd is called just before AddUndo, as in cmdUpgrd_Click, after the
                        ' backup taken above.
                        m_InputUndo.SetCanAdd()
                        AddUndo()
                    End If
                End If
            End If
            SetEnableUpDownCMD()
        End If
    End Sub

    Private Sub cmdUpgrd_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdUpgrd.Click
        Dim strGUID As String
        Dim objDataRow As DataRow
        Dim strLevelPosition As String
        Dim intNewPosition As Integer
        Dim strUPGradeUIDStr As String

        If c1fgTblView.Row > 3 Then
            Debug.WriteLine("用户操作：点击表升级")
            Debug.Flush()
            strGUID = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
            If strGUID <> "" Then
                objDataRow = m_dataSet.Tables("TableInf").Rows.Find(strGUID)
                If Not objDataRow Is Nothing Then
                    ' Tables at TBLevel 1 or below cannot move out.
                    If CInteger(objDataRow("TBLevel"), 0) > 1 Then
                        '进行数据的备份
                        m_InputUndo.Backup(m_dataSet)
                        ' The old parent and old position are saved before the grid and data
                        ' change, because SetUpGradeDBUID needs them after the move.
                        strUPGradeUIDStr = GetGuidString(objDataRow("TBUIDUpLevel"))
                        strLevelPosition = CStr(CInteger(objDataRow("TBLevelPosition"), 0))

                        ChangeGrade(c1fgTblView, FLEXGIRD_MOVEOUT)
                        ChangeChildGrade(strGUID, True)

                        ' After ChangeGrade moves the row out, TBLevel is set from the new outline
                        ' level plus 1, which is the reverse of SetTBRowData's mapping. For
                        ' example, outline 1 gives TBLevel 2.
                        objDataRow("TBLevel") = c1fgTblView.Rows(c1fgTblView.Row).Node.Level + 1
                        objDataRow("TBUIDUpLevel") = GetGUIDByStr(SearchUpGradTBUID(c1fgTblView.Rows(c1fgTblView.Row).Node.Level - 1, c1fgTblView.Row))
                        intNewPosition = GetLeverPosition(c1fgTblView.Rows(c1fgTblView.Row).Node.Level, GetGuidString(objDataRow("TBUIDUpLevel")), c1fgTblView.Row)
                        objDataRow("TBLevelPosition") = intNewPosition

                        RowsLeverPositionChange(c1fgTblView.Row, True)
                        ' The position is assigned again after RowsLeverPositionChange, so this
                        ' table ends with intNewPosition whatever that call wrote to it.
                        objDataRow("TBLevelPosition") = intNewPosition

                        SetUpGradeDBUID(strGUID, strUPGradeUIDStr, CInt(strLevelPosition))
                        ' The old parent is rechecked with FORMULAR_TB_GRADECHANGE_CHECKRIGHT and
                        ' the moved table with FORMULAR_TB_GRADECHANGE_CHECKERR, the same pair
                        ' used for moving down.
                        ReCheckFormular(strUPGradeUIDStr, FORMULAR_TB_GRADECHANGE_CHECKRIGHT, False)

                        ReCheckFormular(strGUID, FORMULAR_TB_GRADECHANGE_CHECKERR, False)
                        m_InputUndo.SetCanAdd()
                        AddUndo()
                    End If
                End If
            End If
            SetEnableUpDownCMD()
        End If
    End Sub
#End Region
#End Region

End Class
