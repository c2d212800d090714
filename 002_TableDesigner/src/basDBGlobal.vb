' Shared vocabulary for template files: the file filter, the names of the tables a template holds
' and of their columns, and the integer codes that some of those columns carry.
' basCryptoOperateOnDB builds its SELECT statements from the table names here, so changing a
' name's value changes which table is read from every existing template file. Constants are
' grouped by the table whose columns they name, followed by code sets for flags, kinds, types and
' change tracking.
Option Strict Off
Option Explicit On 
Module basDBGlobal

    Public Const TEMPLATE_DATABASE_VERSION9 As String = "Ver0.9"

    ''' <summary>
    ''' Template file filter; the working-path code in basCryptoOperateOnDB drops the last four
    ''' characters of a file name, which matches the length of ".tpl".
    ''' </summary>
    Public Const STR_FILETYPE As String = "*.tpl"

    '=========================
    ' 数据库表名
    '=========================
    Public Const TABLENM_TE As String = "TemplateInf"
    ''' <summary>
    ''' Together with TABLENM_PGI, these are the six tables that OpenDB reads in its all-tables
    ''' mode. Only TemplateInf is read in the OPEN_TABLE_TE mode.
    ''' </summary>
    Public Const TABLENM_TB As String = "TableInf"
    Public Const TABLENM_FD As String = "FieldInf"
    Public Const TABLENM_RO As String = "RowInf"
    Public Const TABLENM_RE As String = "RelationInf"

    '============================
    '模板信息表
    '============================
    ' 列名
    Public Const DB_FLD_TEUID As String = "TEUID"                   ' 模板自动编号
    ''' <summary>
    ''' Tables are read with SELECT *, so the loaded columns keep their stored names, and these
    ''' strings must match those names exactly.
    ''' </summary>
    Public Const DB_FLD_TEUNAME As String = "TEUName"               ' 名称
    Public Const DB_FLD_TEDESCRIBE As String = "TEDescribe"         ' 描述
    Public Const DB_FLD_TEUSERCOUNT As String = "TEUserCount"       ' 使用次数
    Public Const DB_FLD_TEVERSION As String = "TEVersion"           ' 模板版本
    Public Const DB_FLD_TEROWSTATE As String = "TERowState"         ' 行状态 
    Public Const DB_FLD_TEUID2 As String = "TEUID2"
    ' ================================

    ' ================================
    '  表定义信息表
    ' ================================
    ' 列名
    Public Const DB_FLD_TBUID As String = "TBUID"                       ' 表自动编号
    ''' <summary>
    ''' Column names of TableInf, which must match the stored columns for the same reason as the
    ''' template columns above.
    ''' </summary>
    Public Const DB_FLD_TBUNAME As String = "TBUName"                   ' 表名
    Public Const DB_FLD_TBDESCRIBE As String = "TBDescribe"             ' 描述
    Public Const DB_FLD_TBTYPE As String = "TBType"                     ' 表格类型
    Public Const DB_FLD_TBLEVEL As String = "TBLevel"                   ' 表层次
    Public Const DB_FLD_TBUIDUPLEVEL As String = "TBUIDUpLevel"         ' 上级表UID
    Public Const DB_FLD_TBANALYSISMETHODS As String = "TBAnalysisMethods"         ' 分析方法
    Public Const DB_FLD_TBRECKONMODE As String = "TBReckonMode"         ' 应征人口口径模式
    Public Const DB_FLD_TBROWSTATE As String = "TBRowState"             ' 行状态 
    Public Const DB_FLD_TBLEVELPOSITION As String = "TBLevelPosition"   '表层次定位
    '表格结构_计量方式
    Public Const DB_FLD_TBFORDECLARE As String = "TBForDeclare"         '0:表示不需要计量方式 1：表示需要计量方式
    '表格结构_仍行项目类型
    Public Const DB_FLD_TBADJUSTTYPE As String = "TBAdjustType"
    ' ================================
    ' 是否可以添加未行号科目
    ' ================================
    Public Const DB_FLD_TBPREDEFINEWXHKM As String = "TBPreDefineWXHkm"

    '===============================
    '字段信息表
    '===============================
    ' 列名
    Public Const DB_FLD_FDUID As String = "FDUID"                       ' 列自动编号
    ''' <summary>
    ''' Column names of FieldInf, the per-column definitions of each table.
    ''' </summary>
    Public Const DB_FLD_FDNAME As String = "FDName"                     ' 名称
    Public Const DB_FLD_FDDESCRIBE As String = "FDDescribe"             ' 描述
    Public Const DB_FLD_FDTYPE As String = "FDType"                     ' 字段类型
    Public Const DB_FLD_FDDISPLAYNO As String = "FDDisplayNo"           ' 显示序号
    Public Const DB_FLD_FDDISPLAYWIDTH As String = "FDDisplayWidth"     ' 显示宽度
    Public Const DB_FLD_FDDIGITSOFDECIMAL As String = "FDDigitsOfDecimal" ' 小数字数
    Public Const DB_FLD_FDROWSTATE As String = "FDRowState"             ' 行状态
    Public Const DB_FLD_FDTEXTLENGTH As String = "FDTextLength"         '文本长度
    Public Const DB_FLD_FDPRINTFLAG As String = "FDPrintFlag"           ' 是否在打印中显示
    Public Const DB_FLD_FDANALYSISUSED As String = "FDAnalysisUsed"     ' 是否作为分析的概念
    Public Const DB_FLD_FDROWADD As String = "FDRowAdd"                 ' 是否允许用户添加行
    Public Const DB_FLD_FDFORDECLARE As String = "FDForDeclare"         ' 报表类型是否有计量单位
    Public Const DB_FLD_FDFORSUBTOTAL As String = "FDForSubTotal"       ' 是否为小计列
    Public Const DB_FLD_FDPRINTNAME As String = "FDPrintName"           '打印列名称
    Public Const DB_FLD_FDPRINTGROUPID As String = "FDPrintGroupID"     '打印列组ID
    Public Const DB_FLD_FDDISPLAYWIDTH_DEFAULT As String = "FDDisplayWidthDefault" ' 默认显示宽度
    Public Const DB_FLD_FDDISPLAYWIDTH_PRINT As String = "FDDisplayWidthPrint" ' 打印显示宽度
    '   ==================================

    ' ===============================
    '  行定义信息表
    ' ===============================
    ' 列名
    Public Const DB_FLD_ROUID As String = "ROUID"               ' 行自动编号
    ''' <summary>
    ''' Column names of RowInf, the per-row definitions.
    ''' </summary>
    Public Const DB_FLD_ROROWNO As String = "RORowNo"           ' 行号
    Public Const DB_FLD_ROROWSTATE As String = "RORowState"     ' 行状态
    Public Const DB_FLD_ROROWEDITABLE As String = "RORowEditable" ' 行是否可修改

    '=================================
    '  关联关系表
    '=================================
    Public Const DB_FLD_REUID As String = "REUID"                   ' 关联关系自动编号
    ''' <summary>
    ''' Column names of RelationInf, where formulas are stored.
    ''' </summary>
    Public Const DB_FLD_REFORMULA As String = "REFormula"           ' 公式
    Public Const DB_FLD_REROWSTATE As String = "RERowState"         ' 行状态
    Public Const DB_FLD_REFORMULASTATE As String = "REFormulaState" ' 公式状态
    Public Const DB_FLD_RECALCNULL As String = "RECalcNull"         ' Null参与计算方式
    Public Const DB_FLD_REFORMULATYPE As String = "REFormulaType"   ' 公式类型

    '====================================
    Public Const DEF_FDPRINTFLAG_PRINT As Integer = 1   ' 打印
    Public Const DEF_FDPRINTFLAG_CHECK As Integer = 2   ' 复核
    Public Const DEF_FDPRINTFLAG_NONE As Integer = 0    ' 不定

    '====================================
    Public Const TABLE_KIND_HZ = 0
    ''' <summary>
    ''' The three table-kind codes run 0 to 2 with no gaps.
    ''' </summary>
    Public Const TABLE_KIND_MX_YXH = 1
    Public Const TABLE_KIND_MX_WXH = 2

    '====================================
    Public Const PREPARE_NONE As Integer = 0             ' 非申报单
    Public Const PREPARE_FOR_DECLARE As Integer = 1       '申报单

    '=================================
    ' 表格的调整方式
    '=================================
    Public Const TB_ADJUSTTYPE_ADJNONE As Integer = 0               ' 不调整
    ''' <summary>
    ''' The adjustment-type codes run 0 to 3, with 0 meaning no adjustment.
    ''' </summary>
    Public Const TB_ADJUSTTYPE_ASSET As Integer = 1                 ' 资产科目
    Public Const TB_ADJUSTTYPE_DEBT As Integer = 2                  ' 负债科目  
    Public Const TB_ADJUSTTYPE_OWNER As Integer = 3                 ' 权益科目

    '=================================
    ' 预定义科目是否允许自定义未行号科目的标记 
    '=================================
    Public Const TB_PREDEFINEKM_WXHALLOWED As Integer = 1     ' 允许自定义未行号科目
    '=================================
    '一般表结构 
    '=================================
    Public Const GI_TABLE_NONE As Integer = 0       ' 不定
    ''' <summary>
    ''' The general-structure codes skip 3 and 4, so only 0, 1, 2 and 5 are defined.
    ''' </summary>
    Public Const GI_TABLE_GROUP As Integer = 1       ' 分组表
    Public Const GI_TABLE_FILITER_T2 As Integer = 2       ' 对应科目表   预定义模板表格类型  (非编辑方式 编辑方式)
    Public Const GI_TABLE_FILITER_T5 As Integer = 5       ' 对应科目表   预定义模板表格类型

    '=================================
    ' 字段是否小计列
    '=================================
    Public Const FD_ISSUBTOTAL_NO As Integer = 0
    Public Const FD_ISSUBTOTAL_YES As Integer = 1

    '================================
    ' 公式类型
    '================================
    Public Const FORMULATYPE_INTABLE As Integer = 1
    ''' <summary>
    ''' Formula-type codes start at 1, and no constant is defined for 0.
    ''' </summary>
    Public Const FORMULATYPE_EXTABLE As Integer = 2
    Public Const FORMULATYPE_COLINTABLE As Integer = 3

    '================================
    ' 行的状态
    '================================
    Public Const TRA_ROWSTATE_UNCHANGED As Integer = 0
    ''' <summary>
    ''' The changed-state codes are 1, 2 and 4 rather than 1, 2 and 3, so each one occupies a
    ''' separate bit.
    ''' </summary>
    Public Const TRA_ROWSTATE_CHANGED_ADD As Integer = 1
    Public Const TRA_ROWSTATE_CHANGED_MODIFY As Integer = 2
    Public Const TRA_ROWSTATE_CHANGED_DEL As Integer = 4

    '=====================================
    '设计器_mainForm窗体函数返回值
    '=====================================
    Public Const FUNMAIN_RETURN_VAL_EDITED As Integer = 1 '已经编辑设置好参数，主窗中需要清除现有数据重新构造
    Public Const FUNMAIN_RETURN_VAL_NOTHING As Integer = 0

    '============================
    '修改临时表
    '============================
    ' 表名
    Public Const TABLENM_TEMP As String = "TMP_FormZCPGModified"
    ' 列名
    Public Const DB_FLD_TMP_ID As String = "TMPID"
    ''' <summary>
    ''' Columns of TMP_FormZCPGModified. Each row pairs one DEF_MODOBJECT_ code with a change kind
    ''' and the old and new names involved.
    ''' </summary>
    Public Const DB_FLD_TMP_MODTBUID As String = "TMPTBUID"
    Public Const DB_FLD_TMP_MODUID As String = "TMPModUID"
    Public Const DB_FLD_TMP_MODOBJECT As String = "TMPModObject"     ' 见 MODOBJECT_XXX 定义
    Public Const DB_FLD_TMP_MODTYPE As String = "TMPModType"         ' 0:UPDATE 1:INSERT 2:DELETE 
    Public Const DB_FLD_TMP_MODOLDNANE As String = "TMPModOldName"   ' 旧名字
    Public Const DB_FLD_TMP_MODNEWNAME As String = "TMPModNewName"   ' 新名字
    ' 修改对象定义
    Public Const DEF_MODOBJECT_TB As Integer = 1                     ' 表定义信息
    ''' <summary>
    ''' The modification-object codes run 1 to 5, with no code for 0.
    ''' </summary>
    Public Const DEF_MODOBJECT_FD As Integer = 2                     ' 字段定义信息
    Public Const DEF_MODOBJECT_RE As Integer = 3                     ' 关联信息
    Public Const DEF_MODOBJECT_FD_TYPE As Integer = 4                ' 字段信息i的数据类型
    Public Const DEF_MODOBJECT_RO As Integer = 5                     ' 行定义的名称

    '================================
    '打印列组信息
    '================================
    '表名
    Public Const TABLENM_PGI As String = "PrintGroupInf"
    '=列名
    Public Const DB_FLD_PGIUID As String = "PGIUID"                  '打印列组UID
    ''' <summary>
    ''' Columns of PrintGroupInf, the sixth table that OpenDB loads in all-tables mode.
    ''' </summary>
    Public Const DB_FLD_PGIFDGROUPNAME As String = "PGIFDGroupName"  '打印列组名称
    Public Const DB_FLD_PGIFDGPIDX As String = "PGIFDGpIdx"          '打印列组序号
    Public Const DB_FLD_PGITYPE As String = "PGIType"
    '打印列组类型：0 行标延伸至清单行标 1 否
    Public Const DB_FLD_PGIMEMO As String = "PGIMemo"
    '=============================
    '常量，字段类型Integer 类型
    '=============================
    Public Const DB_FDTYPE_INT As Integer = 2
    ''' <summary>
    ''' Field-type codes 2, 5, 7 and 8 are not consecutive, so a range check cannot replace
    ''' comparing against each constant.
    ''' </summary>
    Public Const DB_FDTYPE_DOUBLE As Integer = 5
    Public Const DB_FDTYPE_DATE As Integer = 7
    Public Const DB_FDTYPE_STRING As Integer = 8

    '条件注释:不同于打印名称没有换行符，打印名称通过换行符区分本列组与下列组
    Public Const FDPRINTNAME_ENTERNEWLINE_FLAG As String = "|"

End Module
