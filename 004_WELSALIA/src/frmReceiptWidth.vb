' Declares the members of an MDI child form that inherits FrmMdiChild and edits a table through
' two ExtFlexGrid grids. Its panels group data entry, analysis and manual adjustment, and its C1
' commands, command links and menus drive editing, undo/redo and adjustments. Constants hold the
' interface strings, the button, tab and view-mode identifiers and the analysis column names.
' Private fields keep the state that the form's handlers share: the working DataTable and DataSet,
' undo records, filter and sort strings, total-row positions and histogram statistics. The
' constructor builds the controls through InitializeComponent, and Dispose releases the components
' container before the base form.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports C1.Win.C1Command.C1CommandHolder
Imports C1.Win.C1Command
Imports UFO.RPT2004
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Imports ADODB

Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild

    ''' <summary>
    ''' WithEvents makes any handler declared with Handles on these fields attach to whatever object
    ''' is assigned to the field, so replacing an instance moves its handlers to the new object.
    ''' </summary>
    Friend WithEvents C1AddData As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdDelRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents PanelData As System.Windows.Forms.Panel
    Friend WithEvents pnltblEI_Info As System.Windows.Forms.Panel
    Friend WithEvents C1Add As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents dtpFillDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtEvaPerson As System.Windows.Forms.TextBox
    Friend WithEvents txtFillPerson As System.Windows.Forms.TextBox
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents lblFillDate As System.Windows.Forms.Label
    Friend WithEvents lblEvaPerson As System.Windows.Forms.Label
    Friend WithEvents lblFillPerson As System.Windows.Forms.Label
    Friend WithEvents C1Split1 As C1.Win.C1Command.C1Command
    Friend WithEvents PanelAnalysis As System.Windows.Forms.Panel
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents PanelAnalysisTool As System.Windows.Forms.Panel
    Friend WithEvents PanelManulAdjust As System.Windows.Forms.Panel
    Friend WithEvents C1cmdReplace As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cfgDataTotal As ExtFlexGrid
    Friend WithEvents cfgTableData As ExtFlexGrid
    Friend WithEvents cmdReCalcCol As C1.Win.C1Command.C1Command
    Friend WithEvents C1cmdFind As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowToolHead As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdPaste As C1.Win.C1Command.C1Command
    Friend WithEvents C1AddSubtotal As C1.Win.C1Command.C1Command
    Friend WithEvents C1cmdAddChildRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdDelChildRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1cmdCut As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdCopy As C1.Win.C1Command.C1Command
    Friend WithEvents C1EditMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdUndo As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdRedo As C1.Win.C1Command.C1Command
    Friend WithEvents C1Split As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink

#Region "Variable"
    Private m_jsqCellChang As Long

    Private m_time As Long
#End Region

#Region "Const Value"
    ''' <summary>
    ''' Each pair gives one caption for when an undo or redo step is available and one for when it
    ''' is not.
    ''' </summary>
    Private Const UNDO_TEXT_ENABLE_TRUE As String = "撤消"
    Private Const UNDO_TEXT_ENABLE_FALSE As String = "无法撤消"
    Private Const REDO_TEXT_ENABLE_TRUE As String = "重复"
    Private Const REDO_TEXT_ENABLE_FALSE As String = "无法重复"

    Private Const TEXT_DBNULL As String = "DBNull"
    Private Const TEXT_SUBTOTAL As String = "小计"
    Private Const TEXT_WARNING_SUBTOTAL As String = "添加小计行失败!请确认您所选择的数据不在另一个小计中!"
    Private Const TEXT_WARNING_ADJUSTFZ As String = "你所选择的数据，存在不可负值调整的记录。"
    Private Const TEXT_WARNING_ADJUSTCXTZ As String = "没有可进行重分类调整的项!!"
    Private Const TEXT_WARNING_ADJUSTERR As String = "调整失败！"
    Private Const TEXT_WARNING_ADJUSTDATA As String = "请先选择整行数据"
    ''' <summary>
    ''' {0} is a composite-format placeholder. String.Format puts the inserted value at the start of
    ''' TEXT_ADJUST_IN and in the middle of TEXT_ADJUST_OUT, so one value fills both sides of a
    ''' transfer.
    ''' </summary>
    Private Const TEXT_ADJUST_IN As String = "{0}科目转入"
    Private Const TEXT_ADJUST_OUT As String = "转往{0}科目"
    Private Const TEXT_CXL As String = "成新率%"
    Private Const TEXT_CXL_WARNING As String = "成新率范围是15-100,请重新输入!"

    ''' <summary>
    ''' The balance label writes its check as a subtraction of the three totals named by TEXT_ZCZJ,
    ''' TEXT_FZZJ and TEXT_JZC. For example, assets 100, liabilities 60 and net assets 40 give
    ''' 100-60-40 = 0.
    ''' </summary>
    Private Const TEXT_PINHENG_HEAD As String = "平衡"
    Private Const TEXT_PINHENG_NAME As String = "资产总计-负债总计-净资产"
    Private Const TEXT_ZCZJ As String = "资产总计"
    Private Const TEXT_FZZJ As String = "负债总计"
    Private Const TEXT_JZC As String = "净资产"
    Private Const TEXT_EQUAL As String = "="

    ''' <summary>
    ''' Button identifiers run 1 to 10 with no gaps or repeats, so each value maps to exactly one
    ''' button.
    ''' </summary>
    Private Const BTN_EDIT As Integer = 1
    Private Const BTN_ADJUST As Integer = 2
    Private Const BTN_REPORT As Integer = 3
    Private Const BTN_OPTION As Integer = 4
    Private Const BTN_EXPORT As Integer = 5 'btnExport
    Private Const BTN_HELP As Integer = 6
    '重分类调整数据
    Private Const BTN_CFLTZ As Integer = 7
    Private Const BTN_FZTZ As Integer = 8
    Private Const BTN_SHOWALL As Integer = 9
    Private Const BTN_SORT As Integer = 10

    ''' <summary>
    ''' Three distinct view-mode values. The field m_intDataViewMode is typed Object rather than
    ''' Integer.
    ''' </summary>
    Private Const DATA_VIEW_ALL As Integer = 1
    Private Const DATA_VIEW_FILTER As Integer = 2
    Private Const DATA_VIEW_ANALYSIS As Integer = 3

    Private Const DATA_ROW_COUNT As Integer = 1
    Private Const SPECIAL_ROW_SYF_ROW17 As Integer = 17
    Private Const SPECIAL_ROW_SYF_ROW18 As Integer = 18
    Private Const SPECIAL_ROW_SYF_ROW19 As Integer = 19
    Private Const SPECIAL_ROW_SYF_ROW20 As Integer = 20
    Private Const SPECIAL_ROW_SYF_ROW21 As Integer = 21
    Private Const SPECIAL_ROW_SYF_ROW22 As Integer = 22

    ''' <summary>
    ''' Tab tags start at 100, so they never collide with the BTN_ values 1–10 or the DATA_VIEW_
    ''' values 1–3.
    ''' </summary>
    Private Const TAB_DATA As Integer = 100
    Private Const TAB_ANALYSIS As Integer = 101

    Private Const CHART_AREA_Y_TEXT As String = "数据个数"

    ''' <summary>
    ''' ROWUID names the row-key column, and the three other names head the analysis columns that
    ''' sit beside it.
    ''' </summary>
    Private Const ANALYSIS_COLUMN_ROWUID As String = "ROWUID"
    Private Const ANALYSIS_COLUMN_YZ As String = "原值分析"
    Private Const ANALYSIS_COLUMN_JZ As String = "净值分析"
    Private Const ANALYSIS_COLUMN_ZL As String = "账龄分析"

    Private Const ADJUST_CFL As String = "重分类调整"
    Private Const ADJUST_FZ As String = "负值调整"

    ''' <summary>
    ''' These two headings and the fixed width of 100 describe the grid's extra leading columns.
    ''' </summary>
    Private Const FLEX_HEAD_NO As String = "序号"
    Private Const FLEX_HEAD_DATAFROM As String = "数据来源"
    Private Const FLEX_DATAFROM_WIDTH As Integer = 100

    '账龄分析最大计算年
    Private Const ANALYSIS_ZL_MAX_YEAR As Integer = 10


    Private Const STR_MSG_NOPRINTER As String = "检测到当前系统未安装打印机，请先安装打印机"

    Private Const DEFAULT_ROWS_COUNT As Integer = 21

#End Region

#Region "Variable"
    Private m_RecTBName As String 'xbb表名（记录系统正在使用的界面信息）
    Private m_TBUID As Guid

    '当前路基2007工作的数据表
    Private m_dtTable As DataTable

    ''' <summary>
    ''' The array is declared without bounds, so it is Nothing until it is given a size with ReDim.
    ''' The Boolean beside it starts as False.
    ''' </summary>
    Private m_chgFDDisplyWidth() As Integer
    Private m_chgFDDisplyWidthFlag As Boolean

    '当前选中单元格信息
    Private m_intCellChangeCause As Integer

    '操作记录结构
    Private m_structUndo As StructUndoCell

    ''' <summary>
    ''' These three Collection fields, like the other reference-type fields here, are Nothing until
    ''' they are assigned, so code that reads them first has to create them.
    ''' </summary>
    Private m_ColUndo As Collection
    Private m_Formular As Collection
    Private m_RowSubTotal As Collection

    Private m_Undo As clsUndo

    Private m_intDataViewMode As Object

    ''' <summary>
    ''' VB array bounds are inclusive, so upper bound 2 gives three Object slots, indexes 0 through
    ''' 2.
    ''' </summary>
    Private m_objOriginEIinf(2) As Object

    '判断是否是更改小数位数后重新加载数据
    Private m_bReLoad As Boolean

    Private m_frmFind As frmFind

    Private m_intTblType As Integer

    Private m_intTabTag As Integer

    '筛选字符串
    Private m_strFilter As String

    Private m_strSort As String

    '查找和排序所用的datview
    Private m_Dataset As DataSet

    '用来保存资产总计和负债总计的行号
    Private m_intRowZCZJ As Integer
    Private m_intRowFZZJ As Integer
    Private m_intRowJZC As Integer

    Private m_bFormLoad As Boolean

    Private m_intFldDate As Integer

    Private m_intFldZl As Integer

    Private m_bShowDialog As Boolean

    Private m_intIsManualAdjust As Integer

    Private m_dtFormulaInf As DataTable

    ''' <summary>
    ''' Guid row identifiers kept alongside the form's state.
    ''' </summary>
    Private m_RowZXLID As Guid
    Private m_RowZXXSID As Guid
    Private m_RowXZID As Guid
    Private m_RowQMCZBXJZID As Guid
    Private m_RowYYZCBXJZID As Guid
    Private m_RowFJYXZCBXID As Guid
    Private m_RowXZHJID As Guid
    ''' <summary>
    ''' A field initializer runs during construction, before the body of Sub New, so this flag is
    ''' already False when InitializeComponent starts.
    ''' </summary>
    Private m_blnMustClose As Boolean = False

#End Region


#Region "变量 - 分析"
    ''' <summary>
    ''' The analysis fields default to 0 or False until analysis code fills them. m_dblAnalysisMax
    ''' and m_dblAnalysisMin both start at 0, not at extreme values.
    ''' </summary>
    Private m_bAnalysisLoad As Boolean

    '原始数据数量
    Private m_dblAnalysisOrigin As Double

    '最大值,最小值,计算个数值
    Private m_dblAnalysisMax As Double
    Private m_dblAnalysisMin As Double
    Private m_intAnalysisCount As Integer

    '表示默认直方图生成的个数
    Private m_intAnalysis As Integer

    Private m_dtAnalysis As DataTable

    '分析的时候判断是按照原值分析,还是净值分析
    '原值分析 = true
    Private m_bAnalysisYZ As Boolean

#End Region

    ''' <summary>
    ''' The Dispose override disposes this container together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent creates and wires the declared controls. Any code that touches a control
    ''' must run after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The components container is disposed only when disposing is True, which is the explicit
    ''' Dispose call. The finalizer path passes False and leaves managed objects alone.
    ''' MyBase.Dispose runs last in both cases, so the container is released before the base form
    ''' tears down.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
