' Declares the controls, fixed strings and per-instance state of a table-structure designer form,
' and has no methods of its own. Menu and toolbar entries follow the C1Command pattern: each
' action is a C1Command, and separate C1CommandLink objects place a command in a menu (menu
' prefix) or on a toolbar (tb prefix). As a result, a menu link and a toolbar link bound to the
' same command run one handler. The private fields hold editing state such as undo, copy and paste
' positions, replace and print progress. They start at Visual Basic defaults (Nothing, 0, False)
' until code assigns them.
#Region "Import"
Imports System.Data
Imports System.Drawing
#End Region

Partial Public Class frmTableDsnMain
    Inherits System.Windows.Forms.Form

#Region "控件"

    ''' <summary>
    ''' WithEvents lets any method declared with Handles txtFormula.&lt;event&gt; receive this box's
    ''' events, and assigning a different control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents txtFormula As System.Windows.Forms.TextBox
    Friend WithEvents tb_Split6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tb_Split5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tb_Split4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tb_Split3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tb_Split2 As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' A C1Command has no place on screen until some C1CommandLink refers to it, and one command
    ''' can back several links, so changing its enabled state affects every link that uses it.
    ''' </summary>
    Friend WithEvents cmdFx As C1.Win.C1Command.C1Command
    Friend WithEvents tb_Split1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbFDInfo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbDelFld As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbNewFld As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ToolBar3 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tbTBInfo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbDowngrd As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbUpgrd As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbHideSub As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbShowSub As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbDelTbl As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandControl1 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents tbHelpInfo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbPaste As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbCopy As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbCut As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbUndo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbTEInfo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbPrintView As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbNewTbl As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ToolBar2 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tbFileOpen As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tbFileSave As C1.Win.C1Command.C1CommandLink
    Friend WithEvents pnlFX As System.Windows.Forms.Panel
    Friend WithEvents tbFileNew As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' A C1CommandDock hosts C1ToolBar instances docked along an edge of the form.
    ''' </summary>
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents menuHelp As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuAbout As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menu_Split11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAbout As C1.Win.C1Command.C1Command
    Friend WithEvents cmdHelpInfo As C1.Win.C1Command.C1Command
    Friend WithEvents menuHelpInfo As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' Each C1CommandMenu is itself a command whose links form a drop-down list; it shows only when
    ''' a link on a main menu or another menu refers to it.
    ''' </summary>
    Friend WithEvents cmdmnuHelp As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdOption As C1.Win.C1Command.C1Command
    Friend WithEvents menuOption As C1.Win.C1Command.C1CommandLink
    Friend WithEvents lblLeftNull As System.Windows.Forms.Label
    Friend WithEvents cmdmnuTools As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents menuTools As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuFDInfo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menu_Split10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdReplace As C1.Win.C1Command.C1Command
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents cmdFileNew As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFileOpen As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFileClose As C1.Win.C1Command.C1Command
    Friend WithEvents menuFileNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuDelFld As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuFileOpen As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuFileClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFileSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFileDel As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFileSaveAs As C1.Win.C1Command.C1Command
    Friend WithEvents menuFileSave As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuFileDel As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuFileSaveAs As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menu_Split1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmd_Split As C1.Win.C1Command.C1Command
    Friend WithEvents menu_Split2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdPageSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrintView As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents cmdTEInfo As C1.Win.C1Command.C1Command
    Friend WithEvents menuPageSet As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuPrintView As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuPrint As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menu_Split3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuTEInfo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menu_Split4 As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' Four fixed recent-file commands, cmdRecFile1 to cmdRecFile4, each with its own link; the
    ''' list length is set by these declarations, so a fifth entry needs another command and link
    ''' pair.
    ''' </summary>
    Friend WithEvents menuRecFile1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRecFile1 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRecFile2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRecFile3 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRecFile4 As C1.Win.C1Command.C1Command
    Friend WithEvents chdmenuRecFile As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuRecFile2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuRecFile3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuRecFile4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExit As C1.Win.C1Command.C1Command
    Friend WithEvents menu_Split5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuExit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdmnuFile As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents menuFile As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdmnuRecFile As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents menuEdit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdmnuEdit As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents menuUndo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUndo As C1.Win.C1Command.C1Command
    Friend WithEvents menu_Split6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCut As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCopy As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPaste As C1.Win.C1Command.C1Command
    Friend WithEvents menuCut As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuCopy As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuPaste As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFind As C1.Win.C1Command.C1Command
    Friend WithEvents menu_Split7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuFind As C1.Win.C1Command.C1CommandLink
    Friend WithEvents lbltblview As System.Windows.Forms.Label
    Friend WithEvents menuReplace As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuTable As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdmnuTable As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents menuNewTbl As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFDInfo As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelFld As C1.Win.C1Command.C1Command
    Friend WithEvents cmdNewFld As C1.Win.C1Command.C1Command
    Friend WithEvents cmdNewTbl As C1.Win.C1Command.C1Command
    Friend WithEvents menuNewFld As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDelTbl As C1.Win.C1Command.C1Command
    Friend WithEvents cmdmnuFields As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents menuDelTbl As C1.Win.C1Command.C1CommandLink
    ''' <summary>
    ''' btnFx and btnFxFor are plain Windows Forms buttons, not C1 commands, so their clicks arrive
    ''' through Button.Click and not through a C1Command's Click event.
    ''' </summary>
    Friend WithEvents btnFx As System.Windows.Forms.Button
    Friend WithEvents menu_Split As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowSub As C1.Win.C1Command.C1Command
    Friend WithEvents cmdHideSub As C1.Win.C1Command.C1Command
    Friend WithEvents menuShowSub As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuHideSub As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menu_Split8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUpgrd As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDowngrd As C1.Win.C1Command.C1Command
    Friend WithEvents menuUpgrd As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuDowngrd As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menu_Split9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdTBInfo As C1.Win.C1Command.C1Command
    Friend WithEvents btnFxFor As System.Windows.Forms.Button
    Friend WithEvents menuTBInfo As C1.Win.C1Command.C1CommandLink
    Friend WithEvents menuFields As C1.Win.C1Command.C1CommandLink
    Friend WithEvents tb_Split8 As C1.Win.C1Command.C1CommandLink

#End Region

#Region "私有常量"

    ''' <summary>
    ''' Column captions for the table list. The TB, FD and RE groups all begin with 序号 (serial
    ''' number), so a caption alone cannot tell which grid a column belongs to.
    ''' </summary>
    Private Const TB_COL_HEAD_NO As String = "序号"
    Private Const TB_COL_HEAD_ID As String = "表ID"
    Private Const TB_COL_HEAD_NAME As String = "表名称"
    Private Const TB_COL_HEAD_TYPE As String = "表类型"
    Private Const TB_COL_HEAD_DES As String = "表描述"

    Private Const FD_COL_HEAD_NO As String = "序号"
    Private Const FD_COL_HEAD_ID As String = "字段ID"
    Private Const FD_COL_HEAD_NAME As String = "字段名称"
    Private Const FD_COL_HEAD_TYPE As String = "字段类型"
    Private Const FD_COL_HEAD_DES As String = "字段描述"
    Private Const FD_COL_HEAD_ADD As String = "新字段"

    Private Const RE_COL_HEAD_NO As String = "序号"    '增加重算公式序列号

    ''' <summary>
    ''' The &amp; before U marks U as the keyboard access key in the menu text; the second constant
    ''' has no &amp;, so it offers no access key.
    ''' </summary>
    Private Const CMD_UNDO_TEXT As String = "撤消(&U)"
    Private Const CMD_CANNOT_UNDO_TEXT As String = "无法撤消"

    ''' <summary>
    ''' Message shown when the print preview fails to load its document, asking the user to check
    ''' that a printer is connected.
    ''' </summary>
    Private Const PRINT_PREVIEW_ERROR As String = "打印预览加载文档发生错误,请确认是否连接打印机"
    ''' <summary>
    ''' DATA_STYTLE_RIGHT and DATA_STYTLE_ERR are short ASCII tokens, unlike the Chinese captions
    ''' around them.
    ''' </summary>
    Private Const DATA_STYTLE_RIGHT As String = "Right"
    Private Const DATA_STYTLE_ERR As String = "Err"

    Private Const ROWS_FOCUS As String = "RowFocus"
    ''' <summary>
    ''' Caption 表结构管理工具, meaning table structure management tool.
    ''' </summary>
    Private Const FORM_TEXT As String = "表结构管理工具"


    ''' <summary>
    ''' Display names for three table kinds: summary table, detail table with limited rows, and
    ''' detail table with unlimited rows. The two detail names differ only inside full-width
    ''' parentheses, so text typed with ASCII parentheses will not equal them.
    ''' </summary>
    Private Const TABLAE_KIND_HZ As String = "汇总表"
    Private Const TABLAE_KIND_MXY As String = "明细表（有限行）"
    Private Const TABLAE_KIND_MXW As String = "明细表（无限行）"


    ''' <summary>
    ''' Row limits per view: the table list and the data view share 300, while the field view gets
    ''' 100. As Const values they are fixed at compile time.
    ''' </summary>
    Private Const TABLEVIEW_MAXROWS As Integer = 300
    Private Const FIELDSVIEW_MAXROWS As Integer = 100
    Private Const DATAVIEW_MAXROWS As Integer = 300


#End Region
#Region "工作模版"

    ''' <summary>
    ''' User prompts for a file that no longer exists, a template already deleted, and changed data,
    ''' where the last is phrased as a save-or-not question.
    ''' </summary>
    Private Const USW_FILE_NOT_EXISTED As String = "该文件已不存在，请确认文件或路径的正确性！"

    Private Const USW_TE_HAS_DELETED As String = "该模版已经被删除！"
    Private Const USR_IS_SAVE As String = "数据已经更改！是否保存？"

    '表格管理内互包括 ：表名、表ID、字段名、字段ID、表类型、不许为空、唯一、输入标志、备注、
    '　　　　　　　　　　　缺省值、数据类型、小数位数、输入源、代码、字典表名，关系合并

    Private Const USW_TBNM_IS_NULL As String = "表名称不能为空！或需要先输入表名称！"          '表名称不能为空
    Private Const USW_TBNM_IS_INVALID As String = "表名称中含有非法字符！"        '表名称中含有非法字符
    Private Const USW_TBNM_HAS_EXISTED As String = "表名称已经存在！请更改表名称！"     '该表名已经存在
    Private Const USW_TBNM_IS_TOO_LONG As String = "您复制的表名称已经过长！"      '请复制的表名称已经过长
    ''' <summary>
    ''' The field-name messages cover the same four cases as the table-name ones (empty, duplicate,
    ''' too long after copying, invalid characters). The invalid-character constant is named
    ''' USW_FDNM_IS_NOT_VALID here but USW_TBNM_IS_INVALID for tables.
    ''' </summary>
    Private Const USW_FDNM_IS_NULL As String = "字段名称不能为空！需要先输入字段名称！"         '字段名称不能为空
    Private Const USW_FDNM_HAS_EXISTED As String = "您输入的字段名称已经存在！请修改字段名称！" '该字段名已经存在
    Private Const USW_FDNM_IS_TOO_LONG As String = "您复制的字段名称已经过长！"   '请复制的字段名称已经过长
    Private Const USW_FDNM_IS_NOT_VALID As String = "字段名称中含有非法字符！"  '字段名称中含有非法字符

#End Region

#Region "字段类型与网格标识"

    ''' <summary>
    ''' Captions for the four field data types: integer, double precision, date and text.
    ''' </summary>
    Private Const FDTYPE_INT As String = "整数"
    Private Const FDTYPE_DBL As String = "双精度"
    Private Const FDTYPE_DATE As String = "日期"
    Private Const FDTYPE_STR As String = "文字"

    ''' <summary>
    ''' Distinct integer codes for the table, field and data grids, in the same order as the three
    ''' MAXROWS limits above.
    ''' </summary>
    Private Const FLEXGRID_TABLE As Integer = 1
    Private Const FLEXGRID_FIELD As Integer = 2
    Private Const FLEXGRID_DATA As Integer = 3

#End Region

#Region "全局变量"

    Private m_strTMPFileName As String '临时文件名称
    ''' <summary>
    ''' One clsUndo reference; assigning it replaces whatever it held before.
    ''' </summary>
    Private m_InputUndo As clsUndo          '上一次更改信息

    ''' <summary>
    ''' m_bGirdClear starts False.
    ''' </summary>
    Private m_bGirdClear As Boolean         '初始化标识

    ''' <summary>
    ''' m_iMaxFdNo and m_iMaxRENo both start at 0 before any number has been recorded.
    ''' </summary>
    Private m_iMaxFdNo As Integer      '最大字段序号

    ''' <summary>
    ''' m_CopyRow and m_CopyCol default to 0, which is also a valid row or column index, so on their
    ''' own they cannot show that nothing has been copied. m_PasteFlexName, which is Nothing until
    ''' set, names the grid involved.
    ''' </summary>
    Private m_CopyRow As Integer          '复制行索引
    ''' <summary>
    ''' m_bReplace and m_iReplace start as False and 0.
    ''' </summary>
    Private m_bReplace As Boolean
    Private m_iReplace As Integer
    ''' <summary>
    ''' Print position: an Integer page that starts at 0, and a String table key that stays Nothing
    ''' until assigned.
    ''' </summary>
    Private m_iCurrentPage As Integer
    Private m_CurrentPrintTBUID As String  '当前打印的表主键

    Private m_PasteFlexName As String   '当前粘贴的网格名
    ''' <summary>
    ''' m_bCellChange and m_bDbClick both start False.
    ''' </summary>
    Private m_bCellChange As Boolean    'flex单元格是否改变
    Private m_bDbClick As Boolean       '标志是否点击了双击事件

    ''' <summary>
    ''' Plain String that is Nothing until assigned; it is a separate value from the text held by
    ''' txtFormula.
    ''' </summary>
    Private m_strFormula As String

    ''' <summary>
    ''' These flags are Integer rather than Boolean, so when tested with CBool or in an If, any
    ''' nonzero value counts as True, not only 1.
    ''' </summary>
    Private m_intREIsCalcNull As Integer   '重算项是否允许重算为空值
    Private m_intROIsAllowEdit As Integer  '只读项是否能够修改
    Private m_CopyCol As Integer          '复制列索引

    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until ReDim or assignment; calling UBound
    ''' or Length on it before then throws.
    ''' </summary>
    Private m_arrFDUID() As String       '字段信息对象数组

    Private m_iMaxRENo As Integer      '最大重算序号

    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Private m_blnIsNewREFormula As Boolean  '是否新重算公式标志

    ''' <summary>
    ''' Nothing until assigned; it is shared by every method of the form that reads or replaces it.
    ''' </summary>
    Private m_dtTmpTable As DataTable       '临时公共数据表

    ''' <summary>
    ''' Container for components created with the form, so they can be disposed together with it; it
    ''' is Nothing until initialized.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

End Class
