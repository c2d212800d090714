' Lets the user pick project files from the data folder, either to open one, to merge several into
' a new project, or only to check a new project number, depending on the mode given to the
' constructor (0 open, 2 merge, 3 number check). Loading lists .zpg files and old-format .mdb
' files. In merge mode every .zpg is read at once into a collection keyed by file name, while in
' open mode details are read only when an item is selected. The OK handler validates by mode and,
' when opening, converts or upgrades the chosen file before the caller reads the result through
' the read-only properties. Closing is gated by a flag that the OK handler clears whenever a check
' fails.
Imports System.IO
Public Class frmOpenPrjNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown by NewPrjValid; the characters listed in the text should stay in step with the
    ''' character array that function checks.
    ''' </summary>
    Private Const USW_PISNO_IS_NOT_VALID As String = "项目编号中含有非法字符！不能包含 /\""|*<>:;? "
    Private Const USW_PISNO_IS_NULL As String = "项目编号不能为空！"
    Private Const USW_PISNO_HAS_EXISTED As String = "该项目编号已经存在！"

    Private Const FORM_TEXT_OPENPRJ As String = "打开项目"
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
    ''' Suffixes appended to list entries. The old-version suffix marks a .mdb file and is replaced
    ''' by ".mdb" to form the collection key. The invalid suffix marks a file whose details could
    ''' not be read. An entry can carry both, old-version first, which btnDel_Click relies on.
    ''' </summary>
    Private Const LIST_INDICATEFLAG_OLDVER As String = "（老版本数据）"
    Private Const LIST_INDICATEFLAG_INVALID As String = "（问题数据）"

    Private Const LIST_NOT_LORMETRA As String = "（非示例版）"

    ''' <summary>
    ''' Project number accepted by NewPrjValid; it is only assigned when every check passes.
    ''' </summary>
    Private m_PrjNo As String
    ''' <summary>
    ''' Cache of StructProjectInfo values keyed by short file name such as "abc.zpg" or "abc.mdb".
    ''' In merge mode, items are added in the same order as the list box, so btnOk_Click and
    ''' MergeSelProjectFiles can also read entries by 1-based position.
    ''' </summary>
    Private m_cllPrjInf As Collection
    ''' <summary>
    ''' 0 opens a project, 2 merges the selected projects, 3 only validates a new project number
    ''' when OK is pressed.
    ''' </summary>
    Private m_OpenMode As Integer
    ''' <summary>
    ''' Full path returned by FetchSelPrjName_ForOpen; empty when opening was refused or failed.
    ''' </summary>
    Private m_OpenedFileName As String
    Private m_TemplateName As String

    ''' <summary>
    ''' Read by the Closing handler, where False cancels the next close attempt.
    ''' </summary>
    Private m_bClose As Boolean

    ''' <summary>
    ''' Set to FLAG_OLD_PROJECT after an old file is converted, or when the chosen file is found to
    ''' be a backup left by an earlier failed close; otherwise it stays empty.
    ''' </summary>
    Private m_strPrjTransfedFlag As String = ""

    ''' <summary>
    ''' Leaves the collection unset and the mode at 0; the mode constructor is the one that creates
    ''' the collection the handlers use.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal intOpenMode As Integer)
        MyBase.New()
        InitializeComponent()
        m_cllPrjInf = New Collection()
        m_OpenMode = intOpenMode
    End Sub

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

    Public ReadOnly Property GetTemplateName() As String
        Get
            Return m_TemplateName
        End Get
    End Property

    Public ReadOnly Property GetPrjNo() As String
        Get
            Return m_PrjNo
        End Get
    End Property

    ''' <summary>
    ''' The wait cursor and forced repaint show the form before FormLoad_Sub scans the data folder,
    ''' which is slow in merge mode because each file is opened.
    ''' </summary>
    Private Sub frmPrjList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        Me.Invalidate()
        Me.Update()
        FormLoad_Sub()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the selected project's details, reading the file on first selection and caching the
    ''' result. Example: the entry "abc（老版本数据）" becomes the key "abc.mdb", while "abc" becomes
    ''' "abc.zpg".
    ''' </summary>
    Private Sub lsbPrjList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsbPrjList.SelectedIndexChanged
        Dim Project As Object
        Dim strFileName As String
        Try
            If lsbPrjList.SelectedIndex >= 0 Then
                ' Entries already marked invalid are not read again; the detail boxes are cleared
                ' instead.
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
                    strFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
                Else
                    strFileName = CString(lsbPrjList.SelectedItem, "") & ".zpg"
                End If

                ' A VB Collection raises ArgumentException for a string key it does not hold, and
                ' that case is treated as not yet cached.
                Try
                    Project = m_cllPrjInf(strFileName)
                Catch ex As ArgumentException
                    Project = Nothing
                End Try

                ' AddPrjInfToCollection empties strFileName through its ByRef parameter when
                ' reading fails. The empty check therefore tells success from failure, and a
                ' failed file gets the invalid suffix in the list.
                If Project Is Nothing Then
                    Call AddPrjInfToCollection(strFileName)
                    If strFileName <> "" Then
                        Project = m_cllPrjInf(strFileName)
                    Else
                        lsbPrjList.Items(lsbPrjList.SelectedIndex) = CString(lsbPrjList.SelectedItem, "") & LIST_INDICATEFLAG_INVALID
                    End If
                End If

                Me.Cursor = Cursors.Default
                If Project Is Nothing Then
                    Exit Sub
                End If
                txtPI_SubjectNo.Text = CType(Project, StructProjectInfo).strPrjSubjectNo
                txtPI_SubjectName.Text = CType(Project, StructProjectInfo).strPrjSubjectName
                txtPI_AssetFirm.Text = CType(Project, StructProjectInfo).strPrjAssetFirm
                txtPI_Functionary.Text = CType(Project, StructProjectInfo).strPrjFunctionary
                lblTemplateInf.Text = CType(Project, StructProjectInfo).strPrjUsedTemplate

                ' The global template path follows the label text: a template named "X" gives
                ' "<template folder>\X.tpl". It is updated on every successful selection.
                G_PrjUsedTemplate = G_RegInfo.strTemplatePath & "\" & lblTemplateInf.Text & ".tpl"
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Both branches leave the list and Browse button enabled, disable the project number box and
    ''' set the mode to 0.
    ''' </summary>
    Private Sub rbnOpenPrj_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnOpenPrj.CheckedChanged
        If rbnOpenPrj.Checked = True Then
            gbxOpenPrjList.Enabled = True
            btnBrowse.Enabled = True
            btnDel.Enabled = True
            txtPrjNo.Enabled = False
            m_OpenMode = 0
        Else
            gbxOpenPrjList.Enabled = True
            btnBrowse.Enabled = True
            btnOk.Enabled = True
            txtPrjNo.Enabled = False
            m_OpenMode = 0
        End If
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Try
            ' An invalid entry is deleted straight from the data folder without confirmation.
            ' Example: "abc（问题数据）" deletes "abc.zpg". For "abc（老版本数据）（问题数据）", the first replace
            ' gives "abc（老版本数据）.zpg" and the second gives "abc.mdb". File.Delete does nothing when
            ' the path does not exist, so the call whose replace did not match has no effect.
            If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
                Dim strFileName As String
                strFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_INVALID, ".zpg")
                strFileName = Path.Combine(G_RegInfo.strSysDataPath, strFileName)
                File.Delete(strFileName)
                strFileName = CString(lsbPrjList.SelectedItem, "").Replace("（老版本数据）（问题数据）", ".mdb")
                strFileName = Path.Combine(G_RegInfo.strSysDataPath, strFileName)
                File.Delete(strFileName)
                lsbPrjList.Items.Remove(lsbPrjList.SelectedItem)
            Else
                Dim strPrjKey As String
                Dim strFileName As String
                If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
                    strPrjKey = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
                Else
                    strPrjKey = CString(lsbPrjList.SelectedItem, "") & ".zpg"
                End If
                ' If this entry was never cached, the lookup raises, and the Catch reports it with
                ' nothing deleted.
                strFileName = CType(m_cllPrjInf(strPrjKey), StructProjectInfo).strPrjFileName
                G_MainForm.lblStatus2.Text = "准备删除项目..."
                G_MainForm.lblStatus2.Refresh()
                ' Exact string comparison of full paths against the currently open project.
                If strFileName.Equals(G_ProjectFileName) Then
                    ' '不允许删除打开着的项目
                    MsgBox(USER_INFO_NOT_ALLOW_DEL_CURPRJ, MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
                ' The confirmation names the project by its file name without extension.
                If MsgBox(String.Format(USER_INFO_CONFIRMDEL, System.IO.Path.GetFileNameWithoutExtension(strFileName)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) = MsgBoxResult.No Then Exit Sub
                If System.IO.File.Exists(strFileName) Then
                    Me.Cursor = Cursors.WaitCursor
                    G_MainForm.lblStatus2.Text = "正在删除项目..."
                    G_MainForm.lblStatus2.Refresh()
                    ' The file goes first: if it cannot be deleted, the cache entry and the list
                    ' item stay and the Catch reports the error.
                    File.Delete(strFileName)
                    m_cllPrjInf.Remove(strPrjKey)
                    lsbPrjList.Items.Remove(lsbPrjList.SelectedItem)
                    ' '删除文档附件里的文件夹
                    Dim strAppDir As String
                    strAppDir = System.Environment.CurrentDirectory & "\Document\Attach\" & System.IO.Path.GetFileNameWithoutExtension(strFileName)
                    If System.IO.Directory.Exists(strAppDir) = True Then
                        System.IO.Directory.Delete(strAppDir, True)
                    End If
                    strAppDir = System.Environment.CurrentDirectory & "\Document\Doc\" & System.IO.Path.GetFileNameWithoutExtension(strFileName)
                    If System.IO.Directory.Exists(strAppDir) = True Then
                        System.IO.Directory.Delete(strAppDir, True)
                    End If
                    DelBKDBRecords(System.IO.Path.GetFileNameWithoutExtension(strFileName), 1)
                    txtPI_SubjectNo.Text = ""
                    txtPI_SubjectName.Text = ""
                    txtPI_AssetFirm.Text = ""
                    txtPI_Functionary.Text = ""
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        Finally
            Me.Cursor = Cursors.Default
            G_MainForm.lblStatus2.ResetText()
        End Try
        ' Runs after the Finally whether or not deletion succeeded. Selecting index 0 raises
        ' SelectedIndexChanged, which reloads the details for the new first entry.
        If lsbPrjList.Items.Count() = 0 Then
            btnDel.Enabled = False
            btnOk.Enabled = False
            rbnOpenPrj.Enabled = False
        Else
            lsbPrjList.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Each failed check leaves m_bClose False so the Closing handler keeps the form open; only
    ''' full success sets DialogResult to OK.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim strErrorMsg As String
        Dim guidFirstSelTEUID As System.Guid
        Dim idxItem As Integer
        '打开模式
        Select Case m_OpenMode
            ' Mode 3 only validates the number; on success the caller reads it through GetPrjNo.
            Case 3
                If NewPrjValid() = False Then
                    m_bClose = False
                    Exit Sub
                End If
            Case 0
                ' An empty result means opening was refused, cancelled or failed, and
                ' FetchSelPrjName_ForOpen has already shown any message.
                m_OpenedFileName = FetchSelPrjName_ForOpen()
                If m_OpenedFileName = "" Then
                    m_bClose = False
                    Exit Sub
                End If
            Case 2
                ' Merging needs a valid new project number first, then at least two selected
                ' entries.
                If NewPrjValid() = False Then
                    m_bClose = False
                    Exit Sub
                End If
                If lsbPrjList.SelectedItems.Count < 2 Then
                    MsgBox(USER_INFO_MERGE_SELATLEASTTWO, MsgBoxStyle.Exclamation, Me.Text)
                    m_bClose = False
                    Exit Sub
                End If
                Dim Project As StructProjectInfo
                ' Templates are compared by the TEUID of the first selected entry. List index
                ' idxItem maps to collection position idxItem + 1 because FormLoad_Sub adds both
                ' in the same step. Example: selected list indices 0 and 3 read collection
                ' positions 1 and 4.
                idxItem = lsbPrjList.SelectedIndices(0)
                Project = CType(m_cllPrjInf(idxItem + 1), StructProjectInfo)
                guidFirstSelTEUID = Project.guidTEUID
                For Each idxItem In lsbPrjList.SelectedIndices
                    Project = CType(m_cllPrjInf(idxItem + 1), StructProjectInfo)
                    If Project.guidTEUID.Equals(guidFirstSelTEUID) = False Then
                        MsgBox(USER_INFO_MERGE_NOTSAMETPL, MsgBoxStyle.Exclamation, Me.Text)
                        ' Clearing the selection makes the user pick the projects again.
                        lsbPrjList.SelectedIndex = -1
                        m_bClose = False
                        Exit Sub
                    End If
                Next
                strErrorMsg = ""
                ' A nonzero result with empty error text means the project information dialog was
                ' cancelled (result 1). Otherwise the text explains the failure.
                If MergeSelProjectFiles(guidFirstSelTEUID, strErrorMsg) <> 0 Then
                    If strErrorMsg = "" Then
                        MsgBox(USER_INFO_MERGER_CANCELED, MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        MsgBox(String.Format(USER_INFO_MERGE_ERROR, strErrorMsg), MsgBoxStyle.Exclamation, Me.Text)
                    End If
                    m_bClose = False
                    Exit Sub
                End If
        End Select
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
        ' events as soon as DialogResult is set). Resetting m_bClose to True here means the next
        ' Cancel or close box still closes.
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub

    Private Sub frmOpenPrj_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Only the cache is dropped; the values behind the read-only properties remain readable
        ' after the form closes.
        m_cllPrjInf = Nothing
    End Sub

    ''' <summary>
    ''' The chosen folder is written to G_RegInfo.strSysDataPath, so the rest of the program uses it
    ''' after this dialog closes.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim FolderBrowserDialog As FolderBrowserDialog
        Dim Button As System.Windows.Forms.Button
        Dim resultDialog As DialogResult
        FolderBrowserDialog = New FolderBrowserDialog
        Button = CType(sender, System.Windows.Forms.Button)
        FolderBrowserDialog.SelectedPath = G_RegInfo.strSysDataPath
        FolderBrowserDialog.Description = "请选择项目数据存放文件夹。" & vbCrLf & "当前使用文件夹：" & G_RegInfo.strSysDataPath

        resultDialog = FolderBrowserDialog.ShowDialog()
        If resultDialog = DialogResult.OK Then
            G_RegInfo.strSysDataPath = FolderBrowserDialog.SelectedPath
        End If

        ' The list is rebuilt even when the folder dialog is cancelled. The collection is
        ' cleared too, so no entry cached under the old folder is reused.
        m_cllPrjInf = New Collection()
        ' Merge mode needs every file read up front, so it reuses FormLoad_Sub instead of the
        ' name-only listing below.
        If m_OpenMode = 2 Then
            FormLoad_Sub()
            btnOk.Enabled = (lsbPrjList.Items.Count > 0)
            Exit Sub
        End If
        lsbPrjList.Items.Clear()
        Dim dirFiles() As String
        Dim filePath As String
        dirFiles = Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
        For Each filePath In dirFiles
            ' Only the .zpg listing leaves out the project open now; every .mdb file is listed
            ' with the old-version suffix.
            If G_ProjectFileName.Equals(filePath) = False Then
                lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(filePath))
            End If
        Next
        dirFiles = Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
        For Each filePath In dirFiles
            lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(filePath) & LIST_INDICATEFLAG_OLDVER)
        Next

        ' Selecting the first item raises SelectedIndexChanged, which loads and caches its
        ' details.
        If lsbPrjList.Items.Count > 0 Then
            lsbPrjList.SelectedIndex = 0
            btnOk.Enabled = True
        Else
            txtPI_SubjectNo.Text = ""
            txtPI_SubjectName.Text = ""
            txtPI_AssetFirm.Text = ""
            txtPI_Functionary.Text = ""
            btnOk.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the list for the current mode and sets the titles. In mode 2, each .zpg's
    ''' INF_ProjectInf and TemplateInf tables are read up front into the collection, which
    ''' btnOk_Click needs to compare templates and MergeSelProjectFiles needs for file paths. In
    ''' mode 0 only names are listed. Mode 3 has no case, so its title and button text stay as
    ''' designed. An IOException, such as a missing data folder, disables OK and shows the warning
    ''' in the group box.
    ''' </summary>
    Private Sub FormLoad_Sub()
        Dim strPrjFilePath As String
        Dim dirFiles() As String
        Dim filePath As String
        Dim Project As StructProjectInfo
        Dim ds As New DataSet

        Try
            lsbPrjList.Items.Clear()
            m_bClose = True
            Select Case m_OpenMode
                Case 0
                    Me.Text = FORM_TEXT_OPENPRJ
                    btnOk.Text = BTN_TEXT_SELECTPRJ
                Case 2
                    Me.Text = FORM_TEXT_SELECTPRJ
                    btnOk.Text = BTN_TEXT_SELECTPRJ
                    rbnOpenPrj.Text = FORM_TEXT_SELECTPRJ
                    rbnNewPrj.Enabled = False
                    btnDel.Visible = False
                    lblNew.Text = FORM_TEXT_MERGE_NEWPRJ
                    ' Merge layout: the label and the project number box move to the top, and the
                    ' list allows selecting several entries.
                    lblNew.Location = New System.Drawing.Point(txtPrjNo.Location.X, 10)
                    txtPrjNo.Enabled = True
                    txtPrjNo.Location = New System.Drawing.Point(txtPrjNo.Location.X, 38)
                    lsbPrjList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
            End Select
            Dim arrTableName As ArrayList
            If m_OpenMode = 2 Then

                dirFiles = Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
                arrTableName = New ArrayList
                arrTableName.Add("INF_ProjectInf")
                arrTableName.Add("TemplateInf")
                For Each filePath In dirFiles
                    ' Clear and then Reset, so each file starts from a DataSet with no tables left
                    ' over from the previous one before GetTableData fills the named tables.
                    ds.Clear()  '清空数据集
                    ds.Reset()   '重置数据集
                    If filePath.ToLower.EndsWith(".zpg") Then
                        strPrjFilePath = filePath
                        If GetTableData(strPrjFilePath, ds, arrTableName) = 0 Then
                            If ds Is Nothing = False Then
                                ' Files that fail to read, have no project row or no template
                                ' id are skipped silently, so they appear neither in the list
                                ' nor in the collection.
                                If ds.Tables("INF_ProjectInf").Rows.Count <> 0 AndAlso ds.Tables("TemplateInf").Rows.Count <> 0 AndAlso Not IsDBNull(ds.Tables("TemplateInf").Rows(0).Item("TEUID")) Then
                                    ' The open project is skipped. The list item and the
                                    ' collection entry are added together, which keeps the order
                                    ' that position lookups depend on.
                                    If G_ProjectFileName.Equals(strPrjFilePath) = False Then
                                        lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strPrjFilePath))

                                        Project.strPrjFileName = strPrjFilePath
                                        Project.strPrjSubjectNo = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))
                                        Project.strPrjSubjectName = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
                                        Project.strPrjAssetFirm = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), ""))
                                        Project.strPrjFunctionary = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PIFunctionary"), ""))
                                        Project.strPrjPassword = Trim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PIPassword"), ""))
                                        ' Version 2 marks the .zpg format; FetchSelPrjName_ForOpen
                                        ' uses it to choose upgrading over conversion.
                                        Project.intPrjVersion = 2
                                        Project.strPrjUsedTemplate = RTrim(CString(ds.Tables("TemplateInf").Rows(0).Item("TEUName"), ""))
                                        Project.strTeversion = Trim(CString(ds.Tables("TemplateInf").Rows(0).Item("TEVersion"), ""))
                                        Project.guidTEUID = CType(ds.Tables("TemplateInf").Rows(0).Item("TEUID"), System.Guid)
                                        ' The key is the file name with extension, e.g. "abc.zpg",
                                        ' the same key the handlers build from the list text.
                                        m_cllPrjInf.Add(Project, System.IO.Path.GetFileName(strPrjFilePath), Nothing, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                If m_OpenMode = 0 Then
                    arrTableName.Clear()
                    arrTableName.Add("TableEnviron")
                    dirFiles = Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
                    For Each filePath In dirFiles
                        If filePath.ToLower.EndsWith(".mdb") Then
                            strPrjFilePath = filePath
                            ds.Clear()  '清空数据集
                            ds.Reset()  '重置数据集
                            If GetTableDataNotZip(strPrjFilePath, ds, arrTableName) = 0 Then
                                If ds Is Nothing = False Then
                                    If ds.Tables("TableEnviron").Rows.Count <> 0 Then
                                        lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strPrjFilePath) & LIST_INDICATEFLAG_OLDVER)

                                        Project.strPrjFileName = strPrjFilePath
                                        Project.strPrjSubjectNo = System.IO.Path.GetFileNameWithoutExtension(strPrjFilePath)
                                        Project.strPrjSubjectName = RTrim(CString(ds.Tables("TableEnviron").Rows(0).Item("Field1"), ""))
                                        Project.strPrjAssetFirm = RTrim(CString(ds.Tables("TableEnviron").Rows(0).Item("Field8"), ""))
                                        Project.strPrjFunctionary = RTrim(CString(ds.Tables("TableEnviron").Rows(0).Item("Field9"), ""))
                                        Project.strPrjPassword = ""
                                        Project.intPrjVersion = 1
                                        If CInteger(ds.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 1 Then
                                            Project.strPrjUsedTemplate = "新会计制度"
                                        ElseIf CInteger(ds.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 2 Then
                                            Project.strPrjUsedTemplate = "新准则会计制度"
                                        ElseIf CInteger(ds.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 3 Then
                                            Project.strPrjUsedTemplate = "新准则中评协格式"
                                        Else
                                            Project.strPrjUsedTemplate = "标准会计制度"
                                        End If

                                        m_cllPrjInf.Add(Project, System.IO.Path.GetFileName(strPrjFilePath), Nothing, Nothing)

                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            ElseIf m_OpenMode = 0 Then
                ' Names only; details are read later, on selection, through AddPrjInfToCollection.
                dirFiles = Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
                For Each filePath In dirFiles
                    If G_ProjectFileName.Equals(filePath) = False Then
                        lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(filePath))
                    End If
                Next
                dirFiles = Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
                For Each filePath In dirFiles
                    lsbPrjList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(filePath) & LIST_INDICATEFLAG_OLDVER)
                Next
            End If
            Me.Invalidate()
            Me.Update()

            ' A non-empty list selects its first entry, which raises SelectedIndexChanged.
            If lsbPrjList.Items.Count > 0 Then
                lsbPrjList.SelectedIndex = 0
            Else
                btnOk.Enabled = False
                gbxOpenPrjList.Text = USER_INFO_WARNING
            End If
            ds.Dispose()
            m_bClose = True
        Catch ex As IO.IOException
            btnOk.Enabled = False
            gbxOpenPrjList.Text = USER_INFO_WARNING
        End Try

    End Sub

    ''' <summary>
    ''' Checks txtPrjNo and stores it in m_PrjNo. Only trailing spaces are trimmed, so leading
    ''' spaces stay in the number. Checks run in order: forbidden characters, then empty, then an
    ''' existing .zpg of that name in the data folder. The first failure shows its message, puts
    ''' focus back in the box and returns False.
    ''' </summary>
    Private Function NewPrjValid() As Boolean
        ' The bound 9 is the upper index, giving ten slots, indices 0 to 9.
        Dim achar(9) As Char
        achar(0) = CChar("/")
        achar(1) = CChar("\")
        achar(2) = CChar("|")
        achar(3) = CChar("*")
        achar(4) = CChar(";")
        achar(5) = CChar(":")
        achar(6) = CChar("<")
        achar(7) = CChar(">")
        achar(8) = CChar("?")
        achar(9) = """"c
        Dim strNewPrjShortFileName As String = RTrim(txtPrjNo.Text)
        If strNewPrjShortFileName.IndexOfAny(achar) <> -1 Then
            MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            Return False
        ElseIf strNewPrjShortFileName = "" Then
            MsgBox(USW_PISNO_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.Select()
            Return False
        ElseIf IsPrjFileNameExist(strNewPrjShortFileName) = True Then
            MsgBox(USW_PISNO_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            Return False
        Else
            m_PrjNo = strNewPrjShortFileName
            Return True
        End If
    End Function

    ''' <summary>
    ''' Scans the template folder for a .tpl whose first TemplateInf row has the given TEUID and
    ''' returns its full path, or "" when none matches. Guid.Equals(Object) returns False for DBNull
    ''' or any non-Guid value. Any exception, such as a template whose TemplateInf has no rows, ends
    ''' the whole scan and returns "".
    ''' </summary>
    Private Function GetMergePrjNeedTplFile(ByVal guidTEUID As System.Guid) As String
        Dim arrTableName As ArrayList
        Dim ds As DataSet
        Dim dirFiles() As String
        Dim filePath As String
        Dim strPrjFilePath As String
        Dim strReturn As String
        Try
            ds = New DataSet
            dirFiles = Directory.GetFiles(G_RegInfo.strTemplatePath, "*.tpl")
            arrTableName = New ArrayList
            arrTableName.Add("TemplateInf")
            strReturn = ""
            For Each filePath In dirFiles
                ds.Clear()  '清空数据集
                ds.Reset()   '重置数据集

                If Trim(filePath.ToLower).EndsWith(".tpl") Then
                    strPrjFilePath = filePath
                    If GetTableData(strPrjFilePath, ds, arrTableName) = 0 Then
                        If ds Is Nothing = False Then
                            If guidTEUID.Equals(ds.Tables("TemplateInf").Rows(0).Item("TEUID")) = True Then
                                strReturn = strPrjFilePath
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
            GetMergePrjNeedTplFile = strReturn
        Catch ex As Exception
            strReturn = ""
            GetMergePrjNeedTplFile = strReturn
        Finally
            If ds Is Nothing = False Then
                ds.Dispose()
                ds = Nothing
            End If
            If arrTableName Is Nothing = False Then
                arrTableName.Clear()
                arrTableName = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the full path to open, or "" when refused or failed. It expects the selected entry
    ''' to be cached already by SelectedIndexChanged, since indexing the collection with a missing
    ''' key raises. Version 1 (.mdb) entries are converted to .zpg, and version 2 entries are
    ''' upgraded in place.
    ''' </summary>
    Private Function FetchSelPrjName_ForOpen() As String   '^_^ function openproject
        Dim strTmpPrjName As String
        Dim strFileName As String
        Dim vntProjectName As Object
        Dim msgResult As MsgBoxResult
        Dim strErrInfo As String
        Dim Project As StructProjectInfo
        If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
            MsgBox("该项目文件无法正常打开！", MsgBoxStyle.Exclamation, Me.Text)
            Return ""
        End If
        If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
            vntProjectName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
        Else
            vntProjectName = CString(lsbPrjList.SelectedItem, "") & ".zpg"
        End If
        ' m_TemplateName is set before either branch, so it holds the template name even when
        ' opening is later refused.
        m_TemplateName = CType(m_cllPrjInf(vntProjectName), StructProjectInfo).strPrjUsedTemplate
        With CType(m_cllPrjInf(vntProjectName), StructProjectInfo)
            Select Case .intPrjVersion
                Case 1
                    ' ' 如果是老模式
                    Try
                        FetchSelPrjName_ForOpen = ""
                        msgResult = MsgBox(USER_INFO_TRAN, MsgBoxStyle.OKCancel Or MsgBoxStyle.Question, MSG_TEXTTITLE_TRAN)
                        '' 根据用户的选择判断是否进行转换
                        If msgResult = MsgBoxResult.Ok Then
                            ' A nonzero result from CheckCurrentSystemExecute aborts the
                            ' conversion before any file is touched.
                            If CheckCurrentSystemExecute(True) <> 0 Then
                                strErrInfo = ""
                                Return ""
                            End If
                            G_MainForm.lblStatus2.Text = "开始对老系统项目文件进行转换，请稍候..."
                            G_MainForm.lblStatus2.Refresh()
                            G_MainForm.m_ProgressBarRaiser = PGBRAISER_TRANSFORMTONEWPRJ
                            Me.Cursor = Cursors.WaitCursor
                            G_MainForm.Cursor = Cursors.WaitCursor
                            Project = CType(m_cllPrjInf(vntProjectName), StructProjectInfo)
                            strTmpPrjName = Project.strPrjFileName
                            ' The target keeps the base name in the current data folder:
                            ' "...\abc.mdb" becomes "<data folder>\abc.zpg".
                            strFileName = IO.Path.GetFileNameWithoutExtension(strTmpPrjName)      '^_^ get file name   
                            strFileName = Path.Combine(G_RegInfo.strSysDataPath, strFileName)     '为了保存方便加路径
                            vntProjectName = System.IO.Path.ChangeExtension(strFileName, ".zpg") '^_^ get zpg file     
                            ' If the target exists, Cancel returns "" before anything is written;
                            ' OK lets the conversion overwrite it.
                            If System.IO.File.Exists(vntProjectName) = True Then
                                msgResult = MsgBox(String.Format(USER_QUEST_ISCOVER, vntProjectName), MsgBoxStyle.OKCancel Or MsgBoxStyle.Question, MSG_TEXTTITLE_TRAN)
                                If msgResult = MsgBoxResult.Cancel Then
                                    strErrInfo = ""
                                    Return ""
                                End If
                            End If
                            Me.Invalidate()
                            Me.Update()

                            ' On a failed transform any partly written .zpg is removed before
                            ' jumping to the Catch. The Catch shows strErrInfo after the error
                            ' text.
                            If DataTransform(strTmpPrjName, vntProjectName, strErrInfo) <> 0 Then    '^_^ transfer data
                                If File.Exists(vntProjectName) = True Then
                                    File.Delete(vntProjectName)
                                End If

                                FetchSelPrjName_ForOpen = ""
                                Throw New Exception()
                            End If

                            ' After a successful conversion, the original .mdb is moved into
                            ' PreviousVersion_BAK under the backup folder, replacing any earlier
                            ' backup of the same name. If the move raises, the Catch resets the
                            ' result to "", so the converted .zpg stays on disk but is not opened.
                            m_strPrjTransfedFlag = FLAG_OLD_PROJECT

                            Dim BAKFILEDirectory As String
                            Dim strExecuteFileName As String

                            FetchSelPrjName_ForOpen = vntProjectName      '^_^ return file
                            strExecuteFileName = strTmpPrjName
                            BAKFILEDirectory = System.IO.Path.Combine(G_RegInfo.strSysBackupPath, "PreviousVersion_BAK")
                            If Not System.IO.Directory.Exists(BAKFILEDirectory) Then
                                System.IO.Directory.CreateDirectory(BAKFILEDirectory)
                            End If
                            BAKFILEDirectory = System.IO.Path.Combine(BAKFILEDirectory, System.IO.Path.GetFileName(strExecuteFileName))
                            File.Delete(BAKFILEDirectory)
                            System.IO.File.Move(strExecuteFileName, BAKFILEDirectory)

                            G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
                            Me.Cursor = Cursors.Default
                        Else
                            strErrInfo = ""
                            Return ""
                        End If
                    Catch ex As Exception
                        FetchSelPrjName_ForOpen = ""
                        MsgBox(USER_INFO_TRANERROR & ex.Message & strErrInfo, MsgBoxStyle.OKOnly, MSG_TEXTTITLE_TRAN)
                    Finally
                        G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
                        Me.Cursor = Cursors.Default
                        G_MainForm.Cursor = Cursors.Default
                    End Try
                Case 2
                    ' ' 新的模式
                    Dim strOpenPrjVer As String
                    strOpenPrjVer = CType(m_cllPrjInf(vntProjectName), StructProjectInfo).strTeversion
                    If strOpenPrjVer <> "" Then
                        ' Compares the text after the first three characters as strings: "Ver1.50"
                        ' gives "1.50", which is below "1.54", so UPNewVsion runs. Because this is
                        ' a string comparison, "1.6" counts as above "1.54". An empty version
                        ' skips the upgrade.
                        If Mid(strOpenPrjVer, 4) < Mid("Ver1.54", 4) Then           '^_^ if pre 1.54 version
                            Call UPNewVsion(CType(m_cllPrjInf(vntProjectName), StructProjectInfo).strPrjFileName, "Ver1.54")  '^_^ up 1.54
                        End If
                    End If
                    ' Called on every open of a .zpg, whether or not the upgrade ran.
                    Call AddWidthColumn(CType(m_cllPrjInf(vntProjectName), StructProjectInfo).strPrjFileName)   '^_^ up width
                    FetchSelPrjName_ForOpen = CType(m_cllPrjInf(vntProjectName), StructProjectInfo).strPrjFileName  '^_^ return file
                    If ChkDueBackUpFile(FetchSelPrjName_ForOpen) = True Then        '^_^ 查看是否是上次关闭出现错误时打开的项目文件
                        m_strPrjTransfedFlag = FLAG_OLD_PROJECT
                    End If
            End Select
        End With
    End Function

    Private Sub setLinkTable()

    End Sub

    ''' <summary>
    ''' Builds a new project from the selected ones. Returns 0 on success, 1 when the user cancels
    ''' the project information dialog, and -1 on any other failure, with strErrorMsg set. Order:
    ''' basic tables holding the new number are edited in frmPrjInfo; the matching template is
    ''' copied to the new .zpg; the template tables are read into the same DataSet; extra tables and
    ''' data are added; predefined tables are emptied; NewDB writes the result. Only then does it
    ''' become the global project and each selected file gets merged through MergeProject.
    ''' </summary>
    Private Function MergeSelProjectFiles(ByVal guidFstSelTEUID As System.Guid, ByRef strErrorMsg As String) As Integer
        Dim arrTableName As ArrayList
        Dim ds As DataSet
        Dim strNewPrjFileName As String
        Dim idx As Integer
        Dim idxItem As Integer
        Dim strToMergeFileName As String
        Dim dlgReslt As DialogResult
        Dim frmPrjInf As frmPrjInfo
        Dim strNeedTpl As String
        Dim bNeedAddNewRow As Boolean
        Dim intToMergeCount As Integer
        Try
            strErrorMsg = ""
            Me.Cursor = Cursors.WaitCursor
            ds = New DataSet
            Call AddBasicPrjTables(ds, RTrim(txtPrjNo.Text))
            frmPrjInf = New frmPrjInfo(ds)
            dlgReslt = frmPrjInf.ShowDialog()
            frmPrjInf.Dispose()
            If dlgReslt = DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                G_MainForm.Cursor = Cursors.WaitCursor
                G_MainForm.Invalidate()
                G_MainForm.Update()
                Me.Invalidate()
                Me.Update()
                ' The template must carry the TEUID that btnOk_Click found shared by every
                ' selected project.
                strNeedTpl = GetMergePrjNeedTplFile(guidFstSelTEUID)
                If strNeedTpl = "" Then
                    strErrorMsg = "没有取到相应模版！"
                    Throw New Exception()
                End If

                G_MainForm.lblStatus2.Text = "新建合并项目文件，请稍候..."
                G_MainForm.lblStatus2.Refresh()
                strNewPrjFileName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, RTrim(txtPrjNo.Text))
                strNewPrjFileName = System.IO.Path.ChangeExtension(strNewPrjFileName, ".zpg")
                ' File.Copy does not overwrite; NewPrjValid has already refused a project number
                ' whose .zpg exists.
                System.IO.File.Copy(strNeedTpl, strNewPrjFileName)
                arrTableName = New ArrayList
                arrTableName.Add("TemplateInf")
                arrTableName.Add("TableInf")
                arrTableName.Add("FieldInf")
                arrTableName.Add("RowInf")
                arrTableName.Add("RelationInf")
                arrTableName.Add("PrintGroupInf")
                If GetTableData(strNewPrjFileName, ds, arrTableName) <> 0 Then
                    strErrorMsg = "新建合并项目文件中读取数据发生错误！"
                    Throw New Exception()
                End If
                Call AddColumn(strNewPrjFileName)
                AddMorePrjTables(ds)
                Call AddData(ds)
                Call AddSJ_MarPrjObjectTables(ds)   '^_^ Add table for print control
                Call AddReceiptTable(ds)                         ' ' 给新的数据集添加表调用回执函数
                ClearDataIn_WXHPreDefineTable(ds)                '第一次作为预设时清空
                If NewDB(strNewPrjFileName, ds, False) <> 0 Then
                    strErrorMsg = "向新建合并项目文件中添加表时发生错误！"
                    Throw New Exception()
                End If
                ' Accepting after NewDB marks every row unchanged, so the copy made next starts
                ' with no pending changes.
                ds.AcceptChanges()
                G_ProjectFileName = strNewPrjFileName
                G_DataSet = New DataSet
                ' ds.Copy gives the global dataset its own copy, so disposing ds in the Finally
                ' leaves the global data intact.
                G_DataSet = ds.Copy
                arrTableName = Nothing
            Else
                strErrorMsg = ""
                Return 1
            End If
            Me.Cursor = Cursors.Default
            G_MainForm.Cursor = Cursors.Default
            ' The answer applies to every file merged in the loop below.
            If MsgBox(USER_QUEST_MERGE_ISADDREMROW, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
                bNeedAddNewRow = True
            Else
                bNeedAddNewRow = False
            End If

            intToMergeCount = 1
            Me.Cursor = Cursors.WaitCursor
            G_MainForm.Cursor = Cursors.WaitCursor
            G_MainForm.m_ProgressBarRaiser = PGBRAISER_PRJMERGE
            Me.Invalidate()
            Me.Update()
            For Each idxItem In lsbPrjList.SelectedIndices
                G_MainForm.lblStatus2.Text = "正在合并项目" & lsbPrjList.Items(idxItem) & "... (" & intToMergeCount & "/" & lsbPrjList.SelectedItems.Count & ")"
                G_MainForm.lblStatus2.Refresh()
                Dim Project As StructProjectInfo
                ' Same list-to-collection mapping as in btnOk_Click: list index idxItem reads
                ' position idxItem + 1.
                Project = CType(m_cllPrjInf(idxItem + 1), StructProjectInfo)
                strToMergeFileName = Project.strPrjFileName
                If MergeProject(strToMergeFileName, bNeedAddNewRow) <> 0 Then
                    strErrorMsg = "合并项目文件中发生错误！项目文件名：" & strToMergeFileName
                    Throw New Exception()
                End If
                intToMergeCount = intToMergeCount + 1
            Next
            G_DataSet.AcceptChanges()
            Return 0
        Catch ex As Exception
            ' Any failure disposes G_DataSet and clears G_ProjectFileName, whatever project they
            ' held at that moment, then deletes the partly built .zpg. If the failure came before
            ' the path was built, strNewPrjFileName is Nothing and File.Exists returns False.
            If G_DataSet Is Nothing = False Then
                G_DataSet.Dispose()
                G_DataSet = Nothing
            End If
            G_ProjectFileName = ""
            ' A plain Exception() carries the framework's default message, so a thrown failure
            ' does not leave the text empty, and btnOk_Click reports an error rather than a
            ' cancel.
            If strErrorMsg = "" Then
                strErrorMsg = strErrorMsg & ex.Message
            End If
            MergeSelProjectFiles = -1
            If File.Exists(strNewPrjFileName) Then
                Try
                    File.Delete(strNewPrjFileName)
                Catch ex3 As Exception

                End Try
            End If
        Finally
            If ds Is Nothing = False Then
                ds.Dispose()
                ds = Nothing
            End If
            If arrTableName Is Nothing = False Then
                arrTableName.Clear()
                arrTableName = Nothing
            End If
            Me.Cursor = Cursors.Default
            G_MainForm.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' ChangeExtension replaces an extension the user typed: project number "abc.v2" checks
    ''' "abc.zpg", the same name MergeSelProjectFiles later creates.
    ''' </summary>
    Private Function IsPrjFileNameExist(ByVal strNewPrjShortFileName As String) As Boolean
        Dim strNewPrjFileName As String
        Dim strNewPrjZipFileName As String
        strNewPrjFileName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strNewPrjShortFileName)
        strNewPrjZipFileName = System.IO.Path.ChangeExtension(strNewPrjFileName, ".zpg")
        Return System.IO.File.Exists(strNewPrjZipFileName)
    End Function

    ''' <summary>
    ''' Reads one project's details into the cache under the short name in strFileName. A ".zpg"
    ''' name is read through GetTableData with TemplateInf and INF_ProjectInf; any other name is
    ''' read through GetTableDataNotZip with TableEnviron. Any failure clears strFileName through
    ''' ByRef, which the caller uses to mark the entry invalid.
    ''' </summary>
    Private Sub AddPrjInfToCollection(ByRef strFileName As String)
        ' ' 添加项目信息到集合
        Dim ds As DataSet
        Dim arrTableName As ArrayList
        Dim Project As StructProjectInfo
        Dim strFullFileName As String
        Try
            strFullFileName = Path.Combine(G_RegInfo.strSysDataPath, strFileName)
            ds = New DataSet
            arrTableName = New ArrayList
            If strFileName.EndsWith(".zpg") Then
                arrTableName.Add("TemplateInf")
                arrTableName.Add("INF_ProjectInf")
                If GetTableData(strFullFileName, ds, arrTableName) <> 0 Then Throw New Exception
                ' An empty project or template table counts as a failure, since reading Rows(0)
                ' would otherwise raise.
                If ds.Tables("INF_ProjectInf").Rows.Count = 0 OrElse ds.Tables("TemplateInf").Rows.Count = 0 Then Throw New Exception
                Project.strPrjFileName = strFullFileName
                Project.strPrjSubjectNo = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))
                Project.strPrjSubjectName = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
                Project.strPrjAssetFirm = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), ""))
                Project.strPrjFunctionary = RTrim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PIFunctionary"), ""))
                Project.strPrjPassword = Trim(CString(ds.Tables("INF_ProjectInf").Rows(0).Item("PIPassword"), ""))
                Project.intPrjVersion = 2
                Project.strPrjUsedTemplate = RTrim(CString(ds.Tables("TemplateInf").Rows(0).Item("TEUName"), ""))
                Project.guidTEUID = CType(ds.Tables("TemplateInf").Rows(0).Item("TEUID"), System.Guid)
                Project.strTeversion = Trim(CString(ds.Tables("TemplateInf").Rows(0).Item("TEVersion"), ""))
                m_cllPrjInf.Add(Project, strFileName, Nothing, Nothing)
            Else
                arrTableName.Add("TableEnviron")
                If GetTableDataNotZip(strFullFileName, ds, arrTableName) <> 0 Then Throw New Exception
                If ds.Tables("TableEnviron").Rows.Count = 0 Then Throw New Exception
                Project.strPrjFileName = strFullFileName
                ' Old files have no project number field, so the number shown is the file name
                ' without extension.
                Project.strPrjSubjectNo = System.IO.Path.GetFileNameWithoutExtension(strFullFileName)
                Project.strPrjSubjectName = RTrim(CString(ds.Tables("TableEnviron").Rows(0).Item("Field1"), ""))
                Project.strPrjAssetFirm = RTrim(CString(ds.Tables("TableEnviron").Rows(0).Item("Field8"), ""))
                Project.strPrjFunctionary = RTrim(CString(ds.Tables("TableEnviron").Rows(0).Item("Field9"), ""))
                Project.strPrjPassword = ""
                Project.intPrjVersion = 1
                ' Field12 picks the template name: 1, 2 and 3 each map to their own name, and any
                ' other value, including the fallback 0, gives the last name.
                If CInteger(ds.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 1 Then
                    Project.strPrjUsedTemplate = "新会计制度"
                ElseIf CInteger(ds.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 2 Then
                    Project.strPrjUsedTemplate = "新准则会计制度"
                ElseIf CInteger(ds.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 3 Then
                    Project.strPrjUsedTemplate = "新准则中评协格式"
                Else
                    Project.strPrjUsedTemplate = "标准会计制度"
                End If
                m_cllPrjInf.Add(Project, strFileName, Nothing, Nothing)
            End If
        Catch ex As Exception
            strFileName = ""
        Finally
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            If Not arrTableName Is Nothing Then
                arrTableName.Clear()
                arrTableName = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Empties every table that TableInf lists with TBType 2 and TBPreDefineWXHkm 1, looked up by
    ''' trimmed TBUName; names with no matching table are skipped. The filter text comes out as
    ''' "TBType=2 AND TBPreDefineWXHkm=1".
    ''' </summary>
    Private Sub ClearDataIn_WXHPreDefineTable(ByRef dsNewPrj As DataSet)
        Dim dataViewTableInf As DataView
        Dim rowView As DataRowView
        Dim dataTbl As DataTable
        dataViewTableInf = New DataView(dsNewPrj.Tables("TableInf"))
        dataViewTableInf.RowFilter = String.Format("{0}={1} AND {2}={3}", "TBType", 2, "TBPreDefineWXHkm", 1)
        For Each rowView In dataViewTableInf
            dataTbl = dsNewPrj.Tables(RTrim(CStr(rowView.Row("TBUName"))))
            If dataTbl Is Nothing = False Then
                If dataTbl.Rows.Count > 0 Then
                    Dim i As Integer
                    ' Deleting a row that was never accepted removes it from Rows immediately, so
                    ' walking from the last index down keeps the remaining indices valid, whereas
                    ' a forward loop would skip rows.
                    For i = dataTbl.Rows.Count - 1 To 0 Step -1
                        dataTbl.Rows(i).Delete()
                    Next i
                End If
            End If
            dataTbl = Nothing
        Next
        rowView = Nothing
        dataViewTableInf.Dispose()
        dataViewTableInf = Nothing
    End Sub

End Class
