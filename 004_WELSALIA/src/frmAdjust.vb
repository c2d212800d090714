' Builds three adjustment summary tables from the asset tables described in the shared G_DataSet
' metadata, shows the chosen one in the C1Flex grid, and hands it to a report preview for
' printing. Each toolbar button runs a ShowTable method, which lays out the grid columns, creates
' the matching DataTable in m_Dataset on first use, fills it with a GetTableData method, and
' copies it into the grid through GridFillData. Built tables stay cached in m_Dataset, so later
' clicks reuse them without rescanning the source rows. m_strCurrentTblNm records the table shown
' last, and the printing methods read it, so a ShowTable call must run before printing.
' GetMaxRowNo numbers the rows, and CHKIsSpecialAsserts decides which field flags name the value
' columns of each source table.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report

Public Class frmAdjust

    Private Const FORM_LENGTH = 5

    ''' <summary>
    ''' Button ids passed to AddMenuBtn and received back in Button_Click. The Select Case in
    ''' frmAdjust_Button_Click maps each id to its action.
    ''' </summary>
    Private Const BUTTON_1 As Integer = 1
    Private Const BUTTON_2 As Integer = 2
    Private Const BUTTON_3 As Integer = 3
    Private Const BUTTON_PRINT As Integer = 4
    ''' <summary>
    ''' Names of the three cached tables in m_Dataset. The same text becomes the report name and the
    ''' printed title, and BuildPrintDocument switches on it to pick a column width array.
    ''' </summary>
    Private Const DB_TBL_SWHZ As String = "实物资产清查调整汇总表"
    Private Const DB_TBL_FSWHZ As String = "非实物调整汇总表"
    Private Const DB_TBL_CFLHZ As String = "重分类调整汇总表"

    ''' <summary>
    ''' Texts compared with each source row in GetTableData1. Only rows whose comparison field
    ''' equals one of these two values are counted.
    ''' </summary>
    Private Const STR_COMPARE_PY As String = "盘盈"
    Private Const STR_COMPARE_PK As String = "盘亏"


    ''' <summary>
    ''' Column names shared by the cached DataTables and the SetColData calls. GridFillData copies
    ''' by position, not by name, so each table's column order must match its grid layout.
    ''' </summary>
    Private Const DB_FLD_NO As String = "序号"
    Private Const DB_FLD_KM As String = "科目"
    Private Const DB_FLD_ZMJZ As String = "账面价值"
    Private Const DB_FLD_PYXS As String = "盘盈项数"
    Private Const DB_FLD_PYTZ As String = "盘盈调整值"
    Private Const DB_FLD_PKXS As String = "盘亏项数"
    Private Const DB_FLD_PKTZ As String = "盘亏调整值"
    Private Const DB_FLD_TZHZMZ As String = "调整后账面值"
    Private Const DB_FLD_XS As String = "调整项数"
    Private Const DB_FLD_TZZ As String = "调整值"
    Private Const DB_FLD_BZ As String = "备注"
    Private Const DB_FLD_TRXS As String = "调入项数"
    Private Const DB_FLD_TRTZ As String = "调入调整值"
    Private Const DB_FLD_TCXS As String = "调出项数"
    Private Const DB_FLD_TCTZ As String = "调出调整值"

    ''' <summary>
    ''' Note texts written to the DB_FLD_BZ column by GetTableData2 and GetTableData3.
    ''' </summary>
    Private Const TEXT_ARRANGE_IN As String = "调入"
    Private Const TEXT_ARRANGE_OUT As String = "调出"


    Private Const TEXT_MSG_ERR0 As String = "请先选择所要打印的调整汇总表！"
    Private Const TEXT_MSG_ERR1 As String = "所选择的调整汇总表不存在！"
    Private Const TEXT_MSG_ERR2 As String = "待打印的表为空表，是否继续打印？"
    ''' <summary>
    ''' Appended to the counterpart table's TBUName to form the note on transfer-in rows in
    ''' GetTableData2. The same composed text also serves as the filter key that finds an existing
    ''' row to add to.
    ''' </summary>
    Private Const STR_IN As String = "转入"

    ''' <summary>
    ''' Warning that PrintMain shows instead of opening the preview when no printer is installed.
    ''' </summary>
    Private Const STR_MSG_NOPRINTER = "检测到当前系统未安装打印机，请先安装打印机"


    ''' <summary>
    ''' Print widths per table, filled by BuildPrintDocument. Entry i is the width of grid column i,
    ''' and the running sum of earlier entries gives each caption field's horizontal offset.
    ''' </summary>
    Private m_iFG_SWZC_Cols_Width() As Integer
    Private m_iFG_FSW_Cols_Width() As Integer
    Private m_iFG_CFL_Cols_Width() As Integer

    Private Const CONST_A4_X As Double = 11
    Private Const CONST_A4_Y = 7.5


    ''' <summary>
    ''' Holds the three summary tables. It is created in the constructor and shared by all
    ''' ShowTable, GetTableData and print methods. A table is removed only when InitForm's first
    ''' build throws.
    ''' </summary>
    Private m_Dataset As DataSet
    ''' <summary>
    ''' Name of the table last shown by a ShowTable method. It stays empty until one of them
    ''' completes, and PrintMain and BuildPrintDocument look the table up by this name.
    ''' </summary>
    Private m_strCurrentTblNm As String

    ''' <summary>
    ''' Twips per inch. System.Drawing margins and paper sizes are in hundredths of an inch, so
    ''' value * 1440 / 100 gives twips for C1Report; a margin of 100 becomes 1440 twips, one inch.
    ''' </summary>
    Private Const CONST_INCH_TWIPS As Integer = 1440

    ''' <summary>
    ''' Serves as both the left position of the first caption column and the print width of every
    ''' column after the second.
    ''' </summary>
    Private Const PPC_FIELD_MARGIN As Integer = 50
    ''' <summary>
    ''' Border line width of the report caption fields. Resize also subtracts it from the form width
    ''' when sizing the grid.
    ''' </summary>
    Private Const PPC_DETAIL_LINEWIDTH As Integer = 10
    Private Const PPC_REPORT_FONTNAME As String = "宋体"                '报表网格自身字体
    Private Const PPC_REPORT_FONTSIZE As Double = 8
    Private Const PPC_REPORT_FONTSIZE_T1 As Double = 10.5               '1号表打印字体大小

    Private Const PPC_TITLE_FONTNAME As String = "黑体"                '标题字体
    Private Const PPC_TITLE_FONTSIZE As Double = 16                   '标题字体大小

    Private Const PPC_DOCUMENT_PAPERSIZE As String = "A4"               '纸张大小
    ''' <summary>
    ''' Row slots reserved for the page header. The title takes rows 0 to 2, the firm and
    ''' page-number line takes row 3, and the column captions take row 4.
    ''' </summary>
    Private Const PPC_HEADER_ROWS As Integer = 8                        '报表表头行数

    ''' <summary>
    ''' Reused for every print. BuildPrintDocument clears it and rebuilds its layout, and skips the
    ''' rebuild while it is still busy.
    ''' </summary>
    Private m_C1RprtMain As New C1Report                        '主打印数据报表
    ''' <summary>
    ''' Margins in hundredths of an inch. Nothing here assigns them, so the defaults of the
    ''' parameterless Margins constructor, 100 on each side, are what get converted to twips.
    ''' </summary>
    Private m_mgnRprt As New Drawing.Printing.Margins           '页边距对象
    ''' <summary>
    ''' Set by BuildPrintDocument from the printable height divided by m_DetailRows plus
    ''' PPC_HEADER_ROWS.
    ''' </summary>
    Private m_EachRowHeight As Double                           '每一行的高度
    ''' <summary>
    ''' Copied from G_RegInfo.intSysPageRange in PreExecutePrint. A value of zero or less stops
    ''' printing there.
    ''' </summary>
    Private m_DetailRows As Integer                             '每一页除了表头外可放置的行数


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' m_Dataset has to exist before Load runs InitForm, because every ShowTable call looks its
    ''' table up in it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        m_Dataset = New DataSet



    End Sub

    ''' <summary>
    ''' Keeps the grid 5 pixels below the toolbar panel and stretches it over the rest of the form's
    ''' height and width.
    ''' </summary>
    Private Sub frmAdjust_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.C1Flex.Top = Me.PanelTool.Top + Me.PanelTool.Height + 5
        Me.C1Flex.Height = Me.Height - Me.C1Flex.Top
        Me.C1Flex.Left = 5
        Me.C1Flex.Width = Me.Width - PPC_DETAIL_LINEWIDTH
    End Sub

#End Region

    Private Sub frmAdjust_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitForm()
    End Sub

    ''' <summary>
    ''' Adds the four toolbar buttons and locks the grid against editing, sorting, freezing and
    ''' merging. It then shows the third summary table as the starting view.
    ''' </summary>
    Private Sub InitForm()

        Me.AddMenuBtn("实物资产清查调整汇总", True, BUTTON_1)
        Me.AddMenuBtn("非实物调整汇总", True, BUTTON_2)
        Me.AddMenuBtn("重分类调整汇总", True, BUTTON_3)
        Me.AddMenuBtn("打印", False, BUTTON_PRINT)

        Me.C1Flex.AllowEditing = False
        Me.C1Flex.AllowSorting = AllowSortingEnum.None
        Me.C1Flex.AllowFreezing = AllowFreezingEnum.None
        Me.C1Flex.AllowMerging = AllowMergingEnum.None

        ' If building the starting table throws, the partly filled DB_TBL_CFLHZ table is dropped.
        ' Without that, ShowTable3 would find the table already present and would skip
        ' GetTableData3 on the next click, showing the incomplete rows.
        Try
            Call frmAdjust_Button_Click(3)
        Catch ex As Exception
            If m_Dataset.Tables.IndexOf(DB_TBL_CFLHZ) <> -1 Then
                m_Dataset.Tables.Remove(DB_TBL_CFLHZ)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets every toolbar control to black text on the panel colour, then runs the chosen action
    ''' and highlights its button. The highlight uses fixed positions in PanelTool.Controls (3 for
    ''' BUTTON_1, 2 for BUTTON_2, 1 for BUTTON_3), so it depends on the panel's control order.
    ''' BUTTON_PRINT leaves every button unhighlighted.
    ''' </summary>
    Private Sub frmAdjust_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        Dim intClear As Integer
        For intClear = 0 To Me.PanelTool.Controls.Count - 1
            Me.PanelTool.Controls(intClear).ForeColor = System.Drawing.Color.Black
            Me.PanelTool.Controls(intClear).BackColor = Me.PanelTool.BackColor
        Next
        Select Case intClick
            Case BUTTON_1
                Call ShowTable1()
                Me.PanelTool.Controls(3).ForeColor = Color.GhostWhite
                Me.PanelTool.Controls(3).BackColor = System.Drawing.Color.DarkBlue
            Case BUTTON_2
                Call ShowTable2()
                Me.PanelTool.Controls(2).ForeColor = Color.GhostWhite
                Me.PanelTool.Controls(2).BackColor = System.Drawing.Color.DarkBlue
            Case BUTTON_3
                Call ShowTable3()
                Me.PanelTool.Controls(1).ForeColor = Color.GhostWhite
                Me.PanelTool.Controls(1).BackColor = System.Drawing.Color.DarkBlue
            Case BUTTON_PRINT
                Call PrintMain()
        End Select
    End Sub


    ''' <summary>
    ''' Sets up eight grid columns in the same order as the DataTable built below, because
    ''' GridFillData copies cells by index. The table is built and filled only on the first call;
    ''' later calls redisplay the cached rows.
    ''' </summary>
    Private Sub ShowTable1()
        Call C1Flex.Clear()
        Me.C1Flex.Cols.Count = 8
        Me.C1Flex.Rows.Count = 1
        Me.C1Flex.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        SetColData(Me.C1Flex, 0, DB_FLD_NO, 30, CELL_NUMBER, "", "", False, False, False)
        SetColData(Me.C1Flex, 1, DB_FLD_KM, 250, CELL_TEXTSTRING, "", "", False, False, False)
        SetColData(Me.C1Flex, 2, DB_FLD_ZMJZ, 100, CELL_DOUBLE, "", "", False, False, False)
        ' Only columns 2, 4 and 6 get an explicit two-decimal format here.
        Me.C1Flex.Cols(2).Format = "0.00"
        SetColData(Me.C1Flex, 3, DB_FLD_PYXS, 60, CELL_NUMBER, "", "", False, False, False)
        SetColData(Me.C1Flex, 4, DB_FLD_PYTZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(4).Format = "0.00"
        SetColData(Me.C1Flex, 5, DB_FLD_PKXS, 60, CELL_NUMBER, "", "", False, False, False)
        SetColData(Me.C1Flex, 6, DB_FLD_PKTZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(6).Format = "0.00"
        SetColData(Me.C1Flex, 7, DB_FLD_TZHZMZ, 100, CELL_DOUBLE, "", "", False, False, False)

        ' IndexOf returns -1 only when the table does not exist yet, and only that case creates
        ' the table and runs GetTableData1.
        If m_Dataset.Tables.IndexOf(DB_TBL_SWHZ) = -1 Then
            Dim dttmp As DataTable
            Dim dtccol As DataColumn
            dttmp = m_Dataset.Tables.Add(DB_TBL_SWHZ)
            dttmp.Columns.Add(DB_FLD_NO, GetType(Int16))
            dtccol = dttmp.Columns.Add(DB_FLD_KM, GetType(String))
            dtccol.MaxLength = 255
            dttmp.Columns.Add(DB_FLD_ZMJZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_PYXS, GetType(Double))
            dttmp.Columns.Add(DB_FLD_PYTZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_PKXS, GetType(Double))
            dttmp.Columns.Add(DB_FLD_PKTZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_TZHZMZ, GetType(Double))
            dttmp = Nothing
            Call GetTableData1()
        End If
        Call GridFillData(DB_TBL_SWHZ)

        ' Assigned after the fill, so a failure while building leaves the previous current table
        ' in place for printing.
        m_strCurrentTblNm = DB_TBL_SWHZ
    End Sub

    ''' <summary>
    ''' For each TableInf entry with TBType above 0, finds three field names through the
    ''' FDAnalysisUsed flags in FieldInf. It then scans the source table named by TBUName and counts
    ''' the rows whose flag-4097 field text equals STR_COMPARE_PY or STR_COMPARE_PK, summing the two
    ''' value fields separately for each group. A summary row is added only when at least one row
    ''' matched.
    ''' </summary>
    Private Sub GetTableData1()
        Dim dblAdjustSJPY As Double, dblAdjustSJPK As Double
        Dim dblAdjustZMPY As Double, dblAdjustZMPK As Double
        Dim dtrPY As DataRow, dtrRow As DataRow, dtrNew As DataRow, dtrTBL As DataRow
        Dim lngAdjustPYXS As Integer, lngAdjustPKXS As Integer
        Dim strFieldSJ As String, strFieldTZ As String, strFieldZMJZ As String
        Dim strKMMC As String
        Dim strCompare As String
        Dim dtrTBInf() As DataRow, dtrCols() As DataRow
        Dim curUsedFlag As Integer
        Dim lngAdjustFlag As Integer

        ' All three builders use the same TBType filter, so they all report on the same set of
        ' tables.
        dtrTBInf = G_DataSet.Tables("TableInf").Select("TBType>0")
        For Each dtrTBL In dtrTBInf
            strFieldZMJZ = "" : strFieldSJ = "" : strFieldTZ = ""
            '检索字段
            If Not CHKIsSpecialAsserts(dtrTBL.Item("TBUID")) Then
                dtrCols = G_DataSet.Tables("FieldInf").Select("TBUID='" & dtrTBL.Item("TBUID").ToString & "'")
                For Each dtrRow In dtrCols
                    curUsedFlag = CInteger(dtrRow.Item("FDAnalysisUsed"), 0)
                    Select Case curUsedFlag
                        Case 4097
                            strFieldZMJZ = Trim(CString(dtrRow.Item("FDName"), ""))
                        Case ANALYSIS_FD_ZJ
                            strFieldSJ = Trim(CString(dtrRow.Item("FDName"), ""))
                        Case ANALYSIS_FD_TZZJ
                            strFieldTZ = Trim(CString(dtrRow.Item("FDName"), ""))
                    End Select
                Next
            Else
                dtrCols = G_DataSet.Tables("FieldInf").Select("TBUID='" & dtrTBL.Item("TBUID").ToString & "'")
                For Each dtrRow In dtrCols
                    lngAdjustFlag = CInteger(dtrRow.Item("FDAnalysisUsed"), 0)
                    Select Case lngAdjustFlag
                        Case 4097
                            strFieldZMJZ = Trim(CString(dtrRow.Item("FDName"), ""))
                        Case ANALYSIS_FD_ZY
                            strFieldSJ = Trim(CString(dtrRow.Item("FDName"), ""))
                        Case ANALYSIS_FD_TZZY
                            strFieldTZ = Trim(CString(dtrRow.Item("FDName"), ""))
                    End Select
                Next
            End If
            ' A table that lacks any of the three fields is skipped. The GoTo jumps to the label
            ' just before Next, so the loop goes on with the next table.
            If strFieldZMJZ = "" OrElse strFieldSJ = "" OrElse strFieldTZ = "" Then
                GoTo continuefor1
            End If
            ' Counters and sums are reset for each table, so every summary row covers exactly one
            ' source table.
            lngAdjustPYXS = 0 : lngAdjustPKXS = 0
            dblAdjustZMPY = 0 : dblAdjustZMPK = 0
            dblAdjustSJPY = 0 : dblAdjustSJPK = 0
            strKMMC = Trim(CString(dtrTBL.Item("TBUName"), ""))
            For Each dtrPY In G_DataSet.Tables(strKMMC).Rows
                strCompare = Trim(CString(dtrPY.Item(strFieldZMJZ), ""))
                ' The trimmed text must match exactly. Rows whose text matches neither constant
                ' add nothing to the counts or sums.
                Select Case strCompare
                    Case STR_COMPARE_PY
                        lngAdjustPYXS += 1
                        dblAdjustZMPY += CDouble(dtrPY.Item(strFieldSJ), 0)
                        dblAdjustSJPY += CDouble(dtrPY.Item(strFieldTZ), 0)

                    Case STR_COMPARE_PK
                        lngAdjustPKXS += 1
                        dblAdjustZMPK += CDouble(dtrPY.Item(strFieldSJ), 0)
                        dblAdjustSJPK += CDouble(dtrPY.Item(strFieldTZ), 0)
                End Select
            Next
            If lngAdjustPYXS > 0 OrElse lngAdjustPKXS > 0 Then
                dtrNew = m_Dataset.Tables(DB_TBL_SWHZ).NewRow
                ' The new row number is the current maximum plus one, so rows are numbered 1, 2, 3
                ' in TableInf order.
                dtrNew.Item(DB_FLD_NO) = GetMaxRowNo(DB_TBL_SWHZ) + 1
                dtrNew.Item(DB_FLD_KM) = Trim(CString(dtrTBL.Item("TBDescribe"), ""))
                ' The book value column sums the first value field over both matched groups.
                dtrNew.Item(DB_FLD_ZMJZ) = dblAdjustZMPY + dblAdjustZMPK
                dtrNew.Item(DB_FLD_PYXS) = lngAdjustPYXS
                ' Each group's adjustment is its second-field total minus its first-field total.
                ' For example, two matched rows with first fields 100 and 50 and second fields 120
                ' and 40 give 160 - 150 = 10.
                dtrNew.Item(DB_FLD_PYTZ) = dblAdjustSJPY - dblAdjustZMPY
                dtrNew.Item(DB_FLD_PKXS) = lngAdjustPKXS
                dtrNew.Item(DB_FLD_PKTZ) = dblAdjustSJPK - dblAdjustZMPK
                ' The adjusted value sums the second field over both groups. Rows that matched
                ' neither text are not included.
                dtrNew.Item(DB_FLD_TZHZMZ) = dblAdjustSJPY + dblAdjustSJPK
                m_Dataset.Tables(DB_TBL_SWHZ).Rows.Add(dtrNew)
            End If
continuefor1:
        Next
    End Sub
    ''' <summary>
    ''' Follows the same pattern as ShowTable1, with seven columns in the order of the DataTable
    ''' created below, and fills the table through GetTableData2.
    ''' </summary>
    Private Sub ShowTable2()
        Call C1Flex.Clear()
        Me.C1Flex.Cols.Count = 7
        Me.C1Flex.Rows.Count = 1
        Me.C1Flex.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        SetColData(Me.C1Flex, 0, DB_FLD_NO, 30, CELL_NUMBER, "", "", False, False, False)
        SetColData(Me.C1Flex, 1, DB_FLD_KM, 250, CELL_TEXTSTRING, "", "", False, False, False)
        SetColData(Me.C1Flex, 2, DB_FLD_XS, 60, CELL_NUMBER, "", "", False, False, False)
        SetColData(Me.C1Flex, 3, DB_FLD_ZMJZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(3).Format = "0.00"
        SetColData(Me.C1Flex, 4, DB_FLD_TZZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(4).Format = "0.00"
        SetColData(Me.C1Flex, 5, DB_FLD_TZHZMZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(5).Format = "0.00"
        SetColData(Me.C1Flex, 6, DB_FLD_BZ, 250, CELL_TEXTSTRING, "", "", False, False, False)


        If m_Dataset.Tables.IndexOf(DB_TBL_FSWHZ) = -1 Then
            Dim dttmp As DataTable
            Dim dtccol As DataColumn
            dttmp = m_Dataset.Tables.Add(DB_TBL_FSWHZ)
            dttmp.Columns.Add(DB_FLD_NO, GetType(Int16))
            dtccol = dttmp.Columns.Add(DB_FLD_KM, GetType(String))
            dtccol.MaxLength = 255
            dttmp.Columns.Add(DB_FLD_XS, GetType(Double))
            dttmp.Columns.Add(DB_FLD_ZMJZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_TZZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_TZHZMZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_BZ, GetType(String))
            dtccol.MaxLength = 255
            dttmp = Nothing
            Call GetTableData2()
        End If
        Call GridFillData(DB_TBL_FSWHZ)
        m_strCurrentTblNm = DB_TBL_FSWHZ
    End Sub
    ''' <summary>
    ''' For each TBType &gt; 0 table, finds two value fields by flag, then scans the source rows
    ''' whose COSDataSource has the DB_DATASOURCE_ADJUST bit and whose COSDataDescribe finds a
    ''' TableInf row. Transfer-in rows (DB_ADJUST_IN) are merged into one summary row for each pair
    ''' of this table's TBDescribe and the counterpart TBUName. Transfer-out rows (DB_ADJUST_OUT)
    ''' are totalled into a single row per table, added after the scan. When both bits are set, only
    ''' the transfer-in branch runs.
    ''' </summary>
    Private Sub GetTableData2()
        Dim dtrAsserts, dtrJSNew, dtrTBL, dtrJSTable As DataRow
        Dim dtrTBInf() As DataRow, dtrCols() As DataRow
        Dim adwRowfilter1() As DataRow
        Dim intCos As Integer
        Dim intArrangeNumber As Integer, dblArrangeMoney As Double, dblArrangeTZ As Double
        Dim intArrangeInNumber As Integer
        Dim strSJMC As String, strJSMC As String, strFieldKM As String, strFieldJS As String
        Dim strTBUID, strCOSDataFlt As String
        Dim objFilterPara() As Object
        Dim curUsedFlag As Integer

        dtrTBInf = G_DataSet.Tables("TableInf").Select("TBType>0")

        For Each dtrTBL In dtrTBInf
            strFieldKM = "" : strFieldJS = ""
            '检索字段
            If Not CHKIsSpecialAsserts(dtrTBL.Item("TBUID")) Then
                dtrCols = G_DataSet.Tables("FieldInf").Select("TBUID='" & dtrTBL.Item("TBUID").ToString & "'")
                For Each dtrAsserts In dtrCols
                    curUsedFlag = CInteger(dtrAsserts.Item("FDAnalysisUsed"), 0)
                    Select Case curUsedFlag
                        Case ANALYSIS_FD_ZJ
                            strFieldKM = Trim(CString(dtrAsserts.Item("FDName"), ""))
                        Case ANALYSIS_FD_TZZJ
                            strFieldJS = Trim(CString(dtrAsserts.Item("FDName"), ""))
                    End Select
                Next
            Else
                dtrCols = G_DataSet.Tables("FieldInf").Select("TBUID='" & dtrTBL.Item("TBUID").ToString & "'")
                For Each dtrAsserts In dtrCols
                    curUsedFlag = CInteger(dtrAsserts.Item("FDAnalysisUsed"), 0)
                    Select Case curUsedFlag
                        Case ANALYSIS_FD_ZY
                            strFieldKM = Trim(CString(dtrAsserts.Item("FDName"), ""))
                        Case ANALYSIS_FD_TZZY
                            strFieldJS = Trim(CString(dtrAsserts.Item("FDName"), ""))
                    End Select
                Next
            End If
            If strFieldKM = "" OrElse strFieldJS = "" Then
                GoTo continuefor1
            End If
            ' Only the transfer-out totals are reset per table. Transfer-in rows go straight into
            ' m_Dataset as they are found.
            intArrangeNumber = 0 : dblArrangeMoney = 0 : dblArrangeTZ = 0
            strSJMC = Trim(CString(dtrTBL.Item("TBUName"), ""))
            For Each dtrAsserts In G_DataSet.Tables(strSJMC).Rows
                intCos = CInteger(dtrAsserts.Item("COSDataSource"), 0)
                ' And tests a single bit of the COSDataSource value. Rows without the bit are
                ' ignored entirely.
                If (intCos And DB_DATASOURCE_ADJUST) <> 0 Then
                    strTBUID = Trim(CString(dtrAsserts.Item("COSDataDescribe"), ""))
                    ' Rows.Find looks the counterpart up by TableInf's primary key. Rows whose
                    ' description finds no table are skipped.
                    dtrJSTable = G_DataSet.Tables("TableInf").Rows.Find(strTBUID)
                    If dtrJSTable IsNot Nothing Then
                        If (intCos And DB_ADJUST_IN) <> 0 Then    '调入
                            intArrangeInNumber += 1
                            strCOSDataFlt = "{0} = '{1}' And {2} = '{3}'"
                            ' Single quotes are doubled so names that contain an apostrophe still
                            ' form a valid Select filter. The values stored in the row further
                            ' down are the unescaped originals.
                            objFilterPara = New Object() {DB_FLD_KM, Trim(CString(dtrTBL.Item("TBDescribe"), "")).Replace("'", "''"), _
                                                          DB_FLD_BZ, (RTrim(CString(dtrJSTable.Item("TBUName"), "")) & STR_IN).Replace("'", "''")}

                            strJSMC = String.Format(strCOSDataFlt, objFilterPara)
                            adwRowfilter1 = m_Dataset.Tables(DB_TBL_FSWHZ).Select(strJSMC)
                            ' No match creates a new row with a count of 1, and exactly one match
                            ' adds to that row. If more than one row matched, nothing changes.
                            Select Case adwRowfilter1.Length
                                Case 0
                                    dtrJSNew = m_Dataset.Tables(DB_TBL_FSWHZ).NewRow
                                    dtrJSNew.Item(DB_FLD_NO) = GetMaxRowNo(DB_TBL_FSWHZ) + 1
                                    dtrJSNew.Item(DB_FLD_KM) = Trim(CString(dtrTBL.Item("TBDescribe"), ""))
                                    dtrJSNew.Item(DB_FLD_XS) = 1
                                    dtrJSNew.Item(DB_FLD_ZMJZ) = CDouble(dtrAsserts.Item(strFieldKM), 0)
                                    dtrJSNew.Item(DB_FLD_TZHZMZ) = CDouble(dtrAsserts.Item(strFieldJS), 0)
                                    ' The adjustment is the adjusted value minus the book value.
                                    ' For example, a first field of 200 and a second of 180 give
                                    ' an adjustment of -20.
                                    dtrJSNew.Item(DB_FLD_TZZ) = CDouble(dtrJSNew.Item(DB_FLD_TZHZMZ), 0) - CDouble(dtrJSNew.Item(DB_FLD_ZMJZ), 0)
                                    dtrJSNew.Item(DB_FLD_BZ) = RTrim(CString(dtrJSTable.Item("TBUName"), "")) & STR_IN
                                    m_Dataset.Tables(DB_TBL_FSWHZ).Rows.Add(dtrJSNew)
                                Case 1
                                    ' Running totals grow with each matching row and the
                                    ' adjustment is recomputed from them. Continuing the example,
                                    ' a second row with 50 and 70 gives a count of 2, totals of
                                    ' 250 and 250, and an adjustment of 0.
                                    adwRowfilter1(0).Item(DB_FLD_XS) = CInteger(adwRowfilter1(0).Item(DB_FLD_XS), 0) + 1
                                    adwRowfilter1(0).Item(DB_FLD_ZMJZ) = CDouble(adwRowfilter1(0).Item(DB_FLD_ZMJZ), 0) + CDouble(dtrAsserts.Item(strFieldKM), 0)
                                    adwRowfilter1(0).Item(DB_FLD_TZHZMZ) = CDouble(adwRowfilter1(0).Item(DB_FLD_TZHZMZ), 0) + CDouble(dtrAsserts.Item(strFieldJS), 0)
                                    adwRowfilter1(0).Item(DB_FLD_TZZ) = CDouble(adwRowfilter1(0).Item(DB_FLD_TZHZMZ), 0) - CDouble(adwRowfilter1(0).Item(DB_FLD_ZMJZ), 0)
                            End Select

                        ElseIf (intCos And DB_ADJUST_OUT) <> 0 Then    '调出
                            intArrangeNumber += 1
                            dblArrangeMoney += CDouble(dtrAsserts.Item(strFieldKM), 0)
                            dblArrangeTZ += CDouble(dtrAsserts.Item(strFieldJS), 0)
                        End If
                    End If
                End If
            Next
            ' The transfer-out row is added only when at least one such row was counted for this
            ' table. Its note is TEXT_ARRANGE_OUT.
            If intArrangeNumber > 0 Then
                dtrJSNew = m_Dataset.Tables(DB_TBL_FSWHZ).NewRow
                dtrJSNew.Item(DB_FLD_NO) = GetMaxRowNo(DB_TBL_FSWHZ) + 1
                dtrJSNew.Item(DB_FLD_KM) = Trim(CString(dtrTBL.Item("TBDescribe"), ""))
                dtrJSNew.Item(DB_FLD_XS) = intArrangeNumber
                dtrJSNew.Item(DB_FLD_ZMJZ) = dblArrangeMoney
                dtrJSNew.Item(DB_FLD_TZHZMZ) = dblArrangeTZ
                dtrJSNew.Item(DB_FLD_TZZ) = dblArrangeTZ - dblArrangeMoney
                dtrJSNew.Item(DB_FLD_BZ) = TEXT_ARRANGE_OUT
                m_Dataset.Tables(DB_TBL_FSWHZ).Rows.Add(dtrJSNew)
            End If
continuefor1:
        Next
    End Sub
    ''' <summary>
    ''' Follows the same pattern as ShowTable1, with nine columns matching the DataTable created
    ''' below, and fills the table through GetTableData3.
    ''' </summary>
    Private Sub ShowTable3()
        Call C1Flex.Clear()
        Me.C1Flex.Cols.Count = 9
        Me.C1Flex.Rows.Count = 1
        Me.C1Flex.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        SetColData(Me.C1Flex, 0, DB_FLD_NO, 30, CELL_NUMBER, "", "", False, False, False)
        SetColData(Me.C1Flex, 1, DB_FLD_KM, 250, CELL_TEXTSTRING, "", "", False, False, False)
        SetColData(Me.C1Flex, 2, DB_FLD_ZMJZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(2).Format = "0.00"

        SetColData(Me.C1Flex, 3, DB_FLD_TRXS, 60, CELL_NUMBER, "", "", False, False, False)
        SetColData(Me.C1Flex, 4, DB_FLD_TRTZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(4).Format = "0.00"

        SetColData(Me.C1Flex, 5, DB_FLD_TCXS, 60, CELL_NUMBER, "", "", False, False, False)
        SetColData(Me.C1Flex, 6, DB_FLD_TCTZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(6).Format = "0.00"

        SetColData(Me.C1Flex, 7, DB_FLD_TZHZMZ, 100, CELL_DOUBLE, "", "", False, False, False)
        Me.C1Flex.Cols(7).Format = "0.00"
        SetColData(Me.C1Flex, 8, DB_FLD_BZ, 250, CELL_TEXTSTRING, "", "", False, False, False)

        If m_Dataset.Tables.IndexOf(DB_TBL_CFLHZ) = -1 Then
            Dim dttmp As DataTable
            Dim dtccol As DataColumn
            dttmp = m_Dataset.Tables.Add(DB_TBL_CFLHZ)
            dttmp.Columns.Add(DB_FLD_NO, GetType(Int16))
            dtccol = dttmp.Columns.Add(DB_FLD_KM, GetType(String))
            dtccol.MaxLength = 255
            dttmp.Columns.Add(DB_FLD_ZMJZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_TRXS, GetType(Double))
            dttmp.Columns.Add(DB_FLD_TRTZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_TCXS, GetType(Double))
            dttmp.Columns.Add(DB_FLD_TCTZ, GetType(Double))
            dttmp.Columns.Add(DB_FLD_TZHZMZ, GetType(Double))

            dttmp.Columns.Add(DB_FLD_BZ, GetType(String))
            dtccol.MaxLength = 255
            dttmp = Nothing
            Call GetTableData3()
        End If
        Call GridFillData(DB_TBL_CFLHZ)
        m_strCurrentTblNm = DB_TBL_CFLHZ
    End Sub
    ''' <summary>
    ''' Finds the value fields the same way as GetTableData2, but counts only rows that have both
    ''' DB_DATASOURCE_ADJUST and bit &amp;H2 set. It splits them into transfer-in and transfer-out
    ''' groups and writes one row per source table that carries both groups.
    ''' </summary>
    Private Sub GetTableData3()
        Dim dblAdjustSJTC As Double, dblAdjustSJTR As Double
        Dim dblAdjustZMTC As Double, dblAdjustZMTR As Double
        Dim dtrRow, dtrTR, dtrNew, dtrTBL As DataRow
        Dim lngAdjustTRXS As Integer, lngAdjustTCXS As Integer
        Dim intCos As Integer
        Dim strFieldSJ As String, strFieldTZ As String
        Dim strKMMC As String
        Dim dtrTBInf() As DataRow, dtrCols() As DataRow
        Dim curUsedFlag As Integer

        dtrTBInf = G_DataSet.Tables("TableInf").Select("TBType>0")

        For Each dtrTBL In dtrTBInf
            strFieldSJ = "" : strFieldTZ = ""
            '检索字段
            If Not CHKIsSpecialAsserts(dtrTBL.Item("TBUID")) Then
                dtrCols = G_DataSet.Tables("FieldInf").Select("TBUID='" & dtrTBL.Item("TBUID").ToString & "'")
                For Each dtrRow In dtrCols
                    curUsedFlag = CInteger(dtrRow.Item("FDAnalysisUsed"), 0)
                    Select Case curUsedFlag
                        Case ANALYSIS_FD_ZJ
                            strFieldSJ = Trim(CString(dtrRow.Item("FDName"), ""))
                        Case ANALYSIS_FD_TZZJ
                            strFieldTZ = Trim(CString(dtrRow.Item("FDName"), ""))
                    End Select
                Next
            Else
                dtrCols = G_DataSet.Tables("FieldInf").Select("TBUID='" & dtrTBL.Item("TBUID").ToString & "'")
                For Each dtrRow In dtrCols
                    curUsedFlag = CInteger(dtrRow.Item("FDAnalysisUsed"), 0)
                    Select Case curUsedFlag
                        Case ANALYSIS_FD_ZY
                            strFieldSJ = Trim(CString(dtrRow.Item("FDName"), ""))
                        Case ANALYSIS_FD_TZZY
                            strFieldTZ = Trim(CString(dtrRow.Item("FDName"), ""))
                    End Select
                Next
            End If

            If strFieldSJ = "" OrElse strFieldTZ = "" Then
                GoTo continuefor1
            End If
            lngAdjustTRXS = 0 : lngAdjustTCXS = 0
            dblAdjustZMTC = 0 : dblAdjustZMTR = 0
            dblAdjustSJTC = 0 : dblAdjustSJTR = 0
            strKMMC = Trim(CString(dtrTBL.Item("TBUName"), ""))
            For Each dtrTR In G_DataSet.Tables(strKMMC).Rows
                intCos = CInteger(dtrTR.Item("COSDataSource"), 0)
                If (intCos And DB_DATASOURCE_ADJUST) <> 0 Then
                    ' Rows without this extra bit are not counted here, even when they carry the
                    ' adjust bit.
                    If (intCos And &H2) <> 0 Then
                        ' The transfer-in bit wins when both direction bits are set.
                        If (intCos And DB_ADJUST_IN) <> 0 Then
                            lngAdjustTRXS += 1
                            dblAdjustZMTR += CDouble(dtrTR.Item(strFieldSJ), 0)
                            dblAdjustSJTR += CDouble(dtrTR.Item(strFieldTZ), 0)
                        ElseIf (intCos And DB_ADJUST_OUT) <> 0 Then
                            lngAdjustTCXS += 1
                            dblAdjustZMTC += CDouble(dtrTR.Item(strFieldSJ), 0)
                            dblAdjustSJTC += CDouble(dtrTR.Item(strFieldTZ), 0)
                        End If
                    End If
                End If
            Next
            If lngAdjustTCXS > 0 OrElse lngAdjustTRXS > 0 Then
                dtrNew = m_Dataset.Tables(DB_TBL_CFLHZ).NewRow
                dtrNew.Item(DB_FLD_NO) = GetMaxRowNo(DB_TBL_CFLHZ) + 1
                dtrNew.Item(DB_FLD_KM) = Trim(CString(dtrTBL.Item("TBDescribe"), ""))
                ' Example: transfer-in rows with first 100 and second 130, plus transfer-out rows
                ' with first 40 and second 0, give a book value of 140, an in adjustment of 30, an
                ' out adjustment of -40 and an adjusted value of 130.
                dtrNew.Item(DB_FLD_ZMJZ) = dblAdjustZMTR + dblAdjustZMTC
                dtrNew.Item(DB_FLD_TRXS) = lngAdjustTRXS
                dtrNew.Item(DB_FLD_TRTZ) = dblAdjustSJTR - dblAdjustZMTR
                dtrNew.Item(DB_FLD_TCXS) = lngAdjustTCXS
                dtrNew.Item(DB_FLD_TCTZ) = dblAdjustSJTC - dblAdjustZMTC
                dtrNew.Item(DB_FLD_TZHZMZ) = dblAdjustSJTC + dblAdjustSJTR
                ' The note is TEXT_ARRANGE_IN whenever any transfer-in row exists, even if
                ' transfer-out rows exist too. TEXT_ARRANGE_OUT appears only when every counted
                ' row was a transfer-out.
                If lngAdjustTRXS > 0 Then
                    dtrNew.Item(DB_FLD_BZ) = TEXT_ARRANGE_IN
                ElseIf lngAdjustTCXS > 0 Then
                    dtrNew.Item(DB_FLD_BZ) = TEXT_ARRANGE_OUT
                End If
                m_Dataset.Tables(DB_TBL_CFLHZ).Rows.Add(dtrNew)
            End If
continuefor1:
        Next
    End Sub

    ''' <summary>
    ''' Sizes the grid to one header row plus the data rows, with at least 25 rows in total, then
    ''' copies each DataRow cell by index into grid rows 1 onward. With 10 data rows the grid has 25
    ''' rows and rows 11 to 24 stay blank; with 30 data rows it has 31. The copy loops over the
    ''' grid's column count, so that count must not exceed the table's.
    ''' </summary>
    Private Sub GridFillData(ByVal strTableName As String)
        Dim dtrRow As DataRow
        Dim inti, intRow As Integer
        If m_Dataset.Tables(strTableName).Rows.Count >= 25 Then
            C1Flex.Rows.Count = m_Dataset.Tables(strTableName).Rows.Count + 1
        Else
            C1Flex.Rows.Count = 25
        End If
        intRow = 1
        For Each dtrRow In m_Dataset.Tables(strTableName).Rows
            For inti = 0 To Me.C1Flex.Cols.Count - 1
                Me.C1Flex.Item(intRow, inti) = dtrRow(inti)
            Next inti
            intRow += 1
        Next
    End Sub


    ''' <summary>
    ''' Returns the largest DB_FLD_NO in the named m_Dataset table, or 0 when the table is empty, by
    ''' sorting a DataView in descending order and reading its first row. The sort string names the
    ''' same column as DB_FLD_NO.
    ''' </summary>
    Public Function GetMaxRowNo(ByVal strTableName As String) As Integer
        Dim dvTable As DataView

        GetMaxRowNo = 0
        dvTable = New DataView(m_Dataset.Tables(strTableName))
        dvTable.Sort = "序号 DESC"
        If dvTable.Count > 0 Then
            GetMaxRowNo = CInteger(dvTable(0).Item(DB_FLD_NO), 0)
        End If


    End Function

    ''' <summary>
    ''' Returns True when any FieldInf row of the given table has FDAnalysisUsed equal to
    ''' ANALYSIS_FD_ZJZ. The sort order does not change the result, and a table with no fields gives
    ''' False.
    ''' </summary>
    Private Function CHKIsSpecialAsserts(ByVal gTbl As Guid) As Boolean
        '判断该表是否为总账与明细账不同的资产
        Dim dtvTmp As DataView, dtrvField As DataRowView
        Dim blnReturn As Boolean

        dtvTmp = New DataView(G_DataSet.Tables("FieldInf"))
        dtvTmp.RowFilter = "TBUID='" & gTbl.ToString & "'"
        dtvTmp.Sort = "FDDisplayNo"
        For Each dtrvField In dtvTmp
            If CInteger(dtrvField.Item("FDAnalysisUsed"), 0) = ANALYSIS_FD_ZJZ Then
                blnReturn = True
            End If
        Next


        Return blnReturn

    End Function

    ''' <summary>
    ''' Works out each grid column's share of the total grid width and passes those shares, together
    ''' with the current table, to a new frmRptChild preview. For example, widths 30, 250 and 100
    ''' out of 380 give about 0.079, 0.658 and 0.263. A child found by SearchMDIChild(6, ...) is
    ''' closed first, and the new preview is given FormStyle 6. Without any installed printer, only
    ''' a warning is shown.
    ''' </summary>
    Private Sub PrintMain()
        Dim lngDetailWidth As Integer, i As Integer
        Dim dblColSizeScale() As Double
        Dim lngReportColWidth As Integer
        Dim objChild As FrmMdiChild
        Dim frmRptPrewer As frmRptChild

        lngDetailWidth = 0
        ReDim Preserve dblColSizeScale(C1Flex.Cols.Count - 1)
        For i = 0 To C1Flex.Cols.Count - 1
            lngDetailWidth += C1Flex.Cols(i).Width
        Next
        For i = 0 To C1Flex.Cols.Count - 1

            ' The share is relative to the grid's on-screen widths, so resizing a column in the
            ' grid changes the printed proportions.
            dblColSizeScale(i) = CDbl(C1Flex.Cols(i).Width) / CDbl(lngDetailWidth)

        Next

        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
            objChild = SearchMDIChild(6, Nothing)
            If Not objChild Is Nothing Then
                objChild.Close()
                objChild = Nothing
            End If
            frmRptPrewer = New frmRptChild(m_Dataset.Tables(m_strCurrentTblNm), dblColSizeScale, BUTTON_PRINT, 0)
            frmRptPrewer.MdiParent = Me.MdiParent
            frmRptPrewer.FormStyle = 6
            frmRptPrewer.Show()
        ElseIf System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then  '增加没有安装打印机的提示
            MessageBox.Show(STR_MSG_NOPRINTER, "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Copies the rows-per-page setting into m_DetailRows and stops when it is not positive. When
    ''' intSysZero is 0, it replaces every numeric cell equal to 0 in the current table with DBNull.
    ''' That change goes into the cached table itself, so a later grid refresh would show blanks
    ''' too. It then rebuilds the report.
    ''' </summary>
    Private Sub PreExecutePrint()
        Dim lngRows, lngCols, lngPages As Integer
        Dim tmpDataRow As DataRow
        Dim lngDataItem As Integer
        Dim lngItem, lngField As Integer


        m_DetailRows = G_RegInfo.intSysPageRange
        lngRows = m_Dataset.Tables(m_strCurrentTblNm).Rows.Count + 1
        lngCols = m_Dataset.Tables(m_strCurrentTblNm).Columns.Count

        If m_DetailRows <= 0 Then
            Exit Sub
        End If

        If G_RegInfo.intSysZero = 0 Then
            For lngItem = 0 To m_Dataset.Tables(m_strCurrentTblNm).Rows.Count - 1
                For lngField = 0 To m_Dataset.Tables(m_strCurrentTblNm).Columns.Count - 1
                    ' IsNumeric skips cells that do not hold a number before they are compared
                    ' with 0.
                    If IsNumeric(m_Dataset.Tables(m_strCurrentTblNm).Rows(lngItem).Item(lngField)) Then
                        If m_Dataset.Tables(m_strCurrentTblNm).Rows(lngItem).Item(lngField) = 0 Then
                            m_Dataset.Tables(m_strCurrentTblNm).Rows(lngItem).Item(lngField) = DBNull.Value
                        End If
                    End If
                Next
            Next
        End If

        ' The page count is rows divided by rows per page, rounded up. For example, 45 data rows
        ' plus the header make 46, and 46 / 20 = 2.3 gives 3 pages.
        If lngRows / m_DetailRows - Fix(lngRows / m_DetailRows) > 0 Then
            lngPages = Fix(lngRows / m_DetailRows) + 1
        Else
            lngPages = lngRows / m_DetailRows
        End If

        Call BuildPrintDocument()
    End Sub


    ''' <summary>
    ''' Rebuilds m_C1RprtMain for the current table: landscape A4 with margins taken from m_mgnRprt,
    ''' a row height derived from the printable height, and a page header holding the title, the
    ''' firm name from INF_ProjectInf, a page-number field and one bordered caption per grid column.
    ''' It reads m_DetailRows, which PreExecutePrint sets before calling it.
    ''' </summary>
    Private Sub BuildPrintDocument()
        Dim curDetailWidth As Double
        ' ReDim with an upper bound of 8 gives indexes 0 to 8. The table has eight columns, so the
        ' last slot stays 0, and likewise for the other two arrays.
        ReDim Preserve m_iFG_SWZC_Cols_Width(8)
        m_iFG_SWZC_Cols_Width(0) = 30
        m_iFG_SWZC_Cols_Width(1) = 120
        m_iFG_SWZC_Cols_Width(2) = PPC_FIELD_MARGIN   '50
        m_iFG_SWZC_Cols_Width(3) = PPC_FIELD_MARGIN   '50
        m_iFG_SWZC_Cols_Width(4) = PPC_FIELD_MARGIN   '50
        m_iFG_SWZC_Cols_Width(5) = PPC_FIELD_MARGIN   '50
        m_iFG_SWZC_Cols_Width(6) = PPC_FIELD_MARGIN   '50
        m_iFG_SWZC_Cols_Width(7) = PPC_FIELD_MARGIN   '50

        ReDim Preserve m_iFG_FSW_Cols_Width(7)
        m_iFG_FSW_Cols_Width(0) = 30
        m_iFG_FSW_Cols_Width(1) = 120
        m_iFG_FSW_Cols_Width(2) = PPC_FIELD_MARGIN   '50
        m_iFG_FSW_Cols_Width(3) = PPC_FIELD_MARGIN   '50
        m_iFG_FSW_Cols_Width(4) = PPC_FIELD_MARGIN   '50
        m_iFG_FSW_Cols_Width(5) = PPC_FIELD_MARGIN   '50
        m_iFG_FSW_Cols_Width(6) = PPC_FIELD_MARGIN   '50

        ReDim Preserve m_iFG_CFL_Cols_Width(9)
        m_iFG_CFL_Cols_Width(0) = 30
        m_iFG_CFL_Cols_Width(1) = 120
        m_iFG_CFL_Cols_Width(2) = PPC_FIELD_MARGIN  '50
        m_iFG_CFL_Cols_Width(3) = PPC_FIELD_MARGIN  '50
        m_iFG_CFL_Cols_Width(4) = PPC_FIELD_MARGIN  '50
        m_iFG_CFL_Cols_Width(5) = PPC_FIELD_MARGIN  '50
        m_iFG_CFL_Cols_Width(6) = PPC_FIELD_MARGIN  '50
        m_iFG_CFL_Cols_Width(7) = PPC_FIELD_MARGIN  '50
        m_iFG_CFL_Cols_Width(8) = PPC_FIELD_MARGIN  '50
        Dim iRow As Integer, icol As Integer
        Dim rptFileName As String, rptTitleText As String
        Dim fldXPosition As Integer
        Dim dvData As DataView


        ' While a report is still rendering, the call beeps and returns without touching it.
        If m_C1RprtMain.IsBusy Then
            Beep()
            Exit Sub
        End If

        Dim lngRows, lngCols, lngPages As Integer
        Dim tmpDataRow As DataRow
        Dim lngDataItem As Integer

        lngRows = m_Dataset.Tables(m_strCurrentTblNm).Rows.Count + 1
        lngCols = m_Dataset.Tables(m_strCurrentTblNm).Columns.Count

        With m_C1RprtMain
            Dim repField As C1.Win.C1Report.Field

            .Clear()
            .ReportName = m_strCurrentTblNm
            '//设置报表缺省值
            .Font.Size = PPC_REPORT_FONTSIZE

            '//布局设置
            With .Layout
                .Orientation = C1.Win.C1Report.OrientationEnum.Landscape
                .PaperSize = Drawing.Printing.PaperKind.A4

                ' Margins are converted from hundredths of an inch to twips; with the default 100
                ' each margin is 1440 twips.
                .MarginBottom = (CONST_INCH_TWIPS * m_mgnRprt.Bottom / 100)
                .MarginLeft = (CONST_INCH_TWIPS * m_mgnRprt.Left / 100)
                .MarginRight = (CONST_INCH_TWIPS * m_mgnRprt.Right / 100)
                .MarginTop = (CONST_INCH_TWIPS * m_mgnRprt.Top / 100)


                ' In landscape the paper's height becomes the report width, and the paper's width
                ' minus the top and bottom margins becomes the printable height, held in
                ' curDetailWidth.
                If .Orientation = C1.Win.C1Report.OrientationEnum.Landscape Then
                    '宽度
                    .Width = (CONST_INCH_TWIPS * m_C1RprtMain.Document.DefaultPageSettings.PaperSize.Height / 100) - .MarginLeft - .MarginRight
                    '高度
                    curDetailWidth = (CONST_INCH_TWIPS * m_C1RprtMain.Document.DefaultPageSettings.PaperSize.Width / 100) - .MarginTop - .MarginBottom
                Else
                    '宽度
                    .Width = (CONST_INCH_TWIPS * m_C1RprtMain.Document.DefaultPageSettings.PaperSize.Width / 100) - .MarginLeft - .MarginRight
                    '高度
                    curDetailWidth = (CONST_INCH_TWIPS * m_C1RprtMain.Document.DefaultPageSettings.PaperSize.Height / 100) - .MarginTop - .MarginBottom
                End If
            End With

            ' The printable height is shared between the data rows and the header rows. For
            ' example, 9000 twips with 20 rows per page gives 9000 / 28, about 321 twips per row.
            m_EachRowHeight = curDetailWidth / (m_DetailRows + PPC_HEADER_ROWS)

            'sort the data
            dvData = m_Dataset.Tables(m_strCurrentTblNm).DefaultView
            ' Sorting by row number makes the printout follow the same order as the grid. The sort
            ' is applied to the table's shared DefaultView.
            dvData.Sort = "序号 ASC"
            .DataSource.Recordset = dvData        'set the datasource

            Dim detail As C1.Win.C1Report.Section = .Sections(C1.Win.C1Report.SectionTypeEnum.PageHeader)
            detail.Height = m_EachRowHeight * PPC_HEADER_ROWS
            detail.Visible = True
            Dim newField As C1.Win.C1Report.Field

            ' Half the report width, used as the width of the two fields on header row 3. The
            ' column loop below reassigns it to each column's width.
            fldXPosition = .Layout.Width / 2

            '添加报表标题
            .Font.Name = PPC_TITLE_FONTNAME
            .Font.Size = PPC_TITLE_FONTSIZE
            .Font.Bold = True
            ' The title spans three row heights across the full report width, centred at the top.
            newField = detail.Fields.Add("Fld0", m_strCurrentTblNm, _
                                         0, 0, .Layout.Width, m_EachRowHeight * 3)
            newField.Calculated = False
            newField.Align = C1.Win.C1Report.FieldAlignEnum.CenterTop
            newField.Width = .Layout.Width


            newField.Font.Name = PPC_REPORT_FONTNAME
            .Font.Size = 8
            .Font.Bold = False
            Dim strCopRptTitle As String
            ' Needs at least one row in INF_ProjectInf; only the first row's PIAssetFirm is used.
            strCopRptTitle = CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIAssetFirm"), "")

            Dim strRptResponsible As String
            strRptResponsible = "资产占有单位名称： " & RTrim(strCopRptTitle)
            newField = detail.Fields.Add("Fld1", strRptResponsible, _
                                         0, m_EachRowHeight * 3, fldXPosition, m_EachRowHeight)
            newField.Calculated = False
            newField.Align = C1.Win.C1Report.FieldAlignEnum.LeftTop
            newField.Width = fldXPosition


            ' The page text is a C1Report expression, marked Calculated below, so Page and Pages
            ' are evaluated on each page. A format of 1 shows only the current page; any other
            ' value also shows the total.
            If G_RegInfo.intSysPageFormat = 1 Then
                strCopRptTitle = """第 """ & " & Page & " & """ 页"""
            Else
                strCopRptTitle = """共 """ & " & Pages & " & """ 页第 """ & " & Page & " & """ 页"""
            End If
            newField = detail.Fields.Add("Fld2", strCopRptTitle, _
                                         fldXPosition, m_EachRowHeight * 3, fldXPosition, m_EachRowHeight)
            newField.Calculated = True
            newField.Align = C1.Win.C1Report.FieldAlignEnum.RightTop
            newField.Width = fldXPosition

            Dim curDetailYPosition As Double
            curDetailYPosition = 0

            ' Lays out the caption cells on header row 4. Despite their names, curDetailYPosition
            ' holds the horizontal offset and fldXPosition the width. For DB_TBL_SWHZ, column 1
            ' starts at 30 with width 120, column 2 at 150 with width 50, and column 3 at 200.
            For icol = 0 To C1Flex.Cols.Count - 1

                If icol = 0 Then
                    curDetailYPosition = 0
                    fldXPosition = PPC_FIELD_MARGIN
                Else

                    ' If the current table name matches none of the three names, the offset and
                    ' width keep their previous values.
                    Select Case m_strCurrentTblNm
                        Case DB_TBL_SWHZ
                            curDetailYPosition += m_iFG_SWZC_Cols_Width(icol - 1)
                            fldXPosition = m_iFG_SWZC_Cols_Width(icol)
                        Case DB_TBL_FSWHZ
                            curDetailYPosition += m_iFG_FSW_Cols_Width(icol - 1)
                            fldXPosition = m_iFG_FSW_Cols_Width(icol)
                        Case DB_TBL_CFLHZ
                            curDetailYPosition += m_iFG_CFL_Cols_Width(icol - 1)
                            fldXPosition = m_iFG_CFL_Cols_Width(icol)
                    End Select


                End If
                rptFileName = "FldDeatailCol" & CStr(icol)

                '//原CPG字段标题不打印'，而要打印[序号]、[科目]、[上年决算数]、[本年决算数]等字段名
                rptTitleText = "[" & C1Flex.Cols(icol).Caption & "]"
                repField = detail.Fields.Add(rptFileName, rptTitleText, _
                                            curDetailYPosition, _
                                            m_EachRowHeight * 4, _
                                            fldXPosition, _
                                            m_EachRowHeight)
                repField.Calculated = False
                repField.Align = C1.Win.C1Report.FieldAlignEnum.CenterBottom
                repField.Width = fldXPosition
                repField.BorderStyle = C1.Win.C1Report.BorderStyleEnum.Solid
                repField.BorderColor = Drawing.Color.Black
                ' Every caption cell gets a solid black border of PPC_DETAIL_LINEWIDTH.
                repField.LineWidth = PPC_DETAIL_LINEWIDTH
            Next

            detail = Nothing    'dealloc detail object
        End With
    End Sub


    ''' <summary>
    ''' Empty handler. Editing is switched off in InitForm, so the event is not expected to fire.
    ''' </summary>
    Private Sub C1Flex_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1Flex.AfterEdit


    End Sub
End Class
