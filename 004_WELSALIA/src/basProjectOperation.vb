' Merges the data of a second project file into the open project held in G_DataSet. MergeProject
' checks both files and loads the source's description tables into the module field
' m_dsSrcPrjTemp. It then pairs source and current tables by TBUID and routes them by TBType: type
' 2 tables have their rows appended through ClearMemRows and MergeTable, while type 0 and 1 tables
' have values summed into existing rows through MergeYXHTable, which calls FindMergePositionRowNo
' to pick the target row. Both helpers read m_dsSrcPrjTemp, so they work only while MergeProject
' has it loaded. The project file is written with SavePrj only when G_DataSet has changes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Module basProjectOperation
    ' 模块名      :   basProjectOperation
    ' 命名规则    :   部分内容中使用的命名规则请参照命名规则文档
    ' 功能        :   管理项目相关的模块
    ' 公用函数列表:   1. Function MergeProject(ByVal strMergePrjName As String, ByVal blnIsAddRememRow As Boolean) As Integer
    '                     - 项目合并，strMergePrjName：被合并的目标项目, blnIsAddRemRow: 添加备注行
    '------------------------------------------------------------------------

    ' 项目合并提示信息
    Private Const MSG_TITLE As String = "项目合并"
    Private Const MSG_TGT_PRJ_NOEXIST As String = "本项目的数据文件不存在，无法进行合并！"
    Private Const MSG_SRC_PRJ_NOEXIST As String = "所选项目的数据文件不存在，无法进行合并！"
    Private Const MSG_SRC_PRJ_SAME As String = "所选项目与本项目相同，无法进行合并！"
    Private Const MSG_SRC_PRJ_TMP_DIFF As String = "所选项目与本项目的模板不一致，无法进行合并！"
    Private Const MSG_TGT_TBE_NOFIELD As String = "本项目没有可合并的字段，无法进行合并！"
    Private Const MSG_SRC_TBL_NODATA As String = "所选项目没有任何数据，无法进行合并！"
    Private Const MSG_SRC_TBE_NOFIELD As String = "所选项目没有可合并的字段，无法进行合并！"
    Private Const MSG_SUCCESS_MERGE As String = "项目合并成功！"

    ''' <summary>
    ''' Holds the source project's TemplateInf, TableInf, FieldInf and INF_ProjectInf tables for one
    ''' MergeProject call; MergeTable and MergeYXHTable read its FieldInf and INF_ProjectInf, and
    ''' MergeProject sets it to Nothing in its Finally block.
    ''' </summary>
    Private m_dsSrcPrjTemp As DataSet       ' 导入项目的模板数据
    Private m_dsSrcDgPrjTemp As DataSet
    ' 函数名      :   MergeProject
    ' 功能        :   项目合并
    ' 参数        :   strMergePrjName：被合并的目标项目, blnIsAddRemRow: 是否添加备注行
    ' 返回值      :   成功：返回0
    '                 失败：返回1
    ' 调用函数    :   功能相关的函数
    ' 所属模块    :   basProjectOperation
    Public Function MergeProject(ByVal strMergePrjName As String, ByVal blnIsAddRememRow As Boolean) As Integer
        Dim rtn As Integer          ' 返回信息
        Dim IntIndex As Integer     ' 循环用下标
        Dim dsSrcPrj As DataSet   ' 合并项目数据
        Dim colTableName As ArrayList
        Dim colTBUIDOfTbCover As ArrayList      ' 可合并表的表UID集合
        Dim colNewTDName As ArrayList          ' 本项目中对应的表名集合
        Dim colTsUIDOfTb2Column As ArrayList   ' 转置表的表UID集合
        Dim dsSrcPrjTurn As DataSet                     ' 合并项目数据(转置)
        ' Returns 0 on success, 1 after a refused check, the nonzero code from GetTableData or
        ' SavePrj when either fails, and -1 when an exception is caught.
        Try

            ' 目标项目是否存在
            If G_ProjectFileName = "" Or Not IO.File.Exists(G_ProjectFileName) Then
                ' An empty path and a path to a missing file both end here with code 1;
                ' File.Exists on an empty string returns False.
                MsgBox(MSG_TGT_PRJ_NOEXIST, MsgBoxStyle.OKOnly, MSG_TITLE)
                Return 1
            End If

            ' 合并项目是否存在
            If strMergePrjName = "" Or Not IO.File.Exists(strMergePrjName) Then
                MsgBox(MSG_SRC_PRJ_NOEXIST, MsgBoxStyle.OKOnly, MSG_TITLE)
                Return 1
            End If

            ' 合并项目是否与本项目相同
            If G_ProjectFileName.Equals(strMergePrjName) Then
                ' String.Equals compares exactly and with case, so two spellings of the same path
                ' get past this check.
                MsgBox(MSG_SRC_PRJ_SAME, MsgBoxStyle.OKOnly, MSG_TITLE)
                Return 1
            End If

            ' Only the four description tables are read at first; data tables are loaded later,
            ' once it is known which of them match.
            m_dsSrcPrjTemp = New DataSet

            colTableName = New ArrayList
            colTableName.Clear()
            colTableName.Add("TemplateInf")
            colTableName.Add("TableInf")
            colTableName.Add("FieldInf")
            colTableName.Add("INF_ProjectInf")

            ' A nonzero result from GetTableData is passed straight back to the caller.
            rtn = GetTableData(strMergePrjName, m_dsSrcPrjTemp, colTableName)
            If rtn <> 0 Then
                Return rtn
            End If

            Dim tblTable As DataTable
            ' tblTable is the current project's table list and tblTableForInto the source's; rows
            ' of the two are paired on TBUID.
            tblTable = G_DataSet.Tables("TableInf")

            Dim tblTableForInto As DataTable    ' 被导入的科目表的集合
            tblTableForInto = m_dsSrcPrjTemp.Tables("TableInf")

            ' 可合并表的表UID集合
            colTBUIDOfTbCover = New ArrayList
            ' 对应本项目中表的表名集合
            colNewTDName = New ArrayList
            colTBUIDOfTbCover.Clear()
            colNewTDName.Clear()

            ' colTableName is reused: emptied here and refilled with source names of type 2
            ' tables, in step with colTBUIDOfTbCover and colNewTDName, so the three lists share
            ' indexes.
            colTableName.Clear()

            ' 转置表的表UID集合
            colTsUIDOfTb2Column = New ArrayList
            ' 对应本项目中表的表名集合
            Dim colOldTDNameForTbTurn As ArrayList
            ' 导入项目中表的表名集合
            Dim colNewTDNameForTbTurn As ArrayList
            ' These two lists grow in step with colTsUIDOfTb2Column, so index i in all three
            ' refers to the same table pair.
            colOldTDNameForTbTurn = New ArrayList
            colNewTDNameForTbTurn = New ArrayList

            Dim rowTableForInto As DataRow       ' 被导入的科目表的行
            Dim rowTable As DataRow              ' 选中项目的科目表的行
            ' Each source table with a nonnegative TBType is paired with the current table of the
            ' same TBUID. Example: TBType 2 goes to the append lists, 0 or 1 to the sum lists, and
            ' 3 or a table with no TBUID match is skipped.
            For Each rowTableForInto In tblTableForInto.Rows
                If CInteger(rowTableForInto("TBType"), 0) >= 0 Then
                    For Each rowTable In tblTable.Rows
                        If rowTableForInto("TBUID").Equals(rowTable("TBUID")) Then
                            ' 2.标准表
                            If CInteger(rowTableForInto("TBType"), 0) = 2 Then
                                ' 合并源项目中科目表
                                colTBUIDOfTbCover.Add(rowTableForInto("TBUID"))
                                ' RTrim drops trailing padding so the names can index
                                ' DataSet.Tables; the source and current names may differ for the
                                ' same TBUID.
                                colTableName.Add(RTrim(rowTableForInto("TBUName")))
                                colNewTDName.Add(RTrim(rowTable("TBUName")))
                            ' 0.普通表、1.银行函表
                            ElseIf CInteger(rowTableForInto("TBType"), 0) <= 1 Then
                                ' 转置源项目中科目表
                                colTsUIDOfTb2Column.Add(rowTableForInto("TBUID"))
                                colNewTDNameForTbTurn.Add(RTrim(rowTableForInto("TBUName")))
                                colOldTDNameForTbTurn.Add(RTrim(rowTable("TBUName")))
                            End If
                            Exit For ' exit inner loop
                        End If
                    Next
                End If
            Next rowTableForInto

            ' 有可合并的科目表
            If colTBUIDOfTbCover.Count > 0 Then
                ' Only the type 2 source tables are loaded here, by their names in the source
                ' project.
                dsSrcPrj = New DataSet
                ' 获取合并项目数据
                rtn = GetTableData(strMergePrjName, dsSrcPrj, colTableName)
                If rtn <> 0 Then
                    Return rtn
                End If
            ElseIf colTsUIDOfTb2Column.Count = 0 Then
                ' This returns 1 only when neither a standard (type 2) table nor a row or column
                ' table matched.
                MsgBox(MSG_SRC_TBL_NODATA, MsgBoxStyle.OKOnly, MSG_TITLE)
                Return 1
            End If
            ' Edits pending before the merge are committed in memory here without being saved. The
            ' later HasChanges test then sees only changes made by the merge.
            G_DataSet.AcceptChanges()

            ' For each appended pair, source rows with COSDataSource 4097 are removed first so
            ' they are not copied. The remaining rows then go to the current table at the same
            ' index in colNewTDName.
            For IntIndex = 0 To colTBUIDOfTbCover.Count - 1
                '导入项目所需合并的表，对应本项目中的表，两者合并
                ClearMemRows(G_DataSet.Tables(colNewTDName(IntIndex)), dsSrcPrj.Tables(colTableName(IntIndex)))
                MergeTable(colTBUIDOfTbCover(IntIndex), G_DataSet.Tables(colNewTDName(IntIndex)), dsSrcPrj.Tables(colTableName(IntIndex)), blnIsAddRememRow)
                ' 进度条进度加一
                G_MainForm.AddWithProgress(colTBUIDOfTbCover.Count, IntIndex + 1, colNewTDName(IntIndex))
            Next

            ' 有可合并的科目表
            If colTsUIDOfTb2Column.Count > 0 Then
                ' Type 0 and 1 tables are loaded by their source names into a separate DataSet.
                dsSrcPrjTurn = New DataSet
                ' 获取合并项目数据
                rtn = GetTableData(strMergePrjName, dsSrcPrjTurn, colNewTDNameForTbTurn)
                If rtn <> 0 Then
                    Return rtn
                End If
            ElseIf colTBUIDOfTbCover.Count = 0 Then
                ' This returns 1 with no message when no table matched at all, a case the check
                ' above already refuses.
                Return 1
            End If
            ' Unlike the loop above, this one adds source values into target rows already present
            ' and creates no rows.
            For IntIndex = 0 To colTsUIDOfTb2Column.Count - 1
                '导入项目所需合并的表，对应本项目中的表，两者合并
                MergeYXHTable(colTsUIDOfTb2Column(IntIndex), G_DataSet.Tables(colOldTDNameForTbTurn(IntIndex)), dsSrcPrjTurn.Tables(colNewTDNameForTbTurn(IntIndex)))
                ' 进度条进度加一
                G_MainForm.AddWithProgress(colTsUIDOfTb2Column.Count, IntIndex + 1, colOldTDNameForTbTurn(IntIndex))
            Next

            ' 修改完成后保存
            If G_DataSet.HasChanges() Then
                ' SavePrj writes G_DataSet to the current project file. AcceptChanges runs only
                ' after a zero result, so a failed save leaves the merged changes pending in
                ' memory.
                rtn = SavePrj(G_ProjectFileName, G_DataSet, Nothing)
                If rtn <> 0 Then Return rtn
                G_DataSet.AcceptChanges()
            End If

            Return 0

        Catch ex As Exception
            ' On any exception the progress display is sent to its last step with an empty
            ' caption. Changes already made to G_DataSet are neither saved nor rejected here.
            G_MainForm.AddWithProgress(1, 1, "")
            Return -1
        Finally
            If Not colNewTDName Is Nothing Then
                colNewTDName = Nothing
            End If
            If Not colTableName Is Nothing Then
                colTableName = Nothing
            End If
            If Not dsSrcPrj Is Nothing Then
                dsSrcPrj = Nothing
            End If
            If Not dsSrcPrjTurn Is Nothing Then
                dsSrcPrjTurn = Nothing
            End If
            ' Releasing m_dsSrcPrjTemp here ends the window in which MergeTable and MergeYXHTable
            ' can read the source description tables.
            If Not m_dsSrcPrjTemp Is Nothing Then
                m_dsSrcPrjTemp = Nothing
            End If
        End Try

    End Function

    ' 函数名      :   MergeTable
    ' 功能        :   同一科目表之间的合并
    ' 参数        :   guidTable：对应合并的科目表ID
    '                 dtTargetTable: 目标科目表
    '                 dtSourceTable: 被合并科目表
    '                 bIsAddRemRow : 是否添加备注行
    ' 返回值      :   0: 合并成功
    ' 调用函数    :   无
    ' 所属模块    :   basProjectOperation
    Private Function MergeTable(ByVal _
                    guidTable As Guid, _
                    ByRef dtTargetTable As DataTable, _
                    ByVal dtSourceTable As DataTable, _
                    ByVal bIsAddRemRow As Boolean) As Integer

        ' MergeTable appends every source row after the target's highest COSRowNo. It copies only
        ' fields whose FDUID appears in both projects' FieldInf rows for this table, and when
        ' bIsAddRemRow is set it first inserts one extra row carrying the source project's
        ' PISubjectName.
        Dim colFDUID As ArrayList                   ' 合并字段UID
        Dim colTargetFDName As ArrayList            ' 目标科目表的字段
        Dim colSourceFDName As ArrayList            ' 被合并科目表的字段
        Dim rowsInfoSrcTable As DataRow()
        Dim rowsInfoTrgTable As DataRow()
        Dim row As DataRow                          ' 行对象

        Dim dwTarget As DataView
        Dim intRow As Integer
        Dim intCol As Integer
        Dim intRowNo As Integer
        Dim strFilter As String
        Const strTDColKey As String = "COSRowNo"

        Try
            ' 如果被合并科目表中没有数据返回0
            If dtSourceTable.Rows.Count <= 0 Then
                Return 0
            End If

            ' The same TBUID filter serves both FieldInf tables, since the two tables were paired
            ' on that key.
            strFilter = "TBUID" & "='" & Trim(guidTable.ToString()) & "'"

            rowsInfoSrcTable = m_dsSrcPrjTemp.Tables("FieldInf").Select(strFilter)

            If rowsInfoSrcTable Is Nothing Or rowsInfoSrcTable.Length < 0 Then
                Return 0
            End If

            rowsInfoTrgTable = G_DataSet.Tables("FieldInf").Select(strFilter)
            If rowsInfoTrgTable Is Nothing Or rowsInfoTrgTable.Length < 0 Then
                Return 0
            End If


            ' 初始化所需合并字段
            colFDUID = New ArrayList
            colTargetFDName = New ArrayList
            colSourceFDName = New ArrayList

            colFDUID.Clear()
            colTargetFDName.Clear()
            colSourceFDName.Clear()

            ' Fields are paired by FDUID, not by name, so a field named differently in the two
            ' projects still lines up; source fields missing from the target are dropped. The
            ' three lists share indexes.
            For intRow = 0 To rowsInfoSrcTable.Length - 1
                For intCol = 0 To rowsInfoTrgTable.Length - 1
                    If rowsInfoSrcTable(intRow).Item("FDUID").Equals(rowsInfoTrgTable(intCol).Item("FDUID")) Then
                        colFDUID.Add(rowsInfoSrcTable(intRow).Item("FDUID"))
                        colSourceFDName.Add(Trim(rowsInfoSrcTable(intRow).Item("FDName")))
                        colTargetFDName.Add(Trim(rowsInfoTrgTable(intCol).Item("FDName")))
                        Exit For    ' exit inner loop
                    End If
                Next
            Next

            '获取目标表已存在的备注行的最大行号
            '  默认合并上去的首行为汇总行，目前支持2005年8月新的数据

            dwTarget = New DataView(dtTargetTable)
            ' Sorting COSRowNo ascending puts the highest row number last. Example: target rows
            ' numbered 1, 2 and 5 give intRowNo 6.
            dwTarget.Sort = "COSRowNo ASC,COSDataSource DESC"
            If dwTarget.Count > 0 Then
                If dwTarget(dwTarget.Count - 1).Item(strTDColKey) IsNot DBNull.Value Then

                    intRowNo = dwTarget(dwTarget.Count - 1).Item(strTDColKey) + 1

                Else

                    '先默认1，等用了新版本后（有自动汇总行）后可以默认为2

                    intRowNo = 1
                End If
            Else
                ' An empty target starts numbering at 1.
                intRowNo = 1
            End If

            ' Rows are appended in the source's stored order, each taking the next number, so
            ' source COSRowNo values are not kept. Example: last target number 7, bIsAddRemRow
            ' True and three source rows: the extra row gets 8 and the copies 9, 10 and 11.
            For IntIndex As Integer = 0 To dtSourceTable.Rows.Count - 1

                '添加自动汇总行
                If bIsAddRemRow Then
                    ' bIsAddRemRow is a ByVal copy, so clearing it below limits the extra row to
                    ' one per table; the caller passes its own flag again for the next table.
                    row = dtTargetTable.NewRow()
                    row.Item("COSRowID") = System.Guid.NewGuid()
                    row.Item("COSRowNo") = intRowNo
                    ' The subject name goes into the third column by position, with an empty
                    ' string when it is null. The 4097 in COSDataSource is the value ClearMemRows
                    ' filters on, so rows added this way are dropped if this project is later
                    ' merged as a source.
                    row.Item(2) = CString(m_dsSrcPrjTemp.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), "")
                    row.Item("COSDataSource") = 4097
                    dtTargetTable.Rows.Add(row)
                    row = Nothing

                    bIsAddRemRow = False

                    '行号+1
                    intRowNo = intRowNo + 1
                End If

                row = dtTargetTable.NewRow()
                row.Item("COSRowID") = System.Guid.NewGuid()
                row.Item("COSRowNo") = intRowNo

                intRowNo = intRowNo + 1

                ' Only FDUID-paired fields are copied; other target columns keep their defaults.
                For IntJndex As Integer = 0 To colFDUID.Count - 1
                    '因机构名、预算类型、金额单位、报告期 需要合并
                    row.Item(colTargetFDName(IntJndex)) = dtSourceTable.Rows(IntIndex).Item(colSourceFDName(IntJndex))
                Next IntJndex

                '数据来源(来源于原表还是自动添加)
                row.Item("COSDataSource") = dtSourceTable.Rows(IntIndex).Item("COSDataSource")

                ' 将备注行数据添加到科目表中
                If _
                            m_dsSrcPrjTemp.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName") IsNot DBNull.Value _
                            Then _
                            row.Item("COSDataDescribe") = m_dsSrcPrjTemp.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName")
                ' Before the add, COSDataDescribe has been set to the source project's
                ' PISubjectName whenever that name is not null.
                dtTargetTable.Rows.Add(row)

                row = Nothing
            Next IntIndex

            Return 0
        Catch ex As Exception
            ' A failure whose message mentions COSRowID is treated as success. Rows added before
            ' it stay in the target. Every other failure is passed on to the caller.
            If ex.Message.IndexOf("COSRowID") > 0 Then
                Return 0
            Else
                Throw
            End If
        End Try

OnErrorEnd:
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes every source row whose COSDataSource is 4097, then calls AcceptChanges so those rows
    ''' leave Rows entirely instead of staying as Deleted rows; MergeTable reads Rows.Count and
    ''' Rows(i), and a row that is marked Deleted cannot be read.
    ''' </summary>
    Private Sub ClearMemRows(ByRef dtTargetTable As DataTable, _
                             ByVal dtSourceTable As DataTable)
        Dim rowView As DataRowView
        Dim dw As New DataView(dtSourceTable)
        dw.RowFilter = "COSDataSource=" & 4097
        ' 将备注行数据删除
        For Each rowView In dw
            rowView.Row.Delete()
        Next
        rowView = Nothing
        ' 保存备注行数据
        dtSourceTable.AcceptChanges()
        dw.Dispose()
        dw = Nothing
    End Sub

    ' 函数名      :   MergeYXHTable
    ' 功能        :   同一科目表之间的合并
    ' 参数        :   guidYXHTable:对应合并的科目表ID
    '                 dtYXHTargetTable:目标科目表
    '                 dtYXHSourceTable:被合并科目表
    ' 调用函数    :   无
    ' 所属模块    :   basProjectOperation
    ' 转置表从源表拷贝数据到另一以Y、X为关键字的表所要用到的函数
    Private Sub MergeYXHTable(ByVal guidYXHTable As Guid, ByRef dtYXHTargetTable As DataTable, _
                            ByVal dtYXHSourceTable As DataTable)

        ' MergeYXHTable adds values from a type 0 or 1 source table into rows that already exist
        ' in the current table, pairing fields by FDUID as MergeTable does; it never adds rows.
        Dim rowTable As DataRow     ' 表对象

        Dim colFDUID As ArrayList               ' 合并字段UID
        Dim colTargetFDName As ArrayList        ' 目标科目表的字段
        Dim colSourceFDName As ArrayList        ' 被合并科目表的字段
        Dim rowsInfoSrcTable As DataRow()
        Dim rowsInfoTrgTable As DataRow()
        Dim rowSrc As DataRow
        Dim dwYXHSrcTable As DataView
        Dim intRow As Integer
        Dim intCol As Integer
        Dim intRowNo As Integer
        Dim strFilter As String

        ' The table is looked up in the current project's TableInf through its primary key, so
        ' TBLevel and TBType come from the current side. A table with both TBLevel 0 and TBType 0
        ' is left untouched, so case 0 below runs only for other levels.
        rowTable = G_DataSet.Tables("TableInf").Rows.Find(guidYXHTable)
        If rowTable Is Nothing Then
            Exit Sub
        Else
            ' 非单位表无需从源数据中复制到目标数据中
            If _
                        CInteger(rowTable.Item("TBLevel"), 0) = 0 _
                            AndAlso _
                            CInteger(rowTable.Item("TBType"), 0) = 0 Then

                Exit Sub
            End If
        End If

        ' 获取不同种转置表
        Dim iTBType As Integer
        iTBType = CInteger(rowTable.Item("TBType"), 0)
        If dtYXHSourceTable.Rows.Count <= 0 Then Exit Sub


        '---从源表到另表拷贝数据---

        strFilter = "TBUID" & "='" & Trim(guidYXHTable.ToString()) & "'"

        rowsInfoSrcTable = m_dsSrcPrjTemp.Tables("FieldInf").Select(strFilter)

        If rowsInfoSrcTable Is Nothing Or rowsInfoSrcTable.Length < 0 Then
            Return
        End If

        rowsInfoTrgTable = G_DataSet.Tables("FieldInf").Select(strFilter)
        If rowsInfoTrgTable Is Nothing Or rowsInfoTrgTable.Length < 0 Then
            Return
        End If

        ' 初始化所需合并字段
        colFDUID = New ArrayList
        colTargetFDName = New ArrayList
        colSourceFDName = New ArrayList

        colFDUID.Clear()
        colTargetFDName.Clear()
        colSourceFDName.Clear()

        Dim strPeriod As String
        Dim strTrgPeriod As String
        For intRow = 0 To rowsInfoSrcTable.Length - 1
            For intCol = 0 To rowsInfoTrgTable.Length - 1
                If rowsInfoSrcTable(intRow).Item("FDUID").Equals(rowsInfoTrgTable(intCol).Item("FDUID")) Then
                    colFDUID.Add(rowsInfoSrcTable(intRow).Item("FDUID"))
                    colSourceFDName.Add(RTrim(rowsInfoSrcTable(intRow).Item("FDName")))
                    colTargetFDName.Add(RTrim(rowsInfoTrgTable(intCol).Item("FDName")))
                    Exit For    ' exit inner loop
                End If
            Next
            ' strPeriod is the source field name and strTrgPeriod the matching target field name,
            ' empty when the target lacks it. If several fields are flagged 256, the last one wins.
            If _
                        CInteger(rowsInfoSrcTable(intRow).Item("FDAnalysisUsed"), 0) = _
                        256 Then
                strPeriod = RTrim(CString(rowsInfoSrcTable(intRow).Item("FDName"), ""))
                Dim intPeriodPos As Integer = colFDUID.IndexOf(rowsInfoSrcTable(intRow).Item("FDUID"))
                If intPeriodPos >= 0 Then strTrgPeriod = colTargetFDName(intPeriodPos) Else strTrgPeriod = ""
            End If
        Next


        '导入值
        ' 拷贝导入项目源表中的数据到目标表中
        ' 获取已存在的备注行的行号
        dwYXHSrcTable = New DataView(G_DataSet.Tables("RowInf"))

        ' Source rows are visited in ascending COSRowNo order.
        For Each rowSrc In dtYXHSourceTable.Select("", "COSRowNo")

            ' 根据科目表类型不同，来确定导入的数据位置。
            Select Case iTBType
                ' Type 0: a source row feeds only the target row with the same COSRowNo, and only
                ' when RowInf has exactly one entry for this table and row number with
                ' RORowEditable 1. Only FDType 5 fields whose name does not start with 增值率 are
                ' summed. Example: target 12.5 plus source 7.5 gives 20.
                Case 0

                    dwYXHSrcTable.RowFilter = _
                                    String.Format("{0}='{1}' AND {2}={3}", "TBUID", GetGuidString(CType(rowTable.Item("TBUID"), Guid)), "RORowNo", CInteger(rowSrc.Item("COSRowNo"), 0))
                    If dwYXHSrcTable.Count = 1 Then
                        If CInteger(dwYXHSrcTable(0).Item("RORowEditable"), 0) = 1 Then
                            Dim rowsTarget() As DataRow
                            rowsTarget = dtYXHTargetTable.Select("COSRowNo=" & CInteger(rowSrc.Item("COSRowNo"), 0))

                            If rowsTarget.Length = 1 Then
                                For IntIndex As Integer = 0 To colFDUID.Count - 1
                                    Dim rowField As DataRow
                                    ' Field type comes from the current FieldInf by FDUID; a field
                                    ' missing there is skipped.
                                    rowField = G_DataSet.Tables("FieldInf").Rows.Find(colFDUID(IntIndex))
                                    If _
                                                    Not (rowField Is Nothing) Then
                                        Select Case _
                                                        CInteger(rowField.Item("FDType"), 0)
                                            Case 5 '"字段类型为百分比"
                                                '指标列的"比率"由程序自动运算填入
                                                If Not _
                                                                Trim(CString(rowField.Item("FDName"), "")).StartsWith("增值率") _
                                                        Then
                                                    rowsTarget(0).Item(colTargetFDName(IntIndex)) = CDouble(rowsTarget(0).Item(colTargetFDName(IntIndex)), 0.0R) _
                                                    + CDouble(rowSrc(colSourceFDName(IntIndex)), 0.0R)
                                                End If
                                        End Select
                                    End If
                                Next
                            End If
                        End If
                    End If
                ' Type 1: the source row whose COSRowNo equals the source row count ends the loop,
                ' so it and any later rows are not merged. Example: five rows numbered 1 to 5 stop
                ' at row 5.
                Case 1 '"明细行（删行）"

                    If _
                                    CInteger(rowSrc.Item("COSRowNo"), 0) = _
                                    dtYXHSourceTable.Select("", "COSRowNo").Length Then Exit For

                    Dim intFirstRowNo As Integer

                    ' When no source field has FDAnalysisUsed 256, strPeriod stays Nothing, which
                    ' VB compares equal to an empty string, so no type 1 row is merged.
                    If strPeriod <> "" Then

                        ' The source row's value in the period column is searched for in the
                        ' matching target column to choose which target row receives the sums.
                        intFirstRowNo = FindMergePositionRowNo(Trim(CString(rowSrc.Item(strPeriod), "")), strTrgPeriod, dtYXHTargetTable)

                        ' 有符合的
                        If intFirstRowNo > 0 Then

                            '目标表中符合条件（列科目名相同，行位置一致）
                            Dim rowsTarget() As DataRow
                            rowsTarget = dtYXHTargetTable.Select("COSRowNo=" & intFirstRowNo)

                            If rowsTarget.Length = 1 Then
                                For IntIndex As Integer = 0 To colFDUID.Count - 1
                                    Dim rowField As DataRow
                                    Dim intFDType As Integer
                                    rowField = G_DataSet.Tables("FieldInf").Rows.Find(colFDUID(IntIndex))
                                    If Not (rowField Is Nothing) Then

                                        intFDType = CInteger(rowField.Item("FDType"), 0)

                                        ' FDType 2 values are summed through CInteger and FDType 5
                                        ' through CDouble, except current fields with
                                        ' FDAnalysisUsed 4099. Other types are copied only into a
                                        ' null target cell, so existing values stay. Example:
                                        ' target 3 plus source 4 for FDType 2 gives 7.
                                        Select Case intFDType
                                            Case 2
                                                rowsTarget(0).Item(colTargetFDName(IntIndex)) = CInteger(rowsTarget(0).Item(colTargetFDName(IntIndex)), 0) + _
                                                                                            CInteger(rowSrc(colSourceFDName(IntIndex)), 0)

                                            Case 5
                                                If _
                                                                CInteger(rowField.Item("FDAnalysisUsed"), 0) _
                                                                <> 4099 Then
                                                    rowsTarget(0).Item(colTargetFDName(IntIndex)) = CDouble(rowsTarget(0).Item(colTargetFDName(IntIndex)), 0.0R) _
                                                    + CDouble(rowSrc(colSourceFDName(IntIndex)), 0.0R)
                                                End If
                                            Case Else
                                                '用空白行初始化指标行
                                                If _
                                                                IsDBNull( _
                                                                            rowsTarget(0).Item( _
                                                                                      colTargetFDName(IntIndex))) Then
                                                    rowsTarget(0).Item(colTargetFDName(IntIndex)) = rowSrc.Item(colSourceFDName(IntIndex))

                                                End If
                                        End Select


                                    End If
                                Next
                            End If
                        End If
                    End If
            End Select
        Next rowSrc

        dwYXHSrcTable.Dispose()
        dwYXHSrcTable = Nothing


        rowTable = Nothing
        colFDUID.Clear()
        colTargetFDName.Clear()
        colSourceFDName.Clear()
        colFDUID = Nothing
        colTargetFDName = Nothing
        colSourceFDName = Nothing

    End Sub

    ' 功能       : '根据目标项目中的预算科目所对应的行号,有同名行话，寻找插入位置（默认值+合并数大于0），第一个空行或批注行不包含默认值 >0
    '拷贝行根据页头列对齐寻找插入列（默认值相等，明细科目有要求时递归找到符合要求的为止）   
    Private Function FindMergePositionRowNo(ByVal strSourceSubjName As String, ByVal strTarFDColSubjName As String, ByVal dtYXHTargetTable As DataTable) As Integer
        ' Returns the COSRowNo of the target row to receive a source row, or 0 when none
        ' qualifies. It returns the first row whose trimmed value in strTarFDColSubjName equals
        ' strSourceSubjName, but stops at the first blank row and falls back to that row, so a
        ' name that first appears after a blank row is not found.
        Dim dvTarget As DataView
        Dim intRowNo As Integer = 0
        Dim intFirstRowNo As Integer
        ' An empty source name or an empty target column name gives 0, which MergeYXHTable treats
        ' as no match.
        If strSourceSubjName = "" OrElse strTarFDColSubjName = "" Then
            intRowNo = 0
        Else
            '获取目标表已存在的备注行的行号
            dvTarget = New DataView(dtYXHTargetTable)
            dvTarget.Sort = "COSRowNo"
            Dim rowDataView As DataRowView
            For Each rowDataView In dvTarget
                '  默认合并上去的首行为汇总行，目前支持2005年8月新的数据
                If Trim(CString(rowDataView.Row.Item(strTarFDColSubjName), "")) <> "" Then
                    If strSourceSubjName.Equals(Trim(CString(rowDataView.Row.Item(strTarFDColSubjName), ""))) Then
                        intRowNo = CInteger(rowDataView.Row.Item("COSRowNo"), 0)
                        Exit For
                    End If
                    '  向量(多段)匹配(首次对应)
                Else
                    ' With no name match, this blank row's number becomes the result; if no row is
                    ' blank either, intFirstRowNo stays 0.
                    intFirstRowNo = CInteger(rowDataView.Row.Item("COSRowNo"), 0)
                    Exit For
                End If
            Next
            If intRowNo = 0 Then
                intRowNo = intFirstRowNo
            End If
            ' A result not below the view's row count is replaced by 0. Example: rows numbered 1
            ' to 4 with a match at row 4 give 0, while a match at row 3 returns 3.
            If intRowNo >= dvTarget.Count Then
                intRowNo = 0
            End If
            rowDataView = Nothing
            dvTarget.Dispose()
            dvTarget = Nothing
        End If
        Return intRowNo
    End Function

End Module
