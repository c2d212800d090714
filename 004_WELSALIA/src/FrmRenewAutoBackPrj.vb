''' <summary>
''' Lets the user pick a project from an automatic-backup file and restore one of its backups over
''' that project's data file. On load, ReNewAutoBackPrj reads the PrjBack table of DataBack.zbk into
''' m_dtBKUPDatTbl, lists the projects and sets up the grid. DisplayRecord then fills the grid with
''' the selected project's backups each time the list selection changes. btnOk asks for confirmation
''' and calls ReNew1, which finds the chosen backup by the GUID held in grid column 0, decompresses
''' its XML data and rebuilds the .zpg file from it. m_dtBKUPDatTbl is the shared source for every
''' one of these steps.
''' </summary>
Public Class FrmRenewAutoBackPrj
    Inherits System.Windows.Forms.Form
    Private Const FG_COL0_GUID As String = "Guid"
    Private Const FG_COL1_INDEX As String = "序号"
    Private Const FG_COL2_TIME As String = "备份时间"
    Private Const FG_COL3_DESCRIP As String = "备注"
#Region "窗体自变量"
    ''' <summary>
    ''' Holds the whole PrjBack table loaded from the backup file; DisplayRecord, ReNew1 and ReNew
    ''' all filter this one table rather than reading the file again.
    ''' </summary>
    Private m_dtBKUPDatTbl As DataTable
#End Region

    Private Sub FrmRenewAutoBackPrj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        ReNewAutoBackPrj()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub ReNewAutoBackPrj()
        Try
            lstPrjName.SelectionMode = SelectionMode.One
            Dim intIndex As Integer
            ' A missing backup file or a nonzero load result throws a plain exception, so both
            ' cases end in the same warning box in the Catch below.
            Dim strAutoBackhFile As String = System.IO.Path.Combine(G_RegInfo.strSysBackupPath, "DataBack.zbk")
            If Not System.IO.File.Exists(strAutoBackhFile) Then
                Throw New System.Exception
            End If
            ' The table is created once and reused, and GetOneTableData fills it from the
            ' "PrjBack" table of the backup file.
            If m_dtBKUPDatTbl Is Nothing Then
                m_dtBKUPDatTbl = New DataTable
            End If
            If basDBInOut.GetOneTableData(strAutoBackhFile, m_dtBKUPDatTbl, "PrjBack") <> 0 Then
                Throw New System.Exception
            End If

            Dim dvAutoBack As New DataView(m_dtBKUPDatTbl)
            With dvAutoBack
                ' Only rows with BKIndex 1 feed the project list, so a project gets one list entry
                ' for each such row, and sorting by BKPrjNo orders the list by project.
                .RowFilter = "BKIndex= '1'"
                .Sort = "BKPrjNo"
            End With
            If dvAutoBack.Count > 0 Then
                For intIndex = 0 To dvAutoBack.Count - 1
                    lstPrjName.Items.Add(Trim(dvAutoBack(intIndex).Item("BKPrjNo")))
                Next

            End If
            'C1FGAutoBkPrjInfo
            basFlexGird.Initialize(C1FGAutoBkPrjInfo, dvAutoBack.Count + 1, 4, 1, 0, 0, 0)
            ' Column 0 keeps the backup GUID at a near-zero width; it stays in the grid because
            ' ReNew1 reads it back to find the chosen record.
            basFlexGird.SetColData(C1FGAutoBkPrjInfo, 0, FG_COL0_GUID, 0.1, CELL_OBJECT, "", "", False, False, False)
            basFlexGird.SetColData(C1FGAutoBkPrjInfo, 1, FG_COL1_INDEX, 30, CELL_NUMBER, "", "", False, True, False)
            basFlexGird.SetColData(C1FGAutoBkPrjInfo, 2, FG_COL2_TIME, 100, CELL_TEXTSTRING, "", "", False, False, False)
            basFlexGird.SetColData(C1FGAutoBkPrjInfo, 3, FG_COL3_DESCRIP, 80, CELL_TEXTSTRING, "", "", False, False, False)


            ' Leaves only the header row, so with no projects the grid shows no backups.
            C1FGAutoBkPrjInfo.Rows.Count = 1
            If lstPrjName.Items.Count > 0 Then
                lstPrjName.SelectedIndex = 0
                DisplayRecord()
            End If
        Catch ex As Exception
            MessageBox.Show("恢复自动备份数据出错！！", "错误", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub DisplayRecord()
        Dim strPrjName As String = CType(lstPrjName.SelectedItem, String)
        Dim dvAutoBack As DataView
        Dim intIndex As Integer
        dvAutoBack = New DataView(m_dtBKUPDatTbl)
        ' Single quotes in the project name are doubled so the filter string stays valid, e.g. A'B
        ' becomes 'A''B'. If BKIndex is an integer column, the range keeps indexes 1 through 20.
        dvAutoBack.RowFilter = "BKIndex> '0' And BKIndex< '21' and BKPrjNo='" & Replace(strPrjName, "'", "''") & "'"
        dvAutoBack.Sort = "BKIndex"
        ' Row 0 is the header, so backup i goes to grid row i + 1 and the count is the number of
        ' matches plus one.
        C1FGAutoBkPrjInfo.Rows.Count = dvAutoBack.Count + 1
        For intIndex = 0 To dvAutoBack.Count - 1
            C1FGAutoBkPrjInfo.Rows(intIndex + 1).Item(0) = dvAutoBack.Item(intIndex).Item("BKGUID")
            C1FGAutoBkPrjInfo.Rows(intIndex + 1).Item(1) = dvAutoBack.Item(intIndex).Item("BKIndex")
            C1FGAutoBkPrjInfo.Rows(intIndex + 1).Item(2) = dvAutoBack.Item(intIndex).Item("BKTimeRecord")
            C1FGAutoBkPrjInfo.Rows(intIndex + 1).Item(3) = dvAutoBack.Item(intIndex).Item("BKMarkDescribe")
        Next
    End Sub

    Private Sub lstPrjName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPrjName.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor
        DisplayRecord()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim sMsg As String

        sMsg = String.Format("恢复将覆盖当前项目的数据，是否继续？")
        ' The second button (No) is the default, and any answer other than Yes leaves the project
        ' untouched.
        If MessageBox.Show(sMsg, "警告", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
            Return
        End If
        Me.Cursor = Cursors.WaitCursor
        ReNew1()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub ReNew1()
        Dim rowsBackUpFormList() As DataRow   '第一种恢复方法相关
        Dim dsBackData As DataSet
        Dim selectedBKGUID As Guid
        Dim strPrjName As String
        Try
            dsBackData = New DataSet
            ' Takes the GUID from hidden column 0 of the grid's current row; if that cell does not
            ' hold a Guid, the cast throws and the Catch reports the error.
            selectedBKGUID = CType((C1FGAutoBkPrjInfo.Rows(C1FGAutoBkPrjInfo.Row).Item(0)), Guid)

            ' String.Format turns the Guid into its standard text form to match BKGUID; the
            ' restore runs only when exactly one row matches, and zero or several matches do
            ' nothing.
            rowsBackUpFormList = m_dtBKUPDatTbl.Select(String.Format("{0}='{1}'", "BKGUID", selectedBKGUID))
            selectedBKGUID = New Guid
            If rowsBackUpFormList.Length = 1 Then
                strPrjName = Strings.Trim(rowsBackUpFormList(0).Item("BKPrjNo"))
                ' The project file is named after the trimmed BKPrjNo, e.g. " P01 " gives P01.zpg
                ' in the data path.
                strPrjName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strPrjName & ".zpg")
                If Not System.IO.File.Exists(strPrjName) Then
                    MessageBox.Show("指定的路径不正确或项目文件不存在！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                dsBackData = XmlUnziptoDataSet(rowsBackUpFormList(0).Item("BKXMLData"))
                ' The current project is copied to a temp file before it is deleted, so it can be
                ' put back if rebuilding fails; the copy must come before the delete.
                Dim strKeepFile As String = System.IO.Path.GetTempFileName()
                System.IO.File.Copy(strPrjName, strKeepFile, True)
                System.IO.File.Delete(strPrjName)
                ' NewDB builds a fresh project file from the backup data set, and a return of 0
                ' counts as success, after which the temp copy is no longer needed.
                If basDBInOut.NewDB(strPrjName, dsBackData, True) = 0 Then
                    dsBackData.AcceptChanges()
                    System.IO.File.Delete(strKeepFile)
                Else
                    ' On failure the saved copy overwrites whatever NewDB left, and the thrown
                    ' exception makes the Catch show and log the error.
                    System.IO.File.Copy(strKeepFile, strPrjName, True)
                    System.IO.File.Delete(strKeepFile)
                    Throw New System.Exception("NewDB")
                End If
                rowsBackUpFormList = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("恢复出错！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            WriteDebugInformation("恢复出错！" + ex.Message.ToString, enumDebugInfo.DebugError)
        Finally
            ' Finally also runs after the Exit Sub for a missing project file, so the data set is
            ' disposed on every path.
            If dsBackData IsNot Nothing Then
                dsBackData.Dispose()
                dsBackData = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Restores in place instead of rebuilding the file: the BK_of_ADJUST table is split off the
    ''' backup data set and saved by a second SavePrj call after the remaining tables.
    ''' </summary>
    Private Sub ReNew()
        Dim rowsBackUpFormList() As DataRow
        Dim dsBackData As DataSet
        Dim dtModified As DataTable
        Dim selectedBKGUID As Guid
        Dim strPrjName As String
        Dim strFilter As String
        selectedBKGUID = CType((C1FGAutoBkPrjInfo.Rows(C1FGAutoBkPrjInfo.Row).Item(0)), Guid)
        strFilter = "BKGUID='" & selectedBKGUID.ToString & "'"
        rowsBackUpFormList = m_dtBKUPDatTbl.Select(strFilter)
        If rowsBackUpFormList.Length = 1 Then
            dsBackData = New DataSet
            dtModified = New DataTable
            dsBackData = XmlUnziptoDataSet(rowsBackUpFormList(0).Item("BKXMLData"))
            strPrjName = Strings.Trim(rowsBackUpFormList(0).Item("BKPrjNo"))
            dtModified = dsBackData.Tables("BK_of_ADJUST")
            dsBackData.Tables.Remove("BK_of_ADJUST")
            strPrjName = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strPrjName & ".zpg")
            If Not System.IO.File.Exists(strPrjName) Then
                MessageBox.Show("指定的路径不正确或项目文件不存在！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                If basDBInOut.SavePrj(strPrjName, dsBackData, Nothing) <> 0 Then
                    Throw New System.Exception
                End If
                If basDBInOut.SavePrj(strPrjName, dtModified) <> 0 Then
                    Throw New System.Exception
                End If
            Catch ex As Exception
                MessageBox.Show("恢复出错！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub

    Private Sub C1FGAutoBkPrjInfo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FGAutoBkPrjInfo.GotFocus

    End Sub
End Class
