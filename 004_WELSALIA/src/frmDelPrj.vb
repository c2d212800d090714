' Lists project files from the data folder, shows the selected one's details, and deletes, opens
' or merges projects depending on the mode given to the constructor; opening an old .mdb project
' first converts it to .zpg. List items are file names without extension, with a text flag
' appended for old-format or unreadable files. The selection, delete and open code rebuild the
' file name from that text and use it as the key into m_cllPrjInf, a Collection of
' StructProjectInfo read from the files. In merge mode FormLoad_Sub fills the list and the cache
' together, so list index i is collection position i+1; otherwise the selection handler fills the
' cache lazily. btnOk_Click checks input per mode, and the Closing handler uses m_bClose to keep
' the dialog open after a failed check.
Imports System.IO

Public Class frmDelPrj

    ''' <summary>
    ''' This constructor leaves m_cllPrjInf as Nothing and m_OpenMode at its default 0; only the
    ''' overload that takes a mode creates the cache.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Const USW_PISNO_IS_NOT_VALID As String = "项目编号中含有非法字符！不能包含 /\""|*<>:;? "
    Private Const USW_PISNO_IS_NULL As String = "项目编号不能为空！"
    Private Const USW_PISNO_HAS_EXISTED As String = "该项目编号已经存在！"

    Private Const FORM_TEXT_OPENPRJ As String = "删除项目"
    Private Const BTN_TEXT_OPENPRJ As String = "打开(&O)"
    '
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
    ''' The two flags are appended to list item text and later replaced to rebuild file names, e.g.
    ''' "P01（老版本数据）" becomes "P01.mdb" and a plain "P01" becomes "P01.zpg"; changing either text
    ''' changes every place that strips it.
    ''' </summary>
    Private Const LIST_INDICATEFLAG_OLDVER As String = "（老版本数据）"
    Private Const LIST_INDICATEFLAG_INVALID As String = "（问题数据）"
    Private Const LIST_NOT_LORMETRA As String = "（非博远版）"

    ''' <summary>
    ''' Set by NewPrjValid, only when the typed project number passes every check; read through
    ''' GetPrjNo.
    ''' </summary>
    Private m_PrjNo As String  '返回值
    ''' <summary>
    ''' Keyed by file name with extension (e.g. "P01.zpg"), holding StructProjectInfo values;
    ''' position order matters in merge mode, where list index i is item i+1.
    ''' </summary>
    Private m_cllPrjInf As Collection
    ''' <summary>
    ''' The code handles 0 as open, 2 as merge and 3 as new; any other value skips the per-mode
    ''' checks in btnOk_Click.
    ''' </summary>
    Private m_OpenMode As Integer '打开模式
    Private m_OpenedFileName As String  '返回值
    ''' <summary>
    ''' False after a failed check so the Closing handler cancels one close; Closing then sets it
    ''' back to True.
    ''' </summary>
    Private m_bClose As Boolean
    ''' <summary>
    ''' Set to FLAG_OLD_PROJECT after an old project is converted, or when ChkDueBackUpFile returns
    ''' True for a new-format one.
    ''' </summary>
    Private m_strPrjTransfedFlag As String = "" '返回值

    ''' <summary>
    ''' The mode decides the captions, list contents, selection mode and what btnOk_Click checks.
    ''' </summary>
    Public Sub New(ByVal intOpenMode As Integer)
        MyBase.New()


        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()


        '在 InitializeComponent() 调用之后添加任何初始化
        m_cllPrjInf = New Collection
        m_OpenMode = intOpenMode

    End Sub

    ''' <summary>
    ''' Read after the dialog returns OK in open mode; for a converted old project it holds the path
    ''' of the new .zpg file, not the .mdb.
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

    ''' <summary>
    ''' The wait cursor is painted with Invalidate and Update before FormLoad_Sub, because in merge
    ''' mode that call reads every project file and can take a while.
    ''' </summary>
    Private Sub frmPrjList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        Me.Invalidate()
        Me.Update()

        Call FormLoad_Sub()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills the details panel for the selected item, reading the project file only the first time
    ''' that file is selected and caching the result.
    ''' </summary>
    Private Sub lsbPrjList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsbPrjList.SelectedIndexChanged
        Dim objPrjInf As Object
        Dim strFileName As String
        Dim e1 As ArgumentException

        Try
            ' SelectedIndex is -1 while the list is cleared or nothing is selected, so there is
            ' nothing to show.
            If lsbPrjList.SelectedIndex < 0 Then Exit Sub

            ' An item already flagged unreadable is not read again; the fields are cleared and a
            ' warning is shown instead.
            If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
                txtPI_SubjectNo.Text = ""
                txtPI_SubjectName.Text = ""
                txtPI_AssetFirm.Text = ""
                txtPI_Functionary.Text = ""
                lblTemplateInf.Text = "提示：该项目文件可能无法正常打开！"
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            ' Rebuilds the cache key from the item text: "P01（老版本数据）" gives "P01.mdb", "P01" gives
            ' "P01.zpg".
            If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
                strFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
            Else
                strFileName = CString(lsbPrjList.SelectedItem, "") & ".zpg"
            End If
            Try
                ' Collection.Item throws ArgumentException for a key it does not hold; that is
                ' caught just below and treated as not yet cached.
                objPrjInf = m_cllPrjInf.Item(strFileName)
            Catch e1
                objPrjInf = Nothing
            End Try
            If objPrjInf Is Nothing Then
                ' AddPrjInfToCollection takes the name ByRef and sets it to "" when the file
                ' cannot be read, which is what the next test checks.
                Call AddPrjInfToCollection(strFileName)
                If strFileName <> "" Then
                    objPrjInf = m_cllPrjInf.Item(strFileName)
                Else
                    ' Appends the unreadable flag to the item text, so later selections, Delete
                    ' and Open take the unreadable paths without reading the file again.
                    lsbPrjList.Items.Item(lsbPrjList.SelectedIndex) = CString(lsbPrjList.SelectedItem, "") + LIST_INDICATEFLAG_INVALID
                End If
            End If
            Me.Cursor = Cursors.Default

            If objPrjInf Is Nothing Then Exit Sub
            ' The cached value is a StructProjectInfo stored as Object in the Collection, so each
            ' field read needs the CType.
            txtPI_SubjectNo.Text = CType(objPrjInf, StructProjectInfo).strPrjSubjectNo
            txtPI_SubjectName.Text = CType(objPrjInf, StructProjectInfo).strPrjSubjectName
            txtPI_AssetFirm.Text = CType(objPrjInf, StructProjectInfo).strPrjAssetFirm
            txtPI_Functionary.Text = CType(objPrjInf, StructProjectInfo).strPrjFunctionary
            lblTemplateInf.Text = CType(objPrjInf, StructProjectInfo).strPrjUsedTemplate

        Catch e2 As Exception
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub rbnOpenPrj_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnOpenPrj.CheckedChanged

    End Sub

    ''' <summary>
    ''' Deletes the selected project file and its related folders and backups, then reselects the
    ''' first remaining item.
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim strFileName As String
        Dim strPrjFullName As String
        Dim strDataPath As String

        Try

            ' Unreadable items are not in the cache, so the file names are rebuilt from the text
            ' and both possible files are deleted without confirmation.
            If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then

                ' For "P01（问题数据）" this gives "P01.zpg"; for an old item "P01（老版本数据）（问题数据）" it
                ' gives "P01（老版本数据）.zpg", a name with no file, so that File.Delete does nothing.
                strPrjFullName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_INVALID, ".zpg")
                strPrjFullName = Path.Combine(G_RegInfo.strSysDataPath, strPrjFullName)
                System.IO.File.Delete(strPrjFullName)
                ' The literal is the old-version flag followed by the unreadable flag, so an old
                ' item becomes "P01.mdb"; for a .zpg item the text has no match, the path names no
                ' file and File.Delete does nothing.
                strPrjFullName = CString(lsbPrjList.SelectedItem, "").Replace("（老版本数据）（问题数据）", ".mdb")
                strPrjFullName = Path.Combine(G_RegInfo.strSysDataPath, strPrjFullName)
                System.IO.File.Delete(strPrjFullName)
                lsbPrjList.Items.Remove(lsbPrjList.SelectedItem)
                ' The jump leaves the Try, so the Finally still runs before CheckAgain.
                GoTo CheckAgain
            End If

            If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
                strFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
            Else
                strFileName = CString(lsbPrjList.SelectedItem, "") & ".zpg"
            End If
            ' This throws if the project's details were never cached. The Catch reports the
            ' error, the Finally resets the cursor and the status text, and CheckAgain reselects
            ' the first item.
            strPrjFullName = CType(m_cllPrjInf.Item(strFileName), StructProjectInfo).strPrjFileName

            ' The status label on the main form is reset by the Finally on every path out of the
            ' Try.
            G_MainForm.lblStatus2.Text = "准备删除项目..."
            G_MainForm.lblStatus2.Refresh()

            ' The full path is compared as an exact, case-sensitive string against the project the
            ' main form has open.
            If strPrjFullName.Equals(G_ProjectFileName) Then
                MsgBox(USER_INFO_NOT_ALLOW_DEL_CURPRJ, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If

            ' Leaving here or in the check above also runs the Finally but skips CheckAgain, so
            ' the selection stays as it was.
            If MsgBox(String.Format(USER_INFO_CONFIRMDEL, Path.GetFileNameWithoutExtension(strPrjFullName)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) = MsgBoxResult.No Then Exit Sub
            ' If the file is already gone, nothing is removed from the list or cache and only the
            ' status text is reset.
            If File.Exists(strPrjFullName) Then
                Me.Cursor = Cursors.WaitCursor
                G_MainForm.lblStatus2.Text = "正在删除项目..."
                G_MainForm.lblStatus2.Refresh()

                File.Delete(strPrjFullName)
                ' Removes the cache entry under the same key the selection handler used, so a file
                ' later created with that name is read again.
                m_cllPrjInf.Remove(strFileName)
                lsbPrjList.Items.Remove(lsbPrjList.SelectedItem)
                'Bug ID:9-1-068
                strDataPath = System.Environment.CurrentDirectory + "\Document\Attach\" + Path.GetFileNameWithoutExtension(strPrjFullName)
                If Directory.Exists(strDataPath) Then
                    Directory.Delete(strDataPath, True)
                End If
                strDataPath = System.Environment.CurrentDirectory + "\Document\Doc\" + Path.GetFileNameWithoutExtension(strPrjFullName)
                If Directory.Exists(strDataPath) Then
                    Directory.Delete(strDataPath, True)
                End If

                'bug ID：8-2-097 删除项目时删除备份文件
                DelBKDBRecords(Path.GetFileNameWithoutExtension(strPrjFullName), 1)

                txtPI_SubjectNo.Text = ""
                txtPI_SubjectName.Text = ""
                txtPI_AssetFirm.Text = ""
                txtPI_Functionary.Text = ""
                Me.Cursor = Cursors.Default
            End If
        Catch e1 As Exception
            MsgBox(e1.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
        Finally
            Me.Cursor = Cursors.Default
            G_MainForm.lblStatus2.ResetText()
        End Try
' Reached after the Try finishes or jumps here; selecting index 0 raises SelectedIndexChanged,
' which refreshes the details panel for the new first item.
CheckAgain:
        If lsbPrjList.Items.Count > 0 Then
            lsbPrjList.SelectedIndex = 0
            btnDel.Enabled = True
        Else
            txtPI_SubjectNo.Text = ""
            txtPI_SubjectName.Text = ""
            txtPI_AssetFirm.Text = ""
            txtPI_Functionary.Text = ""
            btnDel.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The dialog closes with OK only when the checks pass and the handler sets DialogResult at its
    ''' end.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The same variable first holds the first selected index and is then reused as the loop
        ' variable over all selected indices.
        Dim intSelIndex As Integer
        Dim strAnotherPrjFileName As String
        Dim tplUID As Guid

        Select Case m_OpenMode
            Case 3  '新建 
                ' New mode only needs a valid, unused project number; NewPrjValid stores it in
                ' m_PrjNo for GetPrjNo.
                If Not NewPrjValid() Then
                    m_bClose = False
                    Exit Sub
                End If
            Case 0  '打开
                ' An empty result covers no selection, an unreadable item, a declined or failed
                ' conversion, and a declined overwrite.
                m_OpenedFileName = FetchSelPrjName_ForOpen()
                If m_OpenedFileName = "" Then
                    m_bClose = False
                    Exit Sub
                End If
            Case 2 '合并
                ' Merge mode also needs a new project number, because the merged result is written
                ' to a new .zpg with that name.
                If Not NewPrjValid() Then
                    m_bClose = False
                    Exit Sub
                End If
                If lsbPrjList.SelectedItems.Count < 2 Then
                    MsgBox(USER_INFO_MERGE_SELATLEASTTWO, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                    m_bClose = False
                    Exit Sub '合并时，若没有选择时，不退出
                Else
                    ' The template GUID of the first selected project is the reference; index 0 in
                    ' the list is item 1 in the Collection, since FormLoad_Sub adds to both in the
                    ' same order.
                    intSelIndex = lsbPrjList.SelectedIndices.Item(0)
                    tplUID = CType(m_cllPrjInf.Item(intSelIndex + 1), StructProjectInfo).guidTEUID
                    For Each intSelIndex In lsbPrjList.SelectedIndices
                        If Not CType(m_cllPrjInf.Item(intSelIndex + 1), StructProjectInfo).guidTEUID.Equals(tplUID) Then
                            MsgBox(USER_INFO_MERGE_NOTSAMETPL, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                            ' Clears the whole selection so the user has to pick a matching set
                            ' again.
                            lsbPrjList.SelectedIndex = -1
                            m_bClose = False
                            Exit Sub '合并时，若没有选择时，不退出
                        End If
                    Next
                End If
                strAnotherPrjFileName = ""
                ' MergeSelProjectFiles returns 0 on success, so any non-zero result counts as True
                ' here: 1 with an empty message means the user cancelled the info dialog, -1 means
                ' an error.
                If MergeSelProjectFiles(tplUID, strAnotherPrjFileName) Then
                    If strAnotherPrjFileName = "" Then
                        MsgBox(USER_INFO_MERGER_CANCELED, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        MsgBox(String.Format(USER_INFO_MERGE_ERROR, strAnotherPrjFileName), MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                    End If
                    m_bClose = False '合并时，若没有选择时，不退出
                    Exit Sub
                End If
            Case Else
                '不用处理
        End Select
        ' Set before DialogResult, because assigning DialogResult starts the close and the Closing
        ' handler reads m_bClose.
        m_bClose = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel always closes, whatever an earlier failed check left in m_bClose.
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Cancels the close when a check has just failed, then resets the flag so the next close
    ''' attempt, such as the window's close box, goes through.
    ''' </summary>
    Private Sub frmOpenPrj_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub

    Private Sub frmOpenPrj_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Releases the cache; the results the caller needs are held in separate fields.
        m_cllPrjInf = Nothing
    End Sub

    ''' <summary>
    ''' Lets the user pick another data folder, then rebuilds the list and an empty cache from that
    ''' folder.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim foldDlg As New FolderBrowserDialog
        Dim btnSender As Button
        Dim strFileName As String

        btnSender = CType(sender, Button)

        foldDlg.SelectedPath = G_RegInfo.strSysDataPath
        foldDlg.Description = "请选择项目数据存放文件夹。" + vbCrLf + "当前使用文件夹：" + G_RegInfo.strSysDataPath
        If foldDlg.ShowDialog() = DialogResult.OK Then
            ' This changes the global data path, so later code that builds paths from
            ' G_RegInfo.strSysDataPath uses the new folder too; on Cancel the old path is kept but
            ' the list is still rebuilt.
            G_RegInfo.strSysDataPath = foldDlg.SelectedPath
        End If

        lsbPrjList.Items.Clear()
        m_cllPrjInf = New Collection
        ' Merge mode needs the list and cache filled together in index order, which only
        ' FormLoad_Sub does.
        If m_OpenMode = 2 Then
            Call FormLoad_Sub()
            Exit Sub
        End If

        Dim FileArray() As String
        FileArray = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
        For Each strFileName In FileArray
            ' GetFiles returns full paths, so this compares against the open project's full path;
            ' .mdb files below are listed without that check.
            If Not G_ProjectFileName.Equals(strFileName) Then
                lsbPrjList.Items.Add(Path.GetFileNameWithoutExtension(strFileName))
            End If
        Next
        FileArray = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
        For Each strFileName In FileArray
            lsbPrjList.Items.Add(Path.GetFileNameWithoutExtension(strFileName) + LIST_INDICATEFLAG_OLDVER)
        Next

        If lsbPrjList.Items.Count > 0 Then
            lsbPrjList.SelectedIndex = 0
            btnDel.Enabled = True
        Else
            txtPI_SubjectNo.Text = ""
            txtPI_SubjectName.Text = ""
            txtPI_AssetFirm.Text = ""
            txtPI_Functionary.Text = ""
            btnDel.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Sets captions and layout for the mode and fills the list from the data folder.
    ''' </summary>
    Private Sub FormLoad_Sub()
        Dim strFilePath As String
        Dim strFileName As String
        Dim FileArray() As String
        Dim dsPrjInf As New DataSet
        Dim strTables As ArrayList
        Dim objPrjInf As StructProjectInfo
        Dim e1 As IOException

        Try
            lsbPrjList.Items.Clear()
            ' Set here so a close during loading is not cancelled by the Closing handler.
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
                    ' Merge mode reuses the new-project label and text box near the top of the
                    ' form for the merged project's number.
                    lblNew.Location = New Point(txtPrjNo.Location.X, 10)
                    txtPrjNo.Enabled = True
                    txtPrjNo.Location = New Point(txtPrjNo.Location.X, 38)
                    ' Merge works on several projects at once, so the list allows extended
                    ' multi-selection.
                    lsbPrjList.SelectionMode = SelectionMode.MultiExtended
                Case Else
                    '不可能在此模式下！
            End Select


            If m_OpenMode = 2 Then '合并
                ' In merge mode each .zpg is read up front, because btnOk_Click and
                ' MergeSelProjectFiles look projects up by position, which needs the cache
                ' complete and in list order.
                FileArray = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
                strTables = New ArrayList
                strTables.Add("INF_ProjectInf")
                strTables.Add("TemplateInf")
                For Each strFilePath In FileArray
                    ' Reset drops the tables and schema GetTableData built for the previous file,
                    ' so each file starts from an empty DataSet.
                    dsPrjInf.Clear()
                    dsPrjInf.Reset()

                    If strFilePath.ToLower.EndsWith(".zpg") Then
                        strFileName = strFilePath

                        If (GetTableData(strFileName, dsPrjInf, strTables) = 0) Then

                            If Not dsPrjInf Is Nothing Then
                                ' Rows.Count is used as a Boolean, so only files with at least one
                                ' project row and one template row are listed.
                                If dsPrjInf.Tables("INF_ProjectInf").Rows.Count AndAlso dsPrjInf.Tables("TemplateInf").Rows.Count Then
                                    ' The open project is left out of both list and cache
                                    ' together, which keeps list index i matched to item i+1.
                                    If Not G_ProjectFileName.Equals(strFileName) Then  '非当前打开的工程
                                        lsbPrjList.Items.Add(Path.GetFileNameWithoutExtension(strFileName))
                                        objPrjInf.strPrjFileName = strFileName
                                        objPrjInf.strPrjSubjectNo = RTrim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))
                                        objPrjInf.strPrjSubjectName = RTrim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
                                        objPrjInf.strPrjAssetFirm = RTrim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), ""))
                                        objPrjInf.strPrjFunctionary = RTrim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PIFunctionary"), ""))
                                        objPrjInf.strPrjPassword = Trim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PIPassword"), ""))
                                        ' Version 2 marks a .zpg project; FetchSelPrjName_ForOpen
                                        ' uses it to choose between opening directly and
                                        ' converting.
                                        objPrjInf.intPrjVersion = 2
                                        objPrjInf.strPrjUsedTemplate = RTrim(CString(dsPrjInf.Tables("TemplateInf").Rows(0).Item("TEUName"), ""))
                                        ' The template GUID is what btnOk_Click compares to reject
                                        ' merging projects built on different templates.
                                        objPrjInf.guidTEUID = CType(dsPrjInf.Tables("TemplateInf").Rows(0).Item("TEUID"), Guid)
                                        ' Keyed by file name with extension, the same form the
                                        ' selection handler builds from item text.
                                        m_cllPrjInf.Add(objPrjInf, Path.GetFileName(strFileName))
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' ------以上处理新版本的文件（zpg 格式）------------
                If m_OpenMode = 0 Then
                    strTables.Clear()
                    strTables.Add("TableEnviron")
                    FileArray = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
                    For Each strFilePath In FileArray
                        If strFilePath.ToLower.EndsWith(".mdb") Then
                            strFileName = strFilePath
                            dsPrjInf.Clear()
                            dsPrjInf.Reset()
                            If (GetTableDataNotZip(strFileName, dsPrjInf, strTables) = 0) Then
                                If Not dsPrjInf Is Nothing Then
                                    If dsPrjInf.Tables("TableEnviron").Rows.Count Then
                                        lsbPrjList.Items.Add(Path.GetFileNameWithoutExtension(strFileName) + LIST_INDICATEFLAG_OLDVER)
                                        objPrjInf.strPrjFileName = strFileName
                                        objPrjInf.strPrjSubjectNo = Path.GetFileNameWithoutExtension(strFileName)
                                        objPrjInf.strPrjSubjectName = RTrim(CString(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field1"), ""))
                                        objPrjInf.strPrjAssetFirm = RTrim(CString(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field8"), ""))
                                        objPrjInf.strPrjFunctionary = RTrim(CString(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field9"), ""))
                                        objPrjInf.strPrjPassword = ""
                                        objPrjInf.intPrjVersion = 1
                                        If CInteger(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 1 Then
                                            objPrjInf.strPrjUsedTemplate = "新会计制度"
                                        ElseIf CInteger(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 2 Then
                                            objPrjInf.strPrjUsedTemplate = "新准则会计制度"
                                        ElseIf CInteger(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 3 Then
                                            objPrjInf.strPrjUsedTemplate = "新准则中评协格式"
                                        Else
                                            objPrjInf.strPrjUsedTemplate = "标准会计制度"
                                        End If
                                        m_cllPrjInf.Add(objPrjInf, Path.GetFileName(strFileName))
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' ------以上处理老版本的文件（mdb 格式）------------
            ElseIf m_OpenMode = 0 Then  '打开
                ' Open mode lists file names only and reads no file; details are read when an item
                ' is selected.
                FileArray = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.zpg")
                For Each strFilePath In FileArray
                    If Not G_ProjectFileName.Equals(strFilePath) Then
                        lsbPrjList.Items.Add(Path.GetFileNameWithoutExtension(strFilePath))
                    End If
                Next
                FileArray = System.IO.Directory.GetFiles(G_RegInfo.strSysDataPath, "*.mdb")
                For Each strFilePath In FileArray
                    lsbPrjList.Items.Add(Path.GetFileNameWithoutExtension(strFilePath) + LIST_INDICATEFLAG_OLDVER)
                Next
            End If

            Me.Invalidate()
            Me.Update()

            If lsbPrjList.Items.Count > 0 Then
                ' Selecting the first item raises SelectedIndexChanged, which reads and shows its
                ' details.
                lsbPrjList.SelectedIndex = 0
            Else
                btnDel.Enabled = False
                gbxOpenPrjList.Text = USER_INFO_WARNING
            End If
            dsPrjInf.Dispose()
            m_bClose = True
        Catch e1
            btnOk.Enabled = False
            gbxOpenPrjList.Text = USER_INFO_WARNING
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Accepts the number only if, after trimming trailing spaces, it has none of the characters
    ''' below, is not empty, and no .zpg of that name exists; only then is m_PrjNo set.
    ''' </summary>
    Private Function NewPrjValid() As Boolean
        Dim FilterChar(9) As Char
        Dim i As Integer
        Dim strPrjNo As String
        Dim blnIsValid As Boolean = True

        FilterChar(0) = "/"
        FilterChar(1) = "\"
        FilterChar(2) = """"
        FilterChar(3) = "|"
        FilterChar(4) = "*"
        FilterChar(5) = "<"
        FilterChar(6) = ">"
        FilterChar(7) = ";"
        FilterChar(8) = ":"
        FilterChar(9) = "?"

        strPrjNo = RTrim(txtPrjNo.Text)
        ' IndexOfAny gives the first position of any filtered character, e.g. 1 for "A/B"; an
        ' empty string gives -1 and falls to the empty check.
        i = strPrjNo.IndexOfAny(FilterChar)
        If i <> -1 Then
            MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            blnIsValid = False
            GoTo CheckValid_Exit
        End If

        If strPrjNo = "" Then
            MsgBox(USW_PISNO_IS_NULL, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.Select()
            blnIsValid = False
            GoTo CheckValid_Exit
        End If

        ' Only a .zpg of the same name blocks the number; a .mdb with that name does not.
        If IsPrjFileNameExist(strPrjNo) Then
            MsgBox(USW_PISNO_HAS_EXISTED, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
            txtPrjNo.SelectAll()
            txtPrjNo.Select()
            blnIsValid = False
            GoTo CheckValid_Exit
        End If


        m_PrjNo = strPrjNo

CheckValid_Exit:

        NewPrjValid = blnIsValid
    End Function

    ''' <summary>
    ''' Returns the path of the first .tpl file in the template folder whose TemplateInf TEUID
    ''' equals the given GUID, or "" if none matches.
    ''' </summary>
    Private Function GetMergePrjNeedTplFile(ByVal guidTEUID As Guid) As String
        Dim FileArray() As String
        Dim strFileName As String
        Dim strCurFileNamePath As String
        Dim strFileNamePath As String
        Dim strTables As ArrayList
        Dim dsPrjInf As DataSet

        Try
            dsPrjInf = New DataSet
            FileArray = System.IO.Directory.GetFiles(G_RegInfo.strTemplatePath, "*.tpl")
            strTables = New ArrayList
            strTables.Add("TemplateInf")
            strFileNamePath = ""

            For Each strFileName In FileArray
                dsPrjInf.Clear()
                dsPrjInf.Reset()
                If Trim(strFileName.ToLower).EndsWith(".tpl") Then
                    strCurFileNamePath = strFileName
                    If GetTableData(strCurFileNamePath, dsPrjInf, strTables) = 0 Then
                        If Not dsPrjInf Is Nothing Then
                            ' Reads row 0 without a row count check; an exception on any file goes
                            ' to the Catch and ends the whole scan with "".
                            If guidTEUID.Equals(dsPrjInf.Tables("TemplateInf").Rows(0).Item("TEUID")) Then
                                strFileNamePath = strCurFileNamePath
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
            Return strFileNamePath
        Catch ex As Exception
            strFileNamePath = ""
            Return strFileNamePath
        Finally
            If Not dsPrjInf Is Nothing Then
                dsPrjInf.Dispose()
                dsPrjInf = Nothing
            End If
            If Not strTables Is Nothing Then
                strTables.Clear()
                strTables = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the full path of the project to open; for an old .mdb project this converts it to a
    ''' new .zpg first and returns that file's path.
    ''' </summary>
    Private Function FetchSelPrjName_ForOpen() As String
        Dim strFileNamePath As String = ""
        Dim intReturnValue As MsgBoxResult
        Dim objPrjInf As Object
        Dim strFileName As String

        If lsbPrjList.SelectedIndex < 0 Then
            FetchSelPrjName_ForOpen = ""
            Exit Function
        End If

        If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_INVALID) Then
            MsgBox("该项目文件无法正常打开！", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, Me.Text)
            FetchSelPrjName_ForOpen = ""
            Exit Function
        End If

        If CString(lsbPrjList.SelectedItem, "").EndsWith(LIST_INDICATEFLAG_OLDVER) Then
            strFileName = CString(lsbPrjList.SelectedItem, "").Replace(LIST_INDICATEFLAG_OLDVER, ".mdb")
        Else
            strFileName = CString(lsbPrjList.SelectedItem, "") & ".zpg"
        End If

        Dim objCurPrjInf As StructProjectInfo

        ' In open mode the cache entry exists only if the selection handler read this file; items
        ' that failed there already carry the unreadable flag and are stopped above.
        objCurPrjInf = CType(m_cllPrjInf.Item(strFileName), StructProjectInfo)
        Select Case objCurPrjInf.intPrjVersion '版本判断
            Case 1
                Try
                    FetchSelPrjName_ForOpen = ""
                    intReturnValue = MsgBox(USER_INFO_TRAN, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, MSG_TEXTTITLE_TRAN)
                    If intReturnValue = MsgBoxResult.Yes Then
                        ' A non-zero result from CheckCurrentSystemExecute stops the conversion
                        ' before any file is touched.
                        If CheckCurrentSystemExecute(True) <> 0 Then
                            strFileNamePath = ""
                            FetchSelPrjName_ForOpen = ""
                            Exit Function
                        End If

                        Dim strFileNamePathWithoutExt As String

                        Dim strFileNamePathOld As String
                        Dim strBackupPath As String

                        G_MainForm.lblStatus2.Text = "开始对老系统项目文件进行转换，请稍候..."
                        G_MainForm.lblStatus2.Refresh()
                        G_MainForm.m_ProgressBarRaiser = PGBRAISER_TRANSFORMTONEWPRJ
                        Me.Cursor = Cursors.WaitCursor
                        G_MainForm.Cursor = Cursors.WaitCursor

                        objCurPrjInf = CType(m_cllPrjInf.Item(strFileName), StructProjectInfo)
                        strFileNamePathOld = objCurPrjInf.strPrjFileName

                        strFileNamePathWithoutExt = Path.GetFileNameWithoutExtension(strFileNamePathOld)
                        strFileNamePathWithoutExt = Path.Combine(G_RegInfo.strSysDataPath, strFileNamePathWithoutExt)
                        ' The converted file takes the old file's name with .zpg in the data
                        ' folder, e.g. "P01.mdb" becomes "<data path>\P01.zpg".
                        strFileNamePath = Path.ChangeExtension(strFileNamePathWithoutExt, ".zpg")
                        If IO.File.Exists(strFileNamePath) Then
                            intReturnValue = MsgBox(String.Format(USER_QUEST_ISCOVER, strFileNamePath), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, MSG_TEXTTITLE_TRAN)
                            If intReturnValue = MsgBoxResult.No Then
                                strFileNamePath = ""
                                FetchSelPrjName_ForOpen = ""
                                Exit Function
                            End If
                        End If

                        Me.Invalidate()
                        Me.Update()
                        '数据库转换
                        If DataTransform(strFileNamePathOld, strFileNamePath, strFileNamePathOld) Then
                            If strFileNamePathOld <> "" Then
                            End If

                            If IO.File.Exists(strFileNamePath) Then File.Delete(strFileNamePath)
                            strFileNamePath = ""
                            FetchSelPrjName_ForOpen = ""
                            Throw New Exception

                        Else '转换成功，本层次处理
                            '更新相关信息

                            '处理备份数据库 临时处理
                            m_strPrjTransfedFlag = FLAG_OLD_PROJECT
                            FetchSelPrjName_ForOpen = strFileNamePath

                            '删除数据库
                            Dim strOldPrjFileName As String
                            Dim strOldPrjFileNamePath As String
                            Dim strBackupFileNamePath As String

                            strOldPrjFileNamePath = strFileNamePathOld
                            strBackupPath = Path.Combine(G_RegInfo.strSysBackupPath, "PreviousVersion_BAK")
                            If Not Directory.Exists(strBackupPath) Then Directory.CreateDirectory(strBackupPath)
                            strBackupFileNamePath = Path.Combine(strBackupPath, Path.GetFileName(strOldPrjFileNamePath))
                            File.Delete(strBackupFileNamePath)
                            ' After a successful conversion the old .mdb is moved into the
                            ' PreviousVersion_BAK folder under the backup path; a same-named
                            ' backup there is deleted first so the move can go ahead.
                            File.Move(strOldPrjFileNamePath, strBackupFileNamePath)

                            G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
                            Me.Cursor = Cursors.Default
                        End If
                    Else
                        strFileNamePath = ""
                        FetchSelPrjName_ForOpen = ""
                        Exit Function
                    End If
                Catch e2 As Exception
                    FetchSelPrjName_ForOpen = ""
                    MsgBox(USER_INFO_TRANERROR & e2.Message & strFileNamePath, MsgBoxStyle.OKOnly, MSG_TEXTTITLE_TRAN)
                    strFileNamePath = ""
                Finally
                    G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    G_MainForm.Cursor = System.Windows.Forms.Cursors.Default
                End Try

            Case 2
                objCurPrjInf = CType(m_cllPrjInf.Item(strFileName), StructProjectInfo)
                strFileNamePath = objCurPrjInf.strPrjFileName
                ' A .zpg project is opened from its cached path; ChkDueBackUpFile only decides
                ' whether the flag is set.
                If ChkDueBackUpFile(strFileNamePath) Then
                    m_strPrjTransfedFlag = FLAG_OLD_PROJECT
                End If
        End Select

        Return strFileNamePath
    End Function

    ''' <summary>
    ''' Builds a new .zpg from the template matching guidFstSelTEUID, merges every selected project
    ''' into it and makes it the current project; returns 0 on success, 1 on user cancel, -1 on
    ''' error with strErrorMsg filled.
    ''' </summary>
    Private Function MergeSelProjectFiles(ByVal guidFstSelTEUID As Guid, ByRef strErrorMsg As String) As Integer
        Dim strTables As ArrayList
        Dim dsNewPrj As DataSet
        Dim strNewPrjFileName As String
        Dim strMergeTplFileNamePath As String
        Dim frmPrjInfoDlg As frmPrjInfo
        Dim iLoop As Integer
        Dim strPrjFileName As String
        Dim intPrjCount As Integer
        Dim blnAddCommentRow As Boolean
        Dim intReturnValue As DialogResult
        Dim blnGlobalsSet As Boolean = False

        Try
            strErrorMsg = ""
            Me.Cursor = Cursors.WaitCursor
            dsNewPrj = New DataSet

            ' The basic tables are filled from the typed project number and then edited in the
            ' frmPrjInfo dialog; a result other than OK returns 1 with no file created.
            Call AddBasicPrjTables(dsNewPrj, RTrim(txtPrjNo.Text))
            frmPrjInfoDlg = New frmPrjInfo(dsNewPrj)
            intReturnValue = frmPrjInfoDlg.ShowDialog()
            frmPrjInfoDlg.Dispose()
            If intReturnValue = DialogResult.OK Then
                'LoadData
                Me.Cursor = Cursors.WaitCursor
                G_MainForm.Cursor = Cursors.WaitCursor
                G_MainForm.Invalidate()
                G_MainForm.Update()
                Me.Invalidate()
                Me.Update()

                strMergeTplFileNamePath = GetMergePrjNeedTplFile(guidFstSelTEUID)

                If strMergeTplFileNamePath = "" Then
                    strErrorMsg = "没有取到相应模版！"
                    Throw New Exception
                End If

                G_MainForm.lblStatus2.Text = "新建合并项目文件，请稍候..."
                G_MainForm.lblStatus2.Refresh()
                strNewPrjFileName = Path.Combine(G_RegInfo.strSysDataPath, RTrim(txtPrjNo.Text))
                strNewPrjFileName = Path.ChangeExtension(strNewPrjFileName, ".zpg")

                ' Copy does not overwrite, which is why NewPrjValid must already have found no
                ' .zpg with this name.
                File.Copy(strMergeTplFileNamePath, strNewPrjFileName)

                strTables = New ArrayList
                strTables.Add("TemplateInf")
                strTables.Add("TableInf")
                strTables.Add("FieldInf")
                strTables.Add("RowInf")
                strTables.Add("RelationInf")
                strTables.Add("PrintGroupInf")
                ' Loads the template's definition tables into the same DataSet that holds the
                ' basic project tables.
                If GetTableData(strNewPrjFileName, dsNewPrj, strTables) <> 0 Then
                    strErrorMsg = "新建合并项目文件中读取数据发生错误！"
                    Throw New Exception
                End If
                Call AddColumn(strNewPrjFileName)

                'AddTables
                Call AddMorePrjTables(dsNewPrj)
                Call AddData(dsNewPrj)
                Call AddSJ_MarPrjObjectTables(dsNewPrj)
                Call AddReceiptTable(dsNewPrj)
                '清除old辅助科目对应的预置数据 
                Call ClearDataIn_WXHPreDefineTable(dsNewPrj)
                ' NewDB writes the assembled DataSet into the new file; non-zero is treated as
                ' failure.
                If NewDB(strNewPrjFileName, dsNewPrj, False) <> 0 Then
                    strErrorMsg = "向新建合并项目文件中添加表时发生错误！"
                    Throw New Exception
                End If
                dsNewPrj.AcceptChanges()
                ' From here on the new file is the main form's current project; blnGlobalsSet lets
                ' the Catch undo this if a merge step fails.
                G_ProjectFileName = strNewPrjFileName
                blnGlobalsSet = True
                G_DataSet = New DataSet
                ' G_DataSet gets its own copy, because dsNewPrj is disposed in the Finally.
                G_DataSet = dsNewPrj.Copy()
                strTables = Nothing

            Else
                strErrorMsg = ""
                Return 1 'cancel by usr
            End If

            Me.Cursor = Cursors.Default
            G_MainForm.Cursor = Cursors.Default
            ' The answer applies to every project merged below.
            If MsgBox(USER_QUEST_MERGE_ISADDREMROW, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, Me.Text) = MsgBoxResult.Yes Then
                blnAddCommentRow = True
            Else
                blnAddCommentRow = False
            End If

            intPrjCount = 1
            Me.Cursor = Cursors.WaitCursor
            G_MainForm.Cursor = Cursors.WaitCursor
            G_MainForm.m_ProgressBarRaiser = PGBRAISER_PRJMERGE
            Me.Invalidate()
            Me.Update()
            ' Projects are merged in list order; with three selected, the status shows (1/3),
            ' (2/3) and (3/3).
            For Each iLoop In lsbPrjList.SelectedIndices
                G_MainForm.lblStatus2.Text = "正在合并项目" & lsbPrjList.Items.Item(iLoop) & "... (" & intPrjCount & "/" & lsbPrjList.SelectedItems.Count & ")"
                G_MainForm.lblStatus2.Refresh()
                ' Looks the project up by position, relying on FormLoad_Sub having added list
                ' items and cache entries in the same order.
                strPrjFileName = CType(m_cllPrjInf.Item(iLoop + 1), StructProjectInfo).strPrjFileName
                ' A True (non-zero) result from MergeProject counts as failure for that file and
                ' ends the whole merge.
                If MergeProject(strPrjFileName, blnAddCommentRow) Then
                    strErrorMsg = "合并项目文件中发生错误！项目文件名：" & strPrjFileName
                    Throw New Exception
                End If
                intPrjCount = intPrjCount + 1
            Next

            ' Commits everything the merges added so the current project starts with no pending
            ' changes.
            Call G_DataSet.AcceptChanges()
            Return 0

        Catch ex As Exception
            ' The globals are cleared only if this call set them, so a failure before that point
            ' leaves the previously open project as it was.
            If blnGlobalsSet Then
                If Not G_DataSet Is Nothing Then
                    G_DataSet.Dispose()
                    G_DataSet = Nothing
                End If

                G_ProjectFileName = ""
            End If
            ' A message set before a deliberate Throw is kept; otherwise the exception's own
            ' message is reported.
            If strErrorMsg = "" Then strErrorMsg = strErrorMsg + ex.Message
            MergeSelProjectFiles = -1 '发生错误

            ' Removes the partial file; if the failure came before the name was assigned,
            ' File.Exists gets Nothing and returns False. A failed delete is ignored so the -1
            ' result still reaches the caller.
            If File.Exists(strNewPrjFileName) Then
                Try
                    File.Delete(strNewPrjFileName)
                Catch e1 As Exception

                End Try
            End If
        Finally
            If Not dsNewPrj Is Nothing Then
                dsNewPrj.Dispose()
                dsNewPrj = Nothing
            End If
            If Not strTables Is Nothing Then
                strTables.Clear()
                strTables = Nothing
            End If
            Me.Cursor = Cursors.Default
            G_MainForm.Cursor = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Builds "&lt;data path&gt;\&lt;number&gt;.zpg", e.g. "P01" gives "&lt;data path&gt;\P01.zpg",
    ''' and reports whether that file exists.
    ''' </summary>
    Private Function IsPrjFileNameExist(ByVal strNewPrjShortFileName As String) As Boolean
        Dim strPrjFullFileName As String
        Dim strPrjFullFileNameZip As String
        Dim blnIsPrjFileNameExist As Boolean

        strPrjFullFileName = Path.Combine(G_RegInfo.strSysDataPath, strNewPrjShortFileName)
        strPrjFullFileNameZip = Path.ChangeExtension(strPrjFullFileName, ".zpg")

        blnIsPrjFileNameExist = File.Exists(strPrjFullFileNameZip)

        Return blnIsPrjFileNameExist
    End Function

    ''' <summary>
    ''' Reads one project's details into the cache under the given key; on any failure it sets the
    ''' ByRef name to "", which the selection handler treats as unreadable.
    ''' </summary>
    Private Sub AddPrjInfToCollection(ByRef strFileName As String)
        Dim strTables As ArrayList
        Dim dsPrjInf As DataSet
        Dim strFileNamePath As String
        Dim ObjPrjInfo As StructProjectInfo

        Try

            strFileNamePath = Path.Combine(G_RegInfo.strSysDataPath, strFileName)
            dsPrjInf = New DataSet
            strTables = New ArrayList
            ' .zpg files are read as the compressed format through GetTableData; any other name,
            ' in practice .mdb, through GetTableDataNotZip.
            If strFileName.EndsWith(".zpg") Then
                strTables.Add("TemplateInf")
                strTables.Add("INF_ProjectInf")
                If GetTableData(strFileNamePath, dsPrjInf, strTables) <> 0 Then Throw New Exception
                ' A file with no project row or no template row counts as unreadable, the same
                ' rule FormLoad_Sub uses for the merge list.
                If dsPrjInf.Tables("INF_ProjectInf").Rows.Count = 0 OrElse dsPrjInf.Tables("TemplateInf").Rows.Count = 0 Then
                    Throw New Exception
                End If
                ObjPrjInfo.strPrjFileName = strFileNamePath
                ObjPrjInfo.strPrjSubjectNo = RTrim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))
                ObjPrjInfo.strPrjSubjectName = RTrim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
                ObjPrjInfo.strPrjAssetFirm = RTrim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), ""))
                ObjPrjInfo.strPrjFunctionary = RTrim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PIFunctionary"), ""))
                ObjPrjInfo.strPrjPassword = Trim(CString(dsPrjInf.Tables("INF_ProjectInf").Rows(0).Item("PIPassword"), ""))
                ObjPrjInfo.intPrjVersion = 2
                ObjPrjInfo.strPrjUsedTemplate = RTrim(CString(dsPrjInf.Tables("TemplateInf").Rows(0).Item("TEUName"), ""))
                ObjPrjInfo.guidTEUID = CType(dsPrjInf.Tables("TemplateInf").Rows(0).Item("TEUID"), Guid)
                m_cllPrjInf.Add(ObjPrjInfo, strFileName)

            Else

                strTables.Add("TableEnviron")
                If GetTableDataNotZip(strFileNamePath, dsPrjInf, strTables) <> 0 Then Throw New Exception
                If dsPrjInf.Tables("TableEnviron").Rows.Count = 0 Then Throw New Exception
                ObjPrjInfo.strPrjFileName = strFileNamePath
                ' Old files have no project number field, so the file name without extension
                ' stands in for it.
                ObjPrjInfo.strPrjSubjectNo = Path.GetFileNameWithoutExtension(strFileNamePath)
                ObjPrjInfo.strPrjSubjectName = RTrim(CString(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field1"), ""))
                ObjPrjInfo.strPrjAssetFirm = RTrim(CString(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field8"), ""))
                ObjPrjInfo.strPrjFunctionary = RTrim(CString(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field9"), ""))
                ObjPrjInfo.strPrjPassword = ""
                ObjPrjInfo.intPrjVersion = 1
                ' Field12 picks one of four fixed template names: 1, 2 and 3 each have their own,
                ' and any other value, including a missing one read as 0, gets the last.
                If CInteger(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 1 Then
                    ObjPrjInfo.strPrjUsedTemplate = "新会计制度"
                ElseIf CInteger(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 2 Then
                    ObjPrjInfo.strPrjUsedTemplate = "新准则会计制度"
                ElseIf CInteger(dsPrjInf.Tables("TableEnviron").Rows(0).Item("Field12"), 0) = 3 Then
                    ObjPrjInfo.strPrjUsedTemplate = "新准则中评协格式"
                Else
                    ObjPrjInfo.strPrjUsedTemplate = "标准会计制度"
                End If

                m_cllPrjInf.Add(ObjPrjInfo, strFileName)

            End If

        Catch e2 As Exception
            strFileName = ""
        Finally
            If Not dsPrjInf Is Nothing Then
                dsPrjInf.Dispose()
                dsPrjInf = Nothing
            End If
            If Not strTables Is Nothing Then
                strTables.Clear()
                strTables = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Marks for deletion every row of each table that TableInf lists with TBType 2 and
    ''' TBPreDefineWXHkm 1, before the new file is written.
    ''' </summary>
    Private Sub ClearDataIn_WXHPreDefineTable(ByRef dsNewPrj As DataSet)
        Dim dvTableInf As DataView
        Dim drvTableInf As DataRowView
        Dim dtCurTable As DataTable
        Dim i As Integer

        dvTableInf = New DataView(dsNewPrj.Tables("TableInf"))
        With dvTableInf
            ' The filter text comes out as "TBType=2 AND TBPreDefineWXHkm=1".
            .RowFilter = String.Format("{0}={1} AND {2}={3}", "TBType", 2, "TBPreDefineWXHkm", 1)
        End With
        '对表打补丁
        For Each drvTableInf In dvTableInf
            ' TableInf names tables with trailing padding, so RTrim is needed to find them in the
            ' DataSet; a name with no such table is skipped.
            dtCurTable = dsNewPrj.Tables(RTrim(drvTableInf("TBUName")))
            If dtCurTable Is Nothing = False Then
                If dtCurTable.Rows.Count > 0 Then
                    ' Going from last to first keeps the indices valid, since Delete removes rows
                    ' that were only added outright instead of marking them.
                    For i = dtCurTable.Rows.Count - 1 To 0 Step -1
                        dtCurTable.Rows(i).Delete() '注： 实际还没有从数据集中删除
                    Next
                End If
            End If
            dtCurTable = Nothing
        Next
        drvTableInf = Nothing
        dvTableInf.Dispose()
        dvTableInf = Nothing

    End Sub

    Private Sub gbxOpenPrjList_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbxOpenPrjList.Enter

    End Sub

End Class
