' Imports cost-method and income-method data from a source file into the valuation project held in
' G_DataSet, then saves and recalculates that project. ImportDataFromGZDG first closes open data
' forms. It then loads mapping tables from IEPrj.mdb and catalog tables from the source file into
' one scratch DataSet, and resolves the mapping for the source account and the project's template.
' The four Collect helpers fill parallel lists of source names, target names and mapping keys, and
' the import loops walk these lists by a shared index. BeginImportTable and BeginImportSYFTable
' each clear their target table and refill it from one sample. The project is then saved,
' recalculated, and saved again only if the calculation changed it.
Imports System.IO

Module basImportZCPGData

    Private Const XLS_COVER_TTTLECOL As Int16 = 1
    Private Const XLS_COVER_PRJINFCOL As Int16 = 2
    Private Const XLS_COVER_RPTTYPECOL As Int16 = 3

    Private Const XLS_COVER_NAME As String = "报表封面"

    Private Const XLS_COVER_HIDEROW0 As Int16 = 1
    Private Const XLS_COVER_HIDEROW1 As Int16 = 2
    Private Const XLS_COVER_TITLEROW As Int16 = 3

    Private Const XLS_COVER_INFO_DENOTE_SBB As String = "ShpmZCPG_SBB"

    Private Const XLS_WORKSHEET_HIDEROW1 As Int16 = 1
    Private Const XLS_WORKSHEET_HIDEROW2 As Int16 = 2

    Private Const XLS_ARRAYRANGE_CONST As String = "A{0}:IV{1}"

    Private Const XLS_ROWFLAG_NOTDATA_SAVECOL As Int16 = 255
    Private Const XLS_ROWFLAG_NOTDATA As Int16 = 255


    ''' <summary>
    ''' 函数目的：从底稿制度中导入数据到资产评估模版中
    ''' 入口参数：SourceGZDGFileName 底稿制度文件路径
    ''' </summary>
    ''' <param name="SourceGZDGFileName"></param>
    ''' <returns>0 导入成功 1 用户取消 -1 导入过程中出错</returns>
    ''' <remarks></remarks>
    Public Function ImportDataFromGZDG(ByVal SourceGZDGFileName As String) As Integer
        ' Returns 0 when every step finishes and 1 only when the user declines to close forms or a
        ' form refuses to close. Every other exception gives -1, including the bare exceptions
        ' thrown when a lookup, count check or load fails. Two MsgBox calls are the only failure
        ' messages; all other failures end silently with -1.
        Dim arr_TbName_GZDG As ArrayList = Nothing
        Dim arr_DtName_GZDG As ArrayList = Nothing
        Dim arr_TbName_GZDG_SY As ArrayList = Nothing
        Dim arr_DtName_GZDG_SY As ArrayList = Nothing
        Dim arr_DT_SYF As ArrayList = Nothing

        Dim tmpDataSet As DataSet = Nothing
        Dim GZDG_TableList As ArrayList = Nothing
        Dim GZTBUID_Select As ArrayList = Nothing
        Dim GZDG_TBNames As ArrayList = Nothing
        Dim ZCPG_TBNames As ArrayList = Nothing
        Dim ZCPG_TBDistNames As ArrayList = Nothing
        Dim GZDG_SYFTables As ArrayList = Nothing
        Dim GZTBUIDS_SYF As ArrayList = Nothing

        Dim ZCPG_SYFTables As ArrayList = Nothing
        Dim ZCPG_SYFNames As ArrayList = Nothing

        Dim DrsExprt_TE() As DataRow = Nothing
        Dim DrsExprt_TB() As DataRow = Nothing
        Dim DrExPrt_TB As DataRow = Nothing
        Dim DrsExprt_FLD As DataRow() = Nothing
        Dim DrsExprt_Sample As DataRow() = Nothing

        Dim GZDG_TEUID_Select As Guid = Nothing
        Dim GZDGTBUID_Select As Guid = Nothing
        Dim ZCPGTEUID_Select As Guid = Nothing

        Dim strSQlwhere As String = Nothing

        Dim Frm_ProcessBar As frmProgressBar = Nothing

        Try

            ' Starts True, so the import goes ahead without a prompt when no MDI children are
            ' open.
            Dim bolContinue As Boolean = True
            '检测是否有打开窗体 窗体上是否有焦点
            If G_MainForm.MdiChildren.Length > 0 Then
                ' Button2 is the default, so pressing Enter at this prompt answers No and cancels
                ' the import.
                If MessageBox.Show("系统需要关闭所有打开的底稿窗体后进行数据导入！" & vbCrLf & "是否继续？", "提示：", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    '关闭所有打开的底稿
                    Dim arrChildren As Windows.Forms.Form() = G_MainForm.MdiChildren
                    For i As Integer = 0 To arrChildren.Length - 1
                        ' Each child is read from a copy of MdiChildren taken before any form was
                        ' closed, so a successful Close does not shift the remaining children.
                        If arrChildren(i).GetType Is GetType(frmData) Then
                            Dim objFrmData As frmData = CType(arrChildren(i), frmData)
                            objFrmData.Close()
                            If Not objFrmData.IsDisposed Then '如果窗体未能关闭
                                bolContinue = False
                                Exit For
                            End If
                        ElseIf arrChildren(i).GetType Is GetType(FrmDataChild) Then
                            Dim objFrmDataChild As FrmDataChild = CType(arrChildren(i), FrmDataChild)
                            objFrmDataChild.Close()
                            If Not objFrmDataChild.IsDisposed Then '如果窗体未能关闭
                                bolContinue = False
                                Exit For
                            End If
                        End If
                    Next
                    G_MainForm.Invalidate() '用以刷新单元格控件中的提示内容
                    G_MainForm.Update()
                Else
                    bolContinue = False
                End If
            End If
            ' This text must match the string tested in the Catch block exactly; that match is the
            ' only way the function returns 1.
            If Not bolContinue Then Throw New Exception("User Canceled!")

            tmpDataSet = New DataSet
            GZDG_TableList = New ArrayList

            ' Both batches of tables load into the same tmpDataSet, the first from IEPrj.mdb in
            ' the run folder and the second from the source file, so later lookups by table name
            ' rely on names being unique across them.
            GZDG_TableList.Add("TE_GZDG_ZCPG")  '获取关联表
            GZDG_TableList.Add("TB_GZDG_ZCPG")  '底稿制度中的关联表
            GZDG_TableList.Add("FD_GZDG_ZCPG") '底稿制度数据表列表中的关联列
            GZDG_TableList.Add("FD_GZDG_ZCPG_SYF")
            ' A missing mapping database ends the import with -1 before any project data is
            ' touched.
            If Not File.Exists(Path.Combine(G_RegInfo.strIESysRunPath, "IEPrj.mdb")) Then
                Throw New Exception
            End If
            If basDBInOut.GetTablesData(Path.Combine(G_RegInfo.strIESysRunPath, "IEPrj.mdb"), tmpDataSet, GZDG_TableList, Nothing) <> 0 Then
                Throw New Exception
            End If
            GZDG_TableList.Clear()
            GZDG_TableList.Add("DataTableInf")
            GZDG_TableList.Add("InstanceInf") '检索样本数据
            GZDG_TableList.Add("FieldInf")
            GZDG_TableList.Add("AccountInf")
            GZDG_TableList.Add("FieldInf_SY")
            If basDBInOut.GetTablesData(SourceGZDGFileName, tmpDataSet, GZDG_TableList, Nothing) <> 0 Then
                Throw New Exception
            End If
            '根据被评估帐目确定关联的底稿制度
            Dim GZDG_ACUID As Guid = CType(tmpDataSet.Tables("AccountInf").Rows(0).Item("AccountUID"), Guid)
            strSQlwhere = String.Format("{0}='{1}'", "AccountUID", GZDG_ACUID.ToString)
            ' The first lookup checks only the account, so "no mapping at all" gets its own
            ' message before the narrower account-plus-template lookup below.
            DrsExprt_TE = tmpDataSet.Tables("TE_GZDG_ZCPG").Select(strSQlwhere)
            If DrsExprt_TE.Length <= 0 Then
                MsgBox("底稿制度没有与资产评估模版关联！", 48, "提示信息")
                Throw New Exception
            End If
            DrsExprt_TE = Nothing

            ZCPGTEUID_Select = CType(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUID"), Guid) '资产评估模版的模版制度UID
            strSQlwhere = String.Format("{0}='{1}' AND {2}='{3}'", "AccountUID", GZDG_ACUID.ToString, "TEUID", ZCPGTEUID_Select.ToString)
            DrsExprt_TE = tmpDataSet.Tables("TE_GZDG_ZCPG").Select(strSQlwhere)
            If DrsExprt_TE.Length <= 0 Then
                MsgBox("没有找到底稿制度与资产评估模版的关联！", 48, "提示信息")
                Throw New Exception
            End If

            ' When several mapping rows match account and template, only the first row's GZGUID is
            ' used to select TB_GZDG_ZCPG rows.
            GZDG_TEUID_Select = CType(DrsExprt_TE(0).Item("GZGUID"), Guid) '底稿制度中的模版制度UID

            DrsExprt_TB = tmpDataSet.Tables("TB_GZDG_ZCPG").Select(String.Format("{0}='{1}'", "GZGUID", GZDG_TEUID_Select.ToString))
            If DrsExprt_TB.Length <= 0 Then
                Throw New Exception
            End If

            ZCPG_TBNames = New ArrayList
            GZDG_TBNames = New ArrayList
            GZTBUID_Select = New ArrayList
            ZCPG_TBDistNames = New ArrayList
            ZCPG_SYFTables = New ArrayList
            GZDG_SYFTables = New ArrayList
            GZTBUIDS_SYF = New ArrayList
            ZCPG_SYFNames = New ArrayList
            arr_DT_SYF = New ArrayList

            ' Each mapping row goes to the cost branch if it has fields in FD_GZDG_ZCPG, and
            ' FD_GZDG_ZCPG_SYF is checked only when it has none; rows with neither are skipped. A
            ' key is recorded only after both a source and a target name are collected.
            For Each DrExport_TB As DataRow In DrsExprt_TB
                '按模版制度，从单元格/数据表制度中检索出所有相关的数表
                '找到制度中模版对应的每个表以及表中所有单元格
                GZDGTBUID_Select = CType(DrExport_TB.Item("GZTBUID"), Guid)
                DrsExprt_FLD = tmpDataSet.Tables("FD_GZDG_ZCPG").Select(String.Format("{0}='{1}'", "GZTBUID", GZDGTBUID_Select.ToString))
                If DrsExprt_FLD.Length > 0 Then
                    ' The target lookup runs only when the source collector added a new name. A
                    ' mapping row whose source table is already listed therefore adds nothing to
                    ' any list.
                    If CollectGZDGTableNames(CType(DrExport_TB.Item("TEUID"), Guid), GZDG_TBNames, tmpDataSet.Tables("DataTableInf"), arr_DtName_GZDG, arr_TbName_GZDG) Then
                        If CollectZCPGTableNames(CType(DrExport_TB.Item("TBUID"), Guid), ZCPG_TBNames, G_DataSet.Tables("TableInf"), ZCPG_TBDistNames) Then
                            GZTBUID_Select.Add(GZDGTBUID_Select)
                        End If
                    End If
                Else
                    DrsExprt_FLD = tmpDataSet.Tables("FD_GZDG_ZCPG_SYF").Select(String.Format("{0}='{1}'", "GZTBUID", GZDGTBUID_Select.ToString))
                    If DrsExprt_FLD.Length > 0 Then
                        If CollectGZDGSYFTableNames(CType(DrExport_TB.Item("TEUID"), Guid),
                                                    CInteger(DrExport_TB.Item("CHILDTABLE"), 0),
                                                    GZDG_SYFTables,
                                                    arr_DT_SYF,
                                                    tmpDataSet.Tables("DataTableInf"),
                                                    arr_DtName_GZDG_SY,
                                                    arr_TbName_GZDG_SY) Then
                            If CollectZCPGSYFTableNames(CType(DrExport_TB.Item("TBUID"), Guid), ZCPG_SYFTables, G_DataSet.Tables("Receipts_Inf"), ZCPG_SYFNames) Then
                                GZTBUIDS_SYF.Add(GZDGTBUID_Select)
                            End If
                        End If
                    End If
                End If
            Next
            ' The import loops index the three lists together by d, so their lengths must match.
            ' They diverge when one mapping row adds several source names, or adds a source name
            ' while its target row is missing. For example, a source template with two DTType 2
            ' tables adds two names for one key, giving counts 2 against 1 and ending the import
            ' with -1.
            If GZTBUID_Select.Count <> GZDG_TBNames.Count OrElse
                GZTBUID_Select.Count <> ZCPG_TBNames.Count Then
                Throw New Exception
            Else
                If GZDG_TBNames.Count = ZCPG_TBNames.Count Then
                Else
                    Throw New Exception
                End If
            End If
            ' arr_DT_SYF grows in step with GZDG_SYFTables inside the collector, so passing this
            ' check also keeps the plain names aligned with index d.
            If GZTBUIDS_SYF.Count <> GZDG_SYFTables.Count OrElse
                GZTBUIDS_SYF.Count <> ZCPG_SYFTables.Count Then
                Throw New Exception
            Else
                If GZDG_SYFTables.Count = ZCPG_SYFTables.Count Then
                Else
                    Throw New Exception
                End If
            End If


            ' The mapped source data tables are loaded into tmpDataSet alongside the mapping
            ' tables, so their names must not clash with them. At least one cost table and one
            ' income table are required, checked here before G_DataSet is touched.
            If GZTBUID_Select.Count > 0 AndAlso GZTBUIDS_SYF.Count > 0 Then
                ' Loads the actual cost data tables, named as collected, into tmpDataSet next to
                ' the mapping and catalog tables.
                If basDBInOut.GetTablesData(SourceGZDGFileName, tmpDataSet, GZDG_TBNames, Nothing) <> 0 Then
                    Throw New Exception
                End If
            Else
                Throw New Exception
            End If

            '创建进度条
            Frm_ProcessBar = New frmProgressBar(GZTBUID_Select.Count + 1)
            Frm_ProcessBar.ConvertTitle = "准备导入成本法数据......"
            Frm_ProcessBar.Show()
            Frm_ProcessBar.Refresh()
            For d As Integer = 0 To GZTBUID_Select.Count - 1
                Frm_ProcessBar.ConvertTitle = String.Format("正在导入 ......" & vbCrLf & "({1}/{2}) {0} ", GZDG_TBNames(d), d + 1, GZTBUID_Select.Count)
                Frm_ProcessBar.ConvertPercent = d + 1

                ' Rows.Find needs TB_GZDG_ZCPG to carry a primary key matching the GZTBUID values;
                ' without a key the DataTable throws and the import returns -1.
                DrExPrt_TB = tmpDataSet.Tables("TB_GZDG_ZCPG").Rows.Find(GZTBUID_Select(d))

                ' The sample is the instance with SampleNo 0 under the mapping's TEUID. Only an
                ' exact single match is imported. With zero or several matches, BeginImportTable
                ' is not called, so that target table keeps its existing rows.
                strSQlwhere = String.Format("{0}='{1}' AND {2}={3}", "TEUID", DrExPrt_TB.Item("TEUID").ToString, "SampleNo", 0)
                DrsExprt_Sample = tmpDataSet.Tables("InstanceInf").Select(strSQlwhere)

                If DrsExprt_Sample.Length = 1 Then
                    ' The return code is not checked, so a table that fails inside
                    ' BeginImportTable does not stop the loop.
                    BeginImportTable(CType(GZTBUID_Select(d), Guid),
                        tmpDataSet.Tables(GZDG_TBNames(d)), G_DataSet.Tables(ZCPG_TBNames(d)),
                    tmpDataSet.Tables("FD_GZDG_ZCPG"), tmpDataSet.Tables("FieldInf"), G_DataSet.Tables("FieldInf"),
                    CType(DrsExprt_Sample(0).Item("SampleID"), Guid))
                End If
                DrsExprt_Sample = Nothing
            Next

            '收益法导入
            If GZTBUIDS_SYF.Count > 0 Then

                ' Loads the income source tables by their plain names. The list can repeat a name
                ' when one table is mapped under several child numbers.
                If basDBInOut.GetTablesData(SourceGZDGFileName, tmpDataSet, arr_DT_SYF, Nothing) <> 0 Then
                    Throw New Exception
                End If
            Else
                Throw New Exception
            End If

            '创建进度条
            Frm_ProcessBar.Close()
            Frm_ProcessBar.Dispose()
            Frm_ProcessBar = New frmProgressBar(GZTBUIDS_SYF.Count + 1)
            Frm_ProcessBar.ConvertTitle = "准备导入收益法数据......"
            Frm_ProcessBar.Show()
            Frm_ProcessBar.Refresh()
            Dim GZDG_DT_SY As String
            Dim DrsExprt_DT As DataRow()
            Dim intChildTableNo As Integer
            For d As Integer = 0 To GZTBUIDS_SYF.Count - 1
                Frm_ProcessBar.ConvertTitle = String.Format("正在导入 ......" & vbCrLf & "({1}/{2}) {0} ", GZDG_SYFTables(d), d + 1, GZTBUIDS_SYF.Count)
                Frm_ProcessBar.ConvertPercent = d + 1

                DrExPrt_TB = tmpDataSet.Tables("TB_GZDG_ZCPG").Rows.Find(GZTBUIDS_SYF(d))

                strSQlwhere = String.Format("{0}='{1}' AND {2}={3}", "TEUID", DrExPrt_TB.Item("TEUID").ToString, "SampleNo", 0)
                DrsExprt_Sample = tmpDataSet.Tables("InstanceInf").Select(strSQlwhere)

                ' arr_DT_SYF(d) is the plain name paired with the suffixed GZDG_SYFTables(d); the
                ' plain name selects both the loaded DataTable and its catalog row.
                GZDG_DT_SY = CString(arr_DT_SYF(d), "")

                DrsExprt_DT = tmpDataSet.Tables("DataTableInf").Select(String.Format("{0} = '{1}'", "DTName", GZDG_DT_SY))

                ' The income import needs both a DataTableInf row for the plain name and exactly
                ' one SampleNo 0 instance; otherwise the target keeps its rows.
                If DrsExprt_DT.Length > 0 Then
                    If DrsExprt_Sample.Length = 1 Then
                        ' Recovers the child number from the suffix after the last hyphen.
                        ' "Forecast-2" gives 2, and "A-B-0" gives 0 because LastIndexOf finds the
                        ' final hyphen.
                        intChildTableNo = CInteger(CString(GZDG_SYFTables(d), "").Substring(CString(GZDG_SYFTables(d), "").LastIndexOf("-") + 1), 0)
                        BeginImportSYFTable(CType(GZTBUIDS_SYF(d), Guid),
                            tmpDataSet.Tables(GZDG_DT_SY), DrsExprt_DT(0),
                            intChildTableNo,
                            G_DataSet.Tables(ZCPG_SYFTables(d)),
                        tmpDataSet.Tables("FD_GZDG_ZCPG_SYF"), tmpDataSet.Tables("FieldInf_SY"), G_DataSet.Tables("FieldInf"),
                        CType(DrsExprt_Sample(0).Item("SampleID"), Guid))
                    End If
                    DrsExprt_Sample = Nothing
                End If

            Next

            '数据集导入后 先保存 在计算
            If basDBInOut.SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                Throw New Exception
            End If
            G_DataSet.AcceptChanges()
            ' Receives the cost target names as collected, which may list one table more than
            ' once.
            basCalculate.CalcWXHImportZZLCol(ZCPG_TBNames) '增加判断逻辑列的合计逻辑
            '添加对勾稽关系汇总中的引入公式的计算
            basCalculate.CaculateAllTable(basCalculate.CACULATE_MENTHOD_HB, "") '计算勾稽关系
            '计算前期数据
            Dim cltFormular As Collection = New Collection
            Dim collectResultFor_HZGXFormulaR As Collection = New Collection

            ' REState 1 formulas are evaluated for every forecast year before REState 2 formulas
            ' are collected and evaluated, so the second pass sees all results of the first.
            CollectExTableFormula(cltFormular, 1)    '勾稽关系前期数据公式
            Dim ForCount As Integer
            ' The forecast year count comes from the first Receipts_CS row. A value of 5 calls
            ' ReGatherCalculate with 1 through 5 in each pass; 0 runs neither pass.
            Dim lngForcastYear As Integer = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount"), 0)

            For ForCount = 1 To lngForcastYear
                ReGatherCalculate(cltFormular, G_DataSet, ForCount)
            Next ForCount

            '计算勾稽关系公式当前期数据
            CollectExTableFormula(collectResultFor_HZGXFormulaR, 2)
            For ForCount = 1 To lngForcastYear
                ReGatherCalculate(collectResultFor_HZGXFormulaR, G_DataSet, ForCount)
            Next ForCount

            Frm_ProcessBar.ConvertTitle = String.Format("正在保存数据......" & vbCrLf)
            Frm_ProcessBar.ConvertPercent = GZTBUID_Select.Count

            If G_DataSet.HasChanges Then
                If basDBInOut.SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                    Throw New Exception
                End If
                G_DataSet.AcceptChanges()
            End If

            Frm_ProcessBar.ConvertTitle = String.Format("完成导入！" & vbCrLf)
            Frm_ProcessBar.ConvertPercent = GZTBUID_Select.Count + 1
            Return 0
        Catch exp As Exception
            If exp.Message = "User Canceled!" Then
                Return 1
            Else
                Return -1
            End If
        Finally
            ' Runs on every exit, including the early returns. Rows already written to G_DataSet
            ' stay there when a later step throws; only the scratch DataSet and the progress
            ' window are released.
            If GZDG_TableList IsNot Nothing Then GZDG_TableList = Nothing
            If GZTBUID_Select IsNot Nothing Then GZTBUID_Select = Nothing
            If GZDG_TBNames IsNot Nothing Then GZDG_TBNames = Nothing
            If ZCPG_TBNames IsNot Nothing Then ZCPG_TBNames = Nothing
            If ZCPG_TBDistNames IsNot Nothing Then ZCPG_TBDistNames = Nothing
            If Frm_ProcessBar IsNot Nothing Then
                Frm_ProcessBar.Close()
                Frm_ProcessBar.Dispose()
                Frm_ProcessBar = Nothing
            End If
            If tmpDataSet IsNot Nothing Then tmpDataSet.Dispose() : tmpDataSet = Nothing

        End Try
    End Function
    Private Sub CollectExTableFormula(ByVal cltFormular As Collection,
                                                     ByVal intFormulaArea As Integer)
        ' Builds the formula collection for one REState value from G_ReFormular. The RSUID sort
        ' sets the order in which each row's RTUID is passed to AddtoFormular.
        Dim DRV_Search As DataRowView
        Dim dtv_tmp As New DataView(G_ReFormular)

        ' The filter compares REState as a number, so intFormulaArea is written unquoted.
        dtv_tmp.RowFilter = String.Format("{0} = {1}", "REState", intFormulaArea)
        dtv_tmp.Sort = "RSUID,REState"
        For Each DRV_Search In dtv_tmp
            AddtoFormular(CType(DRV_Search.Item("RTUID"), Guid), cltFormular)
        Next
        DRV_Search = Nothing


        ' The view is disposed here; the rows it exposed stay in G_ReFormular.
        dtv_tmp.Dispose()
        dtv_tmp = Nothing

    End Sub

    ''' <summary>
    ''' 函数目的： 从底稿制度的DTTYPE = 02 的数据表中，获取表名，添加到表名数组。
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CollectGZDGTableNames(ByVal GZDG_TEUID As Guid,
                                           ByRef GZDG_TableNameList As ArrayList,
                                           ByVal GZDG_TableDT As DataTable,
                                           ByRef arr_TbName_HJ As ArrayList,
                                           ByRef arr_DTUID_HJ As ArrayList) As Boolean
        ' Returns True only if this call added at least one new name. It returns False when the
        ' template has no DTType 2 table or when every such name is already listed. Names are
        ' right-trimmed, so trailing spaces do not create separate entries.
        Dim boolSelect As Boolean = False
        Dim DRExport_DT As DataRow

        Dim DRExportDis_DT As DataRow()
        DRExportDis_DT = GZDG_TableDT.Select(String.Format("{0}='{1}'", "TEUID", GZDG_TEUID.ToString))

        For Each DRExport_DT In DRExportDis_DT
            If CInteger(DRExport_DT("DTType"), 0) = 2 Then
                ' The empty-list branch and the Contains branch give the same result, since both
                ' skip names already in the list.
                If GZDG_TableNameList.Count = 0 Then
                    GZDG_TableNameList.Add(RTrim(CString(DRExport_DT.Item("DTName"), "")))
                    boolSelect = True
                Else
                    If Not GZDG_TableNameList.Contains(RTrim(CString(DRExport_DT.Item("DTName"), ""))) Then
                        GZDG_TableNameList.Add(RTrim(CString(DRExport_DT.Item("DTName"), "")))
                        boolSelect = True
                    End If

                End If
            End If
        Next
        DRExport_DT = Nothing
        DRExportDis_DT = Nothing

        Return boolSelect

    End Function
    Private Function CollectGZDGSYFTableNames(ByVal GZDG_TEUID As Guid,
                                        ByVal intChildTable As Integer,
                                           ByRef GZDG_TableNameList As ArrayList,
                                           ByVal ChildTableList As ArrayList,
                                           ByVal GZDG_TableDT As DataTable,
                                           ByRef arr_TbName_HJ As ArrayList,
                                           ByRef arr_DTUID_HJ As ArrayList) As Boolean
        ' Builds the key as DTName, a hyphen and the child number. Table "Forecast" with child 2
        ' becomes "Forecast-2", and a later mapping with child 3 still adds "Forecast-3".
        ' ChildTableList receives the plain name each time, so both lists grow together.
        Dim boolNameExists As Boolean
        Dim boolSelect As Boolean = False
        Dim DRExport_DT As DataRow

        Dim DRExportDis_DT As DataRow()
        DRExportDis_DT = GZDG_TableDT.Select(String.Format("{0}='{1}'", "TEUID", GZDG_TEUID.ToString))

        Dim strName_SY As String
        For Each DRExport_DT In DRExportDis_DT
            If CInteger(DRExport_DT("DTType"), 0) = 2 Then
                strName_SY = RTrim(CString(DRExport_DT.Item("DTName"), "")) & "-" & intChildTable
                If GZDG_TableNameList.Count = 0 Then
                    GZDG_TableNameList.Add(strName_SY)
                    ChildTableList.Add(RTrim(CString(DRExport_DT.Item("DTName"), "")))
                    boolSelect = True
                Else
                    '增加判断向子表中是否已经添加
                    boolNameExists = False
                    For Each strNameInList As String In GZDG_TableNameList
                        ' Compares with String.Equals, which is case-sensitive, so keys differing
                        ' only by case are kept as separate entries.
                        If strNameInList.Equals(strName_SY) Then boolNameExists = True
                    Next
                    If Not boolNameExists Then
                        GZDG_TableNameList.Add(strName_SY)
                        ChildTableList.Add(RTrim(CString(DRExport_DT.Item("DTName"), "")))
                        boolSelect = True
                    End If
                End If
            End If
        Next
        DRExport_DT = Nothing
        DRExportDis_DT = Nothing

        Return boolSelect

    End Function

    Private Function CollectZCPGTableNames(ByVal ZCPG_TBUID As Guid,
                                           ByRef ZCPG_TableNameList As ArrayList,
                                           ByVal ZCPG_TableTB As DataTable,
                                           Optional ByRef ZCPG_TblNameDistinct As ArrayList = Nothing) As Boolean
        ' Finds the target table by TBUID, the primary key of TableInf, and returns False only
        ' when no row exists. Unlike the source collector, it always appends to the main list, so
        ' two mappings to one table leave it listed twice and index-aligned with the keys. The
        ' optional list receives each name once.
        Dim boolSelect As Boolean = False
        Dim DrTB As DataRow
        DrTB = ZCPG_TableTB.Rows.Find(ZCPG_TBUID)
        If DrTB IsNot Nothing Then
            If ZCPG_TableNameList.Count = 0 Then
                ZCPG_TableNameList.Add(RTrim(CString(DrTB.Item("TBUName"), "")))
                If ZCPG_TblNameDistinct IsNot Nothing Then
                    ZCPG_TblNameDistinct.Add(Trim(CString(DrTB.Item("TBUName"), "")))
                End If
                boolSelect = True
            Else
                If ZCPG_TblNameDistinct IsNot Nothing Then
                    If Not ZCPG_TblNameDistinct.Contains(RTrim(CString(DrTB.Item("TBUName"), ""))) Then
                        ZCPG_TblNameDistinct.Add(RTrim(CString(DrTB.Item("TBUName"), "")))
                    End If
                End If

                ZCPG_TableNameList.Add(RTrim(CString(DrTB.Item("TBUName"), "")))
                boolSelect = True
            End If

        End If
        DrTB = Nothing
        Return boolSelect
    End Function
    Private Function CollectZCPGSYFTableNames(ByVal ZCPG_RSUID As Guid,
                                           ByRef ZCPG_SYF_TableNameList As ArrayList,
                                           ByVal ZCPG_TableRS As DataTable,
                                           Optional ByRef ZCPG_TblNameDistinct As ArrayList = Nothing) As Boolean
        Dim boolNameExists As Boolean
        ' Same rule as CollectZCPGTableNames, but it reads RSName from Receipts_Inf by its primary
        ' key and trims both sides of the name.
        Dim boolSelect As Boolean = False
        Dim DrRS As DataRow
        DrRS = ZCPG_TableRS.Rows.Find(ZCPG_RSUID)
        If DrRS IsNot Nothing Then
            If ZCPG_SYF_TableNameList.Count = 0 Then
                ZCPG_SYF_TableNameList.Add(Trim(CString(DrRS.Item("RSName"), "")))
                If ZCPG_TblNameDistinct IsNot Nothing Then
                    ZCPG_TblNameDistinct.Add(Trim(CString(DrRS.Item("RSName"), "")))
                End If
                boolSelect = True
            Else
                If ZCPG_TblNameDistinct IsNot Nothing Then
                    boolNameExists = False
                    For Each strNameInList As String In ZCPG_TblNameDistinct
                        ' Exit For stops at the first match, since one match is enough to mark the
                        ' name as present.
                        If strNameInList.Equals(Trim(CString(DrRS.Item("RSName"), ""))) Then boolNameExists = True : Exit For
                    Next
                    If Not boolNameExists Then
                        ZCPG_TblNameDistinct.Add(Trim(CString(DrRS.Item("RSName"), "")))
                    End If
                End If

                ZCPG_SYF_TableNameList.Add(Trim(CString(DrRS.Item("RSName"), "")))
                boolSelect = True
            End If

        End If
        DrRS = Nothing
        Return boolSelect
    End Function

    ''' <summary>
    ''' 函数目的：将底稿数据表中的数据导入到资产评估数据表中
    ''' </summary>
    ''' <param name="RelaGZTBUID"></param>
    ''' <param name="DGTargetTable">底稿数据表</param>
    ''' <param name="ZPGSourceTable">资产评估数据表</param>
    ''' <param name="RelaGZDG_FD"></param>
    ''' <param name="SampleID">关联的样本UID</param>
    ''' <returns>0 成功 1 异常</returns>
    ''' <remarks></remarks>
    Private Function BeginImportTable(ByVal RelaGZTBUID As Guid,
                                ByRef DGTargetTable As DataTable,
                                ByVal ZPGSourceTable As DataTable,
                                ByVal RelaGZDG_FD As DataTable,
                                ByVal GZDG_DI As DataTable,
                                ByVal ZCPG_FD As DataTable,
                                ByVal SampleID As Guid) As Integer


        ' Clears the target, builds a source-column to target-column map from the field mappings,
        ' then copies the sample's rows in RowNo order. It returns 0 even when nothing is copied.
        ' It returns 1 only when an exception occurs outside the per-cell Try.
        Dim arrRowGUID As ArrayList = Nothing
        Dim arrGZDGFIeldNo As ArrayList = Nothing
        Dim arrZCPGFIeldName As ArrayList = Nothing


        Dim DV_Search As DataView = Nothing


        Dim DrGZDG_DI As DataRow
        Dim DrZCPG_FD As DataRow
        Dim DrDataRow As DataRow
        Dim DrGZDG_FD_TB() As DataRow
        Dim DrGZDG_FD As DataRow

        Try
            Dim iRowAdd As Integer

            ' Walking from the last index down keeps earlier indexes valid. Deleting a row added
            ' since the last AcceptChanges removes it from the collection at once. Unchanged rows
            ' are only marked Deleted and leave when changes are accepted after saving.
            If ZPGSourceTable.Rows.Count > 0 Then
                For iRowAdd = ZPGSourceTable.Rows.Count - 1 To 0 Step -1
                    ZPGSourceTable.Rows(iRowAdd).Delete()
                Next
            End If

            ' An empty source still leaves the target cleared, so the project table ends up empty.
            If DGTargetTable.Rows.Count <= 0 Then Return 0

            arrRowGUID = New ArrayList
            arrGZDGFIeldNo = New ArrayList
            arrZCPGFIeldName = New ArrayList

            '根据 TB_GZDG_ZCPG.GZTBUID==FD_GZDG_ZCPG.GZTBUID 确定FIELD对应关系
            '根据底稿制度单元格和数据表制度及资产清单的关联关系建立关联
            DrGZDG_FD_TB = RelaGZDG_FD.Select(String.Format("{0}='{1}'", "GZTBUID", RelaGZTBUID.ToString))
            For Each DrGZDG_FD In DrGZDG_FD_TB
                ' Mappings with RelDirection 1 are skipped; every other value maps data into the
                ' project.
                If CInteger(DrGZDG_FD.Item("RelDirection"), 0) <> 1 Then
                    ' '底稿单元格映射底稿数据表列
                    DrGZDG_DI = GZDG_DI.Rows.Find(DrGZDG_FD.Item("GZDG_FLD"))
                    ' '资产清单对应数据列
                    DrZCPG_FD = ZCPG_FD.Rows.Find(DrGZDG_FD.Item("ZCPG_FLD"))
                    If DrGZDG_DI IsNot Nothing AndAlso
                        DrZCPG_FD IsNot Nothing Then


                        ' 将底稿列与资产清单列名称添加到数组
                        arrRowGUID.Add(DrGZDG_FD.Item("ROWGUID"))

                        ' Source columns are named by position: DINo 7 gives "FIELD7".
                        arrGZDGFIeldNo.Add("FIELD" & CInteger(DrGZDG_DI("DINo"), 0))
                        arrZCPGFIeldName.Add(RTrim(CString(DrZCPG_FD.Item("FDName"), "")))

                    End If
                End If
            Next
            DrGZDG_DI = Nothing
            DrZCPG_FD = Nothing
            DrGZDG_FD = Nothing
            DrGZDG_FD_TB = Nothing


            ' When no field mapping survives, no rows are added and the target stays cleared.
            If arrRowGUID.Count > 0 Then

                '遍历所有数据行

                DV_Search = New DataView(DGTargetTable)

                ' Only rows of the chosen sample are copied, sorted by RowNo.
                Dim strSql As String = String.Format("{0}='{1}'", "SampleID", SampleID)
                DV_Search.RowFilter = strSql
                DV_Search.Sort = "RowNo"

                For Each DRV_Item As DataRowView In DV_Search
                    DrDataRow = ZPGSourceTable.NewRow
                    ' Each copied row gets a fresh id, the source RowNo as COSRowNo, and the fixed
                    ' value 256 in COSDataSource.
                    DrDataRow.Item("COSRowID") = Guid.NewGuid
                    DrDataRow.Item("COSRowNo") = CInteger(DRV_Item.Row.Item("RowNo"), 0)
                    DrDataRow.Item("COSDataSource") = 256
                    For index As Integer = 0 To arrRowGUID.Count - 1
                        Try

                            '格式化数据
                            If CType(DRV_Item.Row.Item(arrGZDGFIeldNo(index)), Object).GetType Is GetType(Date) Then
                                DrDataRow.Item(arrZCPGFIeldName(index)) = CStr(DRV_Item.Row.Item(Trim(CStr(arrGZDGFIeldNo(index)))))
                            Else
                                DrDataRow.Item(arrZCPGFIeldName(index)) = DRV_Item.Row.Item(Trim(CStr(arrGZDGFIeldNo(index))))
                            End If

                        Catch ex As Exception
                        End Try
                    Next

                    ZPGSourceTable.Rows.Add(DrDataRow)
                    DrDataRow = Nothing
                Next

            End If

            Return 0
        Catch exp As Exception
            Return 1
        Finally
            If arrRowGUID IsNot Nothing Then arrRowGUID = Nothing
            If arrZCPGFIeldName IsNot Nothing Then arrZCPGFIeldName = Nothing
            If arrGZDGFIeldNo IsNot Nothing Then arrGZDGFIeldNo = Nothing
            If DV_Search IsNot Nothing Then DV_Search.Dispose() : DV_Search = Nothing

        End Try
    End Function
    ''' <summary>
    ''' 函数目的：将底稿收益法数据表中的数据导入到资产评估收益法数据表中
    ''' </summary>
    ''' <param name="RelaGZTBUID"></param>
    ''' <param name="DGTargetTable">底稿数据表</param>
    ''' <param name="drDT">底稿数据表制度行</param>
    ''' <param name="intChildTable">子表序号</param>
    ''' <param name="ZPGSourceTable">资产评估数据表</param>
    ''' <param name="RelaGZDG_FD"></param>
    ''' <param name="SampleID">关联的样本UID</param>
    ''' <returns>0 成功 1 异常</returns>
    ''' <remarks></remarks>
    Private Function BeginImportSYFTable(ByVal RelaGZTBUID As Guid,
                                ByRef DGTargetTable As DataTable,
                                     ByVal drDT As DataRow,
                                ByVal intChildTable As Integer,
                                ByVal ZPGSourceTable As DataTable,
                                ByVal RelaGZDG_FD As DataTable,
                                ByVal GZDG_DI As DataTable,
                                ByVal ZCPG_FD As DataTable,
                                ByVal SampleID As Guid) As Integer


        ' Follows BeginImportTable, but targets income columns by name, can expand one mapping
        ' into several year columns, filters source rows by child table, and renumbers rows.
        Dim arrRowGUID As ArrayList = Nothing
        Dim arrGZDGFIeldNo As ArrayList = Nothing
        Dim arrZCPGFIeldName As ArrayList = Nothing


        Dim DV_Search As DataView = Nothing


        Dim DrGZDG_DI As DataRow
        Dim DrZCPG_FD As DataRow
        Dim DrDataRow As DataRow
        Dim DrGZDG_FD_TB() As DataRow
        Dim DrGZDG_FD As DataRow

        Try
            Dim iRowAdd As Integer

            Dim strSql As String
            Dim strSqlDI As String
            If ZPGSourceTable.Rows.Count > 0 Then
                For iRowAdd = ZPGSourceTable.Rows.Count - 1 To 0 Step -1
                    ZPGSourceTable.Rows(iRowAdd).Delete()
                Next
            End If

            If DGTargetTable.Rows.Count <= 0 Then Return 0

            arrRowGUID = New ArrayList
            arrGZDGFIeldNo = New ArrayList
            arrZCPGFIeldName = New ArrayList

            '根据 TB_GZDG_ZCPG.GZTBUID==FD_GZDG_ZCPG_SYF.GZTBUID 确定FIELD对应关系
            '根据底稿制度单元格和数据表制度及资产清单的关联关系建立关联
            DrGZDG_FD_TB = RelaGZDG_FD.Select(String.Format("{0}='{1}'", "GZTBUID", RelaGZTBUID.ToString))
            Dim drsGZDG_DI() As DataRow
            For Each DrGZDG_FD In DrGZDG_FD_TB
                ' As in the cost import, only mappings whose RelDirection is not 1 are used.
                If CInteger(DrGZDG_FD.Item("RelDirection"), 0) <> 1 Then
                    ' '底稿单元格映射底稿数据表列
                    DrGZDG_DI = GZDG_DI.Rows.Find(DrGZDG_FD.Item("GZDG_FLD"))

                    If DrGZDG_DI IsNot Nothing Then
                        ' A field with a repeat number above zero stands for a whole group. Every
                        ' FieldInf_SY row sharing its DTUID, SYDIAnalyseOrForecast and
                        ' SYDIRepeatNo is mapped, each to a target column built from its own
                        ' SYDIRepeatFieldNo. A group with numbers 1, 2 and 3 yields three column
                        ' pairs.
                        If DrGZDG_DI("SYDIRepeatFieldNo") > 0 Then
                            strSqlDI = String.Format("{0} = '{1}' And {2} = {3} And {4} = {5}", "DTUID", DrGZDG_DI("DTUID"), "SYDIAnalyseOrForecast", DrGZDG_DI("SYDIAnalyseOrForecast"), "SYDIRepeatNo", DrGZDG_DI("SYDIRepeatNo"))
                            drsGZDG_DI = GZDG_DI.Select(strSqlDI)
                            For Each drGZ_DI As DataRow In drsGZDG_DI


                                ' 将底稿列与资产清单列名称添加到数组
                                arrRowGUID.Add(DrGZDG_FD.Item("ROWGUID"))
                                arrGZDGFIeldNo.Add("FIELD" & CInteger(drGZ_DI("SYDINo"), 0))
                                arrZCPGFIeldName.Add(String.Format("第{0}年", CInteger(drGZ_DI("SYDIRepeatFieldNo"), 0)))
                            Next
                        Else

                            ' 将底稿列与资产清单列名称添加到数组
                            arrRowGUID.Add(DrGZDG_FD.Item("ROWGUID"))

                            ' A field that does not repeat maps to the single fixed target column
                            ' "项目".
                            arrGZDGFIeldNo.Add("FIELD" & CInteger(DrGZDG_DI("SYDINo"), 0))
                            arrZCPGFIeldName.Add("项目")
                        End If

                    End If
                End If
            Next
            DrGZDG_DI = Nothing
            DrZCPG_FD = Nothing
            DrGZDG_FD = Nothing
            DrGZDG_FD_TB = Nothing


            If arrRowGUID.Count > 0 Then

                '遍历所有数据行

                DV_Search = New DataView(DGTargetTable)

                ' Child number 2 selects rows whose RowState is -2; child number 0 takes every row
                ' of the sample.
                If intChildTable > 0 Then
                    strSql = String.Format("{0}='{1}' And {2} = {3}", "SampleID", SampleID, "RowState", -intChildTable)
                Else


                    strSql = String.Format("{0}='{1}'", "SampleID", SampleID)
                End If

                ' A DTSpecial value of 1 overrides the child filter and always selects RowState 0.
                If drDT("DTSpecial") = 1 Then
                    strSql = String.Format("{0}='{1}' And {2} = {3}", "SampleID", SampleID, "RowState", 0)
                End If

                DV_Search.RowFilter = strSql
                DV_Search.Sort = "RowNo"

                ' RowNo is renumbered from 1 in sorted order instead of being copied, so source
                ' numbers 3, 5 and 9 become 1, 2 and 3.
                Dim intIndex As Integer = 1
                For Each DRV_Item As DataRowView In DV_Search
                    DrDataRow = ZPGSourceTable.NewRow
                    DrDataRow.Item("RowID") = Guid.NewGuid
                    DrDataRow.Item("RowNo") = intIndex
                    intIndex += 1
                    For index As Integer = 0 To arrRowGUID.Count - 1
                        Try

                            '格式化数据
                            If ZPGSourceTable.Columns.IndexOf(arrZCPGFIeldName(index)) >= 0 Then
                                If CType(DRV_Item.Row.Item(arrGZDGFIeldNo(index)), Object).GetType Is GetType(Date) Then
                                    DrDataRow.Item(arrZCPGFIeldName(index)) = CStr(DRV_Item.Row.Item(Trim(arrGZDGFIeldNo(index))))
                                Else
                                    DrDataRow.Item(arrZCPGFIeldName(index)) = DRV_Item.Row.Item(Trim(arrGZDGFIeldNo(index)))
                                End If

                            End If

                        Catch ex As Exception
                        End Try
                    Next

                    ZPGSourceTable.Rows.Add(DrDataRow)
                    DrDataRow = Nothing
                Next

            End If

            Return 0
        Catch exp As Exception
            Return 1
        Finally
            If arrRowGUID IsNot Nothing Then arrRowGUID = Nothing
            If arrZCPGFIeldName IsNot Nothing Then arrZCPGFIeldName = Nothing
            If arrGZDGFIeldNo IsNot Nothing Then arrGZDGFIeldNo = Nothing
            If DV_Search IsNot Nothing Then DV_Search.Dispose() : DV_Search = Nothing

        End Try
    End Function

End Module
