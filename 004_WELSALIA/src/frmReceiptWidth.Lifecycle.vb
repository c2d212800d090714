' Drives the lifecycle of an MDI child window that shows one receipt table, identified by m_TBUID,
' in the cfgTableData grid. On load it builds the toolbar and lays out the controls, then fills
' the grid according to m_intDataViewMode. It then indexes the table's in-table compute formulas
' into m_dtFormulaInf and registers external formulas into m_Formular. Deactivation and closing
' both go through PromptSaveCosData, and a Cancel answer stops the close. The Closed handler
' releases the form's DataTables.
Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Partial Public Class frmReceiptWidth
	Inherits FrmMdiChild

    '表格中的全局常量

    '系统中的表格在客户端中对应的表格

    ''客户端中表格的动态表
    ''客户端中表格的公式
    ''数据显示模式

    '是否需要强制关闭窗体，不管是否已存盘，有些窗体操作一定导致窗体关闭，不管怎样都需要强制关闭窗体

#Region "Windows 窗体设计器生成的代码"
#End Region

    Private Sub frmChild_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' m_bReLoad is True only while this load sequence runs and is cleared at its end;
        ' frmChild_Activated checks it before forcing the view back to mode 1.
        m_bReLoad = True

        '窗体Resize事件时需要调整窗口中凋控件的大小以适应窗体的大小
        '窗体的大部分菜单及按紐都是灰色
        FormInit()

        '设定数值区表头号
        If m_intTblType <> 1 Then SetSpecialRowID()

        '装载数据
        ShowDataForm()

        '装载表格信息
        LoadEIinf_Sub()

        ' m_dtFormulaInf is passed ByRef and replaced by a freshly built table, so any earlier
        ' index is dropped rather than appended to.
        CreateInTableFormula(m_dtFormulaInf)

        '收集窗体外部公式
        CollectExTableFormula()

        SetRedoUndoEnable()

        ' This overrides the RSName value that FormInit put into HeadName, so the title ends up as
        ' m_RecTBName.
        HeadName = m_RecTBName

        m_bReLoad = False
    End Sub

    ''' <summary>
    ''' Builds the FormulaReIndex table. The view keeps only the relations in Receipts_RelationInf
    ''' that belong to this table and are marked as row-area compute formulas. For each such
    ''' relation, every G_ReFormular row with the same RTUID becomes one index row holding the
    ''' relation id, the row id RWUID, the column RFFDNum, a fixed type 1 and the formula number
    ''' F_RENo. A relation with no formula rows adds nothing.
    ''' </summary>
    Private Sub CreateInTableFormula(ByRef dtFormulaTableInf As DataTable)
        dtFormulaTableInf = New DataTable("FormulaReIndex")
        With dtFormulaTableInf
            .Columns.Add("FIRTUID", GetType(Guid))
            .Columns.Add("FIRowID", GetType(Guid))
            .Columns.Add("FICol", GetType(Integer))
            .Columns.Add("FIType", GetType(Integer))
            .Columns.Add("FINo", GetType(Integer))
        End With
        Dim FDRows() As DataRow, FDRow As DataRow, FCRRow As DataRow, rV As DataRowView
        Dim RTUID, RWUID As Guid, RFFDNum As Integer
        Dim R As DataView = New DataView(G_DataSet.Tables("Receipts_RelationInf"))
        R.RowFilter = String.Format("{0}='{1}' AND {2} = {3} And {4} = {5}", _
        "RSUID", m_TBUID.ToString, "RTFormulaArea", EnumTFormulaArea.FOMULA_AREA_ROW, "RTFormulaUse", EnumTFormulaUse.FORMULA_COMPUTE)
        For Each rV In R
            RTUID = rV.Row("RTUID")
            FDRows = G_ReFormular.Select(String.Format("{0} = '{1}'", "RTUID", RTUID))
            If FDRows.Length > 0 Then
                For Each FDRow In FDRows
                    FCRRow = dtFormulaTableInf.NewRow
                    RWUID = FDRow.Item("RWUID")
                    RFFDNum = FDRow.Item("RFFDNum")
                    FCRRow.Item("FIRTUID") = RTUID
                    FCRRow.Item("FIRowID") = RWUID
                    FCRRow.Item("FICol") = RFFDNum
                    FCRRow.Item("FIType") = 1
                    FCRRow.Item("FINo") = CInteger(FDRow.Item("F_RENo"), 0)
                    dtFormulaTableInf.Rows.Add(FCRRow)
                Next
            End If
            FCRRow = Nothing
            FDRow = Nothing
            FDRows = Nothing
        Next
        rV = Nothing
        R.Dispose()
        R = Nothing
    End Sub
    ''' <summary>
    ''' Passes the RTUID of every G_ReFormular row that belongs to this table and has REState 2 to
    ''' AddtoFormular, which fills m_Formular; rows in any other state are ignored.
    ''' </summary>
    Private Sub CollectExTableFormula()
        Dim rV As DataRowView, R As DataView = New DataView(G_ReFormular)
        R.RowFilter = String.Format("{0} = '{1}' And {2} = {3}", "RSUID", m_TBUID, "REState", 2)
        For Each rV In R
            AddtoFormular(rV.Row.Item("RTUID"), m_Formular)
        Next
        rV = Nothing
        R.Dispose()
        R = Nothing

    End Sub
    ''' <summary>
    ''' Mode 1 clears the filter and sort strings and, for type 1 tables, shows the editing buttons
    ''' and hides button 9; it then rebuilds the header and refills the grid for every table type.
    ''' Mode 2 switches type 1 tables to the analysis button set and refills them, but leaves other
    ''' table types untouched. Any other mode does nothing except disable sorting.
    ''' </summary>
    Private Sub ShowDataForm()
        Select Case m_intDataViewMode
            Case 1 '原始台帐
                m_strFilter = "" : m_strSort = ""
                If m_intTblType = 1 Then
                    SetBtnVisible(9, False)
                    SetBtnVisible(4, True)
                    SetBtnVisible(1, True)
                    SetBtnVisible(7, True)
                    SetBtnVisible(8, True)
                    SetBtnVisible(3, True)
                    SetBtnVisible(5, True)
                    SetBtnVisible(10, True)
                    cfgTableData.AllowAddNew = False
                    cfgTableData.AllowEditing = True
                End If
                InitTblHead()
                FillcfgTableData_Sub()
            Case 2 '原始台帐分析
                If m_intTblType = 1 Then
                    SetBtnVisible(9, True)
                    SetBtnVisible(1, False)
                    SetBtnVisible(3, False)
                    SetBtnVisible(7, False)
                    SetBtnVisible(8, False)
                    SetBtnVisible(4, False)
                    SetBtnVisible(10, False)
                    InitTblHead()
                    FillcfgTableData_Sub()
                End If
        End Select
        ' Sorting is switched off in every mode after the refill, so column-header clicks cannot
        ' reorder the rows.
        cfgTableData.AllowSorting = AllowSortingEnum.None
    End Sub
    ''' <summary>
    ''' Adds the edit, report and export toolbar buttons, then lays out the controls according to
    ''' m_intTblType. If m_TBUID has no row in Receipts_Inf the method exits early, skipping the
    ''' type-specific layout, the HeadName assignment and AddFlexCellType.
    ''' </summary>
    Private Sub FormInit()
        '工具栏初始化
        AddMenuBtn("编辑", True, 1)
        AddMenuBtn("报表", True, 3)
        AddMenuBtn("导出", False, 5)
        PanelData.Visible = True : PanelAnalysis.Visible = False
        Dim R As DataRow = G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID)
        If R Is Nothing Then Exit Sub
        If m_intTblType = 1 Then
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
            cfgTableData.AllowSorting = AllowSortingEnum.None
            cfgDataTotal.Visible = True
            cfgDataTotal.BringToFront()
            cfgDataTotal.ScrollBars = ScrollBars.None
            ' The data grid is cut off where the totals grid begins, so the totals grid stays
            ' visible below it.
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
            ' Type 3 tables also forbid row deletion and hide the child-row buttons; the other
            ' non-type-1 tables show those buttons.
            If m_intTblType = 3 Then
                cfgTableData.AllowDelete = False
                C1cmdAddChildRow.Visible = False
                C1cmdDelChildRow.Visible = False
            Else
                C1cmdAddChildRow.Visible = True
                C1cmdDelChildRow.Visible = True
            End If
            cfgTableData.AllowAddNew = False
            cfgTableData.AllowSorting = AllowSortingEnum.None
            cfgDataTotal.Height = 0
            cfgDataTotal.Visible = False
            ' With the totals grid hidden and given zero height, the data grid fills the panel.
            cfgTableData.Dock = DockStyle.Fill
        End If
        HeadName = RTrim(CString(R.Item("RSName"), ""))

        '添加单元格属性
        AddFlexCellType()

    End Sub

    Private Sub frmChild_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Dim F As frmMain = ParentForm
        With F
            ' A current column below 2 is moved to column 2, or to the last column when there are
            ' at most two; for example, with 2 columns it becomes 1.
            If cfgTableData.Col < 2 Then cfgTableData.Col = IIf(cfgTableData.Cols.Count > 2, 2, cfgTableData.Cols.Count - 1)
        End With
        ' A pending reload forces the raw-ledger view (mode 1) and redraws it before the parent's
        ' find state is refreshed.
        If m_bReLoad Then
            m_intDataViewMode = 1
            ShowDataForm()
        End If
        F.SetActiveFind()

    End Sub

    ''' <summary>
    ''' Deactivation calls PromptSaveCosData with 1 as its second argument, where closing uses 0;
    ''' the user's answer is not used here.
    ''' </summary>
    Private Sub FrmDataChild_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate
        Dim msgResult As MsgBoxResult
        '失去焦点时需要保存并且\审核\锁定状态
        PromptSaveCosData(msgResult, 1)
    End Sub

    Private Sub frmChild_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        '窗体调整时需要调整窗体和窗体中的控件的大小
        AdjustCtrolsPosSize()
    End Sub
    Private Sub PanelData_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PanelData.Resize
        AdjustCtrolsPosSize()
    End Sub
    ''' <summary>
    ''' Below 350 pixels of form width, only the filler box is kept, at the form width less 80, and
    ''' the evaluator and fill-date controls are hidden. Otherwise the filler width is the gap
    ''' between txtFillPerson and lblEvaPerson less 15, falling back to 60 when that is not
    ''' positive. For example, a 200 gap gives 185, and the evaluator box copies the filler width.
    ''' </summary>
    Private Sub AdjustCtrolsPosSize()
        '编制人,时期,类型,标题等标签
        Dim intLeft, intWidth, intTop As Integer
        intLeft = lblEvaPerson.Location.X
        intWidth = intLeft - txtFillPerson.Location.X

        '报表区域
        intTop = cfgDataTotal.Location.Y
        If Me.Width < 350 Then
            txtFillPerson.Width = Me.Width - 80
            txtEvaPerson.Width = 0 : lblEvaPerson.Visible = False
            lblFillDate.Visible = False : dtpFillDate.Visible = False
        Else
            lblEvaPerson.Visible = True : lblFillDate.Visible = True
            dtpFillDate.Visible = True
            txtFillPerson.Width = IIf(intWidth - 15 > 0, intWidth - 15, 60)
            txtEvaPerson.Width = txtFillPerson.Width
        End If
        ' The data grid's height equals the totals grid's top Y, or 0 when that value is not
        ' positive.
        If intTop <= 0 Then
            cfgTableData.Height = 0
        Else
            cfgTableData.Height = IIf(intTop > 0, intTop, 75)
        End If

    End Sub

    ''' <summary>
    ''' Notifies the parent frmMain first, then disposes each of the three form-level DataTables
    ''' that still exists and clears its field.
    ''' </summary>
    Private Sub frmChild_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        Dim F As frmMain = ParentForm
        F.OneChildFormClosed()

        If m_dtTable IsNot Nothing Then
            m_dtTable.Dispose()
            m_dtTable = Nothing
        End If

        If m_dtFormulaInf IsNot Nothing Then
            m_dtFormulaInf.Dispose()
            m_dtFormulaInf = Nothing
        End If

        If m_dtAnalysis IsNot Nothing Then
            m_dtAnalysis.Dispose()
            m_dtAnalysis = Nothing
        End If
    End Sub

    Private Sub frmChild_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim msgResult As MsgBoxResult

        ''-----MODIEND 处理第一行不能操作的问题
        Dim C1 As CellRange
        ' The current selection is saved, the selection is moved to cell 0,0, and the saved range
        ' is then selected again before the form closes.
        C1 = cfgTableData.Selection
        cfgTableData.Select(0, 0, 0, 0, False)
        cfgTableData.Select(C1, True)
        ''结束
        '没有填制日期，表示没有填报数据,将表头还原
        Dim EIRow As DataRow = G_DataSet.Tables("INF_EvaluateInf").Rows.Find(Me.Tag)
        If Not EIRow Is Nothing Then
            If EIRow.Item("EITableFillDate") IsNot DBNull.Value Then
                Dim FillDate As Date = CDate(EIRow.Item("EITableFillDate"))
                If Trim(CString(EIRow.Item("EITableFiller"), "")) = m_objOriginEIinf(0) And Trim(CString(EIRow.Item("EIEvaluater"), "")) = m_objOriginEIinf(1) And FillDate.Equals(m_objOriginEIinf(2)) Then
                    EIRow.RejectChanges()
                End If
            End If
        End If
        PromptSaveCosData(msgResult, 0)
        ' Yes lets the close go ahead, No sets m_blnMustClose and lets it go ahead, and Cancel
        ' keeps the form open.
        Select Case msgResult
            Case MsgBoxResult.Yes
            Case MsgBoxResult.No
                m_blnMustClose = True
            Case MsgBoxResult.Cancel
                eventArgs.Cancel = True
        End Select
    End Sub
    ''' <summary>
    ''' Runs only for tables whose TableInf row has a TBLevel that is not above 0. It scans grid
    ''' column 2 of every row from 1 onward and stores the index of the row containing each marker
    ''' text in m_intRowZCZJ, m_intRowFZZJ or m_intRowJZC. A later match overwrites an earlier one,
    ''' and a marker that is never found leaves its field unchanged.
    ''' </summary>
    Private Sub CheckPH()
        Dim R As DataRow = G_DataSet.Tables("TableInf").Rows.Find(m_TBUID)

        If R Is Nothing Then Exit Sub

        If CInteger((R.Item("TBLevel")), 0) > 0 Then Exit Sub '取消检查主次表的总计行关系，行数检查已经通过公式处理
        Dim sTmp As String
        For I As Integer = 1 To cfgTableData.Rows.Count - 1
            sTmp = Trim(CString(cfgTableData.Item(I, 2), ""))
            If sTmp.IndexOf(TEXT_ZCZJ) > -1 Then m_intRowZCZJ = I
            If sTmp.IndexOf(TEXT_FZZJ) > -1 Then m_intRowFZZJ = I
            If sTmp.IndexOf(TEXT_JZC) > -1 Then m_intRowJZC = I
        Next
    End Sub
End Class
