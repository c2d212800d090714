' Keeps a list of files attached to the current project. The code copies chosen files into a
' per-project folder under the system data path, lists them in a four-column grid, opens them with
' the shell and deletes them. The grid and m_dtAttach mirror each other. Load fills the grid from
' table ATT_AttachManager while blnCell is False. After that, every cell change is copied into the
' table by cfgAttach_CellChanged, which finds the data row with Rows.Find using the grid row
' index. For that lookup to work, the number in column 0 must always equal its grid row index. The
' table goes back to the project file on close or through SaveData.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid

Public Class frmAttach
    Inherits FrmMDIChild


    ''' <summary>
    ''' Button ids given to AddMenuBtn and received back as intClick in frmAttach_Button_Click.
    ''' </summary>
    Private Const BTN_ADD As Integer = 1 '添加
    Private Const BTN_OPEN As Integer = 2 '打开
    Private Const BTN_DEL As Integer = 3 '删除

    Private Const DEL_NUM As Integer = 0

    ''' <summary>
    ''' Column selectors used in cfgAttach_CellChanged. They have the same values as the GRID_*
    ''' indexes of the same columns.
    ''' </summary>
    Private Const ADD_NAME As Integer = 1
    Private Const ADD_DATE As Integer = 2
    Private Const ADD_DESCRIBE As Integer = 3

    ''' <summary>
    ''' Grid column indexes. Row 0 is the header, so data rows start at index 1.
    ''' </summary>
    Private Const GRID_NO As Integer = 0
    Private Const GRID_NAME As Integer = 1
    Private Const GRID_DATE As Integer = 2
    Private Const GRID_DESCRIBE As Integer = 3


    Private Const MESSENGE_TITLE_ERROR As String = "错误"
    Private Const MESSENGE_TITLE_CULE As String = "提示"
    Private Const ERROR_MESSENGE_1 As String = "对不起，您要打开的文件不存在！"
    Private Const ERROR_MESSENGE_2 As String = "对不起，您没有可以打开的文件！"
    Private Const ERROR_MESSENGE_3 As String = "对不起，您没有可以删除的记录！"


    ''' <summary>
    ''' Form width taken at load. The four columns get 5, 25, 15 and 54 percent of it, so a width of
    ''' 800 gives 40, 200, 120 and 432.
    ''' </summary>
    Private m_AttitWidth As Integer
    Private m_dtAttach As DataTable
    ''' <summary>
    ''' Scratch row shared by cfgAttach_CellChanged and the delete branch, which reassign it before
    ''' each use.
    ''' </summary>
    Private m_drAttach As DataRow

    Private dv As DataView
    Private drv As DataRowView

    ''' <summary>
    ''' Full path of the last file picked in the add dialog, the source of the copy.
    ''' </summary>
    Private strFileNamePath As String
    ''' <summary>
    ''' Starts as the Attach folder under the system data path. Load then appends the project name,
    ''' so each project has its own folder.
    ''' </summary>
    Private strFileSavePath As String = System.IO.Path.Combine(G_RegInfo.strSysDataPath, "Attach")
    ''' <summary>
    ''' Stays False while Load fills the grid, so those writes are not copied back into the table
    ''' they came from.
    ''' </summary>
    Private blnCell As Boolean = False

    Public Sub New()
        MyBase.New()
        HeadName = "附件管理器"
        InitializeComponent()
    End Sub

    Private Sub frmAttach_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_dtAttach = New DataTable
        m_AttitWidth = Me.Width

        With cfgAttach

            Call Initialize(cfgAttach, 1, 4, 1, 1, 30, 0)
            Call SetColData(cfgAttach, GRID_NO, "序号", m_AttitWidth * 5 / 100, CELL_NUMBER, "", "", False, True, False)
            Call SetColData(cfgAttach, GRID_NAME, "附件名称", m_AttitWidth * 25 / 100, CELL_OBJECT, "", "", False, False, False)
            Call SetColData(cfgAttach, GRID_DATE, "附件日期", m_AttitWidth * 15 / 100, CELL_DATE, "", "", False, False, False)
            Call SetColData(cfgAttach, GRID_DESCRIBE, "说明", m_AttitWidth * 54 / 100, CELL_TEXTSTRING, "", "", False, False, False)

            ' Only the description column is left editable. Number, name and date change only
            ' through the buttons and double-click.
            .Cols(GRID_NO).AllowEditing = False
            .Cols(GRID_NO).TextAlign = TextAlignEnum.CenterCenter
            .Cols(GRID_NAME).AllowEditing = False
            .Cols(GRID_DATE).AllowEditing = False
        End With

        Call FormInit()

        ' If the load returns anything but 0, the grid keeps only its header row and the table
        ' stays empty.
        If GetOneTableData(G_ProjectFileName, m_dtAttach, "ATT_AttachManager") = 0 Then
            dv = New DataView(m_dtAttach)    '新建数据视图
            dv.Sort = "ATTRowNo"              '定义排序字段

            ' One header row plus one row per record.
            cfgAttach.Rows.Count = dv.Count() + 1
            For Each drv In dv
                ' Each record is placed at the grid row equal to its ATTRowNo, so stored numbers
                ' must run from 1 to Count with no gaps. RTrim turns the number into text for the
                ' cell.
                cfgAttach(CInteger(drv("ATTRowNo"), 0), GRID_NO) = RTrim(CInteger(drv("ATTRowNo"), 0))
                cfgAttach(CInteger(drv("ATTRowNo"), 0), GRID_NAME) = RTrim(CString(drv("ATTName"), ""))
                cfgAttach(CInteger(drv("ATTRowNo"), 0), GRID_DATE) = RTrim(CString(drv("ATTDate"), ""))
                cfgAttach(CInteger(drv("ATTRowNo"), 0), GRID_DESCRIBE) = RTrim(CString(drv("ATTDescribe"), ""))
            Next

        End If

        cfgAttach.SelectionMode = SelectionModeEnum.ListBox
        ' Set only after filling, so later edits and button actions reach m_dtAttach.
        blnCell = True
        ' Takes the project file name without its folder and without its last four characters. For
        ' example, C:\p\abc.prj gives the start index 5 and the length 12-4-5=3, which is "abc",
        ' so files go to ...\Attach\abc.
        strFileSavePath = System.IO.Path.Combine(strFileSavePath, G_ProjectFileName.Substring(G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1, G_ProjectFileName.Length - G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) - 5))

    End Sub
    Private Sub FormInit()

        AddMenuBtn("添加", True, BTN_ADD)
        AddMenuBtn("打开", True, BTN_OPEN)
        AddMenuBtn("删除", True, BTN_DEL)

    End Sub
    Private Sub frmAttach_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim rngSelection As C1.Win.C1FlexGrid.CellRange

        With cfgAttach
            ' Selecting cell 0,0 and then the old range moves the grid off the current cell. This
            ' ends an edit still open in the description column, so CellChanged stores it before
            ' the table is saved.
            rngSelection = .Selection
            .Select(0, 0, 0, 0, False)
            .Select(rngSelection, True)
        End With
        ' Uses the same name the table was read under by GetOneTableData.
        m_dtAttach.TableName = "ATT_AttachManager"
        SavePrj(G_ProjectFileName, m_dtAttach)
    End Sub

    Private Sub frmAttach_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        Dim sFileName As String
        ' This local copy shadows the field. Combining the added file name into it changes
        ' only this call, not the project folder kept for later clicks.
        Dim strFileSavePath As String = Me.strFileSavePath
        Dim intIndex As Integer = 0
        Dim intCount As Integer = 0
        ' Never changes from False. So "blnExit = X" below holds when X is False, and "blnExit <>
        ' X" holds when X is True.
        Dim blnExit As Boolean = False
        Dim blnCopy As Boolean = False
        ' Date only, so the date column gets midnight of today.
        Dim dtNow As Date = Now.Date
        Dim odlg As New OpenFileDialog
        Dim fsSourceFile As IO.Stream

        Try
            Select Case intClick
                Case BTN_ADD

                    ' Creates the project's attachment folder when it does not exist yet.
                    If blnExit = IO.Directory.Exists(strFileSavePath) Then
                        IO.Directory.CreateDirectory(strFileSavePath)
                    End If

                    odlg.Title = "请选择要添加的附件"
                    odlg.InitialDirectory = "c:\"
                    odlg.Filter = "word文档(*.doc)|*.doc|excel文档(*.xls)|*.xls|位图文件(*.bmp)|*.bmp|JPEG(*.jpg)|*.jpg"
                    odlg.CheckFileExists = True
                    odlg.CheckPathExists = True
                    odlg.Multiselect = False
                    odlg.DereferenceLinks = True
                    odlg.RestoreDirectory = True
                    If odlg.ShowDialog = DialogResult.OK Then
                        strFileNamePath = odlg.FileName
                        intIndex = strFileNamePath.LastIndexOf(IO.Path.DirectorySeparatorChar)
                        ' File name without its folder. For example, C:\docs\a.doc gives intIndex
                        ' 7 and "a.doc".
                        Dim strFileName As String = strFileNamePath.Substring(intIndex + 1, strFileNamePath.Length - intIndex - 1)
                        strFileSavePath = System.IO.Path.Combine(strFileSavePath, strFileName)
                        ' A new target is copied and gets a new grid row. An existing target is
                        ' overwritten only after the user answers Yes.
                        If blnExit = IO.File.Exists(strFileSavePath) Then
                            IO.File.Copy(strFileNamePath, strFileSavePath)
                            ' The new row's index equals the row count before the add, and that
                            ' index becomes its number. Writing the number first makes CellChanged
                            ' create the data row.
                            With cfgAttach.Rows.Add()
                                .Item(GRID_NO) = .Index
                                .Item(GRID_NAME) = strFileName
                                .Item(GRID_DATE) = dtNow
                            End With
                        Else
                            Dim dlgRslt As DialogResult

                            dlgRslt = MessageBox.Show(strFileSavePath & "已存在，要覆盖吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                            If dlgRslt = DialogResult.Yes Then
                                IO.File.Copy(strFileNamePath, strFileSavePath, True)
                                ' Scans from the last row up to row 1 for a row with the same
                                ' name. If one is found, only its date is refreshed.
                                intIndex = cfgAttach.Rows.Count - 1
                                While intIndex > 0
                                    If cfgAttach.GetData(intIndex, GRID_NAME) = strFileName Then
                                        With cfgAttach.Rows(intIndex)
                                            .Item(GRID_DATE) = dtNow
                                            blnCopy = True
                                        End With
                                        Exit While
                                    End If
                                    intIndex -= 1
                                End While
                                ' No row lists this file, although it was in the folder, so a row
                                ' is appended as for a new file.
                                If blnCopy = False Then
                                    With cfgAttach.Rows.Add()
                                        .Item(GRID_NO) = .Index
                                        .Item(GRID_NAME) = strFileName
                                        .Item(GRID_DATE) = dtNow
                                    End With
                                End If
                            End If
                        End If
                    End If

                Case BTN_OPEN
                    Dim prsOpenProcess As System.Diagnostics.Process
                    Dim psiOpen As System.Diagnostics.ProcessStartInfo
                    ' intCount is 0 here, so only a data row passes. The header row 0 and no
                    ' selection (-1) get the error message.
                    If cfgAttach.Row > intCount Then
                        intIndex = cfgAttach.Row
                        sFileName = cfgAttach.GetData(intIndex, GRID_NAME)
                        psiOpen = New System.Diagnostics.ProcessStartInfo
                        intIndex = cfgAttach.Rows.Count - 1
                        ' Holds only when the attachment is still in the folder.
                        If blnExit <> IO.File.Exists(IO.Path.Combine(strFileSavePath, sFileName)) Then
                            ' Opening a file refreshes its date and clears its description.
                            ' CellChanged copies both changes into the table.
                            While intIndex > 0
                                If cfgAttach.GetData(intIndex, GRID_NAME) = sFileName Then
                                    With cfgAttach.Rows(intIndex)
                                        .Item(GRID_DATE) = dtNow
                                        .Item(GRID_DESCRIBE) = ""
                                    End With
                                    Exit While
                                End If
                                intIndex -= 1
                            End While
                            psiOpen.FileName = IO.Path.Combine(strFileSavePath, sFileName)
                            ' With shell execute on, the file is opened by the program the system
                            ' associates with its type.
                            psiOpen.UseShellExecute = True
                            OpenWithDesktop(psiOpen)
                            prsOpenProcess = System.Diagnostics.Process.Start(psiOpen)
                        Else
                            MessageBox.Show(ERROR_MESSENGE_1, MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                        End If
                    Else
                        MessageBox.Show(ERROR_MESSENGE_2, MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                    End If

                Case BTN_DEL


                    If cfgAttach.Row > intCount Then
                        intIndex = cfgAttach.Row
                        Dim dlgRslt As DialogResult
                        Dim item As C1.Win.C1FlexGrid.Row

                        sFileName = cfgAttach.GetData(intIndex, GRID_NAME)
                        sFileName = RTrim(sFileName)
                        dlgRslt = MessageBox.Show("确实要删除" & sFileName & "吗？请确定" & sFileName & "现在没有被其他程序使用！", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                        If dlgRslt = DialogResult.Yes Then
                            Try
                                ' Me.strFileSavePath and the local copy are the same here, because
                                ' only the add branch combines a name into the local copy.
                                If blnExit <> IO.File.Exists(IO.Path.Combine(Me.strFileSavePath, sFileName)) Then
                                    Kill(IO.Path.Combine(strFileSavePath, sFileName))
                                End If
                                ' The grid row goes first. The data row is found by the removed
                                ' row's old number and marked deleted.
                                item = cfgAttach.Rows.Remove(intIndex)
                                m_drAttach = m_dtAttach.Rows.Find(intIndex)
                                m_drAttach.Delete()
                                '重新排列序号 2003-06-05
                                intCount = cfgAttach.Rows.Count
                                While intIndex < intCount
                                    item = cfgAttach.Rows(intIndex)
                                    item.Item(GRID_NO) -= 1
                                    intIndex += 1
                                End While
                            Catch ex As Exception
                                ' Any failure in this block, not only a locked file, ends here
                                ' with this message. Rows already removed stay removed.
                                MessageBox.Show(sFileName & "正在被其他程序使用，无法删除！", MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Finally
                                If Not (fsSourceFile Is Nothing) Then
                                    fsSourceFile.Close()
                                End If
                            End Try
                        End If
                    Else
                        MessageBox.Show(ERROR_MESSENGE_3, MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                    End If
            End Select
        Catch ex As Exception
            Dim strMsg As String
            Select Case intClick
                Case BTN_ADD
                    strMsg = "附件管理器中按添加键出错"
                Case BTN_OPEN
                    strMsg = "附件管理器中按打开键出错"
                Case BTN_DEL
                    strMsg = "附件管理器中按删除键出错"
            End Select
        Finally
            If Not (fsSourceFile Is Nothing) Then
                fsSourceFile.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies one changed grid cell into the matching data row, or creates the data row when none
    ''' is found yet.
    ''' </summary>
    Private Sub cfgAttach_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgAttach.CellChanged
        Dim intCol As Integer

        intCol = e.Col
        If blnCell Then
            If intCol <> GRID_NO Then
                ' For name, date and description, the data row's key is the grid row index.
                m_drAttach = m_dtAttach.Rows.Find(e.Row)
            Else
                ' A number change comes from an add or a renumber, so the lookup uses index + 1:
                ' after a delete shifts rows up, row i still holds the record numbered i + 1. For
                ' a new row, nothing matches index + 1, so a new data row is made.
                m_drAttach = m_dtAttach.Rows.Find(e.Row + 1)
            End If
            ' Writing column 0 of a fresh grid row first creates the data row keyed by that
            ' number. That is why the adds of BTN_ADD set the number before the name and date.
            If m_drAttach Is Nothing Then
                m_drAttach = m_dtAttach.NewRow
                ' The new data row gets only its number. The name and date written next find it by
                ' row index.
                m_drAttach("ATTRowNo") = cfgAttach.GetData(e.Row, e.Col)
                m_dtAttach.Rows.Add(m_drAttach)
            Else
                Select Case intCol
                    Case ADD_NAME
                        m_drAttach("ATTName") = cfgAttach.GetData(e.Row, e.Col)
                    Case ADD_DATE
                        m_drAttach("ATTDate") = cfgAttach.GetData(e.Row, e.Col)
                    Case ADD_DESCRIBE
                        m_drAttach("ATTDescribe") = cfgAttach.GetData(e.Row, e.Col)
                    Case GRID_NO
                        m_drAttach("ATTRowNo") = cfgAttach.GetData(e.Row, e.Col)
                End Select
            End If
        End If
    End Sub
    Private Sub cfgAttach_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgAttach.DoubleClick
        Dim sFileName As String
        Dim fsSourceFile As IO.Stream
        Dim intIndex As Integer = cfgAttach.Row
        Dim intCol As Integer = cfgAttach.Col
        Dim dtNow As Date = Now.Date
        Dim dlgRslt As DialogResult

        ' Only a double-click on the name column opens a file. Other columns fall through to
        ' normal grid behaviour.
        If intCol = GRID_NAME Then
            Try
                ' Row and column were read on entry, before intIndex is reused for the scan.
                sFileName = cfgAttach.GetData(intIndex, intCol)

                Dim prsOpenProcess As System.Diagnostics.Process
                Dim psiOpen As System.Diagnostics.ProcessStartInfo
                psiOpen = New System.Diagnostics.ProcessStartInfo

                intIndex = cfgAttach.Rows.Count - 1
                ' Same steps as the open button: refresh the date, clear the description, then
                ' start the file through the shell. Any exception ends the handler without a
                ' message.
                If IO.File.Exists(IO.Path.Combine(strFileSavePath, sFileName)) Then
                    While intIndex > 0
                        If cfgAttach.GetData(intIndex, GRID_NAME) = sFileName Then
                            With cfgAttach.Rows(intIndex)
                                .Item(GRID_DATE) = dtNow
                                .Item(GRID_DESCRIBE) = ""
                            End With
                            Exit While
                        End If
                        intIndex -= 1
                    End While
                    psiOpen.FileName = IO.Path.Combine(strFileSavePath, sFileName)
                    psiOpen.UseShellExecute = True
                    OpenWithDesktop(psiOpen)
                    prsOpenProcess = System.Diagnostics.Process.Start(psiOpen)
                Else
                    dlgRslt = MessageBox.Show(ERROR_MESSENGE_1, MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                End If
            Catch ex As Exception
            Finally
                If Not (fsSourceFile Is Nothing) Then
                    fsSourceFile.Close()
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Saves the table under its load name without ending an open cell edit first, unlike the close
    ''' handler.
    ''' </summary>
    Public Sub SaveData()
        m_dtAttach.TableName = "ATT_AttachManager"
        SavePrj(G_ProjectFileName, m_dtAttach)
    End Sub
End Class
