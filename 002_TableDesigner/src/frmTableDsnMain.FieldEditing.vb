' Handles editing of the field list of the selected table: the field grid, the field-detail
' dialog, field deletion and renumbering, toolbar clipboard and find/replace, and undo. A grid
' edit flows from AfterEdit or CellChanged into Grid_EditFld, which validates the name and writes
' the row into the FieldInf table of m_dataSet. ShowFDView then redraws the grid from that table.
' Each change follows the same order: m_InputUndo.Backup before the change, SetCanAdd after it,
' then AddUndo. m_bCellChange, m_bReplace and m_iReplace are flags shared between grid events and
' the toolbar handlers.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List

Partial Public Class frmTableDsnMain
    Inherits System.Windows.Forms.Form

#Region " --------界面内部常数定义-------- "

#End Region

#Region " --------界面内部变量定义-------- "

    '用于回滚的变量

    '控制事件不被触发

    '当前已有字段的最大字段号

    '记录输入时单元格是否发生了变化

#End Region

#Region " --------自定义事件定义-------- "

#End Region

#Region " --------System事件定义-------- "

#Region " --------C1.Win事件定义-------- "
    ''' <summary>
    ''' Entering a cell resets the change flag, so Grid_EditFld only marks an undo step for edits
    ''' typed in the current cell. Column 1 holds the field UID, so a blank UID means a row with no
    ''' saved field, which cannot be opened or deleted.
    ''' </summary>
    Private Sub c1fgFldView_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgFldView.EnterCell
        '单元格没有被修改

        m_bCellChange = False
        If c1fgFldView(c1fgFldView.Row, 1) = "" Then
            cmdFDInfo.Enabled = False
            cmdDelFld.Enabled = False
        Else
            cmdFDInfo.Enabled = True
            cmdDelFld.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' On focus, the formula box and its button are cleared and disabled. The field commands are
    ''' re-enabled only when the grid itself is enabled.
    ''' </summary>
    Private Sub c1fgFldView_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c1fgFldView.GotFocus

        txtFormula.Text = ""
        txtFormula.Enabled = False
        btnFxFor.Enabled = False

        If c1fgFldView.Enabled = True Then
            If c1fgFldView(c1fgFldView.Row, 1) = "" Then
                cmdFDInfo.Enabled = False
                cmdDelFld.Enabled = False
            Else
                cmdFDInfo.Enabled = True
                cmdDelFld.Enabled = True
            End If
            cmdCut.Enabled = True
            cmdNewFld.Enabled = True
        End If
    End Sub
    Private Sub c1fgFldView_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c1fgFldView.LostFocus
        ' GotFocus turns these back on only when the grid is enabled. Mono gives the focus to an
        ' open menu of the main menu (another window); the commands stay for it.
        If Form.ActiveForm IsNot Me Then Exit Sub
        cmdNewFld.Enabled = False
        cmdDelFld.Enabled = False
        cmdFDInfo.Enabled = False
    End Sub

    ''' <summary>
    ''' Commits a finished cell edit. The two guard throws land in the empty Catch, which simply
    ''' skips the write while the grid is being cleared or no data is loaded.
    ''' </summary>
    Private Sub c1fgFldView_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgFldView.AfterEdit

        Try
            If m_bGirdClear Then
                Throw New Exception
            End If

            If (m_dataSet.Tables.Count = 0) Then
                Throw New Exception
            End If

            Debug.WriteLine("用户操作：用户修改字段信息")
            Debug.Flush()

            '添加回滚信息
            m_InputUndo.Backup(m_dataSet)

            '将数据插入到数据表
            Grid_EditFld(c1fgFldView.Row)

            'Undo
            Call AddUndo()

            ' Redraws the field grid from FieldInf so that values normalised by Grid_EditFld
            ' appear, such as the right-trimmed name and the new UID.
            ShowFDView()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Records that the current cell was edited; Grid_EditFld checks this flag before marking an
    ''' undo step. Changes made while the grid is being cleared are ignored.
    ''' </summary>
    Private Sub c1fgFldView_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles c1fgFldView.CellChanged

        If m_bGirdClear Then
            Exit Sub
        End If

        '单元格被修改
        m_bCellChange = True

        '处理替换的情况
        If m_bReplace Then
            ' During find/replace, each changed cell gets its own backup, write and undo step.
            ' This only happens when the grid's Tag read at the dialog open was FLEXGRID_FIELD.
            If m_iReplace = FLEXGRID_FIELD Then
                '添加回滚信息
                m_InputUndo.Backup(m_dataSet)

                '将数据插入到数据表
                Grid_EditFld(e.Row)

                'Undo
                Call AddUndo()
            End If
        End If

    End Sub

#End Region

#End Region

#Region " --------数据处理部分-------- "

    ''' <summary>
    ''' Opens the field-detail dialog, either to add a field or to edit the selected one. After OK,
    ''' it updates numbering, formulas and undo. The Finally block disposes the dialog on every
    ''' path, including the early Exit Sub returns.
    ''' </summary>
    Private Sub EditFdData(ByVal bInsert As Boolean)
        Dim dlgFD As frmFDInfo
        Dim dr As DataRow
        Dim i As Integer
        Dim sTbUID As String
        Dim sFdUID As String

        dlgFD = New frmFDInfo()
        Try

            ' Column 1 of each grid holds the UID: the table UID in the table grid and the field
            ' UID in the field grid.
            sTbUID = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
            sFdUID = CString(c1fgFldView.GetData(c1fgFldView.Row, 1), "")
            If RTrim(sTbUID) = "" Then
                Exit Sub
            End If

            ' Add mode applies when the caller asks to insert or the selected row has no field. In
            ' either mode, CtlEnbale is set only for tables created from the dictionary.
            If sFdUID = "" OrElse bInsert Then         '（添加）
                If G_FromZCPGTableId <> "" Then             '从字典创建的表
                    dlgFD.CtlEnbale = True                  '第一次生成可修改的输入框
                End If

            Else
                dlgFD.SelFDUID = sFdUID                     '选定字段的UID

                If G_FromZCPGTableId <> "" Then             '从字典创建的表
                    dlgFD.CtlEnbale = False
                End If
            End If

            '字段信息编辑屏的选择行
            If c1fgFldView.Row > m_iMaxFdNo + 1 Then
                ' Clamps the target row so a new field lands right after the last one. For
                ' example, with m_iMaxFdNo = 5 and row 9 selected, SelRow becomes 6.
                dlgFD.SelRow = m_iMaxFdNo + 1
            Else
                dlgFD.SelRow = c1fgFldView.Row
            End If

            '选定表的UID
            dlgFD.SelTBUID = sTbUID

            If dlgFD.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' In add mode the field count goes up. If the selection sits above the new last
            ' number, the rows from the selection down are renumbered starting one higher. For
            ' example, selecting row 3 gives rows 3, 4 and 5 the display numbers 4, 5 and 6.
            If bInsert = True Or sFdUID = "" Then       '添加
                m_iMaxFdNo += 1
                If c1fgFldView.Row < m_iMaxFdNo Then        '插入
                    ChangeFldNo(c1fgFldView.Row, c1fgFldView.Row + 1)     '调整后续字段的显示位置
                End If
            End If

            '判断关系性计算字段公式
            Call ReCheckFormular(sTbUID, FORMULAR_COL_ADD, False)

            ' The view is refreshed and an undo step is marked only when the dialog reports a real
            ' change.
            If dlgFD.HasFDInfoChanged() = True Then
                m_InputUndo.SetCanAdd()
                ShowFDView()
            End If

            Return
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ex.Source)
        Finally
            dlgFD.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Deletes every field in the selected row range, in either drag direction, from FieldInf and
    ''' from the grid. It then closes the numbering gap and rechecks formulas.
    ''' </summary>
    Private Sub DelFld()
        Dim Rows As Integer

        Dim bDelFlag As Boolean
        Dim dr As DataRow
        Dim sFdUID As String
        Dim sTbUID As String
        Dim iFdType As Integer

        '字段类型
        iFdType = CInteger(c1fgFldView.GetData(c1fgFldView.Row, 5), 1)
        ' Column 5 holds the field kind (filled only under -tNM; blank counts as 1). Values below
        ' 1 mark original fields, which cannot be deleted.
        If iFdType < 1 Then
            ' Column 5 holds the field kind, and a blank value counts as 1. Any value below 1
            ' blocks the whole deletion, but only the current row is checked.
            MsgBox("该字段是原有字段，无法删除。", MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If

        sTbUID = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
        If RTrim(sTbUID) = "" Then
            Exit Sub
        End If

        ' Each row in the range has its grid content cleared, even when no matching data row was
        ' found. Only a real data-row deletion sets bDelFlag.
        For Rows = Math.Min(c1fgFldView.Row, c1fgFldView.RowSel) To Math.Max(c1fgFldView.Row, c1fgFldView.RowSel)

            '字段代码
            sFdUID = CString(c1fgFldView.GetData(Rows, 1), "")
            If RTrim(sFdUID) <> "" Then
                '从数据表删除
                dr = m_dataSet.Tables("FieldInf").Rows.Find(sFdUID)

                If dr Is Nothing = False Then
                    dr.Delete()
                    bDelFlag = True
                End If
            End If

            '从显示数据表删除
            c1fgFldView.Rows(Rows).Clear(ClearFlags.Content)
        Next

        If bDelFlag = True Then

            ' Renumbers the rows after the deleted block, starting from the first deleted
            ' position. For example, after deleting rows 2–4, row 5 gets 2 and row 6 gets 3.
            Call ChangeFldNo(Math.Max(c1fgFldView.Row, c1fgFldView.RowSel) + 1, Math.Min(c1fgFldView.Row, c1fgFldView.RowSel))

            '将数据表重新显示到界面上
            ShowFDView()                    '只要删除前有删除动作,则回滚队列必须有相应的动作压栈

            '判断关系性计算字段公式
            Call ReCheckFormular(sTbUID, FORMULAR_COL_DEL, False)

            '添加回滚信息
            m_InputUndo.SetCanAdd()
        End If
    End Sub

    ''' <summary>
    ''' Walks the field grid from iStartRow to the end and writes consecutive FDDisplayNo values
    ''' starting at iNo. Blank rows and UIDs not found in FieldInf are skipped and do not use up a
    ''' number.
    ''' </summary>
    Private Sub ChangeFldNo(ByVal iStartRow As Integer, ByVal iNo As Integer)
        Dim dlgFD As frmFDInfo
        Dim i As Integer
        Dim dr As DataRow
        Dim sFdUID As String

        Dim sTbUID As String

        sTbUID = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
        If sTbUID = "" Then
            Exit Sub
        End If

        With c1fgFldView
            '显示到画面
            For i = iStartRow To .Rows.Count - 1
                sFdUID = CString(.GetData(i, 1), "")
                If RTrim(sFdUID) <> "" Then
                    '更新数据表
                    dr = m_dataSet.Tables("FieldInf").Rows.Find(sFdUID)

                    If dr Is Nothing = False Then
                        dr("FDDisplayNo") = iNo
                        iNo += 1
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Validates the name in column 2 of a grid row and then inserts or updates the matching
    ''' FieldInf row. When bCopy is set, a duplicate name is renamed automatically instead of being
    ''' rejected.
    ''' </summary>
    Private Sub Grid_EditFld(ByVal iEditRow As Integer, Optional ByVal bCopy As Boolean = False)
        Dim dr As DataRow
        Dim uuid As Guid
        Dim i As Integer
        Dim drFind As DataRow
        Dim sFdName As String
        Dim sUID As String
        ' Names containing any of these characters are rejected, and the name cell is cleared.
        Dim cBadChars As Char() = {"["c, "]"c, "!"c, "."c, "'"c, "~"c, "`"c}
        Dim sTbUID As String

        sTbUID = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
        sUID = CString(c1fgFldView.GetData(iEditRow, 1), "")
        If sTbUID = "" Then
            Exit Sub
        End If

        '去掉名称前后空格
        sFdName = Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(2))

        '检查是否可添加
        If sFdName = "" Then
            MsgBox(USW_FDNM_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        Else
            If sFdName.IndexOfAny(cBadChars) <> -1 Then
                MsgBox(USW_FDNM_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text)
                c1fgFldView.Rows(iEditRow).Item(2) = ""
                Exit Sub
            End If
        End If

        If sUID = "" Then   '新增记录
            ' In copy mode, "1" is appended until the name is unique. For example, if "Amt" and
            ' "Amt1" both exist, the name becomes "Amt11". The process gives up once the name
            ' reaches 64 characters.
            If bCopy = True Then
                '复制新增的情况下自动编码
                While IsFDNameExist(sTbUID, sFdName)  '表中已有相同名称
                    If sFdName.Length < 64 Then
                        sFdName &= "1"
                    Else
                        MsgBox(USW_FDNM_IS_TOO_LONG, MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End If
                End While
            Else
                If IsFDNameExist(sTbUID, sFdName) = True Then  '表中已有相同名称
                    MsgBox(USW_FDNM_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
            End If


            ' 创建数据行
            dr = m_dataSet.Tables("FieldInf").NewRow()
            ' The new GUID is also written back to grid column 1. Later edits of this row then
            ' take the update branch instead of adding another field.
            uuid = System.Guid.NewGuid()
            dr.Item(0) = GetGUIDByStr(sTbUID)
            dr.Item(1) = uuid
            c1fgFldView.Rows(iEditRow).Item(1) = uuid.ToString()
            dr.Item(2) = sFdName
            dr.Item(3) = Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(4)) & ""

            ' The type text in column 3 selects the stored type and display width: 60 for integer,
            ' 80 for double or date, and 120 for anything else, including blank, which is stored
            ' as string.
            If Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(3)) = FDTYPE_INT Then
                dr.Item(4) = DB_FDTYPE_INT   '整数
                dr.Item(6) = 60
            ElseIf Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(3)) = FDTYPE_DBL Then
                dr.Item(4) = DB_FDTYPE_DOUBLE   '实数
                dr.Item(6) = 80
            ElseIf Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(3)) = FDTYPE_DATE Then
                dr.Item(4) = DB_FDTYPE_DATE   '日期
                dr.Item(6) = 80
            Else
                dr.Item(4) = DB_FDTYPE_STRING   '字符
                dr.Item(6) = 120
            End If

            ' The new field takes the next field number. The same number is shown in grid column
            ' 0.
            m_iMaxFdNo += 1
            dr.Item(5) = m_iMaxFdNo    '字段编号
            dr.Item(7) = 2   '字段位置(代码定义)
            dr.Item(8) = 0   '独立字段编号
            dr.Item(9) = 10   '字段显示顺序
            dr.Item(10) = 1   '字段是否主键
            dr.Item(11) = 0   '能否作为参与计算的字段

            '将记录添加到数据表
            m_dataSet.Tables("FieldInf").Rows.Add(dr)

            c1fgFldView.Rows(iEditRow).Item(0) = m_iMaxFdNo

            '判断关系性计算字段公式
            Call ReCheckFormular(sTbUID, FORMULAR_COL_ADD, False)

            '添加回滚信息
            m_InputUndo.SetCanAdd()
        Else
            '修改
            drFind = m_dataSet.Tables("FieldInf").Rows.Find(sUID)
            If Not drFind Is Nothing Then
                ' The duplicate-name check runs only when the right-trimmed name actually changed,
                ' so saving a row under its own name does not report a clash.
                If Microsoft.VisualBasic.RTrim(drFind("FDName")) <> sFdName Then
                    If bCopy = True Then
                        '复制新增的情况下自动编码
                        While IsFDNameExist(sTbUID, sFdName)  '表中已有相同名称
                            If sFdName.Length < 64 Then
                                sFdName &= "1"
                            Else
                                MsgBox(USW_FDNM_IS_TOO_LONG, MsgBoxStyle.Exclamation, Me.Text)
                                Exit Sub
                            End If
                        End While
                    Else
                        If IsFDNameExist(sTbUID, sFdName) = True Then  '表中已有相同名称
                            MsgBox(USW_FDNM_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
                            Exit Sub
                        End If
                    End If

                End If

                drFind("FDName") = sFdName
                drFind("FDDescribe") = Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(4)) & ""

                If Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(3)) = FDTYPE_INT Then
                    drFind("FDType") = DB_FDTYPE_INT   '整数
                    drFind("FDDisplayWidth") = 60
                ElseIf Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(3)) = FDTYPE_DBL Then
                    drFind("FDType") = DB_FDTYPE_DOUBLE   '实数
                    drFind("FDDisplayWidth") = 80
                ElseIf Microsoft.VisualBasic.RTrim(c1fgFldView.Rows(iEditRow).Item(3)) = FDTYPE_DATE Then
                    drFind("FDType") = DB_FDTYPE_DATE   '日期
                    drFind("FDDisplayWidth") = 80
                Else
                    drFind("FDType") = DB_FDTYPE_STRING   '字符
                    drFind("FDDisplayWidth") = 120
                End If

                ' The type and name are always written back, but an undo step is marked only if a
                ' cell was edited since the last cell entry.
                If m_bCellChange = True Then
                    '添加回滚信息
                    m_InputUndo.SetCanAdd()
                End If
            End If
        End If
    End Sub

#End Region

#Region " --------与工具栏的交互-------- "

    '工具栏实现部分
    '2007.07.28 剪切
    Private Sub cmdCut_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCut.Click
        Debug.WriteLine("用户操作：剪切")
        Debug.Flush()

        ' These commands act only when a grid has focus, passing the matching shortcut key to
        ' CopyAndPaste; otherwise they do nothing.
        If TypeOf Me.ActiveControl Is C1FlexGrid Then
            CopyAndPaste(CType(Me.ActiveControl, C1FlexGrid), Keys.X)
        End If
    End Sub

    '2007.07.28 复制
    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopy.Click
        Debug.WriteLine("用户操作：复制")
        Debug.Flush()

        If TypeOf Me.ActiveControl Is C1FlexGrid Then
            CopyAndPaste(CType(Me.ActiveControl, C1FlexGrid), Keys.C)
        End If
    End Sub

    '2007.07.28 粘贴
    Private Sub cmdPaste_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPaste.Click
        Debug.WriteLine("用户操作：粘贴")
        Debug.Flush()

        If TypeOf Me.ActiveControl Is C1FlexGrid Then
            CopyAndPaste(CType(Me.ActiveControl, C1FlexGrid), Keys.V)
        End If
    End Sub

    '2007.07.28 查找
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFind.Click
        Debug.WriteLine("用户操作：查找")
        Debug.Flush()

        '声明对话框
        Dim dlgFind As New frmFind(Me)

        ' m_bReplace stays true only while the modal dialog is open. This lets CellChanged record
        ' each replaced cell separately. If no grid is active, the flag is reset at once.
        m_bReplace = True
        If TypeOf Me.ActiveControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
            ' The grid's Tag holds its kind; CellChanged writes to FieldInf only when it equals
            ' FLEXGRID_FIELD.
            m_iReplace = CType(Me.ActiveControl.Tag, Integer)
            dlgFind.ShowDialog(Me.ActiveControl, False)
        End If
        m_bReplace = False

    End Sub

    '2007.07.28 替换
    Private Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdReplace.Click
        Debug.WriteLine("用户操作：替换")
        Debug.Flush()

        '声明对话框
        Dim dlgFind As New frmFind(Me)

        m_bReplace = True
        If TypeOf Me.ActiveControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
            m_iReplace = CType(Me.ActiveControl.Tag, Integer)
            dlgFind.ShowDialog(Me.ActiveControl, True)
        End If
        m_bReplace = False

    End Sub

    '2007.07.28 撤消
    Private Sub cmdUndo_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUndo.Click
        Debug.WriteLine("用户操作：撤消")
        Debug.Flush()

        ' Restores m_dataSet from the undo store. The undo command is disabled once nothing is
        ' left. The table grid is then redrawn from the restored data.
        m_InputUndo.Undo(m_dataSet)

        If m_InputUndo.Count < 1 Then SetUndoCom(False)

        ShowTBView()
    End Sub

    ''' <summary>
    ''' Pushes the pending undo step and enables the undo command when the store holds at least one
    ''' step.
    ''' </summary>
    Private Sub AddUndo()
        '添加撤销
        m_InputUndo.Add()

        If m_InputUndo.Count > 0 Then
            SetUndoCom(True)
        End If
    End Sub

#End Region

End Class
