' Manages the Word report templates, the formula variables and the generated appraisal reports of
' one template group, and fills Word documents with project data through Word automation. One grid
' shows one of three views. DataInit builds the view, and strTableName records which one is live,
' so ButtonClick, the double-click handler and CellChanged all act on the matching DataTable of
' m_dsDoc. Grid edits reach the DataSet only through CellChanged, which m_blnCell switches off
' while the grid is being filled; SaveData writes the tables out. Generating a report runs
' CreateNewDoc, which puts a copy of a template or report at the target path, and then AddValue,
' which changes Word's macro registry values, strips the document's code, lets WriteDataToDocument
' replace merge fields with values, and writes the registry values back. The Word application and
' document are kept in two fields shared by every Word step, so Exitword and OpenWordFile must
' agree on their state.
Option Strict Off
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.IO
Imports ExpressionParser
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports VBIDE

''' <summary>
''' The Button_Click event handled below comes from FrmMdiChild; it reports which menu button was
''' pressed by the ids declared next.
''' </summary>
Public Class frmDoc
    Inherits FrmMdiChild

    ''' <summary>
    ''' Button ids that arrive through Button_Click and are passed on to ButtonClick. The same id
    ''' does different things in each view, depending on strTableName: BTN_ADD creates a template,
    ''' adds a variable or generates a report.
    ''' </summary>
    Private Const BTN_ADD As Integer = 1
    Private Const BTN_DEL As Integer = 2
    Private Const BTN_EDIT As Integer = 3
    Private Const BTN_DOC As Integer = 4
    Private Const BTN_TEMPLATE As Integer = 5
    Private Const BTN_VARIABLE As Integer = 6
    Private Const BTN_BRUSH As Integer = 7
    Private Const BTN_BACKUP As Integer = 8
    Private Const BTN_INPUT As Integer = 9
    Private Const BTN_OUTPUT As Integer = 10
    Private Const BTN_FOLDER_REPORT As Integer = 11
    Private Const BTN_MODEL As Integer = 12
    Private Const BTN_UPDATE As Integer = 13
    'ColData 行
    Private Const DEL_NUM As Integer = 0


    '变量 列信息常数定义
    Private Const ADD_VAR_NAME As Integer = 2
    Private Const ADD_VAR_FORMULA As Integer = 3
    Private Const ADD_VAR_DESCRIBE As Integer = 4
    Private Const ADD_VAR_PRJTEMID As Integer = 5

    '模板 列信息常数定义
    Private Const ADD_TEM_NAME As Integer = 2
    Private Const ADD_TEM_DATE As Integer = 3
    Private Const ADD_TEM_DESCRIBE As Integer = 4
    Private Const ADD_TEM_PRJTEMID As Integer = 5

    '文档 列信息常数定义
    Private Const ADD_DOC_TEMID As Integer = 2
    ''' <summary>
    ''' Column numbers that CellChanged tests in the report view. ADD_DOC_DATE and ADD_DOC_DESCRIBE
    ''' equal the grid columns FD_DOC_DATE and FD_DOC_DESCRIBE.
    ''' </summary>
    Private Const ADD_DOC_NAME As Integer = 3
    Private Const ADD_DOC_DATE As Integer = 4
    Private Const ADD_DOC_DESCRIBE As Integer = 5

    '常量定义
    '文档管理中的列名称
    Private Const FD_ROWNUM = "序号"
    Private Const FD_UID = "ID"
    Private Const FD_NAME_DOC = "报告名称"
    Private Const FD_NAME_TEM = "模板名称"
    Private Const FD_NAME_VAR = "变量名称"
    Private Const FD_DATE_DOC = "生成日期"
    Private Const FD_DATE_TEM = "模板日期"
    Private Const FD_DATA_VAR = "数据来源"
    Private Const FD_DESCRIBE = "说明"
    Private Const FD_CHECK = "选择"

    '文档列信息常数定义
    Private Const FD_ROWNO = 0
    ''' <summary>
    ''' Report view columns: 0 is the row number and 1 is the hidden DOCRowID, which stays Nothing
    ''' while a template has no report record yet. They are followed by the report name, template
    ''' name, date and description.
    ''' </summary>
    Private Const FD_UIDNO = 1
    Private Const FD_DOC_NAME = 2
    Private Const FD_DOC_TEMNAME = 3
    Private Const FD_DOC_DATE = 4
    Private Const FD_DOC_DESCRIBE = 5

    '模板列信息常数定义
    Private Const FD_TEM_NAME = 2
    ''' <summary>
    ''' Template view columns follow the same scheme. FD_TEM_PRJTEMID holds the group ID in a column
    ''' of width 0.
    ''' </summary>
    Private Const FD_TEM_DATE = 3
    Private Const FD_TEM_DESCRIBE = 4
    Private Const FD_TEM_PRJTEMID = 5

    '变量列信息常数定义
    Private Const FD_VAR_NAME = 2
    ''' <summary>
    ''' Variable view columns. The grid in this view also has column 6, which holds VARRowState.
    ''' </summary>
    Private Const FD_VAR_DATA = 3
    Private Const FD_VAR_DESCRIBE = 4
    Private Const FD_VAR_PRJTEMID = 5

    Private Const MESSENGE_TITLE_ERROR As String = "错误"
    Private Const MESSENGE_TITLE_CULE As String = "提示"

    '返回的错误值定义
    Public Const FORMULAR_ERR_DEFINE As Integer = -8       ' 此项被账务调整逻辑定义占用
    ''' <summary>
    ''' ChangeFormulaToDB returns -1, -2, -3 and -8 for these cases. Its callers treat any result
    ''' other than 0 as a variable error in the formula.
    ''' </summary>
    Public Const FORMULAR_ERR_NOTB As Integer = -1         ' 无相应的表
    Public Const FORMULAR_ERR_NOFD As Integer = -2         ' 无对应的字段
    Public Const FORMULAR_ERR_NOROW As Integer = -3        ' 无对应的行
    Public Const FORMULAR_ERR_TREE As Integer = -4         ' 指定的变量是用户自定义变量
    Public Const FORMULAR_ERR_MUSTHZ As Integer = -6       ' 公式必须以字母开头
    ''' <summary>
    ''' Normal is the grid's default style. NotData is added in FormInit and grays a report row
    ''' whose template has no generated report.
    ''' </summary>
    Private Const CELL_STYLE_NORMAL = "Normal"
    Private Const CELL_STYLE_NOTDATA = "NotData"


    ''' <summary>
    ''' Name of the document's own code component. AddValue empties its code and removes every other
    ''' component.
    ''' </summary>
    Private Const WORD_DOCUMENT As String = "ThisDocument"
    ''' <summary>
    ''' Values that SetWordMacro writes into the Word security registry entries while a document is
    ''' being filled. BackWordMacro then restores the values it read.
    ''' </summary>
    Private Const WORD_MACRO_SECURITY As Integer = 2
    Private Const WORD_VBPROJECT_SECURITY As Integer = 1
    Private Const TMPNORMAL As String = "Normal.dot"

    Private Const MSGTITLE_ZCPG As String = "资产评估系统"

    ''' <summary>
    ''' Passed as the second argument of AddValue by the regenerate path.
    ''' </summary>
    Private Const intDocOne As Integer = 1

    Private Const REGENERATE As String = "_在生成."
    ''' <summary>
    ''' Form width captured whenever a view is built. Every column width is a percentage of it.
    ''' </summary>
    Private m_AttitWidth As Integer    '窗体宽度
    ''' <summary>
    ''' Replaced by the constructor's dataset. It holds TemplateInf, TEM_TemManager, VAR_VarManager,
    ''' DOC_DocManager, TableInf, FieldInf and RowInf, the tables read and written here.
    ''' </summary>
    Private m_dsDoc As New DataSet     '客户数据集合
    Private m_dsAddTable As New DataSet
    ''' <summary>
    ''' Report folder of the open project. It is computed again before each report action from
    ''' G_ProjectFileName.
    ''' </summary>
    Private strDocSavePath As String   '保存报表的路径
    Private m_strTemSavePath As String = Path.Combine(G_RegInfo.strDocumentPath, "Tem")
    ''' <summary>
    ''' When False, CellChanged ignores every grid write. DataInit and the report delete turn it off
    ''' while they write cells that must not reach the DataSet.
    ''' </summary>
    Private m_blnCell As Boolean = False
    Private blnGetData As Boolean = False
    ''' <summary>
    ''' Set True before a report is generated. AnalysisFormula sets it False when it gets no
    ''' variable rows.
    ''' </summary>
    Private blnAddDoc As Boolean
    ''' <summary>
    ''' Set when WriteDataToDocument stops on a malformed table marker.
    ''' </summary>
    Private blnTblError As Boolean = False
    ''' <summary>
    ''' Name of the DataTable behind the visible view. It selects the branch in ButtonClick,
    ''' CellChanged and the double-click handler, so it must change together with the grid layout in
    ''' DataInit.
    ''' </summary>
    Private strTableName As String

    ''' <summary>
    ''' Values collected by AnalysisFormula, with intVarCount counting the filled slots.
    ''' AnalysisFormula is the only code that writes them.
    ''' </summary>
    Private strVarValue() As Object     '临时数组
    Private intVarCount As Integer
    ''' <summary>
    ''' The dialog handlers fill it and ChangeFormulaToDB converts it in place before the formula
    ''' cell is written, because CellChanged stores this field, not the cell text, in VARFomula.
    ''' </summary>
    Private strFormulaDB As String      '保存实际的公式, 而strFormula保存的是提示的公式
    ''' <summary>
    ''' Cleared by WriteDataToDocument when it stops on a bad table marker.
    ''' </summary>
    Private strTableVar() As Object
    ''' <summary>
    ''' Names gathered by AnalysisFormula, counted by intCount. AnalysisFormula and GetFormulaData
    ''' both reset the pair.
    ''' </summary>
    Private strVar() As String
    Private intCount As Integer
    ''' <summary>
    ''' Shared dialog result. In the template delete, both branches set it before it is tested.
    ''' </summary>
    Private Result As DialogResult
    ''' <summary>
    ''' TEUID of this template group. Every template, variable and report row shown here is filtered
    ''' by it, and new ones are stamped with it, through PRJTEMNoID.
    ''' </summary>
    Private m_guidCondition As Guid
    Private strPath As String
    ''' <summary>
    ''' Trimmed TEUName of the group, used as the name of the group's template subfolder.
    ''' </summary>
    Private strTemClip As String
    ''' <summary>
    ''' Word session shared by all Word steps. Exitword quits it and sets it to Nothing;
    ''' OpenWordFile and the import start a new one when it is missing or fails.
    ''' </summary>
    Private m_ObjWordApp As Word.Application
    ''' <summary>
    ''' The one document the Word steps work on, opened by OpenWordFile and saved by CreateNewDoc
    ''' and AddValue.
    ''' </summary>
    Private m_ObjWordDocument As Word.Document
    Private m_strTemplatesPath As String

    Public Sub New()
        MyBase.New()

        HeadName = "评估报告生成"
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps a reference to the caller's DataSet rather than a copy, and reads the group ID from
    ''' the first TemplateInf row, so that table must have at least one row. A hidden Word instance
    ''' is started here for later steps to reuse.
    ''' </summary>
    Public Sub New(ByVal dsDoc As DataSet)
        MyBase.New()

        HeadName = "评估报告"
        InitializeComponent()

        m_dsDoc = dsDoc
        m_guidCondition = m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID")
        OpenWordApp()
    End Sub
    ''' <summary>
    ''' Called only from the constructor. Later steps start Word themselves when the field is
    ''' Nothing.
    ''' </summary>
    Private Sub OpenWordApp()
        m_ObjWordApp = New Word.Application
        m_ObjWordApp.Visible = False
    End Sub
    ''' <summary>
    ''' Runs once from frmDoc_Load before the first DataInit, because SetRowStyle looks up the
    ''' NotData style by name and the report view uses it.
    ''' </summary>
    Private Sub FormInit()
        Dim objStyle As CellStyle
        AddMenuBtn("编辑", False, BTN_EDIT)
        objStyle = cfgDoc_Temp_Var.Styles.Add(CELL_STYLE_NOTDATA)
        objStyle.ForeColor = Color.Gray
        objStyle.TextAlign = TextAlignEnum.LeftCenter
        objStyle = cfgDoc_Temp_Var.Styles.Add("TblNameCol")
        objStyle.TextAlign = TextAlignEnum.LeftCenter
    End Sub
    ''' <summary>
    ''' Styles columns 1 to Cols.Count - 2, leaving the row-number column and the last column as
    ''' they are. In the seven-column report view that means columns 1 to 5.
    ''' </summary>
    Private Sub SetRowStyle(ByVal intRow As Integer, ByVal strStyle As String)
        Dim intCol As Integer
        Dim objStyle As CellStyle
        objStyle = cfgDoc_Temp_Var.Styles(strStyle)
        For intCol = 1 To cfgDoc_Temp_Var.Cols.Count - 2
            cfgDoc_Temp_Var.SetCellStyle(intRow, intCol, objStyle)
        Next intCol
    End Sub
    ''' <summary>
    ''' Rebuilds the grid for one view. intClick picks the view, and the chosen branch sets
    ''' strTableName, the tab, the buttons and the columns, then fills the rows from m_dsDoc
    ''' filtered by the group's TEUID. m_blnCell stays False while rows are written, so CellChanged
    ''' does not copy the fill back into the DataSet, and it is set True at the end. Any other
    ''' intClick value only toggles m_blnCell.
    ''' </summary>
    Private Sub DataInit(ByVal intClick As Integer)
        Dim dv As DataView
        Dim drv As DataRowView
        Dim strFilter As String
        Dim drDoc() As DataRow
        Dim intRow As Integer = 1
        Dim alID As New ArrayList

        m_blnCell = False
        Select Case intClick

            Case BTN_DOC '评估报告

                ' The report view needs an open project, because report names and the report
                ' folder come from the project. Without one the grid is left as it was.
                If G_ProjectFileName <> "" Then

                    ' Tabs 4, 5 and 6 belong to the report, template and variable views; each
                    ' branch activates its own and clears the other two.
                    SetActiveTab(4, True)
                    SetActiveTab(5, False)
                    SetActiveTab(6, False)

                    SetBtnVisible(BTN_EDIT, True)
                    SetBtnVisible(BTN_DEL, False)
                    SetBtnVisible(BTN_INPUT, False)
                    SetBtnVisible(BTN_BACKUP, False)

                    AddMenuBtn("生成评估报告", True, BTN_ADD)
                    AddMenuBtn("报告再生成", True, BTN_UPDATE)
                    AddMenuBtn("导出评估报告", True, BTN_OUTPUT)
                    AddMenuBtn("报告删除", True, BTN_DEL)
                    AddMenuBtn("评估报告文件夹", True, BTN_FOLDER_REPORT)
                    AddMenuBtn("模板文件夹", True, BTN_MODEL)

                    strTableName = "DOC_DocManager"
                    m_AttitWidth = Me.Width
                    m_blnCell = False
                    basFlexGird.Initialize(cfgDoc_Temp_Var, 1, 7, 1, 1, 30, 0)

                    ' Widths are percentages of the form width: 5 + 45 + 15 + 10 + 25 = 100. A
                    ' form 1000 wide gives columns of 50, 450, 150, 100 and 250, and the ID column
                    ' gets width 0.
                    basFlexGird.SetColData(cfgDoc_Temp_Var, FD_ROWNO, FD_ROWNUM, CInt(m_AttitWidth * 5 / 100), CELL_NUMBER, "", "", False, True, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, FD_UIDNO, FD_UID, 0, CELL_OBJECT, "", "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, FD_DOC_NAME, FD_NAME_DOC, CInt(m_AttitWidth * 45 / 100), CELL_OBJECT, True, "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, FD_DOC_TEMNAME, FD_NAME_TEM, CInt(m_AttitWidth * 15 / 100), CELL_OBJECT, "", "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, FD_DOC_DATE, FD_DATE_DOC, CInt(m_AttitWidth * 10 / 100), CELL_DATE, "", "", False, False, False)
                    basFlexGird.SetColData(cfgDoc_Temp_Var, FD_DOC_DESCRIBE, FD_DESCRIBE, CInt(m_AttitWidth * 25 / 100), CELL_TEXTSTRING, "", "", False, False, False)

                    cfgDoc_Temp_Var.Cols(FD_ROWNO).AllowEditing = False
                    cfgDoc_Temp_Var.Cols(FD_ROWNO).TextAlign = TextAlignEnum.CenterCenter
                    cfgDoc_Temp_Var.Cols(FD_UIDNO).AllowEditing = False

                    cfgDoc_Temp_Var.Cols(FD_DOC_NAME).AllowEditing = False
                    cfgDoc_Temp_Var.Cols(FD_DOC_TEMNAME).AllowEditing = False
                    cfgDoc_Temp_Var.Cols(FD_DOC_DATE).AllowEditing = False
                    ' Only the description can be edited inline. Its edits reach DOCDescribe
                    ' through CellChanged.
                    cfgDoc_Temp_Var.Cols(FD_DOC_DESCRIBE).AllowEditing = True

                    ' One row for each template of this group, whether or not a report exists for
                    ' it.
                    strFilter = "PRJTEMNoID='" & m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID").ToString & "'"
                    dv = New DataView(m_dsDoc.Tables("TEM_TemManager"))
                    dv.RowFilter = strFilter
                    ' Row 0 is the header, so N templates need N + 1 rows and data starts at
                    ' intRow = 1.
                    cfgDoc_Temp_Var.Rows.Count = dv.Count + 1
                    For Each drv In dv
                        cfgDoc_Temp_Var.Item(intRow, FD_ROWNO) = intRow
                        ' A report belongs to a template when its DOC_TEMRowNo equals the
                        ' template's TEMRowID. Only the first match is shown.
                        strFilter = String.Format("{0} = '{1}'", "DOC_TEMRowNo", drv("TEMRowID").ToString)
                        drDoc = m_dsDoc.Tables("DOC_DocManager").Select(strFilter)
                        Dim strComName As String = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)("PISubjectNo"), ""))
                        If drDoc.Length > 0 Then
                            cfgDoc_Temp_Var.Item(intRow, 1) = drDoc(0)("DOCRowID")
                            cfgDoc_Temp_Var.Item(intRow, FD_DOC_NAME) = RTrim(drDoc(0)("DOCName"))
                            cfgDoc_Temp_Var.Item(intRow, FD_DOC_TEMNAME) = drv("TEMName")
                            cfgDoc_Temp_Var.Item(intRow, FD_DOC_DATE) = RTrim(CString(drDoc(0)("DOCDate"), ""))
                            cfgDoc_Temp_Var.Item(intRow, FD_DOC_DESCRIBE) = RTrim(CString(drDoc(0)("DOCDescribe"), ""))
                            SetRowStyle(intRow, CELL_STYLE_NORMAL)
                        Else
                            ' No report yet. The ID cell stays Nothing, which CellChanged later
                            ' takes as the sign to create the DOC_DocManager row. The name
                            ' defaults to <PISubjectNo>_评估报告_<template name> and the date shows
                            ' ******.
                            cfgDoc_Temp_Var.Item(intRow, 1) = Nothing
                            cfgDoc_Temp_Var.Item(intRow, FD_DOC_NAME) = RTrim((strComName & "_评估报告_") & drv("TEMName"))
                            cfgDoc_Temp_Var.Item(intRow, FD_DOC_TEMNAME) = drv("TEMName")
                            cfgDoc_Temp_Var.Item(intRow, FD_DOC_DATE) = "******"
                            cfgDoc_Temp_Var.Item(intRow, FD_DOC_DESCRIBE) = ""
                            SetRowStyle(intRow, CELL_STYLE_NOTDATA)
                        End If
                        intRow = intRow + 1
                    Next drv
                    cfgDoc_Temp_Var.SelectionMode = SelectionModeEnum.ListBox
                    m_blnCell = True
                End If

            Case BTN_TEMPLATE '"模板列表"

                SetActiveTab(4, False)
                SetActiveTab(5, True)
                SetActiveTab(6, False)
                SetBtnVisible(BTN_EDIT, True)
                SetBtnVisible(BTN_DEL, True)
                SetBtnVisible(BTN_INPUT, True)
                SetBtnVisible(BTN_BACKUP, True)

                ReNameMenuBtn("新建", BTN_ADD)

                strTableName = "TEM_TemManager"
                m_AttitWidth = Me.Width
                m_blnCell = False
                basFlexGird.Initialize(cfgDoc_Temp_Var, 1, 6, 1, 1, 30, 0)
                ' Widths here add up to 5 + 25 + 15 + 54 = 99 percent; the ID and group columns
                ' get width 0.
                basFlexGird.SetColData(cfgDoc_Temp_Var, FD_ROWNO, FD_ROWNUM, CInt(m_AttitWidth * 5 / 100), CELL_NUMBER, "", "", False, False, True)
                basFlexGird.SetColData(cfgDoc_Temp_Var, FD_UIDNO, FD_UID, 0, CELL_OBJECT, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, FD_TEM_NAME, FD_NAME_TEM, CInt(m_AttitWidth * 25 / 100), CELL_OBJECT, True, "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, FD_TEM_DATE, FD_DATE_TEM, CInt(m_AttitWidth * 15 / 100), CELL_DATE, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, FD_TEM_DESCRIBE, FD_DESCRIBE, CInt(m_AttitWidth * 54 / 100), CELL_TEXTSTRING, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, FD_TEM_PRJTEMID, "PRJTEMID", 0, CELL_OBJECT, "", "", False, False, False)

                cfgDoc_Temp_Var.Cols(FD_ROWNO).AllowEditing = False
                cfgDoc_Temp_Var.Cols(FD_ROWNO).TextAlign = TextAlignEnum.CenterCenter
                cfgDoc_Temp_Var.Cols(FD_UIDNO).AllowEditing = False

                cfgDoc_Temp_Var.Cols(FD_TEM_NAME).AllowEditing = False
                cfgDoc_Temp_Var.Cols(FD_TEM_DATE).AllowEditing = False
                cfgDoc_Temp_Var.Cols(FD_TEM_DESCRIBE).AllowEditing = True
                cfgDoc_Temp_Var.Cols(FD_TEM_PRJTEMID).AllowEditing = False

                strFilter = "PRJTEMNoID='" & m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID").ToString & "'"

                dv = New DataView(m_dsDoc.Tables("TEM_TemManager"))
                dv.RowFilter = strFilter
                cfgDoc_Temp_Var.Rows.Count = dv.Count + 1
                For Each drv In dv
                    cfgDoc_Temp_Var.Item(intRow, 0) = intRow
                    cfgDoc_Temp_Var.Item(intRow, 1) = drv("TEMRowID")
                    cfgDoc_Temp_Var.Item(intRow, FD_TEM_NAME) = RTrim(drv("TEMName"))
                    cfgDoc_Temp_Var.Item(intRow, FD_TEM_DATE) = RTrim(CString(drv("TEMDate"), ""))
                    cfgDoc_Temp_Var.Item(intRow, FD_TEM_DESCRIBE) = RTrim(CString(drv("TEMDescribe"), ""))
                    cfgDoc_Temp_Var.Item(intRow, FD_TEM_PRJTEMID) = RTrim(CString(drv("PRJTEMNoID"), ""))
                    intRow = intRow + 1
                Next drv
                cfgDoc_Temp_Var.SelectionMode = SelectionModeEnum.ListBox

                m_blnCell = True

            Case BTN_VARIABLE  '"变量列表"
                SetActiveTab(4, False)
                SetActiveTab(5, False)
                SetActiveTab(6, True)

                SetBtnVisible(BTN_EDIT, True)
                SetBtnVisible(BTN_DEL, True)
                SetBtnVisible(BTN_INPUT, False)
                SetBtnVisible(BTN_BACKUP, False)

                ReNameMenuBtn("添加", BTN_ADD)

                strTableName = "VAR_VarManager"
                m_AttitWidth = Me.Width
                basFlexGird.Initialize(cfgDoc_Temp_Var, 1, 7, 1, 1, 30, 0)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 0, FD_ROWNUM, CInt(m_AttitWidth * 5 / 100), CELL_NUMBER, "", "", False, False, True)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 1, FD_UID, 0, CELL_OBJECT, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 2, FD_NAME_VAR, CInt(m_AttitWidth * 20 / 100), CELL_OBJECT, True, "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 3, FD_DATA_VAR, CInt(m_AttitWidth * 20 / 100), CELL_OBJECT, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 4, FD_DESCRIBE, CInt(m_AttitWidth * 54 / 100), CELL_TEXTSTRING, "", "", False, False, False)
                basFlexGird.SetColData(cfgDoc_Temp_Var, 5, "PRJTEMID", 0, CELL_OBJECT, "", "", False, False, False)
                ' Column 6 carries VARRowState. An empty value marks a user variable; a value
                ' marks a system variable made by frmDoc_Load, which cannot be deleted and keeps
                ' its formula when edited.
                basFlexGird.SetColData(cfgDoc_Temp_Var, 6, "ROWSTATE", 0, CELL_OBJECT, "", "", False, False, False)

                cfgDoc_Temp_Var.Cols(0).AllowEditing = False
                cfgDoc_Temp_Var.Cols(0).TextAlign = TextAlignEnum.CenterCenter
                cfgDoc_Temp_Var.Cols(1).AllowEditing = False
                cfgDoc_Temp_Var.Cols(2).AllowEditing = False
                cfgDoc_Temp_Var.Cols(3).AllowEditing = False
                cfgDoc_Temp_Var.Cols(4).AllowEditing = True

                strFilter = "PRJTEMNoID='" & m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID").ToString & "'"
                Dim strRowFomula As String
                Dim intColumn As Integer
                Dim intRows As Integer
                dv = New DataView(m_dsDoc.Tables("VAR_VarManager"))
                dv.RowFilter = strFilter
                ' Variables are listed in name order, and the row numbers follow that order.
                dv.Sort = "VARName ASC"
                cfgDoc_Temp_Var.Rows.Count = dv.Count + 1
                For Each drv In dv
                    cfgDoc_Temp_Var.Item(intRow, 0) = intRow
                    cfgDoc_Temp_Var.Item(intRow, 1) = drv("VARRowNoID")
                    cfgDoc_Temp_Var.Item(intRow, 2) = RTrim(CString(drv("VARName"), ""))
                    ' User formulas are stored in their database form and converted for display.
                    ' The cell is passed ByRef, so VB copies the converted text back into it.
                    ' System variables store a bare column name and are shown as "=" followed by
                    ' that name.
                    If CString(drv("VARRowState"), "") = "" Then
                        cfgDoc_Temp_Var.Item(intRow, 3) = RTrim(CString(drv("VARFomula"), ""))
                        ChangeFormulaToShow(cfgDoc_Temp_Var.Item(intRow, 3))
                    Else
                        cfgDoc_Temp_Var.Item(intRow, 3) = "=" & RTrim(CString(drv("VARFomula"), ""))
                    End If

                    cfgDoc_Temp_Var.Item(intRow, 4) = RTrim(CString(drv("TEMDescribe"), ""))
                    cfgDoc_Temp_Var.Item(intRow, 5) = RTrim(CString(drv("PRJTEMNoID"), ""))
                    cfgDoc_Temp_Var.Item(intRow, 6) = RTrim(CString(drv("VARRowState"), ""))
                    intRow += 1
                Next drv
                cfgDoc_Temp_Var.SelectionMode = SelectionModeEnum.ListBox

        End Select
        m_blnCell = True

    End Sub

    ''' <summary>
    ''' Creates the system variables once per group, makes sure the template folder exists, then
    ''' builds the first view: the report view when a project is open, otherwise the template view.
    ''' </summary>
    Private Sub frmDoc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim blnPathExists As Boolean
        Dim mydts As DataSet
        Dim drNewVar As DataRow
        Dim strTemName As String
        Dim strTemPath As String
        Dim dsTem As DataTable = New DataTable

        '评估报告变量
        Dim tiples1(9) As String
        ' The tiples arrays hold variable name suffixes and the tips arrays their descriptions,
        ' paired by index. The three groups become variables with VARRowState 1, 2 and 3, each
        ' named T0_ plus the suffix.
        tiples1(0) = "XMBH"
        tiples1(1) = "XMMC"
        tiples1(2) = "ZCZYDW"
        tiples1(3) = "WTF"
        tiples1(4) = "PGXMFZR"
        tiples1(5) = "QZZCZCPGS"
        tiples1(6) = "PGJZR"
        tiples1(7) = "PGFF"
        tiples1(8) = "PGJG"
        tiples1(9) = "FDDBR"
        Dim arrTemName1(9) As String
        arrTemName1 = tiples1
        '评估机构变量
        Dim tiples2(16) As String
        tiples2(0) = "QYMC"
        tiples2(1) = "QYDZ"
        tiples2(2) = "FRDB"
        tiples2(3) = "QYDH"
        tiples2(4) = "ZYFXMFZR"
        tiples2(5) = "QYXZ"
        tiples2(6) = "SSHY"
        tiples2(7) = "SJZGBM"
        tiples2(8) = "LXR"
        tiples2(9) = "JYFW"
        tiples2(10) = "QYSSHYJJ"
        tiples2(11) = "QSNJJ"
        tiples2(12) = "ZCTSX"
        tiples2(13) = "ZDWTJS"
        tiples2(14) = "PGMD"
        tiples2(15) = "PGFW"
        tiples2(16) = "BZ"
        Dim arrTemName2(16) As String
        arrTemName2 = tiples2
        '人员信息变量
        Dim tiples3(1) As String
        tiples3(0) = "TBRY"
        tiples3(1) = "PGRY"
        Dim arrTemName3(1) As String
        arrTemName3 = tiples3


        Dim tips1(9) As String
        tips1(0) = "项目编号"
        tips1(1) = "项目名称"
        tips1(2) = "资产占有单位"
        tips1(3) = "委托方"
        tips1(4) = "评估项目负责人"
        tips1(5) = "签字注册资产评估师"
        tips1(6) = "评估基准日"
        tips1(7) = "评估方法"
        tips1(8) = "评估机构"
        tips1(9) = "法定代表人"
        Dim arrTem1(9) As String
        arrTem1 = tips1

        Dim tips2(16) As String
        tips2(0) = "企业名称"
        tips2(1) = "企业地址"
        tips2(2) = "法人代表"
        tips2(3) = "企业电话"
        tips2(4) = "资产占有方项目负责人"
        tips2(5) = "企业性质"
        tips2(6) = "所属行业"
        tips2(7) = "上级主管部门"
        tips2(8) = "联系人"
        tips2(9) = "经营范围"
        tips2(10) = "企业所属行业简介"
        tips2(11) = "前三年经营状况简介"
        tips2(12) = "本次评估涉及的资产特殊性"
        tips2(13) = "重大问题揭示"
        tips2(14) = "评估目的"
        tips2(15) = "评估范围"
        tips2(16) = "备注"
        Dim arrTem2(16) As String
        arrTem2 = tips2

        Dim tips3(1) As String
        tips3(0) = "填表人员"
        tips3(1) = "评估人员"
        Dim arrTem3(1) As String
        arrTem3 = tips3

        Dim strFilter As String

        ' Creation runs only when the group has no variable with VARRowState set. Once any system
        ' variable exists, the three loops are skipped on later loads.
        strFilter = String.Format("{0} = '{1}' And {2} Not Is null", "PRJTEMNoID", m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID"), "VARRowState")
        If m_dsDoc.Tables("VAR_VarManager").Select(strFilter).Length = 0 Then
            If G_ProjectFileName <> "" Then

                '添加资产占有单位项目信息变量
                Dim i As Integer
                Dim intColumn As Integer
                Dim strFieldName As String

                ' i indexes the fixed name and description lists: the nth column besides PIUID,
                ' PISubjectLock and PIPassword gets the nth name (the first becomes T0_XMBH); the
                ' columns past the 10 names get no variable.
                i = 0
                For intColumn = 0 To G_DataSet.Tables("INF_ProjectInf").Columns.Count - 1
                    strFieldName = G_DataSet.Tables("INF_ProjectInf").Columns(intColumn).ColumnName
                    If strFieldName = "PIUID" Then
                        Continue For
                    ElseIf strFieldName = "PISubjectLock" Then
                        Continue For
                    ElseIf strFieldName = "PIPassword" Then
                        Continue For
                    ElseIf i > UBound(arrTemName1) Then
                        Exit For
                    End If
                    drNewVar = m_dsDoc.Tables("VAR_VarManager").NewRow
                    drNewVar("VARRowNoID") = System.Guid.NewGuid
                    drNewVar("VARName") = "T0_" & arrTemName1(i)
                    ' The formula of a system variable is the name of its source column, which is
                    ' read when a report is filled.
                    drNewVar("VARFomula") = G_DataSet.Tables("INF_ProjectInf").Columns(intColumn).ColumnName
                    drNewVar("TEMDescribe") = arrTem1(i)
                    ' State 1 makes GetFormulaData read this column from row 0 of INF_ProjectInf.
                    drNewVar("VARRowState") = 1
                    drNewVar("PRJTEMNoID") = m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID")
                    m_dsDoc.Tables("VAR_VarManager").Rows.Add(drNewVar)
                    i = i + 1
                Next intColumn

                '添加资产评估机构信息变量
                i = 0
                ' Count - 2 leaves out the table's last column; the first 17 columns besides
                ' PIUID get the 17 names, the columns past them no variable.
                For intColumn = 0 To G_DataSet.Tables("INF_AssetFirmInf").Columns.Count - 2
                    strFieldName = G_DataSet.Tables("INF_AssetFirmInf").Columns(intColumn).ColumnName
                    If strFieldName = "PIUID" Then
                        Continue For
                    ElseIf i > UBound(arrTemName2) Then
                        Exit For
                    End If
                    drNewVar = m_dsDoc.Tables("VAR_VarManager").NewRow
                    drNewVar("VARRowNoID") = System.Guid.NewGuid
                    drNewVar("VARName") = "T0_" & arrTemName2(i)
                    drNewVar("VARFomula") = G_DataSet.Tables("INF_AssetFirmInf").Columns(intColumn).ColumnName
                    drNewVar("TEMDescribe") = arrTem2(i)
                    ' State 2 makes GetFormulaData read this column from row 0 of
                    ' INF_AssetFirmInf.
                    drNewVar("VARRowState") = 2
                    drNewVar("PRJTEMNoID") = m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID")
                    m_dsDoc.Tables("VAR_VarManager").Rows.Add(drNewVar)
                    i = i + 1
                Next intColumn

                '添加人员信息变量
                i = 0
                ' Here too the last column is left out, and TBUID is skipped. Each remaining
                ' column takes the next name from arrTemName3.
                For intColumn = 0 To G_DataSet.Tables("INF_EvaluateInf").Columns.Count - 2
                    strFieldName = G_DataSet.Tables("INF_EvaluateInf").Columns(intColumn).ColumnName
                    If strFieldName = "TBUID" Then
                        Continue For
                    End If
                    drNewVar = m_dsDoc.Tables("VAR_VarManager").NewRow
                    drNewVar("VARRowNoID") = System.Guid.NewGuid
                    drNewVar("VARName") = "T0_" & arrTemName3(i)
                    drNewVar("VARFomula") = G_DataSet.Tables("INF_EvaluateInf").Columns(intColumn).ColumnName
                    drNewVar("TEMDescribe") = arrTem3(i)
                    ' State 3 makes GetFormulaData merge this column over all INF_EvaluateInf rows
                    ' through ChooseValue.
                    drNewVar("VARRowState") = 3
                    drNewVar("PRJTEMNoID") = m_dsDoc.Tables("TemplateInf").Rows(0)("TEUID")
                    m_dsDoc.Tables("VAR_VarManager").Rows.Add(drNewVar)
                    i = i + 1
                Next intColumn
            End If
            ' The variable table is saved and accepted even without a project, so the new rows are
            ' kept in SysCommon.dat in the current directory. On their own they do not make
            ' frmDoc_Closed ask to save.
            basDBInOut.SavePrj(Directory.GetCurrentDirectory & "\SysCommon.dat", m_dsDoc.Tables("VAR_VarManager"))
            m_dsDoc.Tables("VAR_VarManager").AcceptChanges()
        End If

        strTemClip = RTrim(m_dsDoc.Tables("TemplateInf").Rows(0)("TEUName"))

        m_strTemSavePath = Path.Combine(m_strTemSavePath, RTrim(strTemClip))
        '创建根目录下的Tem目录
        If blnPathExists = Directory.Exists(m_strTemSavePath) Then
            Directory.CreateDirectory(m_strTemSavePath)
        End If
        FormInit()

        If G_ProjectFileName <> "" Then
            DataInit(BTN_DOC)
        Else
            DataInit(BTN_TEMPLATE)
        End If
    End Sub

    Private Sub frmDoc_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim strTextSplit(3) As String
        Me.Cursor = Cursors.WaitCursor
        Dim i As Integer

        ' Asks to save when m_dsDoc has unsaved changes. Word is then quit with alerts off so it
        ' shows no prompt of its own, and any error while quitting is ignored.
        If m_dsDoc.HasChanges Then
            If MsgBox("数据已改变，是否保存？", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                Call SaveData()
            End If
        End If
        Me.Cursor = Cursors.Default
        If Not m_ObjWordApp Is Nothing Then
            i = 0
            Try
                m_ObjWordApp.DisplayAlerts = Word.WdAlertLevel.wdAlertsNone
                m_ObjWordApp.Quit()
                ' The reference is dropped and the generation holding the wrapper is collected, so
                ' the COM object is released before the form goes away.
                i = GC.GetGeneration(m_ObjWordApp)
                m_ObjWordApp = Nothing
                GC.Collect(i)
            Catch exp As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' The three view ids rebuild the grid through DataInit, keeping and restoring the current
    ''' selection around the rebuild. Every other id goes to ButtonClick, which acts on the current
    ''' view.
    ''' </summary>
    Private Sub frmDoc_Button_Click(ByVal intClick As Int32) Handles MyBase.Button_Click
        Dim objRange As C1.Win.C1FlexGrid.CellRange
        Dim intCount As Integer
        Dim strTextSplit(2) As String
        strTextSplit(0) = "TEM_TemManager"
        strTextSplit(1) = "VAR_VarManager"
        strTextSplit(2) = "INF_Relation"

        Select Case intClick
            Case BTN_DOC '评估报告
                Me.Cursor = Cursors.WaitCursor
                objRange = cfgDoc_Temp_Var.Selection
                cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                cfgDoc_Temp_Var.Select(objRange, True)
                DataInit(BTN_DOC)
                Me.Cursor = Cursors.Default

            Case BTN_TEMPLATE '"模板列表"
                Me.Cursor = Cursors.WaitCursor
                objRange = cfgDoc_Temp_Var.Selection
                cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                cfgDoc_Temp_Var.Select(objRange, True)
                DataInit(BTN_TEMPLATE)
                Me.Cursor = Cursors.Default

            Case BTN_VARIABLE  '"变量列表"
                Me.Cursor = Cursors.WaitCursor
                objRange = cfgDoc_Temp_Var.Selection
                cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                cfgDoc_Temp_Var.Select(objRange, True)
                DataInit(BTN_VARIABLE)
                Me.Cursor = Cursors.Default

            Case BTN_ADD '生成报告
                ButtonClick(BTN_ADD)

            Case BTN_UPDATE
                ButtonClick(BTN_UPDATE)

            Case BTN_FOLDER_REPORT
                ButtonClick(BTN_FOLDER_REPORT)

            Case BTN_MODEL
                ButtonClick(BTN_MODEL)


            Case BTN_DEL '删除报告
                ButtonClick(BTN_DEL)

            Case BTN_EDIT '编辑报告
                ButtonClick(BTN_EDIT)

            Case BTN_INPUT '导入报告
                ButtonClick(BTN_INPUT)

            Case BTN_OUTPUT
                ButtonClick(BTN_OUTPUT)

                '备份
            Case BTN_BACKUP
                ButtonClick(BTN_BACKUP)
        End Select

    End Sub

    '重新设计的Sub
    Private Sub ButtonClick(ByVal intClick As Integer)
        ' ButtonClick performs a button's action for the view named by strTableName. The outer
        ' Select picks the view and the inner one the button, so a button without a case in the
        ' current view does nothing. Any exception lands in the Catch at the end, which shows a
        ' message chosen by button and view.
        Dim strTemName As String
        Dim strDocPath As String
        Dim strDocTemName As String
        Dim blnError As Boolean

        Dim strMsg As String
        Dim drNewDoc As DataRow
        Dim dates As DateTime
        Dim guidNew As Guid
        Dim intRowNo As Integer
        Dim imRow As Integer
        Dim drVar As DataRow
        Dim drTemp As DataRow
        Dim drDoc As DataRow
        Dim drVarRow As DataRow
        Dim objRow As C1.Win.C1FlexGrid.Row
        Dim d As Object
        Dim dirFile As System.IO.DirectoryInfo
        Dim strName As String
        Dim dsTem As DataTable
        Dim dataView As DataView
        Dim openFileDlg As System.Windows.Forms.OpenFileDialog = New OpenFileDialog
        Dim objStream As Stream

        Dim strSourceFilePath As String
        Dim strTargetFilePath As String
        Dim strSourcePath As String
        Dim strTargetPath As String
        Try

            intRowNo = 0
            imRow = 0
            dates = Now.Date


            Select Case strTableName
                Case "TEM_TemManager"
                    Dim strFilePath As String = m_strTemSavePath
                    Dim TemName As String
                    ' The group name, read from G_DataSet's TemplateInf, picks the sample document
                    ' of this group. BTN_BACKUP copies that sample back into the template folder,
                    ' and BTN_DEL refuses to delete a template with the same file name.
                    TemName = Trim(G_DataSet.Tables("TemplateInf").Rows(0)("TEUName"))
                    Select Case TemName
                        Case "标准会计制度"
                            strSourceFilePath = "标准会计制度_报告样板.doc"
                        Case "新会计制度"
                            strSourceFilePath = "新会计制度_报告样板.doc"
                        Case "新准则会计制度"
                            strSourceFilePath = "新准则会计制度_报告样板.doc"
                        Case "新准则中评协格式"
                            strSourceFilePath = "新准则中评协格式_报告样板.doc"
                        Case Else
                    End Select

                    Select Case intClick


                        ' Restores the sample. The copy in the template folder is deleted and the
                        ' one from the system template path is copied in its place; a file that is
                        ' still open ends in the Catch with a hint to close Word.
                        Case BTN_BACKUP '复原样板由复原该模板的Ｗord样板文档
                            Result = MessageBox.Show("确定要复原报告样板吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                            If Result = DialogResult.Yes Then
                                Try
                                    strSourcePath = Path.Combine(G_RegInfo.strTemplatePath, strSourceFilePath)
                                    strTargetPath = Path.Combine(strFilePath, strSourceFilePath)
                                    If Not File.Exists(strSourcePath) Then
                                        MsgBox("报告样板不存在，无法复原!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
                                        Return
                                    End If
                                    If File.Exists(strTargetPath) Then
                                        Kill(strTargetPath)
                                    End If
                                    File.Copy(strSourcePath, strTargetPath)
                                    MsgBox("报告样板复原成功!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "复原")
                                Catch ex As Exception
                                    Result = MessageBox.Show(strSourceFilePath & "正在被其他程序使用无法删除，请关闭所有WORD文档后再试！", MESSENGE_TITLE_CULE, _
                       MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End Try
                            End If

                        Case BTN_INPUT '导入报告
                            ' Row 0 is the header and a value below 0 means no selection, so <= 0
                            ' means there is no template to import into.
                            If cfgDoc_Temp_Var.Row <= 0 Then
                                Result = MessageBox.Show("对不起，您没有可以导入的模板！", MESSENGE_TITLE_ERROR, _
                                   MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Return
                            End If
                            intRowNo = cfgDoc_Temp_Var.Row
                            strTemName = RTrim(CType(cfgDoc_Temp_Var.GetData(intRowNo, FD_TEM_NAME), String))
                            intRowNo = cfgDoc_Temp_Var.Rows.Count - 1
                            strDocPath = Path.Combine(strFilePath, strTemName)
                            ' Imports only into a template file that already exists. Its whole
                            ' content is replaced by the whole content of a chosen .doc file.
                            If File.Exists(strDocPath) Then
                                Result = MessageBox.Show("原模版中数据将被清除，确实要导入吗？", MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, _
                              MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                                If Result = DialogResult.No Then
                                    Return
                                End If
                                openFileDlg = New OpenFileDialog
                                openFileDlg.Filter = "word文件 (*.doc)|*.doc"
                                openFileDlg.Title = "请选择需要导入的word文件"
                                openFileDlg.RestoreDirectory = True
                                If openFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                    Dim objSourceDocFilePath As String = openFileDlg.FileName
                                    If objSourceDocFilePath = "" Then
                                        MsgBox("文档不存在!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
                                        Exit Sub
                                    End If
                                    ' Missing.Value leaves each optional argument of
                                    ' Documents.Open at Word's default.
                                    Dim ObjRead As Object = System.Reflection.Missing.Value

                                    Dim objSourceWordDocument As Word.Document

                                    Try
                                        If m_ObjWordApp Is Nothing Then
                                            m_ObjWordApp = New Word.Application
                                        End If
                                        ' Opens the source read-only and hidden, through the third
                                        ' and twelfth arguments. A COMException, as when the
                                        ' stored Word instance has gone, gets one retry in a new
                                        ' instance.
                                        objSourceWordDocument = m_ObjWordApp.Documents.Open(objSourceDocFilePath, ObjRead, True, ObjRead, ObjRead, ObjRead, ObjRead, _
                                           ObjRead, ObjRead, ObjRead, ObjRead, False)
                                    Catch ex As COMException
                                        m_ObjWordApp = Nothing
                                        m_ObjWordApp = New Word.Application
                                        objSourceWordDocument = m_ObjWordApp.Documents.Open(objSourceDocFilePath, ObjRead, True, ObjRead, ObjRead, ObjRead, ObjRead, _
                                           ObjRead, ObjRead, ObjRead, ObjRead, False)
                                    End Try

                                    Dim objTargetWordDocument As Word.Document
                                    ' The target opens writable and hidden in the same Word
                                    ' instance as the source.
                                    objTargetWordDocument = m_ObjWordApp.Documents.Open(strDocPath, ObjRead, False, ObjRead, ObjRead, ObjRead, _
                                     ObjRead, ObjRead, ObjRead, ObjRead, ObjRead, False)

                                    ' The copy goes through the system clipboard. The whole source
                                    ' range is selected and copied, and pasting onto the whole
                                    ' target range replaces all of the target's content.
                                    objSourceWordDocument.Range(objSourceWordDocument.Range(ObjRead, ObjRead).Start, _
                                       objSourceWordDocument.Range(ObjRead, ObjRead).End).Select()

                                    m_ObjWordApp.Selection.Copy()

                                    objTargetWordDocument.Range(objTargetWordDocument.Range(ObjRead, ObjRead).Start, _
                                       objTargetWordDocument.Range(ObjRead, ObjRead).End).Select()

                                    objTargetWordDocument.Range(objTargetWordDocument.Range(ObjRead, ObjRead).Start, _
                                       objTargetWordDocument.Range(ObjRead, ObjRead).End).Paste()

                                    ' Both documents are closed, so the hidden Word instance does
                                    ' not keep either file locked.
                                    objTargetWordDocument.Save()
                                    objSourceWordDocument.Close(ObjRead, ObjRead, ObjRead)
                                    objTargetWordDocument.Close(ObjRead, ObjRead, ObjRead)
                                    objSourceWordDocument = Nothing
                                    objTargetWordDocument = Nothing
                                    MsgBox("报告成功导入!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "导入")
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您要导入的模板不存在！", MESSENGE_TITLE_ERROR, _
                                   MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End If

                        Case BTN_ADD '新建报告
                            If Not Directory.Exists(strFilePath) Then
                                Directory.CreateDirectory(strFilePath)
                            End If
                            ' The new-template dialog receives the template folder. An empty
                            ' FileName after OK counts as failure.
                            Dim frmNew As New frmNewDocTemplate(m_strTemSavePath)
                            If frmNew.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                strTemName = frmNew.FileName
                                If strTemName = "" Then
                                    MsgBox("创建新模板文档失败!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text)
                                    Exit Sub
                                End If
                                ' The ID is written before the name, date and group because
                                ' CellChanged creates the TEM_TemManager row on the first write it
                                ' cannot match by ID, and fills fields only once that row exists.
                                ' Column 0 writes are ignored there.
                                objRow = cfgDoc_Temp_Var.Rows.Add()
                                objRow.Item(FD_ROWNO) = objRow.Index
                                guidNew = System.Guid.NewGuid
                                objRow.Item(1) = guidNew
                                objRow.Item(FD_TEM_NAME) = strTemName
                                objRow.Item(FD_TEM_DATE) = dates
                                objRow.Item(FD_TEM_PRJTEMID) = m_guidCondition
                            End If

                        Case BTN_DEL '删除报告
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRowNo = cfgDoc_Temp_Var.Row
                                strTemName = RTrim(CType(cfgDoc_Temp_Var.GetData(intRowNo, FD_TEM_NAME), String))
                                ' A template whose name equals the group's sample file cannot be
                                ' deleted. Result is forced to No so the delete below is skipped.
                                If strSourceFilePath <> strTemName Then
                                    Result = MessageBox.Show("确实要删除" + strTemName + "吗？", MESSENGE_TITLE_CULE, _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)

                                Else
                                    MsgBox("样板报告不能删除!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "警告")
                                    Result = DialogResult.No
                                End If
                                If Result = DialogResult.Yes Then
                                    Try
                                        ' The file is deleted first, so a locked file jumps to the
                                        ' Catch before the DataRow or the grid row changes.
                                        If File.Exists(Path.Combine(strFilePath, strTemName)) Then
                                            Kill(Path.Combine(strFilePath, strTemName))
                                        End If
                                        ' The DataRow, found by the hidden ID, is marked deleted,
                                        ' so SaveData removes it, and the grid row is removed.
                                        drTemp = m_dsDoc.Tables("TEM_TemManager").Rows.Find(cfgDoc_Temp_Var.GetData(intRowNo, FD_UIDNO))
                                        drTemp.Delete()
                                        objRow = cfgDoc_Temp_Var.Rows.Remove(intRowNo)
                                        intCount = cfgDoc_Temp_Var.Rows.Count
                                        ' The rows after the removed one moved up, and each row
                                        ' number drops by 1: removing row 2 of rows 1 to 4 turns 3
                                        ' and 4 into 2 and 3. CellChanged ignores these column 0
                                        ' writes.
                                        Do While intRowNo < intCount
                                            objRow = cfgDoc_Temp_Var.Rows(intRowNo)
                                            With objRow
                                                .Item(0) = .Item(0) - 1
                                            End With
                                            intRowNo = intRowNo + 1
                                        Loop
                                    Catch e As Exception
                                        Result = MessageBox.Show("模板" + strTemName + "正在被其他程序使用，无法删除！", MESSENGE_TITLE_CULE, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End Try
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以删除的模板！", MESSENGE_TITLE_ERROR, _
                                                MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End If

                        Case BTN_EDIT '编辑模板
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRowNo = cfgDoc_Temp_Var.Row
                                strTemName = RTrim(CType(cfgDoc_Temp_Var.GetData(intRowNo, FD_TEM_NAME), String))
                                ' The search runs from the last row up. The first row found with
                                ' this name gets today's date and an empty description, and those
                                ' cell writes update TEMDate and TEMDescribe through CellChanged.
                                intRowNo = cfgDoc_Temp_Var.Rows.Count - 1
                                If File.Exists(Path.Combine(strFilePath, strTemName)) Then
                                    Do While intRowNo > 0
                                        If cfgDoc_Temp_Var.GetData(intRowNo, FD_TEM_NAME) = strTemName Then
                                            objRow = cfgDoc_Temp_Var.Rows(intRowNo)
                                            objRow(FD_TEM_DATE) = dates
                                            objRow(FD_TEM_DESCRIBE) = ""
                                            Exit Do
                                        End If
                                        intRowNo = intRowNo - 1
                                    Loop
                                    ' The file is opened through the shell with its associated
                                    ' program, and the form does not wait for that process.
                                    Dim psiWord As New System.Diagnostics.ProcessStartInfo
                                    psiWord.FileName = Path.Combine(strFilePath, strTemName)
                                    psiWord.UseShellExecute = True
                                    OpenWithDesktop(psiWord)
                                    Dim pWordwait As Process = System.Diagnostics.Process.Start(psiWord)
                                Else
                                    Result = MessageBox.Show("对不起，您要编辑的模板不存在！", MESSENGE_TITLE_ERROR, _
                                          MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以编辑的模板！", MESSENGE_TITLE_ERROR, _
                                                      MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End If

                    End Select

                Case "VAR_VarManager"  '变量管理
                    Select Case intClick
                        Case BTN_ADD '新建变量
                            Dim frmVarFm As New frmVarFormula(m_dsDoc)
                            If frmVarFm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                Dim strVarName As String
                                Dim strVarFormula As String
                                strVarName = frmVarFm.VariableName
                                strVarFormula = frmVarFm.Formula
                                ' strFormulaDB gets the same text and is turned into its database
                                ' form in place by ChangeFormulaToDB, ready for CellChanged to
                                ' store when the formula cell is written.
                                strFormulaDB = frmVarFm.Formula
                                Dim strFilter As String
                                ' A name only needs to be unique within this group.
                                strFilter = String.Concat("VARName='", strVarName, "'" & " And PRJTEMNoID='" & m_guidCondition.ToString & "'")

                                ' Checks run in this order: syntax with CheckFormula, then
                                ' resolving references with ChangeFormulaToDB, then the duplicate
                                ' name. The grid row is added only when all three pass.
                                If CheckFormula(strVarFormula) Then
                                    Dim intret As Integer

                                    intret = ChangeFormulaToDB(strFormulaDB)
                                    If intret = 0 Then
                                        If m_dsDoc.Tables("VAR_VarManager").Select(strFilter).Length = 0 Then
                                            ' Writing the ID first makes CellChanged create the
                                            ' VAR_VarManager row. The name, formula and group
                                            ' writes then fill VARName, VARFomula (from
                                            ' strFormulaDB) and PRJTEMNoID. VARRowState stays
                                            ' empty, which marks a user variable.
                                            objRow = cfgDoc_Temp_Var.Rows.Add()
                                            objRow.Item(FD_ROWNO) = objRow.Index
                                            guidNew = System.Guid.NewGuid
                                            objRow.Item(FD_UIDNO) = guidNew
                                            objRow.Item(FD_VAR_NAME) = strVarName
                                            objRow.Item(FD_VAR_DATA) = strVarFormula
                                            objRow.Item(FD_VAR_PRJTEMID) = m_guidCondition
                                        Else
                                            Result = MessageBox.Show("变量名 " & strVarName & " 已存在！", _
                                            "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If
                                    Else
                                        Result = MessageBox.Show("公式 " & strVarFormula & " 中变量错误！", _
                                        "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If

                                Else
                                    Result = MessageBox.Show("公式 " & strVarFormula & " 格式错误！", _
                                    "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If
                            End If

                        Case BTN_DEL '删除变量
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRowNo = cfgDoc_Temp_Var.Row
                                Result = MessageBox.Show("确实要删除变量" & cfgDoc_Temp_Var.GetData(intRowNo, FD_VAR_NAME) & "吗？", _
                               MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)

                                If Result = DialogResult.Yes Then
                                    ' Column 6 holds VARRowState; only rows with none, the user
                                    ' variables, may be deleted. Renumbering then works as in the
                                    ' template delete.
                                    If cfgDoc_Temp_Var.GetData(intRowNo, 6) = "" Then

                                        drVar = m_dsDoc.Tables("VAR_VarManager").Rows.Find(cfgDoc_Temp_Var.GetData(intRowNo, FD_UIDNO))
                                        drVar.Delete()
                                        objRow = cfgDoc_Temp_Var.Rows.Remove(intRowNo)
                                        intCount = cfgDoc_Temp_Var.Rows.Count
                                        Do While intRowNo < intCount
                                            objRow = cfgDoc_Temp_Var.Rows(intRowNo)
                                            With objRow
                                                .Item(0) = .Item(0) - 1
                                            End With
                                            intRowNo = intRowNo + 1
                                        Loop
                                    Else
                                        MsgBox("此变量是系统变量不能删除！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示！")
                                    End If
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以删除的变量！", MESSENGE_TITLE_ERROR, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End If

                        Case BTN_EDIT '编辑变量
                            Dim frmVarFm As New frmVarFormula(m_dsDoc)
                            If cfgDoc_Temp_Var.Row > 0 Then
                                ' The dialog opens with the row's current name and its displayed
                                ' formula.
                                frmVarFm.txtVarName.Text = RTrim(cfgDoc_Temp_Var.GetData(cfgDoc_Temp_Var.Row, FD_VAR_NAME))
                                frmVarFm.txtFormula.Text = RTrim(cfgDoc_Temp_Var.GetData(cfgDoc_Temp_Var.Row, FD_VAR_DATA))
                                If frmVarFm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                    Dim strVarName As String
                                    Dim strVarFormula As String
                                    strVarName = frmVarFm.VariableName
                                    strVarFormula = frmVarFm.Formula
                                    Dim strFilter As String
                                    strFilter = String.Concat("VARName='", strVarName, "'" & " And PRJTEMNoID='" & m_guidCondition.ToString & "'")

                                    strFormulaDB = frmVarFm.Formula
                                    ' A name not used in the group can always be saved. A name
                                    ' already used is accepted only when the first column of the
                                    ' matching row equals this grid row's ID, that is, when the
                                    ' variable keeps its own name.
                                    If m_dsDoc.Tables("VAR_VarManager").Select(strFilter).Length = 0 Then
                                        If CheckFormula(strVarFormula) Then
                                            Dim intret As Integer
                                            intret = ChangeFormulaToDB(strFormulaDB)
                                            If intret = 0 Then
                                                objRow = cfgDoc_Temp_Var.Rows(cfgDoc_Temp_Var.Row)
                                                Dim objRange As C1.Win.C1FlexGrid.CellRange
                                                objRange = cfgDoc_Temp_Var.Selection
                                                objRow.Item(FD_VAR_NAME) = strVarName
                                                ' A system variable keeps its formula; only its name
                                                ' is updated.
                                                If CString(cfgDoc_Temp_Var.GetData(cfgDoc_Temp_Var.Row, 6), "") = "" Then
                                                    objRow.Item(FD_VAR_DATA) = strVarFormula
                                                End If
                                                cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                                                cfgDoc_Temp_Var.Select(objRange, True)
                                            Else
                                                Result = MessageBox.Show("公式 " & strVarFormula & " 中变量错误!", _
                                               MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        Else
                                            Result = MessageBox.Show("公式 " & strVarFormula & " 格式错误!", _
                                           MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If


                                    Else
                                        Dim guidUID As Guid
                                        Dim guidRowID As Guid
                                        guidUID = CType(m_dsDoc.Tables("VAR_VarManager").Select(strFilter)(0)(0), Guid)
                                        guidRowID = CType(cfgDoc_Temp_Var.GetData(cfgDoc_Temp_Var.Row, FD_UIDNO), Guid)
                                        If guidUID.Equals(guidRowID) Then
                                            If CheckFormula(strVarFormula) Then
                                                Dim intret As Integer
                                                intret = ChangeFormulaToDB(strFormulaDB)
                                                If intret = 0 Then
                                                    objRow = cfgDoc_Temp_Var.Rows(cfgDoc_Temp_Var.Row)
                                                    Dim objRange As C1.Win.C1FlexGrid.CellRange
                                                    objRange = cfgDoc_Temp_Var.Selection
                                                    objRow.Item(FD_VAR_NAME) = strVarName
                                                    If CString(cfgDoc_Temp_Var.GetData(cfgDoc_Temp_Var.Row, 6), "") = "" Then
                                                        objRow.Item(FD_VAR_DATA) = strVarFormula
                                                    End If
                                                    cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                                                    cfgDoc_Temp_Var.Select(objRange, True)
                                                Else
                                                    Result = MessageBox.Show("公式 " & strVarFormula & " 中变量错误!", _
                                                   "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                End If
                                            Else
                                                Result = MessageBox.Show("公式 " & strVarFormula & " 格式错误!", _
                                               "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If

                                        Else
                                            Result = MessageBox.Show("变量 " & strVarName & " 已存在!", _
                                              "错误！", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If
                                    End If

                                End If

                            Else
                                Result = MessageBox.Show("对不起，您没又可以编辑的变量！", MESSENGE_TITLE_ERROR, _
                                         MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End If
                    End Select

                Case "DOC_DocManager"
                    ' Reports go to <SysDataPath>\Doc\<project file name without folder and last
                    ' four characters>. For C:\data\abc.prj the last separator is at 7 and the
                    ' length is 15, so Substring(8, 15 - 7 - 5) gives abc.
                    strDocSavePath = Path.Combine(Path.Combine(G_RegInfo.strSysDataPath, "Doc"), G_ProjectFileName.Substring(G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1, G_ProjectFileName.Length - G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) - 5))
                    ' From here on strTemName holds the report folder, not a template name.
                    strTemName = strDocSavePath

                    Select Case intClick
                        Case BTN_ADD '生成评估
                            blnAddDoc = True
                            strTemName = strDocSavePath
                            If Not Directory.Exists(strTemName) Then
                                Directory.CreateDirectory(strTemName)
                            End If
                            ' Row 0 is the header, and the cell reads below need a data row.
                            If cfgDoc_Temp_Var.Row < 1 Then
                                Exit Sub
                            End If

                            Dim blnNew As Boolean = False
                            intRowNo = cfgDoc_Temp_Var.Row

                            ' The report file name comes from the grid's report name, and the
                            ' template file from the template-name column joined to the template
                            ' folder.
                            strDocPath = RTrim(CString(cfgDoc_Temp_Var.GetData(intRowNo, FD_DOC_NAME), ""))
                            strDocTemName = RTrim(CString(cfgDoc_Temp_Var.GetData(intRowNo, FD_DOC_TEMNAME), ""))
                            ' An existing report is replaced only after confirmation, because
                            ' generating starts again from the template and drops any edits made
                            ' in the report.
                            If File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                Result = MessageBox.Show("根据报告模板生成新的评估报告。注意：生成的评估报告中将除去对原有评估报告的修改内容。是否继续？", _
                                MESSENGE_TITLE_CULE, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                                If Result = DialogResult.Yes Then
                                    If File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                        ' Word is quit before the delete so the hidden instance
                                        ' does not hold the file open.
                                        Exitword()
                                        Kill(Path.Combine(strTemName, strDocPath))
                                    End If
                                    blnNew = True
                                End If
                            Else
                                Exitword()
                                If File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                    Kill(Path.Combine(strTemName, strDocPath))

                                End If
                                blnNew = True
                            End If
                            If blnNew = True Then
                                ' CreateNewDoc opens the template and saves it under the report
                                ' path. Word's SaveAs leaves that document open under the new
                                ' name, so AddValue finds it already open and fills it.
                                CreateNewDoc(Path.Combine(m_strTemSavePath, strDocTemName), Path.Combine(strTemName, strDocPath))
                                ' On success the date is stamped. When the row has no ID yet, that
                                ' write makes CellChanged create the DOC_DocManager row linked to
                                ' its template, which is how a newly generated report gets its
                                ' record.
                                If AddValue(Path.Combine(strTemName, strDocPath)) = 0 Then
                                    objRow = cfgDoc_Temp_Var.Rows(intRowNo)

                                    objRow(FD_DOC_DATE) = dates
                                    objRow(FD_DOC_DESCRIBE) = ""
                                    SetRowStyle(intRowNo, CELL_STYLE_NORMAL)
                                    MsgBox("报告成功生成!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "生成")
                                Else
                                    MsgBox("报告生成失败!可能是以下原因造成，" & Chr(13) & Chr(10) & _
                                    "1：您的模版已经不存在。" & Chr(13) & Chr(10) & _
                                    "2：您的报告中没有添加可替换的宏变量。" & Chr(13) & Chr(10) & _
                                    "3：您的WORD权限没有开放，请打开WORD－》工具－》宏－》安全性－》可靠发行商，选中‘信任对于Visiual Basic 项目的访问’，按确定即可。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "生成")
                                End If
                            End If

                        Case BTN_UPDATE  '再生成
                            '先判断选择行是否已生成报告了，未生成返回
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRowNo = cfgDoc_Temp_Var.Row
                                strDocPath = RTrim(CType(cfgDoc_Temp_Var.GetData(intRowNo, FD_DOC_NAME), String))
                                strDocSavePath = Path.Combine(Path.Combine(G_RegInfo.strSysDataPath, "Doc"), G_ProjectFileName.Substring(G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1, G_ProjectFileName.Length - G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) - 5))
                                If Not File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                    Result = MessageBox.Show("对不起，您要更新的评估报告还未生成！请先生成评估报告。", MESSENGE_TITLE_ERROR, _
                                       MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您要更新的评估报告还未生成！请先生成评估报告。", MESSENGE_TITLE_ERROR, _
                                   MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End If

                            blnAddDoc = True
                            strTemName = strDocSavePath
                            If cfgDoc_Temp_Var.Row < 1 Then
                                Exit Sub
                            End If

                            Dim blnChange As Boolean = True

                            ' Regenerating starts from the current report instead of the template,
                            ' so text edited in the report stays. Its variable fields are filled
                            ' again because WriteDataToDocument sets only their result text and
                            ' leaves the fields in place.
                            If File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                Dim objAcess As New clsAccessDB()
                                strDocPath = RTrim(CString(cfgDoc_Temp_Var.GetData(intRowNo, FD_DOC_NAME), ""))
                                If blnChange = True Then
                                    Result = MessageBox.Show("根据原有报告再次生成评估报告。注意：生成的评估报告中将保留对原有评估报告的修改内容。", _
                                   MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exitword()
                                    '先把原有Word文档另存到一个临时文件
                                    CreateNewDoc(Path.Combine(strTemName, strDocPath), Path.Combine(Path.GetTempPath, strDocPath))
                                    ' The report can be deleted here because the document Word has
                                    ' open is now the temporary copy.
                                    If File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                        Kill(Path.Combine(strTemName, strDocPath))
                                    End If
                                    '由临时文件重新创建该文档
                                    CreateNewDoc(Path.Combine(Path.GetTempPath, strDocPath), Path.Combine(strTemName, strDocPath))
                                    '向文档中插入值 
                                    If AddValue(Path.Combine(strTemName, strDocPath), intDocOne) = 0 Then
                                        objRow = cfgDoc_Temp_Var.Rows(intRowNo)

                                        objRow(FD_DOC_DATE) = dates
                                        objRow(FD_DOC_DESCRIBE) = ""
                                        SetRowStyle(intRowNo, CELL_STYLE_NORMAL)
                                        MsgBox("报告成功生成!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "生成")
                                    Else
                                        MsgBox("报告生成失败!可能是以下原因造成，" & Chr(13) & Chr(10) & _
                                        "1：您的模版已经不存在。" & Chr(13) & Chr(10) & _
                                        "2：您的报告中没有添加可替换的宏变量。" & Chr(13) & Chr(10) & _
                                        "3：您的WORD权限没有开放，请打开WORD－》工具－》宏－》安全性－》可靠发行商，选中‘信任对于Visiual Basic 项目的访问’，按确定即可。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "生成")
                                    End If

                                End If

                            End If


                        Case BTN_OUTPUT

                            Me.Cursor = Cursors.WaitCursor
                            AcessReportOutput()
                            Me.Cursor = Cursors.Default


                        Case BTN_FOLDER_REPORT
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRowNo = cfgDoc_Temp_Var.Row
                                strDocPath = RTrim(CType(cfgDoc_Temp_Var.GetData(intRowNo, FD_DOC_NAME), String))

                                strDocSavePath = Path.Combine(Path.Combine(G_RegInfo.strSysDataPath, "Doc"), G_ProjectFileName.Substring(G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1, G_ProjectFileName.Length - G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) - 5))
                                If File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                    ' Explorer opens only when the selected report file exists.
                                    ' The folder path is wrapped in quotes so spaces survive.
                                    System.Diagnostics.Process.Start("Explorer.exe", """" & strDocSavePath & """")
                                Else
                                    Result = MessageBox.Show("对不起，您要打开的评估报告文件夹还未生成！请先生成评估报告。", MESSENGE_TITLE_ERROR, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                                End If
                            Else
                                Result = MessageBox.Show("对不起，您要打开的评估报告文件夹还未生成！请先生成评估报告。", MESSENGE_TITLE_ERROR, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End If

                        Case BTN_MODEL
                            ' Opens the Tem folder under the run path, not this group's subfolder.
                            System.Diagnostics.Process.Start("Explorer.exe", """" & Path.Combine(G_RegInfo.strSysRunPath & "\Document\", "Tem") & """")

                        ' Deletes the report file and its DOC_DocManager record. Word is quit
                        ' first so it does not hold the file.
                        Case BTN_DEL '删除报告
                            intRowNo = cfgDoc_Temp_Var.Row
                            strDocPath = RTrim(CType(cfgDoc_Temp_Var.GetData(intRowNo, FD_DOC_NAME), String))
                            Try
                                If File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                    Result = MessageBox.Show("确实要删除" & strDocPath & "吗？", MESSENGE_TITLE_CULE, _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                                    If Result = DialogResult.Yes Then
                                        Exitword()
                                        Kill(Path.Combine(strTemName, strDocPath))
                                        drDoc = m_dsDoc.Tables("DOC_DocManager").Rows.Find(cfgDoc_Temp_Var.GetData(intRowNo, FD_UIDNO))
                                        drDoc.Delete()
                                        objRow = cfgDoc_Temp_Var.Rows(intRowNo)
                                        ' The grid row stays, because every template always has
                                        ' one row in this list. The empty ID, the date and the
                                        ' gray style mark it as not generated.
                                        m_blnCell = False
                                        objRow(FD_UIDNO) = Nothing
                                        objRow(FD_DOC_DATE) = "******"
                                        m_blnCell = True
                                        SetRowStyle(intRowNo, CELL_STYLE_NOTDATA)
                                    End If
                                Else
                                    Result = MessageBox.Show("对不起，您没有可以删除的报告！", MESSENGE_TITLE_ERROR, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            Catch ex As Exception
                                Result = MessageBox.Show("报告" + strDocPath + "正在被其他程序使用，无法删除!", MESSENGE_TITLE_CULE, _
                                           MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End Try

                        Case BTN_EDIT '编辑报告
                            If cfgDoc_Temp_Var.Row > 0 Then
                                intRowNo = cfgDoc_Temp_Var.Row
                                strDocPath = RTrim(CType(cfgDoc_Temp_Var.GetData(intRowNo, FD_DOC_NAME), String))
                                ' Same as the template edit: the lowest matching row gets today's
                                ' date and an empty description, and the file opens through the
                                ' shell.
                                intRowNo = cfgDoc_Temp_Var.Rows.Count - 1
                                If File.Exists(Path.Combine(strTemName, strDocPath)) Then
                                    Do While intRowNo > 0
                                        If cfgDoc_Temp_Var.GetData(intRowNo, FD_DOC_NAME) = strDocPath Then
                                            objRow = cfgDoc_Temp_Var.Rows(intRowNo)
                                            objRow(FD_DOC_DATE) = dates
                                            objRow(FD_DOC_DESCRIBE) = ""
                                            Exit Do
                                        End If
                                        intRowNo = intRowNo - 1
                                    Loop
                                    Dim psi As New System.Diagnostics.ProcessStartInfo
                                    psi.FileName = Path.Combine(strTemName, strDocPath)
                                    psi.UseShellExecute = True
                                    OpenWithDesktop(psi)
                                    Dim p As Process = System.Diagnostics.Process.Start(psi)

                                Else
                                    Result = MessageBox.Show("对不起，您要编辑的评估报告不存在！请先生成评估报告。", MESSENGE_TITLE_ERROR, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            Else
                                Result = MessageBox.Show("对不起，您没有可以编辑的评估报告！", MESSENGE_TITLE_ERROR, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End If

                    End Select


            End Select
        Catch ex As Exception
            ' The message depends on the button, and for add, delete and edit also on the view.
            ' Import and restore errors add the exception text.
            Dim strErrorMessage As String
            Dim strTable As String


            Select Case intClick
                Case BTN_ADD   '添加出错信息
                    strTable = strTableName
                    Select Case strTable
                        Case "TEM_TemManager"
                            strErrorMessage = "添加模板出错！请检查模板是否已打开！"
                        Case "VAR_VarManager"
                            strErrorMessage = "添加变量出错！"
                        Case "DOC_DocManager"
                            strErrorMessage = "添加文档出错！请检查文档是否已打开！"
                    End Select
                Case BTN_DEL    '删除出错信息
                    strTable = strTableName
                    Select Case strTable
                        Case "TEM_TemManager"
                            strErrorMessage = "删除模板出错！请检查模板是否已打开！"
                        Case "VAR_VarManager"
                            strErrorMessage = "删除变量出错！"
                        Case "DOC_DocManager"
                            strErrorMessage = "删除文档出错！请检查文档是否已打开！"
                    End Select
                Case BTN_EDIT    '编辑出错信息
                    strTable = strTableName
                    Select Case strTable
                        Case "TEM_TemManager"
                            strErrorMessage = "编辑模板出错！"
                        Case "VAR_VarManager"
                            strErrorMessage = "编辑变量出错！"
                        Case "DOC_DocManager"
                            strErrorMessage = "编辑文档出错！"
                    End Select
                Case BTN_BRUSH    '刷新出错信息
                    strErrorMessage = "刷新模板出错！请检查模板中变量是否正确！"
                Case BTN_INPUT   '导入出错信息
                    strErrorMessage = "导入文档出错！" & "_" & ex.Message
                Case BTN_BACKUP    '恢复样本信息
                    strErrorMessage = "样板恢复出错！" & "_" & ex.Message
                Case Else
            End Select
            MsgBox(strErrorMessage, Microsoft.VisualBasic.MsgBoxStyle.Critical Or Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Me.Text)
        Finally
            If Not objStream Is Nothing Then
                objStream.Close()
            End If
        End Try

    End Sub
    '-----------------------
    Private Sub cfgDoc_Temp_Var_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgDoc_Temp_Var.CellChanged
        ' Copies a grid edit into the DataTable of the current view, keyed by the hidden ID in
        ' column 1. It runs on every cell write, including writes made by code, unless m_blnCell
        ' is False; writes to column 0, the row number, never count.
        Dim intCol As Integer = e.Col
        Dim drDoc As DataRow
        Dim drTemp As DataRow
        Dim drVar As DataRow
        Dim drTable As DataRow
        Dim strFilter As String
        Dim drTem() As DataRow
        Dim strTemID As Guid
        Dim strName As String
        Dim drT() As DataRow
        Dim strTBUID As Guid

        If m_blnCell = True Then
            If e.Col <> 0 Then
                Select Case strTableName

                    Case "VAR_VarManager"
                        ' A row whose ID has no DataRow gets a new one holding only that ID. The
                        ' changed field is not copied on that call, which is why callers write the
                        ' ID cell before any other.
                        drVar = m_dsDoc.Tables("VAR_VarManager").Rows.Find(cfgDoc_Temp_Var.GetData(e.Row, FD_UIDNO))
                        If drVar Is Nothing Then
                            drVar = m_dsDoc.Tables("VAR_VarManager").NewRow
                            drVar("VARRowNoID") = cfgDoc_Temp_Var.GetData(e.Row, FD_UIDNO)
                            m_dsDoc.Tables("VAR_VarManager").Rows.Add(drVar)
                        Else
                            Select Case intCol
                                Case 2
                                    drVar("VARName") = cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                                Case 3
                                    ' The formula column stores strFormulaDB, the database form
                                    ' prepared by the dialog handlers, not the display text in the
                                    ' cell. strFormulaDB must therefore be set before the cell is
                                    ' written.
                                    drVar("VARFomula") = strFormulaDB
                                Case 4
                                    drVar("TEMDescribe") = cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                                Case 5
                                    ' Any write to the group column stamps the current group ID,
                                    ' whatever the cell holds.
                                    drVar("PRJTEMNoID") = m_guidCondition
                            End Select
                        End If

                    Case "TEM_TemManager"
                        drTemp = m_dsDoc.Tables("TEM_TemManager").Rows.Find(cfgDoc_Temp_Var.GetData(e.Row, FD_UIDNO))
                        If drTemp Is Nothing Then
                            drTemp = m_dsDoc.Tables(strTableName).NewRow
                            drTemp("TEMRowID") = cfgDoc_Temp_Var.GetData(e.Row, FD_UIDNO)
                            m_dsDoc.Tables(strTableName).Rows.Add(drTemp)
                        Else
                            Select Case intCol
                                Case 2
                                    drTemp("TEMName") = cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                                Case 3
                                    drTemp("TEMDate") = cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                                Case 4
                                    drTemp("TEMDescribe") = cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                                Case 5
                                    drTemp("PRJTEMNoID") = m_guidCondition
                            End Select
                        End If

                    Case "DOC_DocManager"

                        ' Writes to column 1 are ignored because this handler writes that cell
                        ' itself below, and that write raises the event again.
                        If e.Col = FD_UIDNO OrElse e.Col = 6 Then Exit Sub
                        ' No ID means no report record. A new one gets a fresh GUID, which is also
                        ' written into the grid, along with the report name and the first column
                        ' of the template row with this row's template name in this group.
                        If cfgDoc_Temp_Var.GetData(e.Row, FD_UIDNO) Is Nothing Then
                            drDoc = m_dsDoc.Tables(strTableName).NewRow
                            drDoc("DOCRowID") = System.Guid.NewGuid
                            cfgDoc_Temp_Var.Item(e.Row, FD_UIDNO) = drDoc("DOCRowID")
                            drDoc("DOCName") = cfgDoc_Temp_Var.GetData(e.Row, FD_DOC_NAME)
                            strFilter = String.Format("{0} = '{1}' And {2} = '{3}'", "TEMName", RTrim(cfgDoc_Temp_Var.GetData(e.Row, FD_DOC_TEMNAME)), "PRJTEMNoID", m_guidCondition.ToString)
                            drTem = m_dsDoc.Tables("TEM_TemManager").Select(strFilter)
                            drDoc("DOC_TEMRowNo") = drTem(0)(0)
                            m_dsDoc.Tables(strTableName).Rows.Add(drDoc)
                        Else
                            drDoc = m_dsDoc.Tables("DOC_DocManager").Rows.Find(cfgDoc_Temp_Var.GetData(e.Row, FD_UIDNO))
                        End If
                        If Not drDoc Is Nothing Then
                            Select Case intCol

                                Case ADD_DOC_TEMID
                                    strName = "TEMName='" & cfgDoc_Temp_Var.GetData(e.Row, e.Col) & "'"
                                    drT = m_dsDoc.Tables("TEM_TemManager").Select(strName)
                                    drDoc("DOC_TEMRowNo") = drT(0)(0)

                                Case ADD_DOC_NAME
                                    drDoc("DOCName") = cfgDoc_Temp_Var.GetData(e.Row, e.Col)

                                ' The generation paths write the date here, which is how a new
                                ' report record gets its DOCDate.
                                Case ADD_DOC_DATE
                                    drDoc("DOCDate") = cfgDoc_Temp_Var.GetData(e.Row, e.Col)

                                Case ADD_DOC_DESCRIBE
                                    drDoc("DOCDescribe") = cfgDoc_Temp_Var.GetData(e.Row, e.Col)
                            End Select
                        End If

                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' In the variable view, a double-click outside the description column runs the same rename and
    ''' formula checks as the edit button on the clicked row. In the other views it calls
    ''' ButtonClick(BTN_EDIT), which opens the file.
    ''' </summary>
    Private Sub cfgDoc_Temp_Var_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgDoc_Temp_Var.DoubleClick

        Dim drTemp As DataRow
        Dim drVar As DataRow
        Dim drDoc As DataRow
        Dim drVarRow As DataRow
        Dim drTbl As DataRow
        Dim i As Integer
        Dim intRowNo As Integer = cfgDoc_Temp_Var.Row
        Dim intColNo As Integer = cfgDoc_Temp_Var.Col
        Dim d As Object
        Dim dates As DateTime = Now.Date
        Dim objRow As C1.Win.C1FlexGrid.Row
        Dim objStream As Stream

        Try
            Select Case strTableName
                Case "VAR_VarManager"
                    ' Column 4 is edited inline, so no dialog opens there.
                    If Not intColNo = 4 Then
                        Dim frmVarFm As New frmVarFormula(m_dsDoc)
                        frmVarFm.txtVarName.Text = RTrim(cfgDoc_Temp_Var.GetData(intRowNo, FD_VAR_NAME))
                        frmVarFm.txtFormula.Text = RTrim(cfgDoc_Temp_Var.GetData(intRowNo, FD_VAR_DATA))
                        If frmVarFm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            Dim strVarName As String
                            Dim strVarFormula As String
                            strVarName = frmVarFm.VariableName
                            strVarFormula = frmVarFm.Formula
                            Dim strFilter As String
                            strFilter = String.Concat("VARName='", strVarName, "'AND PRJTEMNoID='" & m_guidCondition.ToString & "'")

                            strFormulaDB = frmVarFm.Formula
                            If m_dsDoc.Tables("VAR_VarManager").Select(strFilter).Length = 0 Then
                                If CheckFormula(strVarFormula) Then
                                    If ChangeFormulaToDB(strFormulaDB) = 0 Then
                                        objRow = cfgDoc_Temp_Var.Rows(intRowNo)
                                        Dim objRange As C1.Win.C1FlexGrid.CellRange
                                        objRange = cfgDoc_Temp_Var.Selection
                                        objRow.Item(FD_VAR_NAME) = strVarName
                                        If CString(cfgDoc_Temp_Var.GetData(cfgDoc_Temp_Var.Row, 6), "") = "" Then
                                            objRow.Item(FD_VAR_DATA) = strVarFormula
                                        End If
                                        cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                                        cfgDoc_Temp_Var.Select(objRange, True)
                                    Else
                                        Result = MessageBox.Show("公式 " & strVarFormula & " 中变量错误！", MESSENGE_TITLE_ERROR, _
                                       MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                Else
                                    Result = MessageBox.Show("公式 " & strVarFormula & " 格式错误！", MESSENGE_TITLE_ERROR, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If

                            Else
                                Dim guidUID As Guid
                                Dim guidRowID As Guid
                                guidUID = CType(m_dsDoc.Tables("VAR_VarManager").Select(strFilter)(0)(0), Guid)
                                guidRowID = CType(cfgDoc_Temp_Var.GetData(intRowNo, FD_UIDNO), Guid)
                                If guidUID.Equals(guidRowID) Then
                                    If CheckFormula(strVarFormula) Then
                                        If ChangeFormulaToDB(strFormulaDB) = 0 Then
                                            objRow = cfgDoc_Temp_Var.Rows(intRowNo)
                                            Dim objRange As C1.Win.C1FlexGrid.CellRange
                                            objRange = cfgDoc_Temp_Var.Selection
                                            objRow.Item(FD_VAR_NAME) = strVarName
                                            If CString(cfgDoc_Temp_Var.GetData(cfgDoc_Temp_Var.Row, 6), "") = "" Then
                                                objRow.Item(FD_VAR_DATA) = strVarFormula
                                            End If
                                            cfgDoc_Temp_Var.Select(0, 0, 0, 0, False)
                                            cfgDoc_Temp_Var.Select(objRange, True)
                                        Else
                                            Result = MessageBox.Show("公式 " & strVarFormula & " 中变量错误！", MESSENGE_TITLE_ERROR, _
                                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End If
                                    Else
                                        Result = MessageBox.Show("公式 " & strVarFormula & " 格式错误！", MESSENGE_TITLE_ERROR, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If

                                Else
                                    Result = MessageBox.Show("变量 " & strVarName & " 已存在！", MESSENGE_TITLE_ERROR, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If
                            End If
                        End If
                    End If
                Case "TEM_TemManager"

                    ButtonClick(BTN_EDIT)

                Case "DOC_DocManager"

                    ButtonClick(BTN_EDIT)

            End Select
        Catch ex As Exception
            Dim strMsg As String
            Select Case strTableName
                Case "TEM_TemManager"
                    strMsg = "模板双击事件出错"
                Case "DOC_DocManager"
                    strMsg = "文档双击事件出错"
                Case "VAR_VarManager"
                    strMsg = "变量双击事件出错"
            End Select
            MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Me.Text)
        Finally
            If Not objStream Is Nothing Then
                objStream.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks syntax only. Each variable the parser finds is given the value 1 and the formula is
    ''' evaluated; an empty string, a Nothing result or any exception gives False, and Nothing as
    ''' input fails at Length and also returns False. References are resolved separately by
    ''' ChangeFormulaToDB.
    ''' </summary>
    Public Function CheckFormula(ByVal strFormula As String) As Boolean
        '检查公式的正确性,返回True则表示公式格式正确，否则公式格式不正确
        Dim intRet As Integer
        Dim arrVariables As ArrayList
        Dim intLoop As Integer
        Dim objArr As New ArrayList
        Dim ep As New Expression.ExpressionParser

        Try
            If strFormula.Length < 1 Then
                Throw New Exception
            End If
            CheckFormula = True
            arrVariables = ep.GetVariables(strFormula)
            If Not arrVariables Is Nothing Then
                For intLoop = 0 To arrVariables.Count - 1
                    objArr.Add(1)
                Next intLoop
            End If

            If ep.Evaluate(strFormula, objArr) Is Nothing Then
                CheckFormula = False
            End If

        Catch ex As Exception
            CheckFormula = False
        End Try
    End Function

    ''' <summary>
    ''' Turns a column name written in letters into FDDisplayNo and returns, through GetGuidString,
    ''' the FDUID of the field in table strTBUID with that number. Letters count in base 26 with A =
    ''' 1: AB gives 1 * 26 + 2 = 28 and Z gives 26. A character outside A to Z adds -1 + 1 = 0.
    ''' </summary>
    Public Function GetFormulaFDUID(ByVal strTBUID As String, ByVal strFDShow As String) As String
        Dim dv As DataView
        Dim drTBRow As DataRowView
        Dim strString As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intValue As Integer = 0
        Dim strFDDisplay As String = ""
        Dim strColumn As String
        Dim i As Integer
        dv = New DataView(m_dsDoc.Tables("FieldInf"))
        For i = 0 To strFDShow.Length - 1
            strColumn = UCase(strFDShow.Chars(i))
            intValue = intValue * 26 + strString.IndexOf(strColumn) + 1
        Next i
        dv.RowFilter = "TBUID='" & strTBUID & "' And FDDisplayNo=" & intValue
        ' Exactly one field must match; no match or several return "".
        If dv.Count = 1 Then
            strFDDisplay = GetGuidString(dv(0)("FDUID"))
        End If
        Return strFDDisplay
    End Function
    ''' <summary>
    ''' Returns 0 on success, and also for text that does not start with "=", which is left
    ''' unchanged. Otherwise it returns one of the FORMULAR_ERR codes. References are replaced one
    ''' at a time, so on failure strFormula may already be partly rewritten.
    ''' </summary>
    Public Function ChangeFormulaToDB(ByRef strFormula As String) As Integer
        '该方法将传入的strFormula参数中变量的显示内容转换为变量在数据库中的构成
        Dim ep As New Expression.ExpressionParser
        Dim arrv As ArrayList
        Dim intLoop As Integer
        Dim intPosition As Integer
        Dim intRet As Integer
        Dim intPosex As Integer
        Dim strFDUID As String
        Dim strVarName As String
        Dim strROWUID As String
        Dim strOld As String
        Dim drTable As DataRow = Nothing

        Dim dvTable As New DataView

        Dim drRow As DataRow
        Dim drTables() As DataRow
        Dim strTable As String

        Dim strTblFDName As String
        Try
            ChangeFormulaToDB = 0
            intRet = -1
            ' A formula that is empty after trimming fails in Substring while intRet is still -1,
            ' so the result is -1.
            If RTrim(strFormula).Substring(0, 1) <> "=" Then
                intRet = 0
                Throw New Exception
            End If
            arrv = ep.GetVariables(strFormula)
            If Not arrv Is Nothing Then
                For intLoop = 0 To arrv.Count - 1
                    strOld = arrv.Item(intLoop)
                    ' A reference has the form Table!ColumnRow. The part before "!" must be a
                    ' TBUName in TableInf, or the result is -1. A reference without "!" keeps
                    ' drTable from the previous reference.
                    intPosex = strOld.IndexOf("!")
                    If intPosex > 0 Then
                        strTable = strOld.Substring(0, intPosex)
                        drTables = m_dsDoc.Tables("TableInf").Select("TBUName='" & strTable & "'")
                        If drTables.Length = 0 Then
                            intRet = -1 '没有定义的表
                            Throw New Exception
                        ElseIf drTables.Length > 0 Then
                            drTable = drTables(0)
                        End If
                        strVarName = Mid(strOld, intPosex + 2)
                    Else
                        strVarName = strOld
                    End If
                    ' The column has one or two letters: if the second character is a digit, it
                    ' has one. A12 splits into A and 12, and AB3 into AB and 3.
                    strTblFDName = strVarName.Chars(1)
                    If IsNumeric(strTblFDName) Then
                        strFDUID = strVarName.Substring(0, 1)
                        strVarName = Mid(strVarName, 2)
                    Else
                        strFDUID = strVarName.Substring(0, 2)
                        strVarName = Mid(strVarName, 3)
                    End If
                    strFDUID = GetFormulaFDUID(GetGuidString(drTable("TBUID")), strFDUID)
                    If strFDUID = "" Then
                        intRet = -2 '没有定义的字段
                        Throw New Exception
                    End If

                    ' The rest after the column letters must be numeric, or the result is -8.
                    If Not IsNumeric(strVarName) Then
                        intRet = -8
                        Throw New Exception
                    End If
                    ' Row 0 means the whole column, so [Sales!B0] becomes [<FDUID>]. Any other
                    ' number is looked up in RowInf for this table and gives [<FDUID>!<ROUID>], or
                    ' -3 when no such row exists.
                    If CInteger(strVarName, -1) = 0 Then
                        strVarName = "[" & strFDUID & "]"
                    Else
                        strROWUID = GetFormula_ROWUID(GetGuidString(drTable("TBUID")), CInteger(strVarName, 0))
                        strVarName = "[" & strFDUID & "!" & strROWUID & "]"
                        If strROWUID = "" Then
                            intRet = -3 '没有对应的行
                            Throw New Exception
                        End If
                    End If
                    strOld = "[" & strOld & "]"
                    ' Only the first case-insensitive occurrence of the bracketed reference is
                    ' replaced on each pass.
                    intPosition = InStr(strFormula, strOld, CompareMethod.Text)
                    strFormula = Mid(strFormula, 1, intPosition - 1) & strVarName & Mid(strFormula, intPosition + Len(strOld))
                Next
            End If
            ChangeFormulaToDB = 0
        Catch ex As Exception
            ChangeFormulaToDB = intRet
        End Try
    End Function

    ''' <summary>
    ''' The reverse of ChangeFormulaToDB. [&lt;FDUID&gt;!&lt;ROUID&gt;] becomes
    ''' [TBUName!&lt;letters&gt;&lt;RORowNo&gt;], and [&lt;FDUID&gt;] becomes
    ''' [TBUName!&lt;letters&gt;0]. Returns 0, also for text without a leading "=", or -1 when a
    ''' field, table or row is not found; replacements made before the failure stay in strFormula.
    ''' </summary>
    Public Function ChangeFormulaToShow(ByRef strFormula As String) As Integer
        '该方法将传入的strFormula参数中变量的数据中的构成转化为显示内容
        Dim ep As New Expression.ExpressionParser
        Dim arrv As ArrayList
        Dim intLoop As Integer
        Dim intRet As Integer
        Dim intPosition As Integer
        Dim strNewVar As String
        Dim strVar As String
        Dim drTable As DataRow
        Dim drField As DataRow
        Dim drRow As DataRow
        Dim strFDPart As String
        Dim strROUID As String

        Try
            ChangeFormulaToShow = 0
            intRet = -1
            If RTrim(strFormula).Substring(0, 1) = "=" Then
                arrv = ep.GetVariables(strFormula)
                If Not arrv Is Nothing Then
                    For intLoop = 0 To arrv.Count - 1
                        strNewVar = arrv.Item(intLoop)
                        intPosition = strNewVar.IndexOf("!")
                        If intPosition > 0 Then
                            strFDPart = strNewVar.Substring(0, intPosition)
                            strROUID = Mid(strNewVar, intPosition + 2)
                        Else
                            strFDPart = strNewVar
                        End If

                        ' Rows.Find looks up primary keys, so FieldInf, TableInf and RowInf must
                        ' be keyed by FDUID, TBUID and ROUID.
                        drField = m_dsDoc.Tables("FieldInf").Rows.Find(strFDPart)
                        If drField Is Nothing Then
                            Throw New Exception
                        End If
                        drTable = m_dsDoc.Tables("TableInf").Rows.Find(drField("TBUID"))
                        If drTable Is Nothing Then
                            Throw New Exception
                        End If
                        strVar = "[" & RTrim(drTable("TBUName")) & "!" & GetFormulaShowFD(strFDPart)
                        If intPosition > 0 Then
                            drRow = m_dsDoc.Tables("RowInf").Rows.Find(strROUID)
                            If drRow Is Nothing Then
                                Throw New Exception
                            End If
                            strVar = strVar & RTrim(CString(drRow("RORowNo"), "")) & "]"
                        Else
                            strVar = strVar & "0" & "]"
                        End If
                        strNewVar = "[" & strNewVar & "]"
                        intPosition = InStr(strFormula, strNewVar, CompareMethod.Text)
                        strFormula = Mid(strFormula, 1, intPosition - 1) & strVar & Mid(strFormula, intPosition + Len(strNewVar))

                    Next intLoop
                End If

            End If

        Catch ex As Exception
            ChangeFormulaToShow = -1
        End Try
    End Function
    ''' <summary>
    ''' Inverse of the numbering in GetFormulaFDUID. FDDisplayNo 28 gives intvalue 27, which is
    ''' above 25, so the letters are Chars(Fix(27 / 26) - 1) = A and Chars(27 Mod 26) = B, giving
    ''' AB; 26 gives Z. An unknown ID, a number of 0, or one above 702 (ZZ) gives "" through the
    ''' Catch or the lookup.
    ''' </summary>
    Public Function GetFormulaShowFD(ByVal strFDUID As String) As String
        Dim drTBRow As DataRow
        Dim strFDDisplay As String = ""
        Dim strString As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim intvalue As Integer
        Dim drFDRow As DataRow

        Try
            drFDRow = m_dsDoc.Tables("FieldInf").Rows.Find(strFDUID)
            If Not drFDRow Is Nothing Then
                intvalue = CInteger(drFDRow("FDDisplayNo"), 0) - 1
                If intvalue > 25 Then
                    strFDDisplay = strString.Chars(Fix(intvalue / 26) - 1) & strString.Chars(intvalue Mod 26)

                Else
                    strFDDisplay = strString.Chars(intvalue)
                End If
            End If

        Catch ex As Exception
            strFDDisplay = ""
        End Try
        Return strFDDisplay
    End Function
    ''' <summary>
    ''' Returns the ROUID of the RowInf row numbered iRow in table strTBUID, taking the first if
    ''' there are several, or "" when there is none or on error.
    ''' </summary>
    Public Function GetFormula_ROWUID(ByVal strTBUID As String, ByVal iRow As Integer) As String
        Dim strResult As String
        Dim dv As New DataView(m_dsDoc.Tables("RowInf"))
        Try
            strResult = ""
            dv.RowFilter = "TBUID='" & strTBUID & "' And RORowNo=" & iRow
            If dv.Count > 0 Then
                strResult = GetGuidString(dv(0)("ROUID"))
            End If
        Catch ex As Exception
            strResult = ""
        End Try
        Return strResult
    End Function
    ''' <summary>
    ''' Collects names into strVar, counted by intCount, and values into strVarValue, counted by
    ''' intVarCount, for a set of variable rows. Formulas with exactly one reference are handed to
    ''' GetValue, while plain texts and system variables are valued as in GetFormulaData. intCount
    ''' and strVar restart at zero here but intVarCount does not, so values from earlier calls stay
    ''' in front. Nothing as input shows a message and clears blnAddDoc.
    ''' </summary>
    Public Sub AnalysisFormula(ByVal drVarRow() As DataRow, ByVal strTemName As String)
        '函数参数:drVarRow:外国公式包含的变量,strTemName:模板名称
        '函数初始化计算公式的全局变量
        Dim intLoop As Integer
        Dim strFormula As String
        Dim intPosition As Integer
        Dim strRowUID As String
        Dim strFDUID As String
        Dim strTalbeName As String
        Dim intVarPosition As Integer
        Dim arrVariables As ArrayList
        Dim ep As New Expression.ExpressionParser
        Dim strout As String
        Dim obj As Object

        intCount = 0
        strVar = Nothing

        If Not drVarRow Is Nothing Then
            For intLoop = 0 To drVarRow.Length - 1
                strFormula = RTrim(CType(drVarRow(intLoop)("VARFomula"), String))
                If strFormula.Substring(0, 1) = "=" Then  '公式
                    arrVariables = ep.GetVariables(strFormula)
                    ' Only formulas with exactly one reference are processed; others are passed
                    ' over.
                    If arrVariables.Count = 1 Then

                        strout = arrVariables(0)
                        intPosition = strout.IndexOf("!")
                        If intPosition > 0 Then
                            strFDUID = strout.Substring(0, intPosition)
                            strRowUID = Mid(strout, intPosition + 2)
                            ReDim Preserve strVar(intCount)
                            strVar(intCount) = RTrim(drVarRow(intLoop)("VARName"))
                            intCount = intCount + 1
                        Else
                            strFDUID = strout
                            strRowUID = Nothing
                        End If
                        GetValue(strFDUID, strRowUID, drVarRow(intLoop))
                    End If
                Else
                    '将strVar放入变量数组中
                    ReDim Preserve strVar(intCount)
                    strVar(intCount) = RTrim(drVarRow(intLoop)("VARName"))

                    intCount = intCount + 1

                    If Not drVarRow(intLoop)("VARRowState") Is System.DBNull.Value Then
                        Dim strVarObject As String
                        strVarObject = strFormula
                        obj = drVarRow(intLoop)("VARRowState")

                        ' VARRowState picks the source: 1 reads row 0 of INF_ProjectInf, 2 reads
                        ' row 0 of INF_AssetFirmInf, and 3 merges all INF_EvaluateInf rows through
                        ' ChooseValue. VARFomula names the column.
                        If obj = 1 Then
                            ReDim Preserve strVarValue(intVarCount)

                            strVarValue(intVarCount) = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item(strVarObject), ""))

                            intVarCount = intVarCount + 1
                        ElseIf obj = 2 Then
                            ReDim Preserve strVarValue(intVarCount)

                            strVarValue(intVarCount) = RTrim(CString(G_DataSet.Tables("INF_AssetFirmInf").Rows(0).Item(strVarObject), ""))

                            intVarCount = intVarCount + 1
                        ElseIf obj = 3 Then
                            ReDim Preserve strVarValue(intVarCount)

                            strVarValue(intVarCount) = ChooseValue(strVarObject)
                            intVarCount = intVarCount + 1
                        End If
                    Else
                        ' Without a state, the stored text itself is the value.
                        ReDim Preserve strVarValue(intVarCount)

                        strVarValue(intVarCount) = strFormula

                        intVarCount = intVarCount + 1

                    End If
                End If
            Next intLoop
        Else
            Result = MessageBox.Show("对不起，您的模板中没有可以替换的变量！请修改模板后再生成文档。", _
                MESSENGE_TITLE_CULE, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            blnAddDoc = False
        End If
    End Sub

    ''' <summary>
    ''' Resolves one reference against G_DataSet: FieldInf, TableInf, RowInf and the data table
    ''' named by TBUName. Without a row ID it returns a column total, and only when the variable's
    ''' formula has SUM right after the "=" (=SUM(...) puts it at index 1); other whole-column
    ''' formulas give Nothing. With a row ID it returns the trimmed field from the first data row
    ''' whose COSRowNo equals that RowInf row's RORowNo, or Nothing when no row matches.
    ''' </summary>
    Public Function GetValue(ByVal strFDUID As String, ByVal strROUID As String, ByVal drVarCurRow As DataRow) As String

        Dim strVarValue As String
        Dim arrVariables As New ArrayList

        Dim blnExchange As Boolean = True
        Dim Exchange As Boolean = False
        Dim drFDRow As DataRow
        Dim drTbRow As DataRow
        Dim drRowRow As DataRow
        Dim drRow() As DataRow
        Dim strFormula As String
        Dim dblValue As String
        Dim strRowFilter As String


        drFDRow = G_DataSet.Tables("FieldInf").Rows.Find(strFDUID)
        drTbRow = G_DataSet.Tables("TableInf").Rows.Find(drFDRow("TBUID"))

        strFormula = RTrim(CType(drVarCurRow("VARFomula"), String))
        ' Comparing a String with = Nothing is True for both Nothing and an empty string, so an
        ' empty row part counts as none.
        If (strROUID = Nothing) Then
            If strFormula.IndexOf("SUM") = 1 Then  '合计

                Dim strExpressSUM As String = "SUM(" & RTrim(drFDRow("FDName")) & ")"
                ' Compute with no filter totals the whole column, and Option Strict Off turns the
                ' result into a string.
                strVarValue = G_DataSet.Tables(RTrim(drTbRow("TBUName"))).Compute(strExpressSUM, Nothing)
            End If
            Return strVarValue
        Else
            Dim dtValue As Date

            drRowRow = G_DataSet.Tables("RowInf").Rows.Find(strROUID)

            ' The filter puts the row number in quotes, so COSRowNo is matched as text.
            strRowFilter = "COSRowNo='" & RTrim(CType(drRowRow("RORowNo"), String)) & "'"
            drRow = G_DataSet.Tables(RTrim(drTbRow("TBUName"))).Select(strRowFilter)
            If drRow.Length = 0 Then
            Else

                If Not drRow(0)(RTrim(drFDRow("FDName"))) Is Nothing Then
                    strVarValue = RTrim(CString(drRow(0).Item(RTrim(drFDRow("FDName"))), ""))
                Else
                    Return Nothing
                End If

            End If
        End If
        Return strVarValue
    End Function
    ''' <summary>
    ''' Fills the document at strTemName with data and saves it in place, returning 0 on success and
    ''' 1 on any error. The Word security registry values are changed first and written back in
    ''' Finally, but only after SetWordMacro has finished, so values that were never read are not
    ''' written.
    ''' </summary>
    Public Function AddValue(ByVal strTemName As String, Optional ByVal intDoc As Integer = 0) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim objVBProj As VBIDE.VBProject
        Dim vbcmp As VBIDE.VBComponent
        Dim blnMacroSet As Boolean = False
        Try
            Me.Cursor = Cursors.WaitCursor

            ' i and j receive the previous registry values by reference, for BackWordMacro.
            SetWordMacro(i, j)
            blnMacroSet = True

            OpenWordFile(strTemName)


            ' Reading VBProject needs programmatic access to the VB project, which the AccessVBOM
            ' entry set above controls. If that access is refused, the call throws and the result
            ' is 1.
            objVBProj = m_ObjWordDocument.VBProject
            ' ThisDocument's code is emptied rather than the component removed, and every other
            ' component is removed, so the saved report carries no macros.
            For Each vbcmp In m_ObjWordDocument.VBProject.VBComponents
                If vbcmp.Name = WORD_DOCUMENT Then
                    vbcmp.CodeModule.DeleteLines(1, vbcmp.CodeModule.CountOfLines)
                Else
                    m_ObjWordDocument.VBProject.VBComponents.Remove(vbcmp)
                End If
            Next vbcmp
            ' An error in WriteDataToDocument reaches the Catch below, so the partly filled
            ' document is not saved and the result is 1.
            WriteDataToDocument()
            ' SaveAs to the same path saves in place. After Close the document field still points
            ' at the closed document, and OpenWordFile handles that on its next call.
            m_ObjWordDocument.SaveAs(strTemName)
            m_ObjWordDocument.Close()

            AddValue = 0
            Return AddValue
        Catch objerr As Exception
            AddValue = 1
            Return AddValue
        Finally
            If blnMacroSet Then
                BackWordMacro(i, j)
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Merges one column of INF_EvaluateInf into a list joined by 、. Row 0's value starts the list;
    ''' each part of a later row, split on 、, is added when it is not already found as a substring.
    ''' Rows A、B and B、C give A、B、C, and a part contained in a longer one, such as A after AB, is
    ''' dropped. With no rows the result is "", since Trim of Nothing gives "".
    ''' </summary>
    Public Function ChooseValue(ByVal strField As String) As String
        '合并各人员记录中不重复的值
        Dim intLoop As Integer
        Dim intPosition As Integer
        Dim strValue As String
        Dim strTemp() As String


        If G_DataSet.Tables("INF_EvaluateInf").Rows.Count <> 0 Then

            strValue = RTrim(G_DataSet.Tables("INF_EvaluateInf").Rows(0)(strField))


            For intLoop = 1 To G_DataSet.Tables("INF_EvaluateInf").Rows.Count - 1
                Dim strExceptValue As String
                strExceptValue = G_DataSet.Tables("INF_EvaluateInf").Rows(intLoop)(strField)
                If strExceptValue.IndexOf("、") > 0 Then
                    strTemp = Split(strExceptValue, "、")
                    For intPosition = 0 To strTemp.Length - 1
                        If strValue.IndexOf(RTrim(strTemp(intPosition))) < 0 Then
                            strValue = strValue & "、" & RTrim(strTemp(intPosition))
                        End If

                    Next intPosition
                    strTemp = Nothing
                Else
                    If strValue.IndexOf(RTrim(strExceptValue)) < 0 Then
                        strValue = strValue & "、" & RTrim(strExceptValue)
                    End If
                End If
            Next intLoop
        End If

        Return Trim(strValue)
    End Function
    ''' <summary>
    ''' Removes the first 12 and last 16 characters of a merge field's code text and returns the
    ''' rest. WriteDataToDocument matches that name against table markers and variables. A code
    ''' shorter than 28 characters throws.
    ''' </summary>
    Private Function GetFiledName(ByVal strFieldCode As String) As String
        '取域名
        Dim strResult As String
        strResult = strFieldCode.Substring(12)
        strResult = strResult.Substring(0, strResult.Length - 16)

        Return strResult
    End Function
    ''' <summary>
    ''' Makes m_ObjWordDocument the document at strFileName and returns 0, or 1 if opening fails. An
    ''' open document with the same full path, compared as exact strings, is reused; any other
    ''' document is closed first. When reading the current document throws, as it does once that
    ''' document is closed or its Word instance quit by Exitword, a new Word instance is started and
    ''' the file opened there. A COMException on a normal open gets one retry in a fresh instance.
    ''' </summary>
    Private Function OpenWordFile(ByVal strFileName As String) As Integer
        Dim i As Integer

        Try
            i = 1

            If Not m_ObjWordDocument Is Nothing Then
                Try
                    If System.IO.Path.Combine(m_ObjWordDocument.Path, m_ObjWordDocument.Name) = strFileName Then
                        i = 0
                    Else
                        m_ObjWordDocument.Close()
                        m_ObjWordDocument = Nothing
                    End If
                Catch ex As Exception
                    m_ObjWordApp = Nothing
                    m_ObjWordApp = New Word.Application
                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                End Try
            End If
            If m_ObjWordDocument Is Nothing Then
                Try
                    If m_ObjWordApp Is Nothing Then
                        m_ObjWordApp = New Word.Application
                    End If
                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                Catch ex As COMException
                    m_ObjWordApp = Nothing
                    m_ObjWordApp = New Word.Application
                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                End Try

                i = 0
            End If

            OpenWordFile = i
        Catch objErr As Exception
            OpenWordFile = 1
        End Try
    End Function

    ''' <summary>
    ''' Replaces the merge fields of m_ObjWordDocument. A TableStart:&lt;table&gt; …
    ''' TableEnd:&lt;table&gt; pair marks a Word table to fill with every row of that G_DataSet
    ''' table, and any other field is looked up as a variable of this group and its result set to
    ''' the value from GetFormulaData. Errors are rethrown so AddValue returns 1. A malformed marker
    ''' sets blnTblError and returns early without an error, and AddValue then saves whatever was
    ''' filled so far.
    ''' </summary>
    Private Sub WriteDataToDocument()
        Dim drDoc As DataRowView
        Dim drVar() As DataRow
        Dim dtTemp As DataTable
        Dim intTableFlag As Integer = 0
        Dim intColor As Integer
        Dim strColor As String
        Dim strTemp As String
        Dim blnMark As Boolean
        Dim intCount As Integer
        Dim bNewField As Boolean = False
        Dim rTemp As Word.Range
        Dim fTemp As Word.Field
        Dim objRange As Word.Range
        Dim blnInsertTabRow As Boolean = False
        Dim strTable As String = ""
        Dim blnEndTab As Boolean = False
        Dim intInsert As Integer = 0
        Dim strValue As String
        Dim objSelection As Word.Selection
        Dim alField() As String

        Try
            ' The configured color is turned into &HBBGGRR text for Val. The hex string loses its
            ' first two digits, is padded to six, and its first and last pairs swap, so FF00AABB
            ' gives 00AABB and then &HBBAA00. A color of zero, or any error here, means red is
            ' used.
            intColor = G_RegInfo.intSysWordColor
            If intColor <> 0 Then
                strColor = Mid(Hex(intColor), 3)
                Do Until Len(strColor) > 5
                    strColor = "0" & strColor
                Loop
                strColor = "&H" & Mid(strColor, 5, 2) & Mid(strColor, 3, 2) & Mid(strColor, 1, 2)
            End If
        Catch ex As Exception
            intColor = 0
        End Try

        Dim strFilter As String
        Dim drVarFiled() As DataRow
        Dim intNumber As Integer
        Dim intValue As Integer

        Dim dvTable As DataView
        Dim guidTableUID As Guid
        Dim intRows As Integer
        Dim intColumn As Integer
        Dim strCondition As String
        Dim strField As String
        Dim strFieldValue As String
        Dim drTbl() As DataRow

        Dim strReplace As String

        Try

            ' The fields are listed first: a field replaced by text leaves Word's collection, which
            ' would make a walk over the collection itself skip the field after it.
            Dim lstFields As New List(Of Word.Field)
            For Each fTemp In m_ObjWordDocument.Fields
                lstFields.Add(fTemp)
            Next
            For Each fTemp In lstFields
                ' Only merge fields are processed; every other field type is left as it is.
                If fTemp.Type = Word.WdFieldType.wdFieldMergeField Then
                    bNewField = False
                    strTemp = GetFiledName(fTemp.Code.Text)
                    '判断是否是表
                    intTableFlag = strTemp.IndexOf(":")
                    If intTableFlag = 10 Then
                        ' A name with its colon at index 10 that is not TableStart:, or a second
                        ' TableStart inside an open region, stops all writing.
                        If strTemp.Substring(0, 11) = "TableStart:" AndAlso blnInsertTabRow = False Then
                            ' IndexOf must be above 0, so the first table in G_DataSet cannot be
                            ' filled this way. An unknown table name leaves the marker to be
                            ' looked up as a variable, like any other field.
                            If G_DataSet.Tables.IndexOf(strTemp.Substring(11, strTemp.Length - 11)) > 0 Then
                                dtTemp = G_DataSet.Tables(strTemp.Substring(11, strTemp.Length - 11))
                                blnInsertTabRow = True
                                bNewField = True

                                ' The marker must sit inside the Word table to fill. Its text is
                                ' cleared, and rows are added below it so the table has data rows
                                ' + 1 rows: 5 data rows in a 2-row table give 5 - 2 + 1 = 4 new
                                ' rows, 6 in all. A table that is already long enough gets no new
                                ' rows.
                                fTemp.Select()
                                objSelection = m_ObjWordApp.Selection
                                objSelection.Text = ""
                                intInsert = dtTemp.Rows.Count - objSelection.Tables.Item(1).Rows.Count + 1
                                If intInsert > 0 Then
                                    objSelection.InsertRowsBelow(intInsert)
                                End If

                            End If

                        Else

                            '表名或字段名错误，停止写入
                            blnTblError = True
                            strTableVar = Nothing
                            Return

                        End If

                    ElseIf intTableFlag = 8 Then
                        ' A matching TableEnd closes the region, and its marker text is cleared.
                        If strTemp.Substring(0, 9) = "TableEnd:" And blnInsertTabRow = True Then
                            blnInsertTabRow = False
                            bNewField = True

                            fTemp.Select()
                            objSelection = m_ObjWordApp.Selection
                            objSelection.Text = ""

                        End If
                    End If
                    If bNewField = False Then
                        If blnInsertTabRow = True AndAlso Not dtTemp Is Nothing Then
                            dvTable = New DataView(dtTemp)
                            ' The TableEnd field itself closes the region, so fields after it are
                            ' looked up as variables.
                            If blnEndTab = True Then
                                blnEndTab = False
                                blnInsertTabRow = False
                            End If
                            fTemp.Select()
                            objSelection = m_ObjWordApp.Selection

                            ' The field's cell gives the starting row and column, and each data
                            ' row then goes one row further down in the same column.
                            intRows = objSelection.Cells.Item(1).RowIndex
                            intColumn = objSelection.Cells.Item(1).ColumnIndex
                            '====设置域内数据
                            objSelection.Text = ""
                            strCondition = String.Format("{0} = '{1}'", "TBUName", dtTemp.TableName)
                            drTbl = G_DataSet.Tables("TableInf").Select(strCondition)
                            If drTbl.Length > 0 Then
                                guidTableUID = drTbl(0)("TBUID")
                            End If

                            ' The field name must be a column of the data table (not its first
                            ' column, since IndexOf must be above 0) and must have a FieldInf
                            ' entry for that table; otherwise the cell is only cleared.
                            If dtTemp.Columns.IndexOf(strTemp) > 0 Then

                                strCondition = String.Format("{0} = '{1}' And {2} = '{3}'", "TBUID", guidTableUID.ToString, "FDName", strTemp)
                                drVarFiled = G_DataSet.Tables("FieldInf").Select(strCondition)
                                If drVarFiled.Length > 0 Then

                                    ' Rows are written in COSRowNo order.
                                    dvTable.Sort = "COSRowNo"
                                    Dim strFormat As String
                                    For Each drDoc In dvTable
                                        objSelection.Tables.Item(1).Cell(intRows, intColumn).Select()
                                        objSelection.Delete()
                                        If dtTemp.Columns(strTemp).DataType Is GetType(String) Then
                                            objSelection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                                            strFieldValue = CString(drDoc(strTemp), "")
                                        ElseIf dtTemp.Columns(strTemp).DataType Is GetType(Double) Then
                                            ' Doubles take their decimals from FDDigitsOfDecimal,
                                            ' and intSysDataGroup sets the second argument of
                                            ' GetDoubleFormatStr. With intSysDotZero = 1 a whole
                                            ' number loses its decimals, so 12.00 becomes 12; with
                                            ' intSysZero = 0 a zero becomes blank.
                                            strFormat = "#.##"
                                            If G_RegInfo.intSysDataGroup = 0 Then
                                                strFormat = GetDoubleFormatStr(CInteger(drVarFiled(0)("FDDigitsOfDecimal"), 0), 1)
                                            Else
                                                strFormat = GetDoubleFormatStr(CInteger(drVarFiled(0)("FDDigitsOfDecimal"), 0), 0)
                                            End If
                                            objSelection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphRight
                                            strFieldValue = CDouble(drDoc(strTemp), 0).ToString(strFormat)
                                            If G_RegInfo.intSysDotZero = 1 Then '还原小数位数
                                                If CDouble(strFieldValue, 0) = CDouble(CLng(strFieldValue), 0) Then '去掉小数点后的0
                                                    strFieldValue = CLng(strFieldValue)
                                                End If
                                            End If

                                            If G_RegInfo.intSysZero = 0 Then
                                                If CDouble(strFieldValue, 0) = 0 Then '零值不显示
                                                    strFieldValue = ""
                                                End If
                                            End If


                                        End If
                                        ' Values in table cells are always typed in black, unlike
                                        ' variable fields.
                                        objSelection.Font.Color = Word.WdColor.wdColorBlack
                                        objSelection.TypeText(strFieldValue)
                                        intRows = intRows + 1

                                    Next drDoc
                                End If
                            End If



                        Else
                            ' Any field outside a region is treated as a variable name of this
                            ' group.
                            strCondition = String.Format("{0} = '{1}' And {2} = '{3}'", "VARName", strTemp, "PRJTEMNoID", m_guidCondition.ToString)
                            drVar = m_dsDoc.Tables("VAR_VarManager").Select(strCondition)
                            If drVar.Length > 0 Then
                                fTemp.Select()
                                objSelection = m_ObjWordApp.Selection
                                strValue = GetFormulaData(drVar(0))
                                If Not strValue Is Nothing Then
                                    If Not strValue = "" Then
                                        ' A value with a dot after its first character that splits
                                        ' into fewer than three parts is shown as a number with
                                        ' thousands separators and two decimals, so 1234.5 becomes
                                        ' 1,234.50. Text with two dots, such as 1.2.3, and values
                                        ' without a dot stay as they are.
                                        If strValue.IndexOf(".") > 0 Then
                                            If strValue.Split("."c).Length < 3 Then
                                                strValue = Format(CDouble(strValue, 0), "##,##0.00")
                                            End If
                                        End If
                                    End If
                                End If
                                ' Only the field result changes and the field itself stays, so a
                                ' later regenerate can fill it again.
                                fTemp.Result.Text = strValue

                                ' Filled variables are colored: red when no color is configured,
                                ' otherwise the converted color.
                                If intColor = 0 Then
                                    objSelection.Font.Color = Word.WdColor.wdColorRed
                                Else
                                    objSelection.Font.Color = Val(strColor)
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
    '存盘函数（保存数据及参数）
    Public Sub SaveData()
        ' Writes DOC_DocManager into the project file when a project is open, TEM_TemManager and
        ' VAR_VarManager into SysCommon.dat in the current directory, and VAR_VarManager again
        ' through SavePrjNotZip to ~Doc.tmp in the template path. AcceptChanges comes last, so
        ' HasChanges is False afterwards and frmDoc_Closed does not ask again.
        Dim strTemplate As String
        Dim strTable(1) As String

        If G_ProjectFileName <> "" Then
            basDBInOut.SavePrj(G_ProjectFileName, m_dsDoc.Tables("DOC_DocManager"))
        End If

        strTable(0) = "TEM_TemManager"
        strTable(1) = "VAR_VarManager"
        basDBInOut.SavePrj(Directory.GetCurrentDirectory & "\SysCommon.dat", m_dsDoc, strTable)

        strTemplate = Path.Combine(G_RegInfo.strTemplatePath, "~Doc.tmp")
        basDBInOut.SavePrjNotZip(strTemplate, m_dsDoc.Tables("VAR_VarManager"))

        m_dsDoc.AcceptChanges()

    End Sub


    ''' <summary>
    ''' Value of one variable for WriteDataToDocument. A formula with a leading "=" and exactly one
    ''' reference goes through GetValue; other formulas give Nothing. Plain text with VARRowState 1,
    ''' 2 or 3 reads that column from row 0 of INF_ProjectInf, from row 0 of INF_AssetFirmInf, or
    ''' from all INF_EvaluateInf rows through ChooseValue; any other state gives Nothing, and no
    ''' state gives the text itself. It also resets intCount and strVar, which AnalysisFormula uses
    ''' too.
    ''' </summary>
    Public Function GetFormulaData(ByVal drVarRow As DataRow) As String
        '函数参数:drVarRow:公式包含的变量
        '函数返回公式计算的值
        Dim intLoop As Integer
        Dim strFormula As String
        Dim intPosition As Integer
        Dim strRowUID As String
        Dim strFDUID As String
        Dim strTalbeName As String
        Dim intVarPosition As Integer
        Dim arrVariables As ArrayList
        Dim ep As New Expression.ExpressionParser
        Dim strout As String
        Dim obj As Object

        intCount = 0
        strVar = Nothing

        If Not drVarRow Is Nothing Then
            strFormula = RTrim(CType(drVarRow("VARFomula"), String))
            If strFormula.Substring(0, 1) = "=" Then  '公式
                arrVariables = ep.GetVariables(strFormula)
                If arrVariables.Count = 1 Then

                    strout = arrVariables(0)
                    intPosition = strout.IndexOf("!")
                    If intPosition > 0 Then
                        strFDUID = strout.Substring(0, intPosition)
                        strRowUID = Mid(strout, intPosition + 2)
                    Else
                        strFDUID = strout
                        strRowUID = Nothing
                    End If
                    GetFormulaData = GetValue(strFDUID, strRowUID, drVarRow)
                End If
            Else
                If Not drVarRow("VARRowState") Is System.DBNull.Value Then
                    Dim strVarObject As String
                    strVarObject = strFormula
                    obj = drVarRow("VARRowState")

                    If obj = 1 Then
                        GetFormulaData = RTrim(CString(G_DataSet.Tables("INF_ProjectInf").Rows(0)(strVarObject), ""))
                    ElseIf obj = 2 Then
                        GetFormulaData = RTrim(CString(G_DataSet.Tables("INF_AssetFirmInf").Rows(0)(strVarObject), ""))
                    ElseIf obj = 3 Then
                        GetFormulaData = ChooseValue(strVarObject)
                    End If
                Else
                    GetFormulaData = strFormula

                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Copies strTemplate to strDoc through Word. The file is opened, or reused when already open,
    ''' and saved under the new name, which leaves that document open as strDoc. Returns 0, or 1 on
    ''' error.
    ''' </summary>
    Private Function CreateNewDoc(ByVal strTemplate As String, ByVal strDoc As String) As Integer
        '根据模板创建一个与其相同的新的文档
        Try
            OpenWordFile(strTemplate)
            m_ObjWordDocument.SaveAs(strDoc)
            CreateNewDoc = 0
        Catch ex As Exception
            CreateNewDoc = 1
        End Try

    End Function

    ''' <summary>
    ''' Reads the macro security level from the first of three Office Word security keys whose read
    ''' returns 0, hands it back in intMacro and writes WORD_MACRO_SECURITY in its place. AccessVBOM
    ''' is read and set under the first key only. A value that cannot be read stays as the caller
    ''' passed it.
    ''' </summary>
    Private Sub SetWordMacro(ByRef intMacro As Integer, ByRef intVBProject As Integer)
        Dim objReg As New clsRegistry
        If objReg.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "level", intMacro) = 0 Then
            objReg.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "level", WORD_MACRO_SECURITY)
        ElseIf objReg.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\10.0\Word\Security", "level", intMacro) = 0 Then
            objReg.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\10.0\Word\Security", "level", WORD_MACRO_SECURITY)
        ElseIf objReg.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\9.0\Word\Security", "level", intMacro) = 0 Then
            objReg.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\9.0\Word\Security", "level", WORD_MACRO_SECURITY)
        End If

        If objReg.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "AccessVBOM", intVBProject) = 0 Then
            objReg.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "AccessVBOM", WORD_VBPROJECT_SECURITY)
        End If
    End Sub
    ''' <summary>
    ''' Writes the saved values back under the same key SetWordMacro would choose, found again by
    ''' reading into a scratch variable. AddValue calls it from Finally.
    ''' </summary>
    Private Sub BackWordMacro(ByRef intMacro As Integer, ByRef intVBProject As Integer)
        Dim objReg As New clsRegistry
        Dim i As Integer
        If objReg.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "level", i) = 0 Then
            objReg.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "level", intMacro)
        ElseIf objReg.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\10.0\Word\Security", "level", i) = 0 Then
            objReg.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\10.0\Word\Security", "level", intMacro)
        ElseIf objReg.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\9.0\Word\Security", "level", i) = 0 Then
            objReg.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\9.0\Word\Security", "level", intMacro)
        End If

        If objReg.GetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "AccessVBOM", i) = 0 Then
            objReg.SetRegKeyInt32("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\Word\Security", "AccessVBOM", intVBProject)
        End If
    End Sub
    ''' <summary>
    ''' Copies the selected report from the report folder to a place chosen in a save dialog,
    ''' overwriting any file already there. The dialog appears only when the report file exists. An
    ''' IOException shows a hint about an open file, and the exception thrown after it stops at the
    ''' outer Catch.
    ''' </summary>
    Private Sub AcessReportOutput()
        '报告输出
        Dim frmReport As frmSelDeclareTbs
        Dim sfdReport As SaveFileDialog
        Dim intRow As Integer = 0

        Try

            frmReport = New frmSelDeclareTbs
            intRow = Me.cfgDoc_Temp_Var.Row
            Dim wordPath As String = RTrim(CString(cfgDoc_Temp_Var.GetData(intRow, FD_DOC_NAME), ""))
            sfdReport = New SaveFileDialog
            sfdReport.FileName = wordPath
            sfdReport.Title = "导出评估报告"
            sfdReport.Filter = "评估报告 (*.doc)|*.doc"
            sfdReport.RestoreDirectory = True

            If cfgDoc_Temp_Var.Row < 1 Then
                Exit Sub
            End If

            Try
                strDocSavePath = Path.Combine(Path.Combine(G_RegInfo.strSysDataPath, "Doc"), G_ProjectFileName.Substring(G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1, G_ProjectFileName.Length - G_ProjectFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) - 5))
                Dim fileString As String = strDocSavePath
                Dim copyString As String = RTrim(CString(cfgDoc_Temp_Var.GetData(intRow, FD_DOC_NAME), ""))
                wordPath = sfdReport.FileName
                If File.Exists(Path.Combine(fileString, wordPath)) Then
                    If sfdReport.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        wordPath = sfdReport.FileName
                        Me.Cursor = Cursors.WaitCursor
                        Me.Invalidate()
                        Me.Update()
                        If File.Exists(Path.Combine(fileString, copyString)) Then
                            ' The target was confirmed in the dialog, so the copy overwrites
                            ' without asking again.
                            File.Copy(fileString & "\" & copyString, wordPath, True)
                        End If
                        MsgBox("导出评估报告成功！", MsgBoxStyle.Information, MSGTITLE_ZCPG)
                    End If
                Else
                    MessageBox.Show("对不起，您要导出的评估报告还未生成！请先生成评估报告。", MESSENGE_TITLE_ERROR, MessageBoxButtons.OK, _
                                   MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                End If

            Catch ex As IOException
                MsgBox(String.Format("请检查文件'{0}'是否已经打开或正在使用中！", Path.GetFileName(wordPath)), MsgBoxStyle.Critical, Me.Text)
                Throw New Exception
            Catch ex As Exception
                MsgBox("导出评估报告失败！" & ex.Message, MsgBoxStyle.Critical, Me.Text)
            End Try

        Catch ex As Exception
        Finally
            If Not frmReport Is Nothing Then
                frmReport = Nothing
            End If
            If Not sfdReport Is Nothing Then
                sfdReport = Nothing
            End If

            Me.Cursor = Cursors.Default
        End Try
    End Sub
    '解决在生成报告时，打开一个word后在关闭时，程序一直不退出的问题
    Private Sub Exitword()
        ' Quits the shared Word instance without prompts and drops the reference. Callers run it
        ' before deleting or replacing a report so Word holds no lock on the file.
        ' m_ObjWordDocument still points at a document of the quit instance; OpenWordFile notices
        ' this when reading it fails.
        Dim i As Integer
        If Not m_ObjWordApp Is Nothing Then
            i = 0
            Try
                m_ObjWordApp.DisplayAlerts = Word.WdAlertLevel.wdAlertsNone
                m_ObjWordApp.Quit()
                i = GC.GetGeneration(m_ObjWordApp)
                m_ObjWordApp = Nothing
                GC.Collect(i)
            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
