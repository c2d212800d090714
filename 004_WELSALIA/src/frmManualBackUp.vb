' Backs up project data files or restores them from backup files, with the mode chosen by the
' caption string given to the constructor. On load, the form sets the mode, the OK button text and
' the two folders from G_RegInfo, then fills the project list. In backup mode the list holds .zpg
' files from the data folder; in restore mode it holds .zpb files from the backup folder. Picking
' a folder rewrites the path boxes, whose TextChanged handler refills the list, and selecting an
' entry shows its project details in a second list. OK passes every selected name with both paths
' to ManualBKPrj or ReBackPrj.
Imports System.IO

Public Class frmManualBackUp

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    ''' <summary>
    ''' Only this constructor sets m_strFormName, and Load picks the mode by matching it against
    ''' PROJECT_BACKUP or PROJECT_REBACK, so the parameterless constructor leaves the form in
    ''' neither mode.
    ''' </summary>
    Public Sub New(ByVal strFormName As String)
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()
        '在 InitializeComponent() 调用之后添加任何初始化
        m_strFormName = strFormName
    End Sub

    '常数定义窗体

    '取得项目和保存项目用的字符串
    Private Const PROJECT_BACKUP As String = "数据备份"
    Private Const PROJECT_REBACK As String = "数据恢复"

    '选择文件夹的标题
    Private Const TEXT_PROJECT_DATA_PATH As String = "请选择项目文件的路径"
    Private Const TEXT_PROJECT_BACK_PATH As String = "请选择备份文件的路径"

    '定义窗体类型
    Private Const FORM_TYPE_BACKUP = 1
    ''' <summary>
    ''' Stored in m_intFormType; its default of 0 matches neither constant, and PrjNameLoad and
    ''' PrjInfoDisplay then do nothing.
    ''' </summary>
    Private Const FORM_TYPE_REBACK = 2

    '显示在条目后用于指示的字符串
    Private Const LIST_INDICATEFLAG_OLDVER As String = " （老版本数据）"
    Private Const LIST_INDICATEFLAG_INVALID As String = " （问题数据）"

    '定义项目备份表数据的类型
    Private Const PRJBK_XMLDATATYPE_PRJINFO = 0

    '变量定义

    '定义窗体类型
    Private m_intFormType As Integer

    '定义窗体显示字符串
    Private m_strFormName As String

    '项目数据路径字符串
    Private m_strPrjDataPth As String

    '项目备份路径字符串
    Private m_strPrjBKPth As String

    Private Sub frmManualBackUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            '改变窗口上显示的数据名称
            Me.Text = m_strFormName
            ' A caption matching neither constant leaves m_intFormType at 0 and the OK button text
            ' as designed.
            If m_strFormName = PROJECT_BACKUP Then
                '如果是数据备份的窗体
                m_intFormType = FORM_TYPE_BACKUP
                '将btnOK的名称置成"数据备份"
                btnOk.Text = "备份(&B)"
            ElseIf m_strFormName = PROJECT_REBACK Then
                '如果是数据恢复的窗体
                m_intFormType = FORM_TYPE_REBACK
                '将btnOK的名称置成"数据恢复"
                btnOk.Text = "恢复(&R)"
            End If

            '初始化数据格式（项目数据路径和备份路径）
            m_strPrjDataPth = G_RegInfo.strSysDataPath & "\"
            ' A trailing backslash is added here; the text boxes always end in one, while the
            ' fields may lack it after a folder pick in btn_Click.
            m_strPrjBKPth = G_RegInfo.strSysBackupPath & "\"

            '初始化窗体控件
            With Me
                ' Assigning a different text raises txtBackUpPath_TextChanged, which already
                ' reloads the list; the explicit PrjNameLoad below still runs when the text is
                ' unchanged.
                txtDataPath.Text = m_strPrjDataPth
                txtBackUpPath.Text = m_strPrjBKPth
                ' Paths can change only through the browse buttons, which keeps the fields and the
                ' boxes in step.
                txtDataPath.ReadOnly = True
                txtBackUpPath.ReadOnly = True
            End With

            '预读取数据文件并显示信息
            PrjNameLoad()

        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Both browse buttons share this handler and are told apart by control Name, so a renamed
    ''' button would match no case.
    ''' </summary>
    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackUpPath.Click, btnDataBrowse.Click

        Dim cmdBtn As Button
        Try
            Using objFolders As New FolderBrowserDialog
            cmdBtn = CType(sender, Button)
            Select Case cmdBtn.Name

                Case "btnDataBrowse"
                    ' Opens the dialog at the path chosen last time (or loaded from G_RegInfo),
                    ' falling back to the working directory only when the field is empty.
                    If m_strPrjDataPth <> "" Then
                        '如果上一次读取的路径为空，则不一致设定初值。
                        objFolders.SelectedPath = m_strPrjDataPth
                    Else
                        '在上一次为空之后，再点该按钮的场合，将目标文件夹设为缺省的路径。
                        objFolders.SelectedPath = Environment.CurrentDirectory
                    End If
                    '设置对话框的说明。
                    objFolders.Description = TEXT_PROJECT_DATA_PATH
                    '显示该对话框。
                    If objFolders.ShowDialog = DialogResult.OK Then
                        '若点击确定按钮后，读取路径，并将显示值等都赋于txtPath文本框。
                        m_strPrjDataPth = objFolders.SelectedPath
                    End If

                Case "btnBackUpPath"

                    If m_strPrjBKPth <> "" Then
                        '如果上一次读取的路径为空，则不一致设定初值。
                        objFolders.SelectedPath = m_strPrjBKPth
                    Else
                        '在上一次为空之后，再点该按钮的场合，将目标文件夹设为缺省的路径。
                        objFolders.SelectedPath = Environment.CurrentDirectory
                    End If
                    '设置对话框的说明。
                    objFolders.Description = TEXT_PROJECT_BACK_PATH
                    '显示该对话框。
                    If objFolders.ShowDialog = DialogResult.OK Then
                        '若点击确定按钮后，读取路径，并将显示值等都赋于txtPath文本框。
                        m_strPrjBKPth = objFolders.SelectedPath
                    End If

            End Select
            End Using

            '现在处理末尾带"\"的路径
            '如果不带"\",则补上。
            If m_strPrjDataPth.EndsWith("\") = False Then
                ' Both boxes are refreshed whichever button was pressed. Example: picking D:\Data
                ' stores D:\Data in the field and shows D:\Data\ in the box, and the changed text
                ' triggers a reload from the new folder. A cancelled dialog leaves the text equal,
                ' so nothing reloads.
                txtDataPath.Text = m_strPrjDataPth & "\"
            Else
                txtDataPath.Text = m_strPrjDataPth
            End If

            If m_strPrjBKPth.EndsWith("\") = False Then
                txtBackUpPath.Text = m_strPrjBKPth & "\"
            Else
                txtBackUpPath.Text = m_strPrjBKPth
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim i As Integer

        ' With no item selected, SelectedItem is Nothing, which VB string comparison treats as
        ' equal to an empty string, so this check catches that case too.
        If lstPrjName.SelectedItem = "" Then
            MessageBox.Show("请选择数据备份文件", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        ' Branches on the caption string rather than on m_intFormType; the paths passed on come
        ' from the text boxes and so always end in a backslash.
        Select Case m_strFormName
            Case PROJECT_BACKUP
                ' Each selected entry is a base file name without extension, handled one at a time
                ' in selection order.
                For i = 0 To lstPrjName.SelectedItems.Count - 1
                    ManualBKPrj(txtDataPath.Text, txtBackUpPath.Text, lstPrjName.SelectedItems(i))
                Next

            Case PROJECT_REBACK

                For i = 0 To lstPrjName.SelectedItems.Count - 1
                    ReBackPrj(txtDataPath.Text, txtBackUpPath.Text, lstPrjName.SelectedItems(i))
                Next

        End Select

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub lstPrjName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPrjName.SelectedIndexChanged
        ' Clearing the list during a reload can leave no selection, and that case is ignored here.
        If lstPrjName.SelectedItem Is Nothing Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        PrjInfoDisplay()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Handles both path boxes: any change in either discards the shown names and details and
    ''' rebuilds the list from the fields, not from the box text.
    ''' </summary>
    Private Sub txtBackUpPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDataPath.TextChanged, txtBackUpPath.TextChanged
        '信息表数清空
        lstPrjName.Items.Clear()
        lsbPrjInfo.Items.Clear()

        '装载项目文件名
        PrjNameLoad()
    End Sub

    Private Sub PrjNameLoad()

        Dim astrFileList As String()
        Dim strFileName As String


        Try

            Dim alistTableName As New ArrayList
            alistTableName.Add("INF_ProjectInf")

            '清空下拉菜单
            lstPrjName.Items.Clear()

            ' Backup mode lists *.zpg files from the data folder and restore mode lists *.zpb
            ' files from the backup folder; any other mode leaves the list empty.
            Select Case m_intFormType
                Case FORM_TYPE_BACKUP
                    astrFileList = IO.Directory.GetFiles(m_strPrjDataPth, "*.zpg")
                    For Each strFileName In astrFileList
                        ' Skips the file whose base name equals that of G_ProjectFileName, using a
                        ' case-sensitive comparison. Entries are stored without extension, which
                        ' GetPrjData and GetBkPrjInfo add back.
                        If System.IO.Path.GetFileNameWithoutExtension(strFileName).Equals(System.IO.Path.GetFileNameWithoutExtension(G_ProjectFileName)) = False Then
                            lstPrjName.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strFileName))
                        End If
                    Next
                Case FORM_TYPE_REBACK
                    astrFileList = IO.Directory.GetFiles(m_strPrjBKPth, "*.zpb")
                    For Each strFileName In astrFileList
                        If System.IO.Path.GetFileNameWithoutExtension(strFileName).Equals(System.IO.Path.GetFileNameWithoutExtension(G_ProjectFileName)) = False Then
                            lstPrjName.Items.Add(System.IO.Path.GetFileNameWithoutExtension(strFileName))
                        End If

                    Next
            End Select

            '如果有项目信息，则默认显示第一个项目的内容。
            If lstPrjName.Items.Count > 0 Then
                ' Selecting the first entry raises SelectedIndexChanged, so its details appear
                ' without a click.
                lstPrjName.SelectedIndex = 0
            End If

        Catch exp As System.Exception

            ' A missing or unreadable folder makes GetFiles throw and ends here, leaving the list
            ' empty.
            Console.WriteLine("函数PrjNameLoad出错！！")

        End Try
    End Sub

    ''' <summary>
    ''' Returns six display lines for one backup file, or Nothing when reading fails or the file
    ''' lacks exactly one project-info row; each failure path shows its own message.
    ''' </summary>
    Private Function GetBkPrjInfo(ByVal strBackPath As String, ByVal strPrj As String) As String()

        Dim strInfoText As String()

        Try

            Dim strBkFile As String
            Dim dtTable As New DataTable
            Dim dvDataView As DataView
            Dim objXmlData As Object
            Dim dsTable As DataSet

            strBkFile = IO.Path.Combine(strBackPath, strPrj & ".zpb")

            '从数据文件取得数据
            If GetOneTableData(strBkFile, dtTable, strPrj) <> 0 Then
                Throw New Exception
            End If

            dvDataView = New DataView(dtTable)
            ' Keeps only rows whose BKXMLDataType is 0, the project-info type; a file with zero or
            ' two such rows falls to the else branch.
            dvDataView.RowFilter = "BKXMLDataType= " & PRJBK_XMLDATATYPE_PRJINFO

            If dvDataView.Count = 1 Then
                ReDim strInfoText(5)
                dsTable = New DataSet
                objXmlData = dvDataView(0).Item("BKXMLData")
                strInfoText(0) = "备份日期：" & dvDataView(0).Item("BKMarkDescribe")

                ' The project-info row holds compressed XML whose first table's first row supplies
                ' the five fields; an empty row set makes Rows(0) throw into the catch.
                dsTable = XmlUnziptoDataSet(objXmlData)
                If dsTable.Tables.Count > 0 Then
                    strInfoText(1) = "资产占有单位：" & dsTable.Tables(0).Rows(0).Item("PIAssetFirm")
                    strInfoText(2) = "委托方：" & dsTable.Tables(0).Rows(0).Item("PIClient")
                    strInfoText(3) = "项目负责人：" & dsTable.Tables(0).Rows(0).Item("PIFunctionary")
                    strInfoText(4) = "签字注册资产评估师：" & dsTable.Tables(0).Rows(0).Item("PIEvaluater")
                    strInfoText(5) = "评估基准日：" & dsTable.Tables(0).Rows(0).Item("PIBenchmark")
                Else
                    Throw New Exception
                End If


            Else

                MessageBox.Show("无项目信息", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' strInfoText has not been assigned on this path, so the function returns Nothing.
                Exit Function

            End If


        Catch exp As System.Exception
            MessageBox.Show("取得备份文件信息出错", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            strInfoText = Nothing
        End Try

        Return strInfoText

    End Function


    ''' <summary>
    ''' Reads TemplateInf and INF_ProjectInf from the .zpg file and returns six lines, the first
    ''' joining template name and version. Any failure, including a missing row, shows a message,
    ''' and Exit Function returns Nothing.
    ''' </summary>
    Private Function GetPrjData(ByVal strDataPath As String, ByVal strPrj As String) As String()

        Try

            Dim dsTable As New DataSet
            Dim alistTableName As New ArrayList
            Dim strPrjInfo As String()

            ReDim strPrjInfo(5)
            alistTableName.Add("TemplateInf")
            alistTableName.Add("INF_ProjectInf")

            If GetTableData(IO.Path.Combine(strDataPath, strPrj & ".zpg"), dsTable, alistTableName) <> 0 Then
                Throw New Exception
            End If

            strPrjInfo(0) = "模版信息：" & dsTable.Tables("TemplateInf").Rows(0).Item("TEUName") & dsTable.Tables("TemplateInf").Rows(0).Item("TEVersion")
            strPrjInfo(1) = "资产占有单位：" & dsTable.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm")
            strPrjInfo(2) = "委托方：" & dsTable.Tables("INF_ProjectInf").Rows(0).Item("PIClient")
            strPrjInfo(3) = "项目负责人：" & dsTable.Tables("INF_ProjectInf").Rows(0).Item("PIFunctionary")
            strPrjInfo(4) = "签字注册资产评估师：" & dsTable.Tables("INF_ProjectInf").Rows(0).Item("PIEvaluater")
            strPrjInfo(5) = "评估基准日：" & dsTable.Tables("INF_ProjectInf").Rows(0).Item("PIBenchmark")

            Return strPrjInfo
        Catch exp As Exception
            MessageBox.Show("无项目信息", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Function
        End Try


    End Function

    ''' <summary>
    ''' Fills lsbPrjInfo for the selected entry, from the project file in backup mode or the backup
    ''' file in restore mode; a Nothing result leaves the list cleared.
    ''' </summary>
    Private Sub PrjInfoDisplay()


        Try

            Dim strPrjInfo As String()
            Dim strBKPrjInfo As String()
            Dim strTextInfo As String
            Dim strTextBKInfo As String

            '首先清空信息列表
            lsbPrjInfo.Items.Clear()

            Select Case m_intFormType
                Case FORM_TYPE_BACKUP
                    '得到单个项目的备份数据
                    strPrjInfo = GetPrjData(m_strPrjDataPth, lstPrjName.SelectedItem)
                    If strPrjInfo IsNot Nothing Then
                        For Each strTextInfo In strPrjInfo
                            lsbPrjInfo.Items.Add(strTextInfo)
                        Next
                    End If


                Case FORM_TYPE_REBACK

                    '得到单个项目的备份数据
                    strBKPrjInfo = GetBkPrjInfo(m_strPrjBKPth, lstPrjName.SelectedItem)

                    If strBKPrjInfo IsNot Nothing Then
                        For Each strTextBKInfo In strBKPrjInfo
                            lsbPrjInfo.Items.Add(strTextBKInfo)
                        Next
                    End If

            End Select

            ' 单击列表后不能防止onclick事件
            lsbPrjInfo.Enabled = False

        Catch exp As System.Exception
            ' Errors are only written to the console, and the info list keeps whatever lines were
            ' added before the failure.
            Console.WriteLine("数据恢复的文件预读取出错：lstPrjName_SelectedIndexChanged")

        End Try

    End Sub

End Class
