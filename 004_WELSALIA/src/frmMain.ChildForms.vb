' Persists window layout and user settings to the registry, drives the status-bar progress display
' during long operations, and opens or reuses MDI child windows chosen by a numeric style code.
' WriteToReg copies the current window bounds and the shared G_RegInfo settings into the
' application's key under HKEY_LOCAL_MACHINE. AddWithProgress is called once per step by
' long-running work, and it reads m_ProgressBarRaiser to choose its status text, so callers must
' set that field before the first call. The label click handlers record the active label through
' SetActiveLabel and then call CreateChildForm. CreateChildForm checks for an open project, looks
' for an existing child with SearchMDIChild, and either activates that child or builds and shows a
' new one.
Option Strict Off
Option Explicit On


Imports System
Imports C1.Win.C1Report
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Runtime.InteropServices


Imports C1.Win.C1FlexGrid
Imports ADODB
Imports Microsoft.VisualC
Partial Public Class frmMain

    Inherits System.Windows.Forms.Form

    '写注册表---------------------------------------------------------------------------
    Private Sub WriteToReg()
        ' The registry helper is created per call and released at the end, so nothing is kept
        ' between saves.
        Dim objReg As New clsRegistry        '注册表对象
        ' Bounds are saved only in the Normal state. Closing while minimised or maximised
        ' therefore keeps the last normal-size bounds, rather than storing minimised coordinates
        ' or the full-screen size.
        If Me.WindowState = FormWindowState.Normal Then
            objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowLeft", Me.Left)
            objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowTop", Me.Top)
            objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowHeight", Me.Height)
            objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowWidth", Me.Width)
        End If
        ' The window state is stored by its enum name (for example "Maximized"), not as a number,
        ' so code that reads it back must parse the name.
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowShowMode", CString(Me.WindowState.ToString, ""))
        '记录指定最近打开过的文件到注册表
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "RecentlyUsedFileList1", CString(G_RegInfo.strRecentFileList1, ""))
        ' Each of the four recent-file slots has its own value, filled from the matching G_RegInfo
        ' field.
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "RecentlyUsedFileList2", CString(G_RegInfo.strRecentFileList2, ""))
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "RecentlyUsedFileList3", CString(G_RegInfo.strRecentFileList3, ""))
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "RecentlyUsedFileList4", CString(G_RegInfo.strRecentFileList4, ""))
        '记录系统数据到注册表
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemPassword", CString(G_RegInfo.strSysPassword, ""))
        ' Run and data paths are saved alongside the other system values, so they are restored
        ' together with the colour and display options.
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemRunPath", CString(G_RegInfo.strSysRunPath, ""))
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDataPath", CString(G_RegInfo.strSysDataPath, ""))
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemRemarkLine", G_RegInfo.intSysRemarkLine)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor1", G_RegInfo.intSysGroundColor1)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor2", G_RegInfo.intSysGroundColor2)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor3", G_RegInfo.intSysGroundColor3)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor4", G_RegInfo.intSysGroundColor4)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor5", G_RegInfo.intSysGroundColor5)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemWordColor", G_RegInfo.intSysWordColor)
        ' Registry value names do not always match field names. SystemDataAuto holds
        ' intChkAutoRunFrmData, SystemDataExist holds intSysDataExistColor, and SystemPrintAllObj
        ' holds intchkPrintEachObj, so code reading them back must go by these registry names.
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDataAuto", G_RegInfo.intChkAutoRunFrmData)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDataGroup", G_RegInfo.intSysDataGroup)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemChkDagouflg", G_RegInfo.intChkDagouflg)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemChkDGflg", G_RegInfo.intChkDgflg)
        '以下三个为单独页面设置的
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemValuePrecision", G_RegInfo.intSysValuePrecision)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemCapitalColor", G_RegInfo.intSysCapitalColor)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDataExist", G_RegInfo.intSysDataExistColor)

        ' The backup settings form a group: mode, record count, interval, due reminder, automatic
        ' backup and document-data flag, with the backup path written separately below.
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemBackupMode", G_RegInfo.intSysBackupMode) '备份方式
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemBackupRecords", G_RegInfo.intSysBackupRecords) '备份记录
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysBackupTimeinterval", G_RegInfo.intSysBackupTimeinterval) '时间间隔
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysIsDueBackup", G_RegInfo.intSysIsDuebackup) '是否到期提醒
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysIsAutoBackup", G_RegInfo.intSysIsAutoBackup) '是否到期自动备份
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysIsDoBkDoc", G_RegInfo.intIsDoBkDoc) '是否在备份文档专业数据值
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysReArrangeType", G_RegInfo.intSysReArrangeType)

        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemBackupPath", CString(G_RegInfo.strSysBackupPath, "")) '备份路径
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemAutoReduce", G_RegInfo.intSysAutoReduce)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemSubtotal", G_RegInfo.intSysSubtotal)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemExegesis", G_RegInfo.intSysExegesis)
        '小数点后是否保留0
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDotZero", G_RegInfo.intSysDotZero)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemChkSelectAllPr", G_RegInfo.intChkSelectAllPr)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemZero", G_RegInfo.intSysZero)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemPageFormat", G_RegInfo.intSysPageFormat)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemPageRange", G_RegInfo.intSysPageRange)
        ' intSysGraph goes through CInt before writing, unlike the neighbouring fields, which are
        ' passed straight to SetRegKeyInt32.
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraph", CInt(G_RegInfo.intSysGraph))
        ' The graph path and its position and size values are saved as a set, so a stored path
        ' comes back with its placement.
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphPath", CString(G_RegInfo.strSysGraphPath, ""))
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphPositionX", G_RegInfo.intSysGraphPositionX)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphPositionY", G_RegInfo.intSysGraphPositionY)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphHeight", G_RegInfo.intSysGraphHeight)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphWidth", G_RegInfo.intSysGraphWidth)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemZhushiColor", G_RegInfo.intchkZhushiColor)
        objReg.SetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemPrintAllObj", G_RegInfo.intchkPrintEachObj)

        ' These two values go to the parent key instead of the versioned subkey, and unlike the
        ' other strings they are passed without CString.
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA", "PIJuridicalPerson", G_RegInfo.strPIJuridicalPerson)
        objReg.SetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA", "PIInstitution", G_RegInfo.strPIInstitution)

        objReg = Nothing
    End Sub


    ''' <summary>
    ''' Shows progress for one step of a multi-step job. intAllNo is the total number of steps,
    ''' intPNo is the current one-based step, and strTblName is the item being processed. When
    ''' intPNo equals intAllNo, the bar is hidden and a completion message chosen by
    ''' m_ProgressBarRaiser is shown.
    ''' </summary>
    Public Sub AddWithProgress(ByVal intAllNo As Integer, _
                               ByVal intPNo As Integer, _
                              Optional ByVal strTblName As String = "")
        ' The bar is made visible on every call, so the first call of a new job shows it again
        ' after the previous job hid it.
        psbAddData.Visible = True
        psbAddData.Step = 1
        ' With Minimum fixed at 1, steps count from 1. A job over three tables calls (3,1), (3,2),
        ' (3,3), and the bar is full on the last call.
        psbAddData.Minimum = 1

        psbAddData.Maximum = intAllNo
        ' The ProgressBar Value setter throws ArgumentOutOfRangeException when intPNo lies outside
        ' 1..intAllNo, so callers must keep the step inside that range.
        psbAddData.Value = intPNo
        ' An empty strTblName, which is the default, skips the per-step text entirely, and only
        ' the completion handling below can change the label.
        If strTblName <> "" Then
            ' Names in this list never produce per-step text, so while these tables are processed
            ' the label keeps whatever it showed before.
            If ((strTblName <> "TemplateInf") And _
            (strTblName <> "TableInf") And _
            (strTblName <> "FieldInf") And _
            (strTblName <> "RelationInf") And _
            (strTblName <> "RowInf") And _
            (strTblName <> "INF_GroupInf") And _
            (strTblName <> "INF_EvaluateInf") And _
            (strTblName <> "INF_AssetFirmInf") And _
            (strTblName <> "INF_ProjectInf") And _
            (strTblName <> "MAR_Elements") And _
            (strTblName <> "MAR_SubElements") And _
            (strTblName <> "MAR_Species") And _
            (strTblName <> "MAR_Objects") And _
            (strTblName <> "MAR_Objects_Elements") And _
            (strTblName <> "ATT_AttachManager") And _
            (strTblName <> "DOC_DocManager") And _
            (strTblName <> "TEM_TemManager") And _
            (strTblName <> "VAR_VarManager") And _
            (strTblName <> "INF_Relation") And _
            (strTblName <> "BK_of_ADJUST")) Then

                ' Most operations append the table name to a fixed prefix. Export and import show
                ' fixed text without the name, and the transform case builds its text in two
                ' steps.
                Select Case m_ProgressBarRaiser
                    Case PGBRAISER_SAVE  '保存
                        lblStatus2.Text = "正在保存..." & strTblName
                    Case PGBRAISER_NEWPRJ  '新建
                        lblStatus2.Text = "正在创建..." & strTblName
                    Case PGBRAISER_TOEXCEL  '数据导出
                        lblStatus2.Text = "完成导出数据..."
                    Case PGBRAISER_FROMEXCEL  '数据导入
                        lblStatus2.Text = "完成导入数据..."
                    Case PGBRAISER_TRANSFORMTONEWPRJ
                        lblStatus2.Text = "正在进行转换..."
                        lblStatus2.Text &= strTblName
                    Case PGBRAISER_REFRESHDATAFROMTBDSN
                        lblStatus2.Text = "正在刷新数据..." & strTblName
                    Case PGBRAISER_PRJMERGE
                        lblStatus2.Text = "正在合并项目数据..." & strTblName
                    Case PGBRAISER_PRJBACKUP '备份 
                        lblStatus2.Text = "正在备份..." & strTblName
                    ' The recalculation case deliberately leaves the label unchanged.
                    Case PGBRAISER_CALCALL
                    Case PGBRAISER_OPENCOSTABLE '打开数据表、模板
                        lblStatus2.Text = "正在打开表..." & strTblName
                    Case PGBRAISER_RENDERINGPAGES
                        lblStatus2.Text = "正在生成预览报表..." & strTblName
                    Case PGBRAISER_VIEWINGPAGE
                        ' For page viewing, the passed string is shown as-is, with no prefix.
                        lblStatus2.Text = strTblName
                End Select
            End If
        End If
        ' The last step is detected by equality, so the completion text overwrites any per-step
        ' text set above in the same call. For example, (10,10) with the save raiser ends with the
        ' save-complete message.
        If intAllNo.Equals(intPNo) Then
            ' Raisers without a branch here, and the transform and merge branches, which are
            ' empty, keep the last per-step text after the bar disappears.
            Select Case m_ProgressBarRaiser
                Case PGBRAISER_SAVE
                    lblStatus2.Text = "项目保存完成！"
                Case PGBRAISER_NEWPRJ
                    lblStatus2.Text = "新建项目完成！正在更新，请稍候..."
                Case PGBRAISER_TOEXCEL
                    lblStatus2.Text = "导出数据完成！"
                Case PGBRAISER_FROMEXCEL
                    lblStatus2.Text = "导入数据完成！"
                Case PGBRAISER_TRANSFORMTONEWPRJ
                Case PGBRAISER_REFRESHDATAFROMTBDSN
                    lblStatus2.Text = "等待刷新数据完成！"
                Case PGBRAISER_PRJMERGE
                Case PGBRAISER_PRJBACKUP
                    lblStatus2.Text = "备份完成！"
                Case PGBRAISER_RENDERINGPAGES '生成预览报表
                    lblStatus2.Text = "预览报表生成完毕！"
            End Select
            ' Invalidate followed by Update repaints synchronously, so the bar vanishes at once
            ' even though the caller is still busy on the UI thread and no paint messages are
            ' pumped.
            psbAddData.Visible = False
            psbAddData.Invalidate()
            psbAddData.Update()
        End If
        ' The label is repainted on every call for the same reason, otherwise its text would not
        ' change until the long operation returned.
        lblStatus2.Refresh()
    End Sub

    ''' <summary>
    ''' Switches to the data view. Only this view enables the rearrange command, and the report and
    ''' resource handlers disable it again.
    ''' </summary>
    Private Sub ulbData_LabelClick(ByVal sender As Object) Handles ulbData.LabelClick
        SetActiveLabel(1)
        CreateChildForm(1)
        cmdReArrange.Enabled = True

    End Sub

    ''' <summary>
    ''' Report view. CreateChildForm closes any existing report child for style 2 and opens a fresh
    ''' one.
    ''' </summary>
    Private Sub ulbReport_LabelClick(ByVal sender As Object) Handles ulbReport.LabelClick
        SetActiveLabel(2)
        CreateChildForm(2)
        cmdReArrange.Enabled = False
    End Sub

    ''' <summary>
    ''' Resource view, style 8, with the rearrange command disabled as in the report view.
    ''' </summary>
    Private Sub ulbResource_labelclick(ByVal sender As Object)
        SetActiveLabel(8)
        CreateChildForm(8)
        cmdReArrange.Enabled = False
    End Sub

    ''' <summary>
    ''' Records which navigation label is active. Repeating the current style returns at once, so
    ''' m_intActiveLabel changes only on a real switch.
    ''' </summary>
    Private Sub SetActiveLabel(ByVal intStyle As Integer)
        If intStyle = m_intActiveLabel Then
            Return
        End If

        Select Case m_intActiveLabel
            Case 1
            Case 2
            Case 8
            Case 4
        End Select

        ' The stored value is compared on the next call, which makes repeated clicks on the same
        ' label a no-op here.
        m_intActiveLabel = intStyle
    End Sub


    '新建、查询、显示mdi child form  ----------------------------------------------
    '以intStyle调出相应的子窗体
    '---------------------------------------------------------------------------
    Public Sub CreateChildForm(ByVal intstyle As Integer, _
                               Optional ByVal objSearch As Object = Nothing, _
                               Optional ByVal intVariety As Integer = 0, _
                               Optional ByVal intPageStartNum As Integer = 0, _
                               Optional ByVal intPageNumPosition As Integer = 0, _
                               Optional ByVal blnFlag As Boolean = False, _
                               Optional ByVal blnColPrint As Boolean = False, _
                               Optional ByVal blnAutoRun As Boolean = True)
        Dim frmChild As frmMdiChild
        Dim frmTEChild As frmTableEdit
        Dim frmData As frmData
        Dim frmReceiptData As FrmReceiptData
        Dim frmChildForm As FrmDataChild
        Dim frmrptChildForm As frmRptChild
        Dim frmReport As frmReport
        Dim rowTableInf As DataRow
        Dim rowReceiptsInf As DataRow
        Dim intTemporary As Integer
        Dim frmAttach As frmAttach
        Dim dstDoc As DataSet
        Dim udtblIntefaceUse As DataTable
        Dim FilesID As System.Guid
        Dim TDName As String
        Dim InterfaceCmd As String
        Dim rowsInterface() As DataRow
        Dim frmTplChoose As frmOpenTPL
        Dim strTplID As String
        Dim tblField As System.Data.DataTable
        Dim udtDoc As DataTable
        Dim newChildForm As frmDoc
        Dim NewTplID As System.Guid
        Dim strNewTplName As String
        Dim NewInterfaceCmd As String
        Dim newRowsInterface() As DataRow
        Dim newfrmTplChoose As frmOpenTPL
        Dim newstrTplID As String
        Dim newtblField As System.Data.DataTable
        Dim newDstModel As DataSet
        Dim newudtInterface As DataTable
        Dim newModelForm As frmModel
        Dim newFilesID As System.Guid
        Dim newTDName As String
        Dim newrey() As DataRow


        Dim m_frmGroupSet As frmGroupSet
        Dim m_frmRptGroupSet As frmRptGroup
        Dim m_frmPersonInfo As frmPersonInfo
        Dim m_frmBack As frmBack '12ad
        Dim m_frmtrial As frmTrial_Market
        Dim frmData2 As frmData
        Try
            Select Case intstyle

                ' These styles need an open project. The check runs before the wait cursor is set,
                ' so this early exit leaves the cursor unchanged. Styles 4, 8, 10, 11, 13, 14 and
                ' 16 skip the check.
                Case 1, 2, 5, 6, 9, 20, 21, 7, 98
                    If Trim(G_ProjectFileName) = "" Then
                        MsgBox(USQ_OPEN_PRJ, MsgBoxStyle.OkOnly, MSGTITLE_ZCPG)
                        Exit Sub
                    End If

            End Select

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Styles 6, 2 and 20 always close an existing instance and build a new one, so new
            ' report parameters such as intVariety or blnFlag take effect. Every other style
            ' reuses the instance SearchMDIChild finds.
            If intstyle = 6 Then
                frmChild = SearchMDIChild(intstyle, Nothing)
                If Not frmChild Is Nothing Then
                    frmChild.Close()
                    frmChild = Nothing
                End If
                '加Case 2
            ElseIf intstyle = 2 Then
                frmChild = SearchMDIChild(intstyle, Nothing)
                If Not frmChild Is Nothing Then
                    frmChild.Close()
                    frmChild = Nothing
                End If

            ElseIf intstyle = 20 Then
                frmChild = SearchMDIChild(intstyle, Nothing)
                If Not frmChild Is Nothing Then
                    frmChild.Close()
                    frmChild = Nothing
                End If
            Else
                ' When objSearch is an array, only its first element is used as the search key,
                ' but style 6 below receives the whole object.
                If Not objSearch Is Nothing Then
                    If IsArray(objSearch) Then
                        frmChild = SearchMDIChild(intstyle, objSearch(0))
                    Else
                        frmChild = SearchMDIChild(intstyle, objSearch)
                    End If
                Else
                    frmChild = SearchMDIChild(intstyle, objSearch)
                End If
            End If


            ' A found child is only brought to the front. For style 1 it is also restored to the
            ' Normal state before activation.
            If Not frmChild Is Nothing Then
                Select Case intstyle
                    Case 1, 2
                        frmChild.WindowState = FormWindowState.Normal
                End Select
                frmChild.Activate()
            Else
                ' Each new form is given this window as its MDI parent, and its FormStyle is set
                ' to the same number it was requested with, except for styles 1, 2, 13 and 98,
                ' whose style goes to the constructor instead.
                Select Case intstyle
                    Case 98
                        frmTEChild = New frmTableEdit(98)
                        ' When blnAutoRun is False, the form is constructed but neither parented
                        ' nor shown.
                        If blnAutoRun Then
                            frmTEChild.MdiParent = Me
                            frmTEChild.Show()
                        End If

                    Case 1
                        frmData = New frmData(1)
                        If blnAutoRun Then
                            frmData.MdiParent = Me
                            frmData.Show()
                        End If

                    Case 2
                        frmReport = New frmReport(2, intVariety, blnFlag)
                        frmReport.MdiParent = Me
                        frmReport.Show()

                    Case 5
                        ' objSearch must be a boxed Guid, or the CType throws. Rows.Find searches
                        ' TableInf by primary key, and if no row matches, reading TBUName fails
                        ' and the Catch below reports the error.
                        FilesID = CType(objSearch, System.Guid)
                        rowTableInf = G_DataSet.Tables("TableInf").Rows.Find(FilesID)
                        ' The table name is right-trimmed before being passed, so trailing padding
                        ' from the stored value does not reach the form.
                        frmChildForm = New FrmDataChild(FilesID, RTrim(rowTableInf("TBUName")))
                        '2005.9.18 是否显示panel1面板
                        frmChildForm.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                        frmChildForm.MdiParent = Me
                        frmChildForm.FormStyle = 5
                        frmChildForm.Show()

                    Case 14
                        FilesID = CType(objSearch, System.Guid)
                        ' Same lookup as style 5, but against Receipts_Inf by Guid, taking RSName
                        ' as the name.
                        rowReceiptsInf = G_DataSet.Tables("Receipts_Inf").Rows.Find(FilesID)
                        frmReceiptData = New FrmReceiptData(FilesID, RTrim(rowReceiptsInf("RSName")))
                        '2005.9.18 是否显示panel1面板
                        frmReceiptData.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                        frmReceiptData.MdiParent = Me
                        frmReceiptData.FormStyle = 14
                        frmReceiptData.Show()

                    Case 6
                        ' The report child receives objSearch unchanged, together with the
                        ' page-numbering and print options, which are used only here and for style
                        ' 2.
                        frmrptChildForm = New frmRptChild(objSearch, _
                                                            intVariety, _
                                                            intPageStartNum, _
                                                            intPageNumPosition, _
                                                            blnFlag, _
                                                            blnColPrint)
                        frmrptChildForm.MdiParent = Me
                        frmrptChildForm.FormStyle = 6
                        frmrptChildForm.Show()

                    Case 8
                        Dim frmRes As New frmResourse
                        frmRes.MdiParent = Me
                        frmRes.FormStyle = 8
                        frmRes.Show()

                    Case 9
                        frmAttach = New frmAttach
                        '2005.9.18 是否显示panel1面板
                        frmAttach.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                        frmAttach.MdiParent = Me
                        frmAttach.FormStyle = 9
                        frmAttach.Show()

                    Case 10
                        ' With a project open, the document data is loaded without a template id.
                        ' Otherwise the user picks a template first. The form is created only when
                        ' GetDocData returns 0, and any other result silently shows nothing.
                        udtDoc = New DataTable
                        dstDoc = New DataSet
                        If G_ProjectFileName <> "" Then
                            If GetDocData(dstDoc, "", "1") = 0 Then
                                newChildForm = New frmDoc(dstDoc)
                            End If
                        Else
                            frmTplChoose = New frmOpenTPL
                            If frmTplChoose.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                tblField = New System.Data.DataTable
                                strTplID = frmTplChoose.GetTPLName()
                                If GetDocData(dstDoc, strTplID, "1") = 0 Then
                                    newChildForm = New frmDoc(dstDoc)
                                End If
                            Else
                                ' Cancelling the template dialog must reset the cursor here,
                                ' because Exit Sub skips the reset at the end of the Try block.
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                Exit Sub
                            End If
                        End If

                        If Not newChildForm Is Nothing Then
                            '2005.4.11 工具栏显示或隐藏
                            newChildForm.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                            newChildForm.MdiParent = Me
                            newChildForm.FormStyle = 10
                            newChildForm.Show()
                        Else

                        End If

                    Case 16
                        ' Same flow as style 10, but with kind "2" instead of "1", and the loaded
                        ' data goes to a model form.
                        newudtInterface = New DataTable
                        newDstModel = New DataSet
                        If G_ProjectFileName <> "" Then
                            If GetDocData(newDstModel, "", "2") = 0 Then
                                newModelForm = New frmModel(newDstModel)
                            End If
                        Else
                            newfrmTplChoose = New frmOpenTPL
                            If newfrmTplChoose.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                newtblField = New System.Data.DataTable
                                newstrTplID = newfrmTplChoose.GetTPLName()
                                If GetDocData(newDstModel, newstrTplID, "2") = 0 Then
                                    newModelForm = New frmModel(newDstModel)
                                End If
                            Else
                                ' The cursor is reset before leaving for the same reason as in
                                ' style 10.
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                Exit Sub
                            End If
                        End If

                        If Not newModelForm Is Nothing Then
                            '2005.4.11 工具栏显示或隐藏
                            newModelForm.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                            newModelForm.MdiParent = Me
                            newModelForm.FormStyle = 16
                            newModelForm.Show()
                        Else

                        End If

                    Case 20

                        ' Style 20 is closed and rebuilt on every request, as decided above, so
                        ' this group form always starts fresh.
                        m_frmGroupSet = New frmGroupSet
                        '2005.9.18 是否显示panel1面板
                        m_frmGroupSet.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                        m_frmGroupSet.MdiParent = Me
                        m_frmGroupSet.FormStyle = 20
                        m_frmGroupSet.Show()

                    Case 21

                        ' Unlike style 20, an existing report-group form is reused, because style
                        ' 21 is found by SearchMDIChild rather than closed.
                        m_frmRptGroupSet = New frmRptGroup
                        '2005.9.18 是否显示panel1面板
                        m_frmRptGroupSet.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                        m_frmRptGroupSet.MdiParent = Me
                        m_frmRptGroupSet.FormStyle = 21
                        m_frmRptGroupSet.Show()

                    Case 4

                        m_frmPersonInfo = New frmPersonInfo
                        '2005.9.18 是否显示panel1面板
                        m_frmPersonInfo.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                        m_frmPersonInfo.MdiParent = Me
                        m_frmPersonInfo.FormStyle = 4
                        m_frmPersonInfo.Show()
                    Case 11 '12ad
                        m_frmBack = New frmBack
                        '2005.9.18 是否显示panel1面板
                        m_frmBack.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                        m_frmBack.MdiParent = Me
                        m_frmBack.FormStyle = 11
                        m_frmBack.Show()
                    Case 7
                        ' When no project is open, nothing is shown and no message appears.
                        If G_ProjectFileName <> "" Then
                            m_frmtrial = New frmTrial_Market
                            '2005.9.18 是否显示panel1面板
                            m_frmtrial.SetPanelToolTitleVisible(m_bIsMdiFormHeadToolVisible)
                            m_frmtrial.MdiParent = Me
                            m_frmtrial.FormStyle = 7
                            m_frmtrial.Show()
                        End If
                    Case 13
                        ' Style 13 uses the same form class as style 1 with a different style
                        ' number, is always shown, and skips the open-project check.
                        frmData2 = New frmData(13)
                        frmData2.MdiParent = Me
                        frmData2.Show()
                End Select
            End If

            ' Reached after any branch that did not exit early, including when a branch created no
            ' form.
            Me.Cursor = System.Windows.Forms.Cursors.Default

        Catch ex As System.Exception
            ' The cursor is reset before the message box, so the user is not left with a wait
            ' cursor while reading the error.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, MSGTITLE_ZCPG)
        End Try
    End Sub



End Class
