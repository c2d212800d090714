' Declares the designer-held controls, constants and private state of an MDI child form that shows
' a report in a PrintPreviewControl through a C1Report, with a zoom context menu. Dispose releases
' the designer component container only on an explicit dispose, but always drops the table list,
' dataset and margins references before handing off to the base form. The constants fix defaults
' for paper, fonts, row counts, zoom limits and page-number placement. The fields carry the
' current table's identity, sort and filter strings, page counts and print-selection data, shared
' across preview and print.
Imports System.Data.Odbc
Imports C1.Win.C1Report
Imports ADODB
Imports System.Xml.XPath
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports C1.Win.C1Command
Imports System.Runtime.InteropServices
Imports System.Math

Partial Public Class frmRptChild
    Inherits WELSALIA.FrmMdiChild

    ''' <summary>
    ''' The WithEvents control fields are declared without New, so they stay Nothing until assigned;
    ''' InitializeComponent runs first, before the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call; on the finalizer path the managed
        ' component container is not touched.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' These three references are cleared on both the disposing and the finalizer path, unlike
        ' the component container above.
        m_TBList = Nothing
        m_DataSetUsed = Nothing
        m_ReportMargins = Nothing
        ' The base form is disposed last, after this class has released its own references.
        MyBase.Dispose(disposing)
    End Sub

    '窗体设计器所必需的。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1Split As C1.Win.C1Command.C1Command
    ''' <summary>
    ''' Preview surface that displays the rendered pages; it is the control the zoom commands act
    ''' on.
    ''' </summary>
    Friend WithEvents ppv As System.Windows.Forms.PrintPreviewControl
#Region "弹出菜单"
    ''' <summary>
    ''' Context menu whose entries are the command links below, each link wrapping one zoom command.
    ''' </summary>
    Friend WithEvents C1ZoomMenu As C1.Win.C1Command.C1ContextMenu

    Friend WithEvents c1clZoom200 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom200 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clZoom100 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom100 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clZoom75 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom75 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clZoom50 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom50 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clZoom25 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom25 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clFitWindow As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdFitWindow As C1.Win.C1Command.C1Command
    Friend WithEvents c1clOnePage As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdOnePage As C1.Win.C1Command.C1Command
    Friend WithEvents c1cmdTwoPage As C1.Win.C1Command.C1Command
    Friend WithEvents c1clTwoPage As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' The only link here without a matching command field.
    ''' </summary>
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
#End Region

    Friend WithEvents c1rMainReport As C1.Win.C1Report.C1Report

#Region "常量"
    '按钮
    Private Const BAR1_BTN_ZOOM As Integer = 1  '缩放大小
    Private Const BAR1_BTN_ZOOM_OUT As Integer = 2   '缩小
    Private Const BAR1_BTN_ZOOM_IN As Integer = 3    '放大
    Private Const BAR1_BTN_PREVIOUS_PAGE As Integer = 4  '上一页
    Private Const BAR1_BTN_NEXT_PAGE As Integer = 5  '下一页
    Private Const BAR2_BTN_SETTING As Integer = 6   '设置
    Private Const BAR2_BTN_PRINT As Integer = 7 '打印
    Private Const BAR2_BTN_HELP As Integer = 8  '帮助
    Private Const BAR2_BTN_ROW As Integer = 9
    Private Const BAR1_BTN_REFERLSH As Integer = 10   '刷新
    Private Const BAR2_BTN_ROWDEFAULT As Integer = 11

    '报表纸张，页边距
    Private Const CONST_A4_X As Double = 11    '行
    Private Const CONST_A4_Y As Double = 7.5    '列
    ''' <summary>
    ''' Standard twips per inch: half an inch is 0.5 × 1440 = 720 twips.
    ''' </summary>
    Private Const CONST_INCH_TWIPS As Integer = 1440    '1英寸的缇数
    Private Const CONST_STR_T1 As String = "表1"
    Private Const CONST_STR_T2 As String = "表2"
    Private Const CONST_STR_T11 As String = "表11"
    Private Const COSNT_STR_COLNAME As String = "编号"


    '默认字体和字号
    Private Const PPC_REPORT_FONTNAME As String = "宋体"
    Private Const PPC_REPORT_FONTSIZE As Double = 8
    ''' <summary>
    ''' Starting from the default size 8 and stepping down 0.5 each time, the floor of 4 is reached
    ''' after (8 − 4) / 0.5 = 8 steps.
    ''' </summary>
    Private Const PPC_REPORT_FONTSIZE_MINUS_STEP As Double = 0.5  '每行递减的字号
    Private Const PPC_REPORT_SMALL_FONTSIZE As Double = 4 '字体极限值
    ''' <summary>
    ''' Larger default body font used when the current table is the "表1" case.
    ''' </summary>
    Private Const PPC_REPORT_FONTSIZE_T1 As Double = 10.5

    '报表标题字体和字号
    Private Const PPC_TITLE_FONTNAME As String = "黑体"
    Private Const PPC_TITLE_FONTSIZE As Double = 16

    '纸张大小，纸张方向，四个页边距
    Private Const PPC_DOCUMENT_PAPERSIZE As String = "A4"
    Private Const PPC_DOCUMENT_ORIENTATION As Integer = 2 ' 1-Portrait，2-Landscope
    Private Const PPC_DOCUMENT_MARGIN_LEFT As Integer = 50
    Private Const PPC_DOCUMENT_MARGIN_TOP As Integer = 50
    Private Const PPC_DOCUMENT_MARGIN_RIGHT As Integer = 50
    Private Const PPC_DOCUMENT_MARGIN_BOTTOM As Integer = 50

    '标题和字段间距
    Private Const PPC_MARGIN As Integer = 10

    'Detail每个字段间距
    Private Const PPC_FIELD_MARGIN As Integer = 50

    'Detail每个字段的超链接底边线的宽
    Private Const PPC_DETAIL_LINEWIDTH As Integer = 10


    'Detail默认的行数，最小行数和最大行数 
    '修改时需增加D列的名称
    Private Const PPC_DETAIL_DEF_ROWS As Integer = 20
    ''' <summary>
    ''' Default rows per page for the "表1" case, set apart from the general default of 20.
    ''' </summary>
    Private Const PPC_DETAIL_DEF_ROWS_T1 As Integer = 16
    Private Const PPC_DETAIL_MIN_ROWS As Integer = 20
    ''' <summary>
    ''' Rows per page are meant to stay between 20 and 40.
    ''' </summary>
    Private Const PPC_DETAIL_MAX_ROWS As Integer = 40
    'Header占行数
    Private Const PPC_HEADER_ROWS As Integer = 9

    'Footer占行数
    Private Const PPC_FOOTER_ROWS As Integer = 6


    '报表预览
    Private Const BUZY_MSG As String = "正在生成报表，请稍候再试!!"
    Private Const WARNING_NO_PRINTER As String = "检测到当前系统未安装打印机，请先安装打印机"

    'Zooming 缩放范围默认值设置
    '缩放范围增减量
    Private Const PPV_ZOOM_SCOPE As Double = 0.05
    '初值
    Private Const PPV_ZOOM_INIT As Double = 0.7
    ''' <summary>
    ''' With a step of 0.05 from the initial 0.7, zooming in reaches 2 after 26 steps and zooming
    ''' out reaches 0.25 after 9 steps.
    ''' </summary>
    Private Const PPV_ZOOM_MAX As Double = 2
    Private Const PPV_ZOOM_MIN As Double = 0.25

    Private Const PPV_NO_COL_WIDTH As Integer = 30

    Private Const PPV_SJF_NO_COL_WIDTH As Integer = 500
    ''' <summary>
    ''' Equals Integer.MaxValue, the largest 32-bit signed integer.
    ''' </summary>
    Private Const TMP_NEW_ROWNO32 As Integer = 2147483647

    '从word返回当前的页码
    '定义COM中的定义，作为入参,wdStatisticPages
    Private Const WORD_REFERENCE As Integer = 10
    '行字段的名称
    Private Const ROW_FIELD_INDEX As String = "Index"

    ' 三个位置，1、2、3分别表示
    ' 逐页在左下方显示 第i页共n页
    ' 逐页在右下方显示
    ' 只在打印表头之后打印一次 第i页共n页
    ' 0表示不显示
    Private Const PAGENUM_POSITION_DOWNLEFT As Integer = 1
    Private Const PAGENUM_POSTITON_DOWNMIDDLE As Integer = 2
    Private Const PGAGENUM_POSTION_DOWNRIGHT As Integer = 3
    Private Const PGAGENUM_NONE As Integer = 0

    '中间合计公式中的种类  合计 折算量
    Private Const ZZL_TYPE_XJ As Integer = 1
    Private Const ZZL_TYPE_HJ As Integer = 2

    Private Const NEARLY_ZERO As Double = 0.000001
    Private Const KUANDU_XIUZHEN As Double = 1

    '定义bInt字符串是为了c1rMainReport实例化的时候，把所有自定义字段(field1)内容赋值为bInt，
    '解决按照字符串排序的弊端
    Private Const IS_INT As String = "bInt"

#End Region

    ''' <summary>
    ''' Declared with ThreadDoneEventHandler; a handler on the owning form receives it when raised.
    ''' </summary>
    Public Event ThreadDone As ThreadDoneEventHandler '专门的线程完成事件

#Region "私有变量"
    '1 体积量  2 折算量
    Private m_ReportType As Integer

    ''' <summary>
    ''' One Guid per table; m_TBUID below identifies the table currently shown.
    ''' </summary>
    Private m_ALLTBUID() As Guid  '所有表的UID
    '当前表
    Private m_TBUID As Guid
    Private m_TBName As String
    Private m_TBType As Integer
    Private m_TBLevel As Integer

    ''' <summary>
    ''' Untyped ArrayList, so items must be cast when read; cleared in Dispose.
    ''' </summary>
    Private m_TBList As ArrayList   '描述上级数据表
    Private m_DataSetUsed As DataSet
    Private m_DataSetUsedReplace As DataTable
    ''' <summary>
    ''' Sorted view of the data; it works with m_TableSortStr and m_TableFilterStr below.
    ''' </summary>
    Private m_DataViewUsed As DataView '表示已排序的数据表
    '每页行数
    Private m_DetailRows As Integer
    '每个detail高度
    Private m_DetailHeight As Double
    '页边距
    Private m_ReportMargins As Printing.Margins
    Private m_TableSortStr As String '表排序字符串
    Private m_TableFilterStr As String '表过滤字符串
    Private dvTBField As DataView '字段数据表

    ''' <summary>
    ''' Starts True and marks the first preview of the report.
    ''' </summary>
    Private blnInitialize As Boolean = True '标示是否是第一次阅览报表
    '用于Pages的预览,取其绝对值为实际总页数
    Private m_intPageAll As Integer = 1
    ''' <summary>
    ''' Index of the current table; starts at 0.
    ''' </summary>
    Private intTableCurrent As Integer = 0
    '固定宽度，所有表头的宽度固定，防止打印过程中出现表头宽度变化，主要是考虑的贯套量c列
    Private m_dblTZBColWidthRate() As Double

    Private dtCur As DataTable

    ''' <summary>
    ''' Takes one of the PAGENUM_ constants: 0 for none, 1 to 3 for a position.
    ''' </summary>
    Private m_intPageNumPos As Integer
    '指定起始打印页码
    Private m_intPageStart As Integer
    '打印时选定的页码集合字符串
    Private m_strPrintPageSelect As String
    '是否用户自定义了每页的页码
    Private m_blnCustomKMPageNum As Boolean = False

    '保存所有的需要打印的表所在的页码集合
    Private m_CollectPrtTbl As Collection
    ''' <summary>
    ''' Structure type from basGlobalVar, holding one table's print information.
    ''' </summary>
    Private m_StructPrtTbl As basGlobalVar.StructPrintTable
    '用于Pages的预览,取其绝对值为实际总页数，当前表的总页数
    Private m_intCurTblPageAll As Integer
    '之前所有表的页数
    Private m_intPreTblPageAll As Integer

    '专门用来预览时候，所有用户输入的页码的数组
    Private m_strPrintPage() As String
    Private m_intSelectPrintPage() As Integer

    '对所有函数的引用必须传参的形式传参
    '不是有函数来实现，就是以下面的变量保存
    '控制打印设置PrintPage是否重入，当PrintPage(含有ppv.printpreviewcontrol或者PrintPage事件)执行过程中会出现PrintReport函数执行完毕之后ppv_StartPageChanged事件函数才执行的奇怪现象或预览页面跟页面设置不成功问题，程序强制再次触发一把PrintPage，所以可能会导致预览第一页出现异常状况，
    '所以强制重入，重新调用PrintPage函数，所以会出现PrintPage函数重入，所以加一个变量控制（少调用两次）
    Private m_blnPPVISRendering As Boolean = False
    '是否打印空表
    Private m_blnIsPrintEmptyTbl As Boolean = False
    '是否按列打印
    Private m_blnIsColPrint As Boolean = False

    Private m_PageNo As Integer

    '是否按照双面打印
    Private m_blnTowPage As Boolean

    '用于双面打印的时候计算双面页码，传入PRINTREPORT函数的入参
    Private m_CllPrintTblsInfo As Collection
    '用于保存实际“体积量折算量的字段名称”只用于中间页码现实
    Private m_strZZLRptFldName As String
    '用于保存计算量（2个double）返回PrintReport函数
    Private m_dblZZLRptFldValue() As Double
    '标记是否关闭
    Private m_blnPrintTask As Boolean
    '标记打印时候每个表起始的位置,用于双面打印的时候判断，基数
    Private m_intPageOriginStart As Integer
    '用于保存真正需要预测的年数
    '这个值根据预测的实际情况是可以发生改变的，真正使用要跟全局的年数对照，取小值
    Private m_intForecastYears As Integer

    '标记窗口是否已创建
    Private m_formCancelPrint As frmCancelPrint

    ''' <summary>
    ''' A System.Drawing.Printing controller, which decides how a PrintDocument's pages are
    ''' produced.
    ''' </summary>
    Private m_PC As PrintController

    Private m_intBtnClick As Integer
#End Region

End Class
