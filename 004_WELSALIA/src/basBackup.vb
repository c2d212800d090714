' Keeps project backups in two forms. The first is rows of the PrjBack table in DataBack.zbk under
' the system backup path, holding both rolling automatic snapshots and manual snapshots. The
' second is standalone per-project .zpb archives, each holding one table named after the project.
' Every payload is a compressed stream of an Int32 length followed by that many bytes: either a
' DataSet's XML with schema from PrjtoXml, or a file's contents from AttachZip. The restore paths
' read them back in the same layout. m_BKUPDatTbl is shared state: GetBkUpTblDat loads it, the
' backup methods append rows to it, and SaveBKDB writes it and accepts its changes. A separate
' timed backup copies the project file to a .tmp file in the temp folder, and ChkDueBackUpFile
' must run first to set the paths that the timed backup and DelDueBackUpFile rely on.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.C1Zip
Imports System.IO
Imports System.Windows.Forms
Module basBackup
    Public Enum EXTENDNM
        ATTACH
        FILE
    End Enum
    ''' <summary>
    ''' These values are what BackupAttchFiles stores in BKXMLDataType for DataBack.zbk file rows,
    ''' and what RenewProject compares against: 1 for a document, 2 for an attachment.
    ''' </summary>
    Public Enum TYP
        DOC = 1
        ATH = 2
    End Enum
#Region "Const"
    '''<summary>备份XML数据类型</summary>
    '''<remarks>赋值于BKXMLDataType</remarks>
    Private Const PRJBK_XMLDATATYPE_PRJINFO As Integer = 0
    ''' <summary>
    ''' These four values tag rows in the .zpb archives written by ManualBKPrj and read by
    ''' ReBackPrj: 0 project info only, 1 the full project DataSet, 2 a document, 3 an attachment.
    ''' In DataBack.zbk only 0 is used with this meaning; file rows there take the TYP values
    ''' instead.
    ''' </summary>
    Private Const PRJBK_XMLDATATYPE_PRJDATA As Integer = 1
    Private Const PRJBK_XMLDATATYPE_PRJFILE As Integer = 2
    Private Const PRJBK_XMLDATATYPE_PRJATTACH As Integer = 3
    '''<summary>定时备份的时间间隔(毫秒)</summary>
    Private Const DEL_DUE_TIME As Integer = 0
    '''<summary>自动备份的时间间隔(小时)</summary>
    Private Const DEL_DUEAUTO_TIME As Integer = 1
    ''' <summary>
    ''' Prompt shown by ChkDueBackUpFile when a leftover .tmp file for the project is found.
    ''' </summary>
    Private Const TEXT_LAST_PRJ_EXIT As String = "该项目上次使用后未正常关闭，是否恢复其最后的自动保存状态？"
    ''' <summary>
    ''' Appended straight after strPrjDataPth in ManualBKPrj and ReBackPrj, so the trailing
    ''' backslash supplies the separator before the project folder name.
    ''' </summary>
    Private Const TEXT_ATTACH_ADDTION_PATH As String = "Attach\"
    Private Const TEXT_DOC_ADDTION_PATH As String = "Doc\"
    '备份在数据库中的下标
    Public Const DUE_TIME_BKUP As Integer = 0    '定时备份
    ''' <summary>
    ''' DUE_TIME_BKUP, AUTO_BKUP and HANDED_BKUP are written into BKTYPE and decide in BackupPrj how
    ''' BKIndex is assigned.
    ''' </summary>
    Public Const AUTO_BKUP As Integer = 1    '自动备份
    Public Const HANDED_BKUP As Integer = 2    '手动备份
#End Region

#Region "Variable"
    ''' <summary>
    ''' Full path of the project file that BackUpMain reads with GetAllData; the project number it
    ''' stores comes from G_ProjectFileName instead.
    ''' </summary>
    Public m_tmpProjectFileName As String '票据文件的全路径
    ''' <summary>
    ''' Holds the PrjBack table of DataBack.zbk after GetBkUpTblDat, but ManualBKPrj clears it and
    ''' refills it with a .zpb archive's table, so both uses share this one object.
    ''' </summary>
    Public m_BKUPDatTbl As DataTable
    Public Const M_STRBKUPTBLNM As String = "PrjBack"
    ''' <summary>
    ''' Read once when the module is first used; DelDiffRecord reads G_RegInfo.intSysBackupRecords
    ''' directly instead of this field.
    ''' </summary>
    Private m_iMaxRecords As Integer = G_RegInfo.intSysBackupRecords
    '手动备份时的当前下标
    Private m_IHandleIndex As Integer


    ''' <summary>
    ''' Filled by GetAllData and serialised by BackupPrj or ManualBKPrj.
    ''' </summary>
    Private m_dsProject As DataSet
    Private m_BackupKind As Integer
    ''' <summary>
    ''' Set by ChkDueBackUpFile; ExectDueTimeBackUpRecord copies this file to m_strPrjTmpFile before
    ''' saving into the copy.
    ''' </summary>
    Private m_strPreProjectFileName As String    '上一次使用的项目文件的带路径的文件名
    Public G_ISBACKING As Boolean = False    '是否正在备份中
    Public G_ISRENEWING As Boolean = False    '是否正在恢复中
    ''' <summary>
    ''' Set by ChkDueBackUpFile to &lt;temp folder&gt;\&lt;project name&gt;.tmp;
    ''' ExectDueTimeBackUpRecord does nothing while it holds no file name.
    ''' </summary>
    Public m_strPrjTmpFile As String   '某一项目所在的临时文件
    Public m_dsReBack As DataSet
    Public DEF_FDSTR_MAXLEN128 As Integer = 128  '文本型字段的最大宽度
#End Region

#Region "方法"
    ''' <summary>
    ''' 执行备份
    ''' </summary>
    Private Sub BackUpMain()
        Dim strPrjFileNm As String    ' 项目文件名
        Try
            '将项目所有的信息都放入数据集中
            m_dsProject = New DataSet
            ' Loads the project's tables from the working copy into a fresh m_dsProject.
            ' GetAllData shows its own errors and does not rethrow, so the backup goes on with
            ' whatever loaded.
            GetAllData(m_tmpProjectFileName, m_dsProject)
            ' The key stored in BKPrjNo is the file name without its extension, e.g.
            ' D:\Data\P01.zpg gives P01.
            strPrjFileNm = Path.GetFileNameWithoutExtension(G_ProjectFileName)
            ' Loads or creates DataBack.zbk. If that fails the user is asked whether to quit: Yes
            ' ends the backup, while No carries on with m_BKUPDatTbl as it stands.
            If GetBkUpTblDat() Is Nothing Then
                Select Case MessageBox.Show("是否退出程序!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    Case DialogResult.Yes
                        Exit Sub
                End Select
            End If
            BackupPrj(strPrjFileNm, m_BackupKind)
            '项目信息的处理
            '参数数据集中的项目的处理--文件
            '项目文件的处理
            If m_BackupKind = HANDED_BKUP Then
                ' Files are added only for manual backups. This must follow BackupPrj because it
                ' reuses the m_IHandleIndex that BackupPrj just computed.
                BackupAttchFiles(strPrjFileNm)
            End If
            ' Nothing reaches the file until here; the rows added above live only in m_BKUPDatTbl.
            SaveBKDB()
            ' Cleared only on the success path; an exception leaves the flag as it was.
            G_ISBACKING = False
        Catch exc As Exception
            Dim str As String = String.Format("BackUpMain出错！" & exc.Message.ToString())
            MessageBox.Show(str, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' 备份项目数据
    ''' </summary>
    ''' <param name="strPrjFileName"></param>
    ''' <param name="BackupKind">0 定时备份, 1 自动备份  2 手动备份</param>
    ''' <returns>0 成功，1 失败</returns>
    ''' <remarks></remarks>
    Private Function BackupPrj(ByVal strPrjFileName As String, Optional ByVal BackupKind As Integer = DUE_TIME_BKUP) As Integer
        Dim abytPrjDat() As Byte    '项目数据
        Dim drNew As DataRow
        Dim dvBKUPDAT As DataView
        Dim intIndex As Integer
        Dim drDel As DataRow
        Try
            ' Serialises the whole project DataSet, schema included, into the length-prefixed
            ' compressed form.
            abytPrjDat = PrjtoXml(m_dsProject)
            drNew = m_BKUPDatTbl.NewRow
            drNew("BKGUID") = Guid.NewGuid
            drNew("BKXMLData") = abytPrjDat
            drNew("BKMarkDescribe") = BackupKind
            drNew("BKPrjNo") = strPrjFileName
            drNew("BKTimeRecord") = Now()
            '备份 
            '项目信息
            drNew("BKXMLDataType") = PRJBK_XMLDATATYPE_PRJINFO
            ' Overwrites the value set a few lines above, so the project-info row is stored with
            ' an empty description.
            drNew("BKMarkDescribe") = ""
            drNew("BKTYPE") = BackupKind
            ' Branches on the module field m_BackupKind, not on the BackupKind parameter.
            ' BackUpMain passes the field, so the two agree there. Timed rows get no BKIndex in
            ' this method.
            Select Case m_BackupKind
                Case DUE_TIME_BKUP
                Case AUTO_BKUP
                    dvBKUPDAT = New DataView(m_BKUPDatTbl)
                    With dvBKUPDAT
                        .RowFilter = "BKIndex> " & "'0'" & " And BKIndex< " & "'21' and BKPrjNo=" & "'" & Replace(strPrjFileName, "'", "''") & "'"
                        .Sort = "BKIndex"
                        .AllowNew = True
                    End With

                    ' Handles a full rolling set. With m_iMaxRecords = 5 and indexes 1..5 present,
                    ' the count 5 exceeds 4, so index 1 is deleted, 2..5 shift to 1..4 and the new
                    ' row becomes 5. With only 3 rows present, the new row simply takes 4.
                    If dvBKUPDAT.Count > m_iMaxRecords - 1 Then
                        intIndex = CInteger(dvBKUPDAT(0)("BKIndex"), 0)
                        dvBKUPDAT(0).Delete()
                        ' Select skips the row just deleted, so only the rows above the removed
                        ' index are shifted down by one.
                        Dim strFind As String = "BKIndex>" & "'" & intIndex & "'" & " And BKIndex< " & "'21'" & "and BKPrjNo = " & "'" & Replace(strPrjFileName, "'", "''") & "'"
                        Dim drBKUSEDAT() = m_BKUPDatTbl.Select(strFind)
                        For Each drDel In drBKUSEDAT
                            drDel("BKIndex") = CInteger(drDel("BKIndex"), 0) - 1
                        Next
                        drNew("BKIndex") = m_iMaxRecords
                    Else
                        drNew("BKIndex") = dvBKUPDAT.Count + 1
                    End If
                Case HANDED_BKUP
                    ' A manual backup takes this project's next index above 20 (21 for the first),
                    ' and BackupAttchFiles gives its file rows the same m_IHandleIndex.
                    m_IHandleIndex = CInteger(m_BKUPDatTbl.Compute("Max(BKIndex)", "BKIndex> 20 and BKPrjNo=" & "'" & Replace(strPrjFileName, "'", "''") & "'"), 20) + 1
                    drNew("BKIndex") = m_IHandleIndex
            End Select
            ' The row joins m_BKUPDatTbl only; SaveBKDB in BackUpMain writes it out.
            m_BKUPDatTbl.Rows.Add(drNew)
        Catch exc As Exception
            Dim str As String = String.Format("BackupPrj出错！" & exc.Message.ToString())
            MessageBox.Show(str, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Returns 1 on any failure; reaching the end without error returns the Integer default
            ' 0.
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' 将项目信息,参数DataSet信息,项目信息(日期四舍五入的中位数,日期舍,日期入)放入数据集中
    ''' </summary>
    ''' <param name="strFileName">当前项目的文件名</param>
    ''' <param name="dsProject">参数数据集</param>
    ''' <param name="blnNeedSJFTbl">如果需要存入实际复核的记录,为true,否则,为false</param>
    ''' <remarks></remarks>
    Private Sub GetAllData(ByVal strFileName As String, ByRef dsProject As DataSet, Optional ByVal blnNeedSJFTbl As Boolean = True)
        ' First pass: fixed metadata and project tables, loaded by name from the project file into
        ' dsProject.
        Dim aAryList As New ArrayList
        '参数信息
        aAryList.Add("TemplateInf")  '票据信息
        aAryList.Add("TableInf")  '表格信息
        aAryList.Add("FieldInf")  '字段信息
        aAryList.Add("RowInf")  '行列信息
        aAryList.Add("RelationInf")  '表间关系信息
        aAryList.Add("PrintGroupInf")  '打印组信息

        '项目信息
        aAryList.Add("INF_ProjectInf")  '项目基本信息
        aAryList.Add("INF_AssetFirmInf")  '资产方信息
        aAryList.Add("INF_EvaluateInf") '委估方信息
        aAryList.Add("INF_GroupInf")  '分组信息

        '附件和文档信息
        aAryList.Add("ATT_AttachManager")  '附件信息
        aAryList.Add("DOC_DocManager")  '文档信息

        '实际复核和变动情况表
        aAryList.Add("MAR_Objects")  '复核行信息
        aAryList.Add("MAR_Objects_Elements")  '复核列信息

        '往来函证
        aAryList.Add("Receipts_CS") '往来函证
        aAryList.Add("Receipts_Inf")  '往来函证信息
        aAryList.Add("Receipts_RowInf")  '往来函证行信息
        aAryList.Add("Receipts_RelationInf")  '往来函证关系信息
        '固定资产实地监盘核查情况表
        aAryList.Add("Table_FixRow")  '固定资产实地监盘核查情况表
        aAryList.Add("BK_of_ADJUST")
        Try
            If GetTableData(strFileName, dsProject, aAryList) <> 0 Then
                Throw New Exception
            End If
            ' Second pass: the per-table data table names come from rows the first pass just
            ' loaded, so TableInf, MAR_Objects and Receipts_Inf must have been read for this to
            ' work.
            aAryList.Clear()
            For Each drTable As DataRow In dsProject.Tables("TableInf").Rows
                ' RTrim drops trailing spaces before the value is used as a table name.
                aAryList.Add(RTrim(CString(drTable("TBUName"), "")))
            Next
            If blnNeedSJFTbl Then
                '实际的单体文件
                For Each drRcpt As DataRow In dsProject.Tables("MAR_Objects").Rows
                    ' Review data tables are named by prefixing SJ_ to MOName, e.g. MOName X gives
                    ' SJ_X. They are left out when blnNeedSJFTbl is False.
                    aAryList.Add("SJ_" & RTrim(CString(drRcpt("MOName"), "")))
                Next
            End If

            '往来函证信息中所关联表格的单体文件
            For Each drRcpt As DataRow In dsProject.Tables("Receipts_Inf").Rows
                aAryList.Add(RTrim(CString(drRcpt("RSName"), "")))
            Next

            If GetTableData(strFileName, dsProject, aAryList) <> 0 Then
                Throw New Exception
            End If
        Catch exc As Exception
            ' Errors are only shown here; the caller receives dsProject with whatever tables
            ' loaded before the failure.
            Dim str As String = String.Format("GETALLDATA出错！" & exc.Message.ToString())
            MessageBox.Show(str, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' 将附件存入备份数据库文件
    ''' </summary>
    ''' <param name="strPrjNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BackupAttchFiles(ByVal strPrjNo As String) As Integer
        Dim abytAttach() As Byte    '附件数据
        Dim drNew As DataRow
        Dim strExtndFullNm As String
        Dim strExtndNm As String

        Dim tblStrFileNm As New DataTable

        '从文档附件表中取出所有的文档的文件名
        Dim aAryLst As New ArrayList

        Dim ifilIndex As Integer

        Dim eType As TYP

        Try
            eType = TYP.DOC
            ' File names come from DOC_DocManager in the open project file (G_ProjectFileName),
            ' not from the working copy that GetAllData read.
            If GetOneTableData(G_ProjectFileName, tblStrFileNm, "DOC_DocManager") = 0 Then
                For ifilIndex = 0 To tblStrFileNm.Rows.Count - 1
                    aAryLst.Add(tblStrFileNm.Rows(ifilIndex).Item("DOCName"))
                    strExtndFullNm = Trim(G_RegInfo.strDocumentPath & "\Doc\" & strPrjNo & "\" & (tblStrFileNm.Rows(ifilIndex).Item("DOCName")))  '设定第一个附件的文件路径和名称
                    ' Each file is read whole and compressed. A missing or unreadable file makes
                    ' AttachZip show its own message and return Nothing.
                    abytAttach = AttachZip(strExtndFullNm)
                    '新增一条记录
                    drNew = m_BKUPDatTbl.NewRow
                    drNew("BKGUID") = Guid.NewGuid
                    drNew("BKXMLData") = abytAttach
                    drNew("BKPrjNo") = strPrjNo
                    drNew("BKTimeRecord") = Now()
                    drNew("BKXMLDataType") = eType
                    drNew("BKMarkDescribe") = IO.Path.GetFileName(strExtndFullNm)
                    drNew("BKTYPE") = HANDED_BKUP
                    ' All files of one manual snapshot share the snapshot's BKIndex, which is how
                    ' RenewProject finds them together with the project row.
                    drNew("BKIndex") = m_IHandleIndex
                    m_BKUPDatTbl.Rows.Add(drNew)
                Next
            End If

            ' A fresh table is used for the attachment list, so no DOC_DocManager columns or rows
            ' carry over.
            tblStrFileNm.Dispose()

            tblStrFileNm = New DataTable

            eType = TYP.ATH
            If GetOneTableData(G_ProjectFileName, tblStrFileNm, "ATT_AttachManager") = 0 Then
                For ifilIndex = 0 To tblStrFileNm.Rows.Count - 1
                    aAryLst.Add(tblStrFileNm.Rows(ifilIndex).Item("ATTName"))
                    ' ATTACH here and the Attach used by RenewProject name the same folder, since
                    ' Windows file names ignore case.
                    strExtndFullNm = Trim(G_RegInfo.strDocumentPath & "\ATTACH\" & strPrjNo & "\" & (tblStrFileNm.Rows(ifilIndex).Item("ATTName")))
                    abytAttach = AttachZip(strExtndFullNm)
                    '新增一条记录
                    drNew = m_BKUPDatTbl.NewRow
                    drNew("BKGUID") = Guid.NewGuid
                    drNew("BKXMLData") = abytAttach
                    drNew("BKPrjNo") = strPrjNo
                    drNew("BKTimeRecord") = Now()
                    drNew("BKXMLDataType") = eType
                    drNew("BKMarkDescribe") = IO.Path.GetFileName(strExtndFullNm)
                    drNew("BKTYPE") = HANDED_BKUP
                    drNew("BKIndex") = m_IHandleIndex
                    m_BKUPDatTbl.Rows.Add(drNew)
                Next
            End If
        Catch exc As Exception
            ' An exception stops the remaining files. Rows already added stay in m_BKUPDatTbl and
            ' are still saved by the SaveBKDB call in BackUpMain.
            Dim str As String = String.Format("BackupAttchFiles出错！" & exc.Message.ToString())
            Console.WriteLine("basback中的BackupAttchFiles出错！" & exc.Message.ToString())
            MessageBox.Show(exc.Message.ToString(), "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Finally
            aAryLst = Nothing
            tblStrFileNm.Dispose()
            tblStrFileNm = Nothing

        End Try
    End Function

    ''' <summary>
    ''' 将备份表信息放入数据集中
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetBkUpTblDat() As DataTable
        ' Created on the first call; later calls reuse the same table object, which
        ' GetOneTableData fills from the file.
        If m_BKUPDatTbl Is Nothing Then
            m_BKUPDatTbl = New DataTable
        End If
        Dim strBackUpFilePthndNm As String
        ' When SetFullFileName returns anything but 0, control reaches the end without a Return
        ' and the Function yields Nothing, which callers treat as failure.
        If SetFullFileName(G_RegInfo.strSysBackupPath, "DataBack", ".zbk", strBackUpFilePthndNm) = 0 Then
            If Not (File.Exists(strBackUpFilePthndNm)) Then
                ' First use creates an empty DataBack.zbk holding only the PrjBack table.
                CreatBKUPDB(strBackUpFilePthndNm)
            End If
            If (GetOneTableData(strBackUpFilePthndNm, m_BKUPDatTbl, M_STRBKUPTBLNM) = 0) Then
                Return m_BKUPDatTbl
            Else
                MessageBox.Show("读取备份数据库文件出错!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return Nothing
            End If
        Else

        End If
    End Function

    ''' <summary>
    ''' 删除超出应有数目的记录
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DelDiffRecord(ByVal intDiff As Integer)   '定时备份的时间的时间间隔
        Dim intIndex As Integer    '数据集表的最后一个记录置
        Dim strFind As String    '查找的条件
        Dim dvBKUPDAT As DataView

        Try

            ' If DataBack.zbk cannot be loaded, nothing is trimmed.
            If GetBkUpTblDat() Is Nothing Then
            Else

                ' Rows are grouped by BKPrjNo below, so each project's set is trimmed separately.
                dvBKUPDAT = New DataView(m_BKUPDatTbl)
                With dvBKUPDAT
                    .RowFilter = "BKIndex>0 and BKIndex<21"
                    .Sort = "BKIndex"
                End With
                '数据表中的所有记录
                If dvBKUPDAT.Count = 0 Then Exit Sub
                ' Each project's rows are counted and changed on their own.
                Dim dtPrjNos As DataTable = dvBKUPDAT.ToTable(True, "BKPrjNo")
                For Each drPrjNo As DataRow In dtPrjNos.Rows
                    strFind = "BKIndex>0 and BKIndex<21 and BKPrjNo='" & Replace(CString(drPrjNo("BKPrjNo"), ""), "'", "''") & "'"
                    dvBKUPDAT.RowFilter = strFind
                    ' The view is sorted by BKIndex, so its last entry holds the project's highest
                    ' rolling index.
                    intIndex = CInt(dvBKUPDAT(dvBKUPDAT.Count - 1)("BKIndex"))
                    ' The newest rows up to the new count (the setting, still the old one here,
                    ' less intDiff) stay, renumbered from 1. From 20 to 5 with a highest index of
                    ' 8, rows 1..3 go and 4..8 become 1..5.
                    Dim intCut As Integer = intIndex - (G_RegInfo.intSysBackupRecords - intDiff)
                    ' An intCut of zero or less means the project already fits the new limit.
                    If intCut > 0 Then
                        Dim dr As DataRow
                        For Each dr In m_BKUPDatTbl.Select(strFind)
                            If dr("BKIndex") <= intCut Then
                                dr.Delete()
                            Else
                                dr("BKIndex") = dr("BKIndex") - intCut
                            End If
                        Next
                    End If
                Next
                ' GetChanges is Nothing when no project needed trimming, so the file is written
                ' only when rows were deleted or renumbered.
                If Not m_BKUPDatTbl.GetChanges Is Nothing Then SaveBKDB()
            End If
        Catch exc As Exception
            Dim str As String = String.Format("DelDiffRecord出错！" & exc.Message.ToString())
            Console.WriteLine("basback中的DelDiffRecord出错！" & exc.Message.ToString())
            MessageBox.Show(exc.Message.ToString(), "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' 将附件压缩后存入Byte()
    ''' </summary>
    ''' <param name="strFilPathNm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AttachZip(ByVal strFilPathNm As String) As Byte()
        Try
            Dim mstm As New System.IO.MemoryStream
            Dim abytWStr() As Byte
            ' The whole file is read into memory with one Read call.
            Dim fsr As FileStream = New FileStream(strFilPathNm, FileMode.Open, FileAccess.Read)
            ReDim abytWStr(fsr.Length) '实例化bin的长度为文件的长度
            fsr.Read(abytWStr, 0, fsr.Length) '读数据

            ' Compressed output collects in mstm, which ToArray copies once the BinaryWriter has
            ' been flushed.
            Dim zipw As New C1ZStreamWriter(mstm, CompressionLevelEnum.BestCompression, False)
            Dim bw As BinaryWriter = New BinaryWriter(zipw) '压缩写，将数据压缩到内存中

            Dim iXmlLen As Integer    'XML 的长度
            iXmlLen = fsr.Length
            fsr.Close()
            ' Layout is the Int32 file length, then the bytes. RenewProject and XmlUnziptoFile
            ' read the length first and then take exactly that many bytes.
            bw.Write(iXmlLen)
            bw.Write(abytWStr)
            bw.Flush()
            Dim abytBackUpDat() As Byte = mstm.ToArray
            Return abytBackUpDat
        Catch exc As Exception
            ' On failure the Function returns Nothing after the message.
            Dim str As String = String.Format("AttachZip出错！" & exc.Message.ToString())
            Console.WriteLine("basback中的AttachZip出错！" & exc.Message.ToString())
            MessageBox.Show(exc.Message.ToString(), "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' 将DataSet转化为XML压缩文件,byte()
    ''' </summary>
    ''' <param name="dsToXml"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrjtoXml(ByRef dsToXml As DataSet) As Byte()
        Try
            Dim mstm As New System.IO.MemoryStream
            Dim mstm1 As New System.IO.MemoryStream
            ' The schema goes with the data, so ReadXml restores column types and empty tables.
            dsToXml.WriteXml(mstm, XmlWriteMode.WriteSchema)
            Dim bytXMLArray() As Byte = mstm.ToArray
            Dim iXmlLen As Integer  '定义xML的长度

            ' This is the length of the uncompressed XML; XmlUnziptoDataSet and RenewProject read
            ' it to know how many bytes to take after decompression.
            iXmlLen = bytXMLArray.Length '取数组的长度

            Dim zipw As New C1ZStreamWriter(mstm1, CompressionLevelEnum.BestCompression, False)
            Dim bw As BinaryWriter = New BinaryWriter(zipw)
            bw.Write(iXmlLen)
            bw.Write(bytXMLArray)
            bw.Flush()

            ' mstm1 holds the compressed stream; on failure the Function returns Nothing instead.
            Dim abytBackUpDat() As Byte = mstm1.ToArray
            Return abytBackUpDat

        Catch exc As Exception
            Dim str As String = String.Format("PrjtoXml出错！" & exc.Message.ToString())
            Console.WriteLine("basback中的PrjtoXml出错！" & exc.Message.ToString())
            MessageBox.Show(exc.Message.ToString(), "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try

    End Function

    ''' <summary>
    ''' 导入数据备份数据库里指定的项目中的指定记录
    ''' </summary>
    ''' <param name="strPrjNo">项目文号</param>
    ''' <param name="iIndex">备份记录</param>
    ''' <remarks></remarks>
    Public Sub RenewProject(ByVal strPrjNo As String, ByVal iIndex As Integer)
        Dim clsdb As New clsAccessDB()
        Dim abytBackUpData() As Byte    '备份数据
        Dim iXmlLen As Integer
        Dim abytXmlData As Byte()

        '定义导入数据的dataset
        Dim dsImpData As New DataSet
        Dim MStm As MemoryStream
        Dim mstm1 As MemoryStream
        Dim obj As New Object
        Dim dvBKUPDAT As DataView
        Dim iDataType As Integer

        Dim PRJBK_XMLDATATYPE_PRJFILE As Integer
        Dim PRJBK_XMLDATATYPE_PRJATTACH As Integer


        Dim bfBackUpData As BinaryReader
        Dim zipr1 As C1ZStreamReader
        Dim bf As BinaryReader
        Dim fs As FileStream
        Dim zipr As C1ZStreamReader
        Dim mstmBackDat As MemoryStream
        Try
            ' Loads or creates DataBack.zbk into m_BKUPDatTbl; the result is not checked here.
            If GetBkUpTblDat() Is Nothing Then
            Else
            End If
            strPrjNo = Trim(strPrjNo)
            dvBKUPDAT = New DataView(m_BKUPDatTbl)
            With dvBKUPDAT
                ' Picks every row of one snapshot: the project-info row plus, for a manual
                ' snapshot, its document and attachment rows, all sharing this BKIndex. For
                ' example, iIndex 21 for project P01 restores P01's first manual snapshot.
                .RowFilter = "BKIndex=" & iIndex & " and BKPrjNo='" & Replace(strPrjNo, "'", "''") & "'"
                .Sort = "BKIndex"
            End With

            Dim i As Int32
            ' These locals shadow the module constants, so here a document is 1 and an attachment
            ' is 2, matching the TYP values that BackupAttchFiles stored, while 0 still means
            ' project info.
            PRJBK_XMLDATATYPE_PRJATTACH = TYP.ATH
            PRJBK_XMLDATATYPE_PRJFILE = TYP.DOC
            For i = 0 To dvBKUPDAT.Count - 1
                Dim strMarkDescribe As String
                strMarkDescribe = Trim(CString(dvBKUPDAT(i)("BKMarkDescribe"), ""))
                obj = dvBKUPDAT(i)("BKXMLData")
                iDataType = CInt(dvBKUPDAT(i)("BKXMLDataType"))        '类型 

                ' The project row rebuilds <data path>\<project>.zpg from the stored DataSet.
                If iDataType = PRJBK_XMLDATATYPE_PRJINFO Then
                    abytBackUpData = obj
                    MStm = New MemoryStream(abytBackUpData)
                    zipr = New C1ZStreamReader(MStm, False)
                    bf = New BinaryReader(zipr)
                    iXmlLen = bf.ReadInt32
                    abytXmlData = bf.ReadBytes(iXmlLen)
                    mstm1 = New MemoryStream(abytXmlData)
                    ' ReadXml uses the schema written by PrjtoXml to restore the tables and their
                    ' column types.
                    dsImpData.ReadXml(mstm1)
                    ' The existing project file is moved aside before NewDB writes the restored one,
                    ' so it is replaced rather than merged, and put back if the write fails.
                    Dim strPrjKeep As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".zpg")
                    If File.Exists(G_RegInfo.strSysDataPath & "\" & strPrjNo & ".zpg") Then
                        File.Move(G_RegInfo.strSysDataPath & "\" & strPrjNo & ".zpg", strPrjKeep)
                    End If
                    If NewDB(G_RegInfo.strSysDataPath & "\" & strPrjNo & ".zpg", dsImpData, True) <> 0 Then
                        If File.Exists(G_RegInfo.strSysDataPath & "\" & strPrjNo & ".zpg") Then File.Delete(G_RegInfo.strSysDataPath & "\" & strPrjNo & ".zpg")
                        If File.Exists(strPrjKeep) Then File.Move(strPrjKeep, G_RegInfo.strSysDataPath & "\" & strPrjNo & ".zpg")
                        Throw New Exception
                    End If
                    If File.Exists(strPrjKeep) Then File.Delete(strPrjKeep)
                ElseIf iDataType <> PRJBK_XMLDATATYPE_PRJINFO Then
                    ' A file row without a stored file name is skipped.
                    If strMarkDescribe <> "" Then
                        abytBackUpData = obj
                        mstmBackDat = New MemoryStream(abytBackUpData)
                        zipr1 = New C1ZStreamReader(mstmBackDat, False)
                        bfBackUpData = New BinaryReader(zipr1)
                        ' Only the length is read now; the file bytes are read after the target
                        ' path is checked and any old file removed.
                        iXmlLen = bfBackUpData.ReadInt32
                        Select Case iDataType
                            Case PRJBK_XMLDATATYPE_PRJFILE '文档
                                strMarkDescribe = G_RegInfo.strDocumentPath & "\DOC\" & strPrjNo & "\" & strMarkDescribe
                                ' A stored name that resolves outside the project's DOC folder,
                                ' e.g. one starting with ..\, throws and ends the whole restore at
                                ' the catch.
                                If Not IsPathInFolder(G_RegInfo.strDocumentPath & "\DOC\" & strPrjNo, strMarkDescribe) Then Throw New Exception
                            Case PRJBK_XMLDATATYPE_PRJATTACH '附件
                                strMarkDescribe = G_RegInfo.strDocumentPath & "\Attach\" & strPrjNo & "\" & strMarkDescribe
                                If Not IsPathInFolder(G_RegInfo.strDocumentPath & "\Attach\" & strPrjNo, strMarkDescribe) Then Throw New Exception
                        End Select
                        '检查如果目录不存在 创建目录
                        If Not Directory.Exists(Path.GetDirectoryName(strMarkDescribe)) Then
                            Directory.CreateDirectory(Path.GetDirectoryName(strMarkDescribe))
                        End If
                        ' An existing file is replaced without asking, unlike XmlUnziptoFile,
                        ' which prompts first.
                        If File.Exists(strMarkDescribe) Then File.Delete(strMarkDescribe) '如果存在，删除文档

                        fs = New FileStream(strMarkDescribe, FileMode.CreateNew, FileAccess.Write)
                        ' Exactly iXmlLen bytes are written, so anything after them in the stream
                        ' is ignored.
                        abytXmlData = bfBackUpData.ReadBytes(iXmlLen)
                        fs.Write(abytXmlData, 0, iXmlLen)
                        fs.Flush()
                        fs.Close()
                    End If
                End If
            Next

        Catch exc As Exception
            Dim str As String = String.Format("RenewProject出错！" & exc.Message.ToString())
            Console.WriteLine("basback中的RenewProject出错！" & exc.Message.ToString())
            MessageBox.Show(exc.Message.ToString(), "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' 删除备份数据集中某一类别的某一项目的所有记录
    ''' </summary>
    ''' <param name="strDelPrjNo">项目文号</param>
    ''' <param name="iType">类别,0为一次性备份,1为流水备份</param>
    ''' <remarks></remarks>
    Public Sub DelBKDBRecords(ByVal strDelPrjNo As String, ByVal iType As Integer)
        Dim dv As DataView
        Dim strFindWhere As String    '搜索条件
        Dim drBKUPDAT As DataRow

        Try
            If GetBkUpTblDat() Is Nothing Then
                Select Case MessageBox.Show("是否退出程序!", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    Case DialogResult.Yes
                        Exit Sub
                End Select
            End If

            dv = New DataView(m_BKUPDatTbl)
            ' iType 0 selects rows with BKIndex 0. iType 1 selects every row below 21, which
            ' covers index 0 and the rolling automatic set but not manual snapshots.
            Select Case iType
                Case 0
                    strFindWhere = "BKIndex= 0 and BKPrjNo= " & "'" & Replace(strDelPrjNo, "'", "''") & "'"
                Case 1
                    strFindWhere = "BKIndex< 21 and BKPrjNo= " & "'" & Replace(strDelPrjNo, "'", "''") & "'"
            End Select

            m_BKUPDatTbl.Select(strFindWhere)
            '删除符合条件的记录
            Dim drMA_BKUPDAT1() As DataRow
            drMA_BKUPDAT1 = m_BKUPDatTbl.Select(strFindWhere)
            For Each drBKUPDAT In drMA_BKUPDAT1
                ' Delete marks the rows in m_BKUPDatTbl; SaveBKDB then writes the table and, on
                ' success, accepts the changes.
                drBKUPDAT.Delete()
            Next
            SaveBKDB()
        Catch exc As Exception
            Dim str As String = String.Format("DelBKDBRecords出错！" & exc.Message.ToString())
            Console.WriteLine("basback中的DelBKDBRecords出错！" & exc.Message.ToString())
            MessageBox.Show(exc.Message.ToString(), "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' 将数据集中的备份表信息写入数据库文件
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SaveBKDB() As Integer
        Try
            ' Saves the whole of m_BKUPDatTbl, whichever table it holds at the moment.
            Dim strBackUpFilePthndNm As String = System.IO.Path.Combine(G_RegInfo.strSysBackupPath, "DataBack.zbk")
            If SavePrj(strBackUpFilePthndNm, m_BKUPDatTbl) = 0 Then
                ' AcceptChanges runs only after a successful save, so after a failed save the
                ' pending changes remain and GetChanges still reports them.
                m_BKUPDatTbl.AcceptChanges()
                Return 0
            End If
        Catch exc As Exception
            Dim str As String = String.Format("SaveBKDB出错！" & exc.Message.ToString())
            Console.WriteLine("basback中的SaveBKDB出错！" & exc.Message.ToString())
        End Try
        ' Returns 1 when SavePrj fails or throws; the exception path only writes to the console.
        Return 1
    End Function

    ''' <summary>
    ''' 创建备份数据库
    ''' </summary>
    ''' <param name="strBkUpFilePthndNm">数据库的名称,带路径</param>
    ''' <remarks></remarks>
    Private Sub CreatBKUPDB(ByVal strBkUpFilePthndNm As String)
        Dim dcNew As DataColumn
        Dim objMSACEDB As clsAccessDB
        Dim dsCreatDB As DataSet
        Dim errMsg As String   '信息
        Try
            objMSACEDB = New clsAccessDB(strBkUpFilePthndNm)
            dsCreatDB = New DataSet

            ' Defines the PrjBack layout that every DataBack.zbk row uses.
            Dim dtBakUP As DataTable = dsCreatDB.Tables.Add(M_STRBKUPTBLNM)    '新建表

            dcNew = dtBakUP.Columns.Add("BKGUID", GetType(Guid))
            dcNew = dtBakUP.Columns.Add("BKIndex", GetType(Integer))
            dcNew = dtBakUP.Columns.Add("BKTimeRecord", GetType(Date))
            dcNew = dtBakUP.Columns.Add("BKPrjNo", GetType(String))
            ' BKXMLData holds the compressed byte arrays produced by PrjtoXml and AttachZip.
            dcNew = dtBakUP.Columns.Add("BKXMLData", GetType(Object))
            dcNew = dtBakUP.Columns.Add("BKXMLDataType", GetType(Integer))
            dcNew = dtBakUP.Columns.Add("BKMarkDescribe", GetType(String))
            dcNew = dtBakUP.Columns.Add("BKTYPE", GetType(Integer))
            ' BKGUID is the key, so every row, including each file row, is given its own
            ' Guid.NewGuid.
            dtBakUP.PrimaryKey = New DataColumn() {dtBakUP.Columns("BKGUID")}
            '备份数据库
            dtBakUP = Nothing

            ' NewDB writes only the empty schema; rows are added later through SaveBKDB or
            ' SavePrj.
            dsCreatDB.AcceptChanges()
            If NewDB(strBkUpFilePthndNm, dsCreatDB, True) <> 0 Then
                MessageBox.Show("创建备份数据库出错！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
        Catch exc As Exception
            errMsg = String.Format("创建数据库出错！" & exc.Message.ToString(), errMsg)
            MessageBox.Show(errMsg, "警告", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' 如果存在定时备份文件,则是否将其恢复？
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ChkDueBackUpFile(ByVal strProjectFileName As String) As Boolean
        Dim blnRenewed As Boolean
        Try
            ' Temp folder plus the project name, e.g. C:\Data\P01.zpg gives <temp folder>\P01.tmp.
            ' A file at that path is what triggers the restore prompt.
            m_strPrjTmpFile = Path.GetTempPath & Path.GetFileNameWithoutExtension(strProjectFileName) & ".tmp"
            ' Both module fields set here are read later by ExectDueTimeBackUpRecord and
            ' DelDueBackUpFile, so this must run before them.
            m_strPreProjectFileName = strProjectFileName
            If File.Exists(m_strPrjTmpFile) Then
                '删除原项目所在的文件
                If MessageBox.Show(TEXT_LAST_PRJ_EXIT, "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    If File.Exists(strProjectFileName) Then
                        ' Returns True only when an existing project file was replaced. If none
                        ' existed, the temp copy is still copied in and the result is False.
                        File.Delete(strProjectFileName)
                        blnRenewed = True
                    Else
                        blnRenewed = False
                    End If
                    File.Copy(m_strPrjTmpFile, strProjectFileName)
                End If
                ' The temp file is removed whether or not the user chose to restore.
                File.Delete(m_strPrjTmpFile)
            End If
            Return blnRenewed
        Catch exc As Exception
            ' On error the Function returns the default False.
            MessageBox.Show("定时备份出错！", "提示")
        End Try
    End Function

    ''' <summary>
    ''' 项目所在的格式化DATASET
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExectDueTimeBackUpRecord()
        Dim aryList As New ArrayList '未修改前
        Dim dsFrm As New DataSet  '新建一个dataset
        Dim dtFrm As DataTable
        Dim frm As FrmMdiChild
        Dim prpDts As DataRow
        Try
            ' Skips the timed backup until ChkDueBackUpFile has set the temp path.
            If Path.GetFileNameWithoutExtension(m_strPrjTmpFile) = "" Then Exit Sub
            '格式化dataset，TEMPLATE 为模板
            For Each frm In G_MainForm.MdiChildren
                '只有复核表来源，来源于模板名称
                '复核表
                If frm.FormStyle = FrmMdiChild.EnumFormStyle.MARK Then
                    ' Only MARK and RCPTDATA child forms contribute. Copy gives a detached table,
                    ' because a DataTable already in another DataSet cannot be added to dsFrm.
                    dtFrm = CType(frm, FrmDataChild).DataTable.Copy
                    aryList.Add(frm.Name)
                    dsFrm.Tables.Add(dtFrm)
                ElseIf frm.FormStyle = FrmMdiChild.EnumFormStyle.RCPTDATA Then
                    dtFrm = CType(frm, FrmReceiptData).DataTable.Copy
                    aryList.Add(frm.Name)
                    dsFrm.Tables.Add(dtFrm)
                End If
            Next
            ' With no such forms open, the previous .tmp file is left as it is.
            If dsFrm.Tables.Count > 0 Then
                If (File.Exists(m_strPrjTmpFile)) Then
                    File.Delete(m_strPrjTmpFile)
                End If
                ' The project file is copied first, so the .tmp holds the full project with the
                ' open forms' tables saved over it.
                File.Copy(m_strPreProjectFileName, m_strPrjTmpFile)
                If (SavePrj(m_strPrjTmpFile, dsFrm, Nothing) <> 0) Then
                    Throw New Exception
                End If
            End If
        Catch exc As Exception
            MessageBox.Show("定时备份出错！", "提示")
        End Try
    End Sub

    ''' <summary>
    ''' 删除当前项目的定时备份文件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DelDueBackUpFile()
        ' Once the .tmp is removed, ChkDueBackUpFile will not offer a restore for this project
        ' next time.
        If (File.Exists(m_strPrjTmpFile)) Then
            File.Delete(m_strPrjTmpFile)
        End If
    End Sub

    ''' <summary>
    ''' 创建备份数据库
    ''' </summary>
    ''' <param name="strPrjBack">数据库的名称,带路径</param>
    ''' <remarks></remarks>
    Public Sub CreatPrjBk(ByVal strPrjBack As String)
        Dim dcNew As DataColumn
        Dim objMSACEDB As New clsAccessDB(strPrjBack)
        Dim dsCreatDB As New DataSet
        Dim strTbNm As String
        Dim errMsg As String   '信息
        Try
            ' The table is named after the file, e.g. D:\Bak\P01.zpb gets table P01, which is why
            ' ManualBKPrj and ReBackPrj read it back with the project name.
            strTbNm = Path.GetFileNameWithoutExtension(strPrjBack)
            Dim dtBakUP As DataTable = dsCreatDB.Tables.Add(strTbNm) '新建表

            ' Archive rows carry no index, project number or time, only the payload, its type (0
            ' to 3) and a description.
            dcNew = dtBakUP.Columns.Add("BKGUID", GetType(Guid))
            dcNew = dtBakUP.Columns.Add("BKXMLData", GetType(Object))
            dcNew = dtBakUP.Columns.Add("BKXMLDataType", GetType(Integer))
            dcNew = dtBakUP.Columns.Add("BKMarkDescribe", GetType(String))
            dtBakUP.PrimaryKey = New DataColumn() {dtBakUP.Columns("BKGUID")}      '备份数据库
            dtBakUP = Nothing

            dsCreatDB.AcceptChanges()
            If NewDB(strPrjBack, dsCreatDB, True) <> 0 Then
                MessageBox.Show("创建备份数据库出错！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If

        Catch exc As Exception
            errMsg = String.Format("创建数据库出错！" & exc.Message.ToString(), errMsg)
            MessageBox.Show(errMsg, "警告", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' 手动备份一个项目，同时存入磁盘文件中
    ''' </summary>
    ''' <param name="strPrjDataPth">数据文件所在的路径</param>
    ''' <param name="strBackUpPth">要备份到的路径</param>
    ''' <param name="strPrj">项目名称</param>
    ''' <remarks></remarks>
    Public Sub ManualBKPrj(ByVal strPrjDataPth As String, ByVal strBackUpPth As String, ByVal strPrj As String)
        '如果已存在该项目的资料信息,是否覆盖？
        Dim bytBackUpData() As Byte    '备份的数据
        Dim dr As DataRow
        Dim ds As DataSet
        Dim dt As DataTable

        m_dsProject = New DataSet
        Dim strBackUpFilePthNm As String
        Dim strPrjDataFilePthNm As String
        Dim strConfirmCover As String
        Dim strErrPrj As String
        Dim strErrPrj1 As String
        Dim strErrPrj2 As String
        Dim strSubPth As String

        ' Both folder paths are joined without a separator, so they must end with a backslash;
        ' e.g. D:\Bak\ and P01 give D:\Bak\P01.zpb.
        strBackUpFilePthNm = strBackUpPth & strPrj & ".zpb"
        strPrjDataFilePthNm = strPrjDataPth & strPrj & ".zpg"
        strConfirmCover = String.Format("当前目录下找到与""{0}""相同文件名的归档文件，是否覆盖？", strPrj)
        strErrPrj = String.Format("项目""{0}""备份失败", strPrj)
        strErrPrj1 = String.Format("项目{0}备份成功", strPrj)

        ' On Yes the old archive is deleted and rebuilt from scratch; on No nothing is written.
        If File.Exists(strBackUpFilePthNm) Then
            If MessageBox.Show(strConfirmCover, "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                File.Delete(strBackUpFilePthNm)
            Else
                Exit Sub
            End If
        End If
        '将项目信息,参数DataSet信息,项目信息(日期四舍五入的中位数,日期舍,日期入)放入数据集中
        CreatPrjBk(strBackUpFilePthNm)
        ' The shared m_BKUPDatTbl is reused for the archive table, so after this call it no longer
        ' holds DataBack.zbk's rows.
        If m_BKUPDatTbl Is Nothing Then
            m_BKUPDatTbl = New DataTable
        Else
            m_BKUPDatTbl.Clear()
        End If
        ' Reads from strPrjDataPth rather than the open project. GetAllData's errors are only
        ' shown, and the archive is still written.
        GetAllData(strPrjDataFilePthNm, m_dsProject)
        '将项目信息放入数据集中
        Try
            If GetOneTableData(strBackUpFilePthNm, m_BKUPDatTbl, strPrj) <> 0 Then Throw New Exception

            '将项目信息放入数据集中,仅有一条
            ds = New DataSet
            ' Row type 0 keeps just INF_ProjectInf, with the backup time as its description;
            ' ReBackPrj decodes it to check the archive.
            dt = m_dsProject.Tables("INF_ProjectInf").Copy
            ds.Tables.Add(dt)
            bytBackUpData = PrjtoXml(ds)
            '新增一条记录
            dr = m_BKUPDatTbl.NewRow
            dr("BKGUID") = Guid.NewGuid
            dr("BKXMLData") = bytBackUpData
            dr("BKXMLDataType") = 0
            dr("BKMarkDescribe") = Now.ToString
            m_BKUPDatTbl.Rows.Add(dr)


            '将参数DataSet放入数据集中
            bytBackUpData = PrjtoXml(m_dsProject)
            '新增一条记录
            dr = m_BKUPDatTbl.NewRow
            dr("BKGUID") = Guid.NewGuid
            dr("BKXMLData") = bytBackUpData
            '参数信息
            dr("BKXMLDataType") = 1
            dr("BKMarkDescribe") = strPrj
            m_BKUPDatTbl.Rows.Add(dr)

            Dim strAllDocFls() As String    '所有的文档
            Dim StrOneDocNm As String    '一个文档的名称
            '将文档信息放入数据集中
            strSubPth = strPrjDataPth & TEXT_DOC_ADDTION_PATH & strPrj
            '从系统参数中读参数文档所在的路径
            If Directory.Exists(strSubPth) Then
                ' Only files matching *.doc are archived as documents, while the attachment folder
                ' below is taken whole.
                strAllDocFls = Directory.GetFiles(strSubPth, "*.doc")
                If strAllDocFls.Length > 0 Then
                    For Each StrOneDocNm In strAllDocFls
                        bytBackUpData = AttachZip(StrOneDocNm)
                        dr = m_BKUPDatTbl.NewRow
                        dr("BKGUID") = Guid.NewGuid
                        dr("BKXMLData") = bytBackUpData
                        dr("BKXMLDataType") = 2
                        dr("BKMarkDescribe") = IO.Path.GetFileName(StrOneDocNm)
                        m_BKUPDatTbl.Rows.Add(dr)
                    Next
                End If
            End If

            '将附件信息放入数据集中
            strSubPth = strPrjDataPth & TEXT_ATTACH_ADDTION_PATH & strPrj
            '从系统参数中读取附件所在的路径
            If Directory.Exists(strSubPth) Then
                strAllDocFls = Directory.GetFiles(strSubPth & "\")
                If strAllDocFls.Length > 0 Then
                    For Each StrOneDocNm In strAllDocFls
                        bytBackUpData = AttachZip(StrOneDocNm)
                        dr = m_BKUPDatTbl.NewRow
                        dr("BKGUID") = Guid.NewGuid
                        dr("BKXMLData") = bytBackUpData
                        dr("BKXMLDataType") = 3
                        dr("BKMarkDescribe") = IO.Path.GetFileName(StrOneDocNm)
                        m_BKUPDatTbl.Rows.Add(dr)
                    Next
                End If
            End If
            ' Nothing is written to disk before this SavePrj, so any failure above shows the
            ' failure message and leaves the newly created archive empty.
            If SavePrj(strBackUpFilePthNm, m_BKUPDatTbl) <> 0 Then Throw New Exception
            MessageBox.Show(strErrPrj1, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch exc As Exception
            MessageBox.Show(strErrPrj, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' 将一个项目的项目信息,参数,文档,附件信息,恢复到一个相关的项目中,目标文件夹
    ''' </summary>
    ''' <param name="strPrjDataPth">目的数据文件夹</param>
    ''' <param name="strBackUpPth">恢复的数据文件夹</param>
    ''' <param name="strPrj">项目名称</param>
    ''' <remarks></remarks>
    Public Sub ReBackPrj(ByVal strPrjDataPth As String, ByVal strBackUpPth As String, ByVal strPrj As String)
        Dim clsdb As New clsAccessDB()
        Dim dsPrjBackUpData As DataSet
        Dim dvBKUPDAT As DataView    '当前项目的备份文件列表
        Dim dtPrjBackUpData As New DataTable
        Dim strBackUpFilePthNm As String
        Dim strPrjDataFilePthNm As String
        Dim strConfirmCover As String
        Dim strErrPrj As String
        Dim strOriPrjBack As String    '项目信息的备份
        Dim strOriPrjData As String    '参数数据的备份
        Dim strErrPrj1 As String
        Dim obj As New Object
        Dim iIdx As Integer
        m_dsProject = New DataSet

        strBackUpFilePthNm = strBackUpPth & strPrj & ".zpb"
        strPrjDataFilePthNm = strPrjDataPth & strPrj & ".zpg"
        strConfirmCover = String.Format("当前目录下找到与""{0}""相同文件名的项目文件，是否覆盖？", strPrj)
        strOriPrjBack = String.Format("无项目""{0}""信息", strPrj)
        strOriPrjData = String.Format("项目""{0}""", strPrj)
        strErrPrj = String.Format("项目{0}数据恢复失败", strPrj)
        strErrPrj1 = String.Format("项目{0}数据恢复成功", strPrj)

        '从备份数据库文件中读项目信息的数据集
        '从项目所在的数据库中读项目实施信息中的数据
        Try
        ' The archive's table is named after the project, as CreatPrjBk set it.
        If GetOneTableData(strBackUpFilePthNm, dtPrjBackUpData, strPrj) <> 0 Then Throw New Exception
        dvBKUPDAT = New DataView(dtPrjBackUpData)
        With dvBKUPDAT
            .RowFilter = "BKXMLDataType= " & PRJBK_XMLDATATYPE_PRJINFO


        End With
        '项目信息
        If dvBKUPDAT.Count = 1 Then
            Dim dsFrmDatImpDat As New DataSet
            Dim bytFrmDatImpDat As Object
            bytFrmDatImpDat = dvBKUPDAT(0)("BKXMLData")
            ' Decoded only to check that it has at least one table; its data is not written
            ' anywhere.
            dsFrmDatImpDat = XmlUnziptoDataSet(bytFrmDatImpDat)
            If dsFrmDatImpDat.Tables.Count > 0 Then

            Else
                Throw New Exception
            End If
        Else
            MessageBox.Show(strOriPrjBack, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        '参数Dataset
        '读系统信息
        dvBKUPDAT.RowFilter = "BKXMLDataType= " & PRJBK_XMLDATATYPE_PRJDATA


        ' The same rule applies to the type-1 row, which is the one actually restored.
        If dvBKUPDAT.Count = 1 Then
            Dim dsFrmDatImpDat As New DataSet
            Dim bytFrmDatImpDat As Object
            bytFrmDatImpDat = dvBKUPDAT(0)("BKXMLData")
            dsFrmDatImpDat = XmlUnziptoDataSet(bytFrmDatImpDat)
            ' The project file is rebuilt from this DataSet before any document or attachment is
            ' touched, so a later file failure leaves the new .zpg in place.
            If dsFrmDatImpDat.Tables.Count > 0 Then
                '存在同名的项目数据文件
                If File.Exists(strPrjDataFilePthNm) Then
                    '是否覆盖？
                    If MessageBox.Show(strConfirmCover, "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        File.Delete(strPrjDataFilePthNm)
                    Else
                        Exit Sub
                    End If
                End If
                '将数据存入新的数据库中
                If NewDB(strPrjDataFilePthNm, dsFrmDatImpDat, True) <> 0 Then Throw New Exception
            Else
                Throw New Exception
            End If
        Else
            MessageBox.Show(strOriPrjBack, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

            '文档信息的数据表
            '将文档从数据集中还原
            dvBKUPDAT.RowFilter = "BKXMLDataType= " & PRJBK_XMLDATATYPE_PRJFILE

            strOriPrjData = strOriPrjData + "的文档"
            If dvBKUPDAT.Count > 0 Then
                ' Declining an overwrite prompt in XmlUnziptoFile still returns 0, so the loop
                ' goes on to the next file.
                For iIdx = 0 To dvBKUPDAT.Count - 1
                    Dim objXmlData As Object
                    Dim strFilePthNm As String
                    objXmlData = (dvBKUPDAT(iIdx))("BKXMLData")
                    strFilePthNm = dvBKUPDAT(iIdx)("BKMarkDescribe")
                    strFilePthNm = strPrjDataPth & TEXT_DOC_ADDTION_PATH & strPrj & "\" & strFilePthNm
                    ' Stored names are rejoined under <data path>Doc\<project>\, and any that
                    ' resolve outside it throw, ending the restore with the failure message.
                    If Not IsPathInFolder(strPrjDataPth & TEXT_DOC_ADDTION_PATH & strPrj, strFilePthNm) Then Throw New Exception
                    '将文档从数据集中还原
                    If XmlUnziptoFile(objXmlData, strFilePthNm, strOriPrjData) <> 0 Then Throw New Exception
                Next
            End If


            '附件信息的数据表
            '将附件从数据集中还原
            dvBKUPDAT.RowFilter = "BKXMLDataType= " & PRJBK_XMLDATATYPE_PRJATTACH

            If dvBKUPDAT.Count > 0 Then
                For iIdx = 0 To dvBKUPDAT.Count - 1
                    Dim objXmlData As Object
                    Dim strFilePthNm As String
                    objXmlData = (dvBKUPDAT(iIdx))("BKXMLData")
                    strFilePthNm = dvBKUPDAT(iIdx)("BKMarkDescribe")
                    strFilePthNm = strPrjDataPth & TEXT_ATTACH_ADDTION_PATH & strPrj & "\" & strFilePthNm
                    If Not IsPathInFolder(strPrjDataPth & TEXT_ATTACH_ADDTION_PATH & strPrj, strFilePthNm) Then Throw New Exception
                    ' The prompt prefix is reset so that it names attachments rather than
                    ' documents.
                    strOriPrjData = String.Format("项目""{0}""的附件", strPrj)
                    '将附件从数据集中还原
                    If XmlUnziptoFile(objXmlData, strFilePthNm, strOriPrjData) <> 0 Then Throw New Exception
                Next
            End If

            MessageBox.Show(strErrPrj1, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch exc As Exception
            MessageBox.Show(strErrPrj, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' 判断文件路径是否位于指定文件夹之内
    ''' </summary>
    Private Function IsPathInFolder(ByVal strFolder As String, ByVal strFilePthNm As String) As Boolean
        ' GetFullPath resolves .. segments, and the trailing separator stops a sibling folder from
        ' matching: base C:\D\P1\ rejects C:\D\P10\a.doc, which a bare C:\D\P1 prefix would
        ' accept.
        Dim strBase As String = Path.GetFullPath(strFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' The comparison ignores case, as Windows paths do.
        Return Path.GetFullPath(strFilePthNm).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' 将ZIP过的二进制数组转化为DATASET
    ''' </summary>
    ''' <param name="objData">ZIP过的二进制数组</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XmlUnziptoDataSet(ByVal objData As Object) As DataSet
        ' There is no error handling here; a bad payload throws to the caller, and ReBackPrj
        ' catches it.
        Dim dsOutput As New DataSet
        Dim abytBackUpData() As Byte
        abytBackUpData = objData
        Dim iXmlLen As Integer
        Dim db As clsAccessDB
        Dim mstmZipped As New MemoryStream(abytBackUpData)
        '获取解压缩数据的长度和内容
        Dim zipr As New C1ZStreamReader(mstmZipped, False)
        Dim bf As New BinaryReader(zipr)
        ' Reads the Int32 length written by PrjtoXml, then exactly that many XML bytes.
        iXmlLen = bf.ReadInt32
        Dim abytXmlData() As Byte = bf.ReadBytes(iXmlLen)
        '将数据存入新的数据库中
        '保存到文件中
        Dim mstmXml As New MemoryStream(abytXmlData)
        dsOutput.ReadXml(mstmXml)
        Return dsOutput
    End Function

    ''' <summary>
    ''' 将ZIP 过的byte()转化为文本文件写入硬盘
    ''' </summary>
    ''' <param name="objdata">zip过的byte()</param>
    ''' <param name="strFilePthandNm">文件的对象</param>
    ''' <returns>0  严常终止,1,非正常终止</returns>
    ''' <remarks></remarks>
    Public Function XmlUnziptoFile(ByVal objdata As Object, ByVal strFilePthandNm As String, ByVal strMsgErrPre As String) As Integer
        Try
            Dim abytBackUpData() As Byte    '备份数据
            abytBackUpData = objdata
            Dim iXmlLen As Integer
            Dim mstmZipped As New MemoryStream(abytBackUpData)
            '获取解压缩数据的长度和内容
            Dim zipr As New C1ZStreamReader(mstmZipped, False)
            Dim bf As New BinaryReader(zipr)
            ' The length comes first; the file bytes are read only after the target is ready.
            iXmlLen = bf.ReadInt32
            '检查如果目录不存在 创建目录
            If Not Directory.Exists(Path.GetDirectoryName(strFilePthandNm)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(strFilePthandNm))
            End If
            Dim strConfirmCover As String
            strConfirmCover = String.Format("{0}""{1}""已存在,是否覆盖？", strMsgErrPre, Path.GetFileName(strFilePthandNm))
            '如果存在同名的文件
            If File.Exists(strFilePthandNm) Then
                '是否覆盖？
                If MessageBox.Show(strConfirmCover, "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    File.Delete(strFilePthandNm)
                Else
                    ' Declining keeps the existing file and returns the Integer default 0, which
                    ' callers count as success.
                    Exit Function
                End If
            End If
            ' CreateNew throws if the file exists at this point, which lands in the catch and
            ' returns 1.
            Dim fs As New FileStream(strFilePthandNm, FileMode.CreateNew, FileAccess.Write)
            Dim abytXmlData() As Byte = bf.ReadBytes(iXmlLen)
            fs.Write(abytXmlData, 0, iXmlLen)
            fs.Flush()
            fs.Close()
            Return 0
        Catch
            ' Any exception, including a corrupt payload, returns 1.
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' 自动备份一个项目
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AutoBackUpPrj()
        Dim rowAdjust As DataRow
        Dim rowNewAdjust As DataRow
        Dim abytBackUpData() As Byte
        Dim iSubIdx As Integer
        Dim dsBack As DataSet
        Dim tblPrjinf As DataTable
        Dim dtBack As DataTable
        Dim dvBKUPDAT As DataView
        Dim iBackupKind As Integer
        Dim drNew As DataRow
        Dim drDel As DataRow
        Dim strPrj As String
        Dim strPrjDBNm As String
        Try

            '备份一个项目
            '创建项目的Dataset,将项目的信息都放入Dataset中
            '新建最后一次自动备份的数据表
            '项目所有信息的数据集
            Dim strFind As String    '查找的条件

            iBackupKind = AUTO_BKUP
            ' Backs up the open project under its file name without extension, e.g. P01 for
            ' ...\P01.zpg.
            strPrj = Path.GetFileNameWithoutExtension(basGlobalVar.G_ProjectFileName)
            strPrjDBNm = Path.Combine(basGlobalVar.G_RegInfo.strSysBackupPath, "DataBack.zbk")

            If dsBack Is Nothing Then dsBack = New DataSet
            If tblPrjinf Is Nothing Then tblPrjinf = New DataTable
            If dtBack Is Nothing Then dtBack = New DataTable
            ' Starts from a copy of G_DataSet instead of reading the project file through
            ' GetAllData; only BK_of_ADJUST is taken from the file.
            dsBack = G_DataSet.Copy
            ' GetBkUpTblDat creates DataBack.zbk when it is missing (the first backup).
            If GetBkUpTblDat() Is Nothing Then Throw New Exception
            If GetOneTableData(G_ProjectFileName, tblPrjinf, "BK_of_ADJUST") <> 0 Then Throw New Exception
            ' Reads the PrjBack table into its own dtBack. m_BKUPDatTbl is not updated by this
            ' method, and the save below writes dtBack directly.
            If GetOneTableData(strPrjDBNm, dtBack, M_STRBKUPTBLNM) <> 0 Then Throw New Exception

            'xml序列化
            '表中有记录,则更新，没有记录，则添加
            If Not dsBack.Tables("BK_of_ADJUST") Is Nothing Then
                ' The file's BK_of_ADJUST rows replace the copy's; if the copy has no such table,
                ' the one read from the file is added whole.
                dsBack.Tables("BK_of_ADJUST").Clear()
                For Each rowAdjust In tblPrjinf.Rows
                    rowNewAdjust = dsBack.Tables("BK_of_ADJUST").NewRow
                    rowNewAdjust.ItemArray = rowAdjust.ItemArray
                    dsBack.Tables("BK_of_ADJUST").Rows.Add(rowNewAdjust)
                Next
            Else
                dsBack.Tables.Add(tblPrjinf)
            End If

            abytBackUpData = PrjtoXml(dsBack)
            drNew = dtBack.NewRow
            drNew("BKGUID") = [Guid].NewGuid
            drNew("BKXMLData") = abytBackUpData
            drNew("BKPrjNo") = strPrj
            drNew("BKTimeRecord") = Now().ToString
            drNew("BKXMLDataType") = PRJBK_XMLDATATYPE_PRJINFO
            ' The description is the subject name from the first INF_ProjectInf row; an empty
            ' table makes this throw, and the backup is abandoned with the warning.
            drNew("BKMarkDescribe") = RTrim(CString(dsBack.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), ""))
            drNew("BKTYPE") = iBackupKind

            '确保自动备份只有指定的数量
            dvBKUPDAT = New DataView(dtBack)
            With dvBKUPDAT
                .RowFilter = "BKIndex> " & "'0'" & " And BKIndex< " & "'21' and BKPrjNo=" & "'" & Replace(strPrj, "'", "''") & "'"
                .Sort = "BKIndex"
                .AllowNew = True
            End With

            ' Same rolling scheme as BackupPrj: when full, the lowest index is dropped, the rest
            ' shift down by one and the new row takes m_iMaxRecords; otherwise it takes count + 1.
            If dvBKUPDAT.Count > m_iMaxRecords - 1 Then
                iSubIdx = CInteger(dvBKUPDAT(0)("BKIndex"), 0)
                dvBKUPDAT(0).Delete()
                strFind = "BKIndex>" & "'" & iSubIdx & "'" & " And BKIndex< " & "'21'" & "and BKPrjNo = " & "'" & Replace(strPrj, "'", "''") & "'"
                Dim drDelt() = dtBack.Select(strFind)
                For Each drDel In drDelt
                    drDel("BKIndex") = CInteger(drDel("BKIndex"), 0) - 1
                Next
                drNew("BKIndex") = m_iMaxRecords
            Else
                drNew("BKIndex") = dvBKUPDAT.Count + 1
            End If
            dtBack.Rows.Add(drNew)
            ' The backup exists only once this save succeeds.
            If SavePrj(strPrjDBNm, dtBack) <> 0 Then Throw New Exception
        Catch exc As Exception
            MessageBox.Show("自动备份出错！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' The working tables are disposed whether or not the backup succeeded.
            dsBack.Dispose()
            tblPrjinf.Dispose()
            dtBack.Dispose()
            tblPrjinf = Nothing
            dtBack = Nothing
            dsBack = Nothing
        End Try

    End Sub
#End Region

End Module
