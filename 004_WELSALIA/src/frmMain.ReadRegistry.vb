Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Data.OleDb

Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.C1Zip

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
#Region "窗体大小初始化参数"
	
#End Region
	
	''' <summary>
	''' Loads the saved settings into G_RegInfo and applies the window and recent-file ones to this
	''' form, with a fallback for each value left blank or zero. Most values come from the ZCPG1.5
	''' key; the template, help and unit-info values come from its parent key, and the
	''' companion-program paths from sibling keys.
	''' </summary>
	Private Sub ReadFromReg()
        ' Each call below hands a G_RegInfo field as its last argument and the code reads that
        ' field straight after, so it relies on the call leaving the value read in that field; the
        ' same object serves the whole method.
        Dim objReg As New clsRegistry

        '将系统信息读入内存

        '版本
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "Version", G_RegInfo.strVersion)
        ' This test has no Trim, unlike most below, so a version made only of spaces is kept
        ' rather than replaced by the fallback.
        If G_RegInfo.strVersion = "" Then G_RegInfo.strVersion = "2.00.00"

        '窗口大小
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowShowMode", G_RegInfo.strWindowShowMode)
        ' The mode is matched after trimming. The four bounds are read only in Normal mode, so in
        ' the other modes the G_RegInfo window fields keep whatever they held before this call.
        If Trim(G_RegInfo.strWindowShowMode) = WINSHOWMODE_NORMAL Then
            '窗口打开时模式：Normal
            objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowLeft", G_RegInfo.intWindowLeft)
            objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowTop", G_RegInfo.intWindowTop)
            objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowHeight", G_RegInfo.intWindowHeight)
            objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "WindowWidth", G_RegInfo.intWindowWidth)

            ' Setting the window state to Normal first lets the saved Left, Top, Height and Width
            ' below take effect.
            Me.WindowState = FormWindowState.Normal
            ' The saved bounds are applied as read, with no check against the screen, so stored
            ' values that lie off the visible desktop are used unchanged.
            Me.Left = G_RegInfo.intWindowLeft
            Me.Top = G_RegInfo.intWindowTop
            Me.Height = G_RegInfo.intWindowHeight
            Me.Width = G_RegInfo.intWindowWidth
        ElseIf Trim(G_RegInfo.strWindowShowMode) = WINSHOWMODE_MAXIMIZED Then
            '窗口打开时模式：Maximized
            Me.WindowState = FormWindowState.Maximized
        ElseIf Trim(G_RegInfo.strWindowShowMode) = WINSHOWMODE_MINIMIZED Then
            '窗口打开时模式：Minimized
            Me.WindowState = FormWindowState.Minimized
        Else
            ' A blank or unrecognised mode opens maximised. CenterScreen only takes effect if it
            ' is set before the form is first shown, and it decides where the window sits once it
            ' is restored to normal size.
            Me.WindowState = FormWindowState.Maximized
            Me.StartPosition = FormStartPosition.CenterScreen
        End If

        '最近使用文档列表
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "RecentlyUsedFileList1", G_RegInfo.strRecentFileList1)
        ' The path is appended to the menu item's existing text, so each call adds it again.
        mnuRecFirstFile.Text &= G_RegInfo.strRecentFileList1
        ' The command is only ever enabled here, never disabled, so a blank entry leaves it in its
        ' designer state.
        If Trim(G_RegInfo.strRecentFileList1) <> "" Then cmdRecFirstFile.Enabled = True

        ' The second to fourth entries follow the same pattern as the first: the text is appended
        ' to the menu item and the command is enabled only for a non-blank path.
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "RecentlyUsedFileList2", G_RegInfo.strRecentFileList2)
        mnuRecSecondFile.Text &= G_RegInfo.strRecentFileList2
        If Trim(G_RegInfo.strRecentFileList2) <> "" Then cmdRecSecondFile.Enabled = True

        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "RecentlyUsedFileList3", G_RegInfo.strRecentFileList3)
        mnuRecThirdFile.Text &= G_RegInfo.strRecentFileList3
        If Trim(G_RegInfo.strRecentFileList3) <> "" Then cmdRecThirdFile.Enabled = True

        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "RecentlyUsedFileList4", G_RegInfo.strRecentFileList4)
        mnuRecFourthFile.Text &= G_RegInfo.strRecentFileList4
        If Trim(G_RegInfo.strRecentFileList4) <> "" Then cmdRecFourthFile.Enabled = True

        '系统口令
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemPassword", G_RegInfo.strSysPassword)
        ' A password made only of spaces becomes the empty string; any other value, including one
        ' with leading or trailing spaces, is kept as stored.
        If Trim(G_RegInfo.strSysPassword) = "" Then G_RegInfo.strSysPassword = ""

        '系统运行路径
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemRunPath", G_RegInfo.strSysRunPath)
        ' The fallback is the working directory at launch, which need not be the program folder.
        If Trim(G_RegInfo.strSysRunPath) = "" Then G_RegInfo.strSysRunPath = System.IO.Directory.GetCurrentDirectory()

        '数据库路径
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDataPath", G_RegInfo.strSysDataPath)
        ' Environment.CurrentDirectory and Directory.GetCurrentDirectory give the same folder, so
        ' this fallback is the Data subfolder of the working directory at launch.
        If Trim(G_RegInfo.strSysDataPath) = "" Then G_RegInfo.strSysDataPath = System.IO.Path.Combine(Environment.CurrentDirectory, "Data")

        '输出设置
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemRemarkLine", G_RegInfo.intSysRemarkLine)
        ' Ground colours 1 and 4 get no fallback, unlike 2, 3 and 5 below.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor1", G_RegInfo.intSysGroundColor1)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor2", G_RegInfo.intSysGroundColor2)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor3", G_RegInfo.intSysGroundColor3)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor4", G_RegInfo.intSysGroundColor4)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGroundColor5", G_RegInfo.intSysGroundColor5)
        ' &HFF000000 is a negative Integer, so the masked top byte exceeds it only when that byte
        ' is 0 to &H7F. For example, a stored 0 gives 0 > -16777216 and takes the fallback, while
        ' a stored &HFF123456 masks to &HFF000000 and is kept.
        If (G_RegInfo.intSysGroundColor2 And &HFF000000) > &HFF000000 Then G_RegInfo.intSysGroundColor2 = &HFFFFFF00
        If (G_RegInfo.intSysGroundColor3 And &HFF000000) > &HFF000000 Then G_RegInfo.intSysGroundColor3 = &HFFFFC0CB
        If (G_RegInfo.intSysGroundColor5 And &HFF000000) > &HFF000000 Then G_RegInfo.intSysGroundColor5 = &HFFFFC0CB
        ' The word colour and the SystemZhushiColor value are stored as read, with no fallback or
        ' normalisation.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemWordColor", G_RegInfo.intSysWordColor)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemZhushiColor", G_RegInfo.intchkZhushiColor)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemPrintAllObj", G_RegInfo.intchkPrintEachObj)
        ' Only 1 means on; any other stored value becomes 0.
        If G_RegInfo.intchkPrintEachObj <> 1 Then G_RegInfo.intchkPrintEachObj = 0
        ' The auto-run and data-group values are kept raw; only the two flags that follow are
        ' forced into a fixed pair of values.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDataAuto", G_RegInfo.intChkAutoRunFrmData)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDataGroup", G_RegInfo.intSysDataGroup)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemChkDagouflg", G_RegInfo.intChkDagouflg)
        ' Only 4 is kept; any other value becomes 0.
        If G_RegInfo.intChkDagouflg <> 4 Then G_RegInfo.intChkDagouflg = 0
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemChkDGflg", G_RegInfo.intChkDgflg)
        ' As with the print flag, 1 is kept and every other value, including a negative one,
        ' becomes 0.
        If G_RegInfo.intChkDgflg <> 1 Then G_RegInfo.intChkDgflg = 0
        ' The precision gets no fallback, so a stored or unset 0 stays 0.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemValuePrecision", G_RegInfo.intSysValuePrecision)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemCapitalColor", G_RegInfo.intSysCapitalColor)
        ' This uses the same top-byte test as the ground colours, so a value whose top byte is 0
        ' to &H7F is replaced by a fixed fallback with &HFF in its top byte.
        If (G_RegInfo.intSysCapitalColor And &HFF000000) > &HFF000000 Then G_RegInfo.intSysCapitalColor = &HFFFF0000
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDataExist", G_RegInfo.intSysDataExistColor)
        If (G_RegInfo.intSysDataExistColor And &HFF000000) > &HFF000000 Then G_RegInfo.intSysDataExistColor = &HFF0000FF

        '备份模式
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemBackupMode", G_RegInfo.intSysBackupMode)
        ' The backup mode is stored without any fallback. The record count is corrected only when
        ' it is exactly zero.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemBackupRecords", G_RegInfo.intSysBackupRecords)
        ' Zero is taken as unset and becomes 5; a negative stored value is kept as it is.
        If G_RegInfo.intSysBackupRecords = 0 Then G_RegInfo.intSysBackupRecords = 5
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemBackupPath", G_RegInfo.strSysBackupPath)
        ' As with the data path, the fallback is a Backup subfolder of the working directory at
        ' launch.
        If Trim(G_RegInfo.strSysBackupPath) = "" Then G_RegInfo.strSysBackupPath = System.IO.Path.Combine(Environment.CurrentDirectory, "Backup")


        ' These two backup flags are kept as read, while the document-backup flag below is forced
        ' to 0 or 1.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysIsDueBackup", G_RegInfo.intSysIsDuebackup)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysIsAutoBackup", G_RegInfo.intSysIsAutoBackup)

        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysIsDoBkDoc", G_RegInfo.intIsDoBkDoc)
        If G_RegInfo.intIsDoBkDoc <> 1 Then G_RegInfo.intIsDoBkDoc = 0

        '汇总计算
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemAutoReduce", G_RegInfo.intSysAutoReduce)
        ' The summary, annotation and zero-display settings in this block are all stored raw, with
        ' no fallbacks.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemSubtotal", G_RegInfo.intSysSubtotal)
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemExegesis", G_RegInfo.intSysExegesis)

        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemDotZero", G_RegInfo.intSysDotZero)

        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemZero", G_RegInfo.intSysZero)

        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemChkSelectAllPr", G_RegInfo.intChkSelectAllPr)

        '预览
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemPageFormat", G_RegInfo.intSysPageFormat)
        ' Zero is taken as unset and becomes page format 2.
        If G_RegInfo.intSysPageFormat = 0 Then G_RegInfo.intSysPageFormat = 2
        ' The page format and page range each turn a zero into a fixed fallback, so an explicitly
        ' saved zero cannot be kept.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemPageRange", G_RegInfo.intSysPageRange)
        ' Zero is taken as unset and becomes a page range of 20.
        If G_RegInfo.intSysPageRange = 0 Then G_RegInfo.intSysPageRange = 20

        '统计图表
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraph", G_RegInfo.intSysGraph)
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphPath", G_RegInfo.strSysGraphPath)
        ' Unlike the other path checks, this one has no Trim, so a path made only of spaces is
        ' kept rather than replaced by the working directory.
        If G_RegInfo.strSysGraphPath = "" Then G_RegInfo.strSysGraphPath = System.Environment.CurrentDirectory
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphPositionX", G_RegInfo.intSysGraphPositionX)
        If G_RegInfo.intSysGraphPositionX = 0 Then G_RegInfo.intSysGraphPositionX = 0
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphPositionY", G_RegInfo.intSysGraphPositionY)
        If G_RegInfo.intSysGraphPositionY = 0 Then G_RegInfo.intSysGraphPositionY = 0
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphHeight", G_RegInfo.intSysGraphHeight)
        ' A zero height falls back to 1 so the chart is never given a zero size.
        If G_RegInfo.intSysGraphHeight = 0 Then G_RegInfo.intSysGraphHeight = 1
        ' Like the height, a zero width falls back to 1; a negative stored size is kept.
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SystemGraphWidth", G_RegInfo.intSysGraphWidth)
        If G_RegInfo.intSysGraphWidth = 0 Then G_RegInfo.intSysGraphWidth = 1

        '文档库路径
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "DocumentPath", G_RegInfo.strDocumentPath)
        ' The fallback is a Document subfolder of the working directory at launch.
        If Trim(G_RegInfo.strDocumentPath) = "" Then G_RegInfo.strDocumentPath = System.IO.Path.Combine(System.IO.Directory.GetCurrentDirectory, "Document")

        '模板路径
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA", "strTemplatePath", G_RegInfo.strTemplatePath)
        ' This value and the help path are read from the parent VELSANIA key, under value names
        ' that begin with "str". Both fall back to folders under the working directory.
        If Trim(G_RegInfo.strTemplatePath) = "" Then G_RegInfo.strTemplatePath = System.IO.Path.Combine(System.IO.Directory.GetCurrentDirectory, "Template")

        '自动备份的时间间隔
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysBackupTimeinterval", G_RegInfo.intSysBackupTimeinterval)
        ' Zero is taken as unset and becomes an interval of 120.
        If G_RegInfo.intSysBackupTimeinterval = 0 Then G_RegInfo.intSysBackupTimeinterval = 120

        'ReArrange
        objReg.GetRegKeyInt32("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5", "SysReArrangeType", G_RegInfo.intSysReArrangeType)

        '对照表 "单位信息"
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA", "PIJuridicalPerson", G_RegInfo.strPIJuridicalPerson)
        ' The unit-information strings are read from the parent key and have no fallback, so they
        ' may stay blank.
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA", "PIInstitution", G_RegInfo.strPIInstitution)

        '下面是IE的运行路径
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\IEPRJ", "SystemRunPath", G_RegInfo.strIESysRunPath)

        ' The GZDG run path is read only when this data path is blank, so when a data path is
        ' stored, strGZDGRunPath keeps its earlier value.
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\GZDG", "SystemDataPath", G_RegInfo.strGZDGDataPath)
        If Trim(G_RegInfo.strGZDGDataPath) = "" Then
            '2006-05-25 增加：工作底稿的数据库路径参数
            objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\GZDG", "SystemRunPath", G_RegInfo.strGZDGRunPath)
            ' If the GZDG run path is also blank, Path.Combine returns just "Data", a path
            ' relative to the working directory.
            G_RegInfo.strGZDGDataPath = System.IO.Path.Combine(G_RegInfo.strGZDGRunPath, "Data")
        End If
        '帮助路径
        objReg.GetRegKeyString("HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA", "strHelpPath", G_RegInfo.strHelpPath)
        ' The help fallback is the working directory itself, with no subfolder.
        If Trim(G_RegInfo.strHelpPath) = "" Then G_RegInfo.strHelpPath = System.IO.Directory.GetCurrentDirectory


        ' This only drops the local reference; nothing else in this method uses objReg after this
        ' line.
        objReg = Nothing
    End Sub
	
End Class
