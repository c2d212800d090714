Public Class frmTrial_Market
    Inherits FrmMdiChild
    ' 标签页
    Private Const TABTAG_MAR_CALCDATA = 1               ' 主标签页标识-计算表
    ''' <summary>
    ''' Tab tags are passed only to SetActiveTab; ActiveSelTab selects its panels with the separate
    ''' literal values 6 (settings) and 7 (calculation).
    ''' </summary>
    Private Const TABTAG_MAR_SETTING = 2                ' 主标签页标识-设置

    ' 按钮标识
    Private Const BTN_ADDOBJ = 3                        ' 按钮标识-添加评估对象
    ''' <summary>
    ''' Button identifiers, BTN_ADDOBJ above included, are registered through AddMenuBtn, toggled
    ''' through SetBtnVisible and come back as intClick in frmTrial_Market_Button_Click, so each
    ''' value must stay unique.
    ''' </summary>
    Private Const BTN_DELOBJ = 5                        ' 按钮标识-删除评估对象
    Private Const BTN_SHOWCALDATA = 6                   ' 按钮标识-显示计算表
    Private Const BTN_RETSET = 7                        ' 按钮标识-返回设置
    Private Const BTN_ELEMENTSET = 8                    ' 按钮标识-因素设定
    Private Const BTN_HELP = 9                          ' 按钮标识-帮助
    Private Const BTN_EDIT_ELEMENTS = 11                ' 按钮标识-编辑因素
    Private Const BTN_EDIT_REFERS = 12                  ' 按钮标识-编辑参照物
    Private Const BTN_SPECIESSET = 13                   ' 按钮标识-特性设定

    ' 特性列表网格定义
    Private Const FLEXGRID_COLUMN_MSUID = 0             ' 特性列表网格索引-特性标识
    ''' <summary>
    ''' Species grid: column 0 holds the species GUID with zero width, except in row 1, where it
    ''' holds the SHOWALL_OBJECT text that marks the "all species" row.
    ''' </summary>
    Private Const FLEXGRID_COLUMN_MSNAME = 1            ' 特性列表网格索引-特性名称
    ' 对象列表网格定义
    Private Const FLEXGRID_COLUMN_MOUID = 0             ' 对象列表网格索引-评估对象标识
    ''' <summary>
    ''' Object grid: the hidden column 0 holds each object's MOUID GUID, which ShowCalcData, DelObj
    ''' and EditObjElements read to find the object row.
    ''' </summary>
    Private Const FLEXGRID_COLUMN_MOROWNO = 1           ' 对象列表网格索引-序号
    Private Const FLEXGRID_COLUMN_MONAME = 2            ' 对象列表网格索引-评估对象名称
    Private Const FLEXGRID_COLUMN_MODESCRIBE = 3        ' 对象列表网格索引-评估对象说明
    Private Const FLEXGRID_COLUMN_MOUNITPRICE = 4       ' 对象列表网格索引-评估单价
    Private Const FLEXGRID_COLUMN_MOACCOUNT = 5         ' 对象列表网格索引-评估对象数量
    Private Const FLEXGRID_COLUMN_MOEVAPRICE = 6        ' 对象列表网格索引-评估价值
    ' 试算计算网格定义
    Private Const FLEXGRID_COLUMN_SJCAL_ROWUID = 0      ' 试算计算表网格索引-行唯一标识
    ''' <summary>
    ''' Calculation grid: columns 0 to 4 carry row metadata and the row caption, and every column
    ''' from index 5 on matches the SJ_ table column with the same index, one column per comparable.
    ''' </summary>
    Private Const FLEXGRID_COLUMN_SJCAL_ROWTYPE = 1     ' 试算计算表网格索引-行类型
    Private Const FLEXGRID_COLUMN_SJCAL_MEUID = 2       ' 试算计算表网格索引-因素标识
    Private Const FLEXGRID_COLUMN_SJCAL_ROWNO = 3       ' 试算计算表网格索引-序号
    Private Const FLEXGRID_COLUMN_SJCAL_HEADNAME = 4    ' 试算计算表网格索引-因素或基准位名称

    ' 相关消息

    Private Const USW_MSNM_IS_NULL = "特性名称不能为空！或需要先输入特性名称！"
    ''' <summary>
    ''' Validation and confirmation texts shown through MsgBox; the duplicate-name text is also used
    ''' after Grid_EditTbl clears or restores the offending cell.
    ''' </summary>
    Private Const USW_MSNM_IS_INVALID = "特性名称中含有非法字符！"
    Private Const USW_MSNM_HAS_EXISTED = "特性名称已经存在！请更改特性名称！"
    Private Const USW_MSNM_IS_TOO_LONG = "您复制的特性名称已经过长！"
    Private Const USW_MSNM_CONFIRMTODEL = "确定要删除选择的特性吗？注意：如果删除该特性，相应的评估对象及其试算数据表也将被删除！"

    Private Const USW_MOINF_NEEDTOSEL_ONEOBJECT = "请先选择一个评估对象！"
    Private Const USW_MOINF_CONFIRMTODEL_OBJECT = "确定要删除该评估对象的评估预测计算表吗？"

    Private Const USW_MOCALDATA_CANNOTFINDTABLE = "找不到指定数据表！"

    Private Const USW_CALC_TOTBALANCE_IS_OUTOFRANGE = "各参照物的权重之和已超过 1，请重新设定该权重！"

    Private Const SHOWALL_OBJECT = "全部特性"

    ''' <summary>
    ''' "#,##0.00" shows 1234567.891 as "1,234,567.89"; "###0.#" below shows 12.34 as "12.3", so
    ''' quantities keep at most one decimal place.
    ''' </summary>
    Private Const NUMBER_FORMAT_EVAPRICE = "#,##0.00"           ' 数值显示格式-单价，总价
    Private Const NUMBER_FORMAT_COUNTSIZE = "###0.#"            ' 数值显示格式-数量或面积

    ''' <summary>
    ''' Project data set: MAR_Objects, MAR_Objects_Elements and each SJ_&lt;object name&gt; table
    ''' that AddSJCalTable has loaded; SaveData writes only this data set, and its HasChanges drives
    ''' every save prompt.
    ''' </summary>
    Private m_dsSJ_PrjInf As DataSet                            ' 全局数据集-工程信息
    ''' <summary>
    ''' System data set with MAR_Species, MAR_Elements, MAR_SubElements and MAR_Species_Elements;
    ''' Grid_EditTbl changes MAR_Species here, and the settings dialogs receive this object to work
    ''' on.
    ''' </summary>
    Private m_dsSJ_SysInf As DataSet                            ' 全局数据集-系统信息
    ''' <summary>
    ''' Values used by the code: 0 for a normal user edit, 1 to make cfgSJ_CalcData_CellChanged
    ''' return at once (loading and programmatic writes), 3 for a cell cleared by the Delete key.
    ''' </summary>
    Private m_intCellChangeCause As Integer                     ' 网格改变原因
    ''' <summary>
    ''' The object name without the "SJ_" prefix; StoreFlexGridEdit and BeginEvaluateCalc prepend
    ''' the prefix to find the table, and StoreCalResult matches it against MOName.
    ''' </summary>
    Private m_strCurrentSJDataTblNm As String                   ' 当前处理的试算数据表名称
    ''' <summary>
    ''' Column count of the loaded SJ_ table, set by ShowTblCalcData; the balance-row check in
    ''' cfgSJ_CalcData_CellChanged sums the grid from column 5 up to this count minus one.
    ''' </summary>
    Private m_intSJCalDataColsCnt As Integer                    ' 试算表计算列数


    ''' -------------------------------------------------
    ''' FUNCTION NAME:	frmTrial_Market_Load
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub frmTrial_Market_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loads project tables first and system tables second; only when both loads return 0 does
        ' the settings view open with its species list, otherwise every action button is hidden
        ' and the settings panels are disabled so no code can run against a partly filled data
        ' set.
        Dim arlTables As ArrayList
        ' ---------------------END OF DECLEAR----------------------

        WindowState = FormWindowState.Maximized

        ' 添加并设置按钮
        Call Form_AddMenuBtn()

        arlTables = New ArrayList

        arlTables.Add("MAR_Objects")                            '  市场法评估对象
        arlTables.Add("MAR_Objects_Elements")                   '  市场法评估对象因素数据
        ' Load 评估对象数据
        m_dsSJ_PrjInf = New DataSet
        m_dsSJ_SysInf = New DataSet
        ' The wait cursor is set and the form repainted before the blocking file reads, so the
        ' user sees the maximized, empty form while loading.
        Me.Cursor = Cursors.WaitCursor
        Me.Invalidate()
        Me.Update()
        ' GetTableData returns 0 on success; the ArrayList names the tables to fill into
        ' m_dsSJ_PrjInf from the current project file.
        If GetTableData(G_ProjectFileName, m_dsSJ_PrjInf, arlTables) = 0 Then
            arlTables.Clear()
            arlTables.Add("MAR_Species")                            '  特性类型
            arlTables.Add("MAR_Elements")                           '  市场法因素类型
            arlTables.Add("MAR_SubElements")                        '  因素特性值
            arlTables.Add("MAR_Species_Elements")                   '  特性因素关系
            ' The system file is found relative to the process's current directory, so this load
            ' depends on the working directory when the form opens.
            If GetTableData(System.Environment.CurrentDirectory & "\SysCommon.dat", m_dsSJ_SysInf, arlTables) = 0 Then
                ' Opening the settings tab shows the action buttons; ShowSpeciesData then fills
                ' the species list, which in turn fills the object list through the EnterCell
                ' handler.
                ActiveSelTab(6)
                Call ShowSpeciesData()
            Else
                ' Either load failed: the same set of buttons is hidden as in the outer failure
                ' branch below, leaving the form open but inert.
                Call SetBtnVisible(BTN_SPECIESSET, False)
                Call SetBtnVisible(BTN_ADDOBJ, False)
                Call SetBtnVisible(BTN_DELOBJ, False)
                Call SetBtnVisible(BTN_SHOWCALDATA, False)
                Call SetBtnVisible(BTN_ELEMENTSET, False)
                Call SetBtnVisible(BTN_EDIT_REFERS, False)
                Call SetBtnVisible(BTN_RETSET, False)
                Me.pnlSJ_SettingToolBar.Enabled = False
                Me.pnlSJ_Setting.Enabled = False
            End If
        Else
            Call SetBtnVisible(BTN_SPECIESSET, False)
            Call SetBtnVisible(BTN_ADDOBJ, False)
            Call SetBtnVisible(BTN_DELOBJ, False)
            Call SetBtnVisible(BTN_SHOWCALDATA, False)
            Call SetBtnVisible(BTN_ELEMENTSET, False)
            Call SetBtnVisible(BTN_EDIT_REFERS, False)
            Call SetBtnVisible(BTN_RETSET, False)
            Me.pnlSJ_SettingToolBar.Enabled = False
            Me.pnlSJ_Setting.Enabled = False
        End If
        ' Clearing and releasing the list only drops the names; the loaded tables remain in the
        ' two data sets.
        arlTables.Clear()
        arlTables = Nothing

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	frmTrial_Market_Resize
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub frmTrial_Market_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' 调整试算计算表大小
        Me.cfgSJ_CalcData.Height = Me.Height - Me.gbxSJ_CalcInf.Height
    End Sub

    ' 处理评估对象添加，项目改变事件
    ''' -------------------------------------------------
    ''' FUNCTION NAME:	frmTrial_Market_Button_Click
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        int intClick    按钮标识
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub frmTrial_Market_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        ' Dispatches the menu button ids registered in Form_AddMenuBtn; add, delete,
        ' reference-edit and element-edit show progress text in the main form's status label and
        ' clear it afterwards.
        Select Case intClick
            Case BTN_ADDOBJ     '  添加估值对象
                G_MainForm.lblStatus2.Text = "正在添加评估对象..."
                G_MainForm.lblStatus2.Refresh()
                Call AddGuide()
                G_MainForm.lblStatus2.ResetText()
            Case BTN_DELOBJ     '  删除估值对象
                G_MainForm.lblStatus2.Text = "正在删除评估对象..."
                G_MainForm.lblStatus2.Refresh()
                Call DelObj()
                G_MainForm.lblStatus2.ResetText()
            Case BTN_SHOWCALDATA    '   显示评估对象试算数据及界面
                Call ShowCalcData()
            Case BTN_RETSET     '   返回设置界面
                Call ActiveSelTab(6)
                ' Going back to settings either saves pending project changes or rolls them all
                ' back with RejectChanges, so the settings lists never show unsaved calculation
                ' edits; ShowObjectData then reloads the object list without rebuilding its
                ' columns.
                If m_dsSJ_PrjInf.HasChanges Then
                    If MsgBox("市价法计算表数据已修改，建议保存修改数据，是否保存？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "市价法试算 提示？") = MsgBoxResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor
                        Call SaveData()
                        Me.Cursor = Cursors.Default
                    Else
                        Call m_dsSJ_PrjInf.RejectChanges()
                    End If
                End If
                Call ShowObjectData(True)
            Case BTN_ELEMENTSET     '  因素设置
                Call ElementsSet()
            Case BTN_SPECIESSET     '  特性设置
                Call SpeciesSet()
            Case BTN_HELP
            Case BTN_EDIT_REFERS
                ' Both edit actions read the object name and GUID from the current object-grid
                ' row, so row 0 (the header) is refused with a prompt.
                If Me.cfgSJ_ObjectsList.Row > 0 Then
                    Call EditObjRefers()
                    G_MainForm.lblStatus2.ResetText()
                Else
                    MsgBox(USW_MOINF_NEEDTOSEL_ONEOBJECT, MsgBoxStyle.Exclamation, Me.Text)
                End If
            Case BTN_EDIT_ELEMENTS
                If Me.cfgSJ_ObjectsList.Row > 0 Then
                    Call EditObjElements()
                    G_MainForm.lblStatus2.ResetText()
                Else
                    MsgBox(USW_MOINF_NEEDTOSEL_ONEOBJECT, MsgBoxStyle.Exclamation, Me.Text)
                End If
        End Select
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	frmTrial_Market_Deactivate
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub frmTrial_Market_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' 在网格失去焦点时隐藏输入方式
        Dim crCurr As C1.Win.C1FlexGrid.CellRange

        ' Moving the selection to the header cell and back ends any cell edit in progress, so the
        ' edited value has reached the data set before HasChanges is checked.
        crCurr = Me.cfgSJ_CalcData.Selection
        Me.cfgSJ_CalcData.Select(0, 0, 0, 0, False)
        Me.cfgSJ_CalcData.Select(crCurr, True)
        ' Each time the form loses activation with data loaded, pending changes are saved or
        ' rejected and the form returns to the settings view, so the calculation view is never
        ' left showing when the user comes back.
        If m_dsSJ_PrjInf IsNot Nothing Then
            If m_dsSJ_PrjInf.HasChanges Then
                If MsgBox("市价法计算表数据已修改，是否保存？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "市价法试算 提示？") = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    Call SaveData()
                    Me.Cursor = Cursors.Default
                Else
                    Call m_dsSJ_PrjInf.RejectChanges()
                End If
            End If
            Call ActiveSelTab(6)  ' 显示设置面板
            Call ShowObjectData(True)
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	frmTrial_Market_Closing
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub frmTrial_Market_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' 检查是否需要存取，询问是否需要保存
        Dim srSave As DialogResult
        Dim crCurr As C1.Win.C1FlexGrid.CellRange

        ' Both grids are moved away and back to finish any in-progress edit before the save prompt
        ' below.
        crCurr = Me.cfgSJ_CalcData.Selection
        Me.cfgSJ_CalcData.Select(0, 0, 0, 0, False)
        Me.cfgSJ_CalcData.Select(crCurr, True)
        crCurr = Me.cfgSJ_SpeciesList.Selection
        Me.cfgSJ_SpeciesList.Select(0, 0, 0, 0, False)
        Me.cfgSJ_SpeciesList.Select(crCurr, True)
        If m_dsSJ_PrjInf IsNot Nothing Then
            If m_dsSJ_PrjInf.HasChanges Then
                ' Yes saves, No lets the form close without saving, and Cancel sets e.Cancel so
                ' the form stays open with its changes intact.
                srSave = MsgBox("数据已经更改！是否保存？", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, Me.Text)
                Select Case srSave
                    Case DialogResult.Yes
                        Me.Cursor = Cursors.WaitCursor
                        Call SaveData()
                        Me.Cursor = Cursors.Default
                    Case DialogResult.No
                    Case DialogResult.Cancel
                        e.Cancel = True
                End Select
            End If
        End If
        srSave = Nothing
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	frmTrial_Market_Closed
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub frmTrial_Market_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Releases both data sets and then disposes the form; any other method that reaches them
        ' after this point finds Nothing.
        If m_dsSJ_PrjInf IsNot Nothing Then
            m_dsSJ_PrjInf.Dispose()
            m_dsSJ_PrjInf = Nothing
        End If
        If m_dsSJ_SysInf IsNot Nothing Then
            m_dsSJ_SysInf.Dispose()
            m_dsSJ_SysInf = Nothing
        End If
        Me.Dispose()
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	Form_AddMenuBtn
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub Form_AddMenuBtn()
        ' Registers seven buttons in display order and starts on the settings tab with the
        ' calculation panel hidden; the second AddMenuBtn argument is True for the object actions
        ' and False for the settings and return buttons.
        Call AddMenuBtn("添加评估对象", True, BTN_ADDOBJ)
        Call AddMenuBtn("删除评估对象", True, BTN_DELOBJ)
        Call AddMenuBtn("编辑参照物", True, BTN_EDIT_REFERS)
        Call AddMenuBtn("评估计算", True, BTN_SHOWCALDATA)
        Call AddMenuBtn("因素设定", False, BTN_ELEMENTSET)
        Call AddMenuBtn("特性设定", False, BTN_SPECIESSET)
        Call AddMenuBtn("返回设置", False, BTN_RETSET)
        Call SetActiveTab(TABTAG_MAR_CALCDATA, False)
        Call SetActiveTab(TABTAG_MAR_SETTING, True)
        Me.pnlSJ_Data.Visible = False
        Me.pnlSJ_Setting.Visible = True

    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	ActiveSelTab
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub ActiveSelTab(ByVal intTabTag As Integer)
        ' Switches panels and the button set together: 7 shows the calculation panel and only the
        ' return button, and 6 shows the settings panel with every action button except return;
        ' any other value changes nothing.
        Select Case intTabTag
            Case 7      ' 计算表面板
                Me.pnlSJ_Data.Visible = True
                Me.pnlSJ_Setting.Visible = False
                ' The object-name combo is filled lazily the first time the calculation panel
                ' opens; later changes reload it through LoadSJcbx_ObjNames.
                If Me.cbxSJ_ObjName.Items.Count = 0 Then Call LoadSJcbx_ObjNames()
                Call SetBtnVisible(BTN_SPECIESSET, False)
                Call SetBtnVisible(BTN_ADDOBJ, False)
                Call SetBtnVisible(BTN_DELOBJ, False)
                Call SetBtnVisible(BTN_SHOWCALDATA, False)
                Call SetBtnVisible(BTN_ELEMENTSET, False)
                Call SetBtnVisible(BTN_EDIT_REFERS, False)
                Call SetBtnVisible(BTN_RETSET, True)
            Case 6      ' 设置面板
                Call SetActiveTab(TABTAG_MAR_CALCDATA, False)
                Call SetActiveTab(TABTAG_MAR_SETTING, True)
                Me.pnlSJ_Data.Visible = False
                Me.pnlSJ_Setting.Visible = True
                Call SetBtnVisible(BTN_SPECIESSET, True)
                Call SetBtnVisible(BTN_ADDOBJ, True)
                Call SetBtnVisible(BTN_DELOBJ, True)
                Call SetBtnVisible(BTN_SHOWCALDATA, True)
                Call SetBtnVisible(BTN_ELEMENTSET, True)
                Call SetBtnVisible(BTN_EDIT_REFERS, True)
                Call SetBtnVisible(BTN_RETSET, False)

        End Select
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	ElementsSet
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub ElementsSet()
        ' Opens the element settings dialog on m_dsSJ_SysInf; the dialog result is not used, and
        ' the form is disposed whatever the user chooses.
        Dim frmTElementsSet As frmTMar_ElementsSet
        ' ---------------------END OF DECLEAR----------------------
        frmTElementsSet = New frmTMar_ElementsSet(m_dsSJ_SysInf)
        If frmTElementsSet.ShowDialog() = DialogResult.OK Then

        End If
        Call frmTElementsSet.Dispose()
        frmTElementsSet = Nothing
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	SpeciesSet
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub SpeciesSet()
        Dim frmTSpeciesSet As frmTMar_SpeciesSet
        ' ---------------------END OF DECLEAR----------------------
        frmTSpeciesSet = New frmTMar_SpeciesSet(m_dsSJ_SysInf)
        ' The species dialog works on the shared system data set; afterwards ShowSpeciesData
        ' rebuilds the species grid so added, renamed or removed species appear whatever the
        ' dialog result.
        If frmTSpeciesSet.ShowDialog() = DialogResult.OK Then

        End If
        Call frmTSpeciesSet.Dispose()
        frmTSpeciesSet = Nothing
        Call Me.ShowSpeciesData()
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	SaveData
    ''' VISIBILITY:	    PUBLIC
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Public Sub SaveData()
        '  检验是否在升级
        If CheckCurrentSystemExecute(True) Then Exit Sub

        ' If CheckCurrentSystemExecute returns True the method exits before this point and nothing
        ' is written. AcceptChanges runs only when SavePrj returns 0, so after a failed save
        ' HasChanges stays True and the next prompt offers the save again.
        If m_dsSJ_PrjInf.HasChanges Then
            If SavePrj(G_ProjectFileName, m_dsSJ_PrjInf, Nothing) = 0 Then
                m_dsSJ_PrjInf.AcceptChanges()
            End If
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	DelCalcTables
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        string 特性标识
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub DelCalcTables(ByVal strMSUID As String)
        ' For one species, collects the SJ_ table name of each object whose MSUID matches, deletes
        ' those object rows from m_dsSJ_PrjInf and drops the collected tables from the project
        ' file.
        Dim dvMOInf As DataView
        Dim drvCurr As DataRowView
        Dim arlTableNames() As String
        Dim intCount As Integer
        ' ---------------------END OF DECLEAR----------------------

        dvMOInf = New DataView(m_dsSJ_PrjInf.Tables("MAR_Objects"))
        ' The GUID string is placed inside a quoted filter literal; only rows of this species
        ' remain in the view.
        dvMOInf.RowFilter = "MSUID='" & strMSUID & "'"
        If dvMOInf.Count > 0 Then
            intCount = 0
            For Each drvCurr In dvMOInf
                ReDim Preserve arlTableNames(intCount)
                ' ReDim Preserve grows the name array by one slot per object, so after N objects
                ' it holds indices 0 to N-1, each "SJ_" plus the trimmed object name.
                arlTableNames(intCount) = "SJ_" & Trim(CString(drvCurr.Row.Item("MOName"), ""))
                intCount += 1
                drvCurr.Row.Delete()
            Next

            ' The result of DropTablesInPrj is not acted on either way; the object rows are
            ' already marked deleted in memory and reach the file at the next SaveData.
            If DropTablesInPrj(G_ProjectFileName, arlTableNames) <> 0 Then

            Else

            End If
        End If

        drvCurr = Nothing

        Call dvMOInf.Dispose()
        dvMOInf = Nothing
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	cfgSJ_SpeciesList_EnterCell
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub cfgSJ_SpeciesList_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgSJ_SpeciesList.EnterCell
        Call ShowObjectData()
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	ShowSpeciesData
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub ShowSpeciesData(Optional ByVal blnIsRefresh As Boolean = False)
        ' Builds the species grid: header row, a fixed "all species" row 1, then one row per
        ' MAR_Species entry from row 2; when blnIsRefresh is False the two columns are also
        ' (re)defined.
        Dim drvCurr As DataRowView
        Dim dvSpecies As DataView
        Dim intRow As Integer
        Dim ctsShowCurrObj As C1.Win.C1FlexGrid.CellStyle
        ' ---------------------END OF DECLEAR----------------------
        ctsShowCurrObj = Me.cfgSJ_SpeciesList.Styles.Add(SHOWALL_OBJECT)
        With ctsShowCurrObj
            .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Inset
            .ForeColor = Color.Red
            .BackColor = Color.LightGoldenrodYellow
        End With
        ' 装载特性名称
        dvSpecies = New DataView(m_dsSJ_SysInf.Tables("MAR_Species"))
        ' Row count is species count plus 2 for the header and the "all" row, so with 3 species
        ' the grid has 5 rows, indices 0 to 4.
        Call Initialize(Me.cfgSJ_SpeciesList, dvSpecies.Count + 2, 2, 1, 1, 0, 0)
        If Not blnIsRefresh Then
            Call SetColData(Me.cfgSJ_SpeciesList, FLEXGRID_COLUMN_MSUID, "MSUID", 0, CELL_OBJECT, "", "", False, False, False)
            Call SetColData(Me.cfgSJ_SpeciesList, FLEXGRID_COLUMN_MSNAME, "特性名", 100, CELL_TEXTSTRING, "", "", False, False, False)
            ' The header row is given zero height, so the grid shows only the data rows.
            Me.cfgSJ_SpeciesList.Rows(0).Height = 0
        End If
        ' Clearing content from row 1 down removes names left from an earlier call before the rows
        ' are refilled.
        Me.cfgSJ_SpeciesList.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, 0, Me.cfgSJ_SpeciesList.Rows.Count - 1, Me.cfgSJ_SpeciesList.Cols.Count - 1)

        intRow = 1
        ' Both cells of row 1 hold SHOWALL_OBJECT; ShowObjectData treats row 1 as "no filter" by
        ' its position, and Grid_EditTbl never sees it because the row is not editable.
        Me.cfgSJ_SpeciesList(intRow, FLEXGRID_COLUMN_MSUID) = SHOWALL_OBJECT
        Me.cfgSJ_SpeciesList(intRow, FLEXGRID_COLUMN_MSNAME) = SHOWALL_OBJECT
        Me.cfgSJ_SpeciesList.SetCellStyle(intRow, FLEXGRID_COLUMN_MSNAME, ctsShowCurrObj)
        Me.cfgSJ_SpeciesList.Rows(intRow).AllowEditing = False
        intRow = 2
        For Each drvCurr In dvSpecies
            Me.cfgSJ_SpeciesList(intRow, FLEXGRID_COLUMN_MSUID) = drvCurr.Row.Item("MSUID")
            Me.cfgSJ_SpeciesList(intRow, FLEXGRID_COLUMN_MSNAME) = Trim(CString(drvCurr.Row.Item("MSName"), ""))
            intRow += 1
        Next
        ' The current cell is parked on row 0 first, so the later move to row 1 is always a real
        ' cell change and EnterCell fires to reload the object list.
        Me.cfgSJ_SpeciesList.Row = 0
        Me.cfgSJ_SpeciesList.Col = 0


        Call dvSpecies.Dispose()
        dvSpecies = Nothing
        ' With the header and the "all" row the count is at least 2, so this branch runs on every
        ' call and selects the "all species" row.
        If Me.cfgSJ_SpeciesList.Rows.Count > 1 Then
            Me.cfgSJ_SpeciesList.Row = 1
            Me.cfgSJ_SpeciesList.Col = 1
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	Grid_EditTbl
    ''' VISIBILITY:	    PUBLIC
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Public Sub Grid_EditTbl(ByVal iEditRow As Int32, Optional ByVal bCopy As Boolean = False)
        ' Commits an edited species name from the grid row iEditRow into MAR_Species: a row with
        ' no GUID in column 0 is new and gets a MAR_Species row, a row with a GUID updates the
        ' matching species. On any rejected name a message is shown and the method exits without
        ' changing the table.
        Dim drCurr As DataRow       ' DATA ROW VAL TO ADD
        Dim guUID As Guid
        Dim drUpdate As DataRow
        ' Names containing '[', ']' or '!' are refused on both the insert and the update path.
        Dim chrForbid() As Char = {"["c, "]"c, "!"c}
        Dim strSpeName As String

        ' ---------------------END OF DECLEAR----------------------

        ' Save row data in ds
        If Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSUID) Is Nothing Then
            ' RTrim removes trailing spaces only, so leading spaces stay part of the stored name.
            strSpeName = RTrim(CType(Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSNAME), String))

            If strSpeName = "" Then
                ' 特性名称不能为空！
                MsgBox(USW_MSNM_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            ElseIf strSpeName.IndexOfAny(chrForbid) <> -1 Then
                MsgBox(USW_MSNM_IS_INVALID, MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            Else
                ' 考察是否已经存在该特性名称
                If IsMarSpeciesNameExist(strSpeName) Then
                    ' 找到已经存在，让用户重新添加特性名称
                    MsgBox(USW_MSNM_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
                    Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSNAME) = ""
                    Exit Sub
                Else
                    ' 未找到重复记录，添加记录
                    drCurr = m_dsSJ_SysInf.Tables("MAR_Species").NewRow
                    ' The new GUID is also written back into grid column 0, so the next edit of
                    ' this row takes the update path instead of inserting a second species.
                    drCurr.Item("MSUID") = System.Guid.NewGuid()
                    Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSUID) = drCurr.Item("MSUID")
                    drCurr.Item("MSName") = strSpeName
                    drCurr.Item("MSDescribe") = ""
                    m_dsSJ_SysInf.Tables("MAR_Species").Rows.Add(drCurr)
                End If
            End If
        Else
            guUID = CType(Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSUID), System.Guid)
            ' Rows.Find looks the species up by primary key; if no row matches, the edit is
            ' ignored without a message.
            drUpdate = Me.m_dsSJ_SysInf.Tables("MAR_Species").Rows.Find(guUID)
            strSpeName = RTrim(CType(Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSNAME), String))
            If Not drUpdate Is Nothing Then
                If strSpeName = "" Then
                    MsgBox(USW_MSNM_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
                    Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSNAME) = Trim(CString(drUpdate.Item("MSName"), ""))
                    Exit Sub
                ElseIf strSpeName.IndexOfAny(chrForbid) <> -1 Then
                    MsgBox(USW_MSNM_IS_INVALID, MsgBoxStyle.Exclamation, Me.Text)
                    strSpeName = Trim(CString(drUpdate.Item("MSName"), ""))
                    Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSNAME) = strSpeName
                    Exit Sub
                Else
                    ' NO_MODIFY_CHECK_POINT：如果没有修改，继续
                    ' HAS_MODIFY_CHECK_POINT：如果已修改，考察是否重复
                    If Trim(CString(drUpdate.Item("MSName"), "")) <> strSpeName Then
                        ' 考察是否已经存在该特性名称
                        If IsMarSpeciesNameExist(strSpeName) Then
                            ' 找到已经存在，让用户重新添加特性名称
                            MsgBox(USW_MSNM_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
                            ' A duplicate name restores the stored name in the grid. The duplicate
                            ' check runs only when the name differs from the stored one, so
                            ' re-committing an unchanged name does not match itself.
                            Me.cfgSJ_SpeciesList.Rows(iEditRow).Item(FLEXGRID_COLUMN_MSNAME) = Trim(CString(drUpdate.Item("MSName"), ""))
                            Exit Sub
                        End If
                    End If
                    ' The new name lands in m_dsSJ_SysInf; SaveData writes only m_dsSJ_PrjInf, so
                    ' this change is not written by SaveData.
                    drUpdate.Item("MSName") = strSpeName
                End If
            End If
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	IsMarSpeciesNameExist
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        strSpeciesName        字符串 - (INPUT)特性名称 
    ''' OUTPUT:	        布尔               布尔值
    ''' AREAS:	         
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Function IsMarSpeciesNameExist(ByVal strSpeciesName As String) As Boolean
        ' Returns True when any MAR_Species row has exactly this name under a DataView filter.
        Dim dvSpecies As DataView
        ' ---------------------END OF DECLEAR----------------------

        dvSpecies = New DataView(Me.m_dsSJ_SysInf.Tables("MAR_Species"))
        ' Single quotes are doubled for the filter literal, so A'B becomes 'A''B'; the comparison
        ' follows the table's CaseSensitive setting, which is False unless changed.
        dvSpecies.RowFilter = "MSName='" & Replace(strSpeciesName, "'", "''") & "'"
        If dvSpecies.Count > 0 Then
            IsMarSpeciesNameExist = True
        Else
            IsMarSpeciesNameExist = False
        End If
        Call dvSpecies.Dispose()
        dvSpecies = Nothing
    End Function

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	cfgSJ_ObjectsList_DoubleClick
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub cfgSJ_ObjectsList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgSJ_ObjectsList.DoubleClick
        ' Double-clicking an object row opens its calculation table, the same as the calculation
        ' button.
        Call ShowCalcData()
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	ShowObjectData
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub ShowObjectData(Optional ByVal blnIsRefresh As Boolean = False)
        ' Fills the object grid for the selected species; when blnIsRefresh is False the seven
        ' columns and their number formats are defined first. With the species cursor on the
        ' header row nothing is changed, and a selected species row without an id empties the grid
        ' to its header.
        Dim drvCurr As DataRowView
        Dim dvMO As DataView
        Dim uidSpecies As Guid
        Dim intRow As Integer
        Dim strFormat As String
        ' ---------------------END OF DECLEAR----------------------

        If Not blnIsRefresh Then
            Call Initialize(Me.cfgSJ_ObjectsList, 1, 7, 1, 2, 30, 0)
            Call SetColData(Me.cfgSJ_ObjectsList, FLEXGRID_COLUMN_MOUID, "MOUID", 0, CELL_OBJECT, "", "", False, False, False)
            Call SetColData(Me.cfgSJ_ObjectsList, FLEXGRID_COLUMN_MOROWNO, "序号", 30, CELL_NUMBER, "", "", False, False, False)
            Call SetColData(Me.cfgSJ_ObjectsList, FLEXGRID_COLUMN_MONAME, "评估名称", 100, CELL_TEXTSTRING, "", "", False, False, True)
            Call SetColData(Me.cfgSJ_ObjectsList, FLEXGRID_COLUMN_MODESCRIBE, "评估对象说明", 230, CELL_TEXTSTRING, "", "", False, False, True)
            Call SetColData(Me.cfgSJ_ObjectsList, FLEXGRID_COLUMN_MOUNITPRICE, "评估单价", 110, CELL_DOUBLE, "2", "", False, False, True)
            Call SetColData(Me.cfgSJ_ObjectsList, FLEXGRID_COLUMN_MOACCOUNT, "评估数量（面积）", 110, CELL_DOUBLE, "1", "", False, False, True)
            Call SetColData(Me.cfgSJ_ObjectsList, FLEXGRID_COLUMN_MOEVAPRICE, "评估价值", 110, CELL_DOUBLE, "2", "", False, False, True)

            ' 如果是分组数据则保留一位小数
            strFormat = "#.##"
            ' The number format depends on G_RegInfo.intSysDataGroup and is applied to unit price,
            ' quantity and value alike; the "#.##" default above is always replaced by one of
            ' these two calls.
            If G_RegInfo.intSysDataGroup = 0 Then
                strFormat = GetDoubleFormatStr(2, 1)
            Else
                strFormat = GetDoubleFormatStr(2, 0)
            End If

            Me.cfgSJ_ObjectsList.Cols(FLEXGRID_COLUMN_MOUNITPRICE).Format = strFormat
            Me.cfgSJ_ObjectsList.Cols(FLEXGRID_COLUMN_MOACCOUNT).Format = strFormat
            Me.cfgSJ_ObjectsList.Cols(FLEXGRID_COLUMN_MOEVAPRICE).Format = strFormat
        End If

        If Me.cfgSJ_SpeciesList.Row > 0 Then
            If Me.cfgSJ_SpeciesList(Me.cfgSJ_SpeciesList.Row, FLEXGRID_COLUMN_MSUID) IsNot Nothing Then
                dvMO = New DataView(m_dsSJ_PrjInf.Tables("MAR_Objects"))
                ' Row 1 is the "all species" row, so the view keeps no filter and lists every
                ' object; any other row filters by that species' GUID.
                If Me.cfgSJ_SpeciesList.Row = 1 Then
                Else
                    uidSpecies = CType(Me.cfgSJ_SpeciesList(Me.cfgSJ_SpeciesList.Row, FLEXGRID_COLUMN_MSUID), Guid)
                    dvMO.RowFilter = "MSUID='" & GetGuidString(uidSpecies) & "'"
                End If
                ' 数据装载
                cfgSJ_ObjectsList.Rows.Count = dvMO.Count + 1
                ' Rows are filled in view order from row 1, and the row-number column is simply
                ' this running index, not a stored value.
                intRow = 1
                For Each drvCurr In dvMO
                    cfgSJ_ObjectsList(intRow, FLEXGRID_COLUMN_MOUID) = drvCurr.Row.Item("MOUID")
                    ' 评估序号
                    cfgSJ_ObjectsList(intRow, FLEXGRID_COLUMN_MOROWNO) = intRow
                    cfgSJ_ObjectsList(intRow, FLEXGRID_COLUMN_MONAME) = Trim(CString(drvCurr.Row.Item("MOName"), ""))
                    cfgSJ_ObjectsList(intRow, FLEXGRID_COLUMN_MODESCRIBE) = Trim(CString(drvCurr.Row.Item("MODescribe"), ""))
                    ' Missing prices or quantities are shown as 0 after conversion.
                    cfgSJ_ObjectsList(intRow, FLEXGRID_COLUMN_MOUNITPRICE) = Trim(CStr(CDouble(drvCurr.Row.Item("MOUnitPrice"), 0)))
                    cfgSJ_ObjectsList(intRow, FLEXGRID_COLUMN_MOACCOUNT) = Trim(CStr(CDouble(drvCurr.Row.Item("MOAccount"), 0)))
                    cfgSJ_ObjectsList(intRow, FLEXGRID_COLUMN_MOEVAPRICE) = Trim(CStr(CDouble(drvCurr.Row.Item("MOEvaPrice"), 0)))
                    intRow += 1
                Next

                Call dvMO.Dispose()
                dvMO = Nothing
            Else
                ' A species row with no GUID (an unsaved blank row) empties the list to its header
                ' row.
                Me.cfgSJ_ObjectsList.Rows.Count = 1
            End If
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	AddGuide
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub AddGuide()
        ' Opens the add-object wizard in mode 0 with no object name; on OK the object list and the
        ' calculation combo are reloaded so the new object appears in both.
        Dim frmTAddObjGuide As frmTMar_AddObjGuide

        ' ---------------------END OF DECLEAR----------------------

        frmTAddObjGuide = New frmTMar_AddObjGuide(m_dsSJ_PrjInf, m_dsSJ_SysInf, "", 0)
        If frmTAddObjGuide.ShowDialog() = DialogResult.OK Then
            ' 装载目前所有对象
            ShowObjectData(True)
            LoadSJcbx_ObjNames()
        End If
        Call frmTAddObjGuide.Dispose()
        frmTAddObjGuide = Nothing
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	ShowCalcData
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub ShowCalcData()
        ' Requires an object row that carries a GUID; it then opens the calculation panel and
        ' loads that object's SJ_ table, finding the object row by GUID and reloading the combo. A
        ' data row without a GUID does nothing, and the header row gets a prompt.
        If Me.cfgSJ_ObjectsList.Row > 0 Then
            If Me.cfgSJ_ObjectsList.GetData(Me.cfgSJ_ObjectsList.Row, FLEXGRID_COLUMN_MOUID) IsNot Nothing Then
                ActiveSelTab(7)
                ShowTblCalcData(Trim(CString(Me.cfgSJ_ObjectsList.GetData(Me.cfgSJ_ObjectsList.Row, FLEXGRID_COLUMN_MONAME), "")), GetGuidString(CType(Me.cfgSJ_ObjectsList.GetData(Me.cfgSJ_ObjectsList.Row, FLEXGRID_COLUMN_MOUID), System.Guid)), True)
            End If
        Else
            ' The cursor is reset to the header cell after the prompt.
            MsgBox(USW_MOINF_NEEDTOSEL_ONEOBJECT, MsgBoxStyle.Exclamation, Me.Text)
            Me.cfgSJ_ObjectsList.Row = 0
            Me.cfgSJ_ObjectsList.Col = 0
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	DelObj
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub DelObj()
        ' Deletes the selected object after confirmation: its SJ_ table is dropped from the
        ' project file and removed from memory, its MAR_Objects row is deleted, and SaveData
        ' writes the deletion at once.
        Dim dlgResult As DialogResult
        Dim drCurr As DataRow
        Dim uidCurr As Guid
        Dim arlTablesNm(0) As String
        ' ---------------------END OF DECLEAR----------------------

        If Me.cfgSJ_ObjectsList.Row > 0 Then
            If Me.cfgSJ_ObjectsList.GetData(Me.cfgSJ_ObjectsList.Row, FLEXGRID_COLUMN_MOUID) IsNot Nothing Then
                dlgResult = MsgBox(USW_MOINF_CONFIRMTODEL_OBJECT, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, Me.Text)
                If dlgResult = DialogResult.Yes Then
                    ' 删除列表网格中名称
                    uidCurr = CType(Me.cfgSJ_ObjectsList.GetData(Me.cfgSJ_ObjectsList.Row, FLEXGRID_COLUMN_MOUID), Guid)
                    ' The object row is found by its primary key GUID; if none matches, nothing is
                    ' deleted.
                    drCurr = m_dsSJ_PrjInf.Tables("MAR_Objects").Rows.Find(uidCurr)
                    If Not drCurr Is Nothing Then
                        arlTablesNm(0) = "SJ_" & Trim(CString(drCurr.Item("MOName"), ""))
                        ' A failed drop shows an error but the in-memory deletion still continues.
                        If DropTablesInPrj(G_ProjectFileName, arlTablesNm) <> 0 Then
                            MsgBox("删除市价法计算表发生错误！", MsgBoxStyle.Critical, Me.Text)
                        End If
                        ' 从数据表中删除：
                        ' 1、计算表指向
                        ' 2、市价法计算对象表
                        drCurr.Delete()
                        ' The SJ_ table is removed from the data set only if AddSJCalTable loaded
                        ' it earlier, since Remove needs the table to be present.
                        If IsSJTableExist(m_dsSJ_PrjInf, arlTablesNm(0).ToString) Then
                            m_dsSJ_PrjInf.Tables.Remove(arlTablesNm(0).ToString)
                        End If

                        ' SaveData writes every pending change in m_dsSJ_PrjInf, not only this
                        ' deletion; afterwards the combo and the object list are rebuilt from the
                        ' remaining rows.
                        Call SaveData()

                        Call LoadSJcbx_ObjNames()

                        ShowObjectData(True)
                    End If
                End If
            End If
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	EditObjRefers
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub EditObjRefers()
        ' Lets the wizard edit the comparables of the selected object's SJ_ table, then rewrites
        ' the table in the project file, spreads the balance weights evenly over the resulting
        ' comparable columns and recalculates the object's prices.
        Dim frmTAddObjGuide As frmTMar_AddObjGuide
        Dim strMOName As String
        Dim arlTableNames(0) As String
        Dim drBalanceRows As DataRow()
        Dim dtCopy As DataTable
        Dim intCurrCalRowsNum As Integer
        ' ---------------------END OF DECLEAR----------------------

        strMOName = Trim(CString(Me.cfgSJ_ObjectsList(Me.cfgSJ_ObjectsList.Row, FLEXGRID_COLUMN_MONAME), ""))

        ' 有可能选定评估对象的数据尚未装载，这里要加载数据
        If AddSJCalTable(m_dsSJ_PrjInf, "SJ_" & strMOName) <> 0 Then
        Else
            ' The table is loaded first because the wizard works on m_dsSJ_PrjInf; if loading
            ' fails the method ends here with no dialog.
            frmTAddObjGuide = New frmTMar_AddObjGuide(m_dsSJ_PrjInf, m_dsSJ_SysInf, strMOName, BTN_EDIT_REFERS)

            If frmTAddObjGuide.ShowDialog() = DialogResult.OK Then
                ' 删除选定的表
                G_MainForm.lblStatus2.Text = "正在更新选定评估对象的参照物..."
                G_MainForm.lblStatus2.Refresh()
                arlTableNames(0) = "SJ_" & strMOName

                ' The stored table is dropped and a fresh copy of the in-memory table is written
                ' with NewTable below, instead of being saved through SavePrj; every later step
                ' runs only when the drop returns 0.
                If DropTablesInPrj(G_ProjectFileName, arlTableNames) = 0 Then
                    ' 找到平衡行，按照修改后的数据表列数均分该数据
                    drBalanceRows = m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Select("SJCal_RowType=" & DB_SJCALROWTYPE_BALANCE)
                    ' 一定找到，Count必定等于1
                    If drBalanceRows.Length = 1 Then
                        ' Each comparable column from index 5 gets weight 1/(columns-5); with 8
                        ' columns there are 3 comparables, each set to 0.333…, summing to 1. With
                        ' no comparable column the loop body never runs, so the division is not
                        ' reached.
                        For intCurrCalRowsNum = 5 To m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Columns.Count - 1
                            drBalanceRows(0).Item(intCurrCalRowsNum) = 1 / (m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Columns.Count - 5)
                        Next
                    End If

                    ' 复制数据表
                    dtCopy = CreateNewDataTable(m_dsSJ_PrjInf.Tables("SJ_" & strMOName))
                    ' CreateNewDataTable gives a schema copy whose rows are new, so the table
                    ' written to the file is separate from the one kept in memory.
                    If dtCopy IsNot Nothing Then
                        ' Only after the table is written are the in-memory changes accepted; the
                        ' loaded object then becomes current so BeginEvaluateCalc can recalculate
                        ' unit and total price, and MAR_Objects is saved with the new results.
                        If NewTable(G_ProjectFileName, dtCopy) = 0 Then
                            ' 更新到内存数据
                            m_dsSJ_PrjInf.Tables("SJ_" & strMOName).AcceptChanges()
                            m_strCurrentSJDataTblNm = strMOName
                            ' 重新评估
                            G_MainForm.lblStatus2.Text = "正在重新计算评估对象的数据..."
                            G_MainForm.lblStatus2.Refresh()
                            Call BeginEvaluateCalc()
                            If SavePrj(G_ProjectFileName, m_dsSJ_PrjInf.Tables("MAR_Objects")) = 0 Then
                                m_dsSJ_PrjInf.Tables("MAR_Objects").AcceptChanges()
                            End If
                            ShowObjectData()
                            Call dtCopy.Dispose()
                            dtCopy = Nothing
                        End If
                    End If
                End If
            Else
                ' On Cancel every wizard change to this SJ_ table is rolled back.
                Call m_dsSJ_PrjInf.Tables("SJ_" & strMOName).RejectChanges()
            End If
            Call frmTAddObjGuide.Dispose()
            frmTAddObjGuide = Nothing
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	EditObjElements
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub EditObjElements()
        ' Lets the wizard change which elements are linked to the selected object, then makes the
        ' SJ_ table match: linked elements gain a lock row plus one row per sub-element before the
        ' balance row, and unlinked elements lose their rows. Both MAR_Objects_Elements and the
        ' SJ_ table are saved and the prices recalculated.
        Dim frmTAddObjGuide As frmTMar_AddObjGuide
        Dim strMOName As String
        Dim uidMO As Guid
        Dim dvSJCalData As DataView
        Dim dvMOElement As DataView
        Dim dvSubElement As DataView
        Dim intCurrCalRowsNum As Integer
        Dim drCurr As DataRow
        Dim drMOElements As DataRow()
        Dim drObjectElements As DataRow
        Dim drExistedSJCalDatas As DataRow()
        Dim drMapEle As DataRowView
        Dim drMapSubEle As DataRowView
        Dim strMEName As String
        Dim strMEUID As String
        ' ---------------------END OF DECLEAR----------------------

        strMOName = Trim(CString(Me.cfgSJ_ObjectsList(Me.cfgSJ_ObjectsList.Row, FLEXGRID_COLUMN_MONAME), ""))
        uidMO = CType(Me.cfgSJ_ObjectsList(Me.cfgSJ_ObjectsList.Row, FLEXGRID_COLUMN_MOUID), System.Guid)
        ' The object name and GUID are taken from the current row; the button handler has already
        ' refused the header row.
        frmTAddObjGuide = New frmTMar_AddObjGuide(m_dsSJ_PrjInf, m_dsSJ_SysInf, strMOName, BTN_EDIT_ELEMENTS)
        If frmTAddObjGuide.ShowDialog() = DialogResult.OK Then
            ' 将相应所有确定数据存入到数据表中
            ' 更新关联因素到 工程数据库
            G_MainForm.lblStatus2.Text = "正在更新选定评估对象的关联因素..."
            G_MainForm.lblStatus2.Refresh()
            ' The wizard's changes to links and objects are saved before the calculation table is
            ' touched, so the linked elements read below are the saved ones.
            If SavePrj(G_ProjectFileName, m_dsSJ_PrjInf, Nothing) = 0 Then
                m_dsSJ_PrjInf.AcceptChanges()
            End If

            ' 有可能选定评估对象的数据尚未装载，这里要加载数据
            If AddSJCalTable(m_dsSJ_PrjInf, "SJ_" & strMOName) = 0 Then

                dvMOElement = New DataView(m_dsSJ_PrjInf.Tables("MAR_Objects_Elements"))
                dvMOElement.RowFilter = "MOUID='" & GetGuidString(uidMO) & "'"
                dvSubElement = New DataView(m_dsSJ_SysInf.Tables("MAR_SubElements"))

                ' Each element linked to this object through MAR_Objects_Elements is checked once;
                ' an element that already has a lock row in the SJ_ table is left as it is.
                For Each drMapEle In dvMOElement
                    ' 判断是否已经存在该因素数据，若存在则不操作，若不存在则添加
                    strMEUID = GetGuidString(CType(drMapEle.Row.Item("MEUID"), System.Guid))
                    drExistedSJCalDatas = m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Select("SJCal_MEUID='" & strMEUID & "' AND SJCal_RowType=" & DB_SJCALROWTYPE_LOCKELEADJ)
                    If drExistedSJCalDatas.Length > 0 Then
                        ' 找到已经存在，数据不操作
                    Else
                        ' 查看评估预测计算表中是否存在原来的平衡行，如果存在，则先不删除，
                        ' 暂存序号，待重新计算表之后的行序号生成完成之后，将平衡行拷贝到最后
                        drMOElements = m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Select("SJCal_RowType=" & DB_SJCALROWTYPE_BALANCE)
                        ' 一定找到，Count必定等于1
                        If drMOElements.Length = 1 Then
                            ' New rows are numbered from the balance row's current number, so they
                            ' take its place and the balance row moves below them. Example:
                            ' balance at 6, one new element with two sub-elements gives lock row
                            ' 6, sub-element rows 7 and 8, and balance row 9.
                            intCurrCalRowsNum = CInteger(drMOElements(0).Item("SJCal_RowNo"), 0)
                            ' 添加因素行，并更新评估预测计算表行序号
                            drObjectElements = m_dsSJ_SysInf.Tables("MAR_Elements").Rows.Find(drMapEle.Row.Item("MEUID"))
                            strMEName = ""
                            If Not drObjectElements Is Nothing Then
                                strMEName = Trim(CString(drObjectElements.Item("MEName"), ""))
                            End If
                            ' 如果因素的名称不为空则添加因素行
                            If strMEName <> "" Then
                                ' The lock row is added only when the element name is found and
                                ' not blank; sub-element rows below are added in either case.
                                drCurr = m_dsSJ_PrjInf.Tables("SJ_" & strMOName).NewRow()
                                drCurr.Item("SJCal_RowUID") = System.Guid.NewGuid()
                                drCurr.Item("SJCal_RowType") = DB_SJCALROWTYPE_LOCKELEADJ     ' value of 3 指特性因素
                                drCurr.Item("SJCal_MEUID") = drMapEle.Row.Item("MEUID")
                                drCurr.Item("SJCal_RowNo") = intCurrCalRowsNum
                                drCurr.Item(strMOName) = strMEName
                                m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Rows.Add(drCurr)
                                intCurrCalRowsNum = intCurrCalRowsNum + 1
                            End If

                            ' 读取所有包含的特性
                            dvSubElement.RowFilter = "MEUID='" & GetGuidString(CType(drMapEle.Row.Item("MEUID"), System.Guid)) & "'"
                            ' One sub-element row per MAR_SubElements entry of this element, each
                            ' holding the sub-element name in the object-name column.
                            For Each drMapSubEle In dvSubElement
                                drCurr = m_dsSJ_PrjInf.Tables("SJ_" & strMOName).NewRow()
                                drCurr.Item("SJCal_RowUID") = System.Guid.NewGuid()
                                drCurr.Item("SJCal_RowType") = DB_SJCALROWTYPE_SUBELEADJ     ' value of 4 指因素具体内容
                                drCurr.Item("SJCal_MEUID") = drMapEle.Row.Item("MEUID")
                                drCurr.Item("SJCal_RowNo") = intCurrCalRowsNum
                                drCurr.Item(strMOName) = Trim(CString(drMapSubEle.Row.Item("MSEName"), ""))
                                m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Rows.Add(drCurr)

                                intCurrCalRowsNum = intCurrCalRowsNum + 1
                            Next
                            ' 更新平衡行
                            drMOElements(0).Item("SJCal_RowNo") = intCurrCalRowsNum
                            ' The balance row's number was set just above to the first number
                            ' after the new rows.
                            drMOElements = Nothing
                        End If
                    End If
                    drExistedSJCalDatas = Nothing
                Next
                Call dvMOElement.Dispose()
                dvMOElement = Nothing
                Call dvSubElement.Dispose()
                dvSubElement = Nothing
                ' 删除已经不再选择的因素行
                dvSJCalData = New DataView(m_dsSJ_PrjInf.Tables("SJ_" & strMOName))
                ' Second pass: each lock row whose element is no longer linked to the object is
                ' removed together with its sub-element rows by DelCalDataEle, which also closes
                ' the gap in row numbers.
                dvSJCalData.RowFilter = "SJCal_RowType=" & DB_SJCALROWTYPE_LOCKELEADJ
                dvSJCalData.Sort = "SJCal_RowNo"
                For Each drMapEle In dvSJCalData
                    Dim drr As DataRow()
                    ' An element counts as still linked when a MAR_Objects_Elements row has both
                    ' this object's MOUID and the row's MEUID.
                    drr = m_dsSJ_PrjInf.Tables("MAR_Objects_Elements").Select("MOUID='" & GetGuidString(uidMO) & "' AND MEUID='" & GetGuidString(CType(drMapEle.Row.Item("SJCal_MEUID"), System.Guid)) & "'")
                    If drr.Length > 0 Then
                    Else
                        intCurrCalRowsNum = CInteger(drMapEle.Row.Item("SJCal_RowNo"), 0)
                        ' 删除因素
                        DelCalDataEle(intCurrCalRowsNum, strMOName)
                    End If
                Next

                ' The SJ_ table is saved first; recalculation, saving MAR_Objects and refreshing
                ' the list happen only when that save returns 0.
                If SavePrj(G_ProjectFileName, m_dsSJ_PrjInf.Tables("SJ_" & strMOName)) = 0 Then

                    m_dsSJ_PrjInf.Tables("SJ_" & strMOName).AcceptChanges()
                    m_strCurrentSJDataTblNm = strMOName
                    ' 重新评估
                    G_MainForm.lblStatus2.Text = "正在重新计算评估对象的数据..."
                    G_MainForm.lblStatus2.Refresh()
                    Call BeginEvaluateCalc()
                    If SavePrj(G_ProjectFileName, m_dsSJ_PrjInf.Tables("MAR_Objects")) = 0 Then
                        m_dsSJ_PrjInf.Tables("MAR_Objects").AcceptChanges()
                    End If
                    ShowObjectData()
                End If
            End If
        Else
            ' On Cancel the wizard's changes to both object tables are rolled back; the SJ_ table
            ' is not touched on this path.
            m_dsSJ_PrjInf.Tables("MAR_Objects").RejectChanges()
            m_dsSJ_PrjInf.Tables("MAR_Objects_Elements").RejectChanges()
        End If

        Call frmTAddObjGuide.Dispose()
        frmTAddObjGuide = Nothing
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	DelCalDataEle
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub DelCalDataEle(ByVal intRowNum As Integer, ByVal strCalDataTblName As String)
        ' Deletes one element's block of rows starting at row number intRowNum and renumbers the
        ' rows after it. The MEUID of the row at intRowNum picks the block; every later row with
        ' the same MEUID is deleted and each other row moves up by the number deleted so far.
        Dim dvSJCal As DataView
        Dim drCurr As DataRowView
        Dim uidCurrMEUID As Guid
        Dim intCurrRowSubtraction As Integer
        intCurrRowSubtraction = 0
        dvSJCal = New DataView(m_dsSJ_PrjInf.Tables("SJ_" & strCalDataTblName))
        ' Only rows from intRowNum downward are involved; rows above keep their numbers.
        dvSJCal.RowFilter = "SJCal_RowNo>=" & CStr(intRowNum)

        dvSJCal.Sort = "SJCal_RowNo"
        If dvSJCal.Count > 0 Then
            ' Example: lock row 6 and sub-element rows 7 and 8 of one element, balance row 9; all
            ' three are deleted and the balance row becomes 9 - 3 = 6.
            uidCurrMEUID = CType(dvSJCal.Item(0).Row.Item("SJCal_MEUID"), System.Guid)
            For Each drCurr In dvSJCal
                If uidCurrMEUID.Equals(drCurr.Row.Item("SJCal_MEUID")) Then
                    drCurr.Row.Delete()
                    intCurrRowSubtraction = intCurrRowSubtraction + 1
                Else
                    ' The shift uses the count of rows deleted before this row in sort order, so
                    ' the numbers stay contiguous.
                    drCurr.Row.Item("SJCal_RowNo") = CInteger(drCurr.Row.Item("SJCal_RowNo") - intCurrRowSubtraction, 0)
                End If
            Next
        End If
        Call dvSJCal.Dispose()
        dvSJCal = Nothing
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	CreateNewDataTable
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        dtSource               DataTable - (INPUT) Source Table
    ''' OUTPUT:	        DataTable               DataTable with copied rows
    ''' AREAS:	         
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Function CreateNewDataTable(ByVal dtSource As DataTable) As DataTable
        ' Returns a table with the source's schema, from Clone, and a value-by-value copy of each
        ' row; the copied rows are new rows of the result, not the source's rows.
        Dim row As DataRow
        Dim dtResult As DataTable
        Dim intCurrColNumber As Integer
        Dim intCurrRowNumber As Integer
        ' ---------------------END OF DECLEAR----------------------

        dtResult = dtSource.Clone()
        ' Columns are copied by index, which matches because Clone keeps the source's column
        ' order.
        For intCurrRowNumber = 0 To dtSource.Rows.Count - 1
            row = dtResult.NewRow()
            For intCurrColNumber = 0 To dtSource.Columns.Count - 1
                row.Item(intCurrColNumber) = dtSource.Rows(intCurrRowNumber).Item(intCurrColNumber)
            Next
            dtResult.Rows.Add(row)
        Next

        Return (dtResult)
    End Function

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	ShowTblCalcData
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        strMOName              String - (INPUT) 评估对象名称
    '''                 strMOUID               String - (INPUT) 评估对象标识 
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub ShowTblCalcData( _
            ByVal strMOName As String, _
            Optional ByVal strMOUID As String = "", _
            Optional ByVal bISRefreshCbx As Boolean = True)
        ' Loads the SJ_ table of strMOName into the calculation grid and shows the object's stored
        ' unit price, quantity and total. It sets m_strCurrentSJDataTblNm, which the editing and
        ' calculation methods rely on, and keeps m_intCellChangeCause at 1 while filling so grid
        ' writes are not treated as edits.
        Dim drMObject As DataRow        '  评估对象信息
        Dim drValue() As DataRow
        Dim drvData As DataRowView
        Dim dvCalData As DataView
        Dim intCalDataRowsCnt As Integer
        Dim intCalDataColsCnt As Integer
        Dim intCurrCol As Integer
        Dim intColumnIND As Integer
        Dim strCurrCalDataCol As String
        Dim ctsFixedRowPrice As C1.Win.C1FlexGrid.CellStyle
        Dim ctsAdjustRowPercent As C1.Win.C1FlexGrid.CellStyle
        Dim ctsAdjustElement As C1.Win.C1FlexGrid.CellStyle
        Dim ctsSubElement As C1.Win.C1FlexGrid.CellStyle
        Dim ctsBalanceRow As C1.Win.C1FlexGrid.CellStyle
        Dim objCellStyle As C1.Win.C1FlexGrid.CellStyle
        ' ---------------------END OF DECLEAR----------------------
        ' Fixed Row Style
        ctsFixedRowPrice = Me.cfgSJ_SpeciesList.Styles.Add("FIXROWPRICE")
        ctsFixedRowPrice.DataType = GetType(Double)
        ctsFixedRowPrice.Format = "#,###.##"
        ctsFixedRowPrice.ForeColor = Color.DodgerBlue
        ' Adjust Row Style
        ctsAdjustRowPercent = Me.cfgSJ_SpeciesList.Styles.Add("FIXROWADJ")
        ctsAdjustRowPercent.DataType = GetType(System.Int32)
        ' Shows an adjustment value over 100, so 105 appears as "105/100"; BeginEvaluateCalc
        ' multiplies by value/100 for these rows.
        ctsAdjustRowPercent.Format = "###\/\1\0\0"
        ctsAdjustRowPercent.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        ctsAdjustRowPercent.ForeColor = Color.DodgerBlue
        ' Set Lock Element Adjust Style
        ctsAdjustElement = Me.cfgSJ_SpeciesList.Styles.Add("LOCKELEADJ")
        ctsAdjustElement.DataType = GetType(System.Int32)
        ' Lock rows show the reverse ratio, so 105 appears as "100/105", matching the 100/value
        ' factor that BeginEvaluateCalc applies to them.
        ctsAdjustElement.Format = "\1\0\0\/###"
        ctsAdjustElement.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        ctsAdjustElement.ForeColor = Color.Black
        ctsAdjustElement.BackColor = Color.Gainsboro
        ' Set Subelement Adjust Style
        ctsSubElement = Me.cfgSJ_SpeciesList.Styles.Add("SUBELEADJ")
        ctsSubElement.DataType = GetType(System.Int32)
        ctsSubElement.Format = "###"
        ctsSubElement.ForeColor = Color.Black
        ' Set Balance Row Style
        ctsBalanceRow = Me.cfgSJ_SpeciesList.Styles.Add("BALANCE")
        ctsBalanceRow.DataType = GetType(System.Double)
        ctsBalanceRow.Format = "0.00"
        ctsBalanceRow.ForeColor = Color.Black


        ' Initialize flag
        m_intCellChangeCause = 1
        ' The grid is cleared before the load, so cells left untouched below show blank rather
        ' than values from the previous object.
        Me.cfgSJ_CalcData.Clear(C1.Win.C1FlexGrid.ClearFlags.All)

        ' 市场法预测计算表
        If AddSJCalTable(m_dsSJ_PrjInf, "SJ_" & strMOName) = 0 Then
            dvCalData = New DataView(m_dsSJ_PrjInf.Tables("SJ_" & strMOName))
            dvCalData.Sort = "SJCal_RowNo"
            ' 设定网格
            intCalDataRowsCnt = dvCalData.Count
            ' The grid has one column per table column and one row per table row plus the header,
            ' so grid row r and table row number r line up as long as SJCal_RowNo runs 1, 2, 3, …
            ' in order.
            intCalDataColsCnt = m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Columns.Count
            m_intSJCalDataColsCnt = intCalDataColsCnt
            Me.cfgSJ_CalcData.Enabled = True
            ' The cell-change cause was set to 1 just above; the grid is re-initialized and its
            ' columns defined while that holds.
            Call Initialize(Me.cfgSJ_CalcData, intCalDataRowsCnt + 1, intCalDataColsCnt, 1, 4, 30, 0)
            Call SetColData(Me.cfgSJ_CalcData, FLEXGRID_COLUMN_SJCAL_ROWUID, "SJCal_RowUID", 0, CELL_OBJECT, "", "", False, False, False)         ' 评估计算行标识
            Call SetColData(Me.cfgSJ_CalcData, FLEXGRID_COLUMN_SJCAL_ROWTYPE, "SJCal_RowType", 0, CELL_NUMBER, "", "", False, False, False)       ' 因素种类标识
            Call SetColData(Me.cfgSJ_CalcData, FLEXGRID_COLUMN_SJCAL_MEUID, "SJCal_MEUID", 0, CELL_OBJECT, "", "", False, False, False)           ' 因素标识
            Call SetColData(Me.cfgSJ_CalcData, FLEXGRID_COLUMN_SJCAL_ROWNO, "序号", 30, CELL_NUMBER, "", "", False, False, False)                 ' 评估计算行序号
            Call SetColData(Me.cfgSJ_CalcData, FLEXGRID_COLUMN_SJCAL_HEADNAME, "项目", 150, CELL_TEXTSTRING, "", "", False, False, True)
            ' Each comparable column is defined with its table column name, and StoreFlexGridEdit
            ' later reads the header cell of a column to find the table column to write.
            For intColumnIND = 5 To intCalDataColsCnt - 1
                strCurrCalDataCol = Trim(m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Columns(intColumnIND).ColumnName)
                Call SetColData(Me.cfgSJ_CalcData, intColumnIND, strCurrCalDataCol, 120, CELL_NOTHING, "", "", False, False, False)
            Next

            ' Rows are written in SJCal_RowNo order starting at grid row 1; the row-id column is
            ' left empty, and the object-name column supplies the caption.
            intCurrCol = 1
            For Each drvData In dvCalData
                Me.cfgSJ_CalcData(intCurrCol, FLEXGRID_COLUMN_SJCAL_ROWTYPE) = CInteger(drvData.Row.Item("SJCal_RowType"), 0)      ' 因素种类标识
                Me.cfgSJ_CalcData(intCurrCol, FLEXGRID_COLUMN_SJCAL_MEUID) = drvData.Row.Item("SJCal_MEUID")            ' 因素标识
                Me.cfgSJ_CalcData(intCurrCol, FLEXGRID_COLUMN_SJCAL_ROWNO) = CInteger(drvData.Row.Item("SJCal_RowNo"), 0)
                Me.cfgSJ_CalcData(intCurrCol, FLEXGRID_COLUMN_SJCAL_HEADNAME) = CString(drvData.Row.Item(strMOName), "")

                ' 逐行逐列装载数据
                For intColumnIND = 5 To intCalDataColsCnt - 1
                    strCurrCalDataCol = Trim(m_dsSJ_PrjInf.Tables("SJ_" & strMOName).Columns(intColumnIND).ColumnName)
                    Select Case CInteger(drvData.Row.Item("SJCal_RowType"), 0)
                        Case DB_SJCALROWTYPE_FIXROWPRICE
                            objCellStyle = ctsFixedRowPrice
                        Case DB_SJCALROWTYPE_FIXROWADJ
                            objCellStyle = ctsAdjustRowPercent
                        Case DB_SJCALROWTYPE_LOCKELEADJ
                            objCellStyle = ctsAdjustElement
                            ' Lock-element rows are read-only because AdjLockElement derives them
                            ' from their sub-element rows.
                            Me.cfgSJ_CalcData.Rows(intCurrCol).AllowEditing = False
                        Case DB_SJCALROWTYPE_SUBELEADJ
                            objCellStyle = ctsSubElement
                        Case DB_SJCALROWTYPE_BALANCE
                            objCellStyle = ctsBalanceRow
                    End Select
                    ' Every row's caption cell takes the grey lock-element style, and each value
                    ' cell takes the style chosen for its row type.
                    Me.cfgSJ_CalcData.SetCellStyle(intCurrCol, FLEXGRID_COLUMN_SJCAL_HEADNAME, ctsAdjustElement)
                    Me.cfgSJ_CalcData.SetCellStyle(intCurrCol, intColumnIND, objCellStyle)
                    ' A null balance weight is left blank and any other null is set to Nothing, so
                    ' both show empty; non-null values are loaded as Double and formatted by the
                    ' cell style.
                    If IsDBNull(drvData.Row.Item(strCurrCalDataCol)) Then
                        If CInteger(drvData.Row.Item("SJCal_RowType"), 0) = DB_SJCALROWTYPE_BALANCE Then
                        Else
                            Me.cfgSJ_CalcData(intCurrCol, intColumnIND) = Nothing
                        End If
                    Else
                        Me.cfgSJ_CalcData(intCurrCol, intColumnIND) = CDouble(drvData.Row.Item(strCurrCalDataCol), 0)
                    End If

                Next
                intCurrCol = intCurrCol + 1
            Next

            ' 读取评估结果
            If strMOUID = "" Then
                ' 从数据表中装载
                drValue = m_dsSJ_PrjInf.Tables("MAR_Objects").Select("MOName='" & Replace(strMOName, "'", "''") & "'")
                ' Without a GUID the object row is matched by name, and the text boxes are filled
                ' only when exactly one row matches.
                If drValue.Length = 1 Then
                    Me.txtSJ_EvaUnitPrice.Text = Format(CDouble(drValue(0).Item("MOUnitPrice"), 0), NUMBER_FORMAT_EVAPRICE)
                    Me.txtSJ_EvaCount.Text = Format(CDouble(drValue(0).Item("MOAccount"), 0), NUMBER_FORMAT_COUNTSIZE)
                    Me.txtSJ_EvaTotPrice.Text = Format(CDouble(drValue(0).Item("MOEvaPrice"), 0), NUMBER_FORMAT_EVAPRICE)
                End If
            Else
                ' 从数据表中装载
                drMObject = m_dsSJ_PrjInf.Tables("MAR_Objects").Rows.Find(GetGUIDByStr(strMOUID))
                ' With a GUID the row is found by key; if none matches, the text boxes keep their
                ' previous contents.
                If Not drMObject Is Nothing Then
                    Me.txtSJ_EvaUnitPrice.Text = Format(CDouble(drMObject.Item("MOUnitPrice"), 0), NUMBER_FORMAT_EVAPRICE)
                    Me.txtSJ_EvaCount.Text = Format(CDouble(drMObject.Item("MOAccount"), 0), NUMBER_FORMAT_COUNTSIZE)
                    Me.txtSJ_EvaTotPrice.Text = Format(CDouble(drMObject.Item("MOEvaPrice"), 0), NUMBER_FORMAT_EVAPRICE)
                End If

            End If
            ' When the combo is not reloaded (a combo selection), its item list stays as it is and
            ' only the selection is set below.
            If bISRefreshCbx Then
                Call LoadSJcbx_ObjNames()
                txtSJ_PrjName.Text = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectName"), "")
            End If
            Me.cbxSJ_ObjName.SelectedItem = strMOName
            ' From here on StoreFlexGridEdit, BeginEvaluateCalc and StoreCalResult work on this
            ' object's table and row.
            Me.m_strCurrentSJDataTblNm = strMOName

            Me.txtSJ_EvaCount.ReadOnly = False

            dvCalData.Dispose()
            dvCalData = Nothing
        Else
            ' When the table cannot be loaded the grid shrinks to a single cell, and the current
            ' object name keeps its previous value.
            Call Initialize(Me.cfgSJ_CalcData, 1, 1, 1, 1, 30, 0)
            MsgBox(USW_MOCALDATA_CANNOTFINDTABLE, MsgBoxStyle.Exclamation, Me.Text)
        End If
        ' Grid edits are handled again from this point.
        m_intCellChangeCause = 0
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	cbxSJ_ObjName_SelectionChangeCommitted
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub cbxSJ_ObjName_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxSJ_ObjName.SelectionChangeCommitted
        ' READ DATA FOR SELECTED OBJECT TO FORM
        Call ShowTblCalcData(Trim(CString(Me.cbxSJ_ObjName.SelectedItem, "")), "", False)
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	cfgSJ_CalcData_CellChanged
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    '''              03-8-5         !!!因计算相对耗时，故改为在完全结束时计算
    ''' -------------------------------------------------
    Private Sub cfgSJ_CalcData_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgSJ_CalcData.CellChanged
        ' ---------------------END OF DECLEAR----------------------

        Dim intCurrRowType As Integer
        Dim dblAdjustVal As Double
        Dim columnCount As Integer
        Dim varCurrVal As Object

        ' Reacts to a change in one calculation cell. Programmatic writes (cause 1) are ignored
        ' entirely; for a user edit (cause 0) the value is cleaned, stored and its lock row
        ' re-summed; for a Delete-key clear (cause 3) the cell is stored as null. Both handled
        ' cases end by recalculating the prices.
        intCurrRowType = CInteger(Me.cfgSJ_CalcData.Item(e.Row, FLEXGRID_COLUMN_SJCAL_ROWTYPE), 0)
        ' 根据改变原因加以判断
        Select Case m_intCellChangeCause
            ' Returning here also skips BeginEvaluateCalc, so loading the grid does not trigger
            ' recalculation.
            Case 1      ' 未改变
                Exit Sub
            Case 0      ' 正常的更改
                ' 直接更新试算表的数据
                ' 1、修整数据，保证符合数据要求
                ' 2、更新值
                If e.Col > FLEXGRID_COLUMN_SJCAL_HEADNAME Then
                    ' Only comparable columns are cleaned; the caption and metadata columns are
                    ' stored as trimmed text further down.
                    varCurrVal = Me.cfgSJ_CalcData.Item(e.Row, e.Col)
                    ' Adjustment and sub-element values are whole numbers; a magnitude over 999 is
                    ' replaced by 999, so 1500 becomes 999.
                    If intCurrRowType = DB_SJCALROWTYPE_FIXROWADJ Or intCurrRowType = DB_SJCALROWTYPE_SUBELEADJ Then
                        ' 如果是因素调节行或因素具体内容行，如果改变的内容过大，则调整
                        varCurrVal = CInteger(Me.cfgSJ_CalcData.Item(e.Row, e.Col), 0)
                        ' 如果当前值大于999，则设置为999
                        If Math.Abs(varCurrVal) > 999 Then
                            ' Setting cause 1 before writing back makes the re-entrant CellChanged
                            ' for that write return at once; the cause is set back to 0 after the
                            ' store below.
                            m_intCellChangeCause = 1
                            Me.cfgSJ_CalcData.Item(e.Row, e.Col) = 999
                            varCurrVal = 999
                        End If
                        ' A zero is stored as null and shown blank; BeginEvaluateCalc skips zero
                        ' and blank alike, so the price does not change.
                        If varCurrVal = 0 Then
                            m_intCellChangeCause = 1
                            Me.cfgSJ_CalcData.Item(e.Row, e.Col) = Nothing
                            varCurrVal = DBNull.Value
                        End If
                        ' A changed sub-element value changes its lock row. AdjLockElement reads
                        ' the sub-element values from the grid, which already holds the new value,
                        ' so it can run before this cell is stored.
                        If intCurrRowType = DB_SJCALROWTYPE_SUBELEADJ Then
                            AdjLockElement(CInteger(varCurrVal, 0), e.Row, e.Col)
                        End If
                    ElseIf intCurrRowType = DB_SJCALROWTYPE_BALANCE Then
                        ' 如果是平衡行，则考察总额是否会超过1
                        varCurrVal = CDouble(Me.cfgSJ_CalcData.Item(e.Row, e.Col), 0)
                        ' 如果值大于1，则设置为1
                        If varCurrVal > 1.0# Then
                            ' A single weight above 1 is capped at 1.
                            m_intCellChangeCause = 1
                            Me.cfgSJ_CalcData.Item(e.Row, e.Col) = 1.0#
                            varCurrVal = 1.0#
                        End If
                        ' 校验一行内的数据相加之和不能大于1
                        dblAdjustVal = 0
                        ' The whole balance row is summed from the grid, the new value included;
                        ' with 0.6 already in one column, typing 0.5 in another gives 1.1.
                        For columnCount = 5 To m_intSJCalDataColsCnt - 1
                            dblAdjustVal = dblAdjustVal + CDouble(Me.cfgSJ_CalcData.Item(e.Row, columnCount), 0)
                        Next
                        ' A row total over 1 sets this cell back to 0, shows the warning and
                        ' reopens the cell editor so the user can enter a smaller weight.
                        If dblAdjustVal > 1 Then
                            m_intCellChangeCause = 1
                            Me.cfgSJ_CalcData.Item(e.Row, e.Col) = 0.0#
                            varCurrVal = 0.0#
                            MsgBox(USW_CALC_TOTBALANCE_IS_OUTOFRANGE, MsgBoxStyle.Exclamation, Me.Text)
                            Me.cfgSJ_CalcData.StartEditing(e.Row, e.Col)
                        End If
                    End If
                Else
                    ' Caption and metadata columns are saved as trimmed text.
                    varCurrVal = Trim(CString(Me.cfgSJ_CalcData.Item(e.Row, e.Col), ""))
                End If

                ' The cleaned value, not the raw cell text, is written to the data row, so the
                ' table and the grid agree.
                Call StoreFlexGridEdit(e.Row, e.Col, varCurrVal)
                ' Restore cell change cause to "Natural"
                m_intCellChangeCause = 0
            ' Cause 3 comes from cfgSJ_CalcData_KeyDown; a cleared sub-element cell counts as 0
            ' when its lock row is re-summed.
            Case 3      ' 直接删除条目
                If intCurrRowType = DB_SJCALROWTYPE_SUBELEADJ Then
                    Call AdjLockElement(0, e.Row, e.Col)
                End If
                Call StoreFlexGridEdit(e.Row, e.Col, DBNull.Value)
                m_intCellChangeCause = 0
        End Select
        ' Recalculation runs after every handled edit, so the unit and total price always follow
        ' the table.
        Call BeginEvaluateCalc()
    End Sub


    ''' -------------------------------------------------
    ''' FUNCTION NAME:	StoreFlexGridEdit
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        intRow                 integer - (INPUT) 行编号
    '''                 intCol                 integer - (INPUT) 列编号
    '''                 objCellVal             value - (INPUT) 单元格值 
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub StoreFlexGridEdit(ByVal intRow As Integer, ByVal intCol As Integer, ByRef objCellVal As Object)
        ' Writes one cell value into the current SJ_ table. The table row is found by SJCal_RowNo
        ' equal to the grid row index, and the column by the text in the grid's header cell for
        ' intCol; Nothing is stored as DBNull.
        Dim dvTable As DataView
        ' ---------------------END OF DECLEAR----------------------

        dvTable = New DataView(m_dsSJ_PrjInf.Tables("SJ_" & m_strCurrentSJDataTblNm))
        ' Relies on grid row r holding the table row with number r, as ShowTblCalcData lays it
        ' out; when zero or several rows match, nothing is written.
        dvTable.RowFilter = "SJCal_RowNo=" & CStr(intRow)

        If dvTable.Count() = 1 Then
            If objCellVal Is Nothing Then
                dvTable(0).Row(Trim(CString(Me.cfgSJ_CalcData(0, intCol), ""))) = DBNull.Value
            Else
                dvTable(0).Row(Trim(CString(Me.cfgSJ_CalcData(0, intCol), ""))) = objCellVal
            End If
        End If

        Call dvTable.Dispose()
        dvTable = Nothing
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	StoreCalResult
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub StoreCalResult()
        ' Copies the three result text boxes into the MAR_Objects row named after the current
        ' table, which marks m_dsSJ_PrjInf as changed so the save prompts pick up the new prices.
        Dim drMOUpdate As DataRow()
        ' ---------------------END OF DECLEAR----------------------

        ' 退出时存储数值
        drMOUpdate = m_dsSJ_PrjInf.Tables("MAR_Objects").Select("MOName='" & Replace(m_strCurrentSJDataTblNm, "'", "''") & "'")
        ' The write happens only when exactly one object row has that name.
        If drMOUpdate.Length = 1 Then
            drMOUpdate(0).Item("MOUnitPrice") = CDouble(Me.txtSJ_EvaUnitPrice.Text, 0)
            drMOUpdate(0).Item("MOAccount") = CDouble(Me.txtSJ_EvaCount.Text, 0)
            drMOUpdate(0).Item("MOEvaPrice") = CDouble(Me.txtSJ_EvaTotPrice.Text, 0)
        End If
        drMOUpdate = Nothing

    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	cfgSJ_CalcData_KeyDown
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub cfgSJ_CalcData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cfgSJ_CalcData.KeyDown
        ' 按下删除键前调整改变原因
        Dim intRowCursor As Integer
        ' Clears the selected calculation cells on Delete, one cell at a time, through
        ' cfgSJ_CalcData_CellChanged with cause 3, so each cleared cell is stored as null and its
        ' lock row re-summed.
        Dim intColCursor As Integer

        If e.KeyCode = Keys.Delete Then
            If Me.cfgSJ_CalcData.Row > 0 And Me.cfgSJ_CalcData.Col > FLEXGRID_COLUMN_SJCAL_HEADNAME Then
                ' When the cursor row is a lock-element row nothing is cleared, since those values
                ' are derived; only the cursor row's type is checked, not every row in the
                ' selection.
                If CInteger(Me.cfgSJ_CalcData.Item(Me.cfgSJ_CalcData.Row, FLEXGRID_COLUMN_SJCAL_ROWTYPE), 0) <> DB_SJCALROWTYPE_LOCKELEADJ Then

                    ' The loops run from the cursor cell to the selection end, so they cover the
                    ' range when the selection extends down and to the right from the cursor.
                    For intRowCursor = Me.cfgSJ_CalcData.Row To Me.cfgSJ_CalcData.RowSel
                        For intColCursor = Me.cfgSJ_CalcData.Col To Me.cfgSJ_CalcData.ColSel
                            ' The cause is set again before each cell because the CellChanged case
                            ' for 3 resets it to 0 after storing.
                            m_intCellChangeCause = 3
                            Me.cfgSJ_CalcData.Item(intRowCursor, intColCursor) = Nothing
                        Next
                    Next
                End If
            End If
        End If
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	AdjLockElement
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        intRowNum              integer - (INPUT) 行号
    '''                 intColNum              integer - (INPUT) 列号
    '''                 intSubEleAdj           integer - (INPUT) 改变量 
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub AdjLockElement(ByVal intSubEleAdj As Integer, ByVal intRowNum As Integer, ByVal intColNum As Integer)
        ' Recomputes the lock row that owns the sub-element row intRowNum in column intColNum: 100
        ' plus the sum of the contiguous sub-element values below the lock row. The result is
        ' written to the grid and stored, and the caller's cause flag is restored afterwards.
        Dim intLoopRowNum As Integer
        Dim intSubRowNum As Integer
        Dim intLockEleAdjTemp As Integer
        Dim intCellStatus As Object

        ' 保存单元格原来的状态
        intCellStatus = m_intCellChangeCause
        ' 由子特性的调整值修改锁定特性的值
        ' 寻找前一个特性锁定行的位置
        For intLoopRowNum = intRowNum To 1 Step -1

            ' 第一次找到特性锁定行，添加其行数据并退出
            If CInteger(Me.cfgSJ_CalcData.Item(intLoopRowNum, FLEXGRID_COLUMN_SJCAL_ROWTYPE), 0) = DB_SJCALROWTYPE_LOCKELEADJ Then

                ' 计算特性锁定行的值
                intLockEleAdjTemp = 100
                ' 从本行开始向下寻找所有的特性具体内容行，并更改值
                For intSubRowNum = intLoopRowNum + 1 To Me.cfgSJ_CalcData.Rows.Count - 2
                    ' The scan starts at the row below the lock row and stops at the first row of
                    ' another type, and the grid's last row is never scanned. Example:
                    ' sub-elements 3 and -2 give 100 + 3 - 2 = 101.
                    If CInteger(Me.cfgSJ_CalcData.Item(intSubRowNum, FLEXGRID_COLUMN_SJCAL_ROWTYPE), 0) = DB_SJCALROWTYPE_SUBELEADJ Then
                        intLockEleAdjTemp = intLockEleAdjTemp + CInteger(Me.cfgSJ_CalcData.Item(intSubRowNum, intColNum), 0)
                    Else
                        ' 如果不是，代表已经到本锁定因素的最后一个特性内容行了
                        Exit For
                    End If
                Next

                ' 写入此单元格
                m_intCellChangeCause = 1
                ' Cause 1 keeps this write from re-entering the edit path, and StoreFlexGridEdit
                ' then stores the value in the table.
                Me.cfgSJ_CalcData.Item(intLoopRowNum, intColNum) = intLockEleAdjTemp
                Call StoreFlexGridEdit(intLoopRowNum, intColNum, intLockEleAdjTemp)
                Exit For
            End If
        Next
        ' Restores the caller's cause, so the remaining steps in cfgSJ_CalcData_CellChanged run
        ' with the value they expect.
        m_intCellChangeCause = intCellStatus
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	BeginEvaluateCalc
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub BeginEvaluateCalc()
        ' Computes the unit price from the current SJ_ table and writes unit price, total price
        ' and the object row. Each comparable column gives price × Π(adjustment/100) × Π(100/lock
        ' value) × balance weight, and the unit price is the sum over the columns.
        Dim dblAdjLockEleValue As Double
        Dim dblCurrentElementValue As Double
        Dim dvCalTable As DataView
        Dim drCurrMOptrVal As DataRowView
        Dim intCal_ColInd As Integer
        Dim strCurrCalDataCol As String

        dvCalTable = New DataView(m_dsSJ_PrjInf.Tables("SJ_" & m_strCurrentSJDataTblNm))
        dvCalTable.Sort = "SJCal_RowNo"
        ' RESET
        dblAdjLockEleValue = 0
        ' Columns from index 5 on are comparables; the view is re-filtered by row type for each
        ' column.
        For intCal_ColInd = 5 To dvCalTable.Table.Columns.Count - 1
            strCurrCalDataCol = Trim(dvCalTable.Table.Columns(intCal_ColInd).ColumnName)

            ' 操作序号列
            ' RESET
            dblCurrentElementValue = 0
            dvCalTable.RowFilter = "SJCal_RowType=" & DB_SJCALROWTYPE_FIXROWPRICE
            ' The first price row gives the base value; a blank or zero price leaves 0, so that
            ' column adds nothing. This row type must have at least one row.
            If CDouble(dvCalTable(0).Row(strCurrCalDataCol), 0) = 0 Then
            Else
                dblCurrentElementValue = CDouble(dvCalTable(0).Row(strCurrCalDataCol), 0)
            End If
            dvCalTable.RowFilter = "SJCal_RowType=" & DB_SJCALROWTYPE_FIXROWADJ
            For Each drCurrMOptrVal In dvCalTable
                If CInteger(drCurrMOptrVal.Row(strCurrCalDataCol), 0) = 0 Then
                Else
                    ' Each non-zero adjustment multiplies by value/100; example 5000 × 102/100 =
                    ' 5100.
                    dblCurrentElementValue = dblCurrentElementValue * CDouble(drCurrMOptrVal.Row(strCurrCalDataCol), 0) / 100
                End If
            Next

            dvCalTable.RowFilter = "SJCal_RowType=" & DB_SJCALROWTYPE_LOCKELEADJ
            For Each drCurrMOptrVal In dvCalTable
                If CInteger(drCurrMOptrVal.Row(strCurrCalDataCol), 0) = 0 Then
                Else
                    ' Each non-zero lock value multiplies by 100/value; example 5100 × 100/105 ≈
                    ' 4857.14.
                    dblCurrentElementValue = dblCurrentElementValue * (100 / CDouble(drCurrMOptrVal.Row(strCurrCalDataCol), 0))
                End If
            Next
            dvCalTable.RowFilter = "SJCal_RowType=" & DB_SJCALROWTYPE_BALANCE
            ' The column's balance weight is applied last; 4857.14 × 0.5 ≈ 2428.57, and a blank
            ' weight makes the column add nothing.
            dblCurrentElementValue = dblCurrentElementValue * CDouble(dvCalTable(0).Row(strCurrCalDataCol), 0)

            ' 将所有列的值相加，就得到总价值
            dblAdjLockEleValue = dblAdjLockEleValue + dblCurrentElementValue

        Next

        ' 对各种确定的单元格求和，将结果写入评估单价
        txtSJ_EvaUnitPrice.Text = Format(dblAdjLockEleValue, NUMBER_FORMAT_EVAPRICE)

        ' 如果中央评估面积不为空
        ' 中央单元格与总金额之积为总价格
        If CDouble(txtSJ_EvaCount.Text, 0) > 0 Then
            ' The total is updated only for a positive quantity; otherwise the previous total text
            ' stays as it was. Example 4928.57 × 120 = 591,428.40.
            txtSJ_EvaTotPrice.Text = Format(dblAdjLockEleValue * CDouble(txtSJ_EvaCount.Text, 0), NUMBER_FORMAT_EVAPRICE)
        End If

        ' 存储值到表单中
        Call StoreCalResult()

        Call dvCalTable.Dispose()
        dvCalTable = Nothing
    End Sub

    ''' <summary>
    ''' Quantity entry: ignored until an object is loaded; Enter formats the value and moves focus
    ''' to the total box, and other keys let through only digits, backspace and the decimal point.
    ''' </summary>
    Private Sub txtSJ_EvaCount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSJ_EvaCount.KeyPress
        If Me.m_strCurrentSJDataTblNm = "" Then Exit Sub
        If CStr(e.KeyChar) = vbCr Then
            ' Formatting with "###0.#" keeps one decimal place; an empty result is replaced by 1.
            Me.txtSJ_EvaCount.Text = Format(CDouble(Me.txtSJ_EvaCount.Text, 0), NUMBER_FORMAT_COUNTSIZE)
            If Me.txtSJ_EvaCount.Text = "" Then Me.txtSJ_EvaCount.Text = "1"
            Me.txtSJ_EvaTotPrice.Select()
        ElseIf Not Char.IsDigit(e.KeyChar) Then
            ' Character code 8 is backspace, which is let through for editing.
            If Asc(e.KeyChar) = 8 Then
                Exit Sub
            ElseIf e.KeyChar <> "."c Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' On leaving the quantity box the value is formatted and, if the unit price is non-zero, the
    ''' total is recalculated as unit price × quantity and written to the object row; any exception
    ''' here is caught and ignored.
    ''' </summary>
    Private Sub txtSJ_EvaCount_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSJ_EvaCount.Leave
        Try
            If Me.m_strCurrentSJDataTblNm = "" Then Exit Sub
            Me.txtSJ_EvaCount.Text = Format(CDouble(Me.txtSJ_EvaCount.Text, 0), NUMBER_FORMAT_COUNTSIZE)
            If Me.txtSJ_EvaCount.Text = "" Then Me.txtSJ_EvaCount.Text = "1"
            ' 中央单元格与总金额之积为总价格
            If CDouble(Me.txtSJ_EvaUnitPrice.Text, 0) <> 0 Then
                ' Example: unit price 4,928.57 and quantity 120 give a total of 591,428.40.
                Me.txtSJ_EvaTotPrice.Text = Format(CDouble(Me.txtSJ_EvaUnitPrice.Text, 0) * CDouble(Me.txtSJ_EvaCount.Text, 0), NUMBER_FORMAT_EVAPRICE)
                ' 存储值到表单/ 数据库
                Call StoreCalResult()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	LoadSJcbx_ObjNames
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub LoadSJcbx_ObjNames()
        ' 装载评估对象名称
        Dim dvMOInf As DataView
        ' Fills the calculation combo with every object name, trimmed and in MAR_Objects order;
        ' ShowTblCalcData and cbxSJ_ObjName_SelectionChangeCommitted rely on these names matching
        ' MOName.
        Dim drvCurr As DataRowView
        ' ---------------------END OF DECLEAR----------------------

        dvMOInf = New DataView(m_dsSJ_PrjInf.Tables("MAR_Objects"))
        ' Clearing first keeps reloads from adding names twice.
        If cbxSJ_ObjName.Items.Count > 0 Then cbxSJ_ObjName.Items.Clear()
        For Each drvCurr In dvMOInf
            Me.cbxSJ_ObjName.Items.Add(Trim(CString(drvCurr.Row.Item("MOName"), "")))
        Next
        drvCurr = Nothing
        Call dvMOInf.Dispose()
        dvMOInf = Nothing
    End Sub

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	AddSJCalTable
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        dsSJ           As DataSet - (IN/OUT) 试算数据集
    '''                 strTblName     String - (INPUT) 数据表名称
    ''' OUTPUT:	        integer
    ''' AREAS:	         
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Function AddSJCalTable(ByRef dsSJ As DataSet, ByVal strTblName As String) As Integer
        ' Makes sure table strTblName is in dsSJ, reading it from the project file only when
        ' absent; returns 0 when the table is present or was loaded, and returns 1 only when
        ' GetOneTableData returns 1.
        Dim blnFound As Boolean
        Dim dtCalData As DataTable                 ' 评估计算数据表
        ' ---------------------END OF DECLEAR----------------------
        blnFound = False
        ' 市场法数据表填充
        For Each dtCalData In dsSJ.Tables
            ' Matching uses the string = operator on the table name.
            If dtCalData.TableName = strTblName Then
                blnFound = True
                Exit For
            End If
        Next
        If Not blnFound Then

            ' A table that is already loaded is never read again, so in-memory edits to it are
            ' kept.
            If GetOneTableData(G_ProjectFileName, dsSJ, strTblName) = 1 Then Return (1)

        End If
        dtCalData = Nothing
        Return (0)
    End Function

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	IsSJTableExist
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        dsDataSet           DataSet - (INPUT) 数据集 
    '''                 strTableName        String - (INPUT) 表名
    ''' OUTPUT:	        布尔                布尔
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Function IsSJTableExist(ByVal dsDataSet As DataSet, ByVal strTableName As String) As Boolean
        ' Returns True when dsDataSet holds a table whose name equals strTableName exactly, using
        ' String.Equals, which compares case-sensitively.
        Dim blnFound As Boolean
        Dim dtCurrData As DataTable
        ' ---------------------END OF DECLEAR----------------------
        blnFound = False
        For Each dtCurrData In dsDataSet.Tables
            If dtCurrData.TableName.Equals(strTableName) Then
                blnFound = True
                Exit For
            End If
        Next
        dtCurrData = Nothing
        IsSJTableExist = blnFound
    End Function

    ''' -------------------------------------------------
    ''' FUNCTION NAME:	cfgSJ_SpeciesList_KeyPress
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub cfgSJ_SpeciesList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cfgSJ_SpeciesList.KeyPress
        ' Every non-digit key pressed on the species grid is marked handled.
        If Not Char.IsDigit(e.KeyChar) Then

            e.Handled = True
        End If
    End Sub


    ''' -------------------------------------------------
    ''' FUNCTION NAME:	cfgSJ_CalcData_KeyPressEdit
    ''' VISIBILITY:	    PRIVATE
    ''' INPUT:	        
    ''' OUTPUT:	         
    ''' AREAS:	        
    ''' CREATING DATE:	2003/12/20
    ''' MODIFICATION HISTORY
    ''' DATE	     AUTHOR		    DESC
    ''' -------------------------------------------------
    Private Sub cfgSJ_CalcData_KeyPressEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyPressEditEventArgs) Handles cfgSJ_CalcData.KeyPressEdit
    End Sub

End Class
