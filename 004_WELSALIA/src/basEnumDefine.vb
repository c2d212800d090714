''' <summary>
''' Form styles, cell types and codes that the callers name but no file declared. Values follow
''' the FORM_* constants of basGlobalConst and the plain numbers the sibling forms
''' (FrmReceiptData, frmReceiptWidth, frmRptChild) use for the same cases.
''' </summary>
Module basEnumDefine
    ''' <summary>MDI child styles; numbers as the FORM_* constants and CreateChildForm's cases.</summary>
    Public Enum FORMSTYLE
        TB_Print = 2            ' 报表中心 (frmReport)
        TABLE = 5               ' 成本法表格填制 (FrmDataChild)
        Asset_BalSht = 5        ' 资产负债表: frmRptChild's report type 5; the data refresh and 清查调整汇总 close windows of this style
        Asset_Dpt = 6           ' 资产负债表 预览 (frmRptChild)
        AFFIXMANAGE = 9         ' 附件管理
        Reassessment = 10       ' 评估报告生成 (frmDoc)
        AdjustTable = 12        ' 清查调整汇总
        QUERY = 14              ' 收益法填表 (FrmReceiptData)
        MODELEDIT = 16          ' 报告模板编辑 (frmModel)
        ' Styles no window of this program takes.
        TB_PkHs = 31
        GROUPUNITS = 32
        RELATION = 33
        CALCULATE = 34
        CALCULATE2 = 35
        TEMPLATE = 36
        SHORTCUTMENU = 37
        MAINMENU = 38
        FORMULARTOOL = 39
    End Enum

    Public Enum FormStyleEnum
        ChildPrintPreView = 6
    End Enum

    Public Enum FORM_STYLE
        _5_TABLE_VIEW = 5
        _14_POPUP_QUERY_TABLE_VIEW = 14
    End Enum

    Public Enum GetMdiChildFormStyle
        frmPersonInfo = 4
        FrmDataChild = 5
        frmTrial_Market = 7
        frmAttach = 9
        Frm_back = 11
        FrmReceiptData = 14
    End Enum

    Public Const FORM_EVALUATE_COST As Integer = FORM_DATA
    ' Windows this program does not have.
    Public Const FORM_DEFINE_FORMULA As Integer = 40
    Public Const FORM_MAKE_BILL As Integer = 41

    ''' <summary>Cell types of basFlexGird.SetColData (the CELL_* constants).</summary>
    Public Enum HIDTypeEnum
        HID_NUMBER = CELL_NUMBER
        HID_BOOL = CELL_CHECK
        HID_DATE = CELL_DATE
        HID_STRING = CELL_TEXTSTRING
        HID_STRING_MUTI = CELL_TEXTSTRING
    End Enum

    Public Enum ColTypeEnum
        CELLTYPE_NO = CELL_NUMBER
        CELLTYPE_text = CELL_DOUBLE
        CELLTYPE_Project = CELL_TEXTSTRING
        CELLTYPE_ROWID = CELL_OBJECT
    End Enum

    ''' <summary>FieldInf.FDAnalysisUsed roles of the balance-sheet fields (ANALYSIS_FD_*); RederAstDpt takes the balance sheet's 科目名称 from the 上年数 field.</summary>
    Public Enum AnalysisUsed
        期末数 = ANALYSIS_FD_ZJ
        调整后帐面值 = ANALYSIS_FD_TZZJ
        上年数 = ANALYSIS_FD_KM
    End Enum

    ''' <summary>Receipts_Inf.RSType of the income tables.</summary>
    Public Enum TableType
        Table历史数据录入 = 1
        Table录入 = 2
        Table汇总 = 3
    End Enum
    Public Const TBLTYPE_SYBSJLR As Integer = TableType.Table历史数据录入
    Public Const TBLTYPE_CWZB As Integer = TableType.Table录入
    Public Const TBLTYPE_XJFXJWCS As Integer = TableType.Table汇总

    ''' <summary>Why a grid cell changes (m_intCellChangeCause of the income-table windows).</summary>
    Public Enum ChangeCauseFlg
        System = 10             ' the grid is being filled from the table: CellChanged checks nothing
    End Enum
    Public Enum EnumChgRData
        CHGDATA_INITCFGTABLE = ChangeCauseFlg.System
    End Enum
    Public Enum Enum_CellChangeCause
        ccUnKnown = 1
        cccEdit = 2
        cccGrid = 10
    End Enum
    Public Enum ChangeCauses
        PASTE = 4
        UNDO = 8
    End Enum

    ''' <summary>StructUndoCell.intIndex (what to undo) and intInfection (rows added).</summary>
    Public Enum eUndoCmd
        EditCell = 1
        AddRow = 4
    End Enum

    ''' <summary>Receipts_RowInf.RWSpecialRow.</summary>
    Public Enum EnumSpecialRow
        RowRead = 4
        RowCollectionResult = 5
        RowCollectionBookBalance = 6
        RowFixData = 7
    End Enum

    Public Enum EnumSysDataGroup
        YSB = 0
    End Enum

    ''' <summary>Receipts_RelationInf.RTFormulaUse and RTFormulaArea: constants, as the callers format them into filters as numbers.</summary>
    Public Class EnumTFormulaUse
        Public Const FORMULA_COMPUTE As Integer = 1
    End Class

    Public Class EnumTFormulaArea
        Public Const FOMULA_AREA_ROW As Integer = 1
        Public Const FOMULA_AREA_BOTH As Integer = 2
    End Class

    ''' <summary>INF_ProjectInf.PISubjectLock: declared columns locked, or the whole table.</summary>
    Public Enum EnumPISubjectLock
        SUBJECTLOCKDECLARE = 1
        SUBJECTLOCKALL = 2
    End Enum

    ''' <summary>COSDataSource of rows read from a declaration workbook (DB_DATASOURCE_ORIGIN).</summary>
    Public Enum ENU_DataSource
        Import = DB_DATASOURCE_ORIGIN
    End Enum
End Module

''' <summary>Prints without the progress dialog; frmRptChild prints on its own thread with frmCancelPrint.</summary>
Public Class MyPrintController
    Inherits System.Drawing.Printing.StandardPrintController
End Class
