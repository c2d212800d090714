' Backs the system settings dialog by copying the shared G_RegInfo settings into the controls when
' the form loads, and copying the edited values back when OK is pressed. The load handler hides
' some controls, calls SysSetForm_Load to populate the rest, and then sets the backup and preview
' state. The save routine writes the values in a fixed order and can stop early if the user
' declines to shrink the number of kept backups. The picture-box image is kept loaded from its
' file so that its margins, size and path can be edited and saved with the other settings.
Imports System.IO

Partial Public Class frmSystemSetting
    Inherits System.Windows.Forms.Form

    Private Sub frmSystemSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LabelA.Visible = False
        lblDGColorA.Visible = False
        LabelB.Visible = False
        lblDGColorB.Visible = False
        LabelC.Visible = False
        lblDGColorC.Visible = False
        LabelD.Visible = False
        lblDGColorD.Visible = False
        LabelE.Visible = False
        lblDGColorE.Visible = False
        chkDGisColor.Visible = False
        GroupBox10.Visible = False
        chkIsUnionPrj.Visible = False
        GroupBoxdg.Visible = False
        ' Populates every control from G_RegInfo first; the two m_bln flags below are switched on
        ' only after the controls already hold their stored values.
        SysSetForm_Load()
        m_blnIsRaiseCheckChange = True
        m_blnPromptDataGroupChged = True
        '自动定时备份参数初始化
        G_RegInfo.intIsDoBkDoc = 0
        chbIsDoBkDoc.CheckState = CheckState.Checked
        '以前只有）1.定时备份 2.自动备份 ，是为自动备份的，(1)，定时备份（0）
        chbIsDuBk.CheckState = G_RegInfo.intSysIsDuebackup
        chbIsAutoBk.CheckState = G_RegInfo.intSysIsAutoBackup
        ' With timed backup off, the interval box is locked and the main form's timer is stopped
        ' straight away, before the user saves anything.
        If chbIsDuBk.CheckState = CheckState.Unchecked Then
            txtTimeInterval.Enabled = False
            G_MainForm.timerStop()
        End If
        ' The backup options group stays usable while either kind of backup is switched on.
        If (chbIsDuBk.CheckState = CheckState.Checked) Or (chbIsAutoBk.CheckState = CheckState.Checked) Then
            GroupBox6.Enabled = True
        Else
            GroupBox6.Enabled = False
        End If
        txtTimeInterval.Text = G_RegInfo.intSysBackupTimeinterval
        m_blnClose = False
        ' When the MDI child found by this search is open, the form is in preview mode, and
        ' rows-per-page is locked so that the open view is not changed under it.
        Dim MDIChildForm As FrmMdiChild = SearchMDIChild(6, Nothing)
        If MDIChildForm Is Nothing Then
            m_blnIsPreviewing = False
        Else
            m_blnIsPreviewing = True
        End If
        nudRowsPerPage.Enabled = Not m_blnIsPreviewing
        m_blnDagouflgChged = False
    End Sub

    ''' <summary>
    ''' 选择路径
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnExplore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExplore_tp1.Click, btnExplore_tp3.Click
        ' One handler serves both browse buttons and tells them apart by the sender's Name, so
        ' renaming either button would silently stop its branch from running.
        Dim clickBtn As Button
        Dim fbdPath As New System.Windows.Forms.FolderBrowserDialog

        clickBtn = CType(sender, Button)
        ' Paths can change only while no project is open; otherwise the user gets a message and no
        ' dialog is shown.
        If G_ProjectFileName = "" Then
            Select Case clickBtn.Name
                Case "btnExplore_tp1"
                    If txtPrjPath.Text <> "" Then
                        ' The dialog starts at the path already typed in the box, or at the
                        ' process's current directory when the box is empty.
                        fbdPath.SelectedPath = RTrim(txtPrjPath.Text)
                    Else
                        fbdPath.SelectedPath = Environment.CurrentDirectory
                    End If
                    fbdPath.Description = "请选择项目数据存放文件夹。" & vbCrLf & "当前使用文件夹：" & G_RegInfo.strSysDataPath
                    If fbdPath.ShowDialog = Windows.Forms.DialogResult.OK Then
                        txtPrjPath.Text = fbdPath.SelectedPath
                    End If
                Case "btnExplore_tp3"
                    If txtBakPath.Text <> "" Then
                        fbdPath.SelectedPath = RTrim(txtBakPath.Text)
                    Else
                        fbdPath.SelectedPath = Environment.CurrentDirectory
                    End If
                    fbdPath.Description = "请选择项目备份存放文件夹。" & vbCrLf & "当前使用文件夹：" & G_RegInfo.strSysBackupPath
                    If fbdPath.ShowDialog = Windows.Forms.DialogResult.OK Then
                        txtBakPath.Text = fbdPath.SelectedPath
                    End If
            End Select
        Else
            MsgBox("项目正在使用中，不能修改路径。请关闭项目再试！", vbInformation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' 选择颜色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblColor1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblColor2.DoubleClick, lblColor3.DoubleClick, labColor5.DoubleClick, lblDataExistColor.DoubleClick, lblCapitalColor.DoubleClick, lblColorWord.DoubleClick, lblDGColorA.DoubleClick, lblDGColorB.DoubleClick, lblDGColorC.DoubleClick, lblDGColorD.DoubleClick, lblDGColorE.DoubleClick
        ' Shared by every colour label; the chosen colour lands only on the label that raised the
        ' event, and it reaches G_RegInfo only when the settings are saved.
        Dim cdColorDlg As New ColorDialog
        cdColorDlg.SolidColorOnly = False
        ' The custom colour swatches are carried in G_RegInfo, so colours the user defines in one
        ' dialog show up again the next time any colour label is double-clicked.
        If Not (G_RegInfo.intCustomColors Is Nothing) Then cdColorDlg.CustomColors = G_RegInfo.intCustomColors
        Dim lblTemp As Label
        If cdColorDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim cColor As Color
            cColor = cdColorDlg.Color
            G_RegInfo.intCustomColors = cdColorDlg.CustomColors
            lblTemp = CType(sender, Label)
            lblTemp.BackColor = cColor
        End If
        cdColorDlg.Dispose()
        cdColorDlg = Nothing
    End Sub

    ''' <summary>
    ''' 恢复缺省设置btnDefault
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        ' Resets only the three window background swatches on screen; nothing is stored until OK
        ' runs the save routine.
        lblColor2.BackColor = Color.Cyan
        lblColor3.BackColor = Color.Pink
        labColor5.BackColor = Color.OrangeRed
    End Sub

    ''' <summary>
    ''' 恢复默认设置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        ' Resets only the capital and data-exist swatches; as with the button above, the values
        ' are written only on save.
        lblCapitalColor.BackColor = Color.Red
        lblDataExistColor.BackColor = Color.Blue
    End Sub

    Private Sub trv_CheckTBList_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        ' TreeViewAction.Unknown marks a selection made from code rather than by mouse or
        ' keyboard, and that kind of selection is cancelled.
        If e.Action = TreeViewAction.Unknown Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the subtree under tn from a flat table: it picks the rows whose TBUIDUpLevel matches
    ''' this row's TBUID, sorts them by TBLevelPosition, adds each one as a node, and then recurses
    ''' into it. The parent links must form a tree, because a row that leads back to an ancestor
    ''' would recurse without end.
    ''' </summary>
    Private Sub SetChildData(ByVal objDataRowView As System.Data.DataRowView, ByVal dtTBSource As System.Data.DataTable, ByVal tn As System.Windows.Forms.TreeNode)
        If objDataRowView Is Nothing Then
            Exit Sub
        End If
        Dim dvTBSource As New DataView(dtTBSource)
        dvTBSource.Sort = "TBLevelPosition"
        Dim objUid As Guid = objDataRowView("TBUID")
        ' The GUID is written as its string form inside quotes so that the DataView filter
        ' compares it as a literal.
        dvTBSource.RowFilter = "TBUIDUpLevel='" & objUid.ToString & "'"
        Dim newNode As TreeNode
        Dim drv As DataRowView
        For Each drv In dvTBSource
            ' The node text is the trimmed TBUName, using the fallback given to CString when the
            ' value is missing; the node's Tag keeps the row's TBUID.
            newNode = New TreeNode(Trim(CString(drv("TBUName"), "")))
            newNode.Tag = drv("TBUID")
            tn.Nodes.Add(newNode)
            SetChildData(drv, dtTBSource, newNode)
        Next
        dvTBSource.Dispose()
        dvTBSource = Nothing
    End Sub

    Private Sub SysSetForm_Load()
        Dim objReg As New clsRegistry
        If G_RegInfo.strSysDataPath <> "" Then
            txtPrjPath.Text = G_RegInfo.strSysDataPath
        End If
        '临时窗口颜色
        If (G_RegInfo.intSysGroundColor2 And &HFF000000) = &HFF000000 Then
            lblColor2.BackColor = Color.FromArgb(G_RegInfo.intSysGroundColor2)
        End If
        If (G_RegInfo.intSysGroundColor3 And &HFF000000) = &HFF000000 Then
            lblColor3.BackColor = Color.FromArgb(G_RegInfo.intSysGroundColor3)
        End If
        If (G_RegInfo.intSysGroundColor5 And &HFF000000) = &HFF000000 Then
            labColor5.BackColor = Color.FromArgb(G_RegInfo.intSysGroundColor5)
        End If
        ' Unlike the other colours, the word colour goes through the registry read, with the
        ' G_RegInfo field passed in, before it is tested and applied below.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemWordColor", G_RegInfo.intSysWordColor)

        If (G_RegInfo.intSysWordColor And &HFF000000) = &HFF000000 Then
            lblColorWord.BackColor = Color.FromArgb(G_RegInfo.intSysWordColor)
        End If

        ' Several flags here are stored inverted: for data grouping, 1 means unchecked and any
        ' other value means checked. The save routine writes the same mapping back.
        If G_RegInfo.intSysDataGroup = 1 Then
            chkDataGroup.CheckState = CheckState.Unchecked
        Else
            chkDataGroup.CheckState = CheckState.Checked
        End If

        If G_RegInfo.intDGDateColor = 1 Then
            chkDGisColor.CheckState = CheckState.Checked
        Else
            chkDGisColor.CheckState = CheckState.Unchecked
        End If

        If G_RegInfo.intChkDagouflg = 0 Then
            RadioButtonLeft.Checked = True
        Else
            RadioButtonRight.Checked = True
        End If

        ' Auto-run, comment colour, auto-reduce, subtotal, exegesis and dot-zero all use 0 to mean
        ' checked, while union project, print-each-object, zero and select-all use 1 to mean
        ' checked.
        If G_RegInfo.intChkAutoRunFrmData = 0 Then
            chkAutoRunFrmData.Checked = True
        Else
            chkAutoRunFrmData.Checked = False
        End If

        If G_RegInfo.intIsUnionPrj = 1 Then
            chkIsUnionPrj.Checked = True
        Else
            chkIsUnionPrj.Checked = False
        End If

        If G_RegInfo.intchkZhushiColor = 0 Then
            chkZhushiColor.Checked = True
        Else
            chkZhushiColor.Checked = False
        End If

        If G_RegInfo.intchkPrintEachObj = 1 Then
            chkPrintEachObj.Checked = True
        Else
            chkPrintEachObj.Checked = False
        End If

        ' Precision 0 selects rbtFen and 1 selects rbtYuan; any other value, not only 2, falls
        ' through to rbthundredYuan.
        If G_RegInfo.intSysValuePrecision = 0 Then
            rbtFen.Checked = True
        ElseIf G_RegInfo.intSysValuePrecision = 1 Then
            rbtYuan.Checked = True
        Else
            rbthundredYuan.Checked = True
        End If

        If (G_RegInfo.intSysCapitalColor And &HFF000000) = &HFF000000 Then
            lblCapitalColor.BackColor = Color.FromArgb(G_RegInfo.intSysCapitalColor)
        End If

        If (G_RegInfo.intSysDataExistColor And &HFF000000) = &HFF000000 Then
            lblDataExistColor.BackColor = Color.FromArgb(G_RegInfo.intSysDataExistColor)
        End If

        If Not G_RegInfo.strSysBackupPath = "" Then
            txtBakPath.Text = G_RegInfo.strSysBackupPath
        End If

        ' Only 5 and 10 are matched directly; any other stored count, including 0, shows as 20.
        If G_RegInfo.intSysBackupRecords = 5 Then
            rdbBakRec_5.Checked = True
        ElseIf G_RegInfo.intSysBackupRecords = 10 Then
            rdbBakRec_10.Checked = True
        Else
            rdbBakRec_20.Checked = True
        End If

        If G_ProjectFileName = "" Then
            tbcSysSetting.SelectedIndex = 0
        Else
            ' With a project open, the third tab is enabled; with none open, the first tab is
            ' brought to the front instead.
            tbcSysSetting.TabPages(2).Enabled = True
        End If

        If G_RegInfo.intSysAutoReduce = 0 Then
            chkAutoReduce.CheckState = CheckState.Checked
        Else
            chkAutoReduce.CheckState = CheckState.Unchecked
        End If
        If G_RegInfo.intSysSubtotal = 0 Then
            chkSubtotal.CheckState = CheckState.Checked
        Else
            chkSubtotal.CheckState = CheckState.Unchecked
        End If
        If G_RegInfo.intSysExegesis = 0 Then
            chkExegesis.CheckState = CheckState.Checked
        Else
            chkExegesis.CheckState = CheckState.Unchecked
        End If
        If G_RegInfo.intSysDotZero = 0 Then
            chkDotZero.CheckState = CheckState.Checked
        Else
            chkDotZero.CheckState = CheckState.Unchecked
        End If
        If G_RegInfo.intSysZero = 1 Then
            chkZero.CheckState = CheckState.Checked
        Else
            chkZero.CheckState = CheckState.Unchecked
        End If
        If G_RegInfo.intChkSelectAllPr = 1 Then
            chkSelectAllPr.CheckState = CheckState.Checked
        Else
            chkSelectAllPr.CheckState = CheckState.Unchecked
        End If

        '报表页面、页数、格式
        If G_RegInfo.intSysPageFormat = 1 Then
            rbtPageFormat1.Checked = True
            rbtPageFormat2.Checked = False
        ElseIf G_RegInfo.intSysPageFormat = 2 Then
            rbtPageFormat1.Checked = False
            rbtPageFormat2.Checked = True
        End If
        ' NumericUpDown.Value throws if the stored row count is outside the control's Minimum and
        ' Maximum.
        nudRowsPerPage.Value = G_RegInfo.intSysPageRange
        '打印图标
        If CDbl(G_RegInfo.intSysGraph) = 1 Then
            chkPrint.CheckState = CheckState.Checked
        Else
            chkPrint.CheckState = CheckState.Unchecked
        End If
        If Not G_RegInfo.strSysGraphPath = "" Then
            ' Image.FromFile keeps the file open for as long as the image lives; btnBrowse
            ' disposes the old image when it replaces it.
            If File.Exists(G_RegInfo.strSysGraphPath) Then
                pcbGraph.Image = Image.FromFile(G_RegInfo.strSysGraphPath)
            End If
        End If
        '上边距
        txtTop.Text = G_RegInfo.intSysGraphPositionY
        '左边距
        txtLeft.Text = G_RegInfo.intSysGraphPositionX
        '高度
        txtHeight.Text = G_RegInfo.intSysGraphHeight
        '宽度
        txtWidth.Text = G_RegInfo.intSysGraphWidth
        '负责单位
        txtFrdaibiao.Text = G_RegInfo.strPIJuridicalPerson
        txtPGjigou.Text = G_RegInfo.strPIInstitution

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' This flag is cleared on load and is set elsewhere when the checkbox-column side changes;
        ' the message only warns the user and does not block the save.
        If m_blnDagouflgChged Then
            MsgBox("[选择栏方向]设置已经改变，您打开的数据窗体/打印窗体需要重新打开才能使显示生效！", vbInformation, "提示！")
        End If
        SysSetSave_Click()
    End Sub

    Private Sub SysSetSave_Click()
        Dim intDroppedRecords As Integer, intNewBackupRecords As Integer
        Dim intTmpSysBackupRecords As Integer
        Dim objReg As New clsRegistry
        ' The old backup count is captured before anything is written, so DiffBKRecords can
        ' compare the old and new counts.
        intTmpSysBackupRecords = G_RegInfo.intSysBackupRecords
        ' A typed path is saved only if the folder exists; otherwise the previous path is kept
        ' without any message.
        If Directory.Exists(Trim(txtPrjPath.Text)) Then
            G_RegInfo.strSysDataPath = Trim(txtPrjPath.Text)
        End If
        G_RegInfo.intSysGroundColor2 = lblColor2.BackColor.ToArgb
        G_RegInfo.intSysGroundColor3 = lblColor3.BackColor.ToArgb
        G_RegInfo.intSysGroundColor5 = labColor5.BackColor.ToArgb
        G_RegInfo.intSysWordColor = lblColorWord.BackColor.ToArgb
        ' The word colour goes to the registry right away, so it is stored even if the save later
        ' stops at the backup-count prompt.
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemWordColor", G_RegInfo.intSysWordColor)

        If chkDataGroup.Checked Then
            G_RegInfo.intSysDataGroup = 0
        Else
            G_RegInfo.intSysDataGroup = 1
        End If

        If RadioButtonLeft.Checked Then
            G_RegInfo.intChkDagouflg = 0
        Else
            ' A left-side checkbox column is stored as 0 and a right-side one as 4; load treats
            ' any value other than 0 as right.
            G_RegInfo.intChkDagouflg = 4
        End If

        If RadioDGflg.Checked Then
            G_RegInfo.intChkDgflg = 1
        Else
            G_RegInfo.intChkDgflg = 0
        End If

        If chkAutoRunFrmData.Checked Then
            G_RegInfo.intChkAutoRunFrmData = 0
        Else
            G_RegInfo.intChkAutoRunFrmData = 1
        End If

        If chkIsUnionPrj.Checked Then
            G_RegInfo.intIsUnionPrj = 1
        Else
            G_RegInfo.intIsUnionPrj = 0
        End If

        If chkZhushiColor.Checked Then
            G_RegInfo.intchkZhushiColor = 0
        Else
            G_RegInfo.intchkZhushiColor = 1
        End If

        If chkPrintEachObj.Checked Then
            G_RegInfo.intchkPrintEachObj = 1
        Else
            G_RegInfo.intchkPrintEachObj = 0
        End If

        ' Separate Ifs are used here; when no precision radio is checked, the stored precision
        ' stays as it was.
        If rbtFen.Checked Then
            G_RegInfo.intSysValuePrecision = 0
        End If
        If rbtYuan.Checked Then
            G_RegInfo.intSysValuePrecision = 1
        End If
        If rbthundredYuan.Checked Then
            G_RegInfo.intSysValuePrecision = 2
        End If
        G_RegInfo.intSysCapitalColor = lblCapitalColor.BackColor.ToArgb
        G_RegInfo.intSysDataExistColor = lblDataExistColor.BackColor.ToArgb

        If Directory.Exists(Trim(txtBakPath.Text)) Then
            G_RegInfo.strSysBackupPath = Trim(txtBakPath.Text)
        End If

        If rdbBakRec_5.Checked Then
            intNewBackupRecords = 5
        ElseIf rdbBakRec_10.Checked Then
            intNewBackupRecords = 10
        Else
            intNewBackupRecords = 20
        End If

        ' The new count is computed before it is stored, so that records can be deleted, or the
        ' save abandoned, first.
        intDroppedRecords = DiffBKRecords(intTmpSysBackupRecords, intNewBackupRecords)

        If intDroppedRecords > 0 Then
            If MsgBox("目前的设定值小于原先备份记录数" & vbCr & "部分记录可能丢失，是否继续？", vbYesNo, "警告") = vbYes Then
                DelDiffRecord(intDroppedRecords)
            Else
                MsgBox("设定值未修改！", vbOKOnly, "提示")
                ' Declining returns here, after the paths, colours, flags and precision above have
                ' already been written. The backup count, backup options, print and page settings
                ' below then keep their old values.
                Exit Sub
            End If
        End If
        If rdbBakRec_5.Checked Then
            G_RegInfo.intSysBackupRecords = 5
        ElseIf rdbBakRec_10.Checked Then
            G_RegInfo.intSysBackupRecords = 10
        Else
            G_RegInfo.intSysBackupRecords = 20
        End If

        If chbIsAutoBk.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Casting CheckState gives 1 for checked and 0 for unchecked; an Indeterminate box
            ' matches neither branch and leaves the stored value unchanged.
            G_RegInfo.intSysIsAutoBackup = CType(chbIsAutoBk.CheckState, Integer)

        ElseIf chbIsAutoBk.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            G_RegInfo.intSysIsAutoBackup = CType(chbIsAutoBk.CheckState, Integer)

        End If

        ' Inverted like the other flags: checked is stored as 0.
        If chbIsDoBkDoc.CheckState = System.Windows.Forms.CheckState.Checked Then
            G_RegInfo.intIsDoBkDoc = 0
        Else
            G_RegInfo.intIsDoBkDoc = 1
        End If
        If chbIsDuBk.CheckState = System.Windows.Forms.CheckState.Checked Then
            G_RegInfo.intSysIsDuebackup = CType(chbIsDuBk.CheckState, Integer)
            If Not txtTimeInterval.Text = "" Then
                If IsNumeric(txtTimeInterval.Text) Then
                    ' The bounds are TIME_INTERVAL_DEFAULT_MIN (10 minutes) and
                    ' TIME_INTERVAL_DEFAULT_MAX.
                    If CInt(txtTimeInterval.Text) >= TIME_INTERVAL_DEFAULT_MIN And CInt(txtTimeInterval.Text) <= TIME_INTERVAL_DEFAULT_MAX Then
                        ' Input that is in range is stored and the form may close; any rejected
                        ' input is replaced with 10 and m_blnClose is set True.
                        G_RegInfo.intSysBackupTimeinterval = CInt(txtTimeInterval.Text)
                        m_blnClose = False
                    Else
                        MessageBox.Show("自动定时时间间隔必须介于10分钟至120分钟之间！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        txtTimeInterval.Text = 10
                        m_blnClose = True
                    End If
                Else
                    MessageBox.Show("请在自动定时时间间隔中输入数字!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    txtTimeInterval.Text = 10
                    m_blnClose = True
                End If
            Else
                MessageBox.Show("请在自动定时时间间隔中输入数字!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                txtTimeInterval.Text = 10
                m_blnClose = True
            End If
            ' This runs on every path, storing either the accepted value or the fallback of 10.
            ' CInt rounds half to even, so a typed 12.5 becomes 12 and 13.5 becomes 14.
            G_RegInfo.intSysBackupTimeinterval = CInt(txtTimeInterval.Text)
            ' The main form's timer is re-initialised after the interval is stored, so the new
            ' interval applies without a restart.
            G_MainForm.TimerInitialize()
        ElseIf chbIsDuBk.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            G_RegInfo.intSysIsDuebackup = CType(chbIsDuBk.CheckState, Integer)
            ' Switching timed backup off also sets the interval to 0 and stops the timer.
            G_RegInfo.intSysBackupTimeinterval = 0
            G_MainForm.timerStop()
        End If
        If chkAutoReduce.Checked Then
            G_RegInfo.intSysAutoReduce = 0
        Else
            G_RegInfo.intSysAutoReduce = 1
        End If
        If chkSubtotal.Checked Then
            G_RegInfo.intSysSubtotal = 0
        Else
            G_RegInfo.intSysSubtotal = 1
        End If
        If chkExegesis.Checked Then
            G_RegInfo.intSysExegesis = 0
        Else
            G_RegInfo.intSysExegesis = 1
        End If

        If chkDotZero.Checked Then
            G_RegInfo.intSysDotZero = 0
        Else
            G_RegInfo.intSysDotZero = 1
        End If

        If chkZero.Checked Then
            G_RegInfo.intSysZero = 1
        Else
            G_RegInfo.intSysZero = 0
        End If

        If chkSelectAllPr.Checked Then
            G_RegInfo.intChkSelectAllPr = 1
        Else
            G_RegInfo.intChkSelectAllPr = 0
        End If

        If rbtPageFormat1.Checked Then
            G_RegInfo.intSysPageFormat = 1
        End If
        If rbtPageFormat2.Checked Then
            G_RegInfo.intSysPageFormat = 2
        End If
        '行数
        G_RegInfo.intSysPageRange = nudRowsPerPage.Value
        '打印图章
        G_RegInfo.intSysGraph = CStr(chkPrint.CheckState)

        ' m_strGraphPath is set only by btnBrowse, so the saved path changes only when a new
        ' picture has been chosen in this session.
        If Not m_strGraphPath = "" Then
            G_RegInfo.strSysGraphPath = m_strGraphPath
        End If
        '左边距
        If txtLeft.Text = "" Then
            G_RegInfo.intSysGraphPositionX = 0
        Else
            G_RegInfo.intSysGraphPositionX = CInt(txtLeft.Text)
        End If
        '上边距
        If txtTop.Text = "" Then
            G_RegInfo.intSysGraphPositionY = 0
        Else
            G_RegInfo.intSysGraphPositionY = CInt(txtTop.Text)
        End If

        If txtHeight.Text = "" Then
            G_RegInfo.intSysGraphHeight = 1 '1厘米
        Else
            G_RegInfo.intSysGraphHeight = CInt(txtHeight.Text)
        End If
        If txtWidth.Text = "" Then
            G_RegInfo.intSysGraphWidth = 1
        Else
            G_RegInfo.intSysGraphWidth = CInt(txtWidth.Text)
        End If

        '负责单位

        G_RegInfo.strPIJuridicalPerson = Trim(txtFrdaibiao.Text)
        G_RegInfo.strPIInstitution = Trim(txtPGjigou.Text)


    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim OpenFileDlg As New OpenFileDialog
        ' The filter offers .ico, .bmp and .jpg files; because CheckFileExists is set, the user
        ' cannot confirm a name that does not exist.
        OpenFileDlg.Title = "选择图标"
        OpenFileDlg.InitialDirectory = "c:\"
        OpenFileDlg.Filter = "图标(*.ico)|*.ico|位图(*.bmp)|*.bmp|JPEG(*.jpg)|*.jpg"
        OpenFileDlg.CheckFileExists = True
        OpenFileDlg.CheckPathExists = True
        OpenFileDlg.Multiselect = False '是否允许同时选中多个文件
        OpenFileDlg.DereferenceLinks = True
        OpenFileDlg.RestoreDirectory = True  '是否自动恢复原来的目录
        Dim OpenResult As DialogResult = OpenFileDlg.ShowDialog()
        If OpenResult = DialogResult.OK Then
            ' The chosen path is only remembered here; it reaches G_RegInfo when the save routine
            ' runs.
            m_strGraphPath = Trim(OpenFileDlg.FileName)
            Dim imgOld As Image = pcbGraph.Image
            pcbGraph.Image = Image.FromFile(m_strGraphPath)
            ' The previous image is disposed only after the new one is shown, which releases the
            ' file it held open.
            If imgOld IsNot Nothing Then imgOld.Dispose()
        End If

    End Sub

    Private Sub txtTop_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTop.TextChanged
        ' Clear() fires this handler again with empty text, and that call is skipped here, so it
        ' does not raise a second message.
        If txtTop.Text <> "" Then
            If IsNumeric(txtTop.Text) Then
                ' The top margin must be between 0 and 200. Typing 250 shows the range message and
                ' empties the box, and the empty box is later saved as 0.
                If CDbl(txtTop.Text) < 0 Or CDbl(txtTop.Text) > 200 Then
                    MsgBox("输入的数字超出范围！", vbOKOnly, "提示！")
                    txtTop.Clear()
                End If
            Else
                MsgBox("请输入数字！", vbOKOnly, "提示！")
                txtTop.Clear()
            End If
        End If
    End Sub

    Private Sub txtLeft_TextChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLeft.TextChanged
        If txtLeft.Text <> "" Then
            If IsNumeric(txtLeft.Text) Then
                ' The left margin uses a lower limit of 100, so 150 is rejected here even though
                ' it would pass the top-margin check.
                If CDbl(txtLeft.Text) < 0 Or CDbl(txtLeft.Text) > 100 Then
                    MsgBox("输入的数字超出范围！", vbOKOnly, "提示！")
                    txtLeft.Clear()
                End If
            Else
                MsgBox("请输入数字！", vbOKOnly, "提示！")
                txtLeft.Clear()
            End If
        End If
    End Sub



End Class
