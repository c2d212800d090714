' Keeps a receipt data grid (cfgTableData) in step with its DataTable m_dtTable and the shared
' G_DataSet. SaveData and the undo helpers handle saving, and the grid event handlers filter keys
' and recalculate dependent cells. Edits reach cfgTableData_CellChanged, which uses the shared
' flag m_intCellChangeCause to choose how much work to do. For table types other than 1, that
' handler fills year columns and derived rows, sums child rows into their parent through
' CalculateChildRow, and rebuilds the total row. Rows are identified by the ID in grid column 1,
' which is compared with the m_Row*ID fields. In type 2 tables, the last column holds each row's
' parent Guid.
Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild
#Region "字段"
    Private SUBTOTAL_BACKCOLOR As Color = Color.LightYellow '行背景色
    Private TOTAL_BACKCOLOR As Color = Color.GreenYellow   '行背景色
#End Region

    ''' <summary>
    ''' Resets all per-form state before the designer builds the controls. Later code depends on
    ''' this: SaveData needs m_Undo, the Ctrl shortcuts need m_intDataViewMode set to 1, and
    ''' CellChanged takes its branch for the table type from m_intTblType.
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
        ' The table type is read from the Receipts_Inf row that has m_TBUID as its primary key.
        ' Values 1 and 2 pick different branches in CellChanged.
        m_intTblType = CInteger(G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID).Item("RSType"), 0)
        m_bAnalysisLoad = False
        m_dtAnalysis = New Data.DataTable
        m_intDataViewMode = 1
        m_bReLoad = True
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub
    Public ReadOnly Property IsDataChanged() As Boolean
        Get
            ' DataTable.GetChanges returns Nothing when no row has been added, modified or deleted
            ' since the last AcceptChanges, so any pending edit makes this True.
            If Not m_dtTable.GetChanges Is Nothing Then
                Return True
            End If
            Return False
        End Get
    End Property
    Public Sub SaveData(Optional ByVal blnIsSaveAllTables As Boolean = False)
        ' Exit Sub on the next line still runs the Finally block, so the cursor and status label
        ' are restored on every path.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            If (CheckCurrentSystemExecute(True)) Then Exit Sub
            G_MainForm.lblStatus2.Text = "更新数据中..."
            G_MainForm.lblStatus2.Refresh()
            ' Pending display-width changes are written first, so they go out with the data below.
            If m_chgFDDisplyWidthFlag = True Then Call SetFDDisplayChanges()
            If blnIsSaveAllTables = False Then
                ' Each table is accepted only after SavePrj returns 0. Any other result jumps past
                ' the remaining steps to the Catch, which tells the user.
                If (SavePrj(G_ProjectFileName, m_dtTable) <> 0) Then Throw New Exception
                m_dtTable.AcceptChanges()
                If (SavePrj(G_ProjectFileName, G_DataSet.Tables("INF_EvaluateInf")) <> 0) Then Throw New Exception
                G_DataSet.Tables("INF_EvaluateInf").AcceptChanges()
            End If
            ' When blnIsSaveAllTables is True, nothing is written or accepted here. Only the width
            ' flag is reset, the table is swapped into G_DataSet and undo is cleared.
            m_chgFDDisplyWidthFlag = False
            ' The table is replaced by name, so G_DataSet holds this form's m_dtTable before
            ' ReGatherCalculate works over the whole data set.
            G_DataSet.Tables.Remove(m_RecTBName)
            G_DataSet.Tables.Add(m_dtTable)
            If blnIsSaveAllTables = False Then
                G_MainForm.lblStatus2.Text = "汇总数据中..."
                G_MainForm.lblStatus2.Refresh()
                ' Totals are gathered again from the formulas collected in m_Formular. Then the
                ' whole data set is saved, and its changes are accepted only if SavePrj returns 0.
                ReGatherCalculate(m_Formular, G_DataSet, 0)
                If (SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0) Then Throw New Exception
                G_DataSet.AcceptChanges()
            End If
            ' The undo history is emptied only once the save has succeeded.
            ClearUndoRedoAfterSave()
        Catch ex As Exception
            ' The status label and cursor are still reset in Finally. The undo history stays as it
            ' was, because the clear is skipped.
            MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, m_RecTBName)
        Finally
            G_MainForm.lblStatus2.Text = ""
            G_MainForm.lblStatus2.Refresh()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Table_FixRow is rolled back together with the grid's table, and only when m_dtTable exists.
    ''' </summary>
    Public Sub RejectTableDataChanges()
        If Not m_dtTable Is Nothing Then
            m_dtTable.RejectChanges()
            G_DataSet.Tables("Table_FixRow").RejectChanges()
        End If
    End Sub
    Public Sub ClearUndoRedoAfterSave()
        ' Clearing the history and then refreshing the toolbar keeps the Undo and Redo buttons
        ' disabled. The keyboard shortcuts check those same buttons.
        m_Undo.Clear()
        Me.SetRedoUndoEnable()
    End Sub
    Public Sub AddUndo(ByVal collectAdd As Collection)
        ' Each call pushes one collection as a single undo step, then refreshes the enabled state
        ' of the buttons.
        m_Undo.Add(collectAdd)
        Me.SetRedoUndoEnable()
    End Sub
#Region "公共属性"
    Public ReadOnly Property DataTable() As Data.DataTable
        Get
            ' Returns the live table that the grid edits, so callers see changes that have not
            ' been saved.
            Return Me.m_dtTable
        End Get
    End Property
    Public Property Reload() As Boolean
        Get
            Reload = m_bReLoad
        End Get
        Set(ByVal Value As Boolean)
            ' The constructor sets this flag to True.
            m_bReLoad = Value
        End Set
    End Property
    Public ReadOnly Property IsNeedClose() As Boolean
        Get
            IsNeedClose = Me.m_blnMustClose
        End Get
    End Property
#End Region
#Region "cfgTableData控件的事件"

    Private Sub cfgTableData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgTableData.KeyDown

        ' Delete removes whole rows only when the selection runs from column 1 to the last column.
        ' Any narrower selection clears just the selected cells. This check happens whatever the
        ' view mode.
        If e.KeyCode = Keys.Delete Then
            If Me.cfgTableData.Col = 1 AndAlso Me.cfgTableData.ColSel = Me.cfgTableData.Cols.Count - 1 Then
                Call DelRows() '　删除行的程序
            Else
                Call FGrid_DelData() '删除cell clip的程序
            End If
        End If
        ' The clipboard, undo, find and replace shortcuts work only in view mode 1, which the
        ' constructor sets.
        If e.Control AndAlso m_intDataViewMode = 1 Then
            Select Case e.KeyCode
                Case Keys.C    '复制
                    Call CopyAndPaste(Keys.C)
                Case Keys.V   '粘贴
                    Call CopyAndPaste(Keys.V)
                Case Keys.X   '剪切
                    Call CopyAndPaste(Keys.X)
                Case Keys.Z '取消撮销
                    If e.Shift Then
                        ' Ctrl+Shift+Z redoes and Ctrl+Z undoes. Each acts only when its toolbar
                        ' button is enabled, so the keyboard follows the same rules as the
                        ' buttons.
                        If Me.C1cmdRedo.Enabled Then Call ReDo()
                    Else
                        If Me.C1cmdUndo.Enabled Then Call UnDo()
                    End If
                Case Keys.F '查找
                    If Me.C1cmdFind.Visible Then Call FindAndReplace(False)
                Case Keys.R '替换
                    If Me.C1cmdReplace.Visible Then FindAndReplace(True)
                Case Else
            End Select
        End If
    End Sub

    Private Sub cfgTableData_KeyPressEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyPressEditEventArgs) Handles cfgTableData.KeyPressEdit

        Dim intDotPos, intStrLen As Integer
        Dim strEditText As String

        ' Keystrokes in date columns are not filtered at all.
        If Me.cfgTableData.Cols(e.Col).DataType Is GetType(DateTime) Then '当单元格为时间型时不允许修改
            Exit Sub
        End If
        With CType(Me.cfgTableData.Editor, System.Windows.Forms.TextBox)
            If Me.cfgTableData.Cols(Me.cfgTableData.Col).DataType Is GetType(String) Then '－－如果是文本输入方式
                strEditText = .Text
                ' UserData holds the column's maximum text length. At that length, with nothing
                ' selected, every key except backspace (code 8) is swallowed. For example, with a
                ' limit of 10 and 10 characters typed, "a" is rejected. Selecting a character
                ' first lets the typed key replace it.
                If strEditText.Length = CInteger(Me.cfgTableData.Cols(Me.cfgTableData.Col).UserData, 0) Then
                    If .SelectionLength = 0 Then '输入文本时，不允许超出x个长度
                        If Asc(e.KeyChar) <> 8 Then
                            e.Handled = True
                        End If
                    End If
                End If
            ElseIf Me.cfgTableData.Cols(e.Col).DataType Is GetType(Double) OrElse Me.cfgTableData.Cols(e.Col).DataType Is GetType(Integer) Then '－－如果是实数型，只接受数字输入
                If Char.IsDigit(e.KeyChar) = False Then '－－如果不是数字
                    ' Among non-digits, a Double column accepts "." only once and only after some
                    ' text is there. A minus sign is accepted only at caret position 0 and
                    ' backspace always passes. Every other key is rejected.
                    If Me.cfgTableData.Cols(e.Col).DataType Is GetType(Double) AndAlso e.KeyChar = "."c Then
                        If (Me.cfgTableData.Editor.Text.IndexOf(e.KeyChar) = -1) AndAlso Me.cfgTableData.Editor.Text <> "" Then
                            Exit Sub '－－如果是实数型，并且还没有输入过"."，允许输入
                        End If
                    ElseIf e.KeyChar = "-"c Then
                        If .SelectionStart = 0 Then
                            Exit Sub
                        End If
                    End If
                    If Asc(e.KeyChar) = 8 Then
                        Exit Sub '按下的是backspace键
                    End If
                    e.Handled = True
                    Exit Sub
                End If
                ' Digits pass freely until the text has a decimal point. After that, the number of
                ' decimals is capped, and this applies to Integer columns too if their text holds
                ' a point.
                strEditText = Trim(.Text) '－－运行到这里说明输入的是数字
                intDotPos = strEditText.IndexOf(".") '－－检查已有的输入字符中有没有小数点
                If intDotPos = -1 Then '如果没有小数点
                    Exit Sub '　不作任何处理
                End If
                ' A UserData of -1 allows 6 decimals, and anything else allows 2.
                If CInteger(Me.cfgTableData.Cols(e.Col).UserData, 0) = -1 Then '根据列的设置来设定小数位数
                    intStrLen = 6
                Else
                    intStrLen = 2
                End If
                ' Example: "12.34" has its point at index 2, and 5 - 2 - 1 = 2 decimals fills a
                ' 2-place limit. A digit typed with the caret at 4 is rejected, but one typed at
                ' caret 1, before the point, is accepted.
                If strEditText.Length - intDotPos - 1 = intStrLen Then '　如果小数位数已满
                    If .SelectionLength = 0 AndAlso .SelectionStart > intDotPos Then '　那么在小数点后面无法再插入数字
                        e.Handled = True
                    End If
                End If
            End If
        End With
    End Sub
    Private Sub cfgTableData_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgTableData.CellChanged

        Dim i, j, intYear, m, intRow, intCol, intIncomeYear, intYearNo As Integer
        Dim blnIsCopy, blnIsStore As Boolean
        Dim strDoubleFormat As String
        Dim dblValue, dblYearValue, dblTotalValue As Double
        Dim strCellValue As String
        Dim l1, l2 As TimeSpan
        ' Counts calls and, together with l1 and l2, adds the time spent here into m_time.
        m_jsqCellChang += 1
        l1 = Now.TimeOfDay
        blnIsCopy = False
        ' Cause 10 is set further down just before this handler blanks a zero cell. It makes the
        ' call that the write can start return at once.
        If m_intCellChangeCause = 10 Then
            'do nothing
        Else
            ' Columns 0 and 1 never reach the calculations. Editing column 0 renumbers the row,
            ' but only while editing is allowed.
            If e.Col < 2 Then
                If e.Col = 0 And cfgTableData.AllowEditing = True Then
                    Call EditRowNo(e.Row)
                End If
                Exit Sub
            End If

            If m_intCellChangeCause = 9 Then
                Exit Sub
            End If
            ' In the total row, only column 3 is processed, and every other column is ignored.
            If m_RowXZHJID.Equals(cfgTableData(e.Row, 1)) AndAlso e.Col <> 3 Then
                Exit Sub
            End If

            ' Text longer than the UserData limit is cut down to it. For example, with a limit of
            ' 5, "abcdefg" becomes "abcde".
            If Me.cfgTableData.Cols(e.Col).DataType Is GetType(String) AndAlso CInteger(Me.cfgTableData.Cols(e.Col).UserData, 0) > 0 Then
                If Not cfgTableData(e.Row, e.Col) Is Nothing Then
                    strCellValue = cfgTableData(e.Row, e.Col)
                    If strCellValue.Length > CInteger(Me.cfgTableData.Cols(e.Col).UserData, 0) Then
                        cfgTableData(e.Row, e.Col) = strCellValue.Substring(0, CInteger(Me.cfgTableData.Cols(e.Col).UserData, 0))
                    End If
                End If
            ElseIf Me.cfgTableData.Cols(e.Col).DataType Is GetType(Double) Then
                ' The value is reformatted using the row's UserData. Type 1 tables first force
                ' that to 2. GetDoubleFormatStr gets 1 or 0 as its second argument, depending on
                ' G_RegInfo.intSysDataGroup. Cause 1 keeps the value unformatted.
                dblYearValue = CDbl(cfgTableData(e.Row, e.Col))
                strDoubleFormat = "#.##"
                If Me.m_intTblType = 1 Then
                    Me.cfgTableData.Rows(e.Row).UserData = 2
                End If
                If G_RegInfo.intSysDataGroup = 0 Then
                    strDoubleFormat = GetDoubleFormatStr(CInteger(Me.cfgTableData.Rows(e.Row).UserData, 0), 1)
                Else
                    strDoubleFormat = GetDoubleFormatStr(CInteger(Me.cfgTableData.Rows(e.Row).UserData, 0), 0)
                End If
                If m_intCellChangeCause <> 1 Then
                    cfgTableData(e.Row, e.Col) = dblYearValue.ToString(strDoubleFormat)
                End If
            End If
            blnIsStore = False

            ' Causes 1, 6 and 7 stop after formatting. Cause 2 records the selection's clip after
            ' the edit as the undo "after" text, asks EditData to store it, and resets to 0. Cause
            ' 4 (copy) skips EditData and Autocaculate but still runs the derived-cell logic.
            Select Case m_intCellChangeCause
                Case 1, 6, 7
                    Exit Sub
                Case 2
                    Me.cfgTableData.Select(Me.cfgTableData.Row, Me.cfgTableData.Col, Me.cfgTableData.RowSel, Me.cfgTableData.ColSel)
                    m_structUndo.strTextAft = Me.cfgTableData.Clip
                    blnIsStore = True
                    m_intCellChangeCause = 0
                Case 3
                Case 4
                    blnIsCopy = True
            End Select
            If blnIsCopy = False Then
                Call EditData(e.Row, e.Col, blnIsStore)
                ' Editing the last row of a type 1 table appends a row, so an empty entry row is
                ' always there.
                If Me.m_intTblType = 1 Then
                    If e.Row = Me.cfgTableData.Rows.Count - 1 Then
                        Me.cfgTableData.Rows.Add()
                    End If
                End If
            End If

            If Me.m_intTblType <> 1 Then

                ' intYear is the number of forecast years from Receipts_CS, and the year-column
                ' logic below is built on it.
                intYear = G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount")
                If Me.m_intTblType = 2 Then
                    ' In type 2 tables, a value in column 3 is copied into the next intYear
                    ' columns. For example, with 5 years, column 3 fills columns 4 to 8. In the
                    ' row matching m_RowZXLID, only column 4 is filled.
                    If e.Col = 3 Then
                        If m_RowZXLID.Equals(cfgTableData(e.Row, 1)) Then
                            intYear = 1
                        End If
                        For i = e.Col + 1 To e.Col + intYear
                            cfgTableData(e.Row, i) = cfgTableData(e.Row, e.Col)
                        Next
                    End If
                End If

                ' Editing the last year column, when the column after it is "以后年度", also fills
                ' that later-years column in one of three ways, described next.
                If cfgTableData(0, e.Col) = "第" & intYear & "年" Then
                    If cfgTableData(0, e.Col + 1) = "以后年度" Then
                        ' The row matching m_RowZXXSID uses the m_RowZXLID row's later-years value
                        ' as a percentage. If CSIncomeYear is 0, it sums CalculateFrequency over
                        ' years intYear+1 to CSIncomeYearCount. Otherwise it divides the value by
                        ' that rate. For example, 0.8 / (5 / 100) = 16.
                        If m_RowZXXSID.Equals(cfgTableData(e.Row, 1)) Then '只保存一套公式
                            dblValue = 0
                            For j = 1 To Me.cfgTableData.Rows.Count - 1
                                If m_RowZXLID.Equals(cfgTableData(j, 1)) Then
                                    If G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYear") = 0 Then
                                        intIncomeYear = G_DataSet.Tables("Receipts_CS").Rows(0)("CSIncomeYearCount")
                                        For i = intYear + 1 To intIncomeYear
                                            dblValue = dblValue + CalculateFrequency(i, CDouble(Me.cfgTableData.Rows(j).Item(e.Col + 1), 0) / 100)
                                        Next
                                        cfgTableData(e.Row, e.Col + 1) = dblValue
                                    Else
                                        cfgTableData(e.Row, e.Col + 1) = cfgTableData(e.Row, e.Col) / (cfgTableData.Rows(j).Item(e.Col + 1) / 100)
                                    End If
                                    Exit For
                                End If
                            Next
                        ElseIf m_RowXZID.Equals(cfgTableData(e.Row, 1)) Then
                            dblValue = 0
                            For j = 1 To Me.cfgTableData.Rows.Count - 1
                                If m_RowZXXSID.Equals(cfgTableData(j, 1)) Then
                                    ' The row matching m_RowXZID scales its value by the
                                    ' m_RowZXXSID row's ratio of later-years value to last-year
                                    ' value. All other rows simply copy the value.
                                    cfgTableData(e.Row, e.Col + 1) = cfgTableData(e.Row, e.Col) / cfgTableData.Rows(j).Item(e.Col) * cfgTableData.Rows(j).Item(e.Col + 1)
                                    Exit For
                                End If
                            Next
                        Else
                            cfgTableData(e.Row, e.Col + 1) = cfgTableData(e.Row, e.Col)
                        End If
                    End If
                End If

                If Me.m_intTblType = 2 Then
                    ' The parent row takes its children's sum as a typed value (cause 0), so it
                    ' reaches the table and its formula rows also while a paste or cut (4) runs.
                    i = m_intCellChangeCause
                    m_intCellChangeCause = 0
                    Call CalculateChildRow(e.Row, e.Col)
                    m_intCellChangeCause = i
                End If

                ' In the row matching m_RowZXLID, a value typed in year 1 is copied to years 2 to
                ' intYear.
                If m_RowZXLID.Equals(cfgTableData(e.Row, 1)) Then
                    If cfgTableData(0, e.Col) = "第" & 1 & "年" Then
                        For i = e.Col + 1 To e.Col + intYear - 1
                            cfgTableData(e.Row, i) = cfgTableData(e.Row, e.Col)
                        Next
                    End If
                    ' The year number is the column index minus 3 in type 2 tables, which have the
                    ' extra column 3, and minus 2 otherwise. For example, column 5 in a type 2
                    ' table is year 2. The later-years column leaves intYearNo at 0.
                    If Me.m_intTblType = 2 Then
                        If e.Col > 3 AndAlso cfgTableData(0, e.Col) <> "以后年度" Then
                            intYearNo = e.Col - 3
                        End If
                    Else
                        If e.Col > 2 AndAlso cfgTableData(0, e.Col) <> "以后年度" Then
                            intYearNo = e.Col - 2
                        End If
                    End If
                    If cfgTableData(0, e.Col) <> "各年相等参数设置" Then
                        ' Only the lowest row matching m_RowZXXSID gets the recalculated factor
                        ' for this column.
                        For i = Me.cfgTableData.Rows.Count - 1 To 1 Step -1
                            If m_RowZXXSID.Equals(cfgTableData(i, 1)) Then '只保存一套公式
                                cfgTableData(i, e.Col) = CalculateFrequency(intYearNo, CDouble(cfgTableData(e.Row, e.Col), 0) / 100)
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' Rebuilds the total row's column 3. This happens when the row matching m_RowXZID
                ' or either residual/realisation column changes. intRow is the first year column
                ' and intCol the last value column. Type 2 tables use Cols.Count - 2 because their
                ' last column holds the parent Guid.
                If m_RowXZID.Equals(cfgTableData(e.Row, 1)) OrElse cfgTableData(0, e.Col) = "期末残余价值" OrElse cfgTableData(0, e.Col) = "直接变现价值" Then
                    If Me.m_intTblType = 2 Then
                        intRow = 4
                        intCol = Me.cfgTableData.Cols.Count - 2
                    Else
                        intRow = 3
                        intCol = Me.cfgTableData.Cols.Count - 1
                    End If
                    If m_RowXZID.Equals(cfgTableData(e.Row, 1)) Then
                        m = e.Row
                    Else
                        ' The scan runs upward without stopping, so m ends on the topmost row that
                        ' matches m_RowXZID.
                        For i = Me.cfgTableData.Rows.Count - 1 To 1 Step -1
                            If m_RowXZID.Equals(cfgTableData(i, 1)) Then
                                m = i
                            End If
                        Next
                    End If
                    For i = intRow To intRow + intYear - 1
                        dblTotalValue += CDouble(cfgTableData(m, i), 0)
                    Next
                    ' After the loop, i is intRow + intYear, the column after the last year, which
                    ' is added only when it is "以后年度". For example, a type 2 table with 3 years
                    ' sums columns 4 to 6, plus column 7 if it is later years.
                    If cfgTableData(0, i) = "以后年度" Then
                        dblTotalValue += CDouble(cfgTableData(m, i), 0)
                    End If
                    ' Every row except the total rows adds its last value column. The sum is
                    ' written into column 3 of each total row.
                    For i = 1 To Me.cfgTableData.Rows.Count - 1
                        If Not m_RowXZHJID.Equals(cfgTableData(i, 1)) Then
                            dblTotalValue += CDouble(cfgTableData(i, intCol), 0)
                        End If
                    Next

                    For i = Me.cfgTableData.Rows.Count - 1 To 1 Step -1
                        If m_RowXZHJID.Equals(cfgTableData(i, 1)) Then
                            cfgTableData(i, 3) = dblTotalValue
                        End If
                    Next
                End If

            End If

            ' Type 1 tables run the automatic calculation keyed by the table ID, and other types
            ' key it by the row ID in column 1. Copying (cause 4) skips it.
            If blnIsCopy = False Then
                If m_intTblType = 1 Then
                    Call Autocaculate(m_TBUID, e.Col, Me.cfgTableData)
                Else
                    Call Autocaculate(cfgTableData(e.Row, 1), e.Col, Me.cfgTableData)
                End If
            End If
            ' The cause is saved so it can be restored after zero handling. A zero in a Double
            ' cell sets cause 10, so that blanking it when G_RegInfo.intSysZero is 0 starts no
            ' calculation.
            i = m_intCellChangeCause
            If Me.cfgTableData.Cols(e.Col).DataType Is GetType(Double) Then
                If cfgTableData(e.Row, e.Col) = 0.0# Then
                    m_intCellChangeCause = 10
                    If G_RegInfo.intSysZero = 0 Then
                        cfgTableData(e.Row, e.Col) = Nothing
                    End If
                End If
            End If
            m_intCellChangeCause = i
            l2 = Now.TimeOfDay
            m_time += l2.Subtract(l1).Milliseconds
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Sums column intCol over every row whose last column holds the same parent Guid as intRow,
    ''' the edited row included. The sum goes into the first row whose column 1 equals that Guid.
    ''' Columns 3 and lower are skipped. Any exception, such as a last-column value that is not a
    ''' Guid, is caught and ignored, and the parent keeps its old value.
    ''' </summary>
    Private Sub CalculateChildRow(ByVal intRow As Integer, ByVal intCol As Integer)
        Dim guidParent As Guid
        Dim i, intParentRow As Integer
        Dim dblSum As Double
        Dim ex As Exception
        Try
            If Not cfgTableData(intRow, Me.cfgTableData.Cols.Count - 1) Is DBNull.Value And intCol > 3 Then
                guidParent = cfgTableData(intRow, Me.cfgTableData.Cols.Count - 1)
                For i = 1 To Me.cfgTableData.Rows.Count - 1
                    If guidParent.Equals(cfgTableData(i, Me.cfgTableData.Cols.Count - 1)) Then
                        dblSum = dblSum + CDouble(cfgTableData(i, intCol), 0)
                    End If
                    If intParentRow = 0 Then
                        If guidParent.Equals(cfgTableData(i, 1)) Then
                            intParentRow = i
                        End If
                    End If
                Next
                cfgTableData(intParentRow, intCol) = dblSum
            End If
        Catch ex
        End Try
    End Sub

End Class
