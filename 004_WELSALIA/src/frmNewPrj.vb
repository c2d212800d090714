' Lets the user pick a project file to open, name a new project, or pick several projects to merge
' into a new one. The mode comes from the constructor argument (0 open, 2 merge, 3 new), and the
' radio buttons switch between open and new. FormLoad_Sub and btnBrowse_Click fill lsbPrjList from
' the .zpg and .mdb files in the data folder, alongside a keyed collection of project details;
' open mode reads details only when an item is selected, while merge mode reads them all up front.
' btnOk_Click validates per mode, converts an old .mdb project before returning it, or builds the
' merged project and installs it as the global project. Every decision to keep the dialog open
' goes through m_bClose, which the Closing handler reads, and callers read the outcome through the
' read-only properties.
Option Strict Off
Option Explicit On 
Imports WELSALIA.basGlobalVar
Imports WELSALIA.basCommon
Imports WELSALIA.basStructDefine
Imports WELSALIA.basDeclare
Public Class frmNewPrj
    Inherits System.Windows.Forms.Form

#Region "常量定义"
    Private Const USW_PISNO_IS_NOT_VALID As String = "项目编号中含有非法字符！不能包含 /\""|*<>:;? "
    Private Const USW_PISNO_IS_NULL As String = "项目编号不能为空！"
    Private Const USW_PISNO_HAS_EXISTED As String = "该项目编号已经存在！"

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


    Private Const FORM_TEXT_MERGE_NEWPRJ As String = "输入新项目编号"
    Private Const FORM_TEXT_SELECTPRJ As String = "选择合并项目"

    Private Const USER_INFO_MERGE_SELATLEASTTWO As String = "请选择至少两个项目进行合并！"
    Private Const USER_INFO_MERGE_NOTSAMETPL As String = "不同模版项目不能合并！"
    Private Const USER_QUEST_MERGE_ISADDREMROW As String = "是否需要在新项目中添加注释行说明？"
    Private Const USER_INFO_MERGER_CANCELED As String = "项目合并已经取消！"
    Private Const USER_INFO_MERGE_ERROR As String = "项目合并发生错误！({0})"

    Private Const MSG_SUCCESS_MERGE As String = "项目合并成功！"

    ''' <summary>
    ''' Suffixes appended to list item text. The code turns the text back into a file name by
    ''' replacing or appending: "ABC（老版本数据）" maps to ABC.mdb and plain "ABC" to ABC.zpg. An item
    ''' that failed to load gets the problem-data suffix added after its existing text.
    ''' </summary>
    Private Const LIST_INDICATEFLAG_OLDVER As String = "（老版本数据）"
    Private Const LIST_INDICATEFLAG_INVALID As String = "（问题数据）"
    Private Const LIST_NOT_LORMETRA As String = "（非立信版）"

#End Region

#Region "私有变量"
    ''' <summary>
    ''' Project number accepted by NewPrjValid, set only when validation passes; read through
    ''' GetPrjNo.
    ''' </summary>
    Private m_PrjNo As String
    ''' <summary>
    ''' Cache of project details holding StructProjectInfo values, keyed by the short file name with
    ''' its extension (for example ABC.zpg). In merge mode its insertion order also matches the list
    ''' order, which btnOk_Click and MergeSelProjectFiles rely on.
    ''' </summary>
    Private m_cllPrjInf As Collection
    ''' <summary>
    ''' 0 means open, 2 merge and 3 new; the open/new radio button toggles between 0 and 3.
    ''' </summary>
    Private m_OpenMode As Integer
    ''' <summary>
    ''' Full path of the project file to open; for an old-version project this is the converted
    ''' .zpg, not the .mdb.
    ''' </summary>
    Private m_OpenedFileName As String
    ''' <summary>
    ''' When False, the Closing handler cancels the next close; each check in btnOk_Click that
    ''' rejects input sets it False before leaving.
    ''' </summary>
    Private m_bClose As Boolean
    ''' <summary>
    ''' Set to FLAG_OLD_PROJECT when the chosen project was converted or ChkDueBackUpFile reports
    ''' it; otherwise it stays empty.
    ''' </summary>
    Private m_strPrjTransfedFlag As String = ""
#End Region

#Region "窗体设计器生成代码"

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    ''' <summary>
    ''' Creates the details cache that the list and OK handlers read, and stores the mode that
    ''' FormLoad_Sub and btnOk_Click branch on.
    ''' </summary>
    Public Sub New(ByVal intOpenMode As Integer)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        m_cllPrjInf = New Collection
        m_OpenMode = intOpenMode
    End Sub

#End Region

#Region "属性过程"
    ''' <summary>
    ''' Empty after a new-project choice, because switching to new mode clears the stored name.
    ''' </summary>
    Public ReadOnly Property GetOpenedPrjName() As String
        Get
            GetOpenedPrjName = m_OpenedFileName
        End Get
    End Property

    Public ReadOnly Property GetTransfedOldPrjFlag() As String
        Get
            GetTransfedOldPrjFlag = m_strPrjTransfedFlag
        End Get
    End Property

    Public ReadOnly Property GetPrjNo() As String
        Get
            GetPrjNo = m_PrjNo
        End Get
    End Property
#End Region

#Region "窗体事件过程"
    Private Sub frmPrjList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Invalidate and Update repaint the form at once, so the wait cursor and window appear
        ' before FormLoad_Sub scans the data folder; in merge mode that scan opens every file.
        Me.Cursor = Cursors.WaitCursor
        Me.Invalidate()
        Me.Update()
        FormLoad_Sub()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub lsbPrjList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsbPrjList.SelectedIndexChanged
        ' Shows the selected project's details, loading them into the cache the first time an item
        ' is selected.
        Dim objPrjInf As Object
        Dim strFileName As String
        Try
            If lsbPrjList.SelectedIndex >= 0 Then
                ' An item already marked as problem data is not read again; the detail boxes are
                ' cleared and a warning replaces the template text.
                If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
                    txtPI_SubjectNo.Text = ""
                    txtPI_SubjectName.Text = ""
                    txtPI_AssetFirm.Text = ""
                    txtPI_Functionary.Text = ""
                    lblTemplateInf.Text = "提示：该项目文件可能无法正常打开！"
                    Exit Sub
                End If

                Me.Cursor = Cursors.WaitCursor

                If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then

                    ' Rebuilds the cache key from the list text: "ABC（老版本数据）" becomes ABC.mdb and
                    ' "ABC" becomes ABC.zpg.
                    strFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
                Else
                    strFileName = CString(lsbPrjList.SelectedItem, "") & ".zpg"
                End If
                ' A string key missing from a VB Collection raises ArgumentException, which is how
                ' a cache miss is detected here.
                Try
                    objPrjInf = m_cllPrjInf.Item(strFileName)
                Catch ex As System.ArgumentException
                    objPrjInf = Nothing
                End Try

                If objPrjInf Is Nothing Then
                    ' AddPrjInfToCollection clears strFileName when the file cannot be read. An
                    ' empty name therefore means failure, and the item is marked as problem data
                    ' instead of being looked up.
                    AddPrjInfToCollection(strFileName)
                    If strFileName <> "" Then
                        objPrjInf = m_cllPrjInf.Item(strFileName)
                    Else
                        lsbPrjList.Items(lsbPrjList.SelectedIndex) = CString(lsbPrjList.SelectedItem, "") & LIST_INDICATEFLAG_INVALID
                    End If

                End If

                Me.Cursor = Cursors.Default
                If objPrjInf Is Nothing Then
                    Exit Sub
                End If
                txtPI_SubjectNo.Text = CType(objPrjInf, StructProjectInfo).strPrjSubjectNo
                txtPI_SubjectName.Text = CType(objPrjInf, StructProjectInfo).strPrjSubjectName
                txtPI_AssetFirm.Text = CType(objPrjInf, StructProjectInfo).strPrjAssetFirm
                txtPI_Functionary.Text = CType(objPrjInf, StructProjectInfo).strPrjFunctionary
                lblTemplateInf.Text = CType(objPrjInf, StructProjectInfo).strPrjUsedTemplate


            End If
        Catch ex As System.Exception
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub rbnOpenPrj_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnOpenPrj.CheckedChanged
        ' Open mode enables the list, folder browsing and deletion. New mode disables them,
        ' enables OK, focuses the number box with its text selected, and clears m_OpenedFileName
        ' so an earlier open choice is not returned.
        If rbnOpenPrj.Checked Then
            gbxOpenPrjList.Enabled = True
            btnBrowse.Enabled = True
            btnDel.Enabled = True
            txtPrjNo.Enabled = False
            m_OpenMode = 0
        Else
            gbxOpenPrjList.Enabled = False
            btnBrowse.Enabled = False
            btnOk.Enabled = True
            btnDel.Enabled = False
            txtPrjNo.Enabled = True
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            m_OpenMode = 3
            m_OpenedFileName = ""
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected project's file, its attachment and document folders and its backup
    ''' records, then reselects the first remaining item.
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Try
            Dim strFileName As String
            Dim strPrjFileName As String
            Dim strPrjAttachPath As String
            Dim strPrjDocPath As String
            Try
                ' A problem-data item has no cache entry, so both possible files are derived from
                ' the text and deleted directly. For "ABC（问题数据）" the first delete targets ABC.zpg;
                ' for "ABC（老版本数据）（问题数据）" the second targets ABC.mdb. Deleting a name that does not
                ' exist raises no error.
                If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
                    strFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_INVALID, ".zpg")
                    strFileName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strFileName)
                    System.IO.File.Delete(strFileName)

                    strFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER & LIST_INDICATEFLAG_INVALID, ".mdb")
                    strFileName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strFileName)
                    System.IO.File.Delete(strFileName)
                    lsbPrjList.Items.Remove(lsbPrjList.SelectedItem)
                    ' Exit Try skips the normal deletion but still reaches the list check after
                    ' the Finally block.
                    Exit Try
                End If

                If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
                    strPrjFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
                Else
                    strPrjFileName = CString(lsbPrjList.SelectedItem, "") & ".zpg"
                End If

                ' If the item has no cache entry, this lookup raises ArgumentException and the
                ' catch below shows its message.
                strFileName = CType((m_cllPrjInf.Item(strPrjFileName)), StructProjectInfo).strPrjFileName
                G_MainForm.lblStatus2.Text = "准备删除项目..."
                G_MainForm.lblStatus2.Refresh()

                ' The project open in the main form cannot be deleted. Exit Sub here and at the
                ' confirmation still runs the Finally block, but skips the list check at the end
                ' of the handler.
                If strFileName.Equals(G_ProjectFileName) Then
                    MsgBox(USER_INFO_NOT_ALLOW_DEL_CURPRJ, MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If

                If MsgBox(String.Format(USER_INFO_CONFIRMDEL, System.IO.Path.GetFileNameWithoutExtension(strFileName)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) = MsgBoxResult.No Then Exit Sub

                ' If the file is already gone, nothing is removed and the list keeps the item.
                If System.IO.File.Exists(strFileName) Then
                    Me.Cursor = Cursors.WaitCursor
                    G_MainForm.lblStatus2.Text = "正在删除项目..."
                    G_MainForm.lblStatus2.Refresh()

                    ' Deletion runs in this order: the project file, the cached entry, the list
                    ' item, then the attachment and document folders named after the project under
                    ' the working directory, then its backup records.
                    System.IO.File.Delete(strFileName)
                    m_cllPrjInf.Remove(strPrjFileName)
                    lsbPrjList.Items.Remove(lsbPrjList.SelectedItem)
                    strPrjAttachPath = System.Environment.CurrentDirectory & "\Document\Attach\" & System.IO.Path.GetFileNameWithoutExtension(strFileName)
                    If System.IO.Directory.Exists(strPrjAttachPath) Then
                        System.IO.Directory.Delete(strPrjAttachPath, True)
                    End If
                    strPrjDocPath = System.Environment.CurrentDirectory & "\Document\Doc\" & System.IO.Path.GetFileNameWithoutExtension(strFileName)
                    If System.IO.Directory.Exists(strPrjDocPath) Then
                        System.IO.Directory.Delete(strPrjDocPath, True)
                    End If

                    DelBKDBRecords(System.IO.Path.GetFileNameWithoutExtension(strFileName), 1)

                    txtPI_SubjectNo.Text = ""
                    txtPI_SubjectName.Text = ""
                    txtPI_AssetFirm.Text = ""
                    txtPI_Functionary.Text = ""
                    Me.Cursor = Cursors.Default
                End If 'If System.IO.File.Exists(strFileName) _
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            End Try
        Finally
            Me.Cursor = Cursors.Default
            G_MainForm.lblStatus2.ResetText()
        End Try


        ' With no projects left, open mode has nothing to act on, so OK, delete and the open
        ' option are disabled. Otherwise, selecting index 0 makes the selection handler show that
        ' project's details.
        If lsbPrjList.Items.Count = 0 Then
            btnDel.Enabled = False
            btnOk.Enabled = False
            rbnOpenPrj.Enabled = False
        Else
            lsbPrjList.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Validates the choice for the current mode; on success it sets DialogResult OK, which closes
    ''' the modal dialog because m_bClose is True.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim intSelIndice As Integer
        Dim guidFstSelTEUID As System.Guid
        Dim guidTEUID As System.Guid
        Dim intIndice As Integer
        Dim strErrorMsg As String
        Select Case m_OpenMode
            Case 3 '新建项目
                ' The dialog closes with OK only when the handler gets to its end; an invalid
                ' number keeps it open.
                If Not NewPrjValid() Then m_bClose = False : Exit Sub
            Case 0 '打开项目
                ' FetchSelPrjName_ForOpen returns an empty string on every failure or refusal,
                ' including a declined or failed conversion.
                m_OpenedFileName = FetchSelPrjName_ForOpen()
                If m_OpenedFileName = "" Then m_bClose = False : Exit Sub

            Case 2 '多项目合并
                ' The merged project's number is checked first, so an invalid or taken number
                ' stops the merge before the selection is inspected.
                If Not NewPrjValid() Then m_bClose = False : Exit Sub
                If lsbPrjList.SelectedItems.Count < 2 Then
                    MsgBox(USER_INFO_MERGE_SELATLEASTTWO, MsgBoxStyle.Exclamation, Me.Text)
                    m_bClose = False : Exit Sub
                End If

                ' List index i maps to collection position i + 1, because merge-mode FormLoad_Sub
                ' adds each list item and its cache entry together and a Collection is 1-based.
                ' The first selected project's template GUID becomes the reference for all the
                ' others.
                intSelIndice = lsbPrjList.SelectedIndices(0)
                guidFstSelTEUID = CType(m_cllPrjInf.Item(intSelIndice + 1), StructProjectInfo).guidTEUID
                For Each intIndice In lsbPrjList.SelectedIndices
                    guidTEUID = CType(m_cllPrjInf.Item(intIndice + 1), StructProjectInfo).guidTEUID
                    If Not guidTEUID.Equals(guidFstSelTEUID) Then
                        MsgBox(USER_INFO_MERGE_NOTSAMETPL, MsgBoxStyle.Exclamation, Me.Text)
                        ' Clearing the selection makes the user pick again from projects that
                        ' share one template.
                        lsbPrjList.SelectedIndex = -1
                        m_bClose = False : Exit Sub
                    End If
                Next
                strErrorMsg = ""
                ' MergeSelProjectFiles returns 0 on success, 1 when the project info dialog is
                ' cancelled and -1 on error, so any nonzero result keeps the dialog open. An empty
                ' message tells the cancel case apart from a failure.
                If MergeSelProjectFiles(guidFstSelTEUID, strErrorMsg) Then
                    If strErrorMsg = "" Then
                        MsgBox(USER_INFO_MERGER_CANCELED, MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        MsgBox(String.Format(USER_INFO_MERGE_ERROR, strErrorMsg), MsgBoxStyle.Exclamation, Me.Text)
                    End If
                    m_bClose = False : Exit Sub
                End If
        End Select

        ' Reached only after every check for the current mode has passed.
        m_bClose = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel always closes, so the flag is set before DialogResult.
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmOpenPrj_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancels the close when a handler asked to keep the dialog open, then resets the flag so
        ' the following close attempt is not blocked, for example one from the window's close box.
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub

    Private Sub frmOpenPrj_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Releases the cached details once the dialog has closed; the properties still return
        ' their stored strings.
        m_cllPrjInf = Nothing
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' A folder chosen with OK becomes the global data path. The list is rebuilt from the
        ' current path whatever the dialog result, with names only; details are read on selection.
        ' Merge mode rebuilds it through FormLoad_Sub, which reads the details with the names.
        Dim fbdChooseDir As New FolderBrowserDialog
        Dim btnSender As Button
        Dim strFile As String

        btnSender = DirectCast(sender, Button)
        ' The folder dialog starts at the current data path and also shows it in its description.
        fbdChooseDir.SelectedPath = G_RegInfo.strSysDataPath
        fbdChooseDir.Description = "请选择项目数据存放文件夹。" & ControlChars.NewLine & _
            "当前使用文件夹：" & G_RegInfo.strSysDataPath
        If fbdChooseDir.ShowDialog() = DialogResult.OK Then
            G_RegInfo.strSysDataPath = fbdChooseDir.SelectedPath
        End If

        ' The cache is cleared with the list because keys are short file names; otherwise details
        ' cached for the old folder would be returned for a same-named file in the new one.
        lsbPrjList.Items.Clear()
        m_cllPrjInf = New Collection
        If m_OpenMode = 2 Then
            Call FormLoad_Sub()
            Exit Sub
        End If
        Dim astrDirs() As String = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
        For Each strFile In astrDirs
            ' The current project's .zpg is left out so it cannot be picked or deleted here; .mdb
            ' files are listed without that check.
            If Not G_ProjectFileName.Equals(strFile) Then
                lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strFile))
            End If
        Next

        Dim aDirs() As String = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
        For Each strFile In aDirs
            lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strFile) & LIST_INDICATEFLAG_OLDVER)
        Next
        ' Selecting the first item fires the selection handler, which loads and shows its details.
        If lsbPrjList.Items.Count > 0 Then
            lsbPrjList.SelectedIndex = 0
        End If

    End Sub
#End Region

#Region "私有函数过程"
    ''' <summary>
    ''' Configures the form for its mode and fills the list. Merge mode reads each .zpg's project
    ''' and template rows so the cache and list stay in step, while open mode lists only names.
    ''' </summary>
    Private Sub FormLoad_Sub()
        Dim strFiles As String
        Dim astrDirs() As String
        Dim strTempFN As String
        Dim dsTempSet As New Data.DataSet
        Dim objTempPrjInfo As New StructProjectInfo

        Try
            lsbPrjList.Items.Clear()
            m_bClose = True
            Select Case m_OpenMode
                Case 0 '打开项目
                    Text = FORM_TEXT_OPENPRJ
                    btnOk.Text = BTN_TEXT_SELECTPRJ
                ' Merge mode turns the list into a multi-select picker, hides deletion and
                ' disables the new-project option. It also moves the number box and its label to
                ' the top, so the merged project's number is entered alongside the selection.
                Case 2 '选择合并项目
                    Text = FORM_TEXT_SELECTPRJ
                    btnOk.Text = BTN_TEXT_SELECTPRJ
                    rbnOpenPrj.Text = FORM_TEXT_SELECTPRJ
                    rbnNewPrj.Enabled = False
                    btnDel.Visible = False
                    lblNew.Text = FORM_TEXT_MERGE_NEWPRJ
                    lblNew.Location = New System.Drawing.Point(txtPrjNo.Location.X, 10)
                    txtPrjNo.Enabled = True
                    txtPrjNo.Location = New System.Drawing.Point(txtPrjNo.Location.X, 38)
                    lsbPrjList.SelectionMode = SelectionMode.MultiExtended

            End Select

            If m_OpenMode = 2 Then '多项目合并
                ' Every file is read into the same DataSet, which is cleared and reset first so
                ' tables from the previous file do not remain.
                astrDirs = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
                Dim astrTableName As New ArrayList
                astrTableName.Add("INF_ProjectInf")
                astrTableName.Add("TemplateInf")
                For Each strFiles In astrDirs
                    dsTempSet.Clear()
                    dsTempSet.Reset()
                    If strFiles.ToLower.EndsWith(".zpg") Then

                        strTempFN = strFiles
                        If GetTableData(strTempFN, dsTempSet, astrTableName) = 0 Then

                            If Not (dsTempSet Is Nothing) Then
                                ' A file is listed only when both tables have at least one row and
                                ' it is not the current project. Files that fail to read or are
                                ' empty are skipped silently, so the list and the cache receive
                                ' the same entries in the same order.
                                If (dsTempSet.Tables("INF_ProjectInf").Rows.Count <> 0) AndAlso (dsTempSet.Tables("TemplateInf").Rows.Count <> 0) Then
                                    If Not (G_ProjectFileName.Equals(strTempFN)) Then
                                        lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strTempFN))
                                        With objTempPrjInfo
                                            .strPrjFileName = strTempFN
                                            .strPrjSubjectNo = RTrim(CString(dsTempSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))
                                            .strPrjSubjectName = RTrim(CString(dsTempSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
                                            .strPrjAssetFirm = RTrim(CString(dsTempSet.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), ""))
                                            .strPrjFunctionary = RTrim(CString(dsTempSet.Tables("INF_ProjectInf").Rows(0).Item("PIFunctionary"), ""))
                                            .strPrjPassword = Trim(CString(dsTempSet.Tables("INF_ProjectInf").Rows(0).Item("PIPassword"), ""))
                                            ' Version 2 marks the .zpg format;
                                            ' FetchSelPrjName_ForOpen opens it directly, while
                                            ' version 1 goes through conversion.
                                            .intPrjVersion = 2
                                            .strPrjUsedTemplate = RTrim(CString(dsTempSet.Tables("TemplateInf").Rows(0).Item("TEUName"), ""))
                                            .guidTEUID = CType(dsTempSet.Tables("TemplateInf").Rows(0).Item("TEUID"), Guid)
                                        End With
                                        m_cllPrjInf.Add(objTempPrjInfo, System.IO.Path.GetFileName(strTempFN), Nothing, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next

                If m_OpenMode = 0 Then '打开项目
                    astrTableName.Clear()
                    astrTableName.Add("TableEnviron")
                    astrDirs = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
                    For Each strFiles In astrDirs
                        If strFiles.ToLower.EndsWith(".mdb") Then
                            strTempFN = strFiles
                            dsTempSet.Clear()
                            dsTempSet.Reset()
                            If GetTableDataNotZip(strTempFN, dsTempSet, astrTableName) = 0 Then
                                If Not (dsTempSet Is Nothing) Then
                                    If (dsTempSet.Tables("TableEnviron").Rows.Count <> 0) Then
                                        lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strTempFN) & LIST_INDICATEFLAG_OLDVER)
                                        With objTempPrjInfo
                                            .strPrjFileName = strTempFN
                                            .strPrjSubjectNo = System.IO.Path.GetFileNameWithoutExtension(strTempFN)
                                            .strPrjSubjectName = RTrim(CString(dsTempSet.Tables("TableEnviron").Rows(0).Item("Field1"), ""))
                                            .strPrjAssetFirm = RTrim(CString(dsTempSet.Tables("TableEnviron").Rows(0).Item("Field8"), ""))
                                            .strPrjFunctionary = RTrim(CString(dsTempSet.Tables("TableEnviron").Rows(0).Item("Field9"), ""))
                                            .strPrjPassword = ""
                                            .intPrjVersion = 1
                                            If CInteger(dsTempSet.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 1 Then
                                                .strPrjUsedTemplate = "新会计制度"
                                            ElseIf CInteger(dsTempSet.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 2 Then
                                                .strPrjUsedTemplate = "新准则会计制度"
                                            ElseIf CInteger(dsTempSet.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 3 Then
                                                .strPrjUsedTemplate = "新准则中评协格式"
                                            Else
                                                .strPrjUsedTemplate = "标准会计制度"
                                            End If
                                        End With

                                        m_cllPrjInf.Add(objTempPrjInfo, System.IO.Path.GetFileName(strTempFN), Nothing, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If
            Else

                If m_OpenMode = 0 Then '打开项目
                    ' Open mode lists names only; details are read from each file when it is first
                    ' selected.
                    astrDirs = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
                    For Each strFiles In astrDirs
                        If Not G_ProjectFileName.Equals(strFiles) Then
                            lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strFiles))
                        End If
                    Next

                    Dim aDirs() As String = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
                    For Each strFiles In aDirs
                        lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strFiles) & LIST_INDICATEFLAG_OLDVER)
                    Next

                End If
            End If
            Me.Invalidate()
            Me.Update()
            ' With no projects found, the open option is disabled, the group box shows the
            ' warning, and the form switches to new-project mode.
            If lsbPrjList.Items.Count > 0 Then
                lsbPrjList.SelectedIndex = 0
            Else
                rbnOpenPrj.Enabled = False
                gbxOpenPrjList.Text = USER_INFO_WARNING
                rbnNewPrj.Select()
                ' Select() checks the radio button only where the runtime does it for a hidden one (not Mono):
                ' checking it switches to new mode and enables txtPrjNo through rbnOpenPrj_CheckedChanged.
                rbnNewPrj.Checked = True
            End If
            dsTempSet.Dispose()
            m_bClose = True
        Catch exErr As System.IO.IOException
            btnOk.Enabled = False
            gbxOpenPrjList.Text = USER_INFO_WARNING
        End Try

    End Sub

    ''' <summary>
    ''' Checks the typed project number and stores it in m_PrjNo when it passes; each failure shows
    ''' a message, refocuses the box and returns False.
    ''' </summary>
    Private Function NewPrjValid() As Boolean
        Dim aChars(9) As Char
        Dim strPrjNo As String
        aChars(0) = "/"
        aChars(1) = "\"
        aChars(2) = "|"
        aChars(3) = "*"
        aChars(4) = ";"
        aChars(5) = ":"
        aChars(6) = "<"
        aChars(7) = ">"
        aChars(8) = "?"
        aChars(9) = """"

        ' Only trailing spaces are trimmed; leading spaces stay part of the number.
        strPrjNo = RTrim(txtPrjNo.Text)
        ' Characters are checked before emptiness, so input made only of spaces trims to empty and
        ' fails the empty check instead.
        If strPrjNo.IndexOfAny(aChars) <> -1 Then
            MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            Return False
        End If

        If strPrjNo = "" Then
            MsgBox(USW_PISNO_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.Select()
            Return False
        End If

        ' The number must not name an existing .zpg in the data folder, since both new and merged
        ' projects are created under that name.
        If IsPrjFileNameExist(strPrjNo) Then
            MsgBox(USW_PISNO_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            Return False
        End If

        m_PrjNo = strPrjNo
        Return True
    End Function

    '获取多项目合并过程中需要增加的模版项目
    Private Function GetMergePrjNeedTplFile(ByVal guidTEUID As System.Guid) As String
        ' Finds the template whose TemplateInf TEUID matches the given GUID by scanning *.tpl in
        ' the template folder and reading each file; the first match wins. Returns an empty string
        ' when nothing matches or any read fails, which MergeSelProjectFiles treats as an error.
        Dim dsTempSet As Data.DataSet
        Dim aTplFiles() As String
        Dim strTplFile As String
        Dim strTempFN As String
        Dim strFoundTpl As String
        Dim alTableName As ArrayList
        Try
            dsTempSet = New Data.DataSet
            aTplFiles = System.IO.Directory.GetFiles(G_RegInfo.strTemplatePath, "*.tpl")
            alTableName = New ArrayList
            alTableName.Add("TemplateInf")
            strFoundTpl = ""

            For Each strTplFile In aTplFiles
                dsTempSet.Clear()
                dsTempSet.Reset()
                ' A GetFiles pattern with a three-letter extension can also return files with
                ' longer extensions, so the name is checked again.
                If Trim(strTplFile.ToLower).EndsWith(".tpl") Then
                    strTempFN = strTplFile
                    If GetTableData(strTempFN, dsTempSet, alTableName) = 0 Then
                        If Not (dsTempSet Is Nothing) Then
                            ' Row 0 is read directly, so a template with an empty TemplateInf
                            ' table raises an error and the whole search returns empty.
                            If guidTEUID.Equals(dsTempSet.Tables("TemplateInf").Rows(0).Item("TEUID")) Then
                                strFoundTpl = strTempFN
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
            GetMergePrjNeedTplFile = strFoundTpl
        Catch ex As System.Exception
            strFoundTpl = ""
            GetMergePrjNeedTplFile = strFoundTpl
        Finally
            If Not (dsTempSet Is Nothing) Then
                dsTempSet.Dispose()
                dsTempSet = Nothing
            End If
            If Not (alTableName Is Nothing) Then
                alTableName.Clear()
                alTableName = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns the full path to open for the selected item, or an empty string to keep the dialog
    ''' open. An old .mdb project is first converted to a .zpg of the same name in the data folder,
    ''' and the .mdb is then moved to PreviousVersion_BAK under the backup path.
    ''' </summary>
    Private Function FetchSelPrjName_ForOpen() As String
        '验证选择的project文件是否已经转换, 如果没有转换需要执行转换
        Dim strFileName As String
        Dim objPrjShortFileName As Object
        Dim intMsgBoxResult As MsgBoxResult
        Dim strPrjFileName As String
        Dim strTranedFileName As String
        Dim strSavePath As String
        Dim strTmpFullFileName As String
        Dim strErrInfo As String

        If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
            MsgBox("该项目文件无法正常打开！", MsgBoxStyle.Information, Me.Text)
            Return ""
        End If

        If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
            objPrjShortFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
        Else
            objPrjShortFileName = CString(lsbPrjList.SelectedItem, "") & ".zpg"
        End If

        Dim objPrjInf As StructProjectInfo
        Try
            ' Item raises ArgumentException for a key not in the cache, for example when the
            ' selected item was never loaded.
            objPrjInf = m_cllPrjInf.Item(objPrjShortFileName)
        Catch ex As System.ArgumentException
            Return ""
        End Try

        Select Case objPrjInf.intPrjVersion
            Case 1 '老的文件格式

                Try
                    FetchSelPrjName_ForOpen = ""
                    intMsgBoxResult = MsgBox(USER_INFO_TRAN, MsgBoxStyle.YesNo, MSG_TEXTTITLE_TRAN)
                    If intMsgBoxResult = MsgBoxResult.Yes Then
                        '在进行数据转换之前，首先判断是否超期
                        If CheckCurrentSystemExecute(True) Then
                            strErrInfo = ""
                            FetchSelPrjName_ForOpen = ""
                            Exit Function
                        End If
                        G_MainForm.lblStatus2.Text = "开始对老系统项目文件进行转换，请稍候..."
                        G_MainForm.lblStatus2.Refresh()
                        G_MainForm.m_ProgressBarRaiser = PGBRAISER_TRANSFORMTONEWPRJ
                        Me.Cursor = Cursors.WaitCursor
                        G_MainForm.Cursor = Cursors.WaitCursor

                        objPrjInf = m_cllPrjInf.Item(objPrjShortFileName)
                        strPrjFileName = objPrjInf.strPrjFileName

                        strSavePath = System.IO.Path.GetFileNameWithoutExtension(strPrjFileName)
                        strSavePath = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strSavePath)
                        ' The converted file takes the .mdb file's base name, so data\ABC.mdb
                        ' becomes data\ABC.zpg; an existing file of that name is overwritten only
                        ' after the user confirms.
                        strTranedFileName = System.IO.Path.ChangeExtension(strSavePath, ".zpg")
                        If System.IO.File.Exists(strTranedFileName) Then
                            intMsgBoxResult = MsgBox(String.Format(USER_QUEST_ISCOVER, strTranedFileName), MsgBoxStyle.YesNo, MSG_TEXTTITLE_TRAN)
                            If intMsgBoxResult = MsgBoxResult.No Then
                                strErrInfo = ""
                                FetchSelPrjName_ForOpen = ""
                                Exit Function
                            End If
                        End If
                        Me.Invalidate()
                        Me.Update()

                        ' DataTransform returning True means failure. The partial output is
                        ' removed, and the thrown exception reaches the catch below, which shows
                        ' the conversion error with any detail text.
                        If DataTransform(strPrjFileName, strTranedFileName, strErrInfo) Then
                            If strErrInfo <> "" Then
                            End If
                            If System.IO.File.Exists(strTranedFileName) Then
                                System.IO.File.Delete(strTranedFileName)
                            End If
                            FetchSelPrjName_ForOpen = ""
                            Throw New Exception()
                        End If

                        '如果在打开阶段进行转换，则需要将数据表标志，else 不需要重算
                        m_strPrjTransfedFlag = FLAG_OLD_PROJECT

                        FetchSelPrjName_ForOpen = strTranedFileName
                        strTmpFullFileName = strPrjFileName

                        '备份转换前的mdb文件到备份目录下的PreviousVersion_BAK
                        '先创建目录，如果目录名已经存在，则不再创建，否则创建
                        Dim strBackupSavePath As String
                        strBackupSavePath = System.IO.Path.Combine(G_RegInfo.strSysBackupPath, "PreviousVersion_BAK")
                        If Not System.IO.Directory.Exists(strBackupSavePath) Then
                            System.IO.Directory.CreateDirectory(strBackupSavePath)
                        End If

                        ' Any older backup of the same name is deleted first, because File.Move
                        ' fails when the destination exists. Moving the .mdb also keeps it from
                        ' being listed as an old project again.
                        strBackupSavePath = System.IO.Path.Combine(strBackupSavePath, System.IO.Path.GetFileName(strTmpFullFileName))
                        System.IO.File.Delete(strBackupSavePath)
                        System.IO.File.Move(strTmpFullFileName, strBackupSavePath)

                        G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
                        Me.Cursor = Cursors.Default
                    Else
                        strErrInfo = ""
                        FetchSelPrjName_ForOpen = ""
                        Exit Function
                    End If
                Catch exErr As System.Exception
                    FetchSelPrjName_ForOpen = ""
                    MsgBox(USER_INFO_TRANERROR & exErr.Message & strErrInfo, , MSG_TEXTTITLE_TRAN)
                Finally
                    ' The Finally block restores the cursors and progress bar state on every exit
                    ' path, including the early Exit Function calls.
                    G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
                    Me.Cursor = Cursors.Default
                    G_MainForm.Cursor = Cursors.Default
                End Try




            Case 2 '新格式
                objPrjInf = m_cllPrjInf.Item(objPrjShortFileName)
                strFileName = objPrjInf.strPrjFileName
                ' A True result from ChkDueBackUpFile marks the project with the same flag as a
                ' conversion.
                If ChkDueBackUpFile(strFileName) Then
                    m_strPrjTransfedFlag = FLAG_OLD_PROJECT
                End If
                FetchSelPrjName_ForOpen = strFileName
        End Select

    End Function

    ''' <summary>
    ''' Builds the merged project: it collects project info for a new dataset, copies the matching
    ''' template to a new .zpg, adds the standard tables and writes them, installs the result as the
    ''' global project, then merges each selected file into it. Returns 0 on success, 1 when the
    ''' info dialog is cancelled and -1 on error, with strErrorMsg describing the error.
    ''' </summary>
    Private Function MergeSelProjectFiles(ByVal guidFstSelTEUID As System.Guid, ByRef strErrorMsg As String) As Integer
        Dim alTable As ArrayList
        Dim dsNewPrj As Data.DataSet
        Dim strNewPrjZPFileName As String
        Dim strNewPrjTemplateFile As String
        Dim ofrmPrjInfo As frmPrjInfo
        Dim result As System.Windows.Forms.DialogResult
        Dim bAddRemOld As Boolean
        Dim objMergePrjInf As Object
        Dim strMergePrjFileName As String
        Dim i As Integer
        Dim bNewPrjAssigned As Boolean = False

        Try
            strErrorMsg = ""
            Me.Cursor = Cursors.WaitCursor

            dsNewPrj = New Data.DataSet
            ' The basic project tables are created under the trimmed number before frmPrjInfo,
            ' which receives this dataset, is shown.
            AddBasicPrjTables(dsNewPrj, RTrim(txtPrjNo.Text))

            ofrmPrjInfo = New frmPrjInfo(dsNewPrj)

            result = ofrmPrjInfo.ShowDialog()
            ofrmPrjInfo.Dispose()

            If result = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                G_MainForm.Cursor = Cursors.WaitCursor
                G_MainForm.Invalidate()
                G_MainForm.Update()
                Me.Invalidate()
                Me.Update()

                '2006-08-10 获取合并所需要的模版文件

                strNewPrjTemplateFile = GetMergePrjNeedTplFile(guidFstSelTEUID)

                If strNewPrjTemplateFile = "" Then
                    strErrorMsg = "没有取到相应模版！"
                    Throw New Exception()
                End If

                G_MainForm.lblStatus2.Text = "新建合并项目文件，请稍候..."
                G_MainForm.lblStatus2.Refresh()
                strNewPrjZPFileName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, RTrim(txtPrjNo.Text))
                strNewPrjZPFileName = System.IO.Path.ChangeExtension(strNewPrjZPFileName, ".zpg")

                ' File.Copy does not overwrite, but NewPrjValid has already confirmed that no .zpg
                ' with this number exists.
                System.IO.File.Copy(strNewPrjTemplateFile, strNewPrjZPFileName)

                alTable = New ArrayList
                alTable.Add("TemplateInf")
                alTable.Add("TableInf")
                alTable.Add("FieldInf")
                alTable.Add("RowInf")
                alTable.Add("RelationInf")
                alTable.Add("PrintGroupInf")

                '读取新增的（空）数据表
                If GetTableData(strNewPrjZPFileName, dsNewPrj, alTable) Then
                    strErrorMsg = "新建合并项目文件中读取数据发生错误！"
                    Throw New Exception()
                End If
                '[Start]增加字段的操作--20050717
                AddColumn(strNewPrjZPFileName)
                '[End]增加字段的操作--20050717
                '添加在V1.15中新增的数据表
                AddMorePrjTables(dsNewPrj)
                AddData(dsNewPrj)

                AddSJ_MarPrjObjectTables(dsNewPrj)

                '2006-06-15 添加单据管理需要的数据表
                Call AddReceiptTable(dsNewPrj)
                ' ClearDataIn_WXHPreDefineTable filters TableInf, which was read from the template
                ' above, so it runs after all tables are loaded and added and just before NewDB
                ' writes the dataset to the file.
                ClearDataIn_WXHPreDefineTable(dsNewPrj)

                If NewDB(strNewPrjZPFileName, dsNewPrj, False) Then
                    strErrorMsg = "向新建合并项目文件中添加表时发生错误！"
                    Throw New Exception()
                End If
                dsNewPrj.AcceptChanges()
                ' From here on the globals point at the new project, and this flag tells the catch
                ' block to undo that if a later step fails.
                bNewPrjAssigned = True
                G_ProjectFileName = strNewPrjZPFileName
                G_DataSet = New Data.DataSet
                ' The global dataset gets a copy because dsNewPrj is disposed in the Finally
                ' block.
                G_DataSet = dsNewPrj.Copy
                alTable = Nothing
            Else
                strErrorMsg = ""
                Return 1 '取消按钮
            End If

            Me.Cursor = Cursors.Default
            G_MainForm.Cursor = Cursors.Default

            ' The answer is passed to MergeProject for every selected file.
            If MsgBox(USER_QUEST_MERGE_ISADDREMROW, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
                bAddRemOld = True
            Else
                bAddRemOld = False
            End If

            i = 1
            Me.Cursor = Cursors.WaitCursor
            G_MainForm.Cursor = Cursors.WaitCursor
            G_MainForm.m_ProgressBarRaiser = PGBRAISER_PRJMERGE
            Me.Invalidate()
            Me.Update()
            ' Projects are merged in list order, with each index mapping to cache position index +
            ' 1 as set up by FormLoad_Sub. A nonzero MergeProject result aborts the whole merge.
            For Each intIndice As Integer In Me.lsbPrjList.SelectedIndices
                G_MainForm.lblStatus2.Text = "正在合并项目" & Me.lsbPrjList.Items.Item(intIndice) & "... (" & i & "/" & lsbPrjList.SelectedItems.Count & ")"
                G_MainForm.lblStatus2.Refresh()
                objMergePrjInf = m_cllPrjInf.Item(intIndice + 1)
                strMergePrjFileName = CType(objMergePrjInf, StructProjectInfo).strPrjFileName
                If MergeProject(strMergePrjFileName, bAddRemOld) Then
                    strErrorMsg = "合并项目文件中发生错误！项目文件名：" & strMergePrjFileName
                    Throw New Exception
                End If
                i = i + 1
            Next

            '2006-08-10 增加
            G_DataSet.AcceptChanges()
            Return 0

        Catch exErr As System.Exception
            ' On failure the half-built project is discarded: the global dataset and file name are
            ' cleared if they were already switched, and the new .zpg is deleted, ignoring any
            ' error from that delete.
            If bNewPrjAssigned Then
                If Not (G_DataSet Is Nothing) Then
                    G_DataSet.Dispose()
                    G_DataSet = Nothing
                End If
                G_ProjectFileName = ""
            End If
            ' An exception thrown with no preset description falls back to the exception's own
            ' text, so the caller still gets a non-empty message and reports an error rather than
            ' a cancel.
            If strErrorMsg = "" Then
                strErrorMsg = strErrorMsg & exErr.Message
            End If
            If System.IO.File.Exists(strNewPrjZPFileName) Then
                Try
                    System.IO.File.Delete(strNewPrjZPFileName)
                Catch ex As System.Exception
                End Try
            End If
            Return -1
        Finally
            If Not (dsNewPrj Is Nothing) Then
                dsNewPrj.Dispose()
                dsNewPrj = Nothing
            End If
            If Not (alTable Is Nothing) Then
                alTable.Clear()
                alTable = Nothing
            End If
            Me.Cursor = Cursors.Default
            G_MainForm.Cursor = Cursors.Default
        End Try

    End Function


    '检查新建的项目文件名是否已经存在，如果存在不能再新建
    Private Function IsPrjFileNameExist(ByVal strNewPrjShortFileName As String) As Boolean
        ' Builds data folder\number.zpg and reports whether it exists. ChangeExtension replaces
        ' any dot suffix, so a number like A.1 is checked as A.zpg, the same name the merge would
        ' create.
        Dim strNewPrjFullFileName As String
        Dim strNewPrjZPFileName As String
        '确定新建的项目文件不能和现有的项目文件同名
        strNewPrjFullFileName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strNewPrjShortFileName)
        strNewPrjZPFileName = System.IO.Path.ChangeExtension(strNewPrjFullFileName, ".zpg")
        Return System.IO.File.Exists(strNewPrjZPFileName)

    End Function

    '将项目文件添加到集合中
    '添加后将里面的项目编号，项目名称，资产占有单位，项目负责人等信息添加到自定义结构中
    Private Sub AddPrjInfToCollection(ByRef strFileName As String)
        ' Reads one project file's details into the cache, using strFileName as the key. On any
        ' read error or missing row it clears strFileName, which the caller uses as the failure
        ' signal.
        Dim strPrjFileFullName As String
        Dim dsPrjFileDataset As Data.DataSet
        Dim alTableName As ArrayList
        Dim strTableName As String
        Dim objPrjInf As StructProjectInfo

        Try
            ' strFileName is the short name with extension, relative to the current data folder.
            strPrjFileFullName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strFileName)

            dsPrjFileDataset = New Data.DataSet
            alTableName = New ArrayList

            ' The extension picks the format: .zpg goes through GetTableData, and anything else is
            ' read as an old .mdb through GetTableDataNotZip.
            If strFileName.EndsWith(".zpg") Then
                strTableName = "TemplateInf"
                alTableName.Add(strTableName)

                strTableName = "INF_ProjectInf"
                alTableName.Add(strTableName)

                If GetTableData(strPrjFileFullName, dsPrjFileDataset, alTableName) Then
                    Throw New Exception
                End If

                ' Both tables need at least one row because row 0 of each is read below.
                If (dsPrjFileDataset.Tables("INF_ProjectInf").Rows.Count = 0) _
                OrElse (dsPrjFileDataset.Tables("TemplateInf").Rows.Count = 0) Then
                    Throw New Exception
                End If

                With objPrjInf
                    .strPrjFileName = strPrjFileFullName
                    .strPrjSubjectNo = RTrim(CString(dsPrjFileDataset.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))
                    .strPrjSubjectName = RTrim(CString(dsPrjFileDataset.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
                    .strPrjAssetFirm = RTrim(CString(dsPrjFileDataset.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), ""))
                    .strPrjFunctionary = RTrim(CString(dsPrjFileDataset.Tables("INF_ProjectInf").Rows(0).Item("PIFunctionary"), ""))
                    .strPrjPassword = Trim(CString(dsPrjFileDataset.Tables("INF_ProjectInf").Rows(0).Item("PIPassword"), ""))
                    .intPrjVersion = 2
                    .strPrjUsedTemplate = RTrim(CString(dsPrjFileDataset.Tables("TemplateInf").Rows(0).Item("TEUName"), ""))
                    .guidTEUID = dsPrjFileDataset.Tables("TemplateInf").Rows(0).Item("TEUID")
                End With
                ' Collection.Add raises an error if the key already exists, which the catch turns
                ' into the same failure signal.
                m_cllPrjInf.Add(objPrjInf, strFileName, Nothing, Nothing)

            Else
                strTableName = "TableEnviron"
                alTableName.Add(strTableName)

                If GetTableDataNotZip(strPrjFileFullName, dsPrjFileDataset, alTableName) Then
                    Throw New Exception
                End If

                If (dsPrjFileDataset.Tables("TableEnviron").Rows.Count = 0) Then
                    Throw New Exception
                End If

                With objPrjInf
                    .strPrjFileName = strPrjFileFullName
                    ' Old projects store no number, so the file's base name serves as the number.
                    .strPrjSubjectNo = System.IO.Path.GetFileNameWithoutExtension(strPrjFileFullName)
                    .strPrjSubjectName = RTrim(CString(dsPrjFileDataset.Tables("TableEnviron").Rows(0).Item("Field1"), ""))
                    .strPrjAssetFirm = RTrim(CString(dsPrjFileDataset.Tables("TableEnviron").Rows(0).Item("Field8"), ""))
                    .strPrjFunctionary = RTrim(CString(dsPrjFileDataset.Tables("TableEnviron").Rows(0).Item("Field9"), ""))
                    .strPrjPassword = ""
                    .intPrjVersion = 1
                    ' Field12 selects the template name: 1, 2 and 3 give the three named systems,
                    ' and any other value gives the standard system.
                    If CInteger(dsPrjFileDataset.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 1 Then
                        .strPrjUsedTemplate = "新会计制度"
                    ElseIf CInteger(dsPrjFileDataset.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 2 Then
                        .strPrjUsedTemplate = "新准则会计制度"
                    ElseIf CInteger(dsPrjFileDataset.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 3 Then
                        .strPrjUsedTemplate = "新准则中评协格式"
                    Else
                        .strPrjUsedTemplate = "标准会计制度"
                    End If
                End With
                m_cllPrjInf.Add(objPrjInf, strFileName, Nothing, Nothing)
            End If
            ' Exit Sub still runs the Finally block, so the dataset is disposed on success as
            ' well.
            Exit Sub

        Catch exErr As System.Exception
            strFileName = ""
        Finally
            If Not (dsPrjFileDataset Is Nothing) Then
                dsPrjFileDataset.Dispose()
                dsPrjFileDataset = Nothing
            End If
            If Not (alTableName Is Nothing) Then
                alTableName.Clear()
                alTableName = Nothing
            End If
        End Try
    End Sub


    '在ZPG文件中添加了"问题信息和修正建议"和"问题信息"预定义表之前的版本，需要初始化预定义表中的数据
    '这两个预定义表的内容是表的内容，所以不需要跟随软件进行更新

    Private Sub ClearDataIn_WXHPreDefineTable(ByRef dsNewPrj As Data.DataSet)
        ' Empties every user table that TableInf marks with TBType 2 and TBPreDefineWXHkm 1, so
        ' the merged project starts with those predefined tables empty.
        Dim dvTableInf As Data.DataView
        Dim drvTableInf As Data.DataRowView
        Dim dtUserTable As Data.DataTable
        Dim intRecCount As Integer
        dvTableInf = New Data.DataView(dsNewPrj.Tables("TableInf"))
        With dvTableInf
            .RowFilter = String.Format("{0}={1} AND {2}={3}", _
                "TBType", 2, _
                "TBPreDefineWXHkm", 1)
            For Each drvTableInf In dvTableInf

                ' The table name is TBUName with trailing spaces removed; a name that matches no
                ' table in the dataset is skipped.
                dtUserTable = dsNewPrj.Tables(RTrim(CStr(drvTableInf.Row("TBUName"))))
                If Not (dtUserTable Is Nothing) Then
                    If dtUserTable.Rows.Count > 0 Then
                        ' Rows are deleted from the last index down, because deleting a newly
                        ' added row removes it from the collection and would shift later indexes
                        ' in a forward loop.
                        For intRecCount = (dtUserTable.Rows.Count - 1) To 0 Step -1
                            dtUserTable.Rows(intRecCount).Delete()
                        Next
                    End If
                End If

                dtUserTable = Nothing
            Next
        End With
        drvTableInf = Nothing
        dvTableInf.Dispose()
        dvTableInf = Nothing

    End Sub
#End Region
End Class
