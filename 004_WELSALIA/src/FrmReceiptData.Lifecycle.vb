' Runs the lifecycle of a receipt data child form, sharing form fields such as m_TBUID,
' m_intTblType and m_intDataViewMode across its handlers. Load adds the menu buttons, fills the
' grid, builds an in-table formula index and collects cross-table formula cells; ShowDataForm
' later shows or hides those buttons by the same numbers. Table type 1 gets a totals grid under
' the main grid and filter, sort and all-data buttons, while other types fill the panel and hide
' row editing commands. Activation re-shows the report view while m_bReLoad is set, and
' deactivation and closing ask whether to save. Closed disposes the form's DataTables.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports C1.Win.c1command
Imports WELSALIA.basCommon.TableField


Partial Public Class FrmReceiptData
    Inherits FrmMdiChild


    ' 资产负债表上的主要指标

    Private m_intDataViewMode As Object     ' 表数据查看方式:1-查看报表;2-查看原始值.

    Private Sub frmChild_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_bReLoad = True
        FormInit()
        ' Only tables whose type is not 1 have their row order codes turned into row IDs, and this
        ' happens before ShowDataForm fills the grid.
        If m_intTblType <> 1 Then
            SetSpecialRowID()       ' 将表的行顺序码转换为行ID
        End If
        ShowDataForm()
        LoadEIinf_Sub()
        ' Passed ByRef, so m_dtFormulaInf is replaced by the new index table; frmChild_Closed
        ' disposes it.
        CreateInTableFormula(m_dtFormulaInf)
        CollectExTableFormula()
        SetRedoUndoEnable()
        Me.HeadName = m_RecTBName
        m_bReLoad = False
    End Sub

    ''' <summary>
    ''' 创建一个计算公式影响信息表，表内单元之间影响.
    ''' </summary>
    Private Sub CreateInTableFormula(ByRef dtFormulaTableInf As DataTable)
        ' Each index row links a formula-bearing indicator (FIRTUID) to one cell it references,
        ' given as a row GUID plus a column number.
        dtFormulaTableInf = New DataTable("FormulaReIndex")
        With dtFormulaTableInf
            '*************************************************************
            '公式索引表结构定义
            ' -FIRTUID    :该公式定义所在的主键【被影响主键】
            ' -FIRowID  :公式所引用的行主键【主动影响】
            ' -FICol   :公式所引用的列
            ' -FIType  :1-引用同表其他单元；2-引用帐外表数据
            '*************************************************************
            .Columns.Add("FIRTUID", GetType(Guid))
            .Columns.Add("FIRowID", GetType(Guid))
            .Columns.Add("FICol", GetType(Integer))
            .Columns.Add("FIType", GetType(Integer))    ' 单元计算公式的引用类型, 引用类型不同，存放的内容不同. 1-引用同表其他单元,存行顺序号; 2-引用帐外表数据
            .Columns.Add("FINo", GetType(Integer))      ' RENo值： 仅用于查找后缀
        End With

        Dim dr As DataRow
        Dim drs() As DataRow
        Dim dfi As DataRow
        Dim drvFR As DataRowView
        Dim dvFR As DataView
        Dim guidRWUID As Guid
        Dim guidRTUID As Guid
        Dim intFDNum As Integer
        dvFR = New DataView(G_DataSet.Tables("Receipts_RelationInf"))
        With dvFR
            ' Selects only this table's indicators whose RTFormulaArea and RTFormulaUse are both
            ' 1; all other indicators get no index rows.
            .RowFilter = String.Format("{0}='{1}' AND {2} = {3} And {4} = {5}", "RSUID", m_TBUID.ToString, "RTFormulaArea", 1, "RTFormulaUse", 1)
            For Each drvFR In dvFR
                ' 循环处理当前表内的每一个指标
                guidRTUID = CType(drvFR.Row("RTUID"), Guid)        ' 指标UID
                drs = G_ReFormular.Select(String.Format("{0} = '{1}'", "RTUID", guidRTUID))
                ' One index row per matching G_ReFormular row, all with FIType 1. For example, an
                ' indicator with three formula rows adds three rows sharing its FIRTUID; with no
                ' match it adds none.
                If drs.Length > 0 Then
                    For Each dr In drs
                        ' 生成影响信息
                        dfi = dtFormulaTableInf.NewRow()
                        dfi("FIRTUID") = guidRTUID ' 表主键
                        guidRWUID = CType(dr.Item("RWUID"), Guid)  ' 受影响行主键
                        intFDNum = CInt(dr.Item("RFFDNum"))
                        dfi("FIRowID") = guidRWUID   ' 存放被引用行的ROWID
                        dfi("FICol") = intFDNum     ' 存放被引用行的列码
                        dfi("FIType") = 1           ' 1-引用同表其他单元,存行顺序号; 2-引用帐外表数据
                        dfi("FINo") = CInteger(dr.Item("F_RENo"), 0)
                        dtFormulaTableInf.Rows.Add(dfi)
                    Next
                End If
                dfi = Nothing
                dr = Nothing
                drs = Nothing
            Next
            drvFR = Nothing
        End With
        dvFR.Dispose()
        dvFR = Nothing
    End Sub

    ''' <summary>
    ''' 获取表间函数的引用单元
    ''' </summary>
    Private Sub CollectExTableFormula()
        Dim drv As DataRowView
        Dim dv As New DataView(G_ReFormular)
        With dv
            ' Only formula rows of this table with REState 2 are passed on. An RTUID that appears
            ' in several such rows is passed once per row, and m_Formular gathers the results.
            .RowFilter = String.Format("{0} = '{1}' And {2} = {3}", "RSUID", m_TBUID, "REState", 2)
            For Each drv In dv
                basCalculate.AddtoFormular(CType(drv("RTUID"), Guid), m_Formular)
            Next
        End With
        drv = Nothing
        dv.Dispose()
        dv = Nothing
    End Sub

    ''' <summary>
    ''' 显示表单
    ''' </summary>
    Private Sub ShowDataForm()
        ' m_intDataViewMode is an Object, so a value other than 1 or 2, such as an unset field,
        ' matches no case; only the sorting switch-off at the end runs.
        Select Case m_intDataViewMode
            Case 1      '查看报表
                ' Report mode clears the filter and sort strings. It rebuilds the header and
                ' refills the grid for every table type, but changes buttons only for type 1.
                m_strFilter = ""
                m_strSort = ""
                If m_intTblType = 1 Then ' 如果是盈余红透表
                    SetBtnVisible(9, False)     ' 全部数据
                    SetBtnVisible(4, True)      ' 筛选
                    SetBtnVisible(1, True)      ' 编辑
                    SetBtnVisible(7, True)
                    SetBtnVisible(8, True)
                    SetBtnVisible(3, True)      ' 报表
                    SetBtnVisible(5, True)      ' 导出
                    SetBtnVisible(10, True)     ' 排序
                    cfgTableData.AllowAddNew = False
                    cfgTableData.AllowEditing = True
                End If
                InitTblHead()           ' 初始化表头部，主要作用是获取各数据列的标识: 原始值列，是否锁定
                FillcfgTableData_Sub()
            Case 2 ' 查看原始值
                ' Original-value mode refills the grid only for type 1 tables; for other types the
                ' grid keeps what it showed before.
                If m_intTblType = 1 Then ' 如果是盈余红透表
                    SetBtnVisible(9, True)      ' 全部数据
                    SetBtnVisible(1, False)     ' 编辑
                    SetBtnVisible(3, False)     ' 报表
                    SetBtnVisible(7, False)
                    SetBtnVisible(8, False)
                    SetBtnVisible(4, False)     ' 筛选
                    SetBtnVisible(10, False)    ' 排序
                    InitTblHead()
                    FillcfgTableData_Sub()
                End If
        End Select
        ' Sorting stays off on every path, so rows keep the order FillcfgTableData_Sub gave them.
        cfgTableData.AllowSorting = AllowSortingEnum.None
    End Sub

    Private Sub FormInit()
        '有的是子表，需要特殊处理
        AddMenuBtn("编辑", True, 1)
        AddMenuBtn("报表", True, 3)
        AddMenuBtn("导出", False, 5)

        PanelData.Visible = True
        PanelAnalysis.Visible = False
        Dim dr As DataRow = G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID)
        If dr Is Nothing Then
            Exit Sub
        End If
        If m_intTblType = 1 Then        ' 如果是盈余红透表，不允许添加行
            AddMenuBtn("筛选", False, 4)
            AddMenuBtn("排序", False, 10)
            AddMenuBtn("全部数据", False, 9)

            C1cmdFind.Visible = True
            C1cmdReplace.Visible = True
            C1Split1.Visible = True
            C1Add.Visible = True
            C1cmdDelRow.Visible = True
            C1cmdAddChildRow.Visible = False
            C1cmdDelChildRow.Visible = False

            cfgTableData.AllowAddNew = False
            cfgTableData.AllowSorting = AllowSortingEnum.None     ' 该行对用户不可见
            cfgDataTotal.Visible = True ' 显示汇总行
            cfgDataTotal.BringToFront()
            cfgDataTotal.ScrollBars = ScrollBars.None

            ' 调整表格顶部
            cfgTableData.Height = cfgDataTotal.Location.Y
        Else
            C1cmdFind.Visible = True
            C1cmdReplace.Visible = False
            C1Split1.Visible = False
            C1Add.Visible = False
            C1cmdDelRow.Visible = False
            cmdReCalcCol.Visible = False

            C1cmdUndo.Enabled = False
            C1cmdRedo.Enabled = False
            C1cmdCopy.Enabled = True
            C1cmdCut.Enabled = False
            C1cmdPaste.Enabled = False

            SetBtnVisible(1, False)

            ' Type 3 tables also forbid row deletion and hide the child-row commands; other
            ' non-type-1 tables show them.
            If m_intTblType = 3 Then
                cfgTableData.AllowDelete = False
                C1cmdAddChildRow.Visible = False
                C1cmdDelChildRow.Visible = False
            Else
                C1cmdAddChildRow.Visible = True
                C1cmdDelChildRow.Visible = True
            End If

            cfgTableData.AllowAddNew = False

            cfgTableData.AllowSorting = AllowSortingEnum.None     ' 该行对用户不可见
            ' With the totals grid at zero height, AdjustCtrolsPosSize reads its top to size the
            ' main grid.
            cfgDataTotal.Height = 0 ' 不显示汇总行
            cfgDataTotal.Visible = False

            cfgTableData.Dock = DockStyle.Fill
        End If
        Me.HeadName = RTrim(CString(dr("RSName"), ""))
        AddFlexCellType()
    End Sub

    Private Sub frmChild_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Dim frmMain As frmMain = CType(Me.ParentForm, WELSALIA.frmMain)
        With frmMain
            ' Keeps the cursor off columns 0 and 1. With more than two columns it moves to column
            ' 2; with exactly two it moves to column 1, the last index.
            If cfgTableData.Col < 2 Then      ' 避免激活时选中NO列
                cfgTableData.Col = CInt(IIf(cfgTableData.Cols.Count > 2, 2, cfgTableData.Cols.Count - 1))
            End If
        End With

        If m_bReLoad Then
            m_intDataViewMode = 1
            ShowDataForm()
        End If

        frmMain.SetActiveFind()
    End Sub

    Private Sub FrmDataChild_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        Dim ret As MsgBoxResult
        ' Uses mode 1 and ignores the answer, unlike frmChild_Closing, which uses mode 0 and acts
        ' on the result.
        PromptSaveCosData(ret, 1)
    End Sub

    Private Sub frmChild_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        AdjustCtrolsPosSize()
    End Sub

    Private Sub PanelData_Resize(sender As Object, e As EventArgs) Handles PanelData.Resize   ' 代码的panel调整.
        AdjustCtrolsPosSize()
    End Sub

    Private Sub AdjustCtrolsPosSize()
        Dim x As Integer
        Dim y As Integer
        ' x is the horizontal gap from the filler text box to the evaluator label and sets the
        ' text box widths.
        x = lblEvaPerson.Location.X - txtFillPerson.Location.X
        y = cfgDataTotal.Location.Y

        ' Below 350 pixels only the filler box stays visible, sized to Width - 80. Otherwise a gap
        ' of 100 gives widths of 85, and a gap of 10 falls back to 60.
        If Me.Width < 350 Then
            txtFillPerson.Width = Me.Width - 80
            txtEvaPerson.Width = 0
            lblEvaPerson.Visible = False
            lblFillDate.Visible = False
            dtpFillDate.Visible = False
        Else
            ' 调整Panel中几个控件的大小
            lblEvaPerson.Visible = True
            lblFillDate.Visible = True
            dtpFillDate.Visible = True
            txtFillPerson.Width = CInt(IIf(x - 15 > 0, x - 15, 60))
            txtEvaPerson.Width = txtFillPerson.Width
        End If
        ' The grid's height tracks the top of the totals grid; a top at or above zero height
        ' collapses the grid.
        If y <= 0 Then  '说明表被隐藏
            cfgTableData.Height = 0
        Else
            cfgTableData.Height = CInt(IIf(y > 0, y, 75))
        End If
    End Sub

    Private Sub frmChild_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Dim frmMain As frmMain = CType(Me.ParentForm, WELSALIA.frmMain)
        ' The parent form is notified first, and then each table is disposed and set to Nothing so
        ' later checks see it as released.
        frmMain.OneChildFormClosed()
        If Not m_dtTable Is Nothing Then
            m_dtTable.Dispose()
            m_dtTable = Nothing
        End If
        If Not m_dtFormulaInf Is Nothing Then
            m_dtFormulaInf.Dispose()
            m_dtFormulaInf = Nothing
        End If
        If Not m_dtAnalysis Is Nothing Then
            m_dtAnalysis.Dispose()
            m_dtAnalysis = Nothing
        End If
    End Sub

    Private Sub frmChild_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim dt As DateTime
        Dim dr As DataRow
        Dim Range As CellRange
        Dim Ret As MsgBoxResult
        ' 窗体关闭时，如果表数据未保存，则提示是否保存
        ' 保存退回到调用处，不保存则清除该表对应的原始值
        Range = cfgTableData.Selection			'保存一次，以防关闭窗体时出错
        cfgTableData.Select(0, 0, 0, 0, False)
        cfgTableData.Select(Range, True)
        ' The evaluation info row is found by the form's Tag. If filler, evaluator and fill date
        ' still equal the values kept in m_objOriginEIinf, its pending changes are rejected so an
        ' unchanged row does not count as edited. Rows with a null fill date keep their changes.
        dr = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Me.Tag)
        If Not dr Is Nothing Then
            If Convert.IsDBNull(dr("EITableFillDate")) = False Then
                dt = CDate(dr("EITableFillDate"))
                If (Trim(CString(dr("EITableFiller"), "")) = m_objOriginEIinf(0)) And (Trim(CString(dr("EIEvaluater"), "")) = m_objOriginEIinf(1)) And dt.Equals(m_objOriginEIinf(2)) Then
                    dr.RejectChanges()
                End If
            End If
        End If
        PromptSaveCosData(Ret, 0)
        ' Yes lets the close go on, No marks the form as one that must close, and Cancel stops the
        ' close.
        Select Case Ret
            Case MsgBoxResult.Yes

            Case MsgBoxResult.No
                m_blnMustClose = True
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub

    Private Sub CheckPH()
        Dim val As String
        Dim i As Integer
        Dim dr As DataRow
        dr = G_DataSet.Tables("TableInf").Rows.Find(m_TBUID)
        If dr Is Nothing Then
            Exit Sub
        End If
        ' Only tables whose TBLevel is not above zero are scanned.
        If CInteger(dr("TBLevel"), 0) > 0 Then
            Exit Sub
        End If
        ' Row 0 is skipped and column 2 of each data row is searched. When a text appears in
        ' several rows the last one wins, and a text found nowhere leaves its row field unchanged.
        For i = 1 To cfgTableData.Rows.Count - 1
            val = Trim(CString(cfgTableData(i, 2), ""))
            If val.IndexOf(TEXT_ZCZJ) > -1 Then
                m_intRowZCZJ = i
            End If
            If val.IndexOf(TEXT_FZZJ) > -1 Then
                m_intRowFZZJ = i
            End If
            If val.IndexOf(TEXT_JZC) > -1 Then
                m_intRowJZC = i
            End If
        Next
    End Sub

End Class
