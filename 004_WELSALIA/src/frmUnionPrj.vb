' Lists project data files from the configured data folder and, depending on the mode given to the
' constructor, opens one (mode 0), only validates a new project number (mode 3), or merges several
' selected projects that share one template into a new project file (mode 2). Loading fills the
' list box, and in merge mode also m_cllPrjInf, keyed by file name; selecting an entry looks up
' that project's info, or reads it into the same collection on first use, and shows it. The OK
' handler dispatches on m_OpenMode and sets m_bClose to False on any failed check so that the
' Closing handler cancels the close. After the dialog returns OK, callers read the outcome through
' GetOpenedPrjName, GetPrjNo and GetTransfedOldPrjFlag. A merge builds the new file from a
' matching template, points G_ProjectFileName and G_DataSet at it, then merges each selected
' project in.
Option Strict Off
Option Explicit On 

Public Class frmUnionPrj

    ''' <summary>
    ''' Does not create m_cllPrjInf, so the handlers that read or fill the collection need the form
    ''' built through New(intOpenMode).
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' intOpenMode selects the behaviour: 0 opens a project, 2 merges projects, 3 only validates a
    ''' new project number. Any other value skips every case in btnOk_Click and closes with OK.
    ''' </summary>
    Public Sub New(ByVal intOpenMode As Integer)
        MyBase.New()
        InitializeComponent()
        m_cllPrjInf = New Collection
        m_OpenMode = intOpenMode
    End Sub

    ''' <summary>
    ''' Shown by NewPrjValid when the typed number contains one of the characters in its
    ''' arrInvalidChar array.
    ''' </summary>
    Private Const USW_PISNO_IS_NOT_VALID As String = "项目编号中含有非法字符！不能包含 /\" & """" & "|*<>:;? "
    Private Const USW_PISNO_IS_NULL As String = "项目编号不能为空！"
    Private Const USW_PISNO_HAS_EXISTED As String = "该项目编号已经存在！"

#Region " 本窗体内定义的常量 "

    Private Const FORM_TEXT_OPENPRJ As String = "打开/新建项目"
    Private Const BTN_TEXT_OPENPRJ As String = "打开(&O)"
    Private Const FORM_TEXT_DELEPRJ As String = "删除项目"
    Private Const BTN_TEXT_DELEPRJ As String = "删除"
    Private Const BTN_TEXT_SELECTPRJ As String = "确定(&O)"
    Private Const MSG_TEXTTITLE_TRAN As String = "项目转换："
    Private Const USER_INFO_WARNING As String = "没有找到其它项目文件，请确认路径正确！"
    Private Const USER_INFO_CONFIRMDEL As String = "是否确定要删除项目--{0}？"
    Private Const USER_INFO_TRAN As String = "您选择的数据文件版本不正确，是否进行转换？"
    Private Const USER_INFO_TRANERROR As String = "数据转换失败："
    Private Const USER_INFO_NOT_ALLOW_DEL_CURPRJ As String = "不允许删除当前打开的项目！"
    Private Const USER_QUEST_ISCOVER As String = "项目文件：'{0}' 已存在！是否覆盖？"

    Private Const FORM_TEXT_MERGE_NEWPRJ As String = "合并后新项目编号"
    Private Const FORM_TEXT_SELECTPRJ As String = "选择合并项目"
    Private Const USER_INFO_MERGE_SELATLEASTTWO As String = "请选择至少两个项目进行合并！"
    Private Const USER_INFO_MERGE_NOTSAMETPL As String = "不同模版项目不能合并！"
    Private Const USER_QUEST_MERGE_ISADDREMROW As String = "是否需要在新项目中添加注释行说明？"
    Private Const USER_INFO_MERGER_CANCELED As String = "项目合并已经取消！"
    Private Const USER_INFO_MERGE_ERROR As String = "项目合并发生错误！({0})"
    Private Const MSG_SUCCESS_MERGE As String = "项目合并成功！"

    ''' <summary>
    ''' List-entry suffixes: OLDVER marks entries built from .mdb files, and INVALID is appended
    ''' when reading a file fails. The handlers test and strip these suffixes to rebuild the file
    ''' name used as the collection key.
    ''' </summary>
    Private Const LIST_INDICATEFLAG_OLDVER As String = "（老版本数据）"
    Private Const LIST_INDICATEFLAG_INVALID As String = "（问题数据）"
    Private Const LIST_NOT_LORMETRA As String = "（非合作版）"
#End Region

#Region " 本窗体内定义的变量 "
    Private m_PrjNo As String
    ''' <summary>
    ''' Holds StructProjectInfo values keyed by file name with extension, e.g. "abc.zpg". The merge
    ''' code also reads it by 1-based position, which relies on list entries and collection items
    ''' being added in the same loop and in the same order.
    ''' </summary>
    Private m_cllPrjInf As Collection
    Private m_OpenMode As Int32                 '  0 打开工程， 2 合并工程
    Private m_OpenedFileName As String
    ''' <summary>
    ''' Read and reset by the Closing handler; False cancels the next close.
    ''' </summary>
    Private m_bClose As Boolean
    ''' <summary>
    ''' Set to FLAG_OLD_PROJECT when an .mdb project was converted, or when ChkDueBackUpFile reports
    ''' True for the chosen .zpg file.
    ''' </summary>
    Private m_strPrjTransfedFlag As String = ""
#End Region

#Region " 本窗体提供的公共方法 "

    ''' <summary>
    ''' Full path of the project chosen in mode 0; not set in the other modes.
    ''' </summary>
    Public ReadOnly Property GetOpenedPrjName() As String
        Get
            Return m_OpenedFileName
        End Get
    End Property

    Public ReadOnly Property GetTransfedOldPrjFlag() As String
        Get
            Return m_strPrjTransfedFlag
        End Get
    End Property

    ''' <summary>
    ''' Trimmed project number, stored by NewPrjValid only after all of its checks pass (modes 2 and
    ''' 3).
    ''' </summary>
    Public ReadOnly Property GetPrjNo() As String
        Get
            Return m_PrjNo
        End Get
    End Property
#End Region

    Private Sub frmPrjList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The wait cursor is set and the form is repainted before FormLoad_Sub, which can scan
        ' many files.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Invalidate()
        Me.Update()
        FormLoad_Sub()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows subject number, name, firm, person in charge and template name for the selected entry,
    ''' reading the file on first selection.
    ''' </summary>
    Private Sub lsbPrjList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsbPrjList.SelectedIndexChanged
        Try
            Dim objTmpStructure As Object
            Dim strPrj As String
            ' A negative index occurs when the list is cleared or the merge check sets
            ' SelectedIndex to -1.
            If lsbPrjList.SelectedIndex < 0 Then
                Exit Sub
            End If
            '
            If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
                txtPI_SubjectNo.Text = "" : txtPI_SubjectName.Text = "" : txtPI_AssetFirm.Text = "" : txtPI_Functionary.Text = ""
                lblTemplateInf.Text = "提示：该项目文件可能无法正常打开！"
                Exit Sub
            End If
            '
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Rebuilds the collection key from the list text, e.g. "abc（老版本数据）" becomes "abc.mdb"
            ' and "abc" becomes "abc.zpg".
            If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
                strPrj = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
            Else
                strPrj = CString(lsbPrjList.SelectedItem, "") & ".zpg"
            End If
            Try
                ' Collection.Item throws ArgumentException for an unknown key; that case means the
                ' file has not been read yet.
                objTmpStructure = m_cllPrjInf.Item(strPrj)
            Catch ex As ArgumentException
                objTmpStructure = Nothing
            End Try
            If objTmpStructure Is Nothing Then
                ' AddPrjInfToCollection clears strPrj through ByRef when reading fails. The empty
                ' name is then the signal to append the INVALID suffix to the list entry instead
                ' of looking the key up again.
                AddPrjInfToCollection(strPrj)
                If strPrj <> "" Then
                    objTmpStructure = m_cllPrjInf.Item(strPrj)
                Else
                    lsbPrjList.Items.Item(lsbPrjList.SelectedIndex) = CString(lsbPrjList.SelectedItem, "") & LIST_INDICATEFLAG_INVALID
                End If
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If objTmpStructure Is Nothing Then Exit Sub
            txtPI_SubjectNo.Text = CType(objTmpStructure, StructProjectInfo).strPrjSubjectNo
            txtPI_SubjectName.Text = CType(objTmpStructure, StructProjectInfo).strPrjSubjectName
            txtPI_AssetFirm.Text = CType(objTmpStructure, StructProjectInfo).strPrjAssetFirm
            txtPI_Functionary.Text = CType(objTmpStructure, StructProjectInfo).strPrjFunctionary
            lblTemplateInf.Text = CType(objTmpStructure, StructProjectInfo).strPrjUsedTemplate
        Catch excep As System.Exception
            ' Any other exception only restores the cursor, and the detail boxes keep their
            ' previous text.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub rbnOpenPrj_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnOpenPrj.CheckedChanged

    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Try
            Dim intResult As Int32
            Dim strPrjFilePath As String
            Dim strPrjFile As String
            Dim strTmp As String
            Dim strDirPath As String

            Try
                ' For a problem entry, both candidate files are deleted using names rebuilt from
                ' the suffixes. For "p（问题数据）" the names are "p.zpg" and the unchanged entry text.
                ' For "p（老版本数据）（问题数据）" they are "p（老版本数据）.zpg" and "p.mdb". File.Delete does
                ' nothing when a file is absent.
                If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
                    strPrjFile = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_INVALID, ".zpg")
                    strPrjFile = IO.Path.Combine(G_RegInfo.strSysDataPath, strPrjFile)
                    IO.File.Delete(strPrjFile)
                    '
                    strPrjFile = CString(lsbPrjList.SelectedItem, "").Replace("（老版本数据）（问题数据）", ".mdb")
                    strPrjFile = IO.Path.Combine(G_RegInfo.strSysDataPath, strPrjFile)
                    IO.File.Delete(strPrjFile)
                    '
                    lsbPrjList.Items.Remove(lsbPrjList.SelectedItem)
                    ' Exit Try runs the Finally block and then the reselect step at the end.
                    Exit Try
                End If
                '
                If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
                    strTmp = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
                Else
                    strTmp = CString(lsbPrjList.SelectedItem, "") & ".zpg"
                End If
                ' The key was loaded when the entry was selected. An unknown key throws here and
                ' is swallowed by the inner Catch.
                strPrjFilePath = CType(m_cllPrjInf.Item(strTmp), StructProjectInfo).strPrjFileName
                G_MainForm.lblStatus2.Text = "准备删除项目..." : G_MainForm.lblStatus2.Refresh()
                ' The project open in the main form (G_ProjectFileName) cannot be deleted.
                If strPrjFilePath.Equals(G_ProjectFileName) Then
                    MsgBox(USER_INFO_NOT_ALLOW_DEL_CURPRJ, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                    ' Exit Sub still runs the outer Finally, so the status text is reset, but the
                    ' reselect step is skipped.
                    Exit Sub
                End If

                intResult = MsgBox(String.Format(USER_INFO_CONFIRMDEL, IO.Path.GetFileNameWithoutExtension(strPrjFilePath)), _
                                  MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text)
                If intResult = MsgBoxResult.No Then Exit Sub

                ' When the file is already gone, nothing is removed and the entry stays in the
                ' list.
                If IO.File.Exists(strPrjFilePath) Then
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    G_MainForm.lblStatus2.Text = "正在删除项目..." : G_MainForm.lblStatus2.Refresh()
                    ' Steps run in order: collection entry, file, list entry, then folders and
                    ' records. An exception part-way is swallowed by the inner Catch, so the later
                    ' steps are not done.
                    m_cllPrjInf.Remove(strTmp)
                    IO.File.Delete(strPrjFilePath)
                    lsbPrjList.Items.Remove(lsbPrjList.SelectedItem)
                    '删除项目时一同删除项目附件文件
                    strDirPath = Environment.CurrentDirectory & "\Document\Attach\" & IO.Path.GetFileNameWithoutExtension(strPrjFilePath)
                    ' The attachment and document folders under the working directory are named
                    ' after the project file stem and are removed with all their contents.
                    If IO.Directory.Exists(strDirPath) Then
                        IO.Directory.Delete(strDirPath, True)
                    End If
                    strDirPath = Environment.CurrentDirectory & "\Document\Doc\" & IO.Path.GetFileNameWithoutExtension(strPrjFilePath)
                    If IO.Directory.Exists(strDirPath) Then
                        IO.Directory.Delete(strDirPath, True)
                    End If
                    '
                    DelBKDBRecords(IO.Path.GetFileNameWithoutExtension(strPrjFilePath), 1)
                    '删除项目后一样把非选中前的项目信息在窗体中清除
                    txtPI_SubjectNo.Text = "" : txtPI_SubjectName.Text = "" : txtPI_AssetFirm.Text = "" : txtPI_Functionary.Text = ""
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End If

            Catch ex As Exception
                '“进程无法访问文件，请关闭所有正在使用该文件的程序”错误处理
            End Try
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            G_MainForm.lblStatus2.ResetText()
        End Try
        ' Selecting index 0 raises SelectedIndexChanged, which refills the detail boxes. An empty
        ' list disables OK instead.
        If lsbPrjList.Items.Count = 0 Then
            btnOk.Enabled = False
        Else
            lsbPrjList.SelectedIndex = 0   '删除项目后一样可以打开已存在的项目
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Select Case m_OpenMode
            ' Mode 3 only checks the typed number; the caller reads it through GetPrjNo.
            Case 3
                If NewPrjValid() = False Then
                    m_bClose = False
                    Exit Sub
                End If
            Case 0
                ' An empty name means the entry is invalid, the user declined conversion, or
                ' conversion failed.
                m_OpenedFileName = FetchSelPrjName_ForOpen()
                If m_OpenedFileName = "" Then
                    m_bClose = False
                    Exit Sub
                End If
            Case 2
                ' The merge checks run in order: valid new number, at least two selections, one
                ' shared template. Each failure keeps the dialog open.
                If NewPrjValid() = False Then
                    m_bClose = False
                    Exit Sub
                End If
                If lsbPrjList.SelectedItems.Count < 2 Then
                    MsgBox(USER_INFO_MERGE_SELATLEASTTWO, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                    m_bClose = False
                    Exit Sub
                End If

                Dim enmr As IEnumerator

                Dim intIndex, intUnionPrj As Int32
                Dim objTempPrjStruct As StructProjectInfo
                Dim guidTEUID As Guid
                Dim strTargetPrjName As String

                '
                intIndex = lsbPrjList.SelectedIndices.Item(0)
                ' Collection positions are 1-based, so list index i maps to item i + 1. This holds
                ' because the merge loading fills the list and the collection together.
                objTempPrjStruct = CType(m_cllPrjInf.Item(intIndex + 1), StructProjectInfo)
                guidTEUID = objTempPrjStruct.guidTEUID
                '
                enmr = lsbPrjList.SelectedIndices.GetEnumerator
                While enmr.MoveNext
                    intIndex = CType(enmr.Current, Int32)
                    objTempPrjStruct = CType(m_cllPrjInf.Item(intIndex + 1), StructProjectInfo)
                    '
                    If Not objTempPrjStruct.guidTEUID.Equals(guidTEUID) Then
                        MsgBox(USER_INFO_MERGE_NOTSAMETPL, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                        ' Clearing the selection makes the user choose the projects again.
                        lsbPrjList.SelectedIndex = -1
                        m_bClose = False
                        Exit Sub
                    End If

                End While
                strTargetPrjName = ""

                strTargetPrjName = ""

                ' MergeSelProjectFiles returns 0 on success, 1 when the project-info dialog is
                ' cancelled (with an empty message), or -1 on error (with a message in
                ' strTargetPrjName).
                intUnionPrj = MergeSelProjectFiles(guidTEUID, strTargetPrjName)

                If intUnionPrj <> 0 Then
                    ' An empty message marks a cancelled merge; otherwise the error text is shown.
                    If strTargetPrjName = "" Then
                        MsgBox(USER_INFO_MERGER_CANCELED, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        MsgBox(String.Format(USER_INFO_MERGE_ERROR, strTargetPrjName), MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                    End If
                    m_bClose = False
                    Exit Sub
                End If

        End Select

        ' Reached only when the mode's checks passed, or when the mode matched no case.
        m_bClose = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmOpenPrj_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' btnOk_Click sets DialogResult only at its end, after its checks (Mono raises the close
        ' events as soon as DialogResult is set). The flag is reset to True at once so the next
        ' close, by Cancel or the title bar, goes through.
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub


    ''' <summary>
    ''' Only the collection is released; the values returned by the read-only properties stay
    ''' available to the caller.
    ''' </summary>
    Private Sub frmOpenPrj_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_cllPrjInf = Nothing
    End Sub

    ''' <summary>
    ''' Lets the user pick another data folder and stores it in G_RegInfo.strSysDataPath, so the
    ''' choice outlives this dialog. It then switches the form to the merge-selection layout and
    ''' rescans the folder the same way the merge branch of FormLoad_Sub does. m_OpenMode is not
    ''' changed, so btnOk_Click still follows the constructor's mode.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim lstFile As ArrayList

        Dim dsTmp As New DataSet
        Dim fldrbwrDlgTarget As New System.Windows.Forms.FolderBrowserDialog
        Dim btnTemp As System.Windows.Forms.Button

        Dim strPrjFileName As String
        Dim strPrjFullFileName As String
        Dim objPrjInf As StructProjectInfo

        Dim arrPrjName() As String

        btnTemp = CType(sender, System.Windows.Forms.Button)
        '
        fldrbwrDlgTarget.SelectedPath = G_RegInfo.strSysDataPath
        fldrbwrDlgTarget.Description = "请选择项目数据存放文件夹。" & ChrW(13) & ChrW(10) & _
                                            "当前使用文件夹：" & G_RegInfo.strSysDataPath
        ' Cancelling the folder dialog keeps the old path, but the list is still rebuilt.
        If fldrbwrDlgTarget.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            G_RegInfo.strSysDataPath = fldrbwrDlgTarget.SelectedPath
        End If
        '
        lsbPrjList.Items.Clear()
        ' The list and the collection are cleared together so that list index i keeps matching
        ' collection item i + 1.
        m_cllPrjInf.Clear()

        Me.Text = FORM_TEXT_SELECTPRJ
        btnOk.Text = BTN_TEXT_SELECTPRJ

        rbnOpenPrj.Text = FORM_TEXT_SELECTPRJ
        rbnNewPrj.Enabled = False

        btnDel.Visible = False
        lblNew.Text = FORM_TEXT_MERGE_NEWPRJ
        txtPrjNo.Enabled = True
        lsbPrjList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended

        '
        '显示单位:zpg
        arrPrjName = IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")

        lstFile = New ArrayList
        lstFile.Add("INF_ProjectInf")
        lstFile.Add("TemplateInf")

        For Each strPrjFullFileName In arrPrjName
            ' Clear removes the rows and Reset removes the tables, so each file's tables are
            ' loaded into an empty DataSet.
            dsTmp.Clear()
            dsTmp.Reset()

            ' A three-letter extension pattern in Directory.GetFiles also matches longer
            ' extensions that start with those letters; this check keeps only true .zpg files.
            If strPrjFullFileName.ToLower.EndsWith(".zpg") Then
                strPrjFileName = strPrjFullFileName

                If GetTableData(strPrjFileName, dsTmp, lstFile) = 0 Then '成功取数据
                    If Not dsTmp Is Nothing Then '数据项目信息数据集不为空
                        ' Files with no project row, no template row or no template id are left out
                        ' of both the list and the collection.
                        If dsTmp.Tables("INF_ProjectInf").Rows.Count > 0 AndAlso dsTmp.Tables("TemplateInf").Rows.Count > 0 AndAlso Not IsDBNull(dsTmp.Tables("TemplateInf").Rows(0)("TEUID")) Then '数据项目信息表中有行数
                            ' The project open in the main form is left out, so it cannot be
                            ' merged into itself.
                            If Not G_ProjectFileName.Equals(strPrjFileName) Then
                                lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strPrjFileName))
                                '结构体赋值
                                objPrjInf.strPrjFileName = strPrjFileName
                                objPrjInf.strPrjSubjectNo = RTrim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PISubjectNo"), ""))
                                objPrjInf.strPrjSubjectName = RTrim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PISubjectName"), ""))
                                objPrjInf.strPrjAssetFirm = RTrim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PIAssetFirm"), ""))
                                objPrjInf.strPrjFunctionary = RTrim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PIFunctionary"), ""))
                                objPrjInf.strPrjPassword = Trim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PIPassword"), ""))
                                objPrjInf.intPrjVersion = 2
                                objPrjInf.strPrjUsedTemplate = RTrim(CString(dsTmp.Tables("TemplateInf").Rows(0)("TEUName"), ""))
                                objPrjInf.guidTEUID = CType(dsTmp.Tables("TemplateInf").Rows(0)("TEUID"), System.Guid)
                                objPrjInf.guidPIUID = CType(dsTmp.Tables("INF_ProjectInf").Rows(0)("PIUID"), System.Guid)
                                ' The key is the file name with extension, the same form rebuilt
                                ' from list text in the other handlers.
                                m_cllPrjInf.Add(objPrjInf, System.IO.Path.GetFileName(strPrjFileName))
                            End If
                        End If
                    End If
                End If
            End If
        Next

        '判断是否存在项目
        If lsbPrjList.Items.Count > 0 Then '有项目
            lsbPrjList.SelectedIndex = 0
            btnOk.Enabled = True
        Else
            txtPI_SubjectNo.Text = "" : txtPI_SubjectName.Text = "" : txtPI_AssetFirm.Text = "" : txtPI_Functionary.Text = ""
            btnOk.Enabled = False
        End If
    End Sub

#Region " 本窗体内定义的私有函数 "

    ''' <summary>
    ''' Fills the list for the current mode and selects the first entry. In mode 3 neither branch
    ''' adds entries, so the list stays empty and OK is disabled below.
    ''' </summary>
    Private Sub FormLoad_Sub()
        Try
            Dim strPrjFullFileName As String
            Dim strPrjFileName As String
            Dim objPrjInf As StructProjectInfo
            Dim dsTmp As New DataSet
            Dim lstFile As ArrayList
            Dim strTargetPrjName As String
            Dim arrPrjName() As String
            lsbPrjList.Items.Clear()
            ' Starting with True lets a title-bar close go through until an OK check fails.
            m_bClose = True

            Select Case m_OpenMode
                Case 0 '打开
                    Me.Text = FORM_TEXT_OPENPRJ
                    btnOk.Text = BTN_TEXT_SELECTPRJ
                Case 2 '合并
                    Me.Text = FORM_TEXT_SELECTPRJ
                    btnOk.Text = BTN_TEXT_SELECTPRJ

                    rbnOpenPrj.Text = FORM_TEXT_SELECTPRJ
                    rbnNewPrj.Enabled = False

                    btnDel.Visible = False
                    lblNew.Text = FORM_TEXT_MERGE_NEWPRJ
                    txtPrjNo.Enabled = True
                    lsbPrjList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended

            End Select

            If m_OpenMode = 2 Then '合并
                ' Merge mode reads every project's tables up front, because btnOk_Click needs the
                ' template id of each selection by position.
                arrPrjName = IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")

                lstFile = New ArrayList
                lstFile.Add("INF_ProjectInf")
                lstFile.Add("TemplateInf")

                For Each strPrjFullFileName In arrPrjName
                    dsTmp.Clear()
                    dsTmp.Reset()

                    If strPrjFullFileName.ToLower.EndsWith(".zpg") Then
                        strPrjFileName = strPrjFullFileName

                        If GetTableData(strPrjFileName, dsTmp, lstFile) = 0 Then '成功取数据
                            If Not dsTmp Is Nothing Then '数据项目信息数据集不为空
                                If dsTmp.Tables("INF_ProjectInf").Rows.Count > 0 AndAlso dsTmp.Tables("TemplateInf").Rows.Count > 0 AndAlso Not IsDBNull(dsTmp.Tables("TemplateInf").Rows(0)("TEUID")) Then '数据项目信息表中有行数
                                    If Not G_ProjectFileName.Equals(strPrjFileName) Then
                                        lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strPrjFileName))
                                        '结构体赋值
                                        objPrjInf.strPrjFileName = strPrjFileName
                                        objPrjInf.strPrjSubjectNo = RTrim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PISubjectNo"), ""))
                                        objPrjInf.strPrjSubjectName = RTrim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PISubjectName"), ""))
                                        objPrjInf.strPrjAssetFirm = RTrim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PIAssetFirm"), ""))
                                        objPrjInf.strPrjFunctionary = RTrim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PIFunctionary"), ""))
                                        objPrjInf.strPrjPassword = Trim(CString(dsTmp.Tables("INF_ProjectInf").Rows(0)("PIPassword"), ""))
                                        objPrjInf.intPrjVersion = 2
                                        objPrjInf.strPrjUsedTemplate = RTrim(CString(dsTmp.Tables("TemplateInf").Rows(0)("TEUName"), ""))
                                        objPrjInf.guidTEUID = CType(dsTmp.Tables("TemplateInf").Rows(0)("TEUID"), System.Guid)
                                        objPrjInf.guidPIUID = CType(dsTmp.Tables("INF_ProjectInf").Rows(0)("PIUID"), System.Guid)
                                        m_cllPrjInf.Add(objPrjInf, System.IO.Path.GetFileName(strPrjFileName))
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                If m_OpenMode = 0 Then
                    ' Open mode lists names only; details are read on selection through
                    ' AddPrjInfToCollection. The .mdb files get the OLDVER suffix so they can be
                    ' told apart and converted when opened.
                    arrPrjName = IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")

                    For Each strTargetPrjName In arrPrjName

                        ' The open project is excluded from the .zpg entries only.
                        If Not G_ProjectFileName.Equals(strTargetPrjName) Then
                            lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strTargetPrjName))
                        End If
                    Next


                    arrPrjName = IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")

                    For Each strTargetPrjName In arrPrjName

                        lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strTargetPrjName) & LIST_INDICATEFLAG_OLDVER)
                    Next
                End If
            End If

            Me.Invalidate()
            Me.Update()

            If lsbPrjList.Items.Count > 0 Then
                lsbPrjList.SelectedIndex = 0 ' => lsbPrjList_SelectedIndexChanged
            Else
                btnOk.Enabled = False
                gbxOpenPrjList.Text = USER_INFO_WARNING
            End If

            ' Only the temporary DataSet is disposed; the collection stays alive for the selection
            ' and OK handlers.
            dsTmp.Dispose()
            m_bClose = True
        Catch excep As System.IO.IOException
            ' An IOException here (for example a missing data folder) leaves OK disabled with a
            ' warning. Other exceptions are not caught.
            btnOk.Enabled = False
            gbxOpenPrjList.Text = USER_INFO_WARNING
        End Try
    End Sub

    ''' <summary>
    ''' Checks the typed project number and stores it in m_PrjNo. Only trailing spaces are trimmed,
    ''' so "  " counts as empty while " a" keeps its leading space. The character check runs before
    ''' the empty check.
    ''' </summary>
    Private Function NewPrjValid() As Boolean

        Dim arrInvalidChar() As Char = New Char() {"/"c, "\"c, "|"c, "*"c, ";"c, ":"c, "<"c, ">"c, "?"c, """"c}
        Dim strPrjName As String = RTrim(txtPrjNo.Text)

        If strPrjName.IndexOfAny(arrInvalidChar) <> -1 Then
            MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.OKOnly + vbExclamation, Me.Text)
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            Return False
        ElseIf "" = strPrjName Then
            MsgBox(USW_PISNO_IS_NULL, MsgBoxStyle.OKOnly + vbExclamation, Me.Text)
            txtPrjNo.Select()
            Return False
        End If

        ' IsPrjFileNameExist tests for "<data folder>\<name>.zpg". Because ChangeExtension
        ' replaces any text after the last dot, "p.1" is checked as "p.zpg".
        If IsPrjFileNameExist(strPrjName) = True Then
            MsgBox(USW_PISNO_HAS_EXISTED, MsgBoxStyle.OKOnly + vbExclamation, Me.Text)
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            Return False
        End If

        m_PrjNo = strPrjName

        Return True
    End Function

    ''' <summary>
    ''' Returns the full path of the first .tpl file in the template folder whose first TemplateInf
    ''' row has the given TEUID. It returns "" when no file matches or when any exception occurs;
    ''' for example, a file with an empty TemplateInf table makes Rows(0) throw, which ends the
    ''' whole search.
    ''' </summary>
    Private Function GetMergePrjNeedTplFile(ByVal guidTEUID As System.Guid) As String
        '
        Dim lstFile As ArrayList = Nothing
        Dim dsTmp As DataSet = Nothing
        Dim strTargetTplName As String
        '

        Try
            Dim strTempTpl As String
            Dim strTargetPrjName As String

            dsTmp = New DataSet
            Dim arrTplName() As String = System.IO.Directory.GetFiles(G_RegInfo.strTemplatePath, "*.tpl")
            lstFile = New ArrayList
            lstFile.Add("TemplateInf")

            strTargetTplName = ""

            For Each strTempTpl In arrTplName
                dsTmp.Clear()
                dsTmp.Reset()
                ' This extension filter drops files that the "*.tpl" pattern let through with a
                ' longer extension.
                If Trim(strTempTpl.ToLower).EndsWith(".tpl") Then
                    strTargetPrjName = strTempTpl
                    If GetTableData(strTargetPrjName, dsTmp, lstFile) = 0 Then '成功取数据
                        If Not dsTmp Is Nothing Then '数据项目信息数据集不为空
                            ' Guid.Equals(Object) compares against the boxed cell value; a DBNull
                            ' cell gives False.
                            If guidTEUID.Equals(dsTmp.Tables("TemplateInf").Rows(0)("TEUID")) Then
                                strTargetTplName = strTargetPrjName
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next

            Return strTargetTplName
        Catch ex As System.Exception
            strTargetTplName = ""
            Return strTargetTplName
        Finally
            If Not dsTmp Is Nothing Then
                dsTmp.Dispose()
                dsTmp = Nothing
            End If

            If Not lstFile Is Nothing Then
                lstFile.Clear()
                lstFile = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the full path of the project to open, or "" when the entry is invalid or the user
    ''' declines. Version 1 entries (.mdb) are first converted to a .zpg file.
    ''' </summary>
    Private Function FetchSelPrjName_ForOpen() As String
        Dim objPrjKey As Object
        Dim strTargetPrjName As String
        Dim strErrInf As String

        If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
            MsgBox("该项目文件无法正常打开！", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
            Return ""
        End If
        '
        If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
            objPrjKey = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
        Else
            objPrjKey = CString(lsbPrjList.SelectedItem, "") & ".zpg"
        End If
        '
        Dim objTmpPrjInf As StructProjectInfo = CType(m_cllPrjInf.Item(objPrjKey), StructProjectInfo)
        '
        Select Case objTmpPrjInf.intPrjVersion
            Case 1 '只处理老版本数据(.mdb)
                ' The converted file takes the old file's stem with a .zpg extension in the data
                ' folder.
                Try
                    '
                    Dim r As MsgBoxResult
                    Dim strOldPrjFileName, strTranedFileName, strTmpPath, strBakPath As String

                    FetchSelPrjName_ForOpen = ""
                    r = MsgBox(USER_INFO_TRAN, MsgBoxStyle.OKCancel + MsgBoxStyle.Question, MSG_TEXTTITLE_TRAN)
                    If r = vbOK Then
                        ' A nonzero result from CheckCurrentSystemExecute(True) abandons the
                        ' conversion with an empty name.
                        If CheckCurrentSystemExecute(True) <> 0 Then
                            strErrInf = ""
                            strTargetPrjName = ""
                            Return strTargetPrjName
                        End If

                        G_MainForm.lblStatus2.Text = "开始对老系统项目文件进行转换，请稍候..." : G_MainForm.lblStatus2.Refresh()
                        G_MainForm.m_ProgressBarRaiser = PGBRAISER_TRANSFORMTONEWPRJ
                        Me.Cursor = Cursors.WaitCursor : G_MainForm.Cursor = Cursors.WaitCursor
                        '
                        objTmpPrjInf = CType(m_cllPrjInf.Item(objPrjKey), StructProjectInfo)
                        strOldPrjFileName = objTmpPrjInf.strPrjFileName
                        strTranedFileName = IO.Path.GetFileNameWithoutExtension(strOldPrjFileName)
                        strTranedFileName = IO.Path.Combine(G_RegInfo.strSysDataPath, strTranedFileName)
                        ' For example, "<any path>\abc.mdb" becomes "<data folder>\abc.zpg".
                        strTargetPrjName = IO.Path.ChangeExtension(strTranedFileName, ".zpg")
                        '
                        If IO.File.Exists(strTargetPrjName) Then
                            ' Declining to overwrite an existing .zpg file returns an empty name
                            ' without converting.
                            r = MsgBox(String.Format(USER_QUEST_ISCOVER, strTargetPrjName), MsgBoxStyle.OKCancel + MsgBoxStyle.Question, MSG_TEXTTITLE_TRAN)
                            If r = vbCancel Then
                                strErrInf = ""
                                strTargetPrjName = ""
                                Return strTargetPrjName
                            End If
                        End If

                        Me.Invalidate()
                        Me.Update()
                        '
                        If DataTransform(strOldPrjFileName, strTargetPrjName, strErrInf) <> 0 Then
                            '
                            If strErrInf <> "" Then
                            End If
                            ' A partly written target is deleted before the Throw, so the Catch
                            ' reports the error and the function returns "".
                            If IO.File.Exists(strTargetPrjName) Then
                                IO.File.Delete(strTargetPrjName)
                            End If
                            strTargetPrjName = ""
                            Throw New Exception
                        Else
                            ' The flag tells the caller that the opened project came from a
                            ' conversion.
                            m_strPrjTransfedFlag = FLAG_OLD_PROJECT
                            '1.将原老版数据库文件移动到BackupDB目录中，并覆盖相同名称的数据库
                            FetchSelPrjName_ForOpen = strTargetPrjName
                            '
                            strTmpPath = strOldPrjFileName
                            ' The original .mdb is moved to <backup path>\PreviousVersion_BAK,
                            ' replacing a file of the same name; File.Delete does not throw when
                            ' that file is absent. An exception here reaches the Catch, which
                            ' empties strTargetPrjName, so the final Return gives "" even though
                            ' the .zpg was written.
                            strBakPath = IO.Path.Combine(G_RegInfo.strSysBackupPath, "PreviousVersion_BAK")
                            If Not IO.Directory.Exists(strBakPath) Then
                                IO.Directory.CreateDirectory(strBakPath)
                            End If
                            strBakPath = IO.Path.Combine(strBakPath, IO.Path.GetFileName(strTmpPath))
                            IO.File.Delete(strBakPath)
                            IO.File.Move(strTmpPath, strBakPath)
                        End If

                        G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
                        Me.Cursor = Cursors.Default
                    Else
                        strErrInf = ""
                        strTargetPrjName = ""
                        FetchSelPrjName_ForOpen = strTargetPrjName
                        Return strTargetPrjName
                    End If

                Catch ex As Exception
                    strTargetPrjName = ""
                    MsgBox(USER_INFO_TRANERROR & ex.Message & strErrInf, , MSG_TEXTTITLE_TRAN)
                Finally
                    G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
                    Me.Cursor = Cursors.Default
                    G_MainForm.Cursor = Cursors.Default
                End Try
            Case 2
                ' Current-format entries return their stored path unchanged.
                objTmpPrjInf = CType(m_cllPrjInf.Item(objPrjKey), StructProjectInfo)
                strTargetPrjName = objTmpPrjInf.strPrjFileName
                If ChkDueBackUpFile(strTargetPrjName) = True Then m_strPrjTransfedFlag = FLAG_OLD_PROJECT
        End Select


        ' After a successful conversion this holds the new .zpg path.
        Return strTargetPrjName
    End Function

    ''' <summary>
    ''' Asks for the new project's info, creates the new file from the template matching
    ''' guidFstSelTEUID, loads it into G_DataSet, then merges each selected project in. Returns 0 on
    ''' success, 1 if the info dialog is cancelled, or -1 on error. strErrorMsg carries the message:
    ''' empty on cancel, otherwise a specific text or the exception message.
    ''' </summary>
    Private Function MergeSelProjectFiles(ByVal guidFstSelTEUID As Guid, ByRef strErrorMsg As String) As Integer
        '
        Dim lstFile As ArrayList = Nothing
        Dim dsTmp As DataSet = Nothing
        Dim strNewPrjName As String
        '
        Dim blnNeedAddComment As Boolean
        Dim r As System.Windows.Forms.DialogResult
        Dim frmTmpPrjInfo As frmPrjInfo

        Try
            Dim intIndex, intMerge As Int32
            Dim enmr As IEnumerator
            Dim strPrjFileName, strNewTemplateName As String

            strErrorMsg = ""
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            '
            dsTmp = New DataSet
            ' dsTmp is seeded with the basic project tables for the new number and is edited by
            ' frmPrjInfo before anything is written.
            AddBasicPrjTables(dsTmp, RTrim(txtPrjNo.Text))
            frmTmpPrjInfo = New frmPrjInfo(dsTmp)
            r = frmTmpPrjInfo.ShowDialog
            frmTmpPrjInfo.Dispose()

            If r = System.Windows.Forms.DialogResult.OK Then
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                G_MainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
                G_MainForm.Invalidate()
                G_MainForm.Update()
                Me.Invalidate()
                Me.Update()
                strNewTemplateName = GetMergePrjNeedTplFile(guidFstSelTEUID)

                If strNewTemplateName = "" Then
                    strErrorMsg = "没有取到相应模版！"
                    Throw New System.Exception
                End If
                G_MainForm.lblStatus2.Text = "新建合并项目文件，请稍候..." : G_MainForm.lblStatus2.Refresh()

                strNewPrjName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, RTrim(txtPrjNo.Text))
                strNewPrjName = System.IO.Path.ChangeExtension(strNewPrjName, ".zpg")
                ' File.Copy does not overwrite, so it throws if the target already exists.
                System.IO.File.Copy(strNewTemplateName, strNewPrjName)
                lstFile = New ArrayList
                lstFile.Add("TemplateInf")
                lstFile.Add("TableInf")
                lstFile.Add("FieldInf")
                lstFile.Add("RowInf")
                lstFile.Add("RelationInf")
                lstFile.Add("PrintGroupInf")

                ' The order matters: AddWidthColumn works on the copied file before its template
                ' tables are read into dsTmp, which already holds the edited project tables.
                ' AddColumn and the table builders follow. The WXH predefined tables are emptied
                ' before NewDB writes everything to the file.
                Call AddWidthColumn(strNewPrjName)
                If GetTableData(strNewPrjName, dsTmp, lstFile) <> 0 Then '取数据失败
                    strErrorMsg = "新建合并项目文件中读取数据发生错误！"
                    Throw New System.Exception
                End If
                AddColumn(strNewPrjName)
                AddMorePrjTables(dsTmp)
                AddData(dsTmp)
                AddSJ_MarPrjObjectTables(dsTmp)
                AddReceiptTable(dsTmp)
                ClearDataIn_WXHPreDefineTable(dsTmp)
                If NewDB(strNewPrjName, dsTmp, False) <> 0 Then
                    strErrorMsg = "向新建合并项目文件中添加表时发生错误！"
                    Throw New System.Exception
                End If

                dsTmp.AcceptChanges()
                ' From here the globals point at the new project. G_DataSet receives a copy made
                ' by DataSet.Copy, so disposing dsTmp in Finally does not affect it.
                G_ProjectFileName = strNewPrjName
                G_DataSet = New DataSet : G_DataSet = dsTmp.Copy()

                lstFile = Nothing
            Else
                strErrorMsg = ""
                Return 1
            End If

            Me.Cursor = System.Windows.Forms.Cursors.Default
            G_MainForm.Cursor = System.Windows.Forms.Cursors.Default
            ' The answer is passed to every MergeProject call.
            blnNeedAddComment = (MsgBox(USER_QUEST_MERGE_ISADDREMROW, MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes)
            '
            intMerge = 1

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            G_MainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
            G_MainForm.m_ProgressBarRaiser = PGBRAISER_PRJMERGE
            Me.Invalidate()
            Me.Update()

            ' Selected indices are visited in list order; each maps to collection item index + 1,
            ' as in btnOk_Click.
            enmr = lsbPrjList.SelectedIndices.GetEnumerator
            While enmr.MoveNext
                intIndex = CType(enmr.Current, Int32)
                G_MainForm.lblStatus2.Text = "正在合并项目" & lsbPrjList.Items(intIndex) & "... (" & intMerge & "/" & lsbPrjList.SelectedItems.Count & ")"
                G_MainForm.lblStatus2.Refresh()
                Dim objTempPrjStruct As StructProjectInfo = CType(m_cllPrjInf.Item(intIndex + 1), StructProjectInfo)
                strPrjFileName = objTempPrjStruct.strPrjFileName
                ' The first failing project stops the merge; its file name goes into strErrorMsg.
                If MergeProject(strPrjFileName, blnNeedAddComment) <> 0 Then
                    strErrorMsg = "合并项目文件中发生错误！项目文件名：" & strPrjFileName
                    Throw New System.Exception
                End If
                intMerge += 1
            End While

            ' Accepting changes after every merge leaves G_DataSet with no pending row states.
            G_DataSet.AcceptChanges()
            Return 0
        Catch ex As System.Exception
            ' On failure the globals are cleared, so the main form has no open project, and the
            ' partly built file is deleted.
            If Not G_DataSet Is Nothing Then
                G_DataSet.Dispose()
                G_DataSet = Nothing
            End If
            G_ProjectFileName = ""

            ' A specific message set before the Throw is kept; otherwise the exception text is
            ' used.
            If strErrorMsg = "" Then
                strErrorMsg &= ex.Message
            End If
            MergeSelProjectFiles = -1
            ' When the failure happens before strNewPrjName is assigned, it is Nothing, and
            ' File.Exists returns False.
            If IO.File.Exists(strNewPrjName) Then
                Try
                    IO.File.Delete(strNewPrjName)
                Catch ex1 As Exception

                End Try
            End If
        Finally
            If Not dsTmp Is Nothing Then
                dsTmp.Dispose()
                dsTmp = Nothing
            End If

            If Not lstFile Is Nothing Then
                lstFile.Clear()
                lstFile = Nothing
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            G_MainForm.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' True when "&lt;data folder&gt;\&lt;name&gt;.zpg" exists; any extension on the given name is
    ''' replaced first.
    ''' </summary>
    Private Function IsPrjFileNameExist(ByVal strNewPrjShortFileName As String) As Boolean
        Dim strNewPrjFileName, strNewPrjUserAccessFileName As String

        strNewPrjFileName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strNewPrjShortFileName)
        strNewPrjUserAccessFileName = System.IO.Path.ChangeExtension(strNewPrjFileName, ".zpg")

        Return IO.File.Exists(strNewPrjUserAccessFileName)
    End Function


    ''' <summary>
    ''' Reads the header info of one data file (name relative to the data folder) and adds it to
    ''' m_cllPrjInf under that name. On any failure strFileName is set to "" through ByRef; this is
    ''' the signal the selection handler checks. guidPIUID is not filled here.
    ''' </summary>
    Private Sub AddPrjInfToCollection(ByRef strFileName As String)
        Dim arrLst As ArrayList = Nothing
        Dim ds As DataSet = Nothing
        Try
            Dim strTempPath As String = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strFileName)
            ds = New DataSet
            Dim objPrjInf As StructProjectInfo
            arrLst = New ArrayList
            '
            If strFileName.EndsWith(".zpg") Then
                arrLst.Add("TemplateInf")
                arrLst.Add("INF_ProjectInf")
                If GetTableData(strTempPath, ds, arrLst) <> 0 Then
                    Throw New System.Exception '如果取数据失败则抛出异常
                End If
                ' A file whose project or template table has no rows counts as a read failure.
                If ds.Tables("INF_ProjectInf").Rows.Count = 0 OrElse ds.Tables("TemplateInf").Rows.Count = 0 Then
                    Throw New System.Exception
                End If
                objPrjInf.strPrjFileName = strTempPath
                objPrjInf.strPrjSubjectNo = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0)("PISubjectNo"), ""))
                objPrjInf.strPrjSubjectName = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0)("PISubjectName"), ""))
                objPrjInf.strPrjAssetFirm = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0)("PIAssetFirm"), ""))
                objPrjInf.strPrjFunctionary = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0)("PIFunctionary"), ""))
                objPrjInf.strPrjPassword = Trim(CString(ds.Tables("INF_ProjectInf").Rows(0)("PIPassword"), ""))
                objPrjInf.intPrjVersion = 2
                objPrjInf.strPrjUsedTemplate = RTrim(CString(ds.Tables("TemplateInf").Rows(0)("TEUName"), ""))
                objPrjInf.guidTEUID = CType(ds.Tables("TemplateInf").Rows(0)("TEUID"), System.Guid)
                m_cllPrjInf.Add(objPrjInf, strFileName)
            Else
                arrLst.Add("TableEnviron")
                ' Files without the .zpg extension are read as the old format, through
                ' GetTableDataNotZip and the TableEnviron table.
                If GetTableDataNotZip(strTempPath, ds, arrLst) <> 0 Then
                    Throw New System.Exception '如果取数据失败则抛出异常
                End If
                If ds.Tables("TableEnviron").Rows.Count = 0 Then
                    Throw New System.Exception
                End If
                objPrjInf.strPrjFileName = strTempPath
                ' In the old format the subject number is the file stem, e.g. "abc" for "abc.mdb".
                objPrjInf.strPrjSubjectNo = System.IO.Path.GetFileNameWithoutExtension(strTempPath)
                objPrjInf.strPrjSubjectName = RTrim(CString(ds.Tables("TableEnviron").Rows(0)("Field1"), ""))
                objPrjInf.strPrjAssetFirm = RTrim(CString(ds.Tables("TableEnviron").Rows(0)("Field8"), ""))
                objPrjInf.strPrjFunctionary = RTrim(CString(ds.Tables("TableEnviron").Rows(0)("Field9"), ""))
                objPrjInf.strPrjPassword = ""
                objPrjInf.intPrjVersion = 1
                ' Field12 selects the template label: 1, 2 or 3 give the three named labels, and
                ' any other value, including a null read as the default 0, gives the standard
                ' label.
                If CInteger(ds.Tables("TableEnviron").Rows(0)("Field12"), 0) = 1 Then
                    objPrjInf.strPrjUsedTemplate = "新会计制度"
                ElseIf CInteger(ds.Tables("TableEnviron").Rows(0)("Field12"), 0) = 2 Then
                    objPrjInf.strPrjUsedTemplate = "新准则会计制度"
                ElseIf CInteger(ds.Tables("TableEnviron").Rows(0)("Field12"), 0) = 3 Then
                    objPrjInf.strPrjUsedTemplate = "新准则中评协格式"
                Else
                    objPrjInf.strPrjUsedTemplate = "标准会计制度"
                End If
                m_cllPrjInf.Add(objPrjInf, strFileName)
            End If
        Catch ex As System.Exception
            strFileName = ""
        Finally
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            If Not arrLst Is Nothing Then
                arrLst.Clear()
                arrLst = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Empties every table listed in TableInf with TBType = 2 and TBPreDefineWXHkm = 1; the filter
    ''' string expands to "TBType=2 AND TBPreDefineWXHkm=1". Tables are found by the trimmed
    ''' TBUName, and names with no matching table are skipped.
    ''' </summary>
    Private Sub ClearDataIn_WXHPreDefineTable(ByRef dsNewPrj As DataSet)
        Dim dataVew As New DataView(dsNewPrj.Tables("TableInf"))
        Dim dataRowVew As DataRowView
        Dim dt As DataTable
        Dim i As Int32

        With dataVew
            .RowFilter = String.Format("{0}={1} AND {2}={3}", "TBType", 2, "TBPreDefineWXHkm", 1)
            For Each dataRowVew In dataVew
                dt = dsNewPrj.Tables(RTrim(CStr(dataRowVew.Row("TBUName"))))
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        ' Rows are visited from last to first because DataRow.Delete removes Added
                        ' rows from the collection at once, which would shift later indices in a
                        ' forward loop. Other rows are only marked Deleted.
                        For i = dt.Rows.Count - 1 To 0 Step -1
                            dt.Rows(i).Delete()
                        Next
                    End If
                End If
                dt = Nothing
            Next
        End With

        dataRowVew = Nothing
        dataVew.Dispose()
        dataVew = Nothing
    End Sub

#End Region

End Class
