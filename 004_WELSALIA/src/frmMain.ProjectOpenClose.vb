' Opens, creates and closes project files for the main MDI form, and keeps the loaded project in
' shared globals: G_DataSet, G_ProjectFileName and G_DataSet_Default. Opening reads a fixed list
' of metadata tables from the project file, then the data tables those metadata rows name, and
' upgrades older template layouts. It then rebuilds a default dataset from the project's template.
' Creating a project copies a chosen template to a new file, adds more tables and data, writes
' them back and then sets the same globals. Closing asks whether to save changed child windows,
' then closes windows, backs up and clears the globals; each successful open or create updates the
' recent-file menu.
Option Strict Off
Option Explicit On 
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region "常量定义"
#End Region

#Region "窗体变量"
#End Region
#Region "打开文件，建立新文件，和已打开的文件"
    ''' <summary>
    ''' Loads the project file into a fresh G_DataSet in two passes: first the fixed metadata
    ''' tables, then the data tables whose names those metadata rows list. Every failure is
    ''' signalled by a Throw: a missing file, unreadable tables or a failed save. The Catch then
    ''' leaves G_DataSet Nothing and G_ProjectFileName empty, so the rest of the form sees no open
    ''' project. If strTransfedOldPrjFlag equals FLAG_OLD_PROJECT, the project is fully recalculated
    ''' and saved. strTemplateName, when given, overrides the template named in TemplateInf.
    ''' </summary>
    Private Sub MenuOpenClick_Sub(ByVal strOpenedProjectName As String, Optional ByVal strTransfedOldPrjFlag As String = "", Optional ByVal strTemplateName As String = "")
        Dim alTableList As ArrayList
        Dim dr As DataRow
        Dim tempDs As DataSet

        Try
            If System.IO.File.Exists(strOpenedProjectName) = True Then
                alTableList = New ArrayList
                ' G_DataSet is replaced before anything is read, so the previously loaded data is
                ' gone even if this open fails.
                basGlobalVar.G_DataSet = New System.Data.DataSet
                tempDs = New DataSet
                alTableList.Clear()
                ' These metadata tables are read first because TableInf and Receipts_Inf supply
                ' the names of the data tables read in the second pass.
                alTableList.Add("TemplateInf")
                alTableList.Add("TableInf")
                alTableList.Add("FieldInf")
                alTableList.Add("RowInf")
                alTableList.Add("RelationInf")
                alTableList.Add("PrintGroupInf")
                alTableList.Add("INF_ProjectInf")
                alTableList.Add("INF_AssetFirmInf")
                alTableList.Add("INF_EvaluateInf")
                alTableList.Add("INF_GroupInf")
                alTableList.Add("Receipts_CS")
                alTableList.Add("Receipts_Inf")
                alTableList.Add("Receipts_RowInf")
                alTableList.Add("Receipts_RelationInf")
                alTableList.Add("Table_FixRow")

                'if TabCNHInf not exists,add it
                lblStatus2.Text = "正在检查项目完整性，请稍候..."
                lblStatus2.Refresh()
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                ' Probe read of TabCNHInf alone into a throwaway dataset; 0 is the success result
                ' this file checks for everywhere.
                Dim TableListTmp As ArrayList = New ArrayList
                TableListTmp.Clear()
                TableListTmp.Add("TabCNHInf")

                If GetTableData(strOpenedProjectName, tempDs, TableListTmp) = 0 Then
                    ' The table could be read, so it simply joins the main read list.
                    alTableList.Add("TabCNHInf")

                    Dim blnGetFlag As Boolean = False

                Else

                    ' Otherwise the table is built into the still-empty G_DataSet and passed to
                    ' NewDB with the project file; AcceptChanges then marks its rows unchanged
                    ' before the main read.
                    AddCNH_new(G_DataSet)
                    Dim blnGetFlag As Boolean = True
                    If NewDB(strOpenedProjectName, G_DataSet, False) = 0 Then

                        G_DataSet.AcceptChanges()
                    End If
                End If

                ' Formula index tables are built from the freshly loaded metadata before anything
                ' else uses it.
                If GetTableData(strOpenedProjectName, G_DataSet, alTableList) = 0 Then
                    CreateFormularIndexTable(G_DataSet)
                    CreateReFormularIndexTable(G_DataSet)

                    '新加入，检查模版版本号
                    lblStatus2.Text = "正在检查项目模版版本，请稍候..."
                    lblStatus2.Refresh()

                    ' CheckTplDBIntVersion may change both the file's schema and G_DataSet; its
                    ' result does not stop the open.
                    If CheckTplDBIntVersion(strOpenedProjectName, G_DataSet) <> 0 Then
                    End If
                    lblStatus2.Text = "正在打开项目，请稍候..."
                    lblStatus2.Refresh()
                    '补上ID表当中的数据
                    alTableList.Clear()

                    For Each dr In G_DataSet.Tables("TableInf").Rows
                        alTableList.Add(RTrim(CString(dr("TBUName"), "")))
                    Next

                    '正向计算需要加入所有的ReceiptTable表数据
                    For Each dr In G_DataSet.Tables("Receipts_Inf").Rows
                        alTableList.Add(RTrim(dr("RSName")))
                    Next
                    If GetTableData(strOpenedProjectName, G_DataSet, alTableList) <> 0 Then
                        MsgBox(USW_OPENFILE_ERROR, MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
                        Throw New Exception
                    Else
                        ' For a converted old project, AcceptChanges first commits the loaded
                        ' state. The tables are then recalculated with FLAG_OLD_PROJECT and saved
                        ' back to the same file, and a failed save throws into the Catch.
                        If strTransfedOldPrjFlag = FLAG_OLD_PROJECT Then '如果是转换过来的老版本项目，需要重新计算汇总表末行和汇兑损益表中的数据

                            m_ProgressBarRaiser = PGBRAISER_CALCALL
                            G_DataSet.AcceptChanges()
                            CaculateAllTable(CACULATE_MENTHOD_HB, FLAG_OLD_PROJECT)
                            If SavePrj(strOpenedProjectName, G_DataSet, Nothing) <> 0 Then
                                Throw New Exception
                            End If


                        End If
                        ' CheckPrjCoherence runs between two AcceptChanges calls, so whatever it
                        ' adjusts becomes the committed baseline.
                        G_DataSet.AcceptChanges()
                        CheckPrjCoherence(strOpenedProjectName)
                        G_DataSet.AcceptChanges()
                        G_ProjectFileName = strOpenedProjectName
                        ' The title is appended to, not replaced; ClosePrjEvents resets it to the
                        ' bare application title before the next open.
                        Me.Text = Me.Text + G_ProjectFileName

                        '显示近期打开文件的打开文件名
                        SetRecFileList(G_ProjectFileName)
                    End If
                Else
                    'PROMPT:现在的打开的数据库中缺少必要的表，请重新选择数据库

                    MsgBox(USW_OPENFILE_ERROR, MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
                    Throw New Exception
                End If
            Else
                MsgBox(USW_FILE_NOT_EXISTED, MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
                Throw New Exception
            End If
            ' Reached only when every step above succeeded; it rebuilds G_DataSet_Default from
            ' the template the project was made from (named in its TemplateInf when the caller,
            ' like the recent-file list, passes no template name).
            If strTemplateName = "" Then strTemplateName = Trim(CString(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUName"), ""))
            ' The template path is the template folder plus the name plus ".tpl"; for example, a
            ' name A gives A.tpl inside strTemplatePath.
            G_PrjUsedTemplate = System.IO.Path.Combine(G_RegInfo.strTemplatePath, strTemplateName & ".tpl")
            GetDefaultDataSet(G_PrjUsedTemplate)


            Me.Cursor = System.Windows.Forms.Cursors.Default
        Catch
            ' Cleanup after any failure: whatever was loaded is dropped and no project file name
            ' stays registered.
            If Not alTableList Is Nothing Then
                alTableList.Clear()
                alTableList = Nothing
            End If

            If Not G_DataSet Is Nothing Then
                G_DataSet = Nothing
            End If

            G_ProjectFileName = ""
        End Try
    End Sub
    ''' <summary>
    ''' Reads TEVersion from the first TemplateInf row. "Ver1.54" and an empty version need no
    ''' change, and any other value is treated as the older layout. For that layout, FieldInf gets
    ''' FDPrintName and FDPrintGroupID in the file through SQL and in the in-memory table, and
    ''' PrintGroupInf is built and created in the file. Returns 0 on success and -1 if any step
    ''' throws, including when TemplateInf has no row.
    ''' </summary>
    Private Function CheckTplDBIntVersion(ByVal ProjectFileName As String, ByRef dtOpDataSet As DataSet) As Integer
        Dim strCommand As String
        Dim alSql As ArrayList
        Dim strVersion As String

        Try
            strVersion = Trim(CString(dtOpDataSet.Tables("TemplateInf").Rows(0).Item("TEVersion"), ""))
            Select Case strVersion

                Case "Ver1.54"

                Case ""
                    GoTo NormExit

                Case Else
                    alSql = New ArrayList

                    '添加表FieldInf的列FDPrintName和FDPrintGroupID
                    strCommand = String.Format("ALTER TABLE [{0}] ADD COLUMN [{1}] TEXT(64),[{2}] GUID", "FieldInf", "FDPrintName", "FDPrintGroupID")
                    alSql.Add(strCommand)
                    If DoExecSQLCommand(ProjectFileName, alSql) <> 0 Then
                        Throw New Exception
                    End If

                    '数据整理
                    dtOpDataSet.Tables("FieldInf").Columns.Add("FDPrintName", GetType(String))
                    dtOpDataSet.Tables("FieldInf").Columns.Add("FDPrintGroupID", GetType(Guid))
                    dtOpDataSet.Tables("FieldInf").AcceptChanges()

                    'AddTable_PrintGroupInf表
                    AddTablePrtGrpDefine(dtOpDataSet)
                    If NewTable(ProjectFileName, dtOpDataSet.Tables("PrintGroupInf")) <> 0 Then
                        Throw New Exception
                    End If
                    dtOpDataSet.Tables("PrintGroupInf").AcceptChanges()
            End Select

NormExit:
            CheckTplDBIntVersion = 0

        Catch excp As Exception
            CheckTplDBIntVersion = -1
        Finally
            If Not alSql Is Nothing Then
                alSql = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' For every TableInf row, appends one FieldInf row named FDGzdgState to that table's fields,
    ''' numbered after the existing ones. It has width 0, FDType 2, zero flags and no print group.
    ''' The rows are added only in memory. An exception ends the loop and leaves the rows added so
    ''' far.
    ''' </summary>
    Function AddGZDGColumn(ByRef dsNewPrj As DataSet) As Boolean
        Dim dr As DataRow
        Dim flds() As DataRow
        Dim drNew As DataRow
        Dim TotalCount As Object = -1
        Dim curCount As Integer
        Dim tableNames() As String
        Dim tableName As String
        Dim tbuIDs() As String
        Dim tbuID As String
        Try
            Dim drTmps() As DataRow = dsNewPrj.Tables("TableInf").Select
            ReDim tableNames(drTmps.Length - 1)
            ReDim tbuIDs(drTmps.Length - 1)
            For Each dr In drTmps
                tableName = dr.Item("TBUName").ToString
                tableName = tableName.Trim
                tbuID = dr.Item("TBUID").ToString
                tbuID = tbuID.Trim
                ' Counts the fields already belonging to this table by its trimmed ID; for
                ' example, 5 existing rows give the new field FDDisplayNo 6.
                flds = dsNewPrj.Tables("FieldInf").Select("TBUID= '" & tbuID & "'")
                curCount = flds.Length + 1
                TotalCount = TotalCount + 1
                drNew = dsNewPrj.Tables("FieldInf").NewRow
                ' TBUID is stored as the GUID that GetGUIDByStr makes from the trimmed text, not
                ' as the text itself.
                drNew("TBUID") = GetGUIDByStr(tbuID)

                drNew("FDUID") = System.Guid.NewGuid
                drNew("FDName") = "FDGzdgState"
                drNew("FDDescribe") = ""
                drNew("FDType") = Val("2")
                drNew("FDDisplayNo") = curCount
                drNew("FDDisplayWidth") = 0
                ' The default and print widths copy the display width, so all three start at 0.
                drNew("FDDisplayWidthDefault") = drNew("FDDisplayWidth")
                drNew("FDDisplayWidthPrint") = drNew("FDDisplayWidth")
                drNew("FDDigitsOfDecimal") = 0
                drNew("FDRowState") = 0
                drNew("FDTextLength") = 0
                drNew("FDPrintFlag") = 0
                drNew("FDForDeclare") = 0
                drNew("FDForSubTotal") = 0
                drNew("FDAnalysisUsed") = 0

                '报表格式中加入到表段定义中的字段，才能打印出来，字段名称都是另存一列的
                drNew("FDPrintName") = ""
                drNew("FDPrintGroupID") = DBNull.Value
                dsNewPrj.Tables("FieldInf").Rows.Add(drNew)
                drNew = Nothing

            Next
        Catch except As Exception
        End Try
    End Function
    ''' <summary>
    ''' Creating a project is delegated entirely to zcpgGetNew.
    ''' </summary>
    Private Sub MenuNewClick_Sub(ByVal strProjectNo As String)
        '新加入1.52版，新建项目
        zcpgGetNew(strProjectNo)
    End Sub

    ''' <summary>
    ''' Builds the project path as strProjectNo with a .zpg extension inside strSysDataPath; for
    ''' example, P1 gives P1.zpg. The file is made from a template the user picks, after the user
    ''' fills in project information. Cancelling either dialog returns before any file is written.
    ''' On success, a copy of the new dataset becomes G_DataSet, and the default dataset, formula
    ''' indexes, title and recent-file list are set as on open.
    ''' </summary>
    Private Sub zcpgGetNew(ByVal strProjectNo As String)
        Dim strNewProject, strNewPrjDirectory As String
        Dim alTableList As System.Collections.ArrayList
        Dim dsNewPrj As DataSet
        Dim frmPInf As frmPrjInfo
        Dim frmTPL As frmOpenTPL

        strNewProject = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strProjectNo)
        strNewProject = System.IO.Path.ChangeExtension(strNewProject, ".zpg")

        If strNewProject = "" Then
            Return
        End If

        'generate file list
        frmOpenTPL.TemplatePath = G_RegInfo.strTemplatePath
        frmTPL = New frmOpenTPL()
        ' Any result other than OK abandons creation before anything is written.
        If frmTPL.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        dsNewPrj = New DataSet
        'add Basic Setting Tables
        AddBasicPrjTables(dsNewPrj, strProjectNo)

        'shows prj information input dialog
        frmPInf = New frmPrjInfo(dsNewPrj)
        If frmPInf.ShowDialog() = DialogResult.OK Then

            lblStatus2.Text = "开始新建项目所需表，请稍候..."
            lblStatus2.Refresh()
            m_ProgressBarRaiser = PGBRAISER_NEWPRJ

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            strNewPrjDirectory = System.IO.Path.GetDirectoryName(strNewProject)
            If Not System.IO.Directory.Exists(strNewPrjDirectory) Then
                System.IO.Directory.CreateDirectory(strNewPrjDirectory)
            End If

            ' This overload of File.Copy does not overwrite: the project file must not exist yet,
            ' or IOException is thrown, and nothing in this method catches it.
            System.IO.File.Copy(frmTPL.GetTPLName, strNewProject)
            G_PrjUsedTemplate = frmTPL.GetTPLName

            alTableList = New System.Collections.ArrayList
            alTableList.Add("TemplateInf")
            alTableList.Add("TableInf")
            alTableList.Add("FieldInf")
            alTableList.Add("RowInf")
            alTableList.Add("RelationInf")
            alTableList.Add("PrintGroupInf")
            ' AddWidthColumn changes the copied file before it is read and AddColumn after it;
            ' GetDefaultDataSet calls both before reading.
            AddWidthColumn(strNewProject)
            If GetTableData(strNewProject, dsNewPrj, alTableList) = 0 Then

                AddColumn(strNewProject)
                ' Extra tables, data and receipt tables are all added in memory; the single NewDB
                ' call then writes dsNewPrj into the new file.
                AddMorePrjTables(dsNewPrj)
                AddData(dsNewPrj)
                AddSJ_MarPrjObjectTables(dsNewPrj)
                AddReceiptTable(dsNewPrj)
                If NewDB(strNewProject, dsNewPrj, False) = 0 Then
                    lblStatus2.Text = "项目：" + strProjectNo + " 已成功创建完成！"
                    lblStatus2.Refresh()

                    dsNewPrj.AcceptChanges()
                    G_ProjectFileName = strNewProject

                    ' Copy gives G_DataSet its own tables, independent of dsNewPrj, which is
                    ' disposed below.
                    G_DataSet = New DataSet
                    G_DataSet = dsNewPrj.Copy()

                    ' GetDefaultDataSet works on its own scratch file, so the new project file is
                    ' not touched.
                    GetDefaultDataSet(G_PrjUsedTemplate)
                    CreateFormularIndexTable(G_DataSet)
                    CreateReFormularIndexTable(G_DataSet)

                    Me.Text = Me.Text + G_ProjectFileName

                    SetRecFileList(G_ProjectFileName)
                Else
                    MsgBox("保存数据失败！", MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
                End If

                lblStatus2.ResetText()
                m_ProgressBarRaiser = PGBRAISER_NONE
            End If

            alTableList = Nothing
        End If
        ' Reached on every path after the template dialog, so dsNewPrj is disposed even when the
        ' info dialog was cancelled or NewDB failed.
        dsNewPrj.Dispose()


        dsNewPrj = Nothing
        ' This applies to whatever G_DataSet holds: the new copy on success, or a project loaded
        ' earlier otherwise.
        If Not G_DataSet Is Nothing Then
            G_DataSet.AcceptChanges()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Repeats the creation steps of zcpgGetNew without dialogs, on a scratch file named
    ''' DataTmp.zpg in the system data folder. The result, G_DataSet_Default, holds the template's
    ''' metadata plus the tables and data a fresh project gets. The scratch file is deleted once its
    ''' contents are copied. If GetTableData fails, G_DataSet_Default keeps its previous value and
    ''' the scratch file stays.
    ''' </summary>
    Public Sub GetDefaultDataSet(ByVal Template As String)
        Dim strNewProject, strNewPrjDirectory, strTempName As String
        Dim alTableList As System.Collections.ArrayList
        Dim dsNewPrj As DataSet
        Dim frmPInf As frmPrjInfo
        Dim frmTPL As frmOpenTPL
        strTempName = "DataTmp"
        strNewProject = System.IO.Path.Combine(G_RegInfo.strSysDataPath, strTempName)
        strNewProject = System.IO.Path.ChangeExtension(strNewProject, ".zpg")

        If strNewProject = "" Then
            Return
        End If
        'generate file list
        dsNewPrj = New DataSet
        'add Basic Setting Tables
        AddBasicPrjTables(dsNewPrj, strTempName)
        strNewPrjDirectory = System.IO.Path.GetDirectoryName(strNewProject)
        If Not System.IO.Directory.Exists(strNewPrjDirectory) Then
            System.IO.Directory.CreateDirectory(strNewPrjDirectory)
        End If
        ' DataTmp.zpg is this routine's own scratch copy; one left by an earlier run is replaced.
        System.IO.File.Copy(Template, strNewProject, True)
        alTableList = New System.Collections.ArrayList

        alTableList.Add("TemplateInf")
        alTableList.Add("TableInf")
        alTableList.Add("FieldInf")
        alTableList.Add("RowInf")
        alTableList.Add("RelationInf")
        alTableList.Add("PrintGroupInf")
        AddWidthColumn(strNewProject)
        AddColumn(strNewProject)
        If GetTableData(strNewProject, dsNewPrj, alTableList) = 0 Then
            AddMorePrjTables(dsNewPrj)
            AddData(dsNewPrj)
            AddSJ_MarPrjObjectTables(dsNewPrj)
            AddReceiptTable(dsNewPrj)
            ' NewDB's result is not checked; G_DataSet_Default is filled from the in-memory
            ' dataset either way.
            If NewDB(strNewProject, dsNewPrj, False) = 0 Then
            End If
            G_DataSet_Default = New DataSet
            G_DataSet_Default = dsNewPrj.Copy()
            System.IO.File.Delete(strNewProject)
        End If
    End Sub


#End Region
    ''' <summary>
    ''' Does nothing when no project is loaded. If any data or receipt window reports changes, the
    ''' user is asked Yes/No/Cancel. Yes saves through SaveAllChildData and No discards through
    ''' RejectAllTableDataChanges. Cancel sets the ByRef blnIsCancel and returns before anything is
    ''' closed, so the caller can stop. Otherwise, ClosePrjEvents tears the project down and
    ''' m_ProcessTBDSN, if set, is killed and released.
    ''' </summary>
    Private Sub PromptUser_ClosePrj(Optional ByRef blnIsCancel As Boolean = False, Optional ByVal blnIsOpen As Boolean = False)
        Dim msgResult As MsgBoxResult
        If G_DataSet Is Nothing OrElse G_ProjectFileName = "" Then
            Exit Sub
        End If

        If IsCosDataTablesChanged Then

            Dim strPrjNameWithoutExt As String
            strPrjNameWithoutExt = Trim(System.IO.Path.GetFileNameWithoutExtension(G_ProjectFileName))

            msgResult = MsgBox("数据已经更改！是否保存？(" + strPrjNameWithoutExt + ")", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, MSGTITLE_ZCPG)
            Select Case msgResult
                Case MsgBoxResult.Yes


                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    lblStatus2.Text = "正在保存项目，请稍候..."
                    lblStatus2.Refresh()

                    ' Invalidate and Update repaint now, so the status text shows before the save
                    ' blocks the UI thread.
                    Me.Invalidate()
                    Me.Update()
                    SaveAllChildData()

                Case MsgBoxResult.No
                    RejectAllTableDataChanges()
                Case MsgBoxResult.Cancel
                    blnIsCancel = True
                    Exit Sub
            End Select
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ClosePrjEvents(blnIsOpen)


        If m_ProcessTBDSN IsNot Nothing Then
            ' Close and Dispose only release this object's handle; Kill is what ends the external
            ' process.
            m_ProcessTBDSN.Kill()
            m_ProcessTBDSN.Close()
            m_ProcessTBDSN.Dispose()
            m_ProcessTBDSN = Nothing
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        lblStatus1.Text = ""
    End Sub


#Region "关闭项目"

    ''' <summary>
    ''' Nothing is saved unless CheckCurrentSystemExecute(True) returns 0. Each MDI child is saved
    ''' through SaveOneChildData. If a data or receipt window had changes, the project is then
    ''' saved, recalculated with CACULATE_MENTHOD_HB and saved again. Errors are caught without a
    ''' message. Finally always restores the status text, progress raiser and cursor.
    ''' </summary>
    Private Sub SaveAllChildData()

        '如果是在查询模式下，则不保存任何数据
        If Not CheckCurrentSystemExecute(True) = 0 Then
            Exit Sub
        End If

        Dim bNeedCaculateAgain As Boolean = False
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim frmChild As FrmMdiChild
            Dim blnIsFromSaveAllBtn As Boolean = True

            For Each frmChild In Me.MdiChildren


                ' IsDataChanged is read before SaveOneChildData runs for the same window, so the
                ' flag reflects edits made before this save.
                If frmChild.FormStyle = GetMdiChildFormStyle.FrmDataChild Then
                    Dim frmChild1 As FrmDataChild
                    ' Option Strict Off allows this implicit downcast; FormStyle is checked first
                    ' so the window is of the cast type.
                    frmChild1 = frmChild
                    If frmChild1.IsDataChanged Then
                        bNeedCaculateAgain = True
                    End If
                ElseIf frmChild.FormStyle = GetMdiChildFormStyle.FrmReceiptData Then
                    Dim frmChild1 As FrmReceiptData
                    frmChild1 = frmChild
                    If frmChild1.IsDataChanged Then
                        bNeedCaculateAgain = True
                    End If
                End If

                SaveOneChildData(frmChild, blnIsFromSaveAllBtn)

            Next
            If bNeedCaculateAgain Then
                'PROMPT:保存数据中即保存数据文件中
                lblStatus2.Text = "保存数据中..."
                lblStatus2.Refresh()

                m_ProgressBarRaiser = PGBRAISER_SAVE
                ' The first save stores the children's data, and AcceptChanges commits it before
                ' recalculating. The second save stores the recalculated totals, and a failed save
                ' skips everything after it.
                If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                    Throw New Exception

                End If

                G_DataSet.AcceptChanges()
                'PROMPT:汇总数据中
                lblStatus2.Text = "汇总数据中..."
                lblStatus2.Refresh()
                m_ProgressBarRaiser = PGBRAISER_CALCALL
                CaculateAllTable(CACULATE_MENTHOD_HB, "")

                If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                    Throw New Exception
                End If
                G_DataSet.AcceptChanges()

            End If


        Catch excp As Exception

        Finally

            lblStatus2.ResetText()
            m_ProgressBarRaiser = PGBRAISER_NONE
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Each data and receipt window rejects its own changes. G_DataSet.RejectChanges then returns
    ''' every table to its state at the last AcceptChanges. Other window kinds are left alone.
    ''' </summary>
    Private Sub RejectAllTableDataChanges()
        Dim frmChild As FrmMdiChild

        For Each frmChild In Me.MdiChildren
            If frmChild.FormStyle = GetMdiChildFormStyle.FrmDataChild Then
                Dim frmChild1 As FrmDataChild
                frmChild1 = frmChild
                frmChild1.RejectTableDataChanges()
            ElseIf frmChild.FormStyle = GetMdiChildFormStyle.FrmReceiptData Then
                Dim frmChild1 As FrmReceiptData
                frmChild1 = frmChild
                frmChild1.RejectTableDataChanges()
            End If
        Next

        G_DataSet.RejectChanges()

    End Sub

    ''' <summary>
    ''' Returns True as soon as one data or receipt window reports IsDataChanged; other window kinds
    ''' are not consulted, so they never trigger the save prompt.
    ''' </summary>
    Private Function IsCosDataTablesChanged() As Boolean
        Dim frmChild As FrmMdiChild
        Dim blnIsChanged As Boolean = False

        For Each frmChild In Me.MdiChildren
            If frmChild.FormStyle = GetMdiChildFormStyle.FrmDataChild Then
                Dim frmChild1 As FrmDataChild
                frmChild1 = frmChild
                If frmChild1.IsDataChanged Then
                    blnIsChanged = True
                    Exit For
                End If
            ElseIf frmChild.FormStyle = GetMdiChildFormStyle.FrmReceiptData Then
                Dim frmChild1 As FrmReceiptData
                frmChild1 = frmChild
                If frmChild1.IsDataChanged Then
                    blnIsChanged = True
                    Exit For
                End If
            End If
        Next
        Return blnIsChanged
    End Function

    ''' <summary>
    ''' The group window and its three datasets are released only when m_frmGroup is set. Child
    ''' windows stay open when blnIsOpen is True. The timer is stopped first. Backup runs only when
    ''' intSysIsAutoBackup is at least 1, while G_DataSet and G_ProjectFileName are still set;
    ''' expired backups are deleted on every call. Only then are the globals cleared, the buttons
    ''' and tree disabled and the title reset.
    ''' </summary>
    Private Sub ClosePrjEvents(Optional ByVal blnIsOpen As Boolean = False)

        If m_frmGroup IsNot Nothing Then
            m_frmGroup.Close()
            m_frmGroup = Nothing
            If G_DataSetGroup IsNot Nothing Then
                G_DataSetGroup.Dispose()
                G_DataSetGroup = Nothing
            End If
            If G_DataSetFilialeT2 IsNot Nothing Then
                G_DataSetFilialeT2.Dispose()
                G_DataSetFilialeT2 = Nothing
            End If
            If G_DataSetFilialeT5 IsNot Nothing Then
                G_DataSetFilialeT5.Dispose()
                G_DataSetFilialeT5 = Nothing
            End If
        End If

        If blnIsOpen = False Then
            Dim frmChild As FrmMdiChild
            ' MdiChildren returns an array, so closing windows inside the loop does not change
            ' what is enumerated.
            For Each frmChild In Me.MdiChildren
                frmChild.Close()
                frmChild = Nothing
            Next
        End If

        timerStop() ' need to stop timer
        If (G_RegInfo.intSysIsAutoBackup >= 1) Then
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            AutoBackUpPrj()
            Cursor = System.Windows.Forms.Cursors.Default
        End If


        DelDueBackUpFile()


        If Not G_DataSet Is Nothing Then
            G_DataSet.Dispose()
            G_DataSet = Nothing
        End If
        If G_ProjectFileName <> "" Then
            G_ProjectFileName = ""
        End If
        Button_Use(False)

        InitTreeViewMenuState(False)
        Me.Text = "资产评估系统 "

    End Sub


    ''' <summary>
    ''' Keeps four recent-file slots with the given name moved to slot 1. A new name shifts every
    ''' entry down and drops slot 4. A name already in slot k shifts only the slots above it down
    ''' one; for example, A,B,C,D and opening C give C,A,B,D. A name already in slot 1 reaches the
    ''' final Else and stays put.
    ''' </summary>
    Private Sub SetRecFileList(ByVal strOpenedFileName As String)
        '系统中纪录用户近期打开的四个系统文件的打开文件名

        If strOpenedFileName <> G_RegInfo.strRecentFileList1 AndAlso strOpenedFileName <> G_RegInfo.strRecentFileList2 AndAlso _
           strOpenedFileName <> G_RegInfo.strRecentFileList3 AndAlso strOpenedFileName <> G_RegInfo.strRecentFileList4 Then
            G_RegInfo.strRecentFileList4 = G_RegInfo.strRecentFileList3
            G_RegInfo.strRecentFileList3 = G_RegInfo.strRecentFileList2
            G_RegInfo.strRecentFileList2 = G_RegInfo.strRecentFileList1
            G_RegInfo.strRecentFileList1 = strOpenedFileName

        ElseIf strOpenedFileName = G_RegInfo.strRecentFileList2 Then

            G_RegInfo.strRecentFileList2 = G_RegInfo.strRecentFileList1
            G_RegInfo.strRecentFileList1 = strOpenedFileName
            
        ElseIf strOpenedFileName = G_RegInfo.strRecentFileList3 Then

            G_RegInfo.strRecentFileList3 = G_RegInfo.strRecentFileList2
            G_RegInfo.strRecentFileList2 = G_RegInfo.strRecentFileList1
            G_RegInfo.strRecentFileList1 = strOpenedFileName

        ElseIf strOpenedFileName = G_RegInfo.strRecentFileList4 Then

            G_RegInfo.strRecentFileList4 = G_RegInfo.strRecentFileList3
            G_RegInfo.strRecentFileList3 = G_RegInfo.strRecentFileList2
            G_RegInfo.strRecentFileList2 = G_RegInfo.strRecentFileList1
            G_RegInfo.strRecentFileList1 = strOpenedFileName

        Else
            G_RegInfo.strRecentFileList1 = strOpenedFileName


        End If

        ' Each menu text is rebuilt as an accelerator prefix plus the path; items with a non-blank
        ' path are enabled, and this method never disables one.
        mnuRecFirstFile.Text = "&1 "
        mnuRecSecondFile.Text = "&2 "
        mnuRecThirdFile.Text = "&3 "
        mnuRecFourthFile.Text = "&4 "

        mnuRecFirstFile.Text = mnuRecFirstFile.Text + G_RegInfo.strRecentFileList1
        mnuRecSecondFile.Text = mnuRecSecondFile.Text + G_RegInfo.strRecentFileList2
        mnuRecThirdFile.Text = mnuRecThirdFile.Text + G_RegInfo.strRecentFileList3
        mnuRecFourthFile.Text = mnuRecFourthFile.Text + G_RegInfo.strRecentFileList4

        If Trim(G_RegInfo.strRecentFileList1) <> "" Then
            mnuRecFirstFile.Enabled = True
        End If
        If Trim(G_RegInfo.strRecentFileList2) <> "" Then
            mnuRecSecondFile.Enabled = True
        End If
        If Trim(G_RegInfo.strRecentFileList3) <> "" Then
            mnuRecThirdFile.Enabled = True
        End If
        If Trim(G_RegInfo.strRecentFileList4) <> "" Then
            mnuRecFourthFile.Enabled = True
        End If
    End Sub
#End Region

#Region "关闭子项目"
    ''' <summary>
    ''' Calls the window's own SaveData according to FormStyle, and other styles are ignored. Only
    ''' FrmDataChild saves conditionally on IsDataChanged, and it clears its undo/redo history even
    ''' when nothing was saved. Receipt windows always get SaveData(False), whatever
    ''' blnIsFromSaveAllBtn is. Errors are caught, and Finally resets the cursor, also after the
    ''' early Exit Sub.
    ''' </summary>
    Private Sub SaveOneChildData(ByRef frmChild As FrmMdiChild, Optional ByVal blnIsFromSaveAllBtn As Boolean = False)
        Try
            If (frmChild Is Nothing) Then
                Exit Sub
            Else
                Me.Cursor = Cursors.WaitCursor
                Select Case frmChild.FormStyle
                    Case GetMdiChildFormStyle.FrmDataChild
                        Dim frmChild1 As FrmDataChild
                        frmChild1 = frmChild
                        If frmChild1.IsDataChanged Then
                            frmChild1.SaveData(blnIsFromSaveAllBtn)
                        End If
                        frmChild1.ClearUndoRedoAfterSave()
                    Case GetMdiChildFormStyle.Frm_back
                        Dim frmChild1 As frmBack
                        frmChild1 = frmChild
                        frmChild1.SaveData()
                    Case GetMdiChildFormStyle.frmAttach
                        Dim frmChild1 As frmAttach
                        frmChild1 = frmChild
                        frmChild1.SaveData()


                        '附表关联
                    Case GetMdiChildFormStyle.frmTrial_Market
                        Dim frmChild1 As frmTrial_Market
                        frmChild1 = frmChild
                        frmChild1.SaveData()

                        '人员信息存盘
                    Case GetMdiChildFormStyle.frmPersonInfo
                        Dim frmChild1 As frmPersonInfo
                        frmChild1 = frmChild
                        frmChild1.SaveData()
                    Case GetMdiChildFormStyle.FrmReceiptData
                        Dim frmChild1 As FrmReceiptData
                        frmChild1 = frmChild
                        frmChild1.SaveData(False)
                End Select
            End If
        Catch excp As Exception
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End Try
    End Sub


#End Region
End Class
