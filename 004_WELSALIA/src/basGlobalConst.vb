' Collects the program's shared constants: registry key paths and value names with the codes their
' values may take, table and column names of the project databases, numeric codes for row states,
' kinds, flags and modes, file names and extensions, user message text and window-type codes. The
' module holds no state and no methods; every member is a Public Const whose value is fixed at
' compile time. Many numeric values repeat across unrelated groups (1, 2 and 3 each mean different
' things in several groups), so callers must pick a constant by its group prefix, not by value.
' Changing one value never changes a like-valued constant elsewhere.
Option Strict Off
Option Explicit On 

''' <summary>
''' Module members are reachable by bare name throughout the project, so a constant of the same name
''' declared in another module of the same namespace would make unqualified uses ambiguous; keep the
''' group prefixes below when adding names.
''' </summary>
Module basGlobalConst

    ' 注册表根节点
    ' REGISTRY_ROOT_PATH                      : 资产评估系统根节点
    ' REGISTRY_ITEMNAME_VERSION                                : 资产评估系统的版本号
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_WINDOWSHOWMODE                         : 资产评估系统显示模式
    ' REGISTRY_ITEMNAME_WINDOWWIDTH                            : 资产评估系统窗口宽度
    ' REGISTRY_ITEMNAME_WINDOWHEIGHT                           : 资产评估系统窗口高度
    ' REGISTRY_ITEMNAME_WINDOWTOP                              : 资产评估系统窗口上部
    ' REGISTRY_ITEMNAME_WINDOWLEFT                             : 资产评估系统窗口左部
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_RECFILE_LIST1 ～REGISTRY_ITEMNAME_RECFILE_LIST4 : 资产评估系统最近打开文件项
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMDATAPATH                         : 资产评估系统数据文件目录
    ' REGISTRY_ITEMNAME_SYSTEMRUNPATH                          : 资产评估系统运行目录
    ' REGISTRY_ITEMNAME_SYSTEMISAUTOBACKUP                     : 资产评估系统是否自动备份文件
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_ISUNIONPRJ                             : 是否有汇总项目
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMREMARKLINE                       : 资产评估系统是否打印水印
    '      REGISTRY_ITEMVALUE_REMARKLINE_SHOW                 : 打印水印线
    '      REGISTRY_ITEMVALUE_REMARKLINE_HIDE                 : 不打印水印线
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR1～REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR5  : 五种背景颜色
    ' REGISTRY_ITEMNAME_SYSTEMWORDCOLOR                        : 字体颜色
    ' REGISTRY_ITEMNAME_SYSTEMCAPITALCOLOR                     : 隐藏列背景颜色
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMDATAGTOUP                        : 数据分组信息
    '      REGISTRY_ITEMVALUE_DATAGROUP                       : 将数据分组
    '      REGISTRY_ITEMVALUE_DATANOTGROUP                    : 不将数据分组
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMDATAAUOT                         : 是否自动合并
    '      REGISTRY_ITEMVALUE_AUTOREDUCE                      : 自动合并
    '      REGISTRY_ITEMVALUE_NOT_AUTOREDUCE                  : 不自动合并
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMVALUEPRECISION                   : 数值精度
    '      REGISTRY_ITEMVALUE_VALUEPRECISIONFEN               : 精确到分
    '      REGISTRY_ITEMVALUE_VALUEPRECISIONYUAN              : 精确到圆
    '      REGISTRY_ITEMVALUE_VALUEPRECISIONHUNDREDYUAN       : 精确到百元
    ' REGISTRY_ITEMNAME_SYSTEMDATAEXISTCOLOR                   : 数据已经填写的颜色
    ' REGISTRY_ITEMNAME_SYSTEMZHUSHICOLOR                      : 注释行颜色
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMPRINTALL                         : 是否打印所有表或单个表
    '      REGISTRY_PRINT_OBJ_ALL                             : 打印所有已填表
    '      REGISTRY_PRINT_OBJ_EACH                            : 打印单个已填表
    ' REGISTRY_ITEMNAME_SYSTEMBACKUPMODE                       : 备份方式
    '      REGISTRY_ITEMVALUE_BAKMODE_AUTO                    : 自动备份
    '      REGISTRY_ITEMVALUE_BAKMODE_MANU                    : 手动备份
    ' REGISTRY_ITEMNAME_SYSTEMBACKUPRECORDS                    : 自动备份记录数
    '      REGISTRY_ITEMVALUE_BAKRECORDS_5                    : 自动备份5条记录
    '      REGISTRY_ITEMVALUE_BAKRECORDS_10                   : 自动备份10条记录
    '      REGISTRY_ITEMVALUE_BAKRECORDS_20                   : 自动备份20条记录
    ' REGISTRY_ITEMNAME_SYSTEMBACKUPTIMEINTERVAL               : 自动备份时间间隔
    ' REGISTRY_ITEMNAME_SYSTEMISDUEBACKUP                      : 是否保存退出就备份
    ' REGISTRY_ITEMNAME_SYSTEMISAUTOBACKUP                     : 是否自动备份
    ' REGISTRY_ITEMNAME_SYSTEMISDOBKDOC                        : 是否自动备份文件
    ' REGISTRY_ITEMNAME_SYSTEMAUTOREDUCE                       : 是否合并备份文件
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMREARRANGETYPE                    : 表格重排方式
    '----------------------------------------------------------------------------------------------------
    ' REGISTRY_ITEMNAME_SYSTEMSUBTOTAL                         : 打印不合计
    ' REGISTRY_ITEMNAME_SYSTEMEXEGESIS                         : 打印不注释
    ' REGISTRY_ITEMNAME_SYSTEMDOTZERO                          : 打印无小数零
    ' REGISTRY_ITEMNAME_SYSTEMZERO                             : 打印无零
    '----------------------------------------------------------------------------------------------------

    ' 根节点
    Public Const REGISTRY_ROOT_PATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5"                              ' 资产评估一体化根节点

    ' 子节点属性
    '   文件版本
    Public Const REGISTRY_ITEMNAME_VERSION As String = "Version"
    '----------------------------------------------------------------------------------------------------
    '   窗口显示方式
    Public Const REGISTRY_ITEMNAME_WINDOWSHOWMODE As String = "WindowShowMode"                                         ' 窗口显示方式
    '   窗口位置
    Public Const REGISTRY_ITEMNAME_WINDOWLEFT As String = "WindowLeft"                                                 ' 窗口左位置
    ''' <summary>
    ''' The window's left, top, height and width are stored under four separate value names, so
    ''' restoring a saved placement takes four registry values; the show mode has its own name
    ''' above.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_WINDOWTOP As String = "WindowTop"                                                  ' 窗口上位置
    '   窗口大小
    Public Const REGISTRY_ITEMNAME_WINDOWHEIGHT As String = "WindowHeight"                                            ' 窗口高度
    Public Const REGISTRY_ITEMNAME_WINDOWWIDTH As String = "WindowWidth"                                              ' 窗口宽度
    '----------------------------------------------------------------------------------------------------
    '   最近打开过的文件列表
    Public Const REGISTRY_ITEMNAME_RECFILE_LIST1 As String = "RecentlyUsedFileList1"
    ''' <summary>
    ''' Together with List1 these give exactly four numbered recent-file slots; nothing here derives
    ''' the names from a counter, so a fifth slot needs a fifth constant.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_RECFILE_LIST2 As String = "RecentlyUsedFileList2"
    Public Const REGISTRY_ITEMNAME_RECFILE_LIST3 As String = "RecentlyUsedFileList3"
    Public Const REGISTRY_ITEMNAME_RECFILE_LIST4 As String = "RecentlyUsedFileList4"
    '----------------------------------------------------------------------------------------------------
    '   系统密码
    Public Const REGISTRY_ITEMNAME_SYSTEMPASSWORD As String = "SystemPassword"
    '----------------------------------------------------------------------------------------------------
    '   数据源文件目录
    '   系统安装目录
    Public Const REGISTRY_ITEMNAME_SYSTEMDATAPATH As String = "SystemDataPath"
    ''' <summary>
    ''' The same value name SystemRunPath is reused under the IE and GZDG root keys further down, so
    ''' which setting is read depends only on the root key it is paired with.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_SYSTEMRUNPATH As String = "SystemRunPath"
    '----------------------------------------------------------------------------------------------------
    '   打印方式
    ' 背景色
    Public Const REGISTRY_ITEMNAME_SYSTEMREMARKLINE As String = "SystemRemarkLine"
    ''' <summary>
    ''' Off is 0 and on is 1 for SystemRemarkLine, so a value read back as zero selects the hidden
    ''' setting.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_REMARKLINE_HIDE As Int32 = 0                                                ' 为不打印背景色
    Public Const REGISTRY_ITEMVALUE_REMARKLINE_SHOW As Int32 = 1                                                ' 为打印背景色

    ' 背景色1
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR1 As String = "SystemGroundColor1"
    ' 背景色2
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR2 As String = "SystemGroundColor2"
    ' 背景色3
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR3 As String = "SystemGroundColor3"
    ' 背景色4
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR4 As String = "SystemGroundColor4"
    ' 背景色5
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR5 As String = "SystemGroundColor5"
    ' 文字颜色
    Public Const REGISTRY_ITEMNAME_SYSTEMWORDCOLOR As String = "SystemWordColor"

    ' 背景色1
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR_A As String = "SystemDGColor1"
    ' 背景色2
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR_B As String = "SystemDGColor2"
    ' 背景色3
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR_C As String = "SystemDGColor3"
    ' 背景色4
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR_D As String = "SystemDGColor4"
    ' 背景色5
    Public Const REGISTRY_ITEMNAME_SYSTEMGROUNDCOLOR_E As String = "SystemDGColor5"

    ''' <summary>
    ''' Value name for the flag whose two codes follow: 1 for colour and 2 for no colour.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_SYSTEMDATADG_ISCOLOR As String = "SystemDGIsColor"
    ''' <summary>
    ''' Neither code is 0, so a stored 0 matches neither constant; any comparison against these two
    ''' needs its own branch for that case.
    ''' </summary>
    Public Const REGISTRY_DG_DATANOCOLOR As Integer = 2
    Public Const REGISTRY_DG_DATACOLOR As Integer = 1

    '----------------------------------------------------------------------------------------------------
    ' 数据分组信息
    Public Const REGISTRY_ITEMNAME_SYSTEMDATAGTOUP As String = "SystemDataGroup"
    ''' <summary>
    ''' In SystemDataGroup, 0 means group the data and 1 means do not, the reverse of the 0-off,
    ''' 1-on order used for SystemRemarkLine.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_DATANOTGROUP As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_DATAGROUP As Int32 = 0

    ' 是否自动合并
    Public Const REGISTRY_ITEMNAME_SYSTEMDATAAUOT As String = "SystemDataAuto"
    '----------------------------------------------------------------------------------------------------
    ' 是否有汇总项目
    Public Const REGISTRY_ITEMNAME_ISUNIONPRJ As String = "IsUnionPrj"

    ' 数据精度
    Public Const REGISTRY_ITEMNAME_SYSTEMDATAZEROFLG As String = "SystemChkDagouflg"
    Public Const REGISTRY_ITEMNAME_SYSTEMDGFLG As String = "SystemChkDGflg"
    Public Const REGISTRY_ITEMNAME_SYSTEMCHKSELECTALLPR As String = "SystemChkSelectAllPr"
    ''' <summary>
    ''' The precision codes run from the finest unit to the coarsest: 0 is the fen, 1 the yuan and 2
    ''' a hundred yuan, each step a hundredfold larger unit (0.01, 1, then 100 yuan).
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_SYSTEMVALUEPRECISION As String = "SystemValuePrecision"
    Public Const REGISTRY_ITEMVALUE_VALUEPRECISIONFEN As Int32 = 0                                              ' 精度到分
    Public Const REGISTRY_ITEMVALUE_VALUEPRECISIONYUAN As Int32 = 1                                             ' 精度到元
    Public Const REGISTRY_ITEMVALUE_VALUEPRECISIONHUNDREDYUAN As Int32 = 2
    Public Const REGISTRY_ITEMVALUE_LEFT As Int32 = 0
    Public Const REGISTRY_ITEMVALUE_RIGHT As Int32 = 4

    ' 隐藏列背景色
    Public Const REGISTRY_ITEMNAME_SYSTEMCAPITALCOLOR As String = "SystemCapitalColor"                               ' 隐藏列背景色

    ' 注释行字体颜色
    Public Const REGISTRY_ITEMNAME_SYSTEMDATAEXISTCOLOR As String = "SystemDataExist"
    Public Const REGISTRY_ITEMNAME_SYSTEMZHUSHICOLOR As String = "SystemZhushiColor"

    ' 打印方式
    Public Const REGISTRY_ITEMNAME_SYSTEMPRINTALL As String = "SystemPrintAllObj"                                    ' 改为打印方式
    Public Const REGISTRY_DG_MAIN As Int32 = 1
    Public Const REGISTRY_PG_MAIN As Int32 = 0

    Public Const REGISTRY_SELECTALL_NO_DATA As Int32 = 0                                                        ' 打印所有表
    Public Const REGISTRY_SELECTALL_DATA As Int32 = 1                                                           ' 打印已填表
    Public Const REGISTRY_AUTORUN_FRMDATA_RUN As Int32 = 0
    Public Const REGISTRY_AUTORUN_FRMDATA As Int32 = 1

    ''' <summary>
    ''' The AUTORUN and ZHUSHI pairs both give 0 to the variant ending in _RUN and 1 to the plain
    ''' one.
    ''' </summary>
    Public Const REGISTRY_ZHUSHI_FRMDATA_RUN As Int32 = 0
    Public Const REGISTRY_ZHUSHI_FRMDATA As Int32 = 1

    ''' <summary>
    ''' For SystemPrintAllObj, 0 selects all filled tables and 1 a single table, so a stored 0 means
    ''' printing all.
    ''' </summary>
    Public Const REGISTRY_PRINT_OBJ_EACH As Int32 = 1                                                           ' 打印单个表
    Public Const REGISTRY_PRINT_OBJ_ALL As Int32 = 0                                                            ' 打印所有表

    Public Const REGISTRY_ITEMNAME_SYSTEMPAGEFORMAT As String = "SystemPageFormat"
    Public Const REGISTRY_ITEMNAME_SYSTEMPAGERANGE As String = "SystemPageRange"

    ' 打印不注释
    Public Const REGISTRY_ITEMNAME_SYSTEMEXEGESIS As String = "SystemExegesis"

    '----------------------------------------------------------------------------------------------------
    ' 打印无小数零
    Public Const REGISTRY_ITEMNAME_SYSTEMDOTZERO As String = "SystemDotZero"
    ''' <summary>
    ''' For printing subtotals 0 means print and 1 means do not; the exegesis and dot-zero pairs at
    ''' the end of the backup block keep the same order, while the zero pair just below reverses it.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_NOT_PRINTSUBTOTAL As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_PRINTSUBTOTAL As Int32 = 0

    '----------------------------------------------------------------------------------------------------
    ' 打印无零
    Public Const REGISTRY_ITEMNAME_SYSTEMZERO As String = "SystemZero"
    ''' <summary>
    ''' Here 1 means print zeros and 0 means do not, opposite to the subtotal, exegesis and dot-zero
    ''' pairs, so a test written for one of those pairs cannot be copied to this one unchanged.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_NOT_PRINTZERO As Int32 = 0
    Public Const REGISTRY_ITEMVALUE_PRINTZERO As Int32 = 1

    ''' <summary>
    ''' Page-format codes are 1 and 2, and PAGERANGE20 equals the number in its name, 20.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_PAGEFORMAT1 As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_PAGEFORMAT2 As Int32 = 2
    Public Const REGISTRY_ITEMVALUE_PAGERANGE20 As Int32 = 20

    ' 打印统计图设置  0-不打印 1-打印
    Public Const REGISTRY_ITEMNAME_SYSTEMGRAPH As String = "SystemGraph"
    Public Const REGISTRY_ITEMVALUE_NOT_PRINTGRAPH As Int32 = 0
    Public Const REGISTRY_ITEMVALUE_PRINTGRAPH As Int32 = 1

    ' 统计图所在目录
    Public Const REGISTRY_ITEMNAME_SYSTEMGRAPHPATH As String = "SystemGraphPath"

    ' 统计图位置和大小  2004.01.16
    Public Const REGISTRY_ITEMNAME_SYSTEMGRAPHPOSITIONX As String = "SystemGraphPositionX"
    ''' <summary>
    ''' Position and size of the graph are kept under four value names; the defaults that follow are
    ''' X 0, Y 0, height 1 and width 1, and their unit is not set here.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_SYSTEMGRAPHPOSITIONY As String = "SystemGraphPositionY"
    Public Const REGISTRY_ITEMNAME_SYSTEMGRAPHHEIGHT As String = "SystemGraphHeight"
    Public Const REGISTRY_ITEMNAME_SYSTEMGRAPHWIDTH As String = "SystemGraphWidth"
    Public Const REGISTRY_ITEMVALUE_GRAPHPOSITIONX As Int32 = 0
    Public Const REGISTRY_ITEMVALUE_GRAPHPOSITIONY As Int32 = 0
    Public Const REGISTRY_ITEMVALUE_GRAPHHEIGHT As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_GRAPHWIDTH As Int32 = 1

    ' 表格重排设置
    Public Const REGISTRY_ITEMNAME_SYSTEMREARRANGETYPE As String = "SysReArrangeType"

    ' 文档所在目录
    Public Const REGISTRY_ITEMNAME_DOCUMENTPATH As String = "DocumentPath"

    ' 表格关系工具根节点
    Public Const REGISTRY_ROOT_TOOL_PATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\ZCPG1.5\TableRelation1.0"
    ' 模板所在目录
    Public Const REGISTRY_ITEMNAME_TEMPLATEPATH As String = "strTemplatePath"
    ''' <summary>
    ''' These two value names are the same strings as the PIJuridicalPerson and PIInstitution column
    ''' names of INF_ProjectInf declared below, so a setting and its column share one name.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_PIJURIDICALPERSON As String = "PIJuridicalPerson"
    Public Const REGISTRY_ITEMNAME_PIINSTITUTION As String = "PIInstitution"
    ' 币种
    Public Const REGISTRY_ITEMNAME_MONEYTYPE As String = "MoneyType"
    ''' <summary>
    ''' MoneyTypeW is MoneyType with a W suffix, the same pairing as the PICoin and PIWCoin columns
    ''' further down.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_MONEYTYPEW As String = "MoneyTypeW"

    ' 子节点的属性值
    Public Const REGISTRY_ITEMVALUE_UNLOCK As Int32 = 0
    ''' <summary>
    ''' Three lock codes in ascending order from 0 (unlocked) through 1 to 2; only 0 means no lock,
    ''' so a test for any lock can be written as value &gt; 0.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_LOCKZM As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_LOCKALL As Int32 = 2

    ' 目录常量
    Public Const DIRECTORY_DATA As String = "Data"
    ''' <summary>
    ''' Directory names carry no separator, so they must be joined to a base path with one, for
    ''' example through Path.Combine, rather than appended directly.
    ''' </summary>
    Public Const DIRECTORY_BACKUP As String = "Backup"
    Public Const DIRECTORY_TEMPLATE As String = "Template"
    Public Const DIRECTORY_DOCUMENT As String = "Document"

    ' 注册表根节点
    Public Const REGISTRY_ROOT_IE_PATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\IEPRJ"

    ' 数据源文件目录
    '   系统安装目录
    Public Const REGISTRY_ITEMNAME_IE_SYSTEMRUNPATH As String = "SystemRunPath"

    ' 工作底稿部分
    Public Const REGISTRY_ROOT_GZDG_PATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\GZDG"

    ' 数据源文件目录
    ' 系统安装目录
    Public Const REGISTRY_ITEMNAME_GZDG_SYSTEMDATAPATH As String = "SystemDataPath"
    ''' <summary>
    ''' Both value names equal the main system's SystemDataPath and SystemRunPath strings; only the
    ''' GZDG root key above tells them apart.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_GZDG_SYSTEMRUNPATH As String = "SystemRunPath"

    ' 帮助文件所在目录 2004.03.18
    Public Const REGISTRY_ROOT_HELP As String = "HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA"
    ''' <summary>
    ''' REGISTRY_ROOT_HELP, just above, is the parent key of REGISTRY_ROOT_PATH, and
    ''' REGISTRY_ROOT_TOOL_PATH extends REGISTRY_ROOT_PATH by one level; each is a separate literal,
    ''' so moving the root key means editing every one of them. All root paths start with the full
    ''' hive name, the key-name form that Registry.GetValue and Registry.SetValue take.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_HELPPATH As String = "strHelpPath"

    '===============================================================================
    '备份子菜单项目
    Public Const REGISTRY_ITEMVALUE_BAKMODE_AUTO As Int32 = 0
    ''' <summary>
    ''' Backup mode is 0 for automatic and 1 for manual; each BAKRECORDS code equals the record
    ''' count in its name (5, 10, 20), so the stored value can serve directly as the count.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_BAKMODE_MANU As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_BAKRECORDS_5 As Int32 = 5
    Public Const REGISTRY_ITEMVALUE_BAKRECORDS_10 As Int32 = 10
    Public Const REGISTRY_ITEMVALUE_BAKRECORDS_20 As Int32 = 20
    ''' <summary>
    ''' 0 means back up the document and 1 means do not, again with 0 as the on value.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_BAKDOC_DO As Int32 = 0
    Public Const REGISTRY_ITEMVALUE_BAKDOC_UNDO As Int32 = 1
    Public Const REGISTRY_ITEMNAME_SYSTEMBACKUPMODE As String = "SystemBackupMode"             ' 不考虑
    Public Const REGISTRY_ITEMNAME_SYSTEMBACKUPRECORDS As String = "SystemBackupRecords"
    Public Const REGISTRY_ITEMNAME_SYSTEMBACKUPPATH As String = "SystemBackupPath"
    Public Const REGISTRY_ITEMNAME_SYSTEMBACKUPTIMEINTERVAL As String = "SysBackupTimeinterval" ' 不考虑
    ''' <summary>
    ''' Lower and upper bounds, 10 and 120, for the backup time interval; the unit of the interval
    ''' is not fixed here.
    ''' </summary>
    Public Const TIME_INTERVAL_DEFAULT_MIN As Int32 = 10
    Public Const TIME_INTERVAL_DEFAULT_MAX As Int32 = 120
    ''' <summary>
    ''' SysIsDueBackup, SysIsAutoBackup and SysIsDoBkDoc use the Sys prefix rather than System, as
    ''' does SysBackupTimeinterval above, so a search for System-prefixed value names misses them.
    ''' </summary>
    Public Const REGISTRY_ITEMNAME_SYSTEMISDUEBACKUP As String = "SysIsDueBackup"
    Public Const REGISTRY_ITEMNAME_SYSTEMISAUTOBACKUP As String = "SysIsAutoBackup"
    Public Const REGISTRY_ITEMNAME_SYSTEMISDOBKDOC As String = "SysIsDoBkDoc"
    Public Const REGISTRY_ITEMNAME_SYSTEMAUTOREDUCE As String = "SystemAutoReduce"

    ' 打印不合计
    Public Const REGISTRY_ITEMNAME_SYSTEMSUBTOTAL As String = "SystemSubtotal"
    ''' <summary>
    ''' Automatic merging uses 0 for on and 1 for off, the same 0-on order as the data-group pair.
    ''' </summary>
    Public Const REGISTRY_ITEMVALUE_NOT_AUTOREDUCE As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_AUTOREDUCE As Int32 = 0
    Public Const REGISTRY_ITEMVALUE_NOT_PRINTEXEGESIS As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_PRINTEXEGESIS As Int32 = 0
    Public Const REGISTRY_ITEMVALUE_NOT_PRINTDOTZERO As Int32 = 1
    Public Const REGISTRY_ITEMVALUE_PRINTDOTZERO As Int32 = 0

    '===============================================================================
    ' 模板表中的固定字段名
    '===============================================================================
    ' 模板版本
    Public Const TEMPLATE_DATABASE_VERSION As String = "Ver1.54"
    ''' <summary>
    ''' Both template version strings carry the same number, 1.54, so a version change means
    ''' updating the two together.
    ''' </summary>
    Public Const TEMPLATE_EXCEL_VERSION As String = "资产评估1.54"

    ' 工程数据库中各个表和的表名
    Public Const TABLENM_TE As String = "TemplateInf"
    ''' <summary>
    ''' TABLENM_TB holds TableInf, the same string as OLD_TABLENM_TI in the old-system block, so the
    ''' old and new layouts share that table name while their column names differ.
    ''' </summary>
    Public Const TABLENM_TB As String = "TableInf"
    Public Const TABLENM_FD As String = "FieldInf"
    Public Const TABLENM_RO As String = "RowInf"
    Public Const TABLENM_RE As String = "RelationInf"
    Public Const TABLENM_PI As String = "INF_ProjectInf"
    Public Const TABLENM_AF As String = "INF_AssetFirmInf"
    Public Const TABLENM_EI As String = "INF_EvaluateInf"
    Public Const TABLENM_GI As String = "INF_GroupInf"
    Public Const TABLENM_CE As String = "FOR_CellInf"
    Public Const TABLENM_ATT As String = "ATT_AttachManager"
    Public Const TABLENM_DOC As String = "DOC_DocManager"
    Public Const TABLENM_TEM As String = "TEM_TemManager"
    Public Const TABLENM_VAR As String = "VAR_VarManager"
    Public Const TABLENM_REL As String = "INF_Relation"
    Public Const TABLENM_PRJTEM As String = "PRJ_TemInf"
    ''' <summary>
    ''' TabCNHInf and its five column names; DB_FLD_CNH_ID refers to the column CNHVersion, so the
    ''' constant name and its column name differ.
    ''' </summary>
    Public Const TABLENM_CNH As String = "TabCNHInf"
    Public Const DB_FLD_CNH_PGBM As String = "CNHPGBM"
    Public Const DB_FLD_CNH_WTF As String = "CNHWTF"
    Public Const DB_FLD_CNH_PGMD As String = "CNHPGMD"
    Public Const DB_FLD_CNH_DATE As String = "CNHDate"
    Public Const DB_FLD_CNH_ID As String = "CNHVersion"

    ' 表TemplateInf的字段名
    Public Const DB_FLD_TEUID As String = "TEUID"                                                               ' 模板编号(自动编号)
    ''' <summary>
    ''' Column names of TemplateInf; TEUID2 is a column separate from TEUID, and DB_FLD_ZCPG_TEUID
    ''' and DB_FLD_GZDG_TEUID further down repeat the string TEUID.
    ''' </summary>
    Public Const DB_FLD_TEUNAME As String = "TEUName"                                                           ' 模板名
    Public Const DB_FLD_TEDESCRIBE As String = "TEDescribe"                                                     ' 描述信息
    Public Const DB_FLD_TEUSERCOUNT As String = "TEUserCount"
    Public Const DB_FLD_TEVERSION As String = "TEVersion"
    Public Const DB_FLD_TEROWSTATE As String = "TERowState"
    Public Const DB_FLD_TEUID2 As String = "TEUID2"

    ' 表TableInf的字段名
    Public Const DB_FLD_TBUID As String = "TBUID"
    ''' <summary>
    ''' Column names of TableInf, each starting with TB; TBRowState shares the RowState suffix with
    ''' TERowState, FDRowState, RORowState and RERowState.
    ''' </summary>
    Public Const DB_FLD_TBUNAME As String = "TBUName"                                                           ' 表格编号
    Public Const DB_FLD_TBDESCRIBE As String = "TBDescribe"                                                     ' 表格描述
    Public Const DB_FLD_TBTYPE As String = "TBType"
    Public Const DB_FLD_TBLEVEL As String = "TBLevel"
    Public Const DB_FLD_TBUIDUPLEVEL As String = "TBUIDUpLevel"
    Public Const DB_FLD_TBANALYSISMETHODS As String = "TBAnalysisMethods"
    Public Const DB_FLD_TBRECKONMODE As String = "TBReckonMode"                                                 ' 合计方法
    Public Const DB_FLD_TBROWSTATE As String = "TBRowState"
    Public Const DB_FLD_TBLEVELPOSITION As String = "TBLevelPosition"
    Public Const DB_FLD_TBFORDECLARE As String = "TBForDeclare"
    Public Const DB_FLD_TBADJUSTTYPE As String = "TBAdjustType"                                                 ' 调整类型
    Public Const DB_FLD_TBPREDEFINEWXHKM As String = "TBPreDefineWXHkm"
    ' 常用表的UID
    Public Const TABLE_KIND_HZ As Int32 = 0
    ''' <summary>
    ''' Table-kind codes 0 to 3; the separate TABLE_KIND_MXB, ZJJS and HZJS set near the end reuses
    ''' 1 to 3, so a bare value of 1, 2 or 3 cannot tell the two sets apart.
    ''' </summary>
    Public Const TABLE_KIND_MX_YXH As Int32 = 1
    Public Const TABLE_KIND_MX_WXH As Int32 = 2
    Public Const TABLE_KIND_SINGLE As Int32 = 3
    Public Const PREPARE_NONE As Int32 = 0                                                                      ' 无需填表
    Public Const PREPARE_FOR_DECLARE As Int32 = 1                                                               ' 需填表

    ' 调整内容
    Public Const TB_ADJUSTTYPE_ADJNONE As Int32 = 0                                                             ' 不参与调整
    ''' <summary>
    ''' The adjustment codes 1, 2 and 3 line up with TABLE_TYPE_ZC, FZ and QY further down, which
    ''' also run 1, 2, 3 for asset, debt and equity; 0 means no adjustment here and no type there.
    ''' </summary>
    Public Const TB_ADJUSTTYPE_ASSET As Int32 = 1                                                               ' 资产调整
    Public Const TB_ADJUSTTYPE_DEBT As Int32 = 2                                                                ' 负债调整
    Public Const TB_ADJUSTTYPE_OWNER As Int32 = 3                                                               ' 所有者权益调整
    Public Const TB_PREDEFINEKM_WXHALLOWED As Int32 = 1

    ' 字段合计标志
    Public Const FD_ISSUBTOTAL_NO As Int32 = 0
    Public Const FD_ISSUBTOTAL_YES As Int32 = 1
    Public Const FD_NOSUBTOTAL_HZ As Int32 = 2

    ' 字段类型
    Public Const DB_FDTYPE_INT As Int32 = 2
    ''' <summary>
    ''' The field-type codes 2, 5, 7 and 8 equal the VariantType values for Integer, Double, Date
    ''' and String, so they can be compared against VarType results without a lookup table.
    ''' </summary>
    Public Const DB_FDTYPE_DOUBLE As Int32 = 5
    Public Const DB_FDTYPE_DATE As Int32 = 7
    Public Const DB_FDTYPE_STRING As Int32 = 8

    ' 打印标志
    Public Const DEF_FDPRINTFLAG_PRINT As Int32 = 1
    ''' <summary>
    ''' Print flag codes 0 none, 1 print and 2 check are consecutive rather than bit values, so each
    ''' names one choice and they do not combine.
    ''' </summary>
    Public Const DEF_FDPRINTFLAG_CHECK As Int32 = 2
    Public Const DEF_FDPRINTFLAG_NONE As Int32 = 0

    ' 行状态
    Public Const TRA_ROWSTATE_UNCHANGED As Int32 = 0
    ''' <summary>
    ''' Row-state codes are 0 and the distinct bits 1, 2 and 4; for example 1 Or 2 gives 3, and
    ''' (state And 4) &lt;&gt; 0 picks out the delete bit whatever the other bits hold.
    ''' </summary>
    Public Const TRA_ROWSTATE_CHANGED_ADD As Int32 = 1
    Public Const TRA_ROWSTATE_CHANGED_MODIFY As Int32 = 2
    Public Const TRA_ROWSTATE_CHANGED_DEL As Int32 = 4

    ' 修改记录表
    Public Const TABLENM_TEMP As String = "TMP_FormZCPGModified"
    Public Const DB_FLD_TMP_ID As String = "TMPID"
    Public Const DB_FLD_TMP_MODTBUID As String = "TMPTBUID"
    Public Const DB_FLD_TMP_MODUID As String = "TMPModUID"
    Public Const DB_FLD_TMP_MODOBJECT As String = "TMPModObject"
    Public Const DB_FLD_TMP_MODTYPE As String = "TMPModType"
    Public Const DB_FLD_TMP_MODOLDNANE As String = "TMPModOldName"
    Public Const DB_FLD_TMP_MODNEWNAME As String = "TMPModNewName"
    ''' <summary>
    ''' Modified-object codes 1 to 5 are consecutive and start at 1, so 0 matches none of them.
    ''' </summary>
    Public Const DEF_MODOBJECT_TB As Int32 = 1
    Public Const DEF_MODOBJECT_FD As Int32 = 2
    Public Const DEF_MODOBJECT_RE As Int32 = 3
    Public Const DEF_MODOBJECT_FD_TYPE As Int32 = 4
    Public Const DEF_MODOBJECT_RO As Int32 = 5

    ' 工程备份字段
    Public Const DB_PRJBK_GUID As String = "BKGUID"
    ''' <summary>
    ''' These four strings equal DB_BK_GUID, DB_BK_XMLData, DB_BK_XMLDATATYPE and DB_BK_MARKDESCRIBE
    ''' further down, so either set names the same backup columns.
    ''' </summary>
    Public Const DB_PRJBK_XMLDATA As String = "BKXMLData"
    Public Const DB_PRJBK_XMLDATATYPE As String = "BKXMLDataType"
    Public Const DB_PRJBK_MARKDESCRIBE As String = "BKMarkDescribe"

    ' 人员信息表
    Public Const TABLENM_API As String = "PER_ALLPersonalInf"
    Public Const DB_FLD_APIUID As String = "APIUID"
    Public Const DB_FLD_APINAME As String = "APIName"
    Public Const DB_FLD_APIKIND As String = "APIKind"
    Public Const DB_FLD_APICONTACT As String = "APIContact"
    Public Const DB_FLD_APIDESCRIBE As String = "APIDescribe"
    ''' <summary>
    ''' Display names for three person kinds; the codes below give each of these kinds its own bit.
    ''' </summary>
    Public Const DB_APIKIND_NAME_EVA As String = "评估人员"
    Public Const DB_APIKIND_NAME_FIL As String = "填表人员"
    Public Const DB_APIKIND_NAME_FUH As String = "复核人员"
    ''' <summary>
    ''' Kind codes are bit sums: evaluator 1, filler 2 and reviewer 4, so BOTH is 1+2=3, BOTH2 is
    ''' 1+4=5, BOTH3 is 2+4=6 and ALL is 1+2+4=7; for example (kind And 4) &lt;&gt; 0 holds for 4,
    ''' 5, 6 and 7, the codes that include the reviewer.
    ''' </summary>
    Public Const DB_APIKIND_TYPE_EVA As Int32 = 1
    Public Const DB_APIKIND_TYPE_FIL As Int32 = 2
    Public Const DB_APIKIND_TYPE_BOTH As Int32 = 3
    Public Const DB_APIKIND_TYPE_FUH As Int32 = 4
    Public Const DB_APIKIND_TYPE_BOTH2 As Int32 = 5
    Public Const DB_APIKIND_TYPE_BOTH3 As Int32 = 6
    Public Const DB_APIKIND_TYPE_ALL As Int32 = 7

    ' 表FieldInf的字段名
    Public Const DB_FLD_FDUID As String = "FDUID"
    ''' <summary>
    ''' Column names of FieldInf; besides FDDisplayWidth there are FDDisplayWidthDefault and
    ''' FDDisplayWidthPrint, so three widths are kept per field.
    ''' </summary>
    Public Const DB_FLD_FDNAME As String = "FDName"                                                             ' 字段名称
    Public Const DB_FLD_FDDESCRIBE As String = "FDDescribe"                                                     ' 字段描述
    Public Const DB_FLD_FDTYPE As String = "FDType"                                                             ' 字段类型
    Public Const DB_FLD_FDDISPLAYNO As String = "FDDisplayNo"                                                   ' 列次
    Public Const DB_FLD_FDDISPLAYWIDTH As String = "FDDisplayWidth"                                             ' 显示宽度
    Public Const DB_FLD_FDDIGITSOFDECIMAL As String = "FDDigitsOfDecimal"                                       ' 小数位
    Public Const DB_FLD_FDROWSTATE As String = "FDRowState"
    Public Const DB_FLD_FDTEXTLENGTH As String = "FDTextLength"                                                 ' 文本长度
    Public Const DB_FLD_FDPRINTFLAG As String = "FDPrintFlag"                                                   ' 打印标志
    Public Const DB_FLD_FDANALYSISUSED As String = "FDAnalysisUsed"                                             ' 分析方法
    Public Const DB_FLD_FDFORDECLARE As String = "FDForDeclare"                                                 ' 申报使用
    Public Const DB_FLD_FDFORSUBTOTAL As String = "FDForSubTotal"                                               ' 合计使用标志
    Public Const DB_FLD_FDPRINTNAME As String = "FDPrintName"                                                   ' 打印名称
    Public Const DB_FLD_FDPRINTGROUPID As String = "FDPrintGroupID"                                             ' 打印分组
    Public Const DB_FLD_FDDISPLAYWIDTH_DEFAULT As String = "FDDisplayWidthDefault"                              ' 显示宽度缺省
    Public Const DB_FLD_FDDISPLAYWIDTH_PRINT As String = "FDDisplayWidthPrint"                                  ' 显示宽度打印模式
    Public Const DB_FLD_GZDGSTATE As String = "FDGzdgState"                                                     ' 工作底稿取数信息
    Public Const DB_FLD_FDSORTMODE As String = "FDSortMode"                                                     ' 排序方式
    Public Const DB_FLD_FDFILTERMODE As String = "FDFilterMode"                                                 ' 过滤方式
    Public Const DB_FLD_FDFILTERTERM As String = "FDFilterTerm"                                                 ' 过滤条件

    ' 打印分组信息表
    Public Const TABLENM_PGI As String = "PrintGroupInf"
    Public Const DB_FLD_PGIUID As String = "PGIUID"
    Public Const DB_FLD_PGIFDGROUPNAME As String = "PGIFDGroupName"
    Public Const DB_FLD_PGIFDGPIDX As String = "PGIFDGpIdx"
    Public Const DB_FLD_PGITYPE As String = "PGIType"
    Public Const DB_FLD_PGIMEMO As String = "PGIMemo"
    ' 打印名称换行标志
    Public Const FDPRINTNAME_ENTERNEWLINE_FLAG As String = "|"
    ' 任意小数位
    Public Const DOT_ANY As Int32 = -1
    ''' <summary>
    ''' -1 lies below any real count of decimal places, so DOT_ANY cannot collide with a count from
    ''' 0 upward; DOT_ANY_MAX gives 6 as the largest count.
    ''' </summary>
    Public Const DOT_ANY_MAX As Int32 = 6

    ' 表RowInf的字段名
    Public Const DB_FLD_ROUID As String = "ROUID"
    Public Const DB_FLD_ROROWNO As String = "RORowNo"
    Public Const DB_FLD_ROROWSTATE As String = "RORowState"
    ' 行是否可编辑
    Public Const DB_FLD_ROROWEDITABLE As String = "RORowEditable"
    ''' <summary>
    ''' Only 1 is named as the editable value of RORowEditable; no constant names the other state.
    ''' </summary>
    Public Const ROROW_EDITABLE As Int32 = 1

    ' 表RelationInf的字段名
    Public Const DB_FLD_REUID As String = "REUID"
    Public Const DB_FLD_REFORMULA As String = "REFormula"
    Public Const DB_FLD_REROWSTATE As String = "RERowState"
    ' 是否已经计算过
    Public Const DB_FLD_REFORMULASTATE As String = "REFormulaState"
    ' 是否处理空公式
    Public Const DB_FLD_RECALCNULL As String = "RECalcNull"
    Public Const DB_FLD_REFORMULATYPE As String = "REFormulaType"                                               ' 公式类型(是否是表间关系)

    ' 公式索引表
    Public Const TABLENM_FMIDX As String = "FormulaIndex"
    ''' <summary>
    ''' FormulaIndex columns; FICol, FIType, FIFormula and FINo are the same strings as the
    ''' FormulaReIndex columns further down, which differ only in FIRTUID and FIRowID, so code
    ''' shared by both indexes can use either set of names for those four.
    ''' </summary>
    Public Const DB_FLD_FMIDX_FIREUID As String = "FIREUID"
    Public Const DB_FLD_FMIDX_FIROW As String = "FIRow"
    Public Const DB_FLD_FMIDX_FICOL As String = "FICol"
    Public Const DB_FLD_FMIDX_FITYPE As String = "FIType"
    Public Const DB_FLD_FMIDX_FIFORMULA As String = "FIFormula"
    Public Const DB_FLD_FMIDX_FINO As String = "FINo"
    ' 公式类型
    Public Const FORMULATYPE_INTABLE As Int32 = 1
    ''' <summary>
    ''' Formula type codes 1 to 3; FORMULA_IN_TABLE and FORMULA_BETWEEN_TABLE reuse 1 and 2, and
    ''' FORMULAR_SAME_TB through FORMULAR_OTHER_TB_GATHER reuse 1 to 4, so the group prefix, not the
    ''' number, decides the meaning.
    ''' </summary>
    Public Const FORMULATYPE_EXTABLE As Int32 = 2
    Public Const FORMULATYPE_COLINTABLE As Int32 = 3

    ' 计算公式信息
    Public Const FORMULAR_ALLCALC As Int32 = 0
    Public Const FORMULAR_ONLYNULLCALC As Int32 = 1

    ' 表INF_ProjectInf的字段名
    Public Const DB_FLD_PIUID As String = "PIUID"
    ''' <summary>
    ''' Column names of INF_ProjectInf; the GZDG block further down repeats nine of these strings
    ''' and the same table name, so both sets hold identical column names.
    ''' </summary>
    Public Const DB_FLD_PISUBJECTNO As String = "PISubjectNo"
    Public Const DB_FLD_PISUBJECTNAME As String = "PISubjectName"
    Public Const DB_FLD_PIASSETFIRM As String = "PIAssetFirm"
    Public Const DB_FLD_PICLIENT As String = "PIClient"
    Public Const DB_FLD_PIFUNCTIONARY As String = "PIFunctionary"
    Public Const DB_FLD_PIEVALUATER As String = "PIEvaluater"
    Public Const DB_FLD_PIBENCHMARK As String = "PIBenchmark"
    Public Const DB_FLD_PIEVALUATEMODE As String = "PIEvaluateMode"
    Public Const DB_FLD_PISUBJECTLOCK As String = "PISubjectLock"                                               ' 标的锁定类型
    Public Const DB_FLD_PIPASSWORD As String = "PIPassword"
    Public Const DB_FLD_PIINSTITUTION As String = "PIInstitution"
    Public Const DB_FLD_PIJUIDICALPERSON As String = "PIJuridicalPerson"
    Public Const DB_FLD_COIN As String = "PICoin"
    Public Const DB_FLD_WAN_COIN As String = "PIWCoin"

    ' 表INF_AssetFirmInf的字段名
    Public Const DB_FLD_AFNAME As String = "AFName"
    Public Const DB_FLD_AFADDRESS As String = "AFAddress"
    Public Const DB_FLD_AFARTIFICIALPERSON As String = "AFArtificialPerson"
    Public Const DB_FLD_AFPHONE As String = "AFPhone"
    Public Const DB_FLD_AFFUNCTIONARY As String = "AFFunctionary"
    Public Const DB_FLD_AFFIRMKIND As String = "AFFirmKind"
    Public Const DB_FLD_AFGUILDKIND As String = "AFGuildKind"
    Public Const DB_FLD_AFUPLEVEL As String = "AFUpLevel"
    Public Const DB_FLD_AFCONTRACTPERSON As String = "AFContractPerson"
    Public Const DB_FLD_AFWORKSCOPE As String = "AFWorkScope"
    Public Const DB_FLD_AFGUILDBRIEF As String = "AFGuildBrief"
    Public Const DB_FLD_AFSTATUSBRIEF As String = "AFStatusBrief"
    Public Const DB_FLD_AFSPECIAL As String = "AFSpecial"
    Public Const DB_FLD_AFMAINPROBLEM As String = "AFMainProblem"
    Public Const DB_FLD_AFEVALUATEPURPOSE As String = "AFEvaluatePurpose"
    Public Const DB_FLD_AFEVALUATESCOPE As String = "AFEvaluateScope"
    Public Const DB_FLD_AFREMARK As String = "AFRemark"
    Public Const DB_FLD_AFZCZB As String = "AFZczb"

    ' 表INF_AssetFirmInf的字段名
    Public Const DB_FLD_WTNAME As String = "WTName"
    ''' <summary>
    ''' The WT columns repeat the eighteen AF column names in the same order with only the prefix
    ''' changed, so one list maps to the other by swapping those two letters.
    ''' </summary>
    Public Const DB_FLD_WTADDRESS As String = "WTAddress"
    Public Const DB_FLD_WTARTIFICIALPERSON As String = "WTArtificialPerson"
    Public Const DB_FLD_WTPHONE As String = "WTPhone"
    Public Const DB_FLD_WTFUNCTIONARY As String = "WTFunctionary"
    Public Const DB_FLD_WTFIRMKIND As String = "WTFirmKind"
    Public Const DB_FLD_WTGUILDKIND As String = "WTGuildKind"
    Public Const DB_FLD_WTUPLEVEL As String = "WTUpLevel"
    Public Const DB_FLD_WTCONTRACTPERSON As String = "WTContractPerson"
    Public Const DB_FLD_WTWORKSCOPE As String = "WTWorkScope"
    Public Const DB_FLD_WTGUILDBRIEF As String = "WTGuildBrief"
    Public Const DB_FLD_WTSTATUSBRIEF As String = "WTStatusBrief"
    Public Const DB_FLD_WTSPECIAL As String = "WTSpecial"
    Public Const DB_FLD_WTMAINPROBLEM As String = "WTMainProblem"
    Public Const DB_FLD_WTEVALUATEPURPOSE As String = "WTEvaluatePurpose"
    Public Const DB_FLD_WTEVALUATESCOPE As String = "WTEvaluateScope"
    Public Const DB_FLD_WTREMARK As String = "WTRemark"
    Public Const DB_FLD_WTZCZB As String = "WTZczb"

    ' 表CellSourceInf的字段名
    Public Const DB_FLD_COSROWID As String = "COSRowID"
    Public Const DB_FLD_COSROWNO As String = "COSRowNo"
    Public Const DB_FLD_COSSUBTOTAL As String = "COSSubTotal"
    Public Const DB_FLD_COSDATASOURCE As String = "COSDataSource"
    Public Const DB_FLD_COSDATADESCRIBE As String = "COSDataDescribe"
    Public Const DB_FLD_COSROWSTATE As String = "COSRowState"

    ' 数据来源
    Public Const DB_DATASOURCE_ORIGIN As Int32 = 0                                      ' 原始数据
    ''' <summary>
    ''' Data-source codes are 0 and the single bits 256, 512, 1024 and 2048; DB_DATASOURCE_MEMROW,
    ''' 4097, is the bit 4096 plus 1 and shares no bit with the four above, so (value And 4096)
    ''' &lt;&gt; 0 tells 4097 apart from all of them.
    ''' </summary>
    Public Const DB_DATASOURCE_MANUSCRIPT As Int32 = 256                                ' 手工数据
    Public Const DB_DATASOURCE_MERGE As Int32 = 512                                     ' 合并数据
    Public Const DB_DATASOURCE_ADJUST As Int32 = 1024                                   ' 调整数据
    Public Const DB_DATASOURCE_GROUP As Int32 = 2048                                    ' 集团审计
    '------------流水行
    Public Const DB_DATASOURCE_MEMROW As Int32 = 4097
    ' 调整方向
    Public Const DB_ADJUST_IN As Int32 = 16                           ' 流入
    ''' <summary>
    ''' The flow bits 16 and 32 sit below 256, so they share no bit with the data-source codes; the
    ''' direction codes 1 and 2 form a separate pair, and 1 does overlap the low bit of 4097.
    ''' </summary>
    Public Const DB_ADJUST_OUT As Int32 = 32                          ' 流出方式
    Public Const DB_ADJUST_FZ As Int32 = 1                                                                      ' 正向
    Public Const DB_ADJUST_CF As Int32 = 2                                                                      ' 反向

    ' 市场法 因素表
    Public Const TABLENM_SJ_ME As String = "MAR_Elements"
    ''' <summary>
    ''' Columns of MAR_Elements; MSECount sits among them although it carries the MSE prefix of the
    ''' sub-element table.
    ''' </summary>
    Public Const DB_FLD_MEUID As String = "MEUID"
    Public Const DB_FLD_MENAME As String = "MEName"
    Public Const DB_FLD_MEDESCRIBE As String = "MEDescribe"
    Public Const DB_FLD_MSECOUNT As String = "MSECount"
    ' 市场法 子因素表
    Public Const TABLENM_SJ_MSE As String = "MAR_SubElements"
    Public Const DB_FLD_MSEUID As String = "MSEUID"
    Public Const DB_FLD_MSENAME As String = "MSEName"
    Public Const DB_FLD_MSEDESCRIBE As String = "MSEDescribe"
    ' 市场法 种类表
    Public Const TABLENM_SJ_MS As String = "MAR_Species"
    Public Const DB_FLD_MSUID As String = "MSUID"
    Public Const DB_FLD_MSNAME As String = "MSName"
    Public Const DB_FLD_MSDESCRIBE As String = "MSDescribe"
    Public Const DB_FLD_MSUSEELESTR As String = "MSUseEleStr"
    Public Const DB_FLD_MSISAREASTATE As String = "MSIsAreaState"
    ''' <summary>
    ''' Area is 1 and count is 0, so a zero or unset value falls to the count case.
    ''' </summary>
    Public Const DEF_SPECIES_AREA As Int32 = 1
    Public Const DEF_SPECIES_COUNT As Int32 = 0
    ' 市场法 对象表
    Public Const TABLENM_SJ_MO As String = "MAR_Objects"
    Public Const DB_FLD_MOUID As String = "MOUID"
    Public Const DB_FLD_MONAME As String = "MOName"
    Public Const DB_FLD_MODESCRIBE As String = "MODescribe"
    Public Const DB_FLD_MORELACOUNT As String = "M0RelaCount"
    Public Const DB_FLD_MOUNITPRICE As String = "MOUnitPrice"
    Public Const DB_FLD_MOACCOUNT As String = "MOAccount"
    Public Const DB_FLD_MOEVAPRICE As String = "MOEvaPrice"
    ' 市场法 对象因素表
    Public Const TABLENM_SJ_MOE As String = "MAR_Objects_Elements"
    Public Const DB_FLD_MOEID As String = "MOEID"
    ' 市场法 种类因素表
    Public Const TABLENM_SJ_MSTE As String = "MAR_Species_Elements"
    Public Const DB_FLD_MSTEID As String = "MSTEID"
    Public Const DB_FLD_MEPOSITION As String = "MEPosition"
    ' 市场数据表前缀
    Public Const PREFIX_MARKET_DATA_TABLE As String = "SJ_"
    ''' <summary>
    ''' Columns whose names start with SJCal_, kept beside the SJ_ table-name prefix declared just
    ''' above.
    ''' </summary>
    Public Const DB_FLD_SJCAL_ROWUID As String = "SJCal_RowUID"
    Public Const DB_FLD_SJCAL_ROWTYPE As String = "SJCal_RowType"
    Public Const DB_FLD_SJCAL_MEUID As String = "SJCal_MEUID"
    Public Const DB_FLD_SJCAL_ROWNO As String = "SJCal_RowNo"
    ''' <summary>
    ''' Five calculation row-type codes, 1 to 5; 0 is not used, so an unset value matches none of
    ''' them.
    ''' </summary>
    Public Const DB_SJCALROWTYPE_FIXROWPRICE As Int32 = 1
    Public Const DB_SJCALROWTYPE_FIXROWADJ As Int32 = 2
    Public Const DB_SJCALROWTYPE_LOCKELEADJ As Int32 = 3
    Public Const DB_SJCALROWTYPE_SUBELEADJ As Int32 = 4
    Public Const DB_SJCALROWTYPE_BALANCE As Int32 = 5
    ''' <summary>
    ''' Exact label strings; any code matching rows by these labels needs the text unchanged,
    ''' character for character.
    ''' </summary>
    Public Const SJCAL_ROWCONST_TRADEPRICE As String = "交易价格"
    Public Const SJCAL_ROWCONST_TRADEPRICEADJ As String = "交易情况修正"
    Public Const SJCAL_ROWCONST_TRADETIMEADJ As String = "交易时间修正"
    Public Const SJCAL_ROWCONST_BALANCE As String = "权重"

    ' 调整备份表
    Public Const TABLENM_BKofAJ As String = "BK_of_ADJUST"
    ''' <summary>
    ''' Chinese column names of BK_of_ADJUST; the AJZM and AJTZZM strings, 账面价值 and 调整后账面值, are the
    ''' same as DB_FLD_ADZJ and DB_FLD_ADTZZJ in ASSERT_DEBT below.
    ''' </summary>
    Public Const DB_FLD_AJROWID As String = "AJROWID"
    Public Const DB_FLD_AJZM As String = "账面价值"
    Public Const DB_FLD_AJZY As String = "账面原值"
    Public Const DB_FLD_AJZJZ As String = "账面净值"
    Public Const DB_FLD_AJTZZM As String = "调整后账面值"
    Public Const DB_FLD_AJTZZY As String = "调整后账面原值"
    Public Const DB_FLD_AJTZZJZ As String = "调整后账面净值"
    Public Const DB_FLD_AJPGJZ As String = "评估价值"
    Public Const DB_FLD_AJPY As String = "评估原值"
    Public Const DB_FLD_AJPJZ As String = "评估净值"
    Public Const DB_FLD_AJOUTTBLGUID As String = "AJOutTblGuid"
    Public Const DB_FLD_AJINTBLGUID As String = "AJInTblGuid"

    ' 资产负债表
    Public Const TABLENM_AST_DBT As String = "ASSERT_DEBT"
    Public Const DB_FLD_ADROWNO As String = "序号"
    Public Const DB_FLD_ASSERT As String = "科目名称"
    Public Const DB_FLD_ADZJ As String = "账面价值"
    Public Const DB_FLD_ADTZZJ As String = "调整后账面值"
    ''' <summary>
    ''' These four names equal DB_FLD_ADROWNO, ASSERT, ADZJ and ADTZZJ above except for one leading
    ''' space, e.g. " 账面价值" against "账面价值"; the space alone keeps the two sets distinct, so trimming
    ''' it would make the names collide.
    ''' </summary>
    Public Const DB_FLD_ADROWINDEX As String = " 序号"
    Public Const DB_FLD_ADDEBT As String = " 科目名称"
    Public Const DB_FLD_ADZM As String = " 账面价值"
    Public Const DB_FLD_ADTZZM As String = " 调整后账面值"

    ' 收益法 参数表
    Public Const TABLENM_CS As String = "Receipts_CS"
    ''' <summary>
    ''' Receipts_CS columns; the INCOMEYEAR_, FORECASTKIND_, COMPUTEMETHOD_ and CASHUNIT_ codes
    ''' further down, each a 0/1 pair, carry matching names.
    ''' </summary>
    Public Const DB_FLD_CSINCOMEYEAR As String = "CSIncomeYear"
    Public Const DB_FLD_CSINCOMEYEARCOUNT As String = "CSIncomeYearCount"
    Public Const DB_FLD_CSFORECASTYEARCOUNT As String = "CSForecastYearCount"
    Public Const DB_FLD_CSFORECASTKIND As String = "CSForecastKind"
    Public Const DB_FLD_CSCOMPUTEMETHOD As String = "CSComputeMethod"
    Public Const DB_FLD_CSCASHUNIT As String = "CSCashUnit"
    ' 收益法 表信息
    Public Const TABLENM_RS As String = "Receipts_Inf"
    Public Const DB_FLD_RSUID As String = "RSUID"
    Public Const DB_FLD_RSNO As String = "RSNo"
    Public Const DB_FLD_RSNAME As String = "RSName"
    Public Const DB_FLD_RSTYPE As String = "RSType"
    ' 收益法 行信息
    Public Const TABLENM_RW As String = "Receipts_RowInf"
    Public Const DB_FLD_RWUID As String = "RWUID"
    Public Const DB_FLD_RWNO As String = "RWNo"
    Public Const DB_FLD_RWAFTERPOINT As String = "RWAfterPoint"
    Public Const DB_FLD_RWISADDCHILDROW As String = "RWIsAddChildRow"
    Public Const DB_FLD_RWSPECIALROW As String = "RWSpecialRow"
    ' 收益法 关系信息
    Public Const TABLENM_RT As String = "Receipts_RelationInf"
    Public Const DB_FLD_RTUID As String = "RTUID"
    Public Const DB_FLD_RTCOL As String = "RTCol"
    Public Const DB_FLD_RTFORMULA As String = "RTFormula"
    Public Const DB_FLD_RTFORMULAUSE As String = "RTFormulaUse"
    Public Const DB_FLD_RTFORMULAAREA As String = "RTFormulaArea"
    ''' <summary>
    ''' RowID and RowNo are the same strings as DB_FLD_GZDG_ROWID and DB_FLD_GZDG_ROWNO further
    ''' down.
    ''' </summary>
    Public Const DB_FLD_ROWID As String = "RowID"
    Public Const DB_FLD_ROWNO As String = "RowNo"

    ' 表EI_EvaluateInf的字段名
    Public Const DB_FLD_EITABLEFILLER As String = "EITableFiller"
    Public Const DB_FLD_EIEVALUATER As String = "EIEvaluater"
    Public Const DB_FLD_EITABLEFILLDATE As String = "EITableFillDate"


    ' 表GI_GroupInf的字段名
    Public Const DB_FLD_GIINDEX As String = "GIIndex"
    Public Const DB_FLD_GIPROPORTION As String = "GIProportion"
    Public Const DB_FLD_GIOVERLAP As String = "GIOverlap"
    Public Const DB_FLD_GILINKAGEFLAG As String = "GILinkageFlag"
    Public Const DB_FLD_GIEVALUATETYPE As String = "GIEvaluateType"
    Public Const DB_FLD_GICONTEXT As String = "GIContext"


    ' 表FD_GZDG_ZCPG的字段
    Public Const DB_FLD_NO As String = "F_No"


    '表tabcnhinf的字段名
    Public Const DB_FLD_RESTATE As String = "RESTATE"

    ' 表A_Attachment的字段名
    Public Const DB_ATTACH_ROWNO As String = "ATTRowNo"
    Public Const DB_ATTACH_NAME As String = "ATTName"
    Public Const DB_ATTACH_KIND As String = "ATTKind"
    Public Const DB_ATTACH_DATE As String = "ATTDate"
    Public Const DB_ATTACH_DESCRIBE As String = "ATTDescribe"
    Public Const DB_ATTACH_ROWSTATE As String = "ATTRowState"

    ' 表DOC_DocManager的字段名
    Public Const DB_DOC_ROWID As String = "DOCRowID"
    Public Const DB_DOC_TEMID As String = "DOC_TEMRowNo"
    Public Const DB_DOC_NAME As String = "DOCName"
    Public Const DB_DOC_KIND As String = "DOCKind"
    Public Const DB_DOC_DATE As String = "DOCDate"
    Public Const DB_DOC_DESCRIBE As String = "DOCDescribe"
    Public Const DB_DOC_ROWSTATE As String = "DOCRowState"

    ' 表TEM_TemManager的字段名
    Public Const DB_TEM_ROWID As String = "TEMRowID"
    ''' <summary>
    ''' DB_TEM_PRJTEMID here and DB_VAR_PRJTEMID below are both the string PRJTEMNoID, one column
    ''' name used by the TEM and VAR tables.
    ''' </summary>
    Public Const DB_TEM_NAME As String = "TEMName"
    Public Const DB_TEM_KIND As String = "TEMKind"
    Public Const DB_TEM_DATE As String = "TEMDate"
    Public Const DB_TEM_DESCRIBE As String = "TEMDescribe"
    Public Const DB_TEM_ROWSTATE As String = "TEMRowState"
    Public Const DB_TEM_PRJTEMID As String = "PRJTEMNoID"

    ' 表VAR_VarManager的字段名
    Public Const DB_VAR_ROWID As String = "VARRowNoID"
    Public Const DB_VAR_NAME As String = "VARName"
    Public Const DB_VAR_FORMULA As String = "VARFomula"
    Public Const DB_VAR_DESCRIBE As String = "TEMDescribe"
    Public Const DB_VAR_ROWSTATE As String = "VARRowState"
    Public Const DB_VAR_PRJTEMID As String = "PRJTEMNoID"

    '表关联关系定义表
    Public Const DB_REL_ROWNO As String = "RELRowNo"
    Public Const DB_REL_TEMID As String = "RELTEMID"
    Public Const DB_REL_VARID As String = "RELVARID"


    '表PRJ_TemInf的字段
    Public Const DB_PRJTEM_TEMNAME As String = "PRJTEMTemName"
    Public Const DB_PRJTEM_TEMID As String = "PRJTEMID"


    ' 表Backup_BakContent和Backup_BakInfo的字段名
    Public Const DB_BK_GUID As String = "BKGUID"
    ''' <summary>
    ''' Of these eight backup columns, BKIndex, BKTimeRecord, BKPrjNo and BKTYPE have no DB_PRJBK
    ''' counterpart; the other four do.
    ''' </summary>
    Public Const DB_BK_INDEX As String = "BKIndex"                                                              ' 序号
    Public Const DB_BK_TIMERECORD As String = "BKTimeRecord"                                                    ' 记录时间
    Public Const DB_BK_PRJNO As String = "BKPrjNo"                                                              ' 工程名称
    Public Const DB_BK_XMLData As String = "BKXMLData"                                                          ' 内容
    Public Const DB_BK_XMLDATATYPE As String = "BKXMLDataType"                                                  ' 内容类型
    Public Const DB_BK_MARKDESCRIBE As String = "BKMarkDescribe"                                                ' 恢复点描述
    Public Const DB_BK_TYPE As String = "BKTYPE"                                                                ' 备份类型

    '表的类型
    Public Const TABLE_KIND_MXB As Int32 = 1
    ''' <summary>
    ''' Codes 1 to 3 here also occur as TABLE_KIND_MX_YXH, MX_WXH and SINGLE; 0 has no name in this
    ''' set.
    ''' </summary>
    Public Const TABLE_KIND_ZJJS As Int32 = 2
    Public Const TABLE_KIND_HZJS As Int32 = 3
    '===============================================================================
    ' 用户输入保存表中相应的字段名
    '===============================================================================
    Public Const FIELD_ITEM As Int32 = 2
    ''' <summary>
    ''' The FIELD_ codes 2 to 7 are consecutive, so FIELD_ZJBXJZ - FIELD_ITEM = 5 spans six codes; 0
    ''' and 1 have no name here.
    ''' </summary>
    Public Const FIELD_CSSZ As Int32 = 3
    Public Const FIELD_YEARS As Int32 = 4
    Public Const FIELD_AFTERYEARS As Int32 = 5
    Public Const FIELD_QMCYJZ As Int32 = 6
    Public Const FIELD_ZJBXJZ As Int32 = 7

    ' 普通字符串,可以输入，但不能复制、填充、粘帖
    Public Const NORMAL_STRING As Int32 = 0
    ' 表间公式，可以输入，复制、填充、粘帖；
    Public Const FORMULA_CAN_USE As Int32 = 1
    ' 复杂公式，不能输入，但可以复制、填充、粘帖；在关联关系功能中输入
    Public Const FORMULA_CANNOT_USE As Int32 = 2

    '作用范围
    Public Const FORMULA_IN_TABLE As Int32 = 1                ' 表内
    Public Const FORMULA_BETWEEN_TABLE As Int32 = 2           '表间
    ' 项目
    Public Const CELL_FIELD_ITEM As String = "项目"
    Public Const DB_FLD_RESUBTOTAL As String = "ReSubTotal"
    ' 各年相等参数设置
    Public Const CELL_FIELD_PARAMETER As String = "各年相等参数设置"
    Public Const CELL_FIELD_AFTERYEAR As String = "以后年度"
    Public Const CELL_FIELD_QMCYJZ As String = "期末残余价值"
    ' 上级行的字段
    Public Const CELL_FIELD_UPLEVELROW As String = "UpLevelRow"
    ' 直接变现价值
    Public Const CELL_FIELD_ZJBXJZ As String = "直接变现价值"

    ' 固定行表
    Public Const TABLENM_FIXROW As String = "Table_FixRow"
    ' 列信息表
    Public Const TABLENM_RF As String = "RE_ColInf"
    Public Const DB_FLD_RFNO As String = "F_RENo"
    Public Const DB_FLD_RFFDNUM As String = "RFFDNum"
    Public Const DB_FLD_RFSTATE As String = "REState"
    ' 收益法公式索引表
    Public Const TABLENM_FMREIDX As String = "FormulaReIndex"
    Public Const DB_FLD_FMREIDX_FIRTUID As String = "FIRTUID"
    Public Const DB_FLD_FMREIDX_FIROWID As String = "FIRowID"
    Public Const DB_FLD_FMREIDX_FICOL As String = "FICol"
    Public Const DB_FLD_FMREIDX_FITYPE As String = "FIType"
    Public Const DB_FLD_FMREIDX_FIFORMULA As String = "FIFormula"
    Public Const DB_FLD_FMREIDX_FINO As String = "FINo"
    ' 收益年限
    Public Const INCOMEYEAR_LIMITED As Int32 = 0
    ''' <summary>
    ''' Receipts parameter codes, each a 0/1 pair: limited or unlimited years, profit or cash
    ''' forecast, annuity or sectioned method, yuan or ten-thousand yuan.
    ''' </summary>
    Public Const INCOMEYEAR_UNLIMITED As Int32 = 1
    ' 预测类型
    Public Const FORECASTKIND_PROFITS As Int32 = 0
    Public Const FORECASTKIND_CASH As Int32 = 1
    ' 计算方法
    Public Const COMPUTEMETHOD_ANNUITY As Int32 = 0
    Public Const COMPUTEMETHOD_SUBSECTION As Int32 = 1
    ' 金额单位
    Public Const CASHUNIT_YUAN As Int32 = 0
    Public Const CASHUNIT_WANYUAN As Int32 = 1
    ''' <summary>
    ''' Concatenating FIELD_STRING_DI, a number and FIELD_STRING_YEAR gives text of the same shape
    ''' as CELL_FIELD_YEARS; for example 3 gives 第3年.
    ''' </summary>
    Public Const CELL_FIELD_YEARS As String = "第N年"
    Public Const FIELD_STRING_DI As String = "第"
    Public Const FIELD_STRING_YEAR As String = "年"

    '---------------------------------------------------------------------
    '新增常量，所有有插入行行为的都判断，加此方法
    '该行的特殊类型
    ' 特殊行类型
    Public Const SPECIAL_ROWS_ZXL As Int32 = 1
    ''' <summary>
    ''' Special row codes run 1 to 11 without gaps; none is 0.
    ''' </summary>
    Public Const SPECIAL_ROWS_ZXXS As Int32 = 2
    Public Const SPECIAL_ROWS_XZ As Int32 = 3
    Public Const SPECIAL_ROWS_QMCZBXJZ As Int32 = 4
    Public Const SPECIAL_ROWS_YYZCBXJZ As Int32 = 5
    Public Const SPECIAL_ROWS_FJYXZCBXJZ As Int32 = 6
    Public Const SPECIAL_ROWS_XZHJ As Int32 = 7
    Public Const SPECIAL_ROWS_GDH As Int32 = 8
    Public Const SPECIAL_ROWS_JSFCE As Int32 = 9
    Public Const SPECIAL_ROWS_SDS As Int32 = 10
    Public Const SPECIAL_ROWS_JLR As Int32 = 11
    '该行是否可以插入子行
    Public Const ROW_CANNOT_ADD_CHILDROW As Int32 = 0
    ''' <summary>
    ''' ROW_CAN_ADD_CHILDROW is -1 and ROW_CANNOT_ADD_CHILDROW is 0, the integer values Visual Basic
    ''' gives True and False, so CInt of a Boolean lines up with them.
    ''' </summary>
    Public Const ROW_CAN_ADD_CHILDROW As Int32 = -1
    Public Const NEW_ADD_CHILD_ITEM As String = "新增子项目"
    '------------------------------------------------------------------------------

    ' 白面底稿取数定义中表的名字
    ' 科目信息表

    Public Const TABLENM_AI_GZDG As String = "AccountInf"

    ' 表AccountInf的字段名
    Public Const DB_FLD_GZDG_ACCOUNTUID As String = "AccountUID"
    Public Const DB_FLD_GZDG_ACCOUNTNAME As String = "AccountName"
    Public Const DB_FLD_GZDG_ACCOUNTDESCRIBE As String = "AccountDescribe"

    ' 白面底稿取数定义中表的名字
    ' 项目信息表
    '==============================================================================================

    Public Const TABLENM_PI_GZDG As String = "INF_ProjectInf"

    ' 表INF_ProjectInf的字段名
    Public Const DB_FLD_GZDG_PIUID As String = "PIUID"
    Public Const DB_FLD_GZDG_PISUBJECTNO As String = "PISubjectNo"
    Public Const DB_FLD_GZDG_PISUBJECTNAME As String = "PISubjectName"
    Public Const DB_FLD_GZDG_PIASSETFIRM As String = "PIAssetFirm"
    Public Const DB_FLD_GZDG_PICLIENT As String = "PIClient"
    Public Const DB_FLD_GZDG_PIFUNCTIONARY As String = "PIFunctionary"
    Public Const DB_FLD_GZDG_PIEVALUATER As String = "PIEvaluater"
    ''' <summary>
    ''' These two use the GZGD prefix rather than GZDG, so a search for one prefix misses them.
    ''' </summary>
    Public Const DB_FLD_GZGD_PIBENCHMARK As String = "PIBenchmark"
    Public Const DB_FLD_GZGD_PIEVALUATEMODE As String = "PIEvaluateMode"
    '=========================================================================================================
    ' 底稿数据表定义中表的名字
    ' 数据表信息表
    '==============================================================================================

    Public Const TABLENM_DT_GZDG As String = "DataTableInf"

    ' 表DataTableInf的字段名
    Public Const DB_FLD_GZDG_DTID As String = "DTUID"
    Public Const DB_FLD_GZDG_DTNAME As String = "DTName"
    ''' <summary>
    ''' DB_FLD_GZDG_TEUID is the string TEUID, the same as DB_FLD_TEUID and DB_FLD_ZCPG_TEUID.
    ''' </summary>
    Public Const DB_FLD_GZDG_TEUID As String = "TEUID"
    Public Const DB_FLD_GZDG_DTTYPE As String = "DTType"
    Public Const DB_FLD_GZDG_DTSPECIAL As String = "DTSpecial"
    Public Const DB_FLD_GZDG_DTSTARTROW As String = "DTStartRow"
    Public Const DB_FLD_GZDG_DTSTARTCOL As String = "DTStartCol"
    Public Const DB_FLD_GZDG_DTTITLEROWS As String = "DTTitleRows"
    Public Const DB_FLD_GZDG_DTROWS As String = "DTRows"
    Public Const DB_FLD_GZDG_DTCOLS As String = "DTCols"
    Public Const DB_FLD_GZDG_DTROWHEIGHT As String = "DTRowHeight"
    Public Const DB_FLD_GZDG_DTPAGEHEADERORFOOTER As String = "DTPageHeaderOrFooter"
    Public Const DB_FLD_GZDG_DTLOCATIONX As String = "DTLocationX"
    Public Const DB_FLD_GZDG_DTLOCATIONY As String = "DTLocationY"
    Public Const DB_FLD_GZDG_DTSUBTOTAL As String = "DTSubTotal"
    ''' <summary>
    ''' This name uses the DB_LFD_ prefix, so searches for DB_FLD_ miss it.
    ''' </summary>
    Public Const DB_LFD_GZDG_DTSUBTOTALTABLE As String = "DTSubTotalTable"

    '==============================================================================================================    
    ' 样本数据表定义中的表名
    ' 底稿采样信息表
    '==================================================================================================
    Public Const TABLENM_SL_GZDG As String = "InstanceInf"

    ' 表SampleInf的字段名
    Public Const DB_FLD_GZDG_SAMPLEID As String = "SampleID"
    Public Const DB_FLD_GZDG_SAMPLENAME As String = "SampleName"
    Public Const DB_FLD_GZDG_SAMPLENO As String = "SampleNo"

    '==================================================================================================================
    ' 底稿数据字段定义中的表名
    ' 底稿字段定义信息表
    '=============================================================================================
    Public Const TABLENM_DI_GZDG As String = "FieldInf"

    ' 表FieldInf的字段名
    ' 列定义唯一标识符
    Public Const DB_FLD_GZDG_DIUID As String = "DIUID"
    ' 自动编号
    Public Const DB_FLD_GZDG_DINO As String = "DINo"
    ' 列定义描述
    Public Const DB_FLD_GZDG_DIDESCRIBE As String = "DIDescribe"
    ' 列数据类型
    Public Const DB_FLD_GZDG_DITYPE As String = "DIType"
    ' 字符型:字符长度,数值型:整数部分位数
    Public Const DB_FLD_GZDG_DISTRLEN As String = "DIStrLen"
    ''' <summary>
    ''' TABLENM_DI_GZDG above is FieldInf, the same table name as TABLENM_FD, while its columns use
    ''' the DI prefix instead of FD, so the two layouts share a table name but not column names.
    ''' </summary>
    Public Const DB_FLD_GZDG_DIDECIMALNUM As String = "DIDecimalNum"
    Public Const DB_FLD_GZDG_DIMAXVALUE As String = "DIMaxValue"
    Public Const DB_FLD_GZDG_DISIGN As String = "DISign"
    Public Const DB_FLD_GZDG_DISUBTOTAL As String = "DISubTotal"
    Public Const DB_FLD_GZDG_DIROWNO As String = "DIRowNo"
    Public Const DB_FLD_GZDG_DICOLNO As String = "DIColNo"
    Public Const DB_FLD_GZDG_DIENTER As String = "DIEnter"
    ' 表DOC_DocManager的字段
    Public Const DB_FLD_GZDG_ROWID As String = "RowID"
    Public Const DB_FLD_GZDG_ROWNO As String = "RowNo"
    Public Const DB_FLD_GZDG_ROWSTATE As String = "RowState"

    Public Const DB_FLD_ZCPGROWID As String = "ZCPGRowID"

    ' 收益法底稿字段定义信息表
    Public Const TABLENM_DI_SY As String = "FieldInf_SY"
    ''' <summary>
    ''' The SY columns repeat eleven DI column names with an SY prefix; SYDIBillTime stands where
    ''' DISubTotal stands, and IsPublicField, AnalyseOrForecast, RepeatFieldNo and RepeatNo exist
    ''' only on the SY side.
    ''' </summary>
    Public Const DB_FLD_SYDIUID As String = "SYDIUID"
    Public Const DB_FLD_SYDINO As String = "SYDINo"
    Public Const DB_FLD_SYDIDESCRIBE As String = "SYDIDescribe"
    Public Const DB_FLD_SYDITYPE As String = "SYDIType"
    Public Const DB_FLD_SYDISTRLEN As String = "SYDIStrLen"
    Public Const DB_FLD_SYDIDECIMALNUM As String = "SYDIDecimalNum"
    Public Const DB_FLD_SYDIMAXVALUE As String = "SYDIMaxValue"
    Public Const DB_FLD_SYDISIGN As String = "SYDISign"
    Public Const DB_FLD_SYDIBILLTIME As String = "SYDIBillTime"
    Public Const DB_FLD_SYDIROWNO As String = "SYDIRowNo"
    Public Const DB_FLD_SYDICOLNO As String = "SYDIColNo"
    Public Const DB_FLD_SYDIENTER As String = "SYDIEnter"
    Public Const DB_FLD_SYDIISPUBLICFIELD As String = "SYDIIsPublicField"
    Public Const DB_FLD_SYDIANALYSEORFORECAST As String = "SYDIAnalyseOrForecast"
    Public Const DB_FLD_SYDIREPEATFIELDNO As String = "SYDIRepeatFieldNo"
    Public Const DB_FLD_SYDIREPEATNO As String = "SYDIRepeatNo"

    '====================================================================================================================
    '关联表中所需的字段
    ' 保存计算书关联信息表
    Public Const TABLENM_FD_G_Z As String = "FD_GZDG_ZCPG"
    ''' <summary>
    ''' Table names that pair GZDG with ZCPG; a fourth, with an _SYF suffix, follows among the
    ''' column names below.
    ''' </summary>
    Public Const TABLENM_TE_G_Z As String = "TE_GZDG_ZCPG"
    Public Const TABLENM_TB_G_Z As String = "TB_GZDG_ZCPG"
    ' 字段含义,表FD_GZDG_ZCPG中的制定字段名
    Public Const DB_FLD_GZGUID As String = "GZGUID"
    Public Const DB_FLD_ZCPG_TEUID As String = "TEUID"
    Public Const DB_FLD_ZCPG_TEUNAME As String = "TEUName"
    Public Const DB_FLD_GZTBUID As String = "GZTBUID"
    Public Const DB_FLD_ZCPG_TBUID As String = "TBUID"
    Public Const DB_FLD_SYF_CHILDTABLE As String = "CHILDTABLE"
    Public Const DB_FLD_ROWGUID As String = "ROWGUID"
    Public Const DB_FLD_ZCPG_FLD As String = "ZCPG_FLD"
    Public Const DB_FLD_GZDG_FLD As String = "GZDG_FLD"
    Public Const DB_FLD_RELDIRECTION As String = "RelDirection" ' 关联方向
    Public Const TABLENM_FD_G_Z_SYF As String = "FD_GZDG_ZCPG_SYF"
    Public Const DB_FLD_ZCPG_FLD_COLNO As String = "ZCPGCOLNO"
    ' 关联方向常量
    Public Const RELADIRECT_METHOD_BOTH As Int32 = 0    ' 关联方向：双向
    ''' <summary>
    ''' Direction 0 means both ways, so the one-way codes 1 and 2 are not bits of it; a both-way
    ''' test must compare with 0 directly rather than mask.
    ''' </summary>
    Public Const RELADIRECT_METHOD_ZTOG As Int32 = 1    ' 关联方向：正向(从正式底稿到工作底稿)
    Public Const RELADIRECT_METHOD_GTOZ As Int32 = 2    ' 关联方向：反向(从工作底稿到正式底稿)
    Public Const FORMULAR_SAME_TB As Int32 = 1                ' 同表关系
    Public Const FORMULAR_OTHER_TB As Int32 = 2               ' 他表不汇总
    Public Const FORMULAR_SAME_TB_COL As Int32 = 3            ' 同表某个字段
    Public Const FORMULAR_OTHER_TB_GATHER As Int32 = 4        ' 他表汇总到同张表的汇总行

    '-----------------------------------------------------------------------------------
    ' 以下为用于旧版本系统升级所用,新版中这些常量即将被取消
    ' 旧评估系统相关常量
    Public Const OLD_TABLENM_TE As String = "TableEnviron"
    ''' <summary>
    ''' Old layout names use generic FieldN strings, so Field1 and Field2 mean different columns in
    ''' TableEnviron, TableInf, TableColInf and TablePeople; only the table name decides which.
    ''' </summary>
    Public Const OLD_FLD_PISUBJECTNAME As String = "Field1"
    Public Const OLD_FLD_PIASSETFIRM As String = "Field8"
    Public Const OLD_FLD_PICLIENT As String = "Field2"
    Public Const OLD_FLD_PIFUNCTIONARY As String = "Field9"
    Public Const OLD_FLD_PIEVALUATER As String = "Field10"
    ''' <summary>
    ''' The old benchmark date is split over three columns in non-sequential order: year in Field3,
    ''' month in Field4 and day in Field5, so a full date needs all three read by name.
    ''' </summary>
    Public Const OLD_FLD_PIBENCHMARK_MONTH As String = "Field4"
    Public Const OLD_FLD_PIBENCHMARK_DAY As String = "Field5"
    Public Const OLD_FLD_PIBENCHMARK_YEAR As String = "Field3"
    Public Const OLD_FLD_PIINSTITUTION As String = "Field11"
    Public Const OLD_FLD_PIMANUALADJUST As String = "Field13"
    Public Const OLD_FLD_MODELTYPE As String = "Field12"

    ' 首行表格类别
    Public Const OLD_MODELTYPE_STANDARD_AS As Int32 = 0
    ''' <summary>
    ''' Old model types 0 to 3 follow the same order as MODEL_BIAOZHUN, NEW, NEW2 and NEW3 below and
    ''' the MODEL_DOC_WORD file names near the end, so one index names the same scheme in all three
    ''' lists.
    ''' </summary>
    Public Const OLD_MODELTYPE_NEW_AS As Int32 = 1
    Public Const OLD_MODELTYPE_NEW2_AS As Int32 = 2
    Public Const OLD_MODELTYPE_NEW3_AS As Int32 = 3

    ' 新2准则表格评估
    Public Const MODEL_BIAOZHUN As String = "标准会计制度"
    Public Const MODEL_NEW As String = "新会计制度"
    Public Const MODEL_NEW2 As String = "新准则会计制度"
    Public Const MODEL_NEW3 As String = "新准则中评协格式"

    ' 表格信息表 
    Public Const OLD_TABLENM_TI As String = "TableInf"
    Public Const OLD_FLD_TBOLDNAME As String = "Field1"
    Public Const OLD_FLD_TBNEWNAME As String = "Field2"
    Public Const OLD_FLD_TBTYPE As String = "Field6"
    ' 表格类型
    Public Const OLD_FLD_TBTYPE_MXB1 As Int32 = 1
    Public Const OLD_FLD_TBTYPE_MXB2 As Int32 = 2

    ' 列定义信息表
    Public Const OLD_TABLENM_CI As String = "TableColInf"
    Public Const OLD_FLD_COLPOSITION As String = "Field2"
    Public Const OLD_FLD_COLNAME As String = "Field3"
    Public Const OLD_FLD_COLPROPERTY As String = "Field18"
    ''' <summary>
    ''' -1 is a String here, so the column value is compared as text; comparing it as a number would
    ''' need a conversion first.
    ''' </summary>
    Public Const FLAG_OLD_FLD_COLPROPERTY_USERDEFINECOL As String = "-1"

    ' 表格填制信息
    Public Const OLD_TABLENM_TP As String = "TablePeople"
    Public Const OLD_FLD_TPTABLEFILLER As String = "Field2"
    Public Const OLD_FLD_TPTABLEEVALUATER As String = "Field3"
    Public Const OLD_FLD_TPTABLEFILLDATE As String = "Field4"

    ' 表格行属性(小中大合计表问题)
    Public Const OLD_FLD_TABLE_MX_PROPERTY As String = "Property"
    Public Const OLD_FLD_TABLE_MX_ISMEM As Int32 = 1

    ' 用于标识一个系统是否已经改动过的字符串
    Public Const FLAG_OLD_PROJECT As String = "Need to ReCalcLastRowTotal"

    '-----------------------------------------------------------------------------------
    '====================================================================================================================
    ' 函数返回值定义
    ' 系统函数通过式
    Public Const RET_SUCCESS As Int32 = 0
    ''' <summary>
    ''' 0 is success, 1 failure and -1 error, so a test for success must compare with RET_SUCCESS; a
    ''' nonzero check catches both other codes together.
    ''' </summary>
    Public Const RET_FAILED As Int32 = 1
    Public Const RET_ERROR As Int32 = -1
    ''' <summary>
    ''' These return codes are 0, 1, 11 and 12, skipping 2 to 10; 11 is also the value of
    ''' CELL_CHANGE_CAUSE_ISGZDGBK, which belongs to a different group.
    ''' </summary>
    Public Const FUNMAIN_RETURN_VAL_EDITED As Int32 = 1                                                         ' 数据是否改动过
    Public Const FUNMAIN_RETURN_VAL_NOTHING As Int32 = 0                                                        ' 无返回值
    Public Const FUNMAIN_RETURN_VAL_DGBK As Int32 = 11                                                        ' 复核备案标志位
    Public Const FUNMAIN_RETURN_VAL_DG2 As Int32 = 12                                                      ' 导入电子底稿标示位

    ' 文件的扩展名
    ' ZCPG的工程文件
    Public Const EXT_FILENAME_TPL As String = ".tpl"
    ''' <summary>
    ''' Each extension includes its leading dot, so it is appended to a base name as is; for example
    ''' DataBack followed by .zbk gives DataBack.zbk.
    ''' </summary>
    Public Const EXT_FILENAME_ZPG As String = ".zpg"
    Public Const EXT_FILENAME_ZBK As String = ".zbk"
    Public Const EXT_FILENAME_MDB As String = ".mdb"
    Public Const EXT_FILENAME_XLS As String = ".xls"
    Public Const EXT_FILENAME_XML As String = ".xml"
    Public Const EXT_FILENAME_ZPB As String = ".zpb"
    Public Const EXT_FILENAME_TMP As String = ".tmp"
    ''' <summary>
    ''' Base name only, with no extension and no path.
    ''' </summary>
    Public Const BACK_FILENAME As String = "DataBack"

    ''' <summary>
    ''' Bare file name with no leading separator, unlike SYSTEMCOMMON_DBFILE and LICENSE_EXL further
    ''' down, which start with a backslash and so are appended straight to a directory that lacks a
    ''' trailing one.
    ''' </summary>
    Public Const FILE_SYSDB_IE As String = "IEPrj.mdb"

    ' Access的数据库目前使用Jet4.0，而Jet4.0只能读取97和2K的数据库，这里将版本号格式化出了两个事例
    Public Const ACCESS_DB_VERSION_97 As Int32 = 0        ' 工程文件
    Public Const ACCESS_DB_VERSION_2000 As Int32 = 1      ' 工程文件
    '====================================================================================================================
    ' 系统用到的常量
    ' 索引标题列高度
    Public Const HEAD_CELL_HEIGHT As Double = 30
    Public Const HIDE_COLUMN_WIDTH As Int32 = 0

    Public Const MXB_WXH_MAXROWS As Int32 = 1

    ' 当更新单元格数值时记录的原因

    Public Const CELL_CHANGE_CAUSE_NORMAL As Int32 = 0                                      ' Normal
    ''' <summary>
    ''' Cell change causes run 0 to 11 without gaps, so the next free code is 12.
    ''' </summary>
    Public Const CELL_CHANGE_CAUSE_LOAD As Int32 = 1                                      ' Load
    Public Const CELL_CHANGE_CAUSE_EDIT As Int32 = 2                                      ' User typing
    Public Const CELL_CHANGE_CAUSE_DEL As Int32 = 3                                      ' Delete/Backspace
    Public Const CELL_CHANGE_CAUSE_CUTPASTE As Int32 = 4                                      ' Cut&Paste
    Public Const CELL_CHANGE_CAUSE_REPLACE As Int32 = 5                                      ' Replace
    Public Const CELL_CHANGE_CAUSE_SUBTOLTAL As Int32 = 6                                      ' Subtotal
    Public Const CELL_CHANGE_CAUSE_ANALYSIS As Int32 = 7                                      ' Analysis
    Public Const CELL_CHANGE_CAUSE_REDOUNDO As Int32 = 8                                      ' Redo/Undo

    '-----------------------------------------------------------------------------
    Public Const CELL_CHANGE_CAUSE_MEMROWCHANGE As Int32 = 9
    Public Const CELL_CHANGE_CAUSE_ISSHOWZERO As Int32 = 10
    '增加工作底稿取数
    Public Const CELL_CHANGE_CAUSE_ISGZDGBK As Int32 = 11
    '-----------------------------------------------------------------------------
    ' 用于标识单元格的类型
    Public Const FOCUS_NORMAL As String = "CellNormal"
    Public Const FOCUS_ROW As String = "RowFocus"
    Public Const FOCUS_CELL As String = "CellFocus"
    '-----------------------------------------------------------------------------

    ' 行的类型
    Public Const SUBTOTAL_ROW As String = "SubTotalRow"
    ''' <summary>
    ''' ADJUST_ROW_1 begins with the text of ADJUST_ROW, so a prefix test for AdjustRow matches
    ''' both, while an equality test tells them apart.
    ''' </summary>
    Public Const TOTAL_ROW As String = "TotalRow"
    Public Const WORK_ROW As String = "WorkRow"
    Public Const MERGE_ROW As String = "MergeRow"
    Public Const ADJUST_ROW As String = "AdjustRow"
    Public Const ADJUST_ROW_1 As String = "AdjustRow1"
    Public Const GROUP_ROW As String = "GroupRow"

    Public Const BALANCE_CELL As String = "平衡关系"  ' D0001576

    Public Const MEM_ROW As String = "MemRow" ' 在分析时的录入行
    Public Const DG_ROW_COLOR_A As String = "DGColorA"
    Public Const DG_ROW_COLOR_B As String = "DGColorB"
    Public Const DG_ROW_COLOR_C As String = "DGColorC"
    Public Const DG_ROW_COLOR_D As String = "DGColorE"
    Public Const DG_ROW_COLOR_E As String = "DGColorD"

    ' 系统消息用户反映系统处理过程中状态的消息
    Public Const USR_IS_SAVE As String = "数据已经更改！是否保存？"
    Public Const USR_FILENAME_EXIST As String = "文件名已经存在，请更改！"
    Public Const USR_FILENAME_ERR As String = "创建文件出错："
    ''' <summary>
    ''' Contains a {0} placeholder, so String.Format with one argument fills it; shown without
    ''' formatting, the braces appear literally.
    ''' </summary>
    Public Const USR_FILE_INUSE_ERR As String = "请检查文件'{0}'是否已经打开或正在使用中！"

    ' 进度指示器中所反映内容
    Public Const PGBRAISER_NONE As Short = 0                  ' 无动作
    ''' <summary>
    ''' Progress codes are Short, not Int32 like most codes here, and run 0 to 12 without gaps.
    ''' </summary>
    Public Const PGBRAISER_SAVE As Short = 1                  '保存文件
    Public Const PGBRAISER_NEWPRJ As Short = 2                ' 新建工程
    Public Const PGBRAISER_TOEXCEL As Short = 3               ' 转换成EXCEL文件
    Public Const PGBRAISER_FROMEXCEL As Short = 4             ' 导入EXCEL文件
    Public Const PGBRAISER_TRANSFORMTONEWPRJ As Short = 5     ' 升级成新的工程文件
    Public Const PGBRAISER_REFRESHDATAFROMTBDSN As Short = 6  ' 从别的工程文件中导入数据
    Public Const PGBRAISER_PRJMERGE As Short = 7              ' 工程文件合并
    Public Const PGBRAISER_PRJBACKUP As Short = 8             ' 备份文件
    Public Const PGBRAISER_CALCALL As Short = 9              ' 计算全部数据
    Public Const PGBRAISER_OPENCOSTABLE As Short = 10          ' 打开表格
    Public Const PGBRAISER_RENDERINGPAGES As Short = 11       ' 渲染表格页面数据
    Public Const PGBRAISER_VIEWINGPAGE As Short = 12           ' 查看表格数据

    ' 定义the UndoList 的操作类型
    Public Const UNDO_TYPE_CELLCHANGE As Int32 = 1
    ''' <summary>
    ''' Undo types run 1 to 11 without gaps; 0 has no name.
    ''' </summary>
    Public Const UNDO_TYPE_RESIZECOLUMN As Int32 = 2
    Public Const UNDO_TYPE_ADDSUBTOTALROW As Int32 = 3
    Public Const UNDO_TYPE_ADDDATAROW As Int32 = 4
    Public Const UNDO_TYPE_DELSUBTOTALROW As Int32 = 5
    Public Const UNDO_TYPE_DELDATAROW As Int32 = 6
    Public Const UNDO_TYPE_DELMEMROW As Int32 = 7
    Public Const UNDO_TYPE_UNDOPASTE As Int32 = 8
    Public Const UNDO_TYPE_UNDOCUT As Int32 = 9
    Public Const UNDO_TYPE_ADDCHILDROW As Int32 = 10
    Public Const UNDO_TYPE_DELCHILDROW As Int32 = 11

    '----------------以下是常用的系统文件名---------------------------
    ' 系统常用数据文件
    Public Const SYSTEMCOMMON_DBFILE As String = "\SysCommon.dat"

    ' 中转打印格式的文减
    Public Const TEMPDOC_FILE As String = "~Doc.tmp"

    ''' <summary>
    ''' TEMPDOC_FILE above and this name carry no leading backslash, unlike SYSTEMCOMMON_DBFILE, so
    ''' a separator must be added before them when they are joined to a folder.
    ''' </summary>
    Public Const DOC_TEMPLATE As String = "标准模板.doc"

    ' 系统工具的名字
    Public Const TOOL_PATH_TABLEDESIGNER As String = "TableDesigner.exe"     ' 表格设计器
    ''' <summary>
    ''' Executable names with no directory, so the caller must supply the folder or rely on the
    ''' search path.
    ''' </summary>
    Public Const TOOL_PATH_GZDG As String = "Gzdg.exe"                ' 工作底稿
    Public Const TOOL_PATH_PRICE As String = "Price.exe"
    Public Const TOOL_PATH_FORMULAR As String = "FormulaTool.exe"         ' 公式设计器
    Public Const TOOL_PATH_CALC As String = "calc.exe"             ' 计算器
    ' visual basic model file
    Public Const TMPFILEPATH_EXCEL_VBA_MODEL_FILE As String = "申报表---宏模版.xls"
    Public Const TMPFILEPATH_EXCEL_VBA_MODEL_FILE_S As String = "上报表---宏模版.xls"
    Public Const TMPFILEPATH_WORD_VBA_MODEL_FILE1 As String = "资产评估委托方承诺函.doc"
    ''' <summary>
    ''' Each _NAME constant is its file name without the .doc extension, so the two must change
    ''' together.
    ''' </summary>
    Public Const TMPFILEPATH_WORD_VBA_MODEL_FILE1_NAME As String = "资产评估委托方承诺函"
    Public Const TMPFILEPATH_WORD_VBA_MODEL_FILE2 As String = "资产评估机构及注册资产评估师承诺函.doc"
    Public Const TMPFILEPATH_WORD_VBA_MODEL_FILE2_NAME As String = "资产评估机构及注册资产评估师承诺函"

    '输出时的选择类型
    Public Const EXPORT_XLS As Int32 = 1
    Public Const EXPORT_XML As Int32 = 2
    ' 许可证文件名
    Public Const LICENSE_EXL As String = "\Aspose.Excel.lic"
    ' 内容用于判断当前活动窗口中显示表格类型
    Public Const FORM_DATA As Int32 = 1             ' 表格填制
    ''' <summary>
    ''' Form codes are unique but not consecutive: 1 to 14, then 16, 20, 21, 98 and 99, with
    ''' FORM_MODEL at 16 listed between 10 and 11; 15 and 17 to 19 are free.
    ''' </summary>
    Public Const FORM_REPORT As Int32 = 2           ' 表格统计
    Public Const FORM_ANALYSIS As Int32 = 3         ' 分析表
    Public Const FORM_PERSON_INFO As Int32 = 4      ' 人员信息表
    Public Const FORM_TABLE_DATA As Int32 = 5       ' 打印表格填制信息表
    Public Const FORM_TABLE_REPORT As Int32 = 6     ' 打印表格填制信息表
    Public Const FORM_MARKET As Int32 = 7           ' 市场信息数据
    Public Const FORM_RESOURCE As Int32 = 8         ' 企业资源信息
    Public Const FORM_ATTMAN As Int32 = 9           '附件管理
    Public Const FORM_DOCMAN As Int32 = 10           '文书模板
    Public Const FORM_MODEL As Int32 = 16            '报告模板
    Public Const FORM_BACK As Int32 = 11            ' 备份管理
    Public Const FORM_ADJUST As Int32 = 12          ' 调整事业管理
    Public Const FORM_RECEIPT As Int32 = 13         ' 收入法表
    Public Const FORM_RECEIPT_DATA As Int32 = 14    ' 收入法填表
    Public Const FORM_TABLE_EDIT As Int32 = 98      ' 打印表格 表格编辑
    Public Const FORM_TABLE_WIDTH As Int32 = 99     ' 打印表格 字段设置
    Public Const FORM_GROUP_ANALYSIS As Int32 = 20  ' 集团审计 税务分析表
    Public Const FORM_GROUP_REPORT As Int32 = 21  ' 集团审计 税务审计表

    ' 趋势分析方法
    Public Const ANALYSIS_NONE As Int32 = 0       ' 没有分析
    ''' <summary>
    ''' Trend methods are 0 plus the single bits 1, 2, 4, 8 and 16, so two of them merge with Or
    ''' without loss; for example 1 Or 4 is 5.
    ''' </summary>
    Public Const ANALYSIS_ZMJE As Int32 = 1       ' 占总计额
    Public Const ANALYSIS_TZJE As Int32 = 2       ' 同期差额
    Public Const ANALYSIS_CXTJ As Int32 = 4       ' 错行相减(作周转率)
    Public Const ANALYSIS_FZTZ As Int32 = 8       ' 分组调整
    Public Const ANALYSIS_ZLPX As Int32 = 16      ' 资料排序

    ' 字段分析方法
    Public Const ANALYSIS_FD_KM As Int32 = 256      ' 科目分析
    ''' <summary>
    ''' Field methods group by a high bit with a small offset: 512 plus 0 to 2, 1024 plus 0 to 2 and
    ''' 2048 plus 0 to 2, so 1025 is 1024 + 1; the 4096 group uses offsets 0, 1 and 3, and 256
    ''' stands alone.
    ''' </summary>
    Public Const ANALYSIS_FD_ZJ As Int32 = 512      ' 账面价值-账面价值
    Public Const ANALYSIS_FD_ZY As Int32 = 513      ' 账面原值-账面原值
    Public Const ANALYSIS_FD_ZJZ As Int32 = 514     ' 账面净值-账面净值
    Public Const ANALYSIS_FD_TZZJ As Int32 = 1024   ' 调整后账面价值-调整后账面价值
    Public Const ANALYSIS_FD_TZZY As Int32 = 1025   ' 调整后账面原值-调整后账面原值
    Public Const ANALYSIS_FD_TZZJZ As Int32 = 1026  ' 调整后账面值-调整后账面值
    Public Const ANALYSIS_FD_PJ As Int32 = 2048     ' 评估价值-评估价值
    Public Const ANALYSIS_FD_PY As Int32 = 2049     ' 评估原值-评估原值
    Public Const ANALYSIS_FD_PJZ As Int32 = 2050    ' 评估净值-评估净值
    Public Const ANALYSIS_FD_ZL As Int32 = 4096     ' 增率-增率
    Public Const ANALYSIS_FD_BZ As Int32 = 4097     ' 百分比-百分比
    Public Const ANALYSIS_FD_ZZL As Int32 = 4099    ' 周转率

    ''' <summary>
    ''' 0.000099 is just below 0.0001, one unit in the fourth decimal place.
    ''' </summary>
    Public Const DOUBLE_LEFT As Double = 0.000099
    ' 设置密码还是输入密码
    Public Const FORM_SET_PASSWORD As Int32 = 1
    Public Const FORM_INPUT_PASSWORD As Int32 = 2
    ' 工程版本号13或是20

    Public Const SYSTEM_VERSION_13 As Int32 = 1
    Public Const SYSTEM_VERSION_20 As Int32 = 2

    ' 增加汇总项目

    Public Const GI_TABLE_NONE As Int32 = 0                                               ' 不是汇总表
    ''' <summary>
    ''' Group table codes are 0, 1, 2 and 5; 3 and 4 are not named.
    ''' </summary>
    Public Const GI_TABLE_GROUP As Int32 = 1                                              ' 合并表格
    Public Const GI_TABLE_FILITER_T2 As Int32 = 2                                               ' 筛选表1-1

    Public Const GI_TABLE_FILITER_T5 As Int32 = 5                                               ' 筛选表1-1

    ' 评估方法
    Public Const GI_METHOD_COSTS As Int32 = 0                                             ' 指向EVA_METHOD_COSTS
    ''' <summary>
    ''' The method indexes 0, 1 and 2 follow the order of the three EVA_METHOD strings, so a list of
    ''' those strings built in that order is indexed directly by them.
    ''' </summary>
    Public Const GI_METHOD_RIGHTS As Int32 = 1                                            ' 指向EVA_METHOD_RIGHTS
    Public Const GI_METHOD_LOCALE As Int32 = 2                                            ' 指向EVA_METHOD_LOCALE
    Public Const EVA_METHOD_COSTS As String = "成本法"
    Public Const EVA_METHOD_RIGHTS As String = "权益法"
    Public Const EVA_METHOD_LOCALE As String = "现场勘察法"

    '支持评估法
    Public Const EVALUATE_MODE_COSTS As Int32 = 0                                         ' 成本法

    ''' <summary>
    ''' Evaluation modes are 0, 1, 2 and 4; 3 is not named.
    ''' </summary>
    Public Const EVALUATE_MODE_PROCEEDS As Int32 = 1                                      ' 收益法

    Public Const EVALUATE_MODE_MARCKETS As Int32 = 2                                      ' 市场法

    Public Const EVALUATE_MODE_SHANGBAO As Int32 = 4                                   ' 上报表

    Public Const FORM_TBL_SELECT_MUL As Int32 = 1
    Public Const FORM_TBL_SELECT_SINGLE As Int32 = 2
    Public Const FORM_TBL_SELECT_FROM_XLSTABLES As Int32 = 3
    Public Const FORM_TBL_SELECT_SHANGBAO As Int32 = 4

    '改进,按表格类型选表
    Public Const TABLE_TYPE_NONE As Int32 = 0
    Public Const TABLE_TYPE_ZC As Int32 = 1     ' 表示资产
    Public Const TABLE_TYPE_FZ As Int32 = 2     ' 表示负债
    Public Const TABLE_TYPE_QY As Int32 = 3     ' 表示权益

    '打开工程时的几种状态
    Public Const FRM_OPENPRJ_MODE_OPEN As Int32 = 0
    ''' <summary>
    ''' Open-project modes run 0 to 3, with 0 as plain open.
    ''' </summary>
    Public Const FRM_OPENPRJ_MODE_DEL As Int32 = 1
    Public Const FRM_OPENPRJ_MODE_MERGE As Int32 = 2
    Public Const FRM_OPENPRJ_MODE_NEW As Int32 = 3

    '操作系统
    Public Const OSVERSION_PLATFORM_WIN32NT As Int32 = 2
    ''' <summary>
    ''' 2 and 1 are the platform IDs that the Windows version API reports for NT-based systems and
    ''' for the older Win32 line.
    ''' </summary>
    Public Const OSVERSION_PLATFORM_WIN32WIN As Int32 = 1

    ' 表格是否已经有数据
    Public Const FLAG_TABLE_HAS_DATA As Int32 = 1
    '系统版本
    '演示版
    '正式版
    Public Const VERSION_DEMO As Int32 = 0
    ''' <summary>
    ''' Demo is 0 and release 1, and each has its caption below.
    ''' </summary>
    Public Const VERSION_REALSE As Int32 = 1
    '演示版标题
    '正式版标题
    Public Const SYS_CAPTION_DEMO As String = "资产评估系统（演示版）  "
    ''' <summary>
    ''' Both captions end in two spaces, so text appended directly after them stays separated.
    ''' </summary>
    Public Const SYS_CAPTION_REALSE As String = "资产评估系统  "

    '------- 时间设限 开始-----------
    '调试
    Public Const DEBUG_LORMETRA As Int32 = 1
    '提示信息
    Public Const USW_SYS_LIXINDEMO_AT_TERM As String = "该评估系统已经超过使用期限！无法继续使用！"
    '还是要指定时间
    '时间设置为
    Public Const SYS_LIXINDEMO_LINEDATE As String = "#2009-12-31#"
    '判断是否到期
    Public Const LIXINDEMO_AT_TERM As Int32 = 1
    '要写入注册表位置
    Public Const LIXINDEMO_AT_TERM_REGPATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\ProgramFiles\Control1\Windows"
    '名称
    '写入注册表中演示版是否到期
    Public Const LIXINDEMO_AT_TERM_REGITEM As String = "SystemAtTerm"
    '------- 时间设限 结束-----------

    '通用列定义
    Public Const DATALIST_COL_0 As Int32 = 0
    ''' <summary>
    ''' Column indexes 0 to 4, each equal to the number in its name.
    ''' </summary>
    Public Const DATALIST_COL_1 As Int32 = 1
    Public Const DATALIST_COL_2 As Int32 = 2
    Public Const DATALIST_COL_3 As Int32 = 3
    Public Const DATALIST_COL_4 As Int32 = 4

    '新会计制度报告样板
    '标准会计制度报告样板
    Public Const MODEL_DOC_WORD_BIAOZHUN As String = "标准会计制度_报告样板.doc"
    ''' <summary>
    ''' Each report file name is the matching MODEL_ string followed by _报告样板.doc; for example 新会计制度
    ''' gives 新会计制度_报告样板.doc, so renaming a model means renaming its file constant too.
    ''' </summary>
    Public Const MODEL_DOC_WORD_NEW As String = "新会计制度_报告样板.doc"
    Public Const MODEL_DOC_WORD_NEW2 As String = "新准则会计制度_报告样板.doc"
    Public Const MODEL_DOC_WORD_NEW3 As String = "新准则中评协格式_报告样板.doc"

    '工作底稿定义的时候，用到的参数
    Public Const PARAM_BTN_GZDG_EDT As Int32 = 0  '修改
    Public Const PARAM_BTN_GZDG_ADD As Int32 = 1  '新增
    Public Const PARAM_BTN_GZDG_ALL As Int32 = 2  '新增整张
End Module
