''' <summary>
''' Edits the income-approach settings held in the first row of the shared Receipts_CS table. Load
''' copies the stored codes and year counts into radio pairs and two digit-only text boxes, and
''' SaveData checks them, writes them back to the row and saves them to the project file. The field
''' m_intClose links the buttons, SaveData and the Closing handler: 2 lets the form close without
''' asking, 1 marks a refused or failed save so Closing cancels, and 0 makes Closing compare the
''' controls with the row and offer to save. Some changes need the data tables rebuilt: a change in
''' how the income and forecast year counts relate, a new forecast count, or a new compute method.
''' For these, SaveData asks first, closes the open data windows and replaces the matching tables in
''' G_DataSet and in the project file. Answering No there rolls back the row edits.
''' </summary>
Public Class frmParaSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Close mode shared by the buttons, SaveData and the Closing handler. 0 means Closing checks
    ''' for unsaved edits. 1 means the last SaveData refused the input or failed, so the next close
    ''' is cancelled once and the mode drops back to 0. 2 means close without asking. Because a
    ''' cancelled close resets the mode to 0, a later close through the title bar prompts again.
    ''' </summary>
    Private m_intClose As Integer = 0

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

#End Region

    ''' <summary>
    ''' Fills the controls from the single settings row. Each setting is a 0/1 code mapped onto a
    ''' radio pair. A stored code other than 0 or 1 matches neither branch and leaves the pair as
    ''' the designer set it. Setting Checked here also fires the two income-year CheckedChanged
    ''' handlers, which repeat the enabling of txtlimited.
    ''' </summary>
    Private Sub frmParaSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '参数设置-通用-查询
        With G_DataSet.Tables("Receipts_CS").Rows(0)
            ' CSIncomeYear 0 means a limited number of income years, kept in CSIncomeYearCount. 1
            ' means unlimited, with the count box cleared and disabled.
            If CInteger(.Item("CSIncomeYear"), 0) = 0 Then
                txtlimited.Text = CStr(CInteger(.Item("CSIncomeYearCount"), 0))
                txtlimited.Enabled = True
                Label1.Enabled = True
                rdbyear.Checked = False
                rdblimityear.Checked = True
            ElseIf CInteger(.Item("CSIncomeYear"), 0) = 1 Then
                txtlimited.Text = ""
                txtlimited.Enabled = False
                Label1.Enabled = False
                rdbyear.Checked = True
                rdblimityear.Checked = False
            End If
            ' The forecast year count is shown in both income-year modes.
            txtyuce.Text = CStr(CInteger(.Item("CSForecastYearCount"), 0))
            If CInteger(.Item("CSForecastKind"), 0) = 0 Then
                rdbProfits.Checked = True
                rdbCash.Checked = False
            ElseIf CInteger(.Item("CSForecastKind"), 0) = 1 Then
                rdbProfits.Checked = False
                rdbCash.Checked = True
            End If
            If CInteger(.Item("CSComputeMethod"), 0) = 0 Then
                rdbAnnuity.Checked = True
                rdbSubsection.Checked = False
            ElseIf CInteger(.Item("CSComputeMethod"), 0) = 1 Then
                rdbAnnuity.Checked = False
                rdbSubsection.Checked = True
            End If
            If CInteger(.Item("CSCashUnit"), 0) = 0 Then
                rdbyuan.Checked = True
                rdbwanyuan.Checked = False
            ElseIf CInteger(.Item("CSCashUnit"), 0) = 1 Then
                rdbyuan.Checked = False
                rdbwanyuan.Checked = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps the income-year pair exclusive and ties the count box to it. Checking the limited
    ''' option refills the box from the stored count, so a number typed earlier is replaced. For
    ''' example, with a stored count of 10 the box shows 10 again after switching away and back.
    ''' Unchecking clears and disables the box.
    ''' </summary>
    Private Sub rdblimityear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdblimityear.CheckedChanged
        If rdblimityear.Checked = True Then
            txtlimited.Enabled = True
            Label1.Enabled = True
            txtlimited.Text = CStr(CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSIncomeYearCount"), 0))
            rdbyear.Checked = False
        Else
            txtlimited.Text = ""
            txtlimited.Enabled = False
            Label1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Unchecking rdblimityear here runs its handler, which clears and disables the count box.
    ''' </summary>
    Private Sub rdbyear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbyear.CheckedChanged
        If rdbyear.Checked = True Then
            rdblimityear.Checked = False
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Set before SaveData because the DialogResult set after it closes the form. If SaveData
        ' sets the flag to 1, Closing cancels that close and the dialog stays open.
        m_intClose = 2
        SaveData()
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Shared by both year-count boxes. Only keys whose character IsNumeric accepts, plus
    ''' Backspace, reach the box; every other key press is swallowed.
    ''' </summary>
    Private Sub txtlimited_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtlimited.KeyPress, txtyuce.KeyPress
        If IsNumeric(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Mode 2 makes Closing skip the unsaved-edit check, so typed values are simply dropped. The
    ''' row holds no edits, since only SaveData writes to it.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_intClose = 2
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' With mode 0, the controls are compared with the stored row in a fixed order: income year
    ''' count, forecast year count, then the income-year, forecast-kind, compute-method and
    ''' cash-unit pairs. Only the first difference found raises the Yes/No/Cancel prompt. Yes runs
    ''' SaveData, which saves every control rather than just that one, and the close is cancelled if
    ''' SaveData set mode 1. No closes without saving, and Cancel keeps the form open.
    ''' </summary>
    Private Sub frmParaSetting_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A refused or failed save from the OK button lands here. The mode is reset so the next
        ' close attempt is checked normally.
        If m_intClose = 1 Then
            e.Cancel = True
            m_intClose = 0
            Exit Sub
        ElseIf m_intClose = 2 Then
            Exit Sub
        End If

        With G_DataSet.Tables("Receipts_CS").Rows(0)
            If CInteger(.Item("CSIncomeYearCount"), 0) <> CInteger(txtlimited.Text, 0) Then
                Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case DialogResult.Yes
                        SaveData()
                    Case DialogResult.No
                        Exit Sub
                    Case DialogResult.Cancel
                        e.Cancel = True
                        m_intClose = 0
                        Exit Sub
                End Select
                ' SaveData sets mode 1 when it refuses the input or the save fails, so the form
                ' stays open for correction.
                If m_intClose = 1 Then
                    e.Cancel = True
                    m_intClose = 0
                    Exit Sub
                End If
            ElseIf CInteger(.Item("CSForecastYearCount"), 0) <> CInteger(txtyuce.Text, 0) Then
                Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case DialogResult.Yes
                        SaveData()
                    Case DialogResult.No
                        Exit Sub
                    Case DialogResult.Cancel
                        e.Cancel = True
                        m_intClose = 0
                        Exit Sub
                End Select
                If m_intClose = 1 Then
                    e.Cancel = True
                    m_intClose = 0
                    Exit Sub
                End If
            Else
                ' A radio pair is only compared when its stored code is 0 or 1. In each block, a
                ' mismatch prompts and then leaves, so later pairs are not examined.
                If CInteger(.Item("CSIncomeYear"), 0) = 0 Then
                    If rdblimityear.Checked <> True Then
                        Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Yes
                                SaveData()
                            Case DialogResult.No
                                Exit Sub
                            Case DialogResult.Cancel
                                e.Cancel = True
                                m_intClose = 0
                                Exit Sub
                        End Select
                        If m_intClose = 1 Then
                            e.Cancel = True
                            m_intClose = 0
                        End If
                        Exit Sub
                    End If
                ElseIf CInteger(.Item("CSIncomeYear"), 0) = 1 Then
                    If rdbyear.Checked <> True Then
                        Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Yes
                                SaveData()
                            Case DialogResult.No
                                Exit Sub
                            Case DialogResult.Cancel
                                e.Cancel = True
                                m_intClose = 0
                                Exit Sub
                        End Select
                        If m_intClose = 1 Then
                            e.Cancel = True
                            m_intClose = 0
                        End If
                        Exit Sub
                    End If
                End If
                If CInteger(.Item("CSForecastKind"), 0) = 0 Then
                    If rdbProfits.Checked <> True Then
                        Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Yes
                                SaveData()
                            Case DialogResult.No
                                Exit Sub
                            Case DialogResult.Cancel
                                e.Cancel = True
                                m_intClose = 0
                                Exit Sub
                        End Select
                        If m_intClose = 1 Then
                            e.Cancel = True
                            m_intClose = 0
                        End If
                        Exit Sub
                    End If
                ElseIf CInteger(.Item("CSForecastKind"), 0) = 1 Then
                    If rdbCash.Checked <> True Then
                        Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Yes
                                SaveData()
                            Case DialogResult.No
                                Exit Sub
                            Case DialogResult.Cancel
                                e.Cancel = True
                                m_intClose = 0
                                Exit Sub
                        End Select
                        If m_intClose = 1 Then
                            e.Cancel = True
                            m_intClose = 0
                        End If
                        Exit Sub
                    End If
                End If
                If CInteger(.Item("CSComputeMethod"), 0) = 0 Then
                    If rdbAnnuity.Checked <> True Then
                        Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Yes
                                SaveData()
                            Case DialogResult.No
                                Exit Sub
                            Case DialogResult.Cancel
                                e.Cancel = True
                                m_intClose = 0
                                Exit Sub
                        End Select
                        If m_intClose = 1 Then
                            e.Cancel = True
                            m_intClose = 0
                        End If
                        Exit Sub
                    End If
                ElseIf CInteger(.Item("CSComputeMethod"), 0) = 1 Then
                    If rdbSubsection.Checked <> True Then
                        Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Yes
                                SaveData()
                            Case DialogResult.No
                                Exit Sub
                            Case DialogResult.Cancel
                                e.Cancel = True
                                m_intClose = 0
                                Exit Sub
                        End Select
                        If m_intClose = 1 Then
                            e.Cancel = True
                            m_intClose = 0
                        End If
                        Exit Sub
                    End If
                End If
                ' The cash unit is the last check, so after a successful save the handler runs to
                ' its end and the close goes ahead.
                If CInteger(.Item("CSCashUnit"), 0) = 0 Then
                    If rdbyuan.Checked <> True Then
                        Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Yes
                                SaveData()
                            Case DialogResult.No
                                Exit Sub
                            Case DialogResult.Cancel
                                e.Cancel = True
                                m_intClose = 0
                                Exit Sub
                        End Select
                        If m_intClose = 1 Then
                            e.Cancel = True
                            m_intClose = 0
                            Exit Sub
                        End If
                    End If
                ElseIf CInteger(.Item("CSCashUnit"), 0) = 1 Then
                    If rdbwanyuan.Checked <> True Then
                        Select Case MessageBox.Show("数据已修改，是否要保存？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            Case DialogResult.Yes
                                SaveData()
                            Case DialogResult.No
                                Exit Sub
                            Case DialogResult.Cancel
                                e.Cancel = True
                                m_intClose = 0
                                Exit Sub
                        End Select
                        If m_intClose = 1 Then
                            e.Cancel = True
                            m_intClose = 0
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Checks the controls, writes them into the Receipts_CS row and saves the row with SavePrj.
    ''' Any refused entry sets mode 1 and leaves before the row is touched. Because these exits sit
    ''' inside the Try, the Finally block still restores the cursor. bIsYearChange gathers every
    ''' condition that requires the income-approach tables to be rebuilt.
    ''' </summary>
    Private Sub SaveData()
        Dim bIsYearChange As Boolean
        Dim oRow As DataRow
        Dim oDataset As DataSet
        Dim oTable As DataTable

        Try
            Me.Cursor = Cursors.WaitCursor
            bIsYearChange = False
            oRow = G_DataSet.Tables("Receipts_CS").Rows(0)
            If rdblimityear.Checked = True Then     '收益有限年
                '判断收益年限的年数话，其年数应大于0，否则弹出提示用户正确设置，并返回，退出Sub。
                If CInteger(txtlimited.Text, 0) <= 0 Then
                    MessageBox.Show("收益年限的年数必须大于0！", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Puts the stored count back, so the user edits from the last saved value.
                    txtlimited.Text = CInteger(oRow.Item("CSIncomeYearCount"), 0)
                    txtlimited.SelectAll()
                    txtlimited.Focus()
                    m_intClose = 1
                    Exit Sub
                ElseIf CInteger(txtlimited.Text, 0) < CInteger(txtyuce.Text, 0) Then
                    MessageBox.Show("收益年限的年数必须大于或等于预测年限的年数！", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtyuce.SelectAll()
                    txtyuce.Focus()
                    m_intClose = 1
                    Exit Sub
                Else
                    ' Switching from unlimited to limited needs a rebuild when the new income
                    ' count equals the forecast count.
                    If CInteger(oRow.Item("CSIncomeYear"), 0) = 1 Then
                        If CInteger(txtlimited.Text, 0) = CInteger(txtyuce.Text, 0) Then
                            bIsYearChange = True
                        End If
                    End If
                End If
            ElseIf rdbyear.Checked = True Then      '收益无限年
                ' Switching from limited to unlimited needs a rebuild when the stored income count
                ' equalled the stored forecast count.
                If CInteger(oRow.Item("CSIncomeYear"), 0) = 0 Then
                    If CInteger(oRow.Item("CSIncomeYearCount"), 0) = CInteger(oRow.Item("CSForecastYearCount"), 0) Then
                        bIsYearChange = True
                    End If
                End If
            End If
            ' Checked in both income-year modes, after the limited-mode checks. The box is reset
            ' to the stored forecast count.
            If CInteger(txtyuce.Text, 0) <= 0 Then
                MessageBox.Show("预测年限的年数必须大于0！", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtyuce.Text = CInteger(oRow.Item("CSForecastYearCount"), 0)
                txtyuce.SelectAll()
                txtyuce.Focus()
                m_intClose = 1
                Exit Sub
            End If
            ' In limited mode, a rebuild is needed when the equality of the two counts flips. With
            ' stored 5 and 5 and new 8 and 5, the first branch fires. With stored 10 and 5 and new
            ' 5 and 5, the second fires. Stored 10 and 5 with new 12 and 5 keeps the relation and
            ' sets nothing here.
            If rdblimityear.Checked = True Then
                If CInteger(oRow.Item("CSIncomeYearCount"), 0) = CInteger(oRow.Item("CSForecastYearCount"), 0) _
                        And CInteger(txtlimited.Text, 0) > CInteger(txtyuce.Text, 0) Then
                    bIsYearChange = True
                ElseIf CInteger(oRow.Item("CSIncomeYearCount"), 0) > CInteger(oRow.Item("CSForecastYearCount"), 0) _
                    And CInteger(txtlimited.Text, 0) = CInteger(txtyuce.Text, 0) Then
                    bIsYearChange = True
                End If
            End If
            ' A change of the forecast count on its own also forces a rebuild.
            If CInteger(txtyuce.Text, 0) <> CInteger(oRow.Item("CSForecastYearCount"), 0) Then
                bIsYearChange = True
            End If
            ' From here on the row is written. These edits stay pending until the AcceptChanges or
            ' RejectChanges below. Unlimited stores a count of 0.
            If rdbyear.Checked Then
                oRow.Item("CSIncomeYear") = 1 ' 无限年
                oRow.Item("CSIncomeYearCount") = 0 ' 年数
            ElseIf rdblimityear.Checked Then '有限年
                oRow.Item("CSIncomeYear") = 0
                oRow.Item("CSIncomeYearCount") = CInteger(txtlimited.Text, 0) ' 年数
            End If
            oRow.Item("CSForecastYearCount") = CInteger(txtyuce.Text, 0)
            ' The forecast kind and the cash unit are written without setting bIsYearChange, so
            ' changing only these saves without a rebuild.
            If rdbProfits.Checked Then
                oRow.Item("CSForecastKind") = 0 '净利润
            ElseIf rdbCash.Checked Then
                oRow.Item("CSForecastKind") = 1 '现金流量法
            End If
            ' The compute method is compared before it is written, so only a real change to it
            ' asks for a rebuild.
            If rdbAnnuity.Checked Then
                If oRow.Item("CSComputeMethod") <> 0 Then '年金资本化法
                    oRow.Item("CSComputeMethod") = 0
                    bIsYearChange = True
                End If
            ElseIf rdbSubsection.Checked Then
                If oRow.Item("CSComputeMethod") <> 1 Then '分段估价法
                    oRow.Item("CSComputeMethod") = 1
                    bIsYearChange = True
                End If
            End If
            If rdbyuan.Checked Then
                oRow.Item("CSCashUnit") = 0
            ElseIf rdbwanyuan.Checked Then
                oRow.Item("CSCashUnit") = 1
            End If
            ' The rebuild throws away the user's work in the data tables, so it needs
            ' confirmation.
            If bIsYearChange Then
                Select Case MessageBox.Show("年限设置或计算方法已修改，需重建收益法的所有数据表，之前您对数据表做的操作将全部丢失。是否要执行此次修改？", _
                        Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    Case DialogResult.Yes
                        '关闭所有打开的数据表
                        Dim myForm As Form
                        Dim frmChild As FrmMdiChild
                        ' Every MDI child is cast to FrmMdiChild. Only the data windows are
                        ' closed, before the tables they show are replaced.
                        For Each myForm In G_MainForm.MdiChildren
                            frmChild = CType(myForm, FrmMdiChild)
                            If frmChild.FormStyle = FrmMdiChild.enumFromStyle.frmData Then
                                frmChild.Close()
                            End If
                        Next
                        '创建收益法的数据表
                        oDataset = New DataSet
                        ' CreateReceiptDataTb receives copies of the settings, row-information and
                        ' relation tables, holding the updated row, together with G_DataSet.
                        oTable = G_DataSet.Tables("Receipts_CS").Copy
                        oDataset.Tables.Add(oTable)
                        oTable = Nothing    '释放Copy出的内存
                        oTable = G_DataSet.Tables("Receipts_RowInf").Copy
                        oDataset.Tables.Add(oTable)
                        oTable = Nothing    '释放Copy出的内存
                        oTable = G_DataSet.Tables("Receipts_RelationInf").Copy
                        oDataset.Tables.Add(oTable)
                        oTable = Nothing    '释放Copy出的内存
                        Call CreateReceiptDataTb(oDataset, G_DataSet)
                        ' The three source copies are removed, so the tables left in oDataset are
                        ' the ones CreateReceiptDataTb added. Only these are dropped and recreated
                        ' below.
                        oDataset.Tables.Remove("Receipts_RowInf")
                        oDataset.Tables.Remove("Receipts_RelationInf")
                        oDataset.Tables.Remove("Receipts_CS")

                    Case DialogResult.No
                        ' Declining the rebuild undoes all pending row edits, so GetChanges below
                        ' normally finds nothing and nothing is saved. The mode stays as the
                        ' caller set it, so the OK button still closes the form.
                        G_DataSet.Tables("Receipts_CS").RejectChanges()
                End Select
            End If
            If Not G_DataSet.Tables("Receipts_CS").GetChanges Is Nothing Then
                ' Only a 0 result leads to AcceptChanges and the table rebuild. Any other result
                ' is a failed save, handled in the Catch below, although the data forms are
                ' already closed.
                If SavePrj(G_ProjectFileName, G_DataSet.Tables("Receipts_CS")) = 0 Then
                    G_DataSet.Tables("Receipts_CS").AcceptChanges()     '接受DATASET的修改

                    ' oDataset is only set when the rebuild was confirmed; otherwise only the
                    ' settings row is saved.
                    If Not oDataset Is Nothing Then
                        '删除数据模型中内存中的所有数据表中的所有记录
                        Dim DropTbArr(oDataset.Tables.Count - 1) As String
                        Dim idex As Integer
                        For idex = 0 To oDataset.Tables.Count - 1
                            DropTbArr(idex) = oDataset.Tables(idex).TableName()
                        Next
                        ' If the drop fails, nothing is recreated and G_DataSet keeps its old
                        ' tables, even though the settings are already saved and accepted.
                        If DropTablesInPrj(G_ProjectFileName, DropTbArr) = 0 Then
                            For Each oTable In oDataset.Tables
                                If NewTable(G_ProjectFileName, oTable) = 0 Then
                                    ' G_DataSet takes a table only after NewTable succeeded and
                                    ' only if it already has a table of that name. Names it lacks
                                    ' are written to the file but not added in memory. A copy is
                                    ' added because the original belongs to oDataset, and a
                                    ' DataTable cannot belong to two DataSets. The copy is
                                    ' accepted so it starts with no pending changes.
                                    If G_DataSet.Tables.IndexOf(oTable.TableName) >= 0 Then
                                        G_DataSet.Tables.Remove(oTable.TableName)
                                        G_DataSet.Tables.Add(oTable.Copy)
                                        G_DataSet.Tables(oTable.TableName).AcceptChanges()
                                    End If
                                End If
                            Next
                            oTable = Nothing
                        End If
                    End If
                Else
                    Throw New Exception("保存数据失败！")
                End If
            End If

        Catch ex As Exception
            ' The edits are taken back and the dialog stays open, as after a refused entry.
            WriteDebugInformation("函数SaveData出错！" & ex.Message.ToString, enumDebugInfo.DebugError)
            G_DataSet.Tables("Receipts_CS").RejectChanges()
            MessageBox.Show("保存数据失败！", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            m_intClose = 1
        Finally
            ' Runs after every path, including the early exits on refused input, so the wait
            ' cursor is always cleared.
            If Not oRow Is Nothing Then oRow = Nothing
            If Not oDataset Is Nothing Then
                oDataset.Dispose()
                oDataset = Nothing
            End If
            If Not oTable Is Nothing Then oTable = Nothing
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
