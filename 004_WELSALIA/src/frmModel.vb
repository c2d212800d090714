Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports System.IO
''' <summary>
''' The form works on the DataSet given to its second constructor; the parameterless one leaves
''' m_dsDoc empty and m_guidCondition unset, while frmDoc_Load reads TemplateInf row 0 at once, so
''' only the DataSet constructor prepares what loading needs.
''' </summary>
Public Class frmModel

    ''' <summary>
    ''' Sets the heading and builds the controls only; no Word instance is started and no DataSet is
    ''' attached here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.HeadName = "报告模板编辑"

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps the caller's DataSet (every edit lands in it, not in a copy) and takes TEUID from
    ''' TemplateInf row 0 as m_guidCondition, the key that filters every list and is stamped on
    ''' every new template and variable row.
    ''' </summary>
    Public Sub New(ByVal dsDoc As DataSet)
        MyBase.New()

        Me.HeadName = "模板编辑"

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '将当前文档DataSet赋值
        Me.m_dsDoc = dsDoc
        ' CType to Guid throws if TemplateInf has no row or TEUID is DBNull, so the caller must
        ' pass a DataSet with a filled TemplateInf row.
        Me.m_guidCondition = CType(m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID"), System.Guid)

        ' Starts the one hidden Word instance used for importing and report generation; the Closed
        ' handler quits it.
        OpenWordApp()
    End Sub

#Region " 变量定义 "
    '常量－－－－菜单处理
    Private Const BTN_ADD = 1
    ''' <summary>
    ''' IDs 1 to 12 name the menu buttons and tabs; frmDoc_Button_Click dispatches on them and
    ''' DataInit reuses BTN_DOC, BTN_TEMPLATE and BTN_VARIABLE to choose the view, so the values
    ''' must stay distinct.
    ''' </summary>
    Private Const BTN_DEL = 2
    Private Const BTN_EDIT = 3
    Private Const BTN_DOC = 4
    Private Const BTN_TEMPLATE = 5
    Private Const BTN_VARIABLE = 6
    Private Const BTN_BRUSH = 7
    Private Const BTN_BACKUP = 8
    Private Const BTN_INPUT = 9
    Private Const BTN_OUTPUT = 10
    Private Const BTN_FOLDER_REPORT = 11
    Private Const BTN_MODEL = 12

    '常量－－－－删除时用到
    Private Const DEL_NUM = 0

    '常量－－－－输入时添加新行中的列的序号
    Private Const ADD_VAR_NAME = 2
    ''' <summary>
    ''' These are grid column numbers that CellChanged compares with e.Col in the variable view, so
    ''' they must match the positions DataInit gives the columns there: 2 name, 3 formula, 4
    ''' description, 5 PRJTEMID.
    ''' </summary>
    Private Const ADD_VAR_FORMULA = 3
    Private Const ADD_VAR_DESCRIBE = 4
    Private Const ADD_VAR_PRJTEMID = 5

    ''' <summary>
    ''' Template-view column numbers for CellChanged, matching the DataInit layout of name in 2,
    ''' date in 3, description in 4 and the template set ID in 5.
    ''' </summary>
    Private Const ADD_TEM_NAME = 2
    Private Const ADD_TEM_DATE = 3
    Private Const ADD_TEM_DESCRIBE = 4
    Private Const ADD_TEM_PRJTEMID = 5

    Private Const ADD_DOC_TEMID = 2
    Private Const ADD_DOC_NAME = 3
    Private Const ADD_DOC_DATE = 4
    Private Const ADD_DOC_DESCRIBE = 5

    '常量－－－--------------------------数据处理用到的宏定义
    '字段名
    Private Const FD_ROWNUM = "序号"
    ''' <summary>
    ''' Column captions handed to basFlexGird.SetColData when DataInit lays out the grid.
    ''' </summary>
    Private Const FD_UID = "ID"
    Private Const FD_NAME_DOC = "报告名称"
    Private Const FD_NAME_TEM = "模板名称"
    Private Const FD_NAME_VAR = "变量名称"
    Private Const FD_DATE_DOC = "生成日期"
    Private Const FD_DATE_TEM = "模板日期"
    Private Const FD_DATA_VAR = "数据来源"
    Private Const FD_DESCRIBE = "说明"
    Private Const FD_CHECK = "选择"
    '字段号
    Private Const FD_ROWNO = 0
    ''' <summary>
    ''' Column 1 holds each row's GUID key, which every handler passes to Rows.Find to reach the
    ''' DataSet row behind a grid row.
    ''' </summary>
    Private Const FD_UIDNO = 1
    '报告
    Private Const FD_DOC_NAME = 2
    Private Const FD_DOC_TEMNAME = 3
    Private Const FD_DOC_DATE = 4
    Private Const FD_DOC_DESCRIBE = 5
    '模板
    Private Const FD_TEM_NAME = 2
    Private Const FD_TEM_DATE = 3
    Private Const FD_TEM_DESCRIBE = 4
    Private Const FD_TEM_PRJTEMID = 5
    '变量
    Private Const FD_VAR_NAME = 2
    Private Const FD_VAR_DATA = 3
    Private Const FD_VAR_DESCRIBE = 4
    Private Const FD_VAR_PRJTEMID = 5
    'Messengebox信息
    Private Const MESSENGE_TITLE_ERROR = "错误"
    Private Const MESSENGE_TITLE_CULE = "提示"
    '公式转换的错误定义
    Public Const FORMULAR_ERR_DEFINE = -8   '变量定义错误
    ''' <summary>
    ''' Codes returned by ChangeFormulaToDB; callers only test the result for 0, so any of these
    ''' makes the formula rejected.
    ''' </summary>
    Public Const FORMULAR_ERR_NOTB = -1     '表不存在
    Public Const FORMULAR_ERR_NOFD = -2     '字段不存在
    Public Const FORMULAR_ERR_NOROW = -3    '行不存在
    Public Const FORMULAR_ERR_TREE = -4     '无法处理公式
    Public Const FORMULAR_ERR_MUSTHZ = -6   '公式必须以汉字开头

    'cell格式样式，NotData为数据不存在时的背景色
    Private Const CELL_STYLE_NORMAL = "Normal"
    ''' <summary>
    ''' FormInit registers NotData as a grey, left-aligned style; DataInit and the generate button
    ''' switch a report row between it and Normal to show whether the report file has been made.
    ''' </summary>
    Private Const CELL_STYLE_NOTDATA = "NotData"

    'Word有关定义
    Private Const WORD_DOCUMENT = "ThisDocument"          '用于判断宏所在第一个VBComponent的名称
    Private Const WORD_MACRO_SECURITY = 2                 '宏的安全设置，低安全
    ''' <summary>
    ''' SetWordMacro writes this value into Word's AccessVBOM registry setting so that AddValue can
    ''' reach the document's VBA project.
    ''' </summary>
    Private Const WORD_VBPROJECT_SECURITY = 1                 '对VBOject的访问

    'word中的模板名称
    Private Const TMPNORMAL = "Normal.dot"

    '消息框常量
    Private Const MSGTITLE_ZCPG = "资产评估系统"
#End Region

#Region " 变量定义 "

    '定义cfgDoc列宽
    Private m_AttitWidth As Integer
    '打开文档的DataSet
    Private m_dsDoc As New DataSet
    Private m_dsAddTable As New DataSet     '为添加行专用、
    ''' <summary>
    ''' Report folder, derived from the project file name by the generate branch of ButtonClick and
    ''' again by AcessReportOutput.
    ''' </summary>
    Private strDocSavePath As String        '生成报告的存放路径
    ''' <summary>
    ''' Starts as the Tem folder under the document path; frmDoc_Load appends the template set name
    ''' once, and every template file path is this folder combined with the name shown in the grid.
    ''' </summary>
    Private m_strTemSavePath As String = _
        IO.Path.Combine(G_RegInfo.strDocumentPath, "Tem")   '模板路径
    ''' <summary>
    ''' Gate for CellChanged: DataInit clears it while it fills the grid so that loading cells is
    ''' not written back into the DataSet, and sets it again when done.
    ''' </summary>
    Private m_blnCell As Boolean = False

    '-------------------------------文档管理变量--
    Dim blnGetData As Boolean = False     '是否取数据成功
    '********************************************
    Private blnAddDoc As Boolean                    '是否添加报告
    ''' <summary>
    ''' Set by WriteDataToDocument when a field with a colon at position 10 is not an opening
    ''' TableStart: field or a second one arrives while a region is open.
    ''' </summary>
    Private blnTblError As Boolean = False          '是否存在TableStart标识未闭合

    ''' <summary>
    ''' Name of the table the grid currently shows; DataInit sets it and ButtonClick, CellChanged
    ''' and the double-click handler all branch on it.
    ''' </summary>
    Private strTableName As String                 '全局变量
    ''' <summary>
    ''' Filled by AnalysisFormula, one entry per variable whose value it takes from project data or
    ''' literal text; intVarCount is the next free index.
    ''' </summary>
    Private strVarValue() As Object                '变量值
    Private intVarCount As Integer               '记录变量个数
    ''' <summary>
    ''' Formula converted to the stored UID form by ChangeFormulaToDB; CellChanged writes this
    ''' field, not the cell text, into VARFomula, so it must be set before the formula column of a
    ''' grid row is written.
    ''' </summary>
    Dim strFormulaDB As String                    '公式

    '用于宏处理
    Dim strTableVar() As Object              '用于判断是否属于TableStart:区域的变量
    Dim strVar() As String                 '记录所有变量
    ''' <summary>
    ''' Besides counting entries in strVar, this field is reused by the delete branches as the
    ''' grid's row count while renumbering rows.
    ''' </summary>
    Dim intCount As Integer                     '记录添加了多少变量
    Dim Result As DialogResult
    ''' <summary>
    ''' TEUID of the template set being edited, set once in the DataSet constructor.
    ''' </summary>
    Dim m_guidCondition As System.Guid
    '变量----------------------------word文档
    Private strPath As String                   '当前模板存放的路径
    Private strTemClip As String                '当前处理的模板名字
    ''' <summary>
    ''' One hidden Word instance for the form's life; a failing COM call leads the handlers to
    ''' replace it with a new one, and the Closed handler quits it.
    ''' </summary>
    Private m_ObjWordApp As Word.Application
    ''' <summary>
    ''' Document kept open between CreateNewDoc and AddValue; OpenWordFile reuses it when asked for
    ''' the same full path.
    ''' </summary>
    Private m_ObjWordDocument As Word.Document
    Private m_strTemplatesPath As String
    ''' <summary>
    ''' Full paths of template files added this session; closing without saving deletes these files
    ''' so that no unsaved template stays on disk.
    ''' </summary>
    Private strModel As New Collections.ArrayList '保存所有模板文件
    ''' <summary>
    ''' Full paths of template files deleted in the grid; the files themselves are only removed when
    ''' the user chooses to save on closing.
    ''' </summary>
    Private strDelModel As New Collections.ArrayList '保存所有删除的模板的文件

#End Region

#Region " 窗体及子程序 "

    ''' <summary>
    ''' Word stays invisible because templates and reports are opened here only to be copied into or
    ''' filled in.
    ''' </summary>
    Private Sub OpenWordApp()
        '打开一个Word前先创建
        m_ObjWordApp = CreateWordApp()
        m_ObjWordApp.Visible = False
    End Sub

    ''' <summary>
    ''' Each call starts a new Word instance; forcing automation security to disabled keeps any
    ''' macro in a template or imported document from running when it is opened.
    ''' </summary>
    Private Function CreateWordApp() As Word.Application
        '自动化打开的文档中不运行宏
        Dim app As Word.Application = New Word.ApplicationClass()
        app.AutomationSecurity = Microsoft.Office.Core.MsoAutomationSecurity.msoAutomationSecurityForceDisable
        Return app
    End Function

    ''' <summary>
    ''' Adds the menu buttons shared by all views and the template and variable tabs, and registers
    ''' the NotData cell style used for reports not generated yet.
    ''' </summary>
    Private Sub FormInit()
        Me.AddMenuBtn("添加", True, BTN_ADD)
        Me.AddMenuBtn("删除", True, BTN_DEL)
        Me.AddMenuBtn("系统模板恢复", True, BTN_BACKUP)
        Me.AddMenuBtn("编辑", False, BTN_EDIT)

        Me.AddTabBtn("模板", BTN_TEMPLATE)
        Me.AddTabBtn("变量", BTN_VARIABLE)

        '增加cell样式
        With Me.cfgDoc_Temp_Var.Styles.Add(CELL_STYLE_NOTDATA)
            .ForeColor = Color.Gray
            .TextAlign = TextAlignEnum.LeftCenter
        End With
        With Me.cfgDoc_Temp_Var.Styles.Add("TblNameCol")
            .TextAlign = TextAlignEnum.LeftCenter
        End With

    End Sub

    ''' <summary>
    ''' Applies the style to columns 1 through Count - 2, leaving out column 0 and the last column;
    ''' with the 7 report columns this styles columns 1 to 5 and leaves the tick box in 6 as it is.
    ''' </summary>
    Private Sub SetRowStyle(ByVal intRow As Integer, ByVal strStyle As String)
        Dim i As Integer
        Dim cs As C1.Win.C1FlexGrid.CellStyle
        cs = Me.cfgDoc_Temp_Var.Styles(strStyle)
        For i = 1 To Me.cfgDoc_Temp_Var.Cols.Count - 2
            Me.cfgDoc_Temp_Var.SetCellStyle(intRow, i, cs)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for one view: it shows or hides the menu buttons, sets strTableName, lays
    ''' out the columns with widths as percentages of the form width, and fills one row per DataSet
    ''' row of this template set. Grid row 0 is the header, so the grid gets Count + 1 rows and
    ''' filling starts at row 1.
    ''' </summary>
    Private Sub DataInit(ByVal intClick As Integer)
        '将原始的生成任务单时的数据显示
        Dim drs() As DataRow
        Dim strCopy As String
        Dim dvws As DataView
        Dim drv As DataRowView
        ' Next grid row to fill and the row number written into column 0; it starts at 1 because
        ' row 0 is the header.
        Dim cntRows As Integer = 1    '记录行数

        Dim m_dsCheck As New ArrayList    '用于对删除数据进行初步的处理
        ' Cleared first so that none of the cell writes below reach CellChanged and the DataSet.
        m_blnCell = False

        Dim strFilter As String
        Dim rowIndex, colIndex As Integer
        Dim strExp As String


        Select Case intClick

            ' The report view needs an open project, because report names use the project's
            ' subject number and reports are stored per project; without one nothing in the grid
            ' changes.
            Case BTN_DOC
                If G_ProjectFileName <> "" Then
                    SetActiveTab(BTN_DOC, True)
                    SetActiveTab(BTN_TEMPLATE, False)
                    SetActiveTab(BTN_VARIABLE, False)
                    SetBtnVisible(BTN_EDIT, True)
                    SetBtnVisible(BTN_DEL, False)
                    SetBtnVisible(BTN_INPUT, False)
                    SetBtnVisible(BTN_BACKUP, False)

                    AddMenuBtn("生成评估报告", True, BTN_ADD)
                    AddMenuBtn("导出评估报告", True, BTN_OUTPUT)
                    AddMenuBtn("评估报告文件夹", True, BTN_FOLDER_REPORT)
                    AddMenuBtn("模板文件夹", True, BTN_MODEL)

                    strTableName = "DOC_DocManager"

                    ' Widths are percentages of the form width, e.g. a form 1000 pixels wide gives
                    ' the report name column 250 pixels; the report view's percentages add up to
                    ' 98.
                    m_AttitWidth = Me.Width          '定义flexgrid列宽
                    m_blnCell = False

                    basFlexGird.Initialize(cfgDoc_Temp_Var, 1, 7, 1, 1, 30, 0)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, 0, FD_ROWNUM, CInt(m_AttitWidth * 5 / 100), HIDTypeEnum.HID_NUMBER, "", "", False, True, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, 1, FD_UID, 0, HIDTypeEnum.HID_STRING, "", "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, 2, FD_NAME_DOC, CInt(m_AttitWidth * 25 / 100), HIDTypeEnum.HID_STRING, True, "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, 3, FD_NAME_TEM, CInt(m_AttitWidth * 15 / 100), HIDTypeEnum.HID_STRING, "", "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, 4, FD_DATE_DOC, CInt(m_AttitWidth * 10 / 100), HIDTypeEnum.HID_DATE, "", "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, 5, FD_DESCRIBE, CInt(m_AttitWidth * 35 / 100), HIDTypeEnum.HID_STRING_MUTI, "", "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, 6, FD_CHECK, CInt(m_AttitWidth * 8 / 100), HIDTypeEnum.HID_BOOL, "", "", False, False, False)

                    Me.cfgDoc_Temp_Var.Cols(0).AllowEditing = False
                    Me.cfgDoc_Temp_Var.Cols(0).TextAlign = TextAlignEnum.CenterCenter
                    Me.cfgDoc_Temp_Var.Cols(1).AllowEditing = False
                    Me.cfgDoc_Temp_Var.Cols(2).AllowEditing = False
                    Me.cfgDoc_Temp_Var.Cols(3).AllowEditing = False
                    Me.cfgDoc_Temp_Var.Cols(4).AllowEditing = False
                    Me.cfgDoc_Temp_Var.Cols(5).AllowEditing = True
                    Me.cfgDoc_Temp_Var.Cols(6).AllowEditing = True


                    ' Only templates of this template set are listed; the TEUID Guid is turned
                    ' into text to compare with PRJTEMNoID.
                    strFilter = "PRJTEMNoID='" & m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID").ToString & "'"
                    dvws = New DataView(m_dsDoc.Tables("TEM_TemManager"))
                    dvws.RowFilter = strFilter
                    ' One grid row per template, not per report: each template has one report
                    ' slot, filled or not.
                    Me.cfgDoc_Temp_Var.Rows.Count = dvws.Count + 1
                    For Each drv In dvws
                        Me.cfgDoc_Temp_Var(cntRows, 0) = cntRows
                        ' A report belongs to a template through DOC_TEMRowNo equal to the
                        ' template's TEMRowID; only the first match is shown.
                        strExp = String.Format("{0} = '{1}'", "DOC_TEMRowNo", drv("TEMRowID").ToString)
                        drs = m_dsDoc.Tables("DOC_DocManager").Select(strExp)

                        ' The project's subject number, trimmed, used to propose a name for a
                        ' report that does not exist yet.
                        strCopy = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectNo"), ""))
                        ' A found report puts its DOCRowID in column 1; a missing one leaves
                        ' column 1 as Nothing, which CellChanged and the generate button treat as
                        ' a report row still to be created.
                        If drs.Length > 0 Then     '如文档存在
                            Me.cfgDoc_Temp_Var(cntRows, 1) = drs(0)("DOCRowID")
                            ' DOCName holds the report name as listed when the row was made,
                            ' "<PISubjectNo>_评估报告_<template>", e.g. "X01_评估报告_A.doc".
                            Me.cfgDoc_Temp_Var(cntRows, 2) = RTrim(drs(0)("DOCName"))
                            Me.cfgDoc_Temp_Var(cntRows, 3) = drv("TEMName")
                            Me.cfgDoc_Temp_Var(cntRows, 4) = RTrim(CString(drs(0)("DOCDate"), ""))
                            Me.cfgDoc_Temp_Var(cntRows, 5) = RTrim(CString(drs(0)("DOCDescribe"), ""))
                            SetRowStyle(cntRows, CELL_STYLE_NORMAL)
                        Else
                            ' The proposed name is the subject number, the fixed middle part and
                            ' the template name; it is only saved when the report is first
                            ' generated.
                            Me.cfgDoc_Temp_Var.SetData(cntRows, 1, Nothing)   '如果未生成文档
                            Me.cfgDoc_Temp_Var.SetData(cntRows, 2, strCopy & "_评估报告_" & drv("TEMName"))
                            Me.cfgDoc_Temp_Var(cntRows, 3) = drv("TEMName")
                            Me.cfgDoc_Temp_Var(cntRows, 4) = ""
                            Me.cfgDoc_Temp_Var(cntRows, 5) = ""
                            Me.cfgDoc_Temp_Var(cntRows, 6) = False
                            SetRowStyle(cntRows, CELL_STYLE_NOTDATA)

                            Me.cfgDoc_Temp_Var.Cols(6).AllowEditing = True
                        End If

                        cntRows = cntRows + 1
                    Next

                    ' ListBox selection lets the user pick whole rows, the way the handlers read
                    ' one row at a time.
                    Me.cfgDoc_Temp_Var.SelectionMode = SelectionModeEnum.ListBox
                    m_blnCell = True
                End If

            ' In the template view only the description column can be edited in place; names and
            ' dates change through the add and edit buttons.
            Case BTN_TEMPLATE      '如果是模板
                SetActiveTab(BTN_DOC, False)
                SetActiveTab(BTN_TEMPLATE, True)
                SetActiveTab(BTN_VARIABLE, False)

                SetBtnVisible(BTN_EDIT, True)
                SetBtnVisible(BTN_DEL, True)
                SetBtnVisible(BTN_BACKUP, True)
                ReNameMenuBtn("新建", BTN_ADD)


                strTableName = "TEM_TemManager"           '存放变量名

                m_AttitWidth = Me.Width          '定义flexgrid列宽
                m_blnCell = False
                ' Six columns: row number, hidden ID, name, date, description and the hidden
                ' template set ID; widths add up to 99 percent.
                basFlexGird.Initialize(cfgDoc_Temp_Var, 1, 6, 1, 1, 30, 0)

                '设置列头
                basFlexGird.SetColData(cfgDoc_Temp_Var, 0, FD_ROWNUM, CInt(m_AttitWidth * 5 / 100), HIDTypeEnum.HID_NUMBER, "", "", False, False, True)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 1, FD_UID, 0, HIDTypeEnum.HID_STRING, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 2, FD_NAME_TEM, CInt(m_AttitWidth * 25 / 100), HIDTypeEnum.HID_STRING, True, "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 3, FD_DATE_TEM, CInt(m_AttitWidth * 15 / 100), HIDTypeEnum.HID_DATE, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 4, FD_DESCRIBE, CInt(m_AttitWidth * 54 / 100), HIDTypeEnum.HID_STRING_MUTI, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 5, "PRJTEMID", 0, HIDTypeEnum.HID_STRING, "", "", False, False, False)
                Me.cfgDoc_Temp_Var.Cols(0).AllowEditing = False
                Me.cfgDoc_Temp_Var.Cols(0).TextAlign = TextAlignEnum.CenterCenter
                Me.cfgDoc_Temp_Var.Cols(1).AllowEditing = False
                Me.cfgDoc_Temp_Var.Cols(2).AllowEditing = False
                Me.cfgDoc_Temp_Var.Cols(3).AllowEditing = False

                Me.cfgDoc_Temp_Var.Cols(4).AllowEditing = True
                Me.cfgDoc_Temp_Var.Cols(5).AllowEditing = False

                ' Filters TEM_TemManager by the template set, as in the report view, so both views
                ' list the same templates.
                strFilter = "PRJTEMNoID='" & m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID").ToString & "'"
                dvws = New DataView(m_dsDoc.Tables("TEM_TemManager"))
                dvws.RowFilter = strFilter
                Me.cfgDoc_Temp_Var.Rows.Count = dvws.Count + 1
                For Each drv In dvws
                    Me.cfgDoc_Temp_Var(cntRows, 0) = cntRows
                    Me.cfgDoc_Temp_Var(cntRows, 1) = drv("TEMRowID")
                    Me.cfgDoc_Temp_Var(cntRows, 2) = RTrim(drv("TEMName"))
                    Me.cfgDoc_Temp_Var(cntRows, 3) = RTrim(CString(drv("TEMDate"), ""))
                    Me.cfgDoc_Temp_Var(cntRows, 4) = RTrim(CString(drv("TEMDescribe"), ""))
                    Me.cfgDoc_Temp_Var(cntRows, 5) = RTrim(CString(drv("PRJTEMNoID"), ""))
                    cntRows = cntRows + 1
                Next
                Me.cfgDoc_Temp_Var.SelectionMode = SelectionModeEnum.ListBox
                m_blnCell = True
            ' The variable view lists this set's variables sorted by name, with the hidden column
            ' 6 holding VARRowState; an empty state marks a user variable, which the delete and
            ' edit paths check.
            Case BTN_VARIABLE
                SetActiveTab(BTN_DOC, False)
                SetActiveTab(BTN_TEMPLATE, False)
                SetActiveTab(BTN_VARIABLE, True)
                SetBtnVisible(BTN_EDIT, True)
                SetBtnVisible(BTN_DEL, True)
                SetBtnVisible(BTN_INPUT, False)
                SetBtnVisible(BTN_BACKUP, False)
                ReNameMenuBtn("添加", BTN_ADD)

                strTableName = "VAR_VarManager"           '存放变量名
                m_AttitWidth = Me.Width          '定义flexgrid列宽

                basFlexGird.Initialize(cfgDoc_Temp_Var, 1, 7, 1, 1, 30, 0)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 0, FD_ROWNUM, CInt(m_AttitWidth * 5 / 100), HIDTypeEnum.HID_NUMBER, "", "", False, False, True)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 1, FD_UID, 0, HIDTypeEnum.HID_STRING, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 2, FD_NAME_VAR, CInt(m_AttitWidth * 20 / 100), HIDTypeEnum.HID_STRING, True, "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 3, FD_DATA_VAR, CInt(m_AttitWidth * 20 / 100), HIDTypeEnum.HID_STRING, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 4, FD_DESCRIBE, CInt(m_AttitWidth * 54 / 100), HIDTypeEnum.HID_STRING_MUTI, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 5, "PRJTEMID", 0, HIDTypeEnum.HID_STRING, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 6, "ROWSTATE", 0, HIDTypeEnum.HID_STRING, "", "", False, False, False)

                Me.cfgDoc_Temp_Var.Cols(0).AllowEditing = False
                Me.cfgDoc_Temp_Var.Cols(0).TextAlign = TextAlignEnum.CenterCenter
                Me.cfgDoc_Temp_Var.Cols(1).AllowEditing = False
                Me.cfgDoc_Temp_Var.Cols(2).AllowEditing = False
                Me.cfgDoc_Temp_Var.Cols(3).AllowEditing = False

                Me.cfgDoc_Temp_Var.Cols(4).AllowEditing = True

                strFilter = "PRJTEMNoID='" & m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID").ToString & "'"
                dvws = New DataView(m_dsDoc.Tables("VAR_VarManager"))
                dvws.RowFilter = strFilter
                ' Sorting by VARName means the grid order no longer follows the DataSet, so each
                ' row is tied to its data only by the ID in column 1.
                dvws.Sort = "VARName ASC"
                Me.cfgDoc_Temp_Var.Rows.Count = dvws.Count + 1
                For Each drv In dvws
                    Me.cfgDoc_Temp_Var(cntRows, 0) = cntRows
                    Me.cfgDoc_Temp_Var(cntRows, 1) = drv("VARRowNoID")
                    Me.cfgDoc_Temp_Var(cntRows, 2) = RTrim(CString(drv("VARName"), ""))
                    ' A user variable has no VARRowState and its VARFomula holds the stored UID
                    ' form, which is converted back for display.
                    If CString(drv("VARRowState"), "") = "" Then
                        Me.cfgDoc_Temp_Var(cntRows, 3) = RTrim(CString(drv("VARFomula"), ""))
                        ' The cell is passed ByRef, so VB writes the converted text back into the
                        ' cell after the call; with m_blnCell still False that write does not
                        ' touch the DataSet, which keeps the UID form.
                        Me.ChangeFormulaToShow(Me.cfgDoc_Temp_Var(cntRows, 3))
                    Else
                        ' A system variable's VARFomula is the name of a source column, shown with
                        ' a leading equals sign.
                        Me.cfgDoc_Temp_Var(cntRows, 3) = "=" & RTrim(CString(drv("VARFomula"), ""))
                    End If
                    Me.cfgDoc_Temp_Var(cntRows, 4) = RTrim(CString(drv("TEMDescribe"), ""))
                    Me.cfgDoc_Temp_Var(cntRows, 5) = RTrim(CString(drv("PRJTEMNoID"), ""))
                    Me.cfgDoc_Temp_Var(cntRows, 6) = RTrim(CString(drv("VARRowState"), ""))

                    cntRows = cntRows + 1
                Next
                Me.cfgDoc_Temp_Var.SelectionMode = SelectionModeEnum.ListBox
        End Select
        ' Set after every case, including a report view skipped for lack of a project, so later
        ' user edits reach CellChanged.
        m_blnCell = True
    End Sub

    ''' <summary>
    ''' Seeds the system variables once per template set, fixes the template folder, builds the
    ''' menus and opens the first view: templates when a project is open, variables otherwise.
    ''' </summary>
    Private Sub frmDoc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim existGivenRow As Boolean
        Dim dt As DataTable = New DataTable

        '将projectInf里所有列都变成“变量”
        Dim var_tableNames As String() = {"XMBH", "XMMC", "ZCZYDW", "WTF", "PGXMFZR", _
                                        "QZZCZCPGS", "PGJZR", "PGFF", "PGJG", "FDDBR"}
        Dim var_firmNames As String() = {"QYMC", "QYDZ", "FRDB", "QYDH", "ZYFXMFZR", "QYXZ", _
                                        "SSHY", "SJZGBM", "LXR", "JYFW", "QYSSHYJJ", "QSNJJ", _
                                        "ZCTSX", "ZDWTJS", "PGMD", "PGFW", "BZ"}
        Dim var_judNames As String() = {"TBRY", "PGRY"}
        Dim chinese_firmNames As String() = {"企业名称", "企业地址", "法人代表", "企业电话", "资产占有方项目负责人", _
                                            "企业性质", "所属行业", "上级主管部门", "联系人", "经营范围", _
                                            "企业所属行业简介", "前三年经营状况简介", "本次评估涉及的资产特殊性", _
                                            "重大问题揭示", "评估目的", "评估范围", "备注"}
        Dim chinese_judNames As String() = {"填表人员", "评估人员"}
        Dim chinese_tableNames As String() = {"项目编号", "项目名称", "资产占有单位", "委托方", "评估项目负责人", _
                                              "签字注册资产评估师", "评估基准日", "评估方法", "评估机构", "法定代表人"}

        Dim strVarFilter As String

        'To determine whether the current project has variable defination ever:
        strVarFilter = String.Format("{0} = '{1}' And {2} Not Is null", "PRJTEMNoID", m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID"), "VARRowState")
        ' When the set is already seeded this whole block, including the save, is passed over.
        If m_dsDoc.Tables("VAR_VarManager").Select(strVarFilter).Length = 0 Then
            ' Without an open project no variables are added, but the table is still saved and
            ' accepted below.
            If G_ProjectFileName <> "" Then

                Dim index As Integer = 0 'use for name, chinese name
                Dim col_index As Integer
                Dim curRow As DataRow

                '1.将INF_ProjectInf表中的所有列转化为变量,并添加到Var表中：
                For col_index = 0 To G_DataSet.Tables("INF_ProjectInf").Columns.Count - 1

                    Dim columnName As String = G_DataSet.Tables("INF_ProjectInf").Columns(col_index).ColumnName
                    ' Key, lock and password columns of the project table never become variables.
                    If columnName = "PIUID" Then
                        Continue For
                    ElseIf columnName = "PISubjectLock" Then
                        Continue For
                    ElseIf columnName = "PIPassword" Then
                        Continue For
                    ElseIf index > UBound(var_tableNames) Then
                        Exit For
                    Else
                        ' The name arrays are positional, and index advances only for kept
                        ' columns; kept columns past the 10 names get no variable.
                        curRow = Me.m_dsDoc.Tables("VAR_VarManager").NewRow
                        ' Each system variable stores the source column name as its formula and a
                        ' Chinese label as description; VARRowState 1 makes AnalysisFormula and
                        ' GetFormulaData read the value from INF_ProjectInf row 0.
                        curRow("VARRowNoID") = System.Guid.NewGuid()
                        curRow("VARName") = "T0_" + var_tableNames(index)
                        curRow("VARFomula") = G_DataSet.Tables("INF_ProjectInf").Columns(col_index).ColumnName
                        curRow("TEMDescribe") = chinese_tableNames(index)
                        curRow("VARRowState") = 1
                        curRow("PRJTEMNoID") = m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID")
                        m_dsDoc.Tables("VAR_VarManager").Rows.Add(curRow)

                        index = index + 1
                    End If
                Next

                '2.将INF_AssetFirmInf表中的所有列转化为变量,并添加到Var表中：
                index = 0 'Initialize for other table
                ' The last column of INF_AssetFirmInf is left out (Count - 2); the first 17
                ' columns besides PIUID get the 17 names, the columns past them no variable.
                Dim lastIndex As Integer = G_DataSet.Tables("INF_AssetFirmInf").Columns.Count - 2
                For col_index = 0 To lastIndex
                    If G_DataSet.Tables("INF_AssetFirmInf").Columns(col_index).ColumnName = "PIUID" Then
                        Continue For
                    ElseIf index > UBound(var_firmNames) Then
                        Exit For
                    End If

                    curRow = Me.m_dsDoc.Tables("VAR_VarManager").NewRow
                    curRow("VARRowNoID") = System.Guid.NewGuid()
                    curRow("VARName") = "T0_" + var_firmNames(index)
                    curRow("VARFomula") = G_DataSet.Tables("INF_AssetFirmInf").Columns(col_index).ColumnName
                    curRow("TEMDescribe") = chinese_firmNames(index)
                    ' State 2 makes the value come from INF_AssetFirmInf row 0.
                    curRow("VARRowState") = 2
                    curRow("PRJTEMNoID") = m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID")
                    m_dsDoc.Tables("VAR_VarManager").Rows.Add(curRow)

                    index = index + 1
                Next

                '3.将INF_EvaluateInf表中的所有列转化为变量,并添加到Var表中：
                index = 0 'Initialize for other table

                Dim each_column As String
                ' Columns of INF_EvaluateInf up to the one before the last are scanned and TBUID
                ' is passed over; only two names exist, so at most two other columns may fall in
                ' that range before the name arrays run out.
                Dim lastIndexJudge As Integer = G_DataSet.Tables("INF_EvaluateInf").Columns.Count - 2
                For col_index = 0 To lastIndexJudge
                    each_column = G_DataSet.Tables("INF_EvaluateInf").Columns(col_index).ColumnName
                    If each_column = "TBUID" Then
                        Continue For
                    Else
                        curRow = Me.m_dsDoc.Tables("VAR_VarManager").NewRow
                        curRow("VARRowNoID") = System.Guid.NewGuid()
                        curRow("VARName") = "T0_" + var_judNames(index)
                        curRow("VARFomula") = G_DataSet.Tables("INF_EvaluateInf").Columns(col_index).ColumnName
                        curRow("TEMDescribe") = chinese_judNames(index)
                        ' State 3 makes the value come from ChooseValue, which merges this column
                        ' over all rows of INF_EvaluateInf.
                        curRow("VARRowState") = 3
                        curRow("PRJTEMNoID") = m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID")
                        m_dsDoc.Tables("VAR_VarManager").Rows.Add(curRow)
                        index = index + 1
                    End If
                Next
            End If

            ' The variable table goes to SysCommon.dat in the current working directory, the same
            ' file SaveData writes the template and variable tables to.
            SavePrj(Directory.GetCurrentDirectory() & "\SysCommon.dat", m_dsDoc.Tables("VAR_VarManager"))
            ' Accepting the seeded rows keeps them from counting as unsaved changes, so closing
            ' the form at once does not ask to save.
            m_dsDoc.Tables("VAR_VarManager").AcceptChanges()
        End If

        ' The template set name names the set's own folder below the Tem folder.
        strTemClip = RTrim(m_dsDoc.Tables("TemplateInf").Rows(0)("TEUName"))

        m_strTemSavePath = IO.Path.Combine(m_strTemSavePath, RTrim(strTemClip))
        ' existGivenRow is never assigned and stays False, so the test holds exactly when the
        ' folder does not exist, and only then is it created.
        If existGivenRow = Directory.Exists(m_strTemSavePath) Then
            Directory.CreateDirectory(m_strTemSavePath)
        End If
        Call FormInit()


        '将原始的生成任务单时的数据显示
        If G_ProjectFileName <> "" Then
            ' Opening the template view first also sets strTableName, which the menu buttons need
            ' before any click.
            Call DataInit(BTN_TEMPLATE)
        Else
            Call DataInit(BTN_VARIABLE)
        End If
    End Sub

    ''' <summary>
    ''' On closing with unsaved DataSet changes the user chooses: saving deletes the files of
    ''' removed templates and writes the data; not saving deletes the files of templates added this
    ''' session. Then the hidden Word instance is quit.
    ''' </summary>
    Private Sub frmDoc_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.Cursor = Cursors.WaitCursor
        Dim rangCfg As CellRange
        Dim intRets() As String = New String(3) {}
        Dim i, intNum, intCheck As Integer

        ' HasChanges covers every table in m_dsDoc, so an edit in any view triggers the question.
        If Me.m_dsDoc.HasChanges() Then
            If MsgBox("数据已改变，是否保存？", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                ' Files are only deleted here, after confirmation, so deleting a template in the
                ' grid can still be undone by closing without saving.
                For i = 0 To strDelModel.Count - 1
                    If File.Exists(strDelModel.Item(i)) Then
                        Kill(strDelModel.Item(i))
                    End If
                Next
                Call SaveData()
            Else
                ' Template rows added this session are left in the DataSet here, but their files
                ' are removed.
                For i = 0 To strModel.Count - 1
                    If File.Exists(strModel.Item(i)) Then
                        Kill(strModel.Item(i))
                    End If
                Next
            End If
        End If

        Me.Cursor = Cursors.Default
        Dim access As Integer  '存储退出的次数

        ' Alerts are turned off first so that Quit does not stop on a save prompt; any failure
        ' while quitting is ignored because the form is closing anyway.
        If m_ObjWordApp IsNot Nothing Then
            access = 0
            Try
                '关闭提示，防止弹出对话框
                m_ObjWordApp.DisplayAlerts = Word.WdAlertLevel.wdAlertsNone
                m_ObjWordApp.Quit()
                ' Collecting the generation the COM wrapper lives in lets the released Word object
                ' be freed at once.
                access = GC.GetGeneration(m_ObjWordApp)
                m_ObjWordApp = Nothing
                GC.Collect(access)
            Catch ex As Exception

            End Try
        End If

    End Sub

#End Region

#Region " 菜单条子程序 "
    ''' <summary>
    ''' Tab buttons rebuild the grid for their view; every other button is passed to ButtonClick
    ''' with the same ID.
    ''' </summary>
    Private Sub frmDoc_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        Dim rangCfg As CellRange
        Dim strDelTable(2) As String
        strDelTable(0) = "TEM_TemManager"
        strDelTable(1) = "VAR_VarManager"
        strDelTable(2) = "INF_Relation"

        Select Case intClick
                '切换三个tab页面
            Case BTN_DOC
                Me.Cursor = Cursors.WaitCursor
                ' Moving the selection off to cell 0,0 and back to the same range before the grid
                ' is rebuilt makes the grid leave the current cell first.
                rangCfg = Me.cfgDoc_Temp_Var.Selection
                Me.cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                Me.cfgDoc_Temp_Var.Select(rangCfg, True)
                Call DataInit(BTN_DOC)               '初始化
                Me.Cursor = Cursors.Default
            Case BTN_TEMPLATE
                Me.Cursor = Cursors.WaitCursor
                rangCfg = Me.cfgDoc_Temp_Var.Selection
                Me.cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                Me.cfgDoc_Temp_Var.Select(rangCfg, True)
                Call DataInit(BTN_TEMPLATE)               '初始化
                Me.Cursor = Cursors.Default
            Case BTN_VARIABLE
                Me.Cursor = Cursors.WaitCursor
                rangCfg = Me.cfgDoc_Temp_Var.Selection
                Me.cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                Me.cfgDoc_Temp_Var.Select(rangCfg, True)
                Call DataInit(BTN_VARIABLE)               '初始化
                Me.Cursor = Cursors.Default
            Case BTN_ADD             '添加
                Call Me.ButtonClick(BTN_ADD)
            Case BTN_FOLDER_REPORT
                Call Me.ButtonClick(BTN_FOLDER_REPORT)
            Case BTN_MODEL
                Call Me.ButtonClick(BTN_MODEL)
            Case BTN_DEL             '删除
                Call Me.ButtonClick(BTN_DEL)
            Case BTN_EDIT            '编辑
                Call Me.ButtonClick(BTN_EDIT)
            Case BTN_INPUT           '数据导入
                Call Me.ButtonClick(BTN_INPUT)
            Case BTN_OUTPUT
                Call ButtonClick(BTN_OUTPUT)
            Case BTN_BACKUP
                Call ButtonClick(BTN_BACKUP)    '样板恢复
        End Select
    End Sub

    ''' <summary>
    ''' Carries out a menu action for the view named by strTableName: template backup, import, new,
    ''' delete and edit; variable add, delete and edit; report generate, export, folder, delete and
    ''' edit. Any exception not caught inside a branch ends in one message chosen by the action and
    ''' the view.
    ''' </summary>
    Private Sub ButtonClick(ByVal intClick As Integer)
        Dim fsVar As System.IO.Stream = Nothing
        Dim openDia As OpenFileDialog = New OpenFileDialog()
        Dim intCol As Integer = 0
        Dim intRow As Integer = 0
        Dim strTemp, strPath, strFileName, strDelFilename As String
        Dim strFileTemplates As String
        Dim strErr As String
        Dim strFiletr, strVarName, strFourmula As String
        Dim datToday As Date = Now.Date
        Dim i As Integer
        Dim guidRow As System.Guid
        Dim guidVarNoID As System.Guid
        Dim blnCreate As Boolean

        Dim drDel, drDoc As DataRow
        Dim drwsDoc As C1.Win.C1FlexGrid.Row           '用于导入已有文档时在flexgrid中的处理
        Dim relDele As C1.Win.C1FlexGrid.Row

        Try
            strTemp = strTableName

            Select Case strTemp

                '修改报告生成任务，设置一个同名专属模板
                Case "TEM_TemManager"
                    strPath = m_strTemSavePath
                    ' The set's sample template file name follows from the template set name in
                    ' G_DataSet; four names are known, and any other leaves strFileTemplates
                    ' Nothing.
                    Select Case Trim(G_DataSet.Tables("TemplateInf").Rows(0)("TEUName"))
                        Case "标准会计制度"
                            strFileTemplates = "标准会计制度_报告样板.doc"
                        Case "新会计制度"
                            strFileTemplates = "新会计制度_报告样板.doc"
                        Case "新准则会计制度"
                            strFileTemplates = "新准则会计制度_报告样板.doc"
                        Case "新准则中评协格式"
                            strFileTemplates = "新准则中评协格式_报告样板.doc"
                        Case Else
                    End Select
                    Select Case intClick
                        ' Restoring copies the sample file from the system template folder over
                        ' the copy in this set's folder; the file is first deleted, so an open
                        ' file makes the delete fail and the in-use message appears.
                        Case BTN_BACKUP
                            Result = MessageBox.Show("确定要复原报告样板吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
                            If Result = DialogResult.Yes Then
                                Try
                                    Dim strTempFileName As String
                                    Dim strTargetFileName As String
                                    ' Source is the system template folder, target this set's
                                    ' folder; both use the same sample file name.
                                    strTempFileName = Path.Combine(G_RegInfo.strTemplatePath, strFileTemplates)
                                    strTargetFileName = Path.Combine(strPath, strFileTemplates)
                                    If Not File.Exists(strTempFileName) Then
                                        MsgBox("报告样板不存在，无法复原!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
                                        Exit Sub
                                    Else
                                        If File.Exists(strTargetFileName) Then
                                            Kill(strTargetFileName)
                                        End If
                                        File.Copy(strTempFileName, strTargetFileName)
                                        MsgBox("报告样板复原成功!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "复原")
                                    End If
                                Catch ex As Exception
                                    Result = MessageBox.Show(strFileTemplates & "正在被其他程序使用无法删除，请关闭所有WORD文档后再试！", MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                End Try
                            End If

                        ' Replaces the content of the selected template with the whole content of
                        ' a chosen .doc file, after the user confirms that the template's content
                        ' will be lost.
                        Case BTN_INPUT          '数据导入
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRow = Me.cfgDoc_Temp_Var.Row
                                strFileName = RTrim(Me.cfgDoc_Temp_Var.GetData(intRow, 2))
                                intRow = Me.cfgDoc_Temp_Var.Rows.Count - 1
                                strFileName = Path.Combine(strPath, strFileName)
                                If File.Exists(strFileName) Then
                                    Result = MessageBox.Show("原模版中数据将被清除，确实要导入吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
                                    If Result = DialogResult.No Then
                                        Exit Sub
                                    End If

                                    ' A fresh dialog is made even though one was created when the
                                    ' method began.
                                    openDia = New OpenFileDialog()
                                    openDia.Filter = "word文件 (*.doc)|*.doc"
                                    openDia.Title = "请选择需要导入的word文件"
                                    openDia.RestoreDirectory = True

                                    If openDia.ShowDialog = DialogResult.OK Then
                                        strErr = openDia.FileName

                                        If strErr = "" Then
                                            MsgBox("文档不存在!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
                                            Exit Sub
                                        Else
                                            Dim missingValue As Object = System.Reflection.Missing.Value
                                            Dim objSrcDoc As Word.Document
                                            Try
                                                If m_ObjWordApp Is Nothing Then
                                                    m_ObjWordApp = CreateWordApp()
                                                End If
                                                ' Open arguments: the third is ReadOnly, so the
                                                ' source is never changed, and the twelfth is
                                                ' Visible, kept False.
                                                objSrcDoc = m_ObjWordApp.Documents. _
                                                     Open(strErr, missingValue, True, missingValue, _
                                                           missingValue, missingValue, missingValue, missingValue, missingValue, _
                                                           missingValue, missingValue, False)
                                            Catch ex As System.Runtime.InteropServices.COMException
                                                ' A COM failure is taken to mean the Word instance
                                                ' is no longer usable: a new one is created and the
                                                ' open is tried once more, and a second failure goes
                                                ' to the outer handler.
                                                m_ObjWordApp = Nothing
                                                m_ObjWordApp = CreateWordApp()

                                                objSrcDoc = m_ObjWordApp.Documents. _
                                                        Open(strErr, missingValue, True, missingValue, _
                                                           missingValue, missingValue, missingValue, missingValue, missingValue, _
                                                           missingValue, missingValue, False)
                                            End Try

                                            Dim objTemDoc As Word.Document = m_ObjWordApp.Documents. _
                                                            Open(strFileName, missingValue, False, missingValue, missingValue, missingValue, missingValue, _
                                                                missingValue, missingValue, missingValue, missingValue, False)

                                            'Copy 数据到模板中
                                            With objSrcDoc.Range(objSrcDoc.Range.Start, objSrcDoc.Range.End)
                                                ' Copying goes through the system clipboard, so the
                                                ' user's clipboard content is replaced.
                                                .Select()
                                                m_ObjWordApp.Selection.Copy()
                                            End With
                                            With objTemDoc.Range(objTemDoc.Range.Start, objTemDoc.Range.End)
                                                .Select()
                                            End With
                                            ' Pasting over the whole range of the template
                                            ' replaces everything in it with the copied content.
                                            With objTemDoc.Range(objTemDoc.Range.Start, objTemDoc.Range.End)
                                                .Paste()
                                            End With
                                            ' The template is saved under its own name, so its
                                            ' file name and grid row stay the same.
                                            objTemDoc.Save()

                                            objSrcDoc.Close()
                                            objTemDoc.Close()
                                            objSrcDoc = Nothing
                                            objTemDoc = Nothing
                                            MsgBox("报告成功导入!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "导入")
                                        End If
                                    End If
                                Else
                                    Result = MessageBox.Show("对不起，您要导入的模板不存在！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以导入的模板！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        ' Creates a new template through frmNewDocTemplate, adds a grid row for it
                        ' and optionally fills it from a chosen .doc file in the same way as the
                        ' import branch.
                        Case BTN_ADD            '增加

                            If Not Directory.Exists(strPath) Then
                                Directory.CreateDirectory(strPath)
                            End If

                            ' The dialog is given this set's template folder; its FileName is
                            ' taken as a file name inside that folder.
                            Dim newModel As New frmNewDocTemplate(m_strTemSavePath)
                            Result = DialogResult.None
                            If newModel.ShowDialog = DialogResult.OK Then
                                If Result = DialogResult.No Then
                                    Exit Sub
                                End If
                                strFileName = newModel.FileName
                                If strFileName = "" Then
                                    MsgBox("创建新模板文档失败!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
                                    Exit Sub
                                Else
                                    ' The cell writes below run with m_blnCell True, so each one
                                    ' reaches CellChanged: the ID write creates the TEM_TemManager
                                    ' row, and the later writes fill its name, date and template
                                    ' set through Rows.Find on that ID, so the ID must be written
                                    ' before them.
                                    relDele = Me.cfgDoc_Temp_Var.Rows.Add           'relDele 为新添加的一行
                                    relDele(FD_ROWNO) = relDele.Index               '序号
                                    guidRow = System.Guid.NewGuid
                                    relDele(FD_UIDNO) = guidRow
                                    relDele(FD_TEM_NAME) = strFileName      '模板
                                    relDele(FD_TEM_DATE) = datToday          '日期
                                    ' The cell value does not matter here: CellChanged stores
                                    ' m_guidCondition whenever this column changes.
                                    relDele(ADD_TEM_PRJTEMID) = m_guidCondition
                                    ' Listed so that closing without saving deletes the new file
                                    ' again.
                                    strModel.Add(IO.Path.Combine(m_strTemSavePath, strFileName))

                                    intRow = Me.cfgDoc_Temp_Var.Row
                                    intRow = Me.cfgDoc_Temp_Var.Rows.Count - 1
                                    Dim doc_TemFullName As String = IO.Path.Combine(m_strTemSavePath, strFileName)
                                    openDia = New OpenFileDialog()
                                    openDia.Filter = "word文件 (*.doc)|*.doc"
                                    openDia.Title = "请选择需要导入的word文件"
                                    openDia.RestoreDirectory = True
                                    ' Cancelling the file dialog keeps the template as created and
                                    ' only reports that it is empty.
                                    If (openDia.ShowDialog = DialogResult.OK) Then
                                        Dim strSrcFileName As String = openDia.FileName
                                        If strSrcFileName = "" Then
                                            MsgBox("文档不存在!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
                                            Exit Sub
                                        Else
                                            Dim missingValue As Object = System.Reflection.Missing.Value
                                            Dim objSrcDoc As Word.Document
                                            Try
                                                If m_ObjWordApp Is Nothing Then
                                                    m_ObjWordApp = CreateWordApp()
                                                End If
                                                objSrcDoc = m_ObjWordApp.Documents. _
                                                     Open(strSrcFileName, missingValue, True, missingValue, _
                                                           missingValue, missingValue, missingValue, missingValue, missingValue, _
                                                           missingValue, missingValue, False)
                                            Catch ex As System.Runtime.InteropServices.COMException
                                                m_ObjWordApp = Nothing
                                                m_ObjWordApp = CreateWordApp()

                                                objSrcDoc = m_ObjWordApp.Documents. _
                                                        Open(strSrcFileName, missingValue, True, missingValue, _
                                                           missingValue, missingValue, missingValue, missingValue, missingValue, _
                                                           missingValue, missingValue, False)

                                            End Try

                                            Dim objTemDoc As Word.Document
                                            ' The new template is opened for writing (ReadOnly
                                            ' False) so the pasted content can be saved into it.
                                            objTemDoc = m_ObjWordApp.Documents. _
                                                            Open(doc_TemFullName, missingValue, False, missingValue, missingValue, missingValue, missingValue, _
                                                                missingValue, missingValue, missingValue, missingValue, False)
                                            With objSrcDoc.Range(objSrcDoc.Range.Start, objSrcDoc.Range.End)
                                                .Select()
                                                m_ObjWordApp.Selection.Copy()
                                            End With
                                            With objTemDoc.Range(objTemDoc.Range.Start, objTemDoc.Range.End)
                                                .Select()
                                            End With
                                            With objTemDoc.Range(objTemDoc.Range.Start, objTemDoc.Range.End)
                                                .Paste()
                                            End With
                                            objTemDoc.Save()

                                            objSrcDoc.Close()
                                            objTemDoc.Close()
                                            objSrcDoc = Nothing
                                            objTemDoc = Nothing
                                            Result = MessageBox.Show("导入模板成功", MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                                        End If
                                    Else
                                        Result = MessageBox.Show("新建了空模板!", MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    End If
                                End If
                            End If
                        ' Deletes the selected template from the grid and the DataSet; the file
                        ' stays on disk until closing with save.
                        Case BTN_DEL        '删除
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRow = Me.cfgDoc_Temp_Var.Row
                                strDelFilename = RTrim(Me.cfgDoc_Temp_Var.GetData(intRow, 2))
                                ' The set's sample template may not be deleted; setting Result to
                                ' No makes the delete step below skip.
                                If strFileTemplates <> strDelFilename Then
                                    Result = MessageBox.Show("确实要删除" & strDelFilename & "吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
                                Else
                                    MsgBox("样板报告不能删除!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "警告")
                                    Result = DialogResult.No
                                End If

                                If Result = DialogResult.Yes Then
                                    Try
                                        ' A template added this session is taken off the add list
                                        ' so that closing without saving does not also try to
                                        ' delete it.
                                        If File.Exists(IO.Path.Combine(strPath, strDelFilename)) Then
                                            strModel.Remove(IO.Path.Combine(strPath, strDelFilename))   '找到文档所对应的保存文件并删除
                                        End If
                                        ' Column 1 holds the TEMRowID; Delete marks the row, so
                                        ' saving or accepting changes removes it.
                                        drDel = Me.m_dsDoc.Tables("TEM_TemManager").Rows.Find(Me.cfgDoc_Temp_Var.GetData(intRow, 1))
                                        drDel.Delete()
                                        '删除flexgrid里的一行
                                        relDele = cfgDoc_Temp_Var.Rows.Remove(intRow)
                                        ' Rows below the removed one move up, and their numbers in
                                        ' column 0 are lowered by one, e.g. removing row 2 of rows
                                        ' 1 to 4 turns the old 3 and 4 into 2 and 3. Column 0
                                        ' writes are ignored by CellChanged.
                                        intCount = cfgDoc_Temp_Var.Rows.Count
                                        While intRow < intCount
                                            relDele = cfgDoc_Temp_Var.Rows(intRow)
                                            relDele(FD_ROWNO) = relDele(FD_ROWNO) - 1
                                            intRow = intRow + 1
                                        End While
                                        ' The full file path is listed for deletion when the user
                                        ' saves on closing.
                                        strDelModel.Add(IO.Path.Combine(strPath, strDelFilename))
                                    Catch ex As Exception
                                        Result = MessageBox.Show("模板" & strDelFilename & "正在被其他程序使用，无法删除！", MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    End Try

                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以删除的模板！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        ' Opens the selected template file in its associated application, after
                        ' stamping today's date and an empty description on its grid row.
                        Case BTN_EDIT        '编辑
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRow = Me.cfgDoc_Temp_Var.Row
                                strFileName = RTrim(cfgDoc_Temp_Var.GetData(intRow, 2))
                                intRow = Me.cfgDoc_Temp_Var.Rows.Count - 1

                                '如果文件存在就直接编辑
                                If File.Exists(IO.Path.Combine(strPath, strFileName)) Then
                                    ' The row is found again by name, scanning up from the last
                                    ' row; the date and description writes reach CellChanged and
                                    ' update the TEM_TemManager row.
                                    While intRow > 0
                                        If Me.cfgDoc_Temp_Var.GetData(intRow, 2) = strFileName Then
                                            drwsDoc = Me.cfgDoc_Temp_Var.Rows(intRow)
                                            drwsDoc(FD_TEM_DATE) = datToday    'flexgrid里编辑日期
                                            drwsDoc(FD_TEM_DESCRIBE) = ""
                                            Exit While
                                        End If
                                        intRow = intRow - 1
                                    End While
                                    ' UseShellExecute opens the file with the program registered
                                    ' for it, separate from the hidden Word instance this form
                                    ' uses.
                                    Dim psi As New System.Diagnostics.ProcessStartInfo()
                                    psi.FileName = IO.Path.Combine(strPath, strFileName)
                                    psi.UseShellExecute = True
                                    OpenWithDesktop(psi)
                                    Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
                                Else
                                    Result = MessageBox.Show("对不起，您要编辑的模板不存在！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以编辑的模板！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                    End Select

                ' Variable actions work through frmVarFormula, which returns a name and a display
                ' formula; the formula is checked by CheckFormula, converted into strFormulaDB by
                ' ChangeFormulaToDB, and the name must be unused within this template set.
                Case "VAR_VarManager"
                    Select Case intClick
                        Case BTN_ADD
                            '添加  
                            Dim newVar As New frmVarFormula(Me.m_dsDoc)

                            ' A formula without a leading equals sign passes ChangeFormulaToDB
                            ' with 0 and stays as it is, so plain text is accepted as a literal
                            ' value.
                            If newVar.ShowDialog = DialogResult.OK Then
                                strVarName = newVar.VariableName
                                strFourmula = newVar.Formula
                                Me.strFormulaDB = newVar.Formula

                                ' The name is placed inside quotes in the filter expression, and
                                ' the filter also limits the check to this template set.
                                strFiletr = "VARName='" & strVarName & "' And PRJTEMNoID='" & m_guidCondition.ToString & "'"
                                If CheckFormula(strFourmula) = True Then
                                    If Me.ChangeFormulaToDB(Me.strFormulaDB) = 0 Then            '判断修改的变量是否存在
                                        If m_dsDoc.Tables("VAR_VarManager").Select(strFiletr).Length = 0 Then             '判断添加的变量名是否存在
                                            ' Write order matters as in the template branch:
                                            ' column 1 creates the VAR_VarManager row, column 3
                                            ' then stores strFormulaDB, the converted formula,
                                            ' while the grid shows the display form, and column 5
                                            ' stores m_guidCondition.
                                            relDele = Me.cfgDoc_Temp_Var.Rows.Add           'relDele 为新添加的一行
                                            relDele(FD_ROWNO) = relDele.Index               '序号
                                            guidRow = System.Guid.NewGuid

                                            relDele(FD_UIDNO) = guidRow
                                            relDele(FD_VAR_NAME) = strVarName      '变量名
                                            relDele(FD_VAR_DATA) = strFourmula          '公式
                                            relDele(ADD_VAR_PRJTEMID) = m_guidCondition

                                        Else
                                            Result = MessageBox.Show("变量名 " & strVarName & " 已存在！", "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If
                                    Else
                                        Result = MessageBox.Show("公式 " & strFourmula & " 中变量错误！", "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                Else
                                    Result = MessageBox.Show("公式 " & strFourmula & " 格式错误！", "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If
                            End If
                        ' Only user variables, those with an empty state in column 6, can be
                        ' deleted; system variables are refused with a message.
                        Case BTN_DEL
                            If Me.cfgDoc_Temp_Var.Row > 0 Then
                                intRow = Me.cfgDoc_Temp_Var.Row
                                Result = MessageBox.Show("确实要删除变量" & Me.cfgDoc_Temp_Var.GetData(intRow, 2) & "吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
                                If Result = DialogResult.Yes Then '判断是否为自由变量
                                    ' Deletion follows the same steps as for templates: mark the
                                    ' DataRow deleted, remove the grid row and renumber the rows
                                    ' below it.
                                    If Me.cfgDoc_Temp_Var.GetData(intRow, 6) = "" Then

                                        drDel = Me.m_dsDoc.Tables("VAR_VarManager").Rows.Find(Me.cfgDoc_Temp_Var.GetData(intRow, 1))
                                        drDel.Delete()
                                        '删除flexgrid里的一行
                                        relDele = Me.cfgDoc_Temp_Var.Rows.Remove(intRow)
                                        intCount = Me.cfgDoc_Temp_Var.Rows.Count
                                        While intRow < intCount
                                            relDele = Me.cfgDoc_Temp_Var.Rows(intRow)
                                            relDele(FD_ROWNO) = relDele(FD_ROWNO) - 1
                                            intRow = intRow + 1
                                        End While
                                    Else
                                        MsgBox("此变量是系统变量不能删除！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示！")
                                    End If
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以删除的变量！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        ' Editing allows a new name only if no other variable of the set uses it;
                        ' when the name already exists, the edit goes ahead only if that existing
                        ' row is the one being edited, which lets the formula change while the
                        ' name stays.
                        Case BTN_EDIT

                            Dim editVar As New frmVarFormula(Me.m_dsDoc)
                            ' The dialog opens with the selected row's current name and display
                            ' formula.
                            If (Me.cfgDoc_Temp_Var.Row > 0) Then
                                editVar.txtVarName.Text = RTrim(CType(Me.cfgDoc_Temp_Var.GetData(Me.cfgDoc_Temp_Var.Row, FD_VAR_NAME), String))
                                editVar.txtFormula.Text = RTrim(CType(Me.cfgDoc_Temp_Var.GetData(Me.cfgDoc_Temp_Var.Row, FD_VAR_DATA), String))
                                If editVar.ShowDialog = DialogResult.OK Then
                                    strVarName = editVar.VariableName
                                    strFourmula = editVar.Formula
                                    strFiletr = "VARName='" & strVarName & "' And PRJTEMNoID='" & m_guidCondition.ToString & "'"
                                    Me.strFormulaDB = editVar.Formula

                                    ' No variable has the new name, so this is a rename or a
                                    ' first-time name.
                                    If m_dsDoc.Tables("VAR_VarManager").Select(strFiletr).Length = 0 Then             '判断添加的变量名是否存在
                                        If CheckFormula(strFourmula) = True Then
                                            If Me.ChangeFormulaToDB(Me.strFormulaDB) = 0 Then
                                                Dim drwsVar As C1.Win.C1FlexGrid.Row
                                                Dim rangCfg As CellRange
                                                drwsVar = Me.cfgDoc_Temp_Var.Rows(Me.cfgDoc_Temp_Var.Row)
                                                rangCfg = cfgDoc_Temp_Var.Selection
                                                drwsVar(FD_VAR_NAME) = strVarName
                                                If CString(Me.cfgDoc_Temp_Var.GetData(Me.cfgDoc_Temp_Var.Row, 6), "") = "" Then
                                                    drwsVar(FD_VAR_DATA) = strFourmula
                                                End If

                                                Me.cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                                                Me.cfgDoc_Temp_Var.Select(rangCfg, True)
                                            Else
                                                Result = MessageBox.Show("公式 " & strFourmula & " 中变量错误!", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        Else
                                            Result = MessageBox.Show("公式 " & strFourmula & " 格式错误!", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If
                                    Else
                                        ' Column 0 of VAR_VarManager is taken to be VARRowNoID,
                                        ' compared with the ID in grid column 1 to see whether the
                                        ' matching name belongs to the edited row.
                                        guidVarNoID = CType(m_dsDoc.Tables("VAR_VarManager").Select(strFiletr)(0)(0), System.Guid)
                                        guidRow = CType(Me.cfgDoc_Temp_Var.GetData(Me.cfgDoc_Temp_Var.Row, 1), System.Guid)
                                        If guidVarNoID.Equals(guidRow) Then
                                            If CheckFormula(strFourmula) = True Then
                                                If Me.ChangeFormulaToDB(Me.strFormulaDB) = 0 Then
                                                    Dim drwsVar As C1.Win.C1FlexGrid.Row
                                                    Dim rangCfg As CellRange
                                                    drwsVar = Me.cfgDoc_Temp_Var.Rows(Me.cfgDoc_Temp_Var.Row)
                                                    rangCfg = cfgDoc_Temp_Var.Selection
                                                    drwsVar(FD_VAR_NAME) = strVarName
                                                    ' A system variable, with a state in column 6, keeps
                                                    ' its formula column; only its name changes.
                                                    If CString(Me.cfgDoc_Temp_Var.GetData(Me.cfgDoc_Temp_Var.Row, 6), "") = "" Then
                                                        drwsVar(FD_VAR_DATA) = strFourmula
                                                    End If

                                                    Me.cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                                                    Me.cfgDoc_Temp_Var.Select(rangCfg, True)
                                                Else
                                                    Result = MessageBox.Show("公式 " & strFourmula & " 中变量错误!", "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                End If
                                            Else
                                                Result = MessageBox.Show("公式 " & strFourmula & " 格式错误!", "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If

                                        Else
                                            Result = MessageBox.Show("变量 " & strVarName & " 已存在!", "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If
                                    End If
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没又可以编辑的变量！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                    End Select
                ' Report actions work in the project's report folder under the system data path.
                Case "DOC_DocManager"
                    ' The folder name is the project file name without its directory and its last
                    ' four characters, e.g. C:\p\demo.prj gives Doc\demo.
                    strDocSavePath = IO.Path.Combine(IO.Path.Combine(G_RegInfo.strSysDataPath, "Doc"), G_ProjectFileName.Substring(G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1, G_ProjectFileName.Length - G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) - 5))

                    '设置生成报告的保存路径
                    strPath = strDocSavePath

                    Select Case intClick
                        ' Generates a report for each ticked row by saving its template under the
                        ' report name and filling the copy's merge fields.
                        Case BTN_ADD    '生成
                            blnAddDoc = True

                            strPath = strDocSavePath
                            If Not Directory.Exists(strPath) Then
                                Directory.CreateDirectory(strPath)
                            End If

                            ' A row must be selected, though the loop below works on every ticked
                            ' row, not only the selected one.
                            If cfgDoc_Temp_Var.Row < 1 Then
                                Exit Sub
                            End If

                            For i = 1 To cfgDoc_Temp_Var.Rows.Count - 1
                                blnCreate = False  '是否生成文档
                                ' Only ticked rows are generated, and a row whose ID column is
                                ' filled is overwritten only after confirmation. The report is
                                ' made from the template of column 3 under the report name of
                                ' column 2, inside the project's report folder.
                                If Me.cfgDoc_Temp_Var.GetData(i, 6) = True Then
                                    strFileName = RTrim(CString(Me.cfgDoc_Temp_Var.GetData(i, 2), ""))
                                    If Not (Me.cfgDoc_Temp_Var.GetData(i, 1) Is Nothing) Then
                                        Result = MessageBox.Show(strFileName & "已存在，要覆盖吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
                                        If Result = DialogResult.Yes Then

                                            If File.Exists(Path.Combine(strPath, strFileName)) Then
                                                Kill(Path.Combine(strPath, strFileName))
                                            End If
                                            blnCreate = True
                                        End If
                                    Else
                                        If File.Exists(Path.Combine(strPath, strFileName)) Then
                                            Kill(Path.Combine(strPath, strFileName))
                                        End If
                                        blnCreate = True
                                    End If

                                    '创建新文档
                                    If blnCreate = True Then
                                        ' CreateNewDoc leaves the new report open in
                                        ' m_ObjWordDocument, and AddValue is then given the same
                                        ' path, so OpenWordFile reuses that document.
                                        Call CreateNewDoc(IO.Path.Combine(m_strTemSavePath, RTrim(CString(Me.cfgDoc_Temp_Var.GetData(i, 3), ""))), IO.Path.Combine(strPath, strFileName))
                                        ' AddValue returns 0 on success; that also includes a pass
                                        ' WriteDataToDocument ended early because of a TableStart
                                        ' error.
                                        If AddValue(Path.Combine(strPath, strFileName)) = 0 Then
                                            ' For a report made for the first time, column 1 is
                                            ' still Nothing, so the date write makes CellChanged
                                            ' create the DOC_DocManager row with a new ID, the
                                            ' shown name and the template link.
                                            drwsDoc = Me.cfgDoc_Temp_Var.Rows(i)
                                            drwsDoc(FD_DOC_DATE) = datToday    'flexgrid里编辑日期
                                            drwsDoc(FD_DOC_DESCRIBE) = ""
                                            SetRowStyle(i, CELL_STYLE_NORMAL)

                                            MsgBox("报告成功生成!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "生成")
                                        Else
                                            ' The message lists possible causes only; AddValue
                                            ' reports a single failure code.
                                            MsgBox("报告生成失败!可能是以下原因造成，" & vbNewLine & "1：您的模版已经不存在。" & vbNewLine & "2：您的报告中没有添加可替换的宏变量。" & vbNewLine & "3：您的WORD权限没有开放，请打开WORD－》工具－》宏－》安全性－》可靠发行商，选中‘信任对于Visiual Basic 项目的访问’，按确定即可。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "生成")
                                        End If
                                    End If
                                End If
                            Next
                        Case BTN_OUTPUT
                            Me.Cursor = Cursors.WaitCursor
                            Call AcessReportOutput()
                            Me.Cursor = Cursors.Default
                        Case BTN_FOLDER_REPORT
                            ' Opens Explorer on the root report folder, not on this project's
                            ' subfolder.
                            Shell("Explorer.exe """ + IO.Path.Combine(G_RegInfo.strSysDataPath, "Doc") + """", AppWinStyle.NormalFocus)
                        Case BTN_MODEL
                            Shell("Explorer.exe """ + IO.Path.Combine(G_RegInfo.strSysRunPath + "\Document\", "Tem") + """", AppWinStyle.NormalFocus)
                        ' Deletes the report file and its DOC_DocManager row and removes the grid
                        ' row; the template is still there, so the next rebuild of the view shows
                        ' the row again as a report not yet generated.
                        Case BTN_DEL        '删除
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRow = Me.cfgDoc_Temp_Var.Row
                                strFileName = RTrim(Me.cfgDoc_Temp_Var.GetData(intRow, 2))
                                Result = MessageBox.Show("确实要删除" & strFileName & "吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
                                If Result = DialogResult.Yes Then
                                    '判断是否存在将要删除的报告
                                    Try
                                        If File.Exists(IO.Path.Combine(strPath, strFileName)) Then
                                            Kill(IO.Path.Combine(strPath, strFileName))
                                        End If
                                        ' Rows.Find uses the DOCRowID in column 1, which is only
                                        ' set for reports that were generated.
                                        drDoc = m_dsDoc.Tables("DOC_DocManager").Rows.Find(cfgDoc_Temp_Var.GetData(intRow, 1))
                                        drDoc.Delete()
                                        '从flexgrid实体中删除一行
                                        relDele = cfgDoc_Temp_Var.Rows.Remove(intRow)
                                        intCount = cfgDoc_Temp_Var.Rows.Count
                                        While intRow < intCount
                                            relDele = cfgDoc_Temp_Var.Rows(intRow)
                                            relDele(FD_ROWNO) = relDele(FD_ROWNO) - 1
                                            intRow = intRow + 1
                                        End While
                                    Catch ex As Exception
                                        Result = MessageBox.Show("文档" & strFileName & "正在被其他程序使用，无法删除!", MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    End Try


                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以删除的文档！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        ' Opens the generated report file with its associated application after
                        ' stamping today's date and an empty description on its row; a report that
                        ' was never generated only gets a message.
                        Case BTN_EDIT
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRow = Me.cfgDoc_Temp_Var.Row
                                strFileName = RTrim(Me.cfgDoc_Temp_Var.GetData(intRow, 2))
                                intRow = Me.cfgDoc_Temp_Var.Rows.Count - 1
                                If File.Exists(IO.Path.Combine(strPath, strFileName)) Then
                                    While intRow > 0
                                        If Me.cfgDoc_Temp_Var.GetData(intRow, 2) = strFileName Then
                                            drwsDoc = Me.cfgDoc_Temp_Var.Rows(intRow)
                                            drwsDoc(FD_DOC_DATE) = datToday    'flexgrid里编辑日期
                                            drwsDoc(FD_DOC_DESCRIBE) = ""
                                            Exit While
                                        End If
                                        intRow = intRow - 1
                                    End While

                                    Dim psi As New System.Diagnostics.ProcessStartInfo()
                                    psi.FileName = IO.Path.Combine(strPath, strFileName)
                                    psi.UseShellExecute = True
                                    OpenWithDesktop(psi)
                                    Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
                                Else
                                    Result = MessageBox.Show("对不起，您要编辑的文档不存在！请先生成文档。", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以编辑的文档！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                    End Select
            End Select
        Catch ex As Exception
            ' Actions without a case here leave strErr empty, so the message box shows no text.
            Select Case intClick
                Case BTN_ADD   '添加行
                    Select Case strTableName
                        Case "TEM_TemManager"
                            strErr = "添加模板出错！请检查模板是否已打开！"
                        Case "VAR_VarManager"
                            strErr = "添加变量出错！"
                        Case "DOC_DocManager"
                            strErr = "添加文档出错！请检查文档是否已打开！"
                    End Select
                Case BTN_DEL   '删除行
                    Select Case strTableName
                        Case "TEM_TemManager"
                            strErr = "删除模板出错！请检查模板是否已打开！"
                        Case "VAR_VarManager"
                            strErr = "删除变量出错！"
                        Case "DOC_DocManager"
                            strErr = "删除文档出错！请检查文档是否已打开！"
                    End Select
                Case BTN_EDIT   '编辑行
                    Select Case strTableName
                        Case "TEM_TemManager"
                            strErr = "编辑模板出错！"
                        Case "VAR_VarManager"
                            strErr = "编辑变量出错！"
                        Case "DOC_DocManager"
                            strErr = "编辑文档出错！"
                    End Select
                Case BTN_BRUSH
                    strErr = "刷新模板出错！请检查模板中变量是否正确！"
                Case BTN_INPUT
                    strErr = "导入文档出错！_" & ex.Message
                Case BTN_BACKUP
                    strErr = "样板恢复出错！_" & ex.Message
            End Select
            MsgBox(strErr, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        Finally
            If fsVar IsNot Nothing Then
                fsVar.Close()
            End If
        End Try
    End Sub
#End Region

#Region "cfgDoc_Temp_Var 事件处理"
    ''' <summary>
    ''' Mirrors an edited grid cell into the DataSet row for the current view, found by the ID in
    ''' column 1; the first write with an unknown ID creates the row, and later writes set the field
    ''' that matches the column. Column 0 and writes made while m_blnCell is False are ignored.
    ''' </summary>
    Private Sub cfgDoc_Temp_Var_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgDoc_Temp_Var.CellChanged
        Dim intCol As Integer = e.Col   '定义判断列
        Dim drs() As DataRow
        Dim strExp, strTemName As String, blnCheck As Boolean
        Dim drDoc, drVar, drTem As DataRow
        Dim strExp0 As String
        ' Column 0 holds only the display row number, which the delete branches rewrite freely.
        If m_blnCell And e.Col <> 0 Then
            Select Case strTableName
                Case "VAR_VarManager"
                    drVar = Me.m_dsDoc.Tables("VAR_VarManager").Rows.Find(Me.cfgDoc_Temp_Var.GetData(e.Row, 1))
                    ' The write that creates the row sets only its key; the other fields are
                    ' filled by the cell writes that follow, so callers write column 1 first.
                    If drVar Is Nothing Then
                        drVar = Me.m_dsDoc.Tables("VAR_VarManager").NewRow
                        drVar("VARRowNoID") = Me.cfgDoc_Temp_Var.GetData(e.Row, 1)
                        Me.m_dsDoc.Tables("VAR_VarManager").Rows.Add(drVar)
                    Else
                        Select Case intCol
                            Case ADD_VAR_NAME
                                drVar("VARName") = Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                            Case ADD_VAR_FORMULA
                                ' The converted formula comes from strFormulaDB, not from the
                                ' cell, so the DataSet keeps UID references while the grid shows
                                ' table names and column letters.
                                drVar("VARFomula") = Me.strFormulaDB
                            Case ADD_VAR_DESCRIBE
                                drVar("TEMDescribe") = Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                            ' Any write to column 5 stores the current template set, whatever the
                            ' cell holds.
                            Case ADD_VAR_PRJTEMID
                                'Added action for new VAR 
                                drVar("PRJTEMNoID") = Me.m_guidCondition

                        End Select
                    End If
                Case "TEM_TemManager"
                    drTem = Me.m_dsDoc.Tables("TEM_TemManager").Rows.Find(Me.cfgDoc_Temp_Var.GetData(e.Row, 1))
                    If drTem Is Nothing Then
                        ' New template rows are created in the table named by strTableName, which
                        ' in this branch is TEM_TemManager.
                        drTem = Me.m_dsDoc.Tables(Me.strTableName).NewRow
                        drTem("TEMRowID") = Me.cfgDoc_Temp_Var.GetData(e.Row, 1)
                        Me.m_dsDoc.Tables(Me.strTableName).Rows.Add(drTem)
                    Else
                        Select Case intCol
                            Case ADD_TEM_NAME
                                drTem("TEMName") = Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                            Case ADD_TEM_DATE
                                drTem("TEMDate") = Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                            Case ADD_TEM_DESCRIBE
                                drTem("TEMDescribe") = Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                            ' As for variables, the template set ID is always m_guidCondition.
                            Case ADD_TEM_PRJTEMID
                                'Added action for new tem 
                                drTem("PRJTEMNoID") = Me.m_guidCondition

                        End Select
                    End If
                Case "DOC_DocManager"
                    '如果是生成状态改变
                    If e.Col = 1 OrElse e.Col = 6 Then
                        ' Column 1 is written by this handler itself when it creates a report row,
                        ' and column 6 is the tick box; neither maps to a report field.
                        Exit Sub
                    End If
                    '添加文档表的行为
                    If Me.cfgDoc_Temp_Var.GetData(e.Row, 1) Is Nothing Then
                        ' A report row without an ID gets a new DOCRowID, written back into column
                        ' 1 so later edits find it; that SetData call comes back here with column
                        ' 1 and returns at once.
                        drDoc = Me.m_dsDoc.Tables(Me.strTableName).NewRow
                        drDoc("DOCRowID") = System.Guid.NewGuid
                        Me.cfgDoc_Temp_Var.SetData(e.Row, 1, drDoc("DOCRowID"))
                        drDoc("DOCName") = Me.cfgDoc_Temp_Var.GetData(e.Row, FD_DOC_NAME)

                        '添加文档时的外健关联
                        strTemName = RTrim(Me.cfgDoc_Temp_Var.GetData(e.Row, FD_DOC_TEMNAME))
                        ' The template link is found by the template name in column 3 within this
                        ' template set; if no template matches, drs(0) throws.
                        strExp0 = String.Format("{0} = '{1}' And {2} = '{3}'", "TEMName", strTemName, "PRJTEMNoID", m_guidCondition.ToString)

                        drs = Me.m_dsDoc.Tables("TEM_TemManager").Select(strExp0)
                        ' Column 0 of TEM_TemManager is taken to be TEMRowID.
                        drDoc("DOC_TEMRowNo") = drs(0)(0)
                        Me.m_dsDoc.Tables(Me.strTableName).Rows.Add(drDoc)
                    Else
                        ' An existing report row is found by its ID; the switch below then stores
                        ' the edited column.
                        drDoc = Me.m_dsDoc.Tables("DOC_DocManager").Rows.Find(Me.cfgDoc_Temp_Var.GetData(e.Row, 1))
                    End If

                    '修改文档表的行为
                    If Not drDoc Is Nothing Then
                        Select Case intCol
                            Case ADD_DOC_TEMID
                                strExp = "TEMName='" & Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col) & "'"
                                drs = Me.m_dsDoc.Tables("TEM_TemManager").Select(strExp)
                                drDoc("DOC_TEMRowNo") = drs(0)(0)
                            Case ADD_DOC_NAME
                                drDoc("DOCName") = Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                            Case ADD_DOC_DATE
                                drDoc("DOCDate") = Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                            Case ADD_DOC_DESCRIBE
                                drDoc("DOCDescribe") = Me.cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                        End Select
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a variable opens the formula dialog, except on the description column, which
    ''' is edited in place; for templates and reports it does the same as the edit button.
    ''' </summary>
    Private Sub cfgDoc_Temp_Var_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgDoc_Temp_Var.DoubleClick
        Dim fsReport As System.IO.Stream = Nothing
        Dim intRow As Integer = Me.cfgDoc_Temp_Var.Row
        Dim intCol As Integer = Me.cfgDoc_Temp_Var.Col
        Dim strTemp, strDouExp, strDouModel, strErr As String
        Dim guidRow As System.Guid
        Dim guidVarNoID As System.Guid
        Dim datToday As Date = Now.Date


        Dim strFiletr, strVarName, strFourmula As String  '修改后获得的信息
        Dim drs() As DataRow

        Try
            strTemp = strTableName

            Select Case strTemp
                Case "VAR_VarManager"       '如果对应的文档是变量时  

                    ' Column 4 holds the description, which the grid lets the user edit in place.
                    If intCol <> 4 Then
                        Dim editVar As New frmVarFormula(m_dsDoc)
                        editVar.txtVarName.Text = RTrim(CType(Me.cfgDoc_Temp_Var.GetData(intRow, FD_VAR_NAME), String))
                        editVar.txtFormula.Text = RTrim(CType(Me.cfgDoc_Temp_Var.GetData(intRow, FD_VAR_DATA), String))
                        If editVar.ShowDialog = DialogResult.OK Then
                            strVarName = editVar.VariableName
                            strFourmula = editVar.Formula
                            strFiletr = "VARName='" & strVarName & "'AND PRJTEMNoID='" & m_guidCondition.ToString & "'"
                            Me.strFormulaDB = editVar.Formula
                            ' Same checks as the edit button: a free name, or the same row keeping
                            ' its name, then a valid formula that converts to UIDs.
                            If m_dsDoc.Tables("VAR_VarManager").Select(strFiletr).Length = 0 Then
                                '判断公式格式是否符合要求
                                If CheckFormula(strFourmula) = True Then
                                    '判断是否存在
                                    If Me.ChangeFormulaToDB(Me.strFormulaDB) = 0 Then
                                        Dim drwsVar As C1.Win.C1FlexGrid.Row
                                        Dim rangCfg As CellRange
                                        drwsVar = Me.cfgDoc_Temp_Var.Rows(intRow)
                                        rangCfg = cfgDoc_Temp_Var.Selection
                                        drwsVar(FD_VAR_NAME) = strVarName
                                        If CString(Me.cfgDoc_Temp_Var.GetData(Me.cfgDoc_Temp_Var.Row, 6), "") = "" Then
                                            drwsVar(FD_VAR_DATA) = strFourmula
                                        End If

                                        Me.cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                                        Me.cfgDoc_Temp_Var.Select(rangCfg, True)
                                    Else
                                        Result = MessageBox.Show("公式 " & strFourmula & " 中变量错误！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                Else
                                    Result = MessageBox.Show("公式 " & strFourmula & " 格式错误！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If
                            Else
                                '双击事件中一定是要改变以前的介绍到新的表达式中
                                guidVarNoID = CType(m_dsDoc.Tables("VAR_VarManager").Select(strFiletr)(0)(0), System.Guid)
                                ' The row captured when the double-click began is compared with
                                ' the row owning the existing name.
                                guidRow = CType(Me.cfgDoc_Temp_Var.GetData(intRow, 1), System.Guid)
                                '---------------------------------
                                If guidVarNoID.Equals(guidRow) Then
                                    If CheckFormula(strFourmula) = True Then
                                        If Me.ChangeFormulaToDB(Me.strFormulaDB) = 0 Then
                                            Dim drwsVar As C1.Win.C1FlexGrid.Row
                                            Dim rangCfg As CellRange
                                            drwsVar = Me.cfgDoc_Temp_Var.Rows(intRow)
                                            rangCfg = cfgDoc_Temp_Var.Selection
                                            drwsVar(FD_VAR_NAME) = strVarName
                                            If CString(Me.cfgDoc_Temp_Var.GetData(Me.cfgDoc_Temp_Var.Row, 6), "") = "" Then
                                                drwsVar(FD_VAR_DATA) = strFourmula
                                            End If

                                            Me.cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                                            Me.cfgDoc_Temp_Var.Select(rangCfg, True)
                                        Else
                                            Result = MessageBox.Show("公式 " & strFourmula & " 中变量错误！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If
                                    Else
                                        Result = MessageBox.Show("公式 " & strFourmula & " 格式错误！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                Else
                                    Result = MessageBox.Show("变量 " & strVarName & " 已存在！", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If
                            End If
                        End If
                    End If
                ' Both views open the selected file through ButtonClick, which branches on
                ' strTableName itself.
                Case "TEM_TemManager", "DOC_DocManager"
                    If strTemp = "TEM_TemManager" Then
                        Call ButtonClick(BTN_EDIT)
                    ElseIf strTemp = "DOC_DocManager" Then
                        Call ButtonClick(BTN_EDIT)
                    End If
            End Select
        Catch ex As Exception
            Select Case strTableName
                Case "TEM_TemManager"
                    strErr = "模板双击事件出错"
                Case "DOC_DocManager"
                    strErr = "文档双击事件出错"
                Case "VAR_VarManager"
                    strErr = "变量双击事件出错"
            End Select
            MsgBox(strErr & "_" & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        Finally
            If fsReport IsNot Nothing Then
                fsReport.Close()
            End If
        End Try
    End Sub
#End Region

#Region "公式校验"

    ''' <summary>
    ''' Returns whether the parser can evaluate the formula with every variable bound to 1; an empty
    ''' formula, a Nothing result or any exception gives False. It checks the form of the formula
    ''' only, not whether its references exist.
    ''' </summary>
    Public Function CheckFormula(ByVal strFormula As String) As Boolean
        Dim attiVariableList As New ArrayList
        Dim parser As New ExpressionParser.Expression.ExpressionParser
        Dim listVariable As System.Collections.ArrayList
        Dim intVariable As Integer
        Try

            ' A Nothing formula throws on Length and is caught like an empty one, giving False.
            If strFormula.Length < 1 Then
                Throw New Exception
            End If

            CheckFormula = True

            listVariable = parser.GetVariables(strFormula)

            If Not (listVariable Is Nothing) Then
                For intVariable = 0 To listVariable.Count - 1
                    ' One value of 1 per variable, in the order GetVariables returns them.
                    attiVariableList.Add(1)
                Next
            End If

            If parser.Evaluate(strFormula, attiVariableList) Is Nothing Then
                CheckFormula = False
            End If
        Catch ex As Exception
            CheckFormula = False
        End Try
    End Function
#End Region

#Region "公式转换"
    ''' <summary>
    ''' Turns column letters into the field's display number, read as letters A to Z counting 1 to
    ''' 26 in base 26, and returns the FDUID of the one field of the given table with that
    ''' FDDisplayNo, or an empty string if none or several match.
    ''' </summary>
    Public Function GetFormulaFDUID(ByVal strTBUID As String, ByVal strFDShow As String) As String
        Dim drv As DataRowView
        Dim dvws As New DataView(Me.m_dsDoc.Tables("FieldInf"))
        Dim strLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intIndex, i As Integer
        Dim strChar As String

        intIndex = 0
        GetFormulaFDUID = ""
        For i = 0 To strFDShow.Length - 1
            strChar = UCase(strFDShow.Chars(i))
            ' E.g. "DF": D gives 4, then 4 * 26 + 6 = 110. A character outside A to Z adds 0 for
            ' that position.
            intIndex = intIndex * 26 + strLetters.IndexOf(strChar) + 1
        Next

        ' Exactly one matching field is required; no match or several matches leave the result
        ' empty.
        dvws.RowFilter = "TBUID='" & strTBUID & "' And FDDisplayNo=" & intIndex
        If dvws.Count = 1 Then
            GetFormulaFDUID = GetGuidString(CType(dvws(0)("FDUID"), System.Guid))
        End If
    End Function

    '  - 将公式由显示代码转换为内部代码，用于“=18+2!DF20”
    Public Function ChangeFormulaToDB(ByRef strFormula As String) As Integer
        ' Rewrites each bracketed reference of a formula in place, from table!letters+row to the
        ' field UID and row UID: e.g. [T1!DF20] becomes [FDUID!ROUID] and [T1!B0] becomes [FDUID],
        ' row 0 meaning the whole column. It returns 0 on success or one of the FORMULAR_ERR
        ' codes, and a formula not starting with "=" returns 0 unchanged.
        Dim listVariable As System.Collections.ArrayList
        Dim intVariable As Integer
        Dim parser As New ExpressionParser.Expression.ExpressionParser
        Dim nIndex As Integer
        Dim nResult As Integer
        Dim strReplace, strGuid, strOld, strVariable, strDBTable, strTablename, strDBField, strDBRow As String
        Dim drT, drOneT() As DataRow
        Dim dvRow As New DataView
        Try
            ChangeFormulaToDB = 0
            ' The error code is 0 for this throw, so the catch returns success and the formula is
            ' left untouched.
            If RTrim(strFormula).Substring(0, 1) <> "=" Then
                nResult = 0
                Throw New Exception
            End If
            ' Any exception without its own code from here on, e.g. from the parser or from
            ' indexing, returns FORMULAR_ERR_TREE.
            nResult = FORMULAR_ERR_TREE

            listVariable = parser.GetVariables(strFormula)
            If Not (listVariable Is Nothing) Then
                '循环替代-----------------------------------------
                For intVariable = 0 To listVariable.Count - 1
                    strOld = CType(listVariable(intVariable), String)
                    nIndex = strOld.IndexOf("!")
                    If nIndex > 0 Then
                        ' The part before "!" is the table's TBUName, looked up in TableInf.
                        strDBTable = strOld.Substring(0, nIndex)
                        '选择表---------------------------------------
                        drOneT = m_dsDoc.Tables("TableInf").Select("TBUName='" & strDBTable & "'")
                        If drOneT.Length = 0 Then
                            nResult = FORMULAR_ERR_NOTB
                            Throw New Exception
                        End If
                        If drOneT.Length > 0 Then
                            drT = drOneT(0)
                        End If
                        strDBField = Mid(strOld, nIndex + 2)
                    Else
                        strDBField = strOld
                    End If

                    '取TableUID ------------------------------------
                    If IsNumeric(CType(strDBField.Chars(1), String)) = True Then
                        ' One column letter if the second character is a digit, otherwise two, so
                        ' columns up to ZZ can be named; the rest must be the row number.
                        strVariable = strDBField.Substring(0, 1)
                        strDBField = Mid(strDBField, 2)
                    Else
                        strVariable = strDBField.Substring(0, 2)
                        strDBField = Mid(strDBField, 3)
                    End If
                    ' The table's TBUID is formatted by GetGuidString, the same form
                    ' GetFormulaFDUID filters on.
                    strVariable = GetFormulaFDUID(GetGuidString(CType(drT("TBUID"), System.Guid)), strVariable)  'DF 转换到字段UID

                    If strVariable = "" Then
                        nResult = FORMULAR_ERR_NOFD
                        Throw New Exception
                    End If

                    ' A row part that is not numeric, e.g. "DFx", gives FORMULAR_ERR_DEFINE.
                    If Not IsNumeric(strDBField) Then
                        nResult = FORMULAR_ERR_DEFINE
                        Throw New Exception
                    Else
                        ' Row 0 means no particular row, stored as the bare field UID; GetValue
                        ' then sums the column when the formula is a SUM.
                        If CInteger(strDBField, -1) = 0 Then
                            strDBRow = "[" & strVariable & "]"
                        Else
                            ' The row number is looked up in RowInf for this table; a missing row
                            ' gives FORMULAR_ERR_NOROW.
                            strGuid = GetFormula_ROWUID(GetGuidString(CType(drT("TBUID"), System.Guid)), CInteger(strDBField, 0))
                            strDBRow = "[" & strVariable & "!" & strGuid & "]"

                            If strGuid = "" Then
                                nResult = FORMULAR_ERR_NOROW
                                Throw New Exception
                            End If
                        End If
                    End If

                    ' Replacement is by the bracketed text, so the parser's variable names are
                    ' taken to be the text inside square brackets.
                    strOld = "[" & strOld & "]"
                    ' Text comparison ignores case; only the first occurrence is replaced each
                    ' pass, and a reference used twice is listed twice by the parser, so each copy
                    ' is replaced in turn.
                    nIndex = InStr(strFormula, strOld, CompareMethod.Text)
                    strFormula = Mid(strFormula, 1, nIndex - 1) & strDBRow & Mid(strFormula, nIndex + Len(strOld))
                Next
            End If
            ChangeFormulaToDB = 0

        Catch ex As Exception
            Return nResult
        End Try
    End Function
    ''' <summary>
    ''' Reverse of ChangeFormulaToDB: each [FDUID!ROUID] or [FDUID] becomes
    ''' [TBUName!letters+RORowNo] or [TBUName!letters0]. A formula without a leading "=" is left as
    ''' it is; a field, table or row that cannot be found returns -1 with earlier references already
    ''' rewritten.
    ''' </summary>
    Public Function ChangeFormulaToShow(ByRef strFormula As String) As Integer
        Dim listVariable As System.Collections.ArrayList
        Dim intVariable As Integer
        Dim parser As New ExpressionParser.Expression.ExpressionParser
        Dim nIndex As Integer
        Dim strReplace, strGuid, strOld, strVariable, strDBTable, strTablename, strDBField, strDBRow As String
        Dim drT, dro, dRow As DataRow
        Dim dvRow As New DataView

        Try
            ChangeFormulaToShow = 0
            nIndex = -1
            If RTrim(strFormula).Substring(0, 1) = "=" Then
                listVariable = parser.GetVariables(strFormula)
                If Not (listVariable Is Nothing) Then
                    '循环替代-----------------------------------------
                    For intVariable = 0 To listVariable.Count - 1
                        strOld = CType(listVariable(intVariable), String)
                        nIndex = strOld.IndexOf("!")
                        If nIndex > 0 Then
                            strDBField = strOld.Substring(0, nIndex)
                            strDBRow = Mid(strOld, nIndex + 2)
                        Else
                            strDBField = strOld
                        End If

                        ' FieldInf, TableInf and RowInf are searched by primary key, so the UIDs
                        ' must match those keys exactly.
                        dro = Me.m_dsDoc.Tables("FieldInf").Rows.Find(strDBField)
                        If (dro Is Nothing) Then
                            Throw New Exception
                        End If

                        drT = Me.m_dsDoc.Tables("TableInf").Rows.Find(dro("TBUID"))
                        If drT Is Nothing Then
                            Throw New Exception
                        End If

                        ' The field UID is turned back into column letters by GetFormulaShowFD,
                        ' e.g. display number 110 gives "DF".
                        strVariable = "[" & RTrim(CType(drT("TBUName"), String)) & "!" & GetFormulaShowFD(strDBField)   '字段UID 转换到 DF 形式
                        If nIndex > 0 Then
                            ' The row UID is turned back into its RORowNo, the number the user
                            ' typed.
                            dRow = Me.m_dsDoc.Tables("RowInf").Rows.Find(strDBRow)
                            If dRow Is Nothing Then
                                Throw New Exception
                            End If
                            strVariable = strVariable & RTrim(CString(dRow("RORowNo"), "")) & "]"
                        Else
                            strVariable = strVariable & "0]"
                        End If

                        '---------------------------------------------
                        strOld = "[" & strOld & "]"
                        nIndex = InStr(strFormula, strOld, CompareMethod.Text)
                        strFormula = Mid(strFormula, 1, nIndex - 1) & strVariable & Mid(strFormula, nIndex + Len(strOld))
                    Next
                End If
            End If

        Catch ex As Exception
            ' A missing field, table or row ends the conversion with -1; callers that ignore the
            ' result show a partly converted formula.
            Return -1
        End Try
    End Function
    '  - 获取字段对应在表中的顺序号，用于“公式转换成显示代码”
    Public Function GetFormulaShowFD(ByVal strFDUID As String) As String
        ' Returns the column letters for a field's FDDisplayNo, the inverse of GetFormulaFDUID, or
        ' an empty string if the field is unknown or its number is outside 1 to 702.
        Dim drfd As DataRow
        Dim drv As DataRowView
        Dim strLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim nIndex As Integer
        Try

            GetFormulaShowFD = ""
            drfd = Me.m_dsDoc.Tables("FieldInf").Rows.Find(strFDUID)

            If Not drfd Is Nothing Then
                ' The display number is made zero-based, e.g. 110 gives 109.
                nIndex = CInteger(drfd("FDDisplayNo"), 0) - 1
                If nIndex > 25 Then
                    ' Two letters for numbers above 26: 109 gives Fix(109 / 26) - 1 = 3, D, and
                    ' 109 Mod 26 = 5, F, so "DF". Above 702 the first index passes Z, Chars throws
                    ' and the result is empty.
                    GetFormulaShowFD = strLetters.Chars(CInt(Fix(nIndex / 26) - 1)) & strLetters.Chars(nIndex Mod 26)
                Else
                    GetFormulaShowFD = strLetters.Chars(nIndex)
                End If
            End If
        Catch ex As Exception
            GetFormulaShowFD = ""
        End Try
    End Function

    '  - 获取在表中行在另一张表中对应行的RowUID，用于“公式转换为数据库代码”
    Public Function GetFormula_ROWUID(ByVal strTBUID As String, ByVal iRow As Integer) As String
        ' Returns the ROUID of the first RowInf row with the given table and row number as text,
        ' or an empty string when none matches or the lookup fails.
        Dim dvws As New DataView(Me.m_dsDoc.Tables("RowInf"))
        Try

            GetFormula_ROWUID = ""

            ' The row number goes into the filter as a number, so RORowNo is compared numerically.
            dvws.RowFilter = "TBUID='" & strTBUID & "' And RORowNo=" & iRow
            If dvws.Count > 0 Then
                GetFormula_ROWUID = GetGuidString(CType(dvws(0)("ROUID"), System.Guid))
            End If
        Catch ex As Exception
            GetFormula_ROWUID = ""
        End Try
    End Function
#End Region

#Region "宏处理"
    '解析公式
    Public Sub AnalysisFormula(ByVal drVarRow() As DataRow, ByVal strTemName As String)
        ' Walks the variable rows: an "=" formula with exactly one reference is split into field
        ' and row UIDs and looked up through GetValue, while a formula without "=" gets its value
        ' from project data or the literal text. Names go to strVar and values to strVarValue.
        Dim listVariable As System.Collections.ArrayList
        Dim parser As New ExpressionParser.Expression.ExpressionParser
        Dim i, nIndex As Integer
        Dim strOld, strValue, strFormula, strVariable, strFDUID, strROUID As String
        Dim drTable, drs() As DataRow
        Dim item As Object

        ' intCount and strVar are shared with GetFormulaData, which also resets them.
        intCount = 0                    '变量的时候要先初始化

        '定义公式的解析。。。。。。
        strVar = Nothing

        If Not (drVarRow Is Nothing) Then
            For i = 0 To drVarRow.Length - 1
                strFormula = RTrim(CType(drVarRow(i)("VARFomula"), String))

                ' A formula read from the table is taken to be non-empty; Substring(0, 1) throws
                ' on an empty one.
                If strFormula.Substring(0, 1) = "=" Then
                    listVariable = parser.GetVariables(strFormula)
                    ' Formulas with no reference or with several references are passed over here.
                    If listVariable.Count = 1 Then
                        strOld = CType(listVariable(0), String)

                        '取字段UID--------------------
                        nIndex = strOld.IndexOf("!")
                        ' Only a reference with a row part adds the variable's name to strVar.
                        If nIndex > 0 Then
                            strFDUID = strOld.Substring(0, nIndex)
                            strROUID = Mid(strOld, nIndex + 2)

                            ReDim Preserve strVar(intCount)
                            strVar(intCount) = RTrim(CType(drVarRow(i)("VARName"), String))
                            intCount = intCount + 1
                        Else
                            strFDUID = strOld
                            strROUID = Nothing
                        End If

                        Call GetValue(strFDUID, strROUID, drVarRow(i))
                    End If
                Else
                    ' Non-formula variables always add their name; their values are appended to
                    ' strVarValue below.
                    ReDim Preserve strVar(intCount)
                    strVar(intCount) = RTrim(CType(drVarRow(i)("VARName"), String))
                    intCount = intCount + 1

                    ' State 1 reads INF_ProjectInf row 0 and state 2 INF_AssetFirmInf row 0, using
                    ' the formula as the column name; state 3 merges the column over all rows
                    ' through ChooseValue. Without a state the formula text is the value.
                    If Not drVarRow(i)("VARRowState") Is System.DBNull.Value Then
                        strValue = strFormula
                        item = drVarRow(i)("VARRowState")

                        If item = 1 Then
                            ReDim Preserve strVarValue(intVarCount)
                            strVarValue(intVarCount) = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)(strValue), ""))
                            intVarCount = intVarCount + 1
                        ElseIf item = 2 Then
                            ReDim Preserve strVarValue(intVarCount)
                            strVarValue(intVarCount) = RTrim(CString(G_DataSet.Tables("INF_AssetFirmInf").Rows(0)(strValue), ""))
                            intVarCount = intVarCount + 1

                        ElseIf item = 3 Then
                            ReDim Preserve strVarValue(intVarCount)
                            strVarValue(intVarCount) = Me.ChooseValue(strValue)
                            intVarCount = intVarCount + 1

                        End If
                    Else
                        ReDim Preserve strVarValue(intVarCount)
                        strVarValue(intVarCount) = strFormula
                        intVarCount = intVarCount + 1

                    End If
                End If
            Next
        Else
            ' Only a Nothing array lands here; an empty array simply adds nothing.
            Result = MessageBox.Show("对不起，您的模板中没有可以替换的变量！请修改模板后再生成文档。", MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Me.blnAddDoc = False
        End If

    End Sub

    ''' <summary>
    ''' Looks up the value a single-reference formula points to in G_DataSet: with a row UID, the
    ''' field's value in the table row whose COSRowNo equals that row's RORowNo; without one, the
    ''' column's sum if the formula starts "=SUM". Any other case returns Nothing.
    ''' </summary>
    Public Function GetValue(ByVal strFDUID As String, ByVal strROUID As String, ByVal drVarCurRow As DataRow) As String
        Dim strFilter As String
        Dim blnType As Boolean

        Dim strFDs, strTemValueB, strTemValueA As String
        Dim i As Integer

        Dim listVariable As New System.Collections.ArrayList
        Dim drs() As DataRow
        Dim item As Object

        Dim blnFound As Boolean
        Dim blnFormulaResult As Boolean = True
        blnType = False           '用于判断数据类型
        ' The field and table are looked up in G_DataSet's FieldInf and TableInf, not in the
        ' form's own DataSet, and both must exist or the next lines throw.
        Dim drFD As DataRow = G_DataSet.Tables("FieldInf").Rows.Find(strFDUID)    '根据来源字段找到字段行
        Dim drT As DataRow = G_DataSet.Tables("TableInf").Rows.Find(drFD("TBUID"))   '根据来源的字段找到所在表的表名
        Dim strFormula As String = RTrim(CType(drVarCurRow("VARFomula"), String))

        ' A reference without a row part means the whole column.
        If strROUID = Nothing Then

            ' "SUM" must start at index 1, right after the equals sign, e.g. "=SUM([FDUID])".
            If strFormula.IndexOf("SUM") = 1 Then
                Dim strSum As String = "SUM(" & RTrim(CStr(drFD("FDName"))) & ")"
                ' DataTable.Compute sums the field's column over all rows of the table named by
                ' TBUName, and the result is turned into text.
                GetValue = CStr(G_DataSet.Tables(RTrim(CStr(drT("TBUName")))).Compute(strSum, Nothing))

            Else
                Exit Function
            End If

        Else
            ' The row UID must exist in G_DataSet's RowInf; its RORowNo is matched as text against
            ' COSRowNo.
            Dim drRow As DataRow = G_DataSet.Tables("RowInf").Rows.Find(strROUID)
            Dim strWhere As String = "COSRowNo='" & RTrim(CStr(drRow("RORowNo"))) & "'"

            ' Only the first matching row is read; no match leaves the result Nothing.
            drs = G_DataSet.Tables(RTrim(CStr(drT("TBUName")))).Select(strWhere)
            If drs.Length <> 0 Then
                If Not drs(0)(RTrim(CType(drFD("FDName"), String))) Is Nothing Then
                    GetValue = RTrim(CString(drs(0)(RTrim(CType(drFD("FDName"), String))), ""))
                End If
            End If
        End If
    End Function

    '生成新文档的值设置
    Public Function AddValue(ByVal strTemName As String) As Integer
        ' Fills an open report in place, strTemName being the report's own path: it allows access
        ' to the VBA project, opens or reuses the document, clears its VBA code, replaces the
        ' merge fields, saves, closes and puts the registry value back. Returns 0 on success and 1
        ' on any exception.
        Dim intMacro, intVBProject As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Must come before the document's VBProject is read, since that access depends on
            ' Word's AccessVBOM setting.
            Call SetWordMacro(intMacro, intVBProject)     '设置宏
            Call OpenWordFile(strTemName)
            Dim vbe As VBIDE.VBProject

            vbe = m_ObjWordDocument.VBProject
            ' The ThisDocument module is emptied in place while every other VBA component is
            ' removed, so the saved report carries none of the template's code.
            For Each vbc As VBIDE.VBComponent In m_ObjWordDocument.VBProject.VBComponents
                If vbc.Name = WORD_DOCUMENT Then     '如果是文档
                    vbc.CodeModule.DeleteLines(1, vbc.CodeModule.CountOfLines)
                Else
                    m_ObjWordDocument.VBProject.VBComponents.Remove(vbc)       '删除其他宏
                End If
            Next

            ' Fields are replaced only after the code is gone.
            Call WriteDataToDocument()      '将数据写入文档
            ' Saved under the same path it was opened from.
            m_ObjWordDocument.SaveAs(strTemName)
            m_ObjWordDocument.Close()
            Call BackWordMacro(intMacro, intVBProject)    '返还宏

            AddValue = 0
        Catch ex As Exception
            AddValue = 1
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ' 选择业务性质
    Public Function ChooseValue(ByVal strField As String) As String
        ' Returns the column's value from row 0 of INF_EvaluateInf, followed by each name from the
        ' later rows not yet contained in it, joined by "、"; later values holding several names
        ' separated by "、" are split first. With no rows the result is an empty string.
        Dim i, j As Integer

        ' The row count is used as a condition, so any nonzero count counts as True.
        If G_DataSet.Tables("INF_EvaluateInf").Rows.Count Then
            ChooseValue = RTrim(G_DataSet.Tables("INF_EvaluateInf").Rows(0)(strField))
            ' E.g. row 0 "A" and row 1 "B、A" give "A、B": B is added and A is already there.
            For j = 1 To G_DataSet.Tables("INF_EvaluateInf").Rows.Count - 1
                Dim names As String = G_DataSet.Tables("INF_EvaluateInf").Rows(j)(strField)
                If names.IndexOf("、") > 0 Then
                    '解析以“、”分隔的多个名称
                    Dim parse() As String = Split(names, "、")
                    ' Each part is trimmed before the containment test and before it is appended.
                    For i = 0 To parse.Length - 1
                        If ChooseValue.IndexOf(RTrim(parse(i))) < 0 Then
                            ChooseValue = ChooseValue + "、" + RTrim(parse(i))
                        End If
                    Next
                    parse = Nothing

                Else
                    If ChooseValue.IndexOf(RTrim(names)) < 0 Then
                        ChooseValue = ChooseValue + "、" + RTrim(names)
                    End If
                End If
            Next
        End If
        ' Trim of a result never assigned returns an empty string, so an empty table gives "".
        ChooseValue = Trim(ChooseValue)
    End Function

    '根据文件名获取字段名
    Private Function GetFiledName(ByVal strFieldCode As String) As String
        ' Removes the first 12 characters and the last 16 characters of the field
        ' code; a 30-character code leaves the 2 characters between. A code shorter than 28
        ' characters makes Substring throw, and the catch in WriteDataToDocument then ends the
        ' whole pass.
        GetFiledName = strFieldCode.Substring(12)
        GetFiledName = GetFiledName.Substring(0, GetFiledName.Length - 16)
    End Function

    ''' <summary>
    ''' Makes m_ObjWordDocument the document at strFileName: the open document is kept if its full
    ''' path equals the argument exactly as text, another document is closed first, and Word is
    ''' restarted if a call fails. Returns 0 when a document is open at the end and 1 if opening
    ''' failed.
    ''' </summary>
    Private Function OpenWordFile(ByVal strFileName As String) As Integer
        Dim intTemp As Integer
        Try
            intTemp = 1

            ' The path test is plain string comparison, so the same file written with a different
            ' path is closed and opened again.
            If Not m_ObjWordDocument Is Nothing Then

                Try
                    If Path.Combine(m_ObjWordDocument.Path, m_ObjWordDocument.Name) <> strFileName Then
                        m_ObjWordDocument.Close()
                        m_ObjWordDocument = Nothing
                    Else
                        intTemp = 0
                    End If
                Catch ex As Exception
                    ' If reading the kept document throws, a new Word instance is created and the
                    ' file opened in it; the instance referenced before is dropped.
                    m_ObjWordApp = Nothing
                    m_ObjWordApp = CreateWordApp()
                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                End Try
            End If

            ' Still Nothing here means no kept document or a different one was closed above.
            If m_ObjWordDocument Is Nothing Then
                Try
                    If m_ObjWordApp Is Nothing Then
                        m_ObjWordApp = CreateWordApp()
                    End If
                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                Catch ex As System.Runtime.InteropServices.COMException
                    m_ObjWordApp = Nothing
                    m_ObjWordApp = CreateWordApp()
                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                End Try

                intTemp = 0
            End If

            ' Callers other than the try branches here do not check this value; CreateNewDoc
            ' relies on the SaveAs that follows to fail if no document is open.
            OpenWordFile = intTemp
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Replaces the merge fields of the open report. A TableStart:&lt;table&gt; field opens a
    ''' region: the Word table holding it gets one row per data row, and each field up to TableEnd:
    ''' fills its column downward with the rows sorted by COSRowNo. Every other field whose name is
    ''' a variable of this template set is replaced by that variable's value in a highlight colour.
    ''' </summary>
    Private Sub WriteDataToDocument()
        Dim i As Integer = 0
        Dim dvws As DataView
        Dim drv As DataRowView
        Dim blnFirst As Boolean = False
        Dim blnLast As Boolean = False
        Dim dtVar As DataTable

        Dim drs() As DataRow
        Dim guidTBUID As System.Guid
        Dim strExp As String
        Dim blnWrite As Boolean
        Dim dbValue As Double
        Dim objSel As Word.Selection

        '获取是字体是否需要变色------------------------------
        Dim wdColor As Integer
        Dim strColor As String
        Try
            ' A configured colour of 0 means the default red; any other value is turned into a
            ' Val-ready hex string below.
            wdColor = G_RegInfo.intSysWordColor

            If wdColor <> 0 Then
                ' The first two hex digits are dropped, the rest padded to six and their byte
                ' pairs reversed, e.g. &HFF8040 gives "8040", then "008040", then "&H408000".
                strColor = Mid(Hex(wdColor), 3)
                Do While Len(strColor) <= 5
                    strColor = "0" & strColor
                Loop
                strColor = "&H" & Mid(strColor, 5, 2) & Mid(strColor, 3, 2) & Mid(strColor, 1, 2)
            End If
        Catch ex As Exception
            ' If reading or converting the setting fails, the default red is used.
            wdColor = 0
        End Try
        '-------------------------------------------------------

        Dim fieldShow As Word.Field
        Dim strFieldTable, strField, strFormat, strShapeName, strFieldName As String

        Try
            '字段开头，结尾
            '如果找到有Table的情况下
            ' The fields are listed first: a field replaced by text leaves Word's collection, which
            ' would make a walk over the collection itself skip the field after it.
            Dim lstFields As New List(Of Word.Field)
            ' The list is filled before any field is changed; the existing comment below gives the
            ' reason.
            For Each fieldShow In m_ObjWordDocument.Fields
                lstFields.Add(fieldShow)
            Next
            For Each fieldShow In lstFields

                ' Only merge fields take part; all other field types stay as they are.
                If fieldShow.Type = Word.WdFieldType.wdFieldMergeField Then
                    blnWrite = False
                    strFieldName = GetFiledName(fieldShow.Code.Text)
                    ' The field name comes from the field code through GetFiledName, and the colon
                    ' position tells region markers apart from plain names.
                    i = strFieldName.IndexOf(":")
                    ' GetFiledName leaves only the field name, so a colon at index 10 means a
                    ' name such as "TableStart:X", and "TableStart:" is 11 characters long.
                    If i = 10 Then
                        If strFieldName.Substring(0, 11) = "TableStart:" AndAlso blnFirst = False Then
                            ' The named table must be found in G_DataSet with IndexOf above 0.
                            If G_DataSet.Tables.IndexOf(strFieldName.Substring(11, strFieldName.Length - 11)) > 0 Then
                                dtVar = G_DataSet.Tables(strFieldName.Substring(11, strFieldName.Length - 11))
                                blnFirst = True
                                blnWrite = True
                                fieldShow.Select()
                                objSel = m_ObjWordApp.Selection
                                ' The TableStart field is cleared so the marker text does not
                                ' appear in the report.
                                objSel.Text = ""

                                ' Rows to add so that the Word table ends with one row per data
                                ' row plus one; e.g. a table of 2 rows and 5 data rows gives 5 - 2
                                ' + 1 = 4 new rows, 6 in all.
                                Dim num As Integer = dtVar.Rows.Count - objSel.Tables.Item(1).Rows.Count + 1

                                If num > 0 Then
                                    ' Rows are inserted below the row of the TableStart field, so
                                    ' the field rows after it keep their position.
                                    objSel.InsertRowsBelow(num)
                                End If
                            End If
                        Else
                            ' Reaching here ends the whole pass without an exception, so AddValue
                            ' still saves the report and returns 0 with later fields not replaced.
                            blnTblError = True
                            strTableVar = Nothing
                            Exit Sub
                        End If
                    ElseIf i = 8 Then

                        '判断Table的结尾TableStart开头，如果结尾求先有Start开头时...
                        '否则，就作为字段变量出来了。...............
                        If strFieldName.Substring(0, 9) = "TableEnd:" And blnFirst = True Then
                            ' A colon at index 8 with the 9-character prefix "TableEnd:"
                            ' closes the region, but only if a
                            ' TableStart opened it, and fields after it are looked up as
                            ' variables. In any other case the field is handled as plain text
                            ' replacement below.
                            blnFirst = False
                            ' The TableEnd field is cleared like the TableStart one, and from here
                            ' on fields are treated as variables again.
                            blnWrite = True
                            fieldShow.Select()
                            objSel = m_ObjWordApp.Selection
                            objSel.Text = ""
                        End If
                    End If

                    ' Region markers have already been handled; every other merge field is either
                    ' a region column or a variable.
                    If blnWrite = False Then

                        ' Inside an open region each field is a column of the region's table.
                        If blnFirst = True AndAlso Not (dtVar Is Nothing) Then
                            dvws = New DataView(dtVar)
                            If blnLast = True Then
                                blnLast = False
                                blnFirst = False
                            End If

                            fieldShow.Select()
                            objSel = m_ObjWordApp.Selection
                            ' The field's own cell is the first data cell; each data row is
                            ' written one Word table row further down.
                            Dim rowIndex As Integer = objSel.Cells.Item(1).RowIndex
                            Dim colIndex As Integer = objSel.Cells.Item(1).ColumnIndex
                            objSel.Text = ""

                            strExp = String.Format("{0} = '{1}'", "TBUName", dtVar.TableName)
                            drs = G_DataSet.Tables("TableInf").Select(strExp)
                            If drs.Length > 0 Then
                                guidTBUID = CType(drs(0)("TBUID"), System.Guid)
                            End If

                            ' The field name must be a column of the data table at an index above
                            ' 0 and have a FieldInf entry for that table; otherwise the field is
                            ' only cleared.
                            If dtVar.Columns.IndexOf(strFieldName) > 0 Then
                                strExp = String.Format("{0} = '{1}' And {2} = '{3}'", "TBUID", guidTBUID.ToString, "FDName", strFieldName)
                                drs = G_DataSet.Tables("FieldInf").Select(strExp)
                                If drs.Length > 0 Then
                                    ' Data rows are written in COSRowNo order, whatever order the
                                    ' table holds them in.
                                    dvws.Sort = "COSRowNo"
                                    For Each drv In dvws
                                        ' The target cell is selected and its content deleted
                                        ' before the value is typed in.
                                        objSel.Tables.Item(1).Cell(rowIndex, colIndex).Select()
                                        objSel.Delete()
                                        If dtVar.Columns(strFieldName).DataType Is GetType(System.String) Then
                                            objSel.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                                            strField = CString(drv(strFieldName), "")
                                        ElseIf dtVar.Columns(strFieldName).DataType Is GetType(System.Double) Then
                                            ' Double values are formatted with the field's
                                            ' FDDigitsOfDecimal; GetDoubleFormatStr gets a second
                                            ' argument of 1 when intSysDataGroup is 0 and 0
                                            ' otherwise.
                                            strFormat = "#.##"
                                            If G_RegInfo.intSysDataGroup = 0 Then
                                                strFormat = GetDoubleFormatStr(CInteger(drs(0)("FDDigitsOfDecimal"), 0), 1)
                                            Else
                                                strFormat = GetDoubleFormatStr(CInteger(drs(0)("FDDigitsOfDecimal"), 0), 0)
                                            End If
                                            objSel.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphRight
                                            dbValue = CDouble(drv(strFieldName), 0)
                                            strField = dbValue.ToString(strFormat)

                                            ' With intSysDotZero set to 1 a whole-number result
                                            ' drops its decimals, e.g. "12.00" becomes "12".
                                            If G_RegInfo.intSysDotZero = 1 Then
                                                If CDouble(strField, 0) = CDouble(CLng(strField), 0) Then
                                                    strField = CLng(strField)
                                                End If
                                            End If

                                            ' With intSysZero at 0 a zero value leaves the cell
                                            ' empty.
                                            If G_RegInfo.intSysZero = 0 Then
                                                If CDouble(strField, 0) = 0 Then
                                                    strField = ""
                                                End If
                                            End If
                                        End If

                                        ' Table values are typed in black; single variables get
                                        ' red or the configured colour.
                                        objSel.Font.Color = Word.WdColor.wdColorBlack
                                        objSel.TypeText(strField)
                                        rowIndex = rowIndex + 1
                                    Next


                                End If
                            End If

                        Else '文本替换
                            ' Variables are matched by name within this template set; a field with
                            ' no matching variable is left in the report unchanged.
                            strExp = String.Format("{0} = '{1}' And {2} = '{3}'", "VARName", strFieldName, "PRJTEMNoID", m_guidCondition.ToString)
                            drs = m_dsDoc.Tables("VAR_VarManager").Select(strExp)
                            If drs.Length > 0 Then
                                fieldShow.Select()
                                objSel = m_ObjWordApp.Selection
                                ' GetFormulaData gives the value as text; a Nothing result leaves
                                ' the field's text empty.
                                objSel.Text = GetFormulaData(drs(0))
                                If wdColor = 0 Then
                                    objSel.Font.Color = Word.WdColor.wdColorRed
                                Else
                                    objSel.Font.Color = CType(Val(strColor), Word.WdColor)
                                End If

                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes the report table into the project file when a project is open, the template and
    ''' variable tables into SysCommon.dat in the working directory, and the variable table into
    ''' ~Doc.tmp in the template folder, then accepts all changes. The results of the writes are not
    ''' acted on.
    ''' </summary>
    Public Sub SaveData()       '保存基础
        Dim strDocTmpFile As String
        Dim tables(1) As String

        If G_ProjectFileName <> "" Then
            ' Report rows belong to the project, so they are only written when a project file is
            ' open.
            If SavePrj(G_ProjectFileName, m_dsDoc.Tables("DOC_DocManager")) <> 0 Then
            End If
        End If


        ' Templates and variables are kept in the common file, shared across projects.
        tables(0) = "TEM_TemManager"        '临时SysCommon文件
        tables(1) = "VAR_VarManager"
        If SavePrj(Directory.GetCurrentDirectory() & "\SysCommon.dat", m_dsDoc, tables) <> 0 Then
        End If

        strDocTmpFile = IO.Path.Combine(G_RegInfo.strTemplatePath, "~Doc.tmp")        '保存文档打开记录文件
        If SavePrjNotZip(strDocTmpFile, m_dsDoc.Tables("VAR_VarManager")) <> 0 Then
        End If

        ' Accepting removes rows marked deleted and clears HasChanges, so closing afterwards does
        ' not ask again.
        m_dsDoc.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Returns the value of one variable: for an "=" formula with exactly one reference, the value
    ''' GetValue finds; for other text, the INF_ProjectInf, INF_AssetFirmInf or ChooseValue value
    ''' named by VARRowState 1, 2 or 3, or the text itself when there is no state. Other cases
    ''' return Nothing.
    ''' </summary>
    Public Function GetFormulaData(ByVal drVarRow As DataRow) As String
        Dim i As Integer
        Dim listVariable As System.Collections.ArrayList
        Dim parser As New ExpressionParser.Expression.ExpressionParser
        Dim nIndex As Integer
        Dim strOld, strValue, strFormula, strVariable, strFDUID, strROUID As String
        Dim drTable, drs() As DataRow
        Dim item As Object

        ' Resets the shared name list that AnalysisFormula fills; nothing else in this function
        ' uses it.
        intCount = 0                    '变量的时候要先初始化

        '定义公式的解析。。。。。。
        strVar = Nothing

        If Not (drVarRow Is Nothing) Then
            strFormula = RTrim(CType(drVarRow("VARFomula"), String))
            ' A formula read from the table is taken to be non-empty; an empty one makes Substring
            ' throw.
            If strFormula.Substring(0, 1) = "=" Then
                listVariable = parser.GetVariables(strFormula)
                ' A formula with several references, e.g. "=[A]+[B]", gives Nothing, so such a
                ' variable leaves its field empty.
                If listVariable.Count = 1 Then
                    strOld = CType(listVariable(0), String)

                    '取字段UID--------------------
                    nIndex = strOld.IndexOf("!")
                    ' After conversion, the part before "!" is a field UID and the part after
                    ' is a row UID.
                    If nIndex > 0 Then
                        strFDUID = strOld.Substring(0, nIndex)
                        strROUID = Mid(strOld, nIndex + 2)
                    Else
                        strFDUID = strOld
                        strROUID = Nothing
                    End If

                    ' The reference's UIDs must exist in G_DataSet's FieldInf, TableInf and
                    ' RowInf, or GetValue throws.
                    GetFormulaData = GetValue(strFDUID, strROUID, drVarRow)
                End If
            Else
                ' A user variable without "=", e.g. formula "hello", has no state and returns
                ' "hello" as it is.
                If Not drVarRow("VARRowState") Is System.DBNull.Value Then
                    strValue = strFormula
                    item = drVarRow("VARRowState")

                    If item = 1 Then
                        GetFormulaData = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)(strValue), ""))
                    ElseIf item = 2 Then
                        GetFormulaData = RTrim(CString(G_DataSet.Tables("INF_AssetFirmInf").Rows(0)(strValue), ""))
                    ElseIf item = 3 Then
                        GetFormulaData = Me.ChooseValue(strValue)
                    End If
                Else
                    GetFormulaData = strFormula
                End If
            End If
        End If
    End Function

    '创建新文档
    Private Function CreateNewDoc(ByVal strTemplate As String, ByVal strDoc As String) As Integer
        ' Copies a template to a new report path by opening the template in the hidden Word and
        ' saving it under the new name. Returns 0 on success and 1 on any exception.
        Try
            ' Reuses the template if it is already the open document; after SaveAs the open
            ' document is the new report and the template file on disk keeps its content.
            Call OpenWordFile(strTemplate)

            ' SaveAs is what writes the report file; the caller has already deleted any older file
            ' of that name.
            m_ObjWordDocument.SaveAs(strDoc)
            CreateNewDoc = 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    '设置宏，为了保证所有宏内容正确---------------------------------------------------------
    Private Sub SetWordMacro(ByRef intMacro As Integer, ByRef intVBProject As Integer)

        '使用注册表类读取注册表的值
        Dim regMacro As clsRegistry = New clsRegistry()

        ' Reads AccessVBOM from Word's security key through clsRegistry, passing intVBProject,
        ' which BackWordMacro writes back later; when the read returns 0 the value is set to
        ' WORD_VBPROJECT_SECURITY so the document's VBA project can be reached.
        If regMacro.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "AccessVBOM", intVBProject) = 0 Then
            regMacro.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "AccessVBOM", WORD_VBPROJECT_SECURITY)
        End If
    End Sub

    ''' <summary>
    ''' Writes back the AccessVBOM value saved by SetWordMacro, when the registry read returns 0; it
    ''' must be called with the same intVBProject that SetWordMacro filled.
    ''' </summary>
    Private Sub BackWordMacro(ByRef intMacro As Integer, ByRef intVBProject As Integer)
        Dim n As Integer

        '使用注册表类读取注册表的值
        Dim regMacro As clsRegistry = New clsRegistry()

        If regMacro.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "AccessVBOM", n) = 0 Then
            regMacro.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "AccessVBOM", intVBProject)
        End If
    End Sub

#End Region

#Region "导出评估报告"
    ' 导出成Word文档
    Private Sub AcessReportOutput()
        ' Copies each ticked report to a path the user chooses, asking with a save dialog per row;
        ' a report not generated yet is only reported and the loop moves on.
        Dim i As Integer = 0
        Dim frmReport As frmSelDeclareTbs
        Dim saveFile As System.Windows.Forms.SaveFileDialog
        Dim strFileName As String
        Dim strDiskName As String
        Dim strTemp As String
        Dim strDocSaveAs As String
        Dim strSrcFileName As String

        Try
            frmReport = New frmSelDeclareTbs

            ' One dialog serves all rows, so each later dialog opens with the file name chosen for
            ' the row before.
            saveFile = New System.Windows.Forms.SaveFileDialog()
            saveFile.FileName = strFileName
            saveFile.Title = "导出评估报告"
            saveFile.Filter = "评估报告 (*.doc)|*.doc"
            saveFile.RestoreDirectory = True

            ' A row must be selected, although the loop exports every ticked row.
            If Me.cfgDoc_Temp_Var.Row < 1 Then
                Exit Sub
            End If

            ' Each ticked row gets its own save dialog, and the generated file <report
            ' folder>\<report name> is copied over the chosen path. An IOException
            ' shows a message and ends the whole export, so later rows are not exported.
            For i = 1 To cfgDoc_Temp_Var.Rows.Count - 1
                If Me.cfgDoc_Temp_Var.GetData(i, 6) = True Then
                    If saveFile.ShowDialog = DialogResult.OK Then
                        strFileName = saveFile.FileName

                        Me.Cursor = Cursors.WaitCursor

                        Me.Invalidate()
                        Me.Update()

                        Try
                            ' Same folder derivation as in the generate branch: the project file
                            ' name without directory and last four characters, under the Doc
                            ' folder.
                            strDocSavePath = IO.Path.Combine(IO.Path.Combine(G_RegInfo.strSysDataPath, "Doc"), G_ProjectFileName.Substring(G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1, G_ProjectFileName.Length - G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) - 5))

                            strTemp = strDocSavePath
                            strSrcFileName = RTrim(CString(Me.cfgDoc_Temp_Var.GetData(i, 2), ""))
                            strDocSaveAs = saveFile.FileName

                            If File.Exists(IO.Path.Combine(strTemp, strSrcFileName)) Then
                                ' The generated file is copied over any file already at the chosen
                                ' path.
                                System.IO.File.Copy(strTemp & "\" & strSrcFileName, strDocSaveAs, True)
                            Else
                                MsgBox(String.Format("评估报告'{0}'尚未生成，无法导出！", strSrcFileName), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MSGTITLE_ZCPG)
                                ' Moving to the next row skips the success message for this one.
                                Continue For
                            End If
                        Catch ioe As System.IO.IOException
                            MsgBox(String.Format("请检查文件'{0}'是否已经打开或正在使用中！", System.IO.Path.GetFileName(strDocSaveAs)), _
                                  MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Me.Text)
                            ' Throwing again sends control to the outer handler, which ends the
                            ' export quietly after the message.
                            Throw New Exception()
                        End Try
                        MsgBox("导出评估报告成功！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MSGTITLE_ZCPG)
                    End If
                End If
            Next
        Catch ex As Exception
            Exit Sub
        Finally
            If Not frmReport Is Nothing Then
                frmReport = Nothing
            End If
            If Not (saveFile Is Nothing) Then
                saveFile = Nothing
            End If

            ' The cursor is reset here because the export can end early at any row.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

End Class
