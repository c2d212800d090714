' Backs a receipt-data editing form: the constructor loads per-table settings, SaveData writes the
' edited table into the shared G_DataSet and the project file, and the grid handlers check
' keystrokes and re-derive dependent cells after each edit. Data flows from grid cells through
' EditData into m_dtTable, and SaveData later swaps that table into G_DataSet before the global
' recalculation. m_intCellChangeCause is shared state that callers set before writing cells, and
' it decides how much of cfgTableData_CellChanged runs. The value 10 makes that handler return at
' once, so code that writes cells sets 10 and restores the previous value afterwards. The undo
' history lives in m_Undo, and every change to it is followed by SetRedoUndoEnable so the Undo and
' Redo commands match it.
Imports C1.Win.C1FlexGrid
Imports System.Data
Imports C1.Win.C1Command
Imports System.Math
Imports System.Collections.Generic
Imports C1.Win.C1Input

Partial Public Class FrmReceiptData
    Inherits FrmMdiChild

#Region "私有变量及全局常量"


    Private SUBTOTAL_BACKCOLOR As Color = Color.LightYellow     ' 小计/汇总行的背景颜色
    Private TOTAL_BACKCOLOR As Color = Color.GreenYellow        ' 总计行的背景颜色

#End Region

#Region "属性及方法"

    ''' <summary>
    ''' guidUID must be a key of the Receipts_Inf table, because Rows.Find returns Nothing for an
    ''' unknown key and indexing that result fails before the form is built.
    ''' </summary>
    Public Sub New(ByVal guidUID As Guid, ByVal strTbName As String)

        m_TBUID = guidUID
        Me.Tag = guidUID
        m_RecTBName = strTbName
        m_chgFDDisplyWidthFlag = False
        m_Undo = New clsUndo
        m_intCellChangeCause = 0
        m_Formular = New Collection
        m_RowSubTotal = New Collection
        ' The RSType value, passed through CInteger with a fallback of 0, becomes the table type
        ' that CellChanged branches on: 1 takes the list path, 2 the depreciation-sharing path,
        ' and other values the general path.
        m_intTblType = basCommon.CInteger(G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID)("RSType"), 0)

        m_bAnalysisLoad = False
        m_dtAnalysis = New DataTable
        ' View mode 1 is the only mode in which KeyDown handles the clipboard, undo and find
        ' shortcuts.
        m_intDataViewMode = 1
        m_bReLoad = True

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub
    Public ReadOnly Property IsDataChanged() As Boolean
        Get
            ' GetChanges returns Nothing when no row has been added, modified or deleted since the
            ' last AcceptChanges, so this turns True after any edit and back to False after a
            ' successful save.
            If (Not m_dtTable.GetChanges Is Nothing) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub SaveData(Optional ByVal blnIsSaveAllTables As Boolean = False)
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Exit Sub inside Try still runs Finally, so the status is reset even when nothing is
            ' saved.
            If CheckCurrentSystemExecute(True) Then
                Exit Sub
            End If
            G_MainForm.lblStatus2.Text = "更新数据中..."
            G_MainForm.lblStatus2.Refresh()

            ' Changed column widths are written before the table itself is saved, so they go into
            ' the same save.
            If m_chgFDDisplyWidthFlag Then                                         '更改数据列显示宽度后存盘
                SetFDDisplayChanges()
            End If
            If Not blnIsSaveAllTables Then
                ' SavePrj returning True is treated as failure; the throw lands in the Catch,
                ' which tells the user, so AcceptChanges, the table swap and the recalculation
                ' are skipped and the changes stay pending.
                If SavePrj(G_ProjectFileName, m_dtTable) Then
                    Throw New Exception
                End If
                ' AcceptChanges runs only after its save has returned, so the rows stay marked as
                ' changed if that save throws.
                m_dtTable.AcceptChanges()
                If SavePrj(G_ProjectFileName, G_DataSet.Tables("INF_EvaluateInf")) Then
                    Throw New Exception
                End If
                G_DataSet.Tables("INF_EvaluateInf").AcceptChanges()

            End If


            m_chgFDDisplyWidthFlag = False
            ' Replaces the dataset's table registered under m_RecTBName with the form's own table
            ' object, so ReGatherCalculate and the full dataset save below work on the edited
            ' rows. This runs in both modes.
            G_DataSet.Tables.Remove(m_RecTBName)
            G_DataSet.Tables.Add(m_dtTable)

            If Not blnIsSaveAllTables Then
                G_MainForm.lblStatus2.Text = "汇总数据中..."
                G_MainForm.lblStatus2.Refresh()
                ' The recalculation must follow the table swap; run earlier, it would work on the
                ' table the dataset held before.
                ReGatherCalculate(m_Formular, G_DataSet, 0)
                If SavePrj(G_ProjectFileName, G_DataSet) Then
                    Throw New Exception
                End If

                G_DataSet.AcceptChanges()
            End If
            ' The undo history is emptied only once the save has succeeded.
            ClearUndoRedoAfterSave()

        Catch ex As Exception
            MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, m_RecTBName)
        Finally
            G_MainForm.lblStatus2.Text = ""
            G_MainForm.lblStatus2.Refresh()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reverts both the form's table and the shared Table_FixRow table to their last accepted
    ''' state, and only once the form's table has been loaded.
    ''' </summary>
    Public Sub RejectTableDataChanges()
        If Not m_dtTable Is Nothing Then
            m_dtTable.RejectChanges()
            G_DataSet.Tables("Table_FixRow").RejectChanges()
        End If
    End Sub


    ''' <summary>
    ''' SetRedoUndoEnable refreshes the Undo and Redo commands, whose Enabled state KeyDown checks
    ''' before calling UnDo or ReDo.
    ''' </summary>
    Public Sub ClearUndoRedoAfterSave()
        m_Undo.Clear()
        SetRedoUndoEnable()
    End Sub
    Public Sub AddUndo(ByVal collectAdd As Collection)
        m_Undo.Add(collectAdd)
        SetRedoUndoEnable()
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
#End Region

#Region "处理 FlexGrid 事件"
    Private Sub cfgTableData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgTableData.KeyDown
        ' A selection from column 1 to the last column deletes whole rows; any other selection
        ' only clears cell data.
        If e.KeyCode = Keys.Delete Then
            If cfgTableData.Col = 1 AndAlso cfgTableData.ColSel = cfgTableData.Cols.Count - 1 Then
                DelRows()
            Else
                FGrid_DelData()
            End If
        End If

        ' The clipboard, undo and find shortcuts work only in view mode 1, the mode the
        ' constructor sets.
        If e.Control Then
            If m_intDataViewMode = 1 Then
                Select Case e.KeyCode
                    Case Keys.C         '复制
                        CopyAndPaste(Keys.C)
                    Case Keys.V         '粘贴
                        CopyAndPaste(Keys.V)
                    Case Keys.X         '剪切
                        CopyAndPaste(Keys.X)
                    Case Keys.Z         '撤消(ctrl + Z)、重复(ctrl + shift + Z)
                        ' Ctrl+Shift+Z redoes and Ctrl+Z undoes, each only while its command is
                        ' enabled, so an empty history does nothing.
                        If e.Shift Then
                            If C1cmdRedo.Enabled Then
                                ReDo()
                            End If
                        Else
                            If C1cmdUndo.Enabled Then
                                UnDo()
                            End If
                        End If
                    Case Keys.F         '查找(ctrl + F)、替换(ctrl + R)
                        If C1cmdFind.Visible Then FindAndReplace(False)
                    Case Keys.R
                        If C1cmdReplace.Visible Then FindAndReplace(True)
                End Select
            End If
        End If
    End Sub

    '该过程按输入字符控制文本框内输入的内容
    Private Sub cfgTableData_KeyPressEdit(ByVal sender As System.Object, ByVal e As KeyPressEditEventArgs) Handles cfgTableData.KeyPressEdit
        Dim strMyText As String

        ' Date columns are skipped before the editor is cast to TextBox below.
        If cfgTableData.Cols(e.Col).DataType Is GetType(Date) Then
            Exit Sub
        End If

        Dim tmpTxtBox As TextBox = CType(cfgTableData.Editor, TextBox)

        '文本框内能输入的内容的最大长度
        If cfgTableData.Cols(cfgTableData.Col).DataType Is GetType(String) Then
            strMyText = tmpTxtBox.Text

            ' A string column's maximum length is held in the column's UserData. When the text has
            ' reached it and no selection would be replaced, every key except Backspace (character
            ' code 8) is rejected.
            If strMyText.Length = CInteger(cfgTableData.Cols(cfgTableData.Col).UserData, 0) Then
                If tmpTxtBox.SelectionLength = 0 Then
                    If Asc(e.KeyChar) <> 8 Then
                        e.Handled = True
                    End If
                End If
            End If

            '文本框内能输入的内容的形式
        ElseIf cfgTableData.Cols(e.Col).DataType Is GetType(Double) _
                OrElse cfgTableData.Cols(e.Col).DataType Is GetType(Integer) Then

            ' Returning early leaves e.Handled False and lets the key through. Any non-digit that
            ' falls to the end of this block is rejected.
            If Not Char.IsDigit(e.KeyChar) Then

                If cfgTableData.Cols(e.Col).DataType Is GetType(Double) Then
                    '不是数字的时候如果是小数点,只允许第一次出现小数点.
                    If e.KeyChar = "." Then
                        ' A dot is let through only when the editor already holds text that has no
                        ' dot yet. For example, "12" accepts ".", but "1.2" and an empty editor
                        ' reject it. Integer columns never take this branch, so they always reject
                        ' ".".
                        If cfgTableData.Editor.Text.IndexOf(e.KeyChar) = -1 AndAlso cfgTableData.Editor.Text <> "" Then
                            Exit Sub
                        End If
                    End If
                End If

                ' A minus sign is accepted only when the caret is at position 0.
                If e.KeyChar = "-" Then
                    If tmpTxtBox.SelectionStart = 0 Then
                        Exit Sub
                    End If
                End If


                If Asc(e.KeyChar) <> 8 Then
                    e.Handled = True
                End If

            Else '是数字的时候
                '以下代码限定输入内容的小数位数
                strMyText = Trim(tmpTxtBox.Text)
                Dim dim_pintIndex As Integer = strMyText.IndexOf(".")
                Dim dim_pintAfterLen As Integer

                ' A digit is always accepted while the text has no decimal point.
                If dim_pintIndex = -1 Then
                    Exit Sub
                End If

                ' A column whose UserData is -1 allows 6 decimal places, and every other column
                ' allows 2.
                If CInteger(cfgTableData.Cols(e.Col).UserData, 0) = -1 Then
                    dim_pintAfterLen = 6
                Else
                    dim_pintAfterLen = 2
                End If

                ' With 2 places allowed, the text "3.14" has length 4 and its dot at index 1, so 4
                ' - 1 - 1 = 2 and the decimals are full. A digit typed at caret 4 is rejected,
                ' while one typed at caret 0 still goes in.
                If strMyText.Length - dim_pintIndex - 1 = dim_pintAfterLen Then
                    If tmpTxtBox.SelectionLength = 0 Then
                        '小数位数已满时,如果光标定位在小数点前面则不限定,避免保存数据后显示的金额总计与实际金额的总计不符
                        If (tmpTxtBox.SelectionStart > dim_pintIndex) Then
                            e.Handled = True
                        End If
                    End If
                End If

            End If
        End If


    End Sub

    '在CellChanged时实现自我校验的功能
    Private Sub cfgTableData_CellChanged(ByVal sender As System.Object, ByVal e As RowColEventArgs) Handles cfgTableData.CellChanged
        ' Counts every time the handler is entered and adds the time spent in it to m_time.
        m_jsqCellChang += 1

        Dim dblValue As Double
        Dim dim_bNoUpdateSub As Boolean
        Dim t_begin As TimeSpan = Now.TimeOfDay
        Dim dim_bNoSetUndo As Boolean = False

        Dim intFirstColumn As Integer
        Dim intYearIndex, i, j, iYear As Integer
        Dim dblTempValue As Double
        Dim intInputYear As Integer
        Dim intLastCol As Integer
        Dim dblTempPrice As Double
        Dim intRow As Integer
        Dim intOldCause As Integer

        Dim strValue As String

        '如果m_intCellChangeCause为10时,则不执行后面的校验和计算
        If m_intCellChangeCause = 10 Then
            Exit Sub
        End If

        ' Column 1 holds the row identifier that the m_Row... fields are compared with. Edits to
        ' columns 0 and 1 never reach the value logic below.
        If e.Col < 2 Then
            '第一行不允许改名，允许重新排序。
            If e.Col = 0 And cfgTableData.AllowEditing Then
                EditRowNo(e.Row)
            End If
            Exit Sub
        End If

        If m_intCellChangeCause = 9 Then '列处理
            Exit Sub
        End If


        If m_RowXZHJID.Equals(cfgTableData(e.Row, 1)) Then
            If e.Col <> 3 Then
                '如果是小计行，只有第三列可改动。
                Exit Sub
            End If
        End If

        ' Cut-down text is written back to the cell, so a longer string that arrives without
        ' typing, such as a pasted one, is still kept within the column's UserData length.
        If cfgTableData.Cols(e.Col).DataType Is GetType(String) Then
            If (CInteger(cfgTableData.Cols(e.Col).UserData, 0) > 0) Then
                If Not cfgTableData(e.Row, e.Col) Is Nothing Then
                    strValue = CStr(cfgTableData(e.Row, e.Col))
                    If strValue.Length > CInteger(cfgTableData.Cols(e.Col).UserData, 0) Then
                        cfgTableData(e.Row, e.Col) = strValue.Substring(0, CInteger(cfgTableData.Cols(e.Col).UserData, 0))
                    End If
                End If
            End If

        ElseIf cfgTableData.Cols(e.Col).DataType Is GetType(Double) Then
            '对数值行写入文本校验的处理
            dblValue = getStrToDouble(cfgTableData(e.Row, e.Col))      '将单元格内的内容转换为Double类型
            Dim strDoubleFormatStr As String = "#.##"
            '列表类型时，其小数点显示位数特殊处理.
            If m_intTblType = 1 Then
                cfgTableData.Rows(e.Row).UserData = 2
            End If

            If G_RegInfo.intSysDataGroup = 0 Then
                strDoubleFormatStr = basCommon.GetDoubleFormatStr(CInteger(cfgTableData.Rows(e.Row).UserData, 0), 1)
            Else
                strDoubleFormatStr = basCommon.GetDoubleFormatStr(CInteger(cfgTableData.Rows(e.Row).UserData, 0), 0)
            End If
            '格式化显示
            If m_intCellChangeCause <> 1 Then                      ' 仅当不是格式化显示时才设入
                cfgTableData(e.Row, e.Col) = dblValue.ToString(strDoubleFormatStr) '格式化之后返回到单元格内
            End If
        End If


        ' 格式化显示 / 粘贴 时 不作 重设 Undo
        dim_bNoSetUndo = False
        ' Causes 1, 6 and 7 stop here, after the text and number formatting. Cause 2 stores the
        ' selection's clip text as the after-text of the pending undo record, marks that no new
        ' undo entry is wanted, and resets the cause to 0. Cause 4 skips both EditData and
        ' Autocaculate.
        Select Case m_intCellChangeCause

            Case 1, 6, 7
                Return
            Case 2                                                  ' Paste, reset Undo
                cfgTableData.Select(cfgTableData.Row, cfgTableData.Col, cfgTableData.RowSel, cfgTableData.ColSel)
                m_structUndo.strTextAft = cfgTableData.Clip
                dim_bNoSetUndo = True
                m_intCellChangeCause = 0
            Case 3
                ' Do Nothing
            Case 4
                dim_bNoUpdateSub = True
        End Select

        ' 保存单元格值便于Undo, 当单元格值改变时 m_structUndo.strTextAft 不正确得相等

        If Not dim_bNoUpdateSub Then
            ' The third argument passes on whether the paste case above has already taken care of
            ' the undo record.
            EditData(e.Row, e.Col, dim_bNoSetUndo)
            If m_intTblType = 1 Then
                ' List tables keep an empty row at the bottom: editing the last row adds a fresh
                ' one.
                If e.Row = cfgTableData.Rows.Count - 1 Then cfgTableData.Rows.Add()         ' 空行, 新加一空行
            End If
        End If

        If m_intTblType <> 1 Then
            '预测期头年折旧额等于基期折旧额。
            intInputYear = CInt(G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount"))
            If m_intTblType = 2 Then
                If e.Col = 3 Then
                    '已退出营业状态的项目,预测期不被折旧,因此预测期折旧额为0,不需要从基期第一年复制
                    '已经退役的项目也不能进行项目调整，因此列处理的时候不需要维护预测期的折旧额
                    If m_RowZXLID.Equals(cfgTableData(e.Row, 1)) Then
                        intInputYear = 1
                    End If
                    ' For example, with 5 forecast years, an edit in column 3 copies its value
                    ' into columns 4 through 8. For the m_RowZXLID row only column 4 is filled.
                    intLastCol = e.Col + 1
                    intFirstColumn = e.Col + intInputYear
                    For i = intLastCol To intFirstColumn
                        cfgTableData(e.Row, i) = cfgTableData(e.Row, e.Col)
                    Next
                End If
            End If
            ' Only an edit in the last forecast-year column ("第N年") that is directly followed by
            ' the later-years column ("以后年度") fills in that later-years cell.
            If cfgTableData(0, e.Col) = "第" & CStr(intInputYear) & "年" Then
                If cfgTableData(0, e.Col + 1) = "以后年度" Then
                    If m_RowZXXSID.Equals(cfgTableData(e.Row, 1)) Then
                        dblTempValue = 0
                        '找到对应的残余价值的行。
                        For i = 1 To cfgTableData.Rows.Count - 1
                            If m_RowZXLID.Equals(cfgTableData.Rows(i)(1)) Then
                                '判断该项是否有收入
                                If G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYear") = 0 Then
                                    '预测期使用年限应该包含这几年的折旧额
                                    iYear = G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYearCount")
                                    For j = intInputYear + 1 To iYear
                                        dblTempValue += CalculateFrequency(j, CDouble(cfgTableData.Rows(i)(e.Col + 1), 0) / 100)
                                    Next
                                    cfgTableData(e.Row, e.Col + 1) = dblTempValue
                                Else
                                    cfgTableData(e.Row, e.Col + 1) = cfgTableData(e.Row, e.Col) / (cfgTableData.Rows(i)(e.Col + 1) / 100)
                                End If
                                Exit For
                            End If
                        Next

                    ElseIf m_RowXZID.Equals(cfgTableData(e.Row, 1)) Then
                        dblTempValue = 0
                        For i = 1 To cfgTableData.Rows.Count - 1
                            If m_RowZXXSID.Equals(cfgTableData(i, 1)) Then
                                ' The value is scaled by the m_RowZXXSID row's ratio of
                                ' later-years to year-N values. For example, 100 × 8 / 4 gives
                                ' 200.
                                cfgTableData(e.Row, e.Col + 1) = cfgTableData(e.Row, e.Col) / cfgTableData.Rows(i)(e.Col) * cfgTableData.Rows(i)(e.Col + 1)
                                Exit For
                            End If
                        Next
                    Else
                        ' Every other row copies the year-N value into the later-years column
                        ' unchanged.
                        cfgTableData(e.Row, e.Col + 1) = cfgTableData(e.Row, e.Col)
                    End If
                End If
            End If
            If m_intTblType = 2 Then
                '如果处理的是折旧分摊表,要计算引用行对应的数据
                ' The parent row takes its children's sum as a typed value (cause 0), so it reaches
                ' the table and its formula rows also while a paste or cut (cause 4) is running.
                intOldCause = m_intCellChangeCause
                m_intCellChangeCause = 0
                CalculateChildRow(e.Row, e.Col)
                m_intCellChangeCause = intOldCause


            End If
            If m_RowZXLID.Equals(cfgTableData(e.Row, 1)) Then
                '第一年的数值用拷贝直接备齐。
                If cfgTableData(0, e.Col) = "第" & CStr(1) & "年" Then
                    intLastCol = e.Col + 1
                    intFirstColumn = e.Col + intInputYear - 1

                    For i = intLastCol To intFirstColumn
                        cfgTableData(e.Row, i) = cfgTableData(e.Row, e.Col)
                    Next
                End If
                ' The year index is the column's offset from the column before the first year
                ' column: 3 on type-2 tables, which have one extra leading column, and 2
                ' otherwise. For example, column 5 on a type-2 table is year 2. The index stays 0
                ' for the later-years column.
                If m_intTblType = 2 Then
                    '折旧分摊表
                    If e.Col > 3 Then
                        If cfgTableData(0, e.Col) <> "以后年度" Then
                            intYearIndex = e.Col - 3
                        End If
                    End If
                Else
                    If e.Col > 2 Then
                        If cfgTableData(0, e.Col) <> "以后年度" Then
                            intYearIndex = e.Col - 2
                        End If
                    End If
                End If

                '参数设置栏不计算换算系数
                If cfgTableData(0, e.Col) <> "各年相等参数设置" Then
                    ' The search runs from the bottom, so only the lowest m_RowZXXSID row is
                    ' refreshed, using the edited rate divided by 100.
                    For i = cfgTableData.Rows.Count - 1 To 1 Step -1
                        If m_RowZXXSID.Equals(cfgTableData(i, 1)) Then
                            cfgTableData(i, e.Col) = CalculateFrequency(intYearIndex, CDouble(cfgTableData(e.Row, e.Col), 0) / 100)
                            Exit For
                        End If
                    Next
                End If
            End If
            If m_RowXZID.Equals(cfgTableData(e.Row, 1)) OrElse cfgTableData(0, e.Col) = "期末残余价值" _
                    OrElse cfgTableData(0, e.Col) = "直接变现价值" Then
                '首先确定小计的位置
                ' 直接变现价值、不可变现价值、残余价值这三行对于各年折旧为0的情况不做要求

                If m_intTblType = 2 Then
                    intFirstColumn = 4
                    intLastCol = cfgTableData.Cols.Count - 2
                Else
                    intFirstColumn = 3
                    intLastCol = cfgTableData.Cols.Count - 1
                End If

                ' The upward scan overwrites intRow at each match, so it ends on the topmost
                ' m_RowXZID row.
                If Not m_RowXZID.Equals(cfgTableData(e.Row, 1)) Then
                    For i = cfgTableData.Rows.Count - 1 To 1 Step -1
                        If m_RowXZID.Equals(cfgTableData(i, 1)) Then
                            intRow = i
                        End If
                    Next
                Else
                    intRow = e.Row
                End If

                ' After this loop, i points at the column just past the forecast years. That
                ' column is added again only if it is the later-years column.
                For i = intFirstColumn To intFirstColumn + intInputYear - 1
                    dblTempPrice += CDouble(cfgTableData(intRow, i), 0)
                Next
                If cfgTableData(0, i) = "以后年度" Then
                    dblTempPrice += CDouble(cfgTableData(intRow, i), 0)
                End If
                ' The last value column of every row except the subtotal rows is added to the same
                ' total, and the result is written into column 3 of each subtotal row.
                For i = 1 To cfgTableData.Rows.Count - 1
                    If Not m_RowXZHJID.Equals(cfgTableData(i, 1)) Then
                        dblTempPrice += CDouble(cfgTableData(i, intLastCol), 0)
                    End If
                Next
                For i = cfgTableData.Rows.Count - 1 To 1 Step -1
                    If m_RowXZHJID.Equals(cfgTableData(i, 1)) Then
                        cfgTableData(i, 3) = dblTempPrice
                    End If
                Next
            End If
        End If


        ' Now That Shuold Auto Caculate The Sub Total And Total Row
        If Not dim_bNoUpdateSub Then
            ' List tables recalculate by the table's UID, and other tables by the edited row's
            ' identifier.
            If m_intTblType = 1 Then
                Autocaculate(m_TBUID, e.Col, cfgTableData)
            Else
                Autocaculate(cfgTableData(e.Row, 1), e.Col, cfgTableData)
            End If
        End If

        ' Cause 10 makes the blanking write below return at once when it re-enters this handler.
        ' When intSysZero is 0, zero values are shown as empty cells. The previous cause is then
        ' restored.
        intOldCause = m_intCellChangeCause
        If cfgTableData.Cols(e.Col).DataType Is GetType(Double) Then
            If cfgTableData(e.Row, e.Col) = 0 Then
                m_intCellChangeCause = 10
                If G_RegInfo.intSysZero = 0 Then
                    cfgTableData(e.Row, e.Col) = Nothing
                End If
            End If
        End If
        m_intCellChangeCause = intOldCause


        Dim t_end As TimeSpan = Now.TimeOfDay
        m_time += t_end.Subtract(t_begin).Milliseconds

    End Sub
    '计算折旧分摊表中，DID行引用该行对应数据，每年--5年、30年、永久--的值应等于折旧大表该行该年的值
    '子行的值也要相应处理
    Private Sub CalculateChildRow(ByVal intRow As Integer, ByVal intCol As Integer)
        Dim DID As Guid
        Dim i, intFirstChildRowNum As Integer
        Dim dblResult As Double
        Try
            ' The last grid column holds the parent row's identifier. Only columns after column 3
            ' are summed.
            If Not cfgTableData(intRow, cfgTableData.Cols.Count - 1) Is DBNull.Value And intCol > 3 Then
                DID = cfgTableData(intRow, cfgTableData.Cols.Count - 1)
                ' Adds up column intCol over every row that points to the same parent, and records
                ' the first row whose own identifier equals that parent.
                For i = 1 To cfgTableData.Rows.Count - 1
                    If DID.Equals(cfgTableData(i, cfgTableData.Cols.Count - 1)) Then
                        dblResult += CDouble(cfgTableData(i, intCol), 0)
                    End If
                    If intFirstChildRowNum = 0 Then
                        If DID.Equals(cfgTableData(i, 1)) Then
                            intFirstChildRowNum = i
                        End If
                    End If
                Next
                ' The parent row receives the sum of its child rows. Because this write raises
                ' CellChanged again, any change passes further up the hierarchy.
                cfgTableData(intFirstChildRowNum, intCol) = dblResult
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
