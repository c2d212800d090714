''' <summary>
''' Exports and imports four kinds of settings, chosen by the selected tab of tbcSysPort. Tab 0 is
''' the whole SysCommon.dat file, tab 1 is document-template entries with their files, tab 2 is
''' template variables, and tab 3 is .tpl template files. On load the form scans the template folder
''' and fills three lists plus the m_strFileNames and m_guidTE arrays, whose indexes line up with
''' the list entries. It also caches the TEM_TemManager table in m_dsTemDoc. btnFileBrowse puts a
''' path into txtFilePath, and btnOK uses the export radio button and the tab index to pick one
''' Export or Import routine. Most imports read the file's tables, delete the matching rows in the
''' SysCommon.dat data, add the file's rows through CopyDataToDataTable and save with SavePrj.
''' </summary>
Public Class frmSysInExport

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

#Region "UI Event Process"
    ''' <summary>
    ''' Full paths of the loaded .tpl files. Entry k belongs to the k-th item of lstTemplateSel,
    ''' lstTemVarSel and lstTemDocSel, so the arrays and the lists must always grow together.
    ''' </summary>
    Private m_strFileNames() As String
    ''' <summary>
    ''' TEUID of each loaded template, in the same order as m_strFileNames and the lists. Its string
    ''' form filters rows on the PRJTEMNoID column.
    ''' </summary>
    Private m_guidTE() As Guid
    ''' <summary>
    ''' TEM_TemManager rows read from SysCommon.dat at load. The lstTemDocSel handler and
    ''' ExportTemDoc read this copy, and ImportTemDoc changes it and saves it back.
    ''' </summary>
    Private m_dsTemDoc As DataSet
    ''' <summary>
    ''' Builds the lists and the parallel arrays, then loads the document-template table. An
    ''' exception ends loading quietly and leaves the form only partly filled. The Finally block
    ''' restores the cursor in every case.
    ''' </summary>
    Private Sub frmSysInExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            ' Repaints the form now, so the wait cursor and the window appear before the file scan
            ' starts.
            Invalidate()
            Update()
            Dim dsTE As DataSet
            dsTE = New DataSet
            Dim files() As String
            Dim file As String
            Dim strTEFileName As String
            ' A three-letter extension in a GetFiles pattern also matches longer extensions that
            ' start with it, which is why each name is checked again with EndsWith below.
            files = System.IO.Directory.GetFiles(G_RegInfo.strTemplatePath, "*.tpl")
            Dim k As Integer
            ' k counts only the files that loaded, so a skipped file leaves no gap in the arrays.
            k = 0
            Dim arrTables As ArrayList
            arrTables = New ArrayList
            arrTables.Add("TemplateInf")
            For Each file In files
                ' Clear and Reset remove both data and schema, so each file's TemplateInf table is
                ' read fresh.
                dsTE.Clear()
                dsTE.Reset()
                If Trim(file.ToLower).EndsWith(".tpl") Then
                    strTEFileName = file
                    ' A return value of 0 from GetTableData is treated as success; any other value
                    ' skips the file. Only the first TemplateInf row is read, for the name and the
                    ' id.
                    If GetTableData(strTEFileName, dsTE, arrTables) = 0 Then
                        If Not dsTE Is Nothing Then
                            ' The same trimmed TEUName goes into all three lists, so one index
                            ' means the same template in each list.
                            lstTemplateSel.Items.Add(RTrim(CString(dsTE.Tables("TemplateInf").Rows(0).Item("TEUName"), "")))
                            lstTemVarSel.Items.Add(RTrim(CString(dsTE.Tables("TemplateInf").Rows(0).Item("TEUName"), "")))
                            lstTemDocSel.Items.Add(RTrim(CString(dsTE.Tables("TemplateInf").Rows(0).Item("TEUName"), "")))
                            ' ReDim Preserve adds one slot per accepted file. For example, after
                            ' three good files both arrays hold indexes 0 to 2.
                            ReDim Preserve Me.m_strFileNames(k)
                            Me.m_strFileNames(k) = file
                            ReDim Preserve Me.m_guidTE(k)
                            Me.m_guidTE(k) = CType(dsTE.Tables("TemplateInf").Rows(0).Item("TEUID"), Guid)
                            k = k + 1
                        End If
                    End If
                End If
            Next
            '获取文档模版信息
            Me.m_dsTemDoc = New DataSet
            arrTables.Clear()
            arrTables.Add("TEM_TemManager")
            ' SysCommon.dat is looked up in the current working directory. If reading fails,
            ' m_dsTemDoc stays an empty DataSet.
            If GetTableData(System.IO.Directory.GetCurrentDirectory & "\SysCommon.dat", Me.m_dsTemDoc, arrTables) = 0 Then
                ' AcceptChanges marks the loaded rows unchanged, so rows deleted or added later
                ' are the only pending changes.
                Me.m_dsTemDoc.AcceptChanges()
            End If

            ' Selecting index 0 in lstTemDocSel also raises its SelectedIndexChanged event, which
            ' fills lstDocSel.
            If Not Me.lstTemplateSel.Items.Count = 0 Then
                Me.lstTemplateSel.SelectedIndex = 0
                Me.lstTemVarSel.SelectedIndex = 0
                Me.lstTemDocSel.SelectedIndex = 0
            End If
            ' Changes the tab-order value of the second page; it does not change which page is
            ' selected.
            Me.tbcSysPort.TabPages(1).TabIndex = 0
        Catch ex As Exception
            Exit Sub
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' In export mode this shows a save dialog, and in import mode an open dialog. Each tab has its
    ''' own extension filter, and the chosen path goes into txtFilePath.
    ''' </summary>
    Private Sub btnFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileBrowse.Click
        If rdbtnExport.Checked Then
            Dim FileDlg As SaveFileDialog
            FileDlg = New SaveFileDialog
            FileDlg.Title = "信息导出"
            FileDlg.RestoreDirectory = True
            ' The dialog does not warn about overwriting because btnOK_Click asks that question
            ' itself.
            FileDlg.OverwritePrompt = False
            Select Case Me.tbcSysPort.SelectedIndex
                Case 0
                    FileDlg.Filter = "导出文件-市价法设置(*.sjx)|*.sjx"
                    ' The default export name ends with the current date, formatted by the current
                    ' culture.
                    FileDlg.FileName = "市价法设置--" & Now.Date
                Case 1
                    FileDlg.Filter = "导出文件-文档模版(*.tdx)|*.tdx"
                    ' The default name comes from the item selected in the list that belongs to
                    ' this tab.
                    FileDlg.FileName = "文档模版--" & Trim(Me.lstTemDocSel.SelectedItem)
                Case 2
                    FileDlg.Filter = "导出文件-模版变量(*.vax)|*.vax"
                    FileDlg.FileName = "变量--" & Trim(Me.lstTemVarSel.SelectedItem)
                Case 3
                    FileDlg.Filter = "导出文件-会计制度(*.tpx)|*.tpx"
                    FileDlg.FileName = Trim(Me.lstTemplateSel.SelectedItem)
            End Select
            If FileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.txtFilePath.Text = FileDlg.FileName
                Me.txtFilePath.SelectAll()
            End If
        Else
            Dim FileDlg As OpenFileDialog
            FileDlg = New OpenFileDialog
            FileDlg.Title = "信息导入"
            FileDlg.RestoreDirectory = True
            Select Case Me.tbcSysPort.SelectedIndex
                Case 0
                    FileDlg.Filter = "导入文件-市价法设置(*.sjx)|*.sjx"
                Case 1
                    FileDlg.Filter = "导入文件-文档模版(*.tdx)|*.tdx"
                Case 2
                    FileDlg.Filter = "导入文件-模版变量(*.vax)|*.vax"
                Case 3
                    FileDlg.Filter = "导入文件-会计制度(*.tpx)|*.tpx"
            End Select
            If FileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.txtFilePath.Text = FileDlg.FileName
                Me.txtFilePath.SelectAll()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires a valid full path, then sends the work to one routine based on the export radio
    ''' button and the tab index. The wait cursor is set around the slower routines.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If rdbtnExport.Checked Then
            If Not CheckFullPath(Me.txtFilePath.Text) Then
                MsgBox("请设置正确的导出路径！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If
            ' Because of AndAlso, the overwrite question appears only when the target file already
            ' exists. Answering No cancels the export.
            If System.IO.File.Exists(Me.txtFilePath.Text) AndAlso MsgBox("该文件--'" & Me.txtFilePath.Text & "'已经存在，选是覆盖，是否继续？", _
            MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.No Then
                Exit Sub
            End If
            Select Case Me.tbcSysPort.SelectedIndex
                Case 0  '市价法相关信息导出
                    If System.IO.File.Exists(System.IO.Directory.GetCurrentDirectory & "\SysCommon.dat") Then
                        ' Copies the whole SysCommon.dat file and overwrites the target. If the
                        ' source file is missing, nothing happens and no message is shown.
                        System.IO.File.Copy(System.IO.Directory.GetCurrentDirectory & "\SysCommon.dat", Me.txtFilePath.Text, True)
                        MsgBox("导出市价法相关设置完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                    End If
                Case 1  '文档模版导出
                    ' At least one document name must be selected in lstDocSel; ExportTemDoc
                    ' builds its name filter from these.
                    If Not Me.lstDocSel.SelectedItems.Count >= 1 Then
                        MsgBox("请选择至少一个文档模版进行导出！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                        Exit Sub
                    End If
                    Cursor = Cursors.WaitCursor
                    ExportTemDoc()
                    Cursor = Cursors.Default
                Case 2  '文档变量导出
                    Cursor = Cursors.WaitCursor
                    ExportTemVar()
                    Cursor = Cursors.Default
                Case 3  '会计制度模板导出
                    ' The file path comes from m_strFileNames at the list's SelectedIndex, which
                    ' relies on the arrays and the list staying in the same order.
                    If Me.lstTemplateSel.SelectedIndex >= 0 AndAlso System.IO.File.Exists(Me.m_strFileNames(Me.lstTemplateSel.SelectedIndex)) Then
                        System.IO.File.Copy(Me.m_strFileNames(Me.lstTemplateSel.SelectedIndex), Me.txtFilePath.Text, True)
                        MsgBox("导出会计制度模版--'" & Trim(Me.lstTemplateSel.SelectedItem) & "' 完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                    End If
            End Select
        Else
            If Not CheckFullPath(Me.txtFilePath.Text) Then
                MsgBox("请选择正确的导入文件！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If
            Select Case Me.tbcSysPort.SelectedIndex
                Case 0  '市价法相关信息输入
                    ' The import runs only after the user confirms that existing data will be
                    ' replaced.
                    If MsgBox("导入数据将覆盖原有数据，确定继续吗？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
                        Cursor = Cursors.WaitCursor
                        ImportMarRel()
                        Cursor = Cursors.Default
                    End If
                Case 1  '文档模版导入
                    Cursor = Cursors.WaitCursor
                    ImportTemDoc()
                    Cursor = Cursors.Default
                Case 2  '文档变量导入
                    ' The existence check comes first, so no confirmation is asked for a missing
                    ' file.
                    If System.IO.File.Exists(Me.txtFilePath.Text) Then
                        If MsgBox("导入变量将覆盖原有模版变量，确定继续吗？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
                            Cursor = Cursors.WaitCursor
                            ImportTemVar()
                            Cursor = Cursors.Default
                        End If
                    End If
                Case 3  '会计制度模板导入
                    Cursor = Cursors.WaitCursor
                    ImportTemplate()
                    Cursor = Cursors.Default
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Filters m_dsTemDoc by the selected template and the chosen document names. It copies the
    ''' matching rows into a new DataSet that has an extra TEMplate column and writes that with
    ''' NewDB. It then copies each document file into a folder beside the export file that has the
    ''' export file's name.
    ''' </summary>
    Private Sub ExportTemDoc()
        Dim dsExportData As DataSet
        Dim drEachRow As DataRow
        Dim drNewRow As DataRow
        Dim dataRows() As DataRow
        Try
            ' For example, template id G and selected names A and B'c give the filter
            ' PRJTEMNoID='G' AND (TEMName='A' OR TEMName='B''c' ).
            Dim strFilter As String = "PRJTEMNoID='" & m_guidTE(Me.lstTemDocSel.SelectedIndex).ToString & "'"
            Dim strTemName As String
            Dim strMultipleTemNames As String = ""
            '添加模版名称过滤条件
            For Each strTemName In Me.lstDocSel.SelectedItems
                ' Single quotes are doubled so that a name containing ' stays a valid literal
                ' inside DataTable.Select.
                strMultipleTemNames &= "TEMName='" & Replace(strTemName, "'", "''") & "' OR "
            Next
            ' Removes the final "OR " and leaves a trailing space. This needs at least one
            ' selected name, which btnOK_Click checks before calling.
            strMultipleTemNames = strMultipleTemNames.Substring(0, strMultipleTemNames.Length - 3)
            strFilter &= " AND (" & strMultipleTemNames & ")"
            dataRows = Me.m_dsTemDoc.Tables("TEM_TemManager").Select(strFilter)
            If dataRows.Length > 0 Then
                dsExportData = New DataSet
                With dsExportData.Tables.Add("TEM_TemManager")
                    .Columns.Add("TEMRowID", GetType(Guid))
                    Dim ncolName As DataColumn
                    ncolName = .Columns.Add("TEMName", GetType(String))
                    ncolName.MaxLength = 255        '模版名称的最大长度 
                    .Columns.Add("TEMKind", GetType(Integer))
                    .Columns.Add("TEMDate", GetType(Date))
                    .Columns.Add("TEMDescribe", GetType(String))
                    .Columns.Add("TEMRowState", GetType(Integer))
                    .Columns.Add("PRJTEMNoID", GetType(Guid))
                    ' TEMplate holds the base name of the template file, so ImportTemDoc knows
                    ' which folder under Tem to restore the files into.
                    .Columns.Add("TEMplate", GetType(String))
                    .PrimaryKey = New DataColumn() {.Columns("TEMRowID")}
                End With
                For Each drEachRow In dataRows
                    drNewRow = dsExportData.Tables("TEM_TemManager").NewRow()
                    drNewRow("TEMRowID") = drEachRow("TEMRowID")
                    drNewRow("TEMName") = drEachRow("TEMName")
                    drNewRow("TEMKind") = drEachRow("TEMKind")
                    drNewRow("TEMDate") = drEachRow("TEMDate")
                    drNewRow("TEMDescribe") = drEachRow("TEMDescribe")
                    drNewRow("TEMRowState") = drEachRow("TEMRowState")
                    drNewRow("PRJTEMNoID") = drEachRow("PRJTEMNoID")
                    ' Every exported row gets the same TEMplate value, the file of the template
                    ' selected in lstTemDocSel.
                    drNewRow("TEMplate") = System.IO.Path.GetFileNameWithoutExtension(Me.m_strFileNames(Me.lstTemDocSel.SelectedIndex))
                    dsExportData.Tables("TEM_TemManager").Rows.Add(drNewRow)
                    drNewRow = Nothing
                Next
                drEachRow = Nothing
                ' A return value of 0 from NewDB accepts the changes. The file copying below runs
                ' whatever NewDB returns.
                If NewDB(txtFilePath.Text, dsExportData, True) = 0 Then
                    dsExportData.AcceptChanges()
                End If
                Dim strExportDir As String
                ' The source files are found at DocumentPath\Tem\<template file base
                ' name>\<TEMName>.
                strExportDir = System.IO.Path.Combine(G_RegInfo.strDocumentPath, "Tem")
                strExportDir = System.IO.Path.Combine(strExportDir, System.IO.Path.GetFileNameWithoutExtension(Me.m_strFileNames(Me.lstTemDocSel.SelectedIndex)))
                Dim strDestDir As String '文件导出路径
                ' The destination folder has the export file's directory and base name; for
                ' example, D:\x\docs.tdx gives D:\x\docs. ImportTemDoc looks for the same folder.
                strDestDir = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Me.txtFilePath.Text), System.IO.Path.GetFileNameWithoutExtension(Me.txtFilePath.Text))
                '创建相应的目录
                If Not System.IO.Directory.Exists(strDestDir) Then
                    System.IO.Directory.CreateDirectory(strDestDir)
                Else '已存在则清空后重建
                    ' An existing folder is deleted with its contents and created again, so .dc
                    ' files left from an earlier export are not carried along.
                    System.IO.Directory.Delete(strDestDir, True)
                    System.IO.Directory.CreateDirectory(strDestDir)
                End If

                '文件复制
                Dim strFilePath As String
                Dim strDestName As String
                For Each drEachRow In dataRows
                    strFilePath = System.IO.Path.Combine(strExportDir, RTrim(CString(drEachRow("TEMName"), "")))
                    If System.IO.File.Exists(strFilePath) Then
                        ' ChangeExtension replaces any extension on TEMName; for example,
                        ' Report.doc becomes Report.dc. ImportTemDoc turns .dc back into .doc.
                        strDestName = System.IO.Path.ChangeExtension(RTrim(CString(drEachRow("TEMName"), "")), ".dc")
                        strDestName = System.IO.Path.Combine(strDestDir, strDestName)
                        ' A file is copied only when the combined path still lies within
                        ' strDestDir. A TEMName containing separators or .. can point elsewhere.
                        If IsPathInside(strDestDir, strDestName) Then
                            System.IO.File.Copy(strFilePath, strDestName, True)
                        End If
                    End If
                Next
                ' Names that had no source file are skipped without notice, and the success
                ' message is shown anyway.
                MsgBox("导出模版--'" & Trim(Me.lstTemDocSel.SelectedItem) & "' 的文档模版完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
            Else
                MsgBox("该模版--'" & Trim(Me.lstTemDocSel.SelectedItem) & "' 没有任何文档模版！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            End If
            dataRows = Nothing
        Catch ex As Exception
            MsgBox("导出文档模版发生错误！--" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The export DataSet is disposed whether the export succeeded or threw.
            If Not dsExportData Is Nothing Then
                dsExportData.Dispose()
                dsExportData = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads VAR_VarManager from SysCommon.dat and keeps the rows of the template selected in
    ''' lstTemVarSel. It copies them into a new table with a fixed schema and writes that to the
    ''' chosen file with NewDB.
    ''' </summary>
    Private Sub ExportTemVar()
        Dim arrTables As ArrayList
        Dim dsExportData As DataSet
        Dim dsVarDatas As DataSet
        Try
            arrTables = New ArrayList
            arrTables.Add("VAR_VarManager")
            dsVarDatas = New DataSet
            Dim strFileName As String
            strFileName = System.IO.Directory.GetCurrentDirectory & "\SysCommon.dat"
            ' If the read fails, the method returns quietly without a message.
            If Not GetTableData(strFileName, dsVarDatas, arrTables) = 0 Then
                arrTables.Clear()
                arrTables = Nothing
                dsVarDatas.Dispose()
                dsVarDatas = Nothing
                Exit Sub
            End If
            Dim guidTE As Guid
            guidTE = Me.m_guidTE(Me.lstTemVarSel.SelectedIndex)
            Dim dataRows() As DataRow
            ' The rows are matched by comparing PRJTEMNoID with the template's Guid string.
            dataRows = dsVarDatas.Tables("VAR_VarManager").Select("PRJTEMNoID='" & guidTE.ToString & "'")

            If dataRows.Length > 0 Then
                dsExportData = New DataSet
                Dim drNewRow As DataRow
                Dim drEachRow As DataRow
                With dsExportData.Tables.Add("VAR_VarManager")
                    .Columns.Add("VARRowNoID", GetType(Guid))
                    Dim ncolName As DataColumn
                    ncolName = .Columns.Add("VARName", GetType(String))
                    ' VARName accepts at most 64 characters; assigning a longer value throws, and
                    ' the Catch block reports the error.
                    ncolName.MaxLength = 64
                    .Columns.Add("VARFomula", GetType(String))
                    .Columns.Add("TEMDescribe", GetType(String))
                    .Columns.Add("VARRowState", GetType(Integer))
                    .Columns.Add("PRJTEMNoID", GetType(Guid))
                    .PrimaryKey = New DataColumn() {.Columns("VARRowNoID")}
                End With
                For Each drEachRow In dataRows
                    drNewRow = dsExportData.Tables("VAR_VarManager").NewRow()
                    drNewRow("VARRowNoID") = drEachRow("VARRowNoID")
                    drNewRow("VARName") = drEachRow("VARName")
                    drNewRow("VARFomula") = drEachRow("VARFomula")
                    drNewRow("TEMDescribe") = drEachRow("TEMDescribe")
                    drNewRow("VARRowState") = drEachRow("VARRowState")
                    drNewRow("PRJTEMNoID") = drEachRow("PRJTEMNoID")
                    dsExportData.Tables("VAR_VarManager").Rows.Add(drNewRow)
                    drNewRow = Nothing
                Next
                drEachRow = Nothing
                ' The success message appears only when NewDB returns 0.
                If NewDB(txtFilePath.Text, dsExportData, True) = 0 Then
                    dsExportData.AcceptChanges()
                    MsgBox("导出模版--'" & Trim(Me.lstTemVarSel.SelectedItem) & "' 的变量完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                End If
            Else
                MsgBox("该模版--'" & Trim(Me.lstTemVarSel.SelectedItem) & "' 没有任何变量！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            End If
            dataRows = Nothing
        Catch ex As Exception
            MsgBox("导出模版变量发生错误！--" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        Finally
            If Not arrTables Is Nothing Then
                arrTables.Clear()
                arrTables = Nothing
            End If
            If Not dsVarDatas Is Nothing Then
                dsVarDatas.Dispose()
                dsVarDatas = Nothing
            End If
            If Not dsExportData Is Nothing Then
                dsExportData.Dispose()
                dsExportData = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads four MAR tables from the chosen file and from SysCommon.dat. It deletes every row in
    ''' the SysCommon.dat copy, adds the imported rows and saves with SavePrj.
    ''' </summary>
    Private Sub ImportMarRel()
        Dim arrTables As ArrayList
        Dim dsExportData As DataSet
        Dim dsPrjDatas As DataSet
        Try
            Dim strPrjFileName As String
            arrTables = New ArrayList
            dsExportData = New DataSet
            arrTables.Add("MAR_Species")
            arrTables.Add("MAR_Elements")
            arrTables.Add("MAR_SubElements")
            arrTables.Add("MAR_Species_Elements")
            ' The same arrTables list is used for both reads, so both DataSets hold the same four
            ' tables.
            If Not GetTableData(txtFilePath.Text, dsExportData, arrTables) = 0 Then
                arrTables.Clear()
                arrTables = Nothing
                dsExportData.Dispose()
                dsExportData = Nothing
                Exit Sub
            End If
            dsPrjDatas = New DataSet
            strPrjFileName = System.IO.Directory.GetCurrentDirectory & "\SysCommon.dat"
            If Not GetTableData(strPrjFileName, dsPrjDatas, arrTables) = 0 Then
                arrTables.Clear()
                arrTables = Nothing
                dsPrjDatas.Dispose()
                dsPrjDatas = Nothing
                Exit Sub
            End If
            ' The two linking tables are cleared first and filled last, and Species and Elements
            ' the other way round. Rows that refer to others are removed before them and added
            ' after them.
            ClearDataFromDataTable(dsPrjDatas.Tables("MAR_Species_Elements"))
            ClearDataFromDataTable(dsPrjDatas.Tables("MAR_SubElements"))
            ClearDataFromDataTable(dsPrjDatas.Tables("MAR_Elements"))
            ClearDataFromDataTable(dsPrjDatas.Tables("MAR_Species"))
            CopyDataToDataTable(dsExportData.Tables("MAR_Species"), dsPrjDatas.Tables("MAR_Species"))
            CopyDataToDataTable(dsExportData.Tables("MAR_Elements"), dsPrjDatas.Tables("MAR_Elements"))
            CopyDataToDataTable(dsExportData.Tables("MAR_SubElements"), dsPrjDatas.Tables("MAR_SubElements"))
            CopyDataToDataTable(dsExportData.Tables("MAR_Species_Elements"), dsPrjDatas.Tables("MAR_Species_Elements"))
            ' If SavePrj returns anything other than 0, no changes are accepted and no message is
            ' shown. Only a return value of 0 accepts the changes and reports completion.
            If Not SavePrj(strPrjFileName, dsPrjDatas, Nothing) = 0 Then
            Else
                dsPrjDatas.AcceptChanges()
                MsgBox("导入市价法相关设置完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
            End If
        Catch ex As Exception
            MsgBox("导入市价法相关设置发生错误！--" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        Finally
            If Not arrTables Is Nothing Then
                arrTables.Clear()
                arrTables = Nothing
            End If
            If Not dsExportData Is Nothing Then
                dsExportData.Dispose()
                dsExportData = Nothing
            End If
            If Not dsPrjDatas Is Nothing Then
                dsPrjDatas.Dispose()
                dsPrjDatas = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces cached document entries with the entries read from a .tdx file and saves the result
    ''' to SysCommon.dat. It then copies the .dc files from the folder beside the import file into
    ''' DocumentPath\Tem\&lt;TEMplate&gt; as .doc files.
    ''' </summary>
    Private Sub ImportTemDoc()
        Dim arrTables As ArrayList
        Dim dsImportData As DataSet
        Dim drOldRow As DataRow, drNewRow As DataRow
        Dim guidDelTE As Guid
        Dim strTemName As String = ""
        Try
            Dim strPrjFileName As String
            arrTables = New ArrayList
            arrTables.Add("TEM_TemManager")
            dsImportData = New DataSet
            If Not GetTableData(txtFilePath.Text, dsImportData, arrTables) = 0 Then
                arrTables.Clear()
                arrTables = Nothing
                dsImportData.Dispose()
                dsImportData = Nothing
                Exit Sub
            End If
            If dsImportData.Tables("TEM_TemManager").Rows.Count > 0 Then
                '删除该模版所属的文档条目
                For Each drOldRow In dsImportData.Tables("TEM_TemManager").Rows
                    guidDelTE = CType(drOldRow("TEMRowID"), Guid)
                    drNewRow = Me.m_dsTemDoc.Tables("TEM_TemManager").Rows.Find(guidDelTE)
                    If Not drNewRow Is Nothing Then
                        drNewRow.Delete()
                    End If
                    drNewRow = Nothing
                Next
                drOldRow = Nothing
                '获得文档模版条目所属模版名
                If dsImportData.Tables("TEM_TemManager").Rows.Count > 0 Then
                    ' The target folder name is read from the first imported row's TEMplate
                    ' column. ExportTemDoc gives every row the same value.
                    strTemName = RTrim(CString(dsImportData.Tables("TEM_TemManager").Rows(0).Item("TEMplate"), ""))
                End If
                ' CopyDataToDataTable skips the TEMplate column when it copies the rows.
                CopyDataToDataTable(dsImportData.Tables("TEM_TemManager"), Me.m_dsTemDoc.Tables("TEM_TemManager"))
                strPrjFileName = System.IO.Directory.GetCurrentDirectory & "\SysCommon.dat"
                ' The entries are saved before the files are checked, so they stay saved even if
                ' the import folder turns out to be missing.
                If Not SavePrj(strPrjFileName, Me.m_dsTemDoc, Nothing) = 0 Then
                Else
                    Me.m_dsTemDoc.AcceptChanges()
                End If
                Dim strImportDir As String
                ' This is the folder that ExportTemDoc creates beside the export file, using the
                ' file's directory and base name.
                strImportDir = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Me.txtFilePath.Text), System.IO.Path.GetFileNameWithoutExtension(Me.txtFilePath.Text))
                If Not System.IO.Directory.Exists(strImportDir) Then
                    MsgBox("文档模版导入所需文件丢失，无法完成导入！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                End If
                Dim strDestDir As String
                Dim strTemRoot As String
                strTemRoot = System.IO.Path.Combine(G_RegInfo.strDocumentPath, "Tem")
                strDestDir = System.IO.Path.Combine(strTemRoot, strTemName)
                ' Rejects a TEMplate value that would lead outside DocumentPath\Tem, such as ..\x.
                ' An empty name resolves to Tem itself, which counts as inside.
                If Not IsPathInside(strTemRoot, strDestDir) Then
                    MsgBox("文档模版所属模版名称无效，无法完成导入！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                End If
                If Not System.IO.Directory.Exists(strDestDir) Then
                    System.IO.Directory.CreateDirectory(strDestDir)
                End If
                Dim strFiles As String()
                ' Each .dc file is copied with a .doc extension and overwrites any file of the
                ' same name.
                strFiles = System.IO.Directory.GetFiles(strImportDir, "*.dc")
                Dim strFileName As String
                Dim strExportName As String

                For Each strFileName In strFiles
                    ' This filters out names that the wildcard matched but that have a longer
                    ' extension.
                    If strFileName.ToLower.EndsWith(".dc") Then
                        strExportName = System.IO.Path.ChangeExtension(System.IO.Path.GetFileName(strFileName), ".doc")
                        strExportName = System.IO.Path.Combine(strDestDir, strExportName)
                        System.IO.File.Copy(strFileName, strExportName, True)
                    End If
                Next
                MsgBox("导入文档模版完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
            End If

        Catch ex As Exception
            MsgBox("导入文档模版发生错误！--" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        Finally
            If Not arrTables Is Nothing Then
                arrTables.Clear()
                arrTables = Nothing
            End If
            If Not dsImportData Is Nothing Then
                dsImportData.Dispose()
                dsImportData = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads the variable rows from the chosen file and the full VAR_VarManager table from
    ''' SysCommon.dat. It deletes the existing variables of the imported template, adds the new rows
    ''' and saves.
    ''' </summary>
    Private Sub ImportTemVar()
        Dim arrTables As ArrayList
        Dim dsImportData As DataSet
        Dim dsVarDatas As DataSet
        Dim drOldRow As DataRow, drNewRow As DataRow
        Try
            Dim strPrjFileName As String
            arrTables = New ArrayList
            arrTables.Add("VAR_VarManager")
            dsImportData = New DataSet
            If Not GetTableData(txtFilePath.Text, dsImportData, arrTables) = 0 Then
                arrTables.Clear()
                arrTables = Nothing
                dsImportData.Dispose()
                dsImportData = Nothing
                Exit Sub
            End If
            dsVarDatas = New DataSet
            strPrjFileName = System.IO.Directory.GetCurrentDirectory & "\SysCommon.dat"
            If Not GetTableData(strPrjFileName, dsVarDatas, arrTables) = 0 Then
                arrTables.Clear()
                arrTables = Nothing
                dsVarDatas.Dispose()
                dsVarDatas = Nothing
                Exit Sub
            End If
            If dsImportData.Tables("VAR_VarManager").Rows.Count > 0 Then
                Dim guidTE As Guid
                ' The template id comes from the first imported row only. Every existing variable
                ' with that id is deleted, whatever ids the other imported rows have.
                guidTE = CType(dsImportData.Tables("VAR_VarManager").Rows(0).Item("PRJTEMNoID"), Guid)
                Dim dataRows() As DataRow
                '先删除该模版的所有过期的变量
                dataRows = dsVarDatas.Tables("VAR_VarManager").Select("PRJTEMNoID='" & guidTE.ToString & "'")
                ' Delete only marks the rows in the DataSet; they are written out when SavePrj
                ' runs.
                For Each drOldRow In dataRows
                    drOldRow.Delete()
                Next
                ' Imported rows keep their original VARRowNoID values.
                CopyDataToDataTable(dsImportData.Tables("VAR_VarManager"), dsVarDatas.Tables("VAR_VarManager"))
                If Not SavePrj(strPrjFileName, dsVarDatas, Nothing) = 0 Then
                Else
                    dsVarDatas.AcceptChanges()
                    MsgBox("模版变量导入完成！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                End If
            End If
        Catch ex As Exception
            MsgBox("导入模版变量发生错误！--" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        Finally
            If Not arrTables Is Nothing Then
                arrTables.Clear()
                arrTables = Nothing
            End If
            If Not dsVarDatas Is Nothing Then
                dsVarDatas.Dispose()
                dsVarDatas = Nothing
            End If
            If Not dsImportData Is Nothing Then
                dsImportData.Dispose()
                dsImportData = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies a .tpx file into the template folder as .tpl. A new name is added to all three lists
    ''' and to the parallel arrays. An existing name replaces that entry's file after the user
    ''' confirms.
    ''' </summary>
    Private Sub ImportTemplate()
        Dim arrTables As ArrayList
        Dim entryIndex As Integer
        Dim dsImportData As DataSet
        Try
            dsImportData = New DataSet
            arrTables = New ArrayList
            arrTables.Add("TemplateInf")
            If Not GetTableData(txtFilePath.Text, dsImportData, arrTables) = 0 Then
                arrTables.Clear()
                arrTables = Nothing
                dsImportData.Dispose()
                dsImportData = Nothing
                Exit Sub
            End If
            If Not dsImportData Is Nothing Then
                Dim strNewFileName As String
                ' IsTENameExist returns 0 and sets entryIndex when a template of the same name is
                ' listed. A return value of 1, or -1 after an error, takes the branch that adds a
                ' new template.
                If Not IsTENameExist(CString(dsImportData.Tables("TemplateInf").Rows(0).Item("TEUName"), ""), entryIndex) = 0 Then '不存在同名的
                    Dim id As Integer
                    ' The new file keeps the import file's name with a .tpl extension; for
                    ' example, C:\a\Std.tpx becomes TemplatePath\Std.tpl. A file with that name is
                    ' overwritten.
                    strNewFileName = System.IO.Path.ChangeExtension(System.IO.Path.GetFileName(txtFilePath.Text), ".tpl")
                    strNewFileName = System.IO.Path.Combine(G_RegInfo.strTemplatePath, strNewFileName)
                    System.IO.File.Copy(txtFilePath.Text, strNewFileName, True)
                    lstTemplateSel.Items.Add(CString(dsImportData.Tables("TemplateInf").Rows(0).Item("TEUName"), ""))
                    lstTemVarSel.Items.Add(RTrim(CString(dsImportData.Tables("TemplateInf").Rows(0).Item("TEUName"), "")))
                    lstTemDocSel.Items.Add(RTrim(CString(dsImportData.Tables("TemplateInf").Rows(0).Item("TEUName"), "")))
                    ' The new index is the last item of lstTemplateSel, and both arrays grow to
                    ' that size so they stay parallel with the lists.
                    id = lstTemplateSel.Items.Count - 1
                    ReDim Preserve Me.m_strFileNames(id)
                    Me.m_strFileNames(id) = strNewFileName
                    ReDim Preserve Me.m_guidTE(id)
                    Me.m_guidTE(id) = CType(dsImportData.Tables("TemplateInf").Rows(0).Item("TEUID"), Guid)
                    MsgBox("导入会计制度模版--'" & Trim(CString(dsImportData.Tables("TemplateInf").Rows(0).Item("TEUName"), "")) & "' 完成！", _
                        MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                ElseIf MsgBox("该会计制度模版--'" & Trim(Me.lstTemplateSel.Items(entryIndex)) & " '已存在，确定要覆盖原来的吗？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
                    ' When overwriting, the existing entry's path is reused and the lists and
                    ' m_guidTE are left unchanged, even if the imported TEUID is different.
                    strNewFileName = Me.m_strFileNames(entryIndex)
                    System.IO.File.Copy(txtFilePath.Text, strNewFileName, True)
                    MsgBox("导入会计制度模版--'" & Trim(Me.lstTemplateSel.Items(entryIndex)) & "' 完成！", _
                        MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                End If
            End If
        Catch ex As Exception
            MsgBox("导入会计制度模版发生错误！--" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        Finally
            If Not arrTables Is Nothing Then
                arrTables.Clear()
                arrTables = Nothing
            End If
            If Not dsImportData Is Nothing Then
                dsImportData.Dispose()
                dsImportData = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Expands both paths with GetFullPath and trims trailing separators. It returns True when they
    ''' are equal or when strPath starts with the base plus a separator, ignoring case. For example,
    ''' with base C:\T, C:\T\a\b gives True, but C:\TX\b gives False because the prefix has to be
    ''' C:\T\.
    ''' </summary>
    Private Function IsPathInside(ByVal strBaseDir As String, ByVal strPath As String) As Boolean
        Dim strBase As String = System.IO.Path.GetFullPath(strBaseDir).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        Dim strFull As String = System.IO.Path.GetFullPath(strPath).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        If String.Compare(strFull, strBase, StringComparison.OrdinalIgnoreCase) = 0 Then
            Return True
        End If
        Return strFull.StartsWith(strBase & System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Marks every row of the table as deleted, so that a later save of the DataSet can remove
    ''' them.
    ''' </summary>
    Private Sub ClearDataFromDataTable(ByRef dtTable As DataTable)
        Dim drEachRow As DataRow
        For Each drEachRow In dtTable.Rows
            drEachRow.Delete()
        Next
        drEachRow = Nothing
    End Sub

    ''' <summary>
    ''' For each source row it creates a row in the destination table and copies every column by
    ''' name except TEMplate. The destination table must have every other source column, or the
    ''' assignment throws.
    ''' </summary>
    Private Sub CopyDataToDataTable(ByVal dtSourceDataTable As DataTable, ByRef dtDestDataTable As DataTable)
        Dim drSourceEachRow As DataRow
        Dim drDestNewRow As DataRow
        Dim dc As DataColumn
        Dim strColName As String
        For Each drSourceEachRow In dtSourceDataTable.Rows
            drDestNewRow = dtDestDataTable.NewRow()
            For Each dc In dtSourceDataTable.Columns
                strColName = dc.ColumnName
                '去掉模版名列
                If strColName <> "TEMplate" Then
                    drDestNewRow.Item(strColName) = drSourceEachRow.Item(dc)
                End If
            Next
            dtDestDataTable.Rows.Add(drDestNewRow)
            dc = Nothing
            drDestNewRow = Nothing
        Next
        drSourceEachRow = Nothing
    End Sub

    ''' <summary>
    ''' The path is cleared on a tab change so that a file chosen for one kind of data is not used
    ''' for another.
    ''' </summary>
    Private Sub tbcSysPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcSysPort.SelectedIndexChanged
        Me.txtFilePath.Text = ""
    End Sub

    ''' <summary>
    ''' Export mode shows the template and document selectors. Import mode hides them, because each
    ''' import takes everything from its file, and it shows a fixed hint label instead.
    ''' </summary>
    Private Sub rdbtnExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbtnExport.CheckedChanged
        If rdbtnExport.Checked Then
            Me.btnOK.Text = "导出(&E)"
            Me.lblFilePath.Text = "导出到文件"
            Me.lblTemplateSel.Visible = True
            Me.lstTemplateSel.Visible = True
            Me.lblTemVarSel.Visible = True
            Me.lstTemVarSel.Visible = True
            Me.lblTemDocSel.Visible = True
            Me.lstTemDocSel.Visible = True
            Me.lblDocSel.Visible = True
            Me.lstDocSel.Visible = True
            Me.lblTemVarDescribe.Width = 153
            Me.lblTemplateDescribe.Width = 153
            Me.lblDocTem.Visible = False
        Else
            Me.btnOK.Text = "导入(&I)"
            Me.lblFilePath.Text = "从文件导入"
            Me.lblTemplateSel.Visible = False
            Me.lstTemplateSel.Visible = False
            Me.lblTemVarSel.Visible = False
            Me.lstTemVarSel.Visible = False
            Me.lblTemDocSel.Visible = False
            Me.lstTemDocSel.Visible = False
            Me.lblDocSel.Visible = False
            Me.lstDocSel.Visible = False
            Me.lblTemVarDescribe.Width = 300
            Me.lblTemplateDescribe.Width = 300
            Me.lblDocTem.Visible = True
            Me.lblDocTem.Text = "导入文档模版。"
            Me.lblDocTem.Location = New Point(20, 20)
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Compares names case-insensitively after trimming trailing spaces, so "abc " matches "ABC".
    ''' It returns 0 with the list index of the first match, 1 when there is no match, and -1 if an
    ''' exception occurs.
    ''' </summary>
    Private Function IsTENameExist(ByVal strTEName As String, ByRef intListIndex As Integer) As Integer
        Try
            ' index starts at 0 and follows the position of each list item.
            Dim index As Integer
            For Each strTE As String In Me.lstTemplateSel.Items
                If RTrim(UCase(strTE)).Equals(RTrim(UCase(strTEName))) Then
                    intListIndex = index '会计制度模版列表中的索引
                    Return 0
                End If
                index += 1
            Next
            Return 1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Fills lstDocSel with the TEMName values of cached entries whose PRJTEMNoID matches the
    ''' selected template, then selects the first one if there is any.
    ''' </summary>
    Private Sub lstTemDocSel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTemDocSel.SelectedIndexChanged
        Dim guidTE As Guid
        ' The list index is used directly as the array index, which relies on m_guidTE staying in
        ' the same order as lstTemDocSel.
        guidTE = Me.m_guidTE(Me.lstTemDocSel.SelectedIndex)
        Dim dataRows() As DataRow
        dataRows = Me.m_dsTemDoc.Tables("TEM_TemManager").Select("PRJTEMNoID='" & guidTE.ToString & "'")
        Me.lstDocSel.Items.Clear()
        If dataRows.Length > 0 Then
            Dim drEachRow As DataRow
            For Each drEachRow In dataRows
                Me.lstDocSel.Items.Add(RTrim(CString(drEachRow.Item("TEMName"), "")))
            Next
        End If

        If Me.lstDocSel.Items.Count > 0 Then Me.lstDocSel.SelectedIndex = 0
    End Sub

#End Region
End Class
