' Declares the controls, message texts, constants and per-window state for an MDI child form that
' shows receipt data in a grid, with undo and redo, subtotals, value adjustments, a balance check
' and an analysis view. The constructor builds the visual controls through InitializeComponent.
' Dispose releases the designer's component container before handing off to the base form. The
' WithEvents fields let event handlers attach by name to the context-menu commands, panels, date
' picker and text box.
Imports C1.Win.C1Report

Imports System
Imports System.Drawing
Imports System.Data.OleDb
Imports ADODB

Imports Microsoft.Office.Core

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Imports WELSALIA.clsAdjust
Imports WELSALIA.clsDefine
Imports WELSALIA.basStructDefine

Partial Public Class FrmReceiptData
	Inherits FrmMdiChild

	'***********************************************************************************************************
	'模块名称：FrmDataChild
	'
	'模块功能：采折后数据子窗体
	'***********************************************************************************************************

    Friend WithEvents C1EditMenu As C1.Win.C1Command.C1ContextMenu
    ''' <summary>
    ''' Holds the C1 commands so the context menu's command links can refer to them. Each link below
    ''' pairs with the command or submenu it displays.
    ''' </summary>
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdUndo As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdRedo As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Split As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdCopy As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdCut As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdPaste As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdFind As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdReplace As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Split1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' A submenu rather than a plain command, so add-data and add-subtotal appear as nested entries
    ''' under it.
    ''' </summary>
    Friend WithEvents C1Add As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1AddData As C1.Win.C1Command.C1Command
    Friend WithEvents C1AddSubtotal As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdDelRow As C1.Win.C1Command.C1Command
    Friend WithEvents PanelData As System.Windows.Forms.Panel
    Friend WithEvents pnltblEI_Info As System.Windows.Forms.Panel
    Friend WithEvents dtpFillDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtEvaPerson As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Both are Long and have no initializer, so they start at zero for each new form.
    ''' </summary>
    Private m_jsqCellChang As Long
    Private m_time As Long

#Region "定义常量"
	'Undo流水控制使用时间
	Private Const UNDO_TEXT_ENABLE_TRUE As String = "撤消"
	''' <summary>
	''' Paired enabled and disabled captions, so the undo and redo menu text can show whether
	''' another step is available.
	''' </summary>
	Private Const UNDO_TEXT_ENABLE_FALSE As String = "无法撤消"
	Private Const REDO_TEXT_ENABLE_TRUE As String = "重复"
	Private Const REDO_TEXT_ENABLE_FALSE As String = "无法重复"
    Private Const TEXT_DBNULL As String = "DBNull"                  '数据库空值

    '小计设置文字
    Private Const TEXT_SUBTOTAL As String = "小计"                  '小计
    ''' <summary>
    ''' Shown when a subtotal row cannot be added, for example when the chosen rows already belong
    ''' to another subtotal.
    ''' </summary>
    Private Const TEXT_WARNING_SUBTOTAL As String = "添加小计行失败!请确认您所选择的数据不在另一个小计中!"             '设置小计报错

    Private Const TEXT_WARNING_ADJUSTFZ As String = "你所选择的数据，存在不可负值调整的记录。"
    Private Const TEXT_WARNING_ADJUSTCXTZ As String = "没有可进行重分类调整的项!!"
    Private Const TEXT_WARNING_ADJUSTERR As String = "调整失败！"
    Private Const TEXT_WARNING_ADJUSTDATA As String = "请先选择整行数据"


    Private Const TEXT_ADJUST_IN As String = "{0}科目转入"   '转入
    Private Const TEXT_ADJUST_OUT As String = "转往{0}科目"    '转往
    Private Const TEXT_CXL As String = "成新率%"    '成新率
    ''' <summary>
    ''' The 15 to 100 bounds exist here only as message text, so changing the accepted 成新率 range
    ''' means changing this wording too.
    ''' </summary>
    Private Const TEXT_CXL_WARNING As String = "成新率范围是15-100,请重新输入!"  '成新率超过范围

    '平衡测试
    Private Const TEXT_PINHENG_HEAD As String = "平衡"              '平衡行的那列名字
    ''' <summary>
    ''' Caption for the balance row, whose expected relation is 资产总计 minus 负债总计 minus 净资产, with
    ''' TEXT_EQUAL joining the terms.
    ''' </summary>
    Private Const TEXT_PINHENG_NAME As String = "资产总计-负债总计-净资产"
    Private Const TEXT_ZCZJ As String = "资产总计"
    Private Const TEXT_FZZJ As String = "负债总计"
    Private Const TEXT_JZC As String = "净资产"
    Private Const TEXT_EQUAL As String = "="

    '"业务操作"按钮的Tag属性
    Private Const BTN_EDIT As Int32 = 1                             '编辑
    ''' <summary>
    ''' The tags run 1 to 10 with no gaps or duplicates, so a new operation button needs a fresh
    ''' number such as 11.
    ''' </summary>
    Private Const BTN_ADJUST As Int32 = 2                           '调整
    Private Const BTN_REPORT As Int32 = 3                           '报表
    Private Const BTN_OPTION As Int32 = 4                           '选项
    Private Const BTN_EXPORT As Int32 = 5                           '导出
    Private Const BTN_HELP As Int32 = 6                             '帮助
    Private Const BTN_CFLTZ As Int32 = 7                            '重分类调整
    Private Const BTN_FZTZ As Int32 = 8                             '负值调整
    Private Const BTN_SHOWALL As Int32 = 9                          '显示全表
    Private Const BTN_SORT As Int32 = 10                            '排序

    ''' <summary>
    ''' Three distinct view modes numbered 1 to 3; a mode field compared against them must hold one
    ''' of these values.
    ''' </summary>
    Private Const DATA_VIEW_ALL As Integer = 1                      '显示全表
    Private Const DATA_VIEW_FILTER As Integer = 2                   '筛选
    Private Const DATA_VIEW_ANALYSIS As Integer = 3                 '采折分析


    '数据GRID一页默认显示的行数（采折后）
    Private Const DATA_ROW_COUNT As Integer = 1

    '特殊行：“折余价值（评估基准日）~其中：按账面原值计算”不计入总行数
    Private Const SPECIAL_ROW_SYF_ROW17 As Integer = 17
    ''' <summary>
    ''' Six consecutive row numbers, 17 through 22, form the excluded block described above.
    ''' </summary>
    Private Const SPECIAL_ROW_SYF_ROW18 As Integer = 18
    Private Const SPECIAL_ROW_SYF_ROW19 As Integer = 19
    Private Const SPECIAL_ROW_SYF_ROW20 As Integer = 20
    Private Const SPECIAL_ROW_SYF_ROW21 As Integer = 21
    Private Const SPECIAL_ROW_SYF_ROW22 As Integer = 22

    ''' <summary>
    ''' Tab identifiers of 100 and 101 lie outside the 1 to 10 button tag range, so the two sets
    ''' cannot be confused.
    ''' </summary>
    Private Const TAB_DATA As Integer = 100
    Private Const TAB_ANALYSIS As Integer = 101
    Private Const CHART_AREA_Y_TEXT As String = "数据个数"              'CHART纵坐标文字

    ''' <summary>
    ''' Column names for the analysis table; ROWUID carries the row key next to the three analysis
    ''' columns.
    ''' </summary>
    Private Const ANALYSIS_COLUMN_ROWUID As String = "ROWUID"
    Private Const ANALYSIS_COLUMN_YZ As String = "原值分析"
    Private Const ANALYSIS_COLUMN_JZ As String = "净值分析"
    Private Const ANALYSIS_COLUMN_ZL As String = "账龄分析"

    Private Const ADJUST_CFL As String = "重分类调整"                   '重分类调整
    Private Const ADJUST_FZ As String = "负值调整"                      '负值调整

    Private Const FLEX_HEAD_NO As String = "序号"                       '表格序号
    Private Const FLEX_HEAD_DATAFROM As String = "数据来源"             '数据来源
    Private Const FLEX_DATAFROM_WIDTH As Integer = 100                  '数据来源显示宽度
    Private Const ANALYSIS_ZL_MAX_YEAR As Integer = 10                  '账龄最大年限


    Private Const STR_MSG_NOPRINTER As String = "检测到当前系统未安装打印机，请先安装打印机"

    '一页显示默认行数
    Private Const DEFAULT_ROWS_COUNT As Int32 = 21
#End Region

#Region "成员变量"
    '表名
    Private m_RecTBName As String
    '表对应的UID
    Private m_TBUID As Guid
    Private m_dtTable As DataTable
    '改变过列的宽度
    Private m_chgFDDisplyWidth() As Int32
    ''' <summary>
    ''' Goes with the width array above. That array is declared without bounds, so it stays Nothing
    ''' until ReDim sizes it and must not be indexed before then.
    ''' </summary>
    Private m_chgFDDisplyWidthFlag As Boolean
    Private m_intCellChangeCause As Integer  '标记Cell_Change的发生原因
    ''' <summary>
    ''' A structure, so assigning it copies the whole undo cell rather than sharing a reference.
    ''' </summary>
    Private m_structUndo As StructUndoCell

    ''' <summary>
    ''' These VB Collections are declared without New, so each is Nothing until assigned. Once
    ''' created, they are indexed from 1, not 0.
    ''' </summary>
    Private m_ColUndo As Collection
    Private m_Formular As Collection     '存储有公式的队列
    Private m_RowSubTotal As Collection
    Private m_Undo As clsUndo
    '采折前固定资产信息(设备名称，年限)
    'm_objOriginEIinf(0)：设备名称
    'm_objOriginEIinf(1)：所属行业
    'm_objOriginEIinf(2):年限
    Private m_objOriginEIinf(2)                 '采折前固定资产信息(设备名称，年限)
    Private m_bReLoad As Boolean
    Private m_frmFind As frmFind
    Private m_intTblType As Integer

    Private m_intTabTag As Integer
    Private m_strFilter As String
    Private m_strSort As String
    Private m_Dataset As DataSet

    ''' <summary>
    ''' Row numbers of the three totals used in the balance check. Each is zero until it is set.
    ''' </summary>
    Private m_intRowZCZJ As Integer   '资产总计的行号
    Private m_intRowFZZJ As Integer   '负债总计的行号
    Private m_intRowJZC As Integer    '净资产的行号

    Private m_bFormLoad As Boolean
    Private m_intFldDate As Integer
    Private m_intFldZl As Integer

    Private m_bShowDialog As Boolean
    Private m_intIsManualAdjust As Integer    '0表示没做值调整，1做过值调整，2做过重分类调整

    ''' <summary>
    ''' The seven Guid fields below are value types that default to Guid.Empty. An unset row id
    ''' therefore compares equal to Guid.Empty, not to Nothing.
    ''' </summary>
    Private m_dtFormulaInf As DataTable
    Private m_RowZXLID As Guid
    Private m_RowZXXSID As Guid
    Private m_RowXZID As Guid
    Private m_RowQMCZBXJZID As Guid
    Private m_RowYYZCBXJZID As Guid
    Private m_RowFJYXZCBXID As Guid
    Private m_RowXZHJID As Guid
    ''' <summary>
    ''' The explicit False matches the Boolean default and only makes the starting state visible.
    ''' </summary>
    Private m_blnMustClose As Boolean = False
    Private m_bAnalysisLoad As Boolean

    ''' <summary>
    ''' The analysis totals, maximum, minimum and count all start at zero, so a minimum found by
    ''' comparing against 0 would not pick up positive data.
    ''' </summary>
    Private m_dblAnalysisOrigin As Double               'ChartTag:采折前总原值
    Private m_dblAnalysisMax As Double
    Private m_dblAnalysisMin As Double
    Private m_intAnalysisCount As Integer
    Private m_intAnalysis As Integer
    Private m_dtAnalysis As DataTable
    Private m_bAnalysisYZ As Boolean

#End Region

    ''' <summary>
    ''' The designer's container for non-visual components. It can remain Nothing, which is why
    ''' Dispose checks it before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent creates and wires the WithEvents controls, so it must run before any
    ''' code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when called through Dispose(). Managed components are released
        ' only in that case, and a finalizer call skips them.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths, so the base form always frees its own resources after this class has
        ' released its components.
        MyBase.Dispose(disposing)
    End Sub

End Class
