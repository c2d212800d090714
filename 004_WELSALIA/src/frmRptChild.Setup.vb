' Builds a print preview of one or more tables inside an MDI child form. One of three constructors
' records the source: a single DataTable with column width ratios, a collection of print-table
' descriptors, or one table GUID with sort, filter and page strings. On Load the form checks for
' an installed printer and calls Report_Load for the entry at intTableCurrent in the parallel
' arrays m_ALLTBUID and m_strPrintPage. Report_Load picks the heading, table name and detail-row
' count from m_ReportType, then runs InitializeReportForm, FormatReportData and
' CreateReportDefinitions. The finished c1rMainReport document is then bound to the preview
' control.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.Win.C1Chart
Imports ADODB
Imports System.Math
Imports System.Drawing.Printing

Partial Public Class frmRptChild
    Inherits WELSALIA.FrmMdiChild

    '报表的字体与大小

    Private DEFAULT_ROW_BACKCOLOR As System.Drawing.Color = System.Drawing.Color.White '缺省行背景色（白色）

    Private SUBTOTALSOURCE_ROW_BACKCOLOR As System.Drawing.Color = System.Drawing.Color.LightGray '小计表源行背景色（灰色）
    Private SUBTOTAL_ROW_BACKCOLOR As System.Drawing.Color = System.Drawing.Color.DarkGray '小计表小计行背景色（灰色）

    '选择表格添加到打印中

    '支持在一排连续打印多张表

    '按钮的判断  m_intBtnClick=0不可见，=1可见，=2不预览，不改变字体

#Region "Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRptChild))
        Me.C1ZoomMenu = New C1.Win.C1Command.C1ContextMenu()
        Me.c1clZoom200 = New C1.Win.C1Command.C1CommandLink()
        Me.c1cmdZoom200 = New C1.Win.C1Command.C1Command()
        Me.c1clZoom100 = New C1.Win.C1Command.C1CommandLink()
        Me.c1cmdZoom100 = New C1.Win.C1Command.C1Command()
        Me.c1clZoom75 = New C1.Win.C1Command.C1CommandLink()
        Me.c1cmdZoom75 = New C1.Win.C1Command.C1Command()
        Me.c1clZoom50 = New C1.Win.C1Command.C1CommandLink()
        Me.c1cmdZoom50 = New C1.Win.C1Command.C1Command()
        Me.c1clZoom25 = New C1.Win.C1Command.C1CommandLink()
        Me.c1cmdZoom25 = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.C1Split = New C1.Win.C1Command.C1Command()
        Me.c1clFitWindow = New C1.Win.C1Command.C1CommandLink()
        Me.c1cmdFitWindow = New C1.Win.C1Command.C1Command()
        Me.c1clOnePage = New C1.Win.C1Command.C1CommandLink()
        Me.c1cmdOnePage = New C1.Win.C1Command.C1Command()
        Me.c1clTwoPage = New C1.Win.C1Command.C1CommandLink()
        Me.c1cmdTwoPage = New C1.Win.C1Command.C1Command()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.ppv = New System.Windows.Forms.PrintPreviewControl()
        Me.c1rMainReport = New C1.Win.C1Report.C1Report()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1rMainReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelTool
        '
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(667, 20)
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(667, 20)
        '
        'C1ZoomMenu
        '
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom200)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom100)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom75)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom50)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom25)
        Me.C1ZoomMenu.CommandLinks.Add(Me.C1CommandLink1)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clFitWindow)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clOnePage)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clTwoPage)
        Me.C1ZoomMenu.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1ZoomMenu.Name = "C1ZoomMenu"
        '
        'c1clZoom200
        '
        Me.c1clZoom200.Command = Me.c1cmdZoom200
        '
        'c1cmdZoom200
        '
        Me.c1cmdZoom200.Name = "c1cmdZoom200"
        Me.c1cmdZoom200.Text = "200%"
        '
        'c1clZoom100
        '
        Me.c1clZoom100.Command = Me.c1cmdZoom100
        '
        'c1cmdZoom100
        '
        Me.c1cmdZoom100.Name = "c1cmdZoom100"
        Me.c1cmdZoom100.Text = "100%"
        '
        'c1clZoom75
        '
        Me.c1clZoom75.Command = Me.c1cmdZoom75
        '
        'c1cmdZoom75
        '
        Me.c1cmdZoom75.Name = "c1cmdZoom75"
        Me.c1cmdZoom75.Text = "75%"
        '
        'c1clZoom50
        '
        Me.c1clZoom50.Command = Me.c1cmdZoom50
        '
        'c1cmdZoom50
        '
        Me.c1cmdZoom50.Name = "c1cmdZoom50"
        Me.c1cmdZoom50.Text = "50%"
        '
        'c1clZoom25
        '
        Me.c1clZoom25.Command = Me.c1cmdZoom25
        '
        'c1cmdZoom25
        '
        Me.c1cmdZoom25.Name = "c1cmdZoom25"
        Me.c1cmdZoom25.Text = "25%"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.C1Split
        '
        'C1Split
        '
        Me.C1Split.Name = "C1Split"
        Me.C1Split.Text = "-"
        '
        'c1clFitWindow
        '
        Me.c1clFitWindow.Command = Me.c1cmdFitWindow
        '
        'c1cmdFitWindow
        '
        Me.c1cmdFitWindow.Name = "c1cmdFitWindow"
        Me.c1cmdFitWindow.Text = "适合窗口"
        '
        'c1clOnePage
        '
        Me.c1clOnePage.Command = Me.c1cmdOnePage
        '
        'c1cmdOnePage
        '
        Me.c1cmdOnePage.Name = "c1cmdOnePage"
        Me.c1cmdOnePage.Text = "显示一页"
        Me.c1cmdOnePage.Visible = False
        '
        'c1clTwoPage
        '
        Me.c1clTwoPage.Command = Me.c1cmdTwoPage
        '
        'c1cmdTwoPage
        '
        Me.c1cmdTwoPage.Name = "c1cmdTwoPage"
        Me.c1cmdTwoPage.Text = "显示两页"
        Me.c1cmdTwoPage.Visible = False
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ZoomMenu)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom200)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom100)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom75)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom50)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom25)
        Me.C1CommandHolder1.Commands.Add(Me.C1Split)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdFitWindow)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdOnePage)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdTwoPage)
        Me.C1CommandHolder1.Owner = Me
        '
        'ppv
        '
        Me.ppv.AutoZoom = False
        Me.ppv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ppv.Location = New System.Drawing.Point(0, 40)
        Me.ppv.Name = "ppv"
        Me.ppv.Size = New System.Drawing.Size(667, 354)
        Me.ppv.TabIndex = 2
        Me.ppv.Zoom = 1.0R
        '
        'c1rMainReport
        '
        Me.c1rMainReport.DoEvents = False
        Me.c1rMainReport.ReportName = "C1Report1"
        '
        'frmRptChild
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(667, 394)
        Me.Controls.Add(Me.ppv)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRptChild"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.ppv, 0)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1rMainReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Used where Report_Load works from dtCur (types 4 and 5). Only one GUID slot is filled, and
    ''' it gets a fresh GUID. intRowMax goes into m_DetailRows, which Report_Load replaces for type
    ''' 4 but leaves as given for type 5.
    ''' </summary>
    Public Sub New(ByVal dt As DataTable, ByVal ColWidthrate() As Double, ByVal intReportType As Integer, Optional ByVal intRowMax As Integer = 0)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        '表使用的全局唯一标识
        ReDim Preserve m_ALLTBUID(0)
        m_ALLTBUID(0) = System.Guid.NewGuid
        m_dblTZBColWidthRate = ColWidthrate
        m_TBName = dt.TableName
        m_ReportType = intReportType '用来指定是定制表还是其他的特定的表格。
        dtCur = dt
        m_DetailRows = intRowMax
        m_TableSortStr = "" '无排序
        m_TableFilterStr = "" '无筛选
        m_ReportMargins = New System.Drawing.Printing.Margins(PPC_DOCUMENT_MARGIN_LEFT, PPC_DOCUMENT_MARGIN_RIGHT, PPC_DOCUMENT_MARGIN_TOP, PPC_DOCUMENT_MARGIN_BOTTOM)  '边距50
        m_PageNo = 1
    End Sub


    '创建一个新的子窗口用在调整定制账表格式的界面中
    'SelectTable 参数集合指明了要打印的情况，具体见frmRptGST.vb的变量定义的地方
    '每个集合的元素是一个StructPrintTable结构体的信息。
    'intVariety参数指明了frmRptGST.vb的ReportType参数
    'intNumStart开始页码（自动加表标题格式是从1开始，自动加报表名称和页码格式从 部分中的第一张开始）
    'intNumPosition页码位置 1 左上，2，右上，3左下，4右下
    'blnPrintEmptyTblFlag 标志位，若为True，说明是修改清空某个面积后，再进行预览打印（暂定）。

    '页码的设置,不需要重新生成页码，设置起始和偏移量，在原有的页码上增加。
    ' 去掉原先新生成起始页码部分中的递增。
    Public Sub New(ByVal SelectTable As Object, ByVal intVariety As Integer, ByVal intNumStart As Integer, ByVal intNumPosition As Integer, Optional ByVal blnPrintEmptyTblFlag As Boolean = False, Optional ByVal blnFlagColPrint As Boolean = False)
        ' SelectTable is late-bound (Option Strict Off), so it only needs Count and Item(i)
        ' members that work with 1-based indexes.
        MyBase.New()
        Dim i As Integer
        Dim count As Integer

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_CollectPrtTbl = SelectTable

        count = m_CollectPrtTbl.Count

        '判断是不是打印空面积
        If Not blnPrintEmptyTblFlag Then
            ' Maps each descriptor's objString to its TblUID text. A repeated TblUID makes
            ' Collection.Add throw, because keys must be unique.
            m_CllPrintTblsInfo = New Microsoft.VisualBasic.Collection()
            For i = 1 To m_CollectPrtTbl.Count
                Dim objTbl As New basGlobalVar.StructPrintTable
                objTbl = m_CollectPrtTbl.Item(i)
                Dim strPgSet As String = objTbl.objString
                m_CllPrintTblsInfo.Add(strPgSet, objTbl.TblUID.ToString(), Nothing, Nothing) '添加主键
            Next
        End If

        ' Runs Count times and fills one slot per pass. m_strPrintPage and m_ALLTBUID are grown
        ' together, so index i - 1 in both refers to the same descriptor returned by GetMinStruct.
        For i = 1 To count
            '支持定制报表取多种对象，不再只能一种对象一页
            ReDim Preserve m_strPrintPage(i - 1)
            ReDim Preserve m_ALLTBUID(i - 1)
            m_StructPrtTbl = GetMinStruct(m_CollectPrtTbl)
            m_strPrintPage(i - 1) = m_StructPrtTbl.objString

            m_ALLTBUID(i - 1) = m_StructPrtTbl.TblUID

        Next

        m_TBList = New ArrayList '存放要调入的Guid集合的数组的对象
        m_DataSetUsed = New DataSet()   '创建一个DataSet对象用于数据集
        m_ReportType = intVariety '预留变量暂时用于定制笔记本，其他地方也会使用到！


        m_TableSortStr = "" '无排序
        m_TableFilterStr = "" '无筛选
        m_ReportMargins = New System.Drawing.Printing.Margins(PPC_DOCUMENT_MARGIN_LEFT, PPC_DOCUMENT_MARGIN_RIGHT, PPC_DOCUMENT_MARGIN_TOP, PPC_DOCUMENT_MARGIN_BOTTOM)  '边距50
        m_intPageNumPos = intNumPosition
        ' Both page-start fields begin at intNumStart.
        m_intPageStart = intNumStart
        m_intPageOriginStart = intNumStart
        m_blnIsPrintEmptyTbl = blnPrintEmptyTblFlag

        m_blnIsColPrint = blnFlagColPrint
        m_PageNo = 1
    End Sub

    '添加一个参数gGuid，传入一个Guid值
    Public Sub New(ByVal gGuid As System.Guid, ByVal strSort As String, ByVal strFilter As String, ByVal strPages As String, ByVal intVariety As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Single-table case: one page string and one GUID at index 0. This lets the Load handler's
        ' lookup at intTableCurrent work the same way as in the multi-table constructor.
        ReDim m_strPrintPage(0)
        ReDim m_ALLTBUID(0)
        m_strPrintPage(0) = strPages

        '表使用的全局唯一标识
        m_ALLTBUID(0) = gGuid
        m_CllPrintTblsInfo = New Microsoft.VisualBasic.Collection()
        ' Fills the info collection with the same shape as the multi-table constructor, with one
        ' entry keyed by the GUID text.
        m_CllPrintTblsInfo.Add(strPages, gGuid.ToString(), Nothing, Nothing)
        m_TBList = New ArrayList '存放要调入的Guid集合的数组的对象
        m_DataSetUsed = New DataSet()   '创建一个DataSet对象用于数据集
        m_ReportType = intVariety '预留变量暂时用于定制笔记本，其他地方也会使用到！


        m_TableSortStr = strSort
        m_TableFilterStr = strFilter
        m_ReportMargins = New System.Drawing.Printing.Margins(PPC_DOCUMENT_MARGIN_LEFT, PPC_DOCUMENT_MARGIN_RIGHT, PPC_DOCUMENT_MARGIN_TOP, PPC_DOCUMENT_MARGIN_BOTTOM)  '边距50

        m_PageNo = 1
    End Sub

    Private Sub frmChild_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Dock = DockStyle.Fill
        m_intBtnClick = 0
        SetFormLayout()
        ' With no printer installed, only the warning is shown. Report_Load never runs and ppv
        ' gets no document.
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            MessageBox.Show(WARNING_NO_PRINTER, "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' Types below 4 pass the page selection; types 4 and 5 pass Nothing. Any value above 5
            ' skips Report_Load but still binds ppv to the report's current document.
            If m_ReportType < 4 Then
                Report_Load(m_ALLTBUID(intTableCurrent), m_strPrintPage(intTableCurrent))
            ElseIf m_ReportType = 4 Then
                Report_Load(m_ALLTBUID(intTableCurrent), Nothing)
            ElseIf m_ReportType = 5 Then
                Report_Load(m_ALLTBUID(intTableCurrent), Nothing)
            End If
            ppv.Document = c1rMainReport.Document
            ppv.InvalidatePreview()
        End If
    End Sub

    Public Sub Report_Load(ByVal m_TBUID1 As System.Guid, Optional ByVal m_strPrintPageSelect1 As String = Nothing)
        ' m_TBName is cleared first. For type 1 it is still Nothing when HeadName is built, and &
        ' treats Nothing as empty text, so the heading starts with two spaces before the
        ' description.
        m_TBName = Nothing
        m_TBUID = m_TBUID1
        m_strPrintPageSelect = m_strPrintPageSelect1
        labName.Width = 400
        Dim dtObjects As DataTable
        If m_ReportType = 1 Then
            HeadName = m_TBName & "  " & RTrim(CStr(basGlobalVar.G_DataSet.Tables("TableInf").Rows.Find(m_TBUID)("TBDescribe")))
        ElseIf m_ReportType = 2 Then
            dtObjects = New DataTable
            ' The heading and SJ_ table name are set only when GetOneTableData returns 0.
            ' Rows.Find needs a primary key on dtObjects.
            If basDBInOut.GetOneTableData(basGlobalVar.G_ProjectFileName, dtObjects, "MAR_Objects") = 0 Then
                HeadName = RTrim(CStr(dtObjects.Rows.Find(m_TBUID)("MOName"))) & "  项目预览"
                m_TBName = "SJ_" & RTrim(CStr(dtObjects.Rows.Find(m_TBUID)("MOName")))
            End If
            dtObjects.Dispose()
        ElseIf m_ReportType = 3 Then
            m_TBName = "收益法"
            HeadName = m_TBName & "-" & RTrim(CStr(basGlobalVar.G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID)("RSName")))
            ' The forecast year count comes from the first row of Receipts_CS.
            m_intForecastYears = CInt(basGlobalVar.G_DataSet.Tables("Receipts_CS").Rows(0)("CSForecastYearCount"))
        ElseIf m_ReportType = 4 Then
            m_DataSetUsed = dtCur.DataSet
            m_TBName = dtCur.TableName
            HeadName = m_TBName
        ElseIf m_ReportType = 5 Then
            m_DataSetUsedReplace = dtCur
            m_TBName = dtCur.TableName
            HeadName = m_TBName
        End If
        Dim blnFound As Boolean
        Dim drFields() As DataRow
        Dim intRow As Integer
        Dim strTemp As String
        Try
            ' The branch below reads m_TBLevel, m_TBType and m_DataSetUsed.Tables(m_TBName), so it
            ' comes after InitializeReportData in this order.
            InitializeReportData()
            If m_ReportType = 1 Then
                If m_TBLevel = 0 And m_TBName.StartsWith(CONST_STR_T1) Then
                    ' Example: 30 data rows give 32 detail rows.
                    m_DetailRows = m_DataSetUsed.Tables(m_TBName).Rows.Count + 2
                ElseIf m_TBLevel = 0 And m_TBName.StartsWith(CONST_STR_T2) Then
                    blnFound = False
                    ' Selects the field marked FDDisplayNo '1' for this table. If none exists,
                    ' drFields(0) throws, and the Catch below reports the error.
                    strTemp = "TBUID = '" & m_TBUID.ToString() & "' And FDDisplayNo = '1'"
                    drFields = basGlobalVar.G_DataSet.Tables("FieldInf").Select(strTemp)
                    For intRow = 0 To m_DataSetUsed.Tables(m_TBName).Rows.Count - 1
                        strTemp = CStr(m_DataSetUsed.Tables(m_TBName).Rows(intRow)(RTrim(CStr(drFields(0)("FDName")))))
                        If strTemp.IndexOf("资产总计") >= 0 Then
                            ' Uses the COSRowNo of the first row whose display column contains
                            ' 资产总计 as the detail-row count.
                            m_DetailRows = CInt(m_DataSetUsed.Tables(m_TBName).Rows(intRow)("COSRowNo"))
                            blnFound = True
                            Exit For
                        End If
                    Next
                    ' Falls back to 20 rows when no such row is found.
                    If Not blnFound Then m_DetailRows = 20
                ElseIf m_TBLevel > 0 Then
                    If m_TBType = 0 OrElse m_TBType = 1 Then
                        ' Table types 0 and 1 use the row count plus one; type 2 uses the system
                        ' page range.
                        m_DetailRows = m_DataSetUsed.Tables(m_TBName).Rows.Count + 1
                    ElseIf m_TBType = 2 Then
                        m_DetailRows = basGlobalVar.G_RegInfo.intSysPageRange
                    End If
                End If
            ElseIf m_ReportType = 2 Then
                m_DetailRows = m_DataSetUsed.Tables(m_TBName).Rows.Count + 2
            ElseIf m_ReportType = 3 Then
                ' For type 3, table types 2 and 3 add two to the row count, and type 1 uses the
                ' system page range. Any other table type leaves m_DetailRows unchanged.
                If m_TBType = 2 OrElse m_TBType = 3 Then
                    m_DetailRows = m_DataSetUsed.Tables(m_TBName).Rows.Count + 2
                ElseIf m_TBType = 1 Then
                    m_DetailRows = basGlobalVar.G_RegInfo.intSysPageRange
                End If
            ElseIf m_ReportType = 4 Then
                m_DetailRows = basGlobalVar.G_RegInfo.intSysPageRange
            ElseIf m_ReportType = 5 Then
            End If
            ' These three steps run in this order once m_DetailRows is settled. An exception in
            ' any of them skips the rest.
            InitializeReportForm()
            FormatReportData()
            CreateReportDefinitions()
        Catch ex As Exception
            ' The error is only shown, not rethrown, so the Load handler still binds ppv to
            ' whatever document exists.
            MessageBox.Show(ex.Message, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmChild_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Reapplies the layout whenever the form's size changes, using the same routine the Load
        ' handler calls.
        SetFormLayout()
    End Sub
End Class
