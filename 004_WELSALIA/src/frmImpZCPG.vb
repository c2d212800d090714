''' <summary>
''' Lets the user pick a folder of .mdb project databases and import one of them. Setting the folder
''' path, at load or through the browse button, triggers LoadGzdgData, which lists only the
''' databases whose account matches a row of the TE_GZDG_ZCPG table for the current template.
''' Selecting a list entry reads that database's project and account details into the text fields,
''' and enables OK only when both are present. OK passes the chosen file to ImportDataFromGZDG, and
''' the m_bClose flag lets the form block its next close after a failed import.
''' </summary>
Public Class frmImpZCPG
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "
    Private Const MESSAGE_SELPATH As String = "请选择工作底稿项目文件所在路径。"
    Private Const MESSAGE_CURRENTPATH As String = "当前使用路径："
    Private Const MESSAGE_SUCCESS As String = "导入工作底稿项目数据成功！"
    Private Const MESSAGE_FAILED As String = "导入工作底稿项目数据失败！"
    Private Const MESSAGE_CANCEL As String = "用户取消了数据导入！"

    ''' <summary>
    ''' Decides whether the next Closing event is allowed; btnOk_Click sets it False after an import
    ''' that did not return 0, and frmImpZCPG_Closing resets it to True after each check, so only
    ''' one close attempt is blocked.
    ''' </summary>
    Private m_bClose As Boolean

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub
#End Region

    Private Sub frmImpZCPG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' LoadData fills the path box from G_RegInfo; when that changes the text, TextChanged
        ' fires and the project list is built before the form is shown. m_bClose is set afterwards
        ' so the form starts out closable.
        LoadData()
        m_bClose = True
    End Sub

    Private Sub btnBrowse_Prj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse_Prj.Click
        Try
            Dim frmFolderDlg As New System.Windows.Forms.FolderBrowserDialog
            ' A typed path is trimmed and used as the starting folder; an empty box falls back to
            ' the process's current directory.
            If txtGZDGDataPath.Text <> "" Then
                frmFolderDlg.SelectedPath = Trim(txtGZDGDataPath.Text)
            Else
                frmFolderDlg.SelectedPath = Environment.CurrentDirectory
            End If
            frmFolderDlg.Description = MESSAGE_SELPATH & vbCrLf & MESSAGE_CURRENTPATH & frmFolderDlg.SelectedPath
            ' Only OK writes the path back, and that assignment fires txtGzdgDataPath_TextChanged,
            ' which rebuilds the list; Cancel leaves everything as it was.
            If frmFolderDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtGZDGDataPath.Text = frmFolderDlg.SelectedPath
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGzdgDataPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles txtGZDGDataPath.TextChanged
        ' A path change makes the shown project details stale, so they are cleared before
        ' LoadGzdgData repopulates the list.
        txtPI_SubjectNo.Text = ""
        txtPI_SubjectName.Text = ""
        txtPI_AssetFirm.Text = ""
        txtPI_Functionary.Text = ""

        lblTemplateInf.Text = ""
        LoadGzdgData()
    End Sub

    Private Sub lstPrjList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles lstPrjList.SelectedIndexChanged
        Dim arlTableNames As ArrayList
        Dim DS As DataSet
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Forcing a repaint makes the wait cursor and the cleared fields visible before the
            ' database read blocks the UI thread.
            Me.Invalidate()
            Me.Update()

            txtPI_SubjectNo.Text = ""
            txtPI_SubjectName.Text = ""
            txtPI_AssetFirm.Text = ""
            txtPI_Functionary.Text = ""
            lblTemplateInf.Text = ""
            DS = New DataSet
            arlTableNames = New ArrayList
            Dim strDBFullName As String
            ' The list holds bare file names, so the full path is rebuilt from the folder box.
            strDBFullName = IO.Path.Combine(txtGZDGDataPath.Text, lstPrjList.SelectedItem)
            arlTableNames.Add("AccountInf")
            arlTableNames.Add("INF_ProjectInf")
            ' A nonzero result from GetTablesData and an empty table are both routed to the Catch
            ' by throwing, which shows the problem-data label and disables OK; OK is enabled only
            ' after both first rows are read.
            If GetTablesData(strDBFullName, DS, arlTableNames, Nothing) <> 0 Then
                Throw New Exception
            Else
                If DS.Tables("INF_ProjectInf").Rows.Count = 0 OrElse DS.Tables("AccountInf").Rows.Count = 0 Then
                    Throw New Exception
                Else
                    ' Only the first row of each table is used, and trailing blanks are trimmed
                    ' for display.
                    txtPI_SubjectNo.Text = RTrim(CString(DS.Tables("INF_ProjectInf").Rows(0).Item("PISubjectNo"), ""))
                    txtPI_SubjectName.Text = RTrim(CString(DS.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
                    txtPI_AssetFirm.Text = RTrim(CString(DS.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), ""))
                    txtPI_Functionary.Text = RTrim(CString(DS.Tables("INF_ProjectInf").Rows(0).Item("PIFunctionary"), ""))

                    lblTemplateInf.Text = RTrim(CString(DS.Tables("AccountInf").Rows(0).Item("AccountName"), ""))
                    btnOk.Enabled = True
                End If
            End If
        Catch ex As Exception
            txtPI_SubjectNo.Text = ""
            txtPI_SubjectName.Text = ""
            txtPI_AssetFirm.Text = ""
            txtPI_Functionary.Text = ""
            lblTemplateInf.Text = "没有数据或问题数据！"
            btnOk.Enabled = False
        Finally
            ' Cleanup runs on both paths, so the cursor is restored even when reading fails.
            If Not arlTableNames Is Nothing Then
                arlTableNames.Clear()
                arlTableNames = Nothing
            End If
            If Not DS Is Nothing Then
                DS.Dispose()
                DS = Nothing
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim lngRes As Integer
        Dim strPrjPath As String
        Me.Cursor = Cursors.WaitCursor
        strPrjPath = IO.Path.Combine(txtGZDGDataPath.Text, lstPrjList.SelectedItem)
        lngRes = ImportDataFromGZDG(strPrjPath)
        ' A result of 0 reports success and lets the form close; 1 blocks the close without a
        ' message; any other value shows the failure message and also blocks the close.
        If lngRes = 0 Then
            MessageBox.Show(Me, MESSAGE_SUCCESS, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            m_bClose = True
        ElseIf lngRes = 1 Then
            m_bClose = False
        Else
            MessageBox.Show(Me, MESSAGE_FAILED, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            m_bClose = False
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub frmImpZCPG_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) _
                    Handles MyBase.Closing
        ' Cancels this close only when an import has just failed; resetting the flag means the
        ' user's next close goes through.
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub

    Private Sub LoadData()
        ' Without IEPrj.mdb in the run path the path box is not set here, so this method triggers
        ' no TextChanged and no list is built.
        If Not IO.File.Exists(IO.Path.Combine(G_RegInfo.strIESysRunPath, "IEPrj.mdb")) Then
            MessageBox.Show("未能找到工作底稿和资产评估的关联数据库！", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        txtGZDGDataPath.Text = G_RegInfo.strGZDGDataPath
    End Sub

    Private Sub LoadGzdgData()
        Dim strDBFullNameZCPG As String
        Dim DS As DataSet
        Dim arlTableNames As ArrayList
        Dim strPrjFileNames() As String
        Dim drTemplate() As DataRow
        Try
            DS = New DataSet
            arlTableNames = New ArrayList
            arlTableNames.Add("TE_GZDG_ZCPG")
            lstPrjList.Items.Clear()
            btnOk.Enabled = False

            strDBFullNameZCPG = IO.Path.Combine(G_RegInfo.strIESysRunPath, "IEPrj.mdb")
            ' The TE_GZDG_ZCPG mapping table is read once for all files; any nonzero result ends
            ' the load with an empty list, and Finally keeps OK disabled.
            If GetTablesData(strDBFullNameZCPG, DS, arlTableNames, Nothing) Then
                Exit Sub
            End If

            ' An empty or missing folder makes GetFiles throw, so the Catch shows the message
            ' instead of listing. Sorting orders entries by full path, e.g. b.mdb and a.mdb are
            ' listed as a.mdb, b.mdb.
            strPrjFileNames = IO.Directory.GetFiles(txtGZDGDataPath.Text, "*.mdb")
            Array.Sort(strPrjFileNames)
            arlTableNames.Clear()
            arlTableNames.Add("AccountInf")
            For Each strDbFullName As String In strPrjFileNames
                ' Each file is read into the same DataSet that holds TE_GZDG_ZCPG. A file is
                ' listed only if the mapping table has a row pairing its first AccountUID with the
                ' TEUID of the first TemplateInf row in G_DataSet; files that fail to read or have
                ' no account row are skipped.
                If GetTablesData(strDbFullName, DS, arlTableNames, Nothing) = 0 Then
                    If DS.Tables("AccountInf").Rows.Count > 0 Then
                        drTemplate = DS.Tables("TE_GZDG_ZCPG").Select(String.Format("{0}='{1}' and {2}='{3}'", _
                                                "AccountUID", DS.Tables("AccountInf").Rows(0).Item("AccountUID"), _
                                                "TEUID", _
                                                G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUID")))
                        If drTemplate.Length > 0 Then
                            lstPrjList.Items.Add(IO.Path.GetFileName(strDbFullName))
                        End If
                    End If
                    ' AccountInf is dropped after each readable file, so the next file's lookup
                    ' uses its own rows, while TE_GZDG_ZCPG stays for reuse.
                    DS.Tables.Remove("AccountInf")
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Selecting the first entry fires lstPrjList_SelectedIndexChanged, which checks that
            ' file and decides whether OK is enabled.
            If lstPrjList.Items.Count > 0 Then
                lstPrjList.SelectedIndex = 0
            Else
                btnOk.Enabled = False
            End If
            If Not DS Is Nothing Then
                DS.Dispose()
                DS = Nothing
            End If
            drTemplate = Nothing
            arlTableNames = Nothing
        End Try
    End Sub

End Class
