' Declares the controls, construction and disposal of a settings dialog, plus the private state it
' keeps. The form holds a tab control with pages for the project path, view colours, print and
' report options, and other options, and each control is a field here. The constructor chains to
' the base Form constructor and then calls InitializeComponent. Dispose releases the components
' container before handing off to the base class. The private fields at the end hold a graph path,
' the lock and unlock texts, a time-interval limit and several Boolean flags.
#Region " Option编译指令和 Import命名空间 "
Option Strict On
Option Explicit On 

Imports System.Windows.Forms
Imports Microsoft.Win32

#End Region

Partial Public Class frmSystemSetting
    Inherits System.Windows.Forms.Form

#Region " Windows Form 设计器生成的代码 "

    ''' <summary>
    ''' The base Form constructor runs first, so InitializeComponent works on an already constructed
    ''' form object.
    ''' </summary>
    Public Sub New()
        MyBase.New()


        '在 InitializeComponent() 调用之前添加任何初始化
        InitializeComponent()

    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, so only the base class is
        ' released and managed components are left alone, since they may already have been
        ' finalized.
        If disposing Then
            ' components may be Nothing, so this check keeps Dispose from throwing a
            ' NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Base disposal runs whether or not disposing is True, and it runs after the container is
        ' released, so the form's own resources are freed on both paths.
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to these controls' events with Handles clauses,
    ''' and Friend exposes each control to other code in the same assembly.
    ''' </summary>
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tbcSysSetting As System.Windows.Forms.TabControl
    Friend WithEvents tbpSetPrjPath As System.Windows.Forms.TabPage
    Friend WithEvents tbpSetView As System.Windows.Forms.TabPage
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents gbxPrjPath As System.Windows.Forms.GroupBox
    Friend WithEvents txtPrjPath As System.Windows.Forms.TextBox
    Friend WithEvents gbxSetColor As System.Windows.Forms.GroupBox
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents lblsjtz As System.Windows.Forms.Label
    Friend WithEvents lblxmhb As System.Windows.Forms.Label
    Friend WithEvents lblColor2 As System.Windows.Forms.Label
    Friend WithEvents lblColor3 As System.Windows.Forms.Label
    Friend WithEvents tbpSetPrintRep As System.Windows.Forms.TabPage
    Friend WithEvents chkSubtotal As System.Windows.Forms.CheckBox
    Friend WithEvents chkDotZero As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents gpbPrint As System.Windows.Forms.GroupBox
    Friend WithEvents gpbPage As System.Windows.Forms.GroupBox
    Friend WithEvents chkExegesis As System.Windows.Forms.CheckBox
    Friend WithEvents rbtPageFormat2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents rbtPageFormat1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkAutoReduce As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so under Option Strict On reading it as an Integer row
    ''' count needs an explicit conversion such as CInt.
    ''' </summary>
    Friend WithEvents nudRowsPerPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRows As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtTop As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtLeft As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkPrint As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pcbGraph As System.Windows.Forms.PictureBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents rbtFen As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbtYuan As System.Windows.Forms.RadioButton
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents rbthundredYuan As System.Windows.Forms.RadioButton
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents chkDataGroup As System.Windows.Forms.CheckBox
    Friend WithEvents lblDataExistColor As System.Windows.Forms.Label
    Friend WithEvents lblCapitalColor As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnExplore_tp1 As System.Windows.Forms.Button
    Friend WithEvents btnExplore_tp3 As System.Windows.Forms.Button
    Friend WithEvents txtBakPath As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons sharing one parent container are mutually exclusive, so if the rdbBakRec
    ''' options sit in the same group box, checking one unchecks the others.
    ''' </summary>
    Friend WithEvents rdbBakRec_10 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbBakRec_5 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbBakRec_20 As System.Windows.Forms.RadioButton
    Friend WithEvents chbIsAutoBk As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chbIsDuBk As System.Windows.Forms.CheckBox
    Friend WithEvents lblDuBkInterval As System.Windows.Forms.Label
    ''' <summary>
    ''' The interval is typed as free text, and Option Strict On forbids implicit narrowing, so the
    ''' text has to be parsed explicitly before it can be compared with an Integer such as
    ''' TIME_INTERVAL_DEFAULT_MAX.
    ''' </summary>
    Friend WithEvents txtTimeInterval As System.Windows.Forms.TextBox
    Friend WithEvents labColor5 As System.Windows.Forms.Label
    Friend WithEvents tbpOther As System.Windows.Forms.TabPage
    Friend WithEvents RadioButtonRight As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLeft As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoRunFrmData As System.Windows.Forms.CheckBox
    Friend WithEvents chkZero As System.Windows.Forms.CheckBox
    Friend WithEvents chkSelectAllPr As System.Windows.Forms.CheckBox
    Friend WithEvents txtPGjigou As System.Windows.Forms.TextBox
    Friend WithEvents txtFrdaibiao As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkZhushiColor As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents lblColorWord As System.Windows.Forms.Label
    Friend WithEvents lblDGColorA As System.Windows.Forms.Label
    Friend WithEvents lblDGColorC As System.Windows.Forms.Label
    Friend WithEvents lblDGColorB As System.Windows.Forms.Label
    Friend WithEvents chkDGisColor As System.Windows.Forms.CheckBox
    Friend WithEvents LabelC As System.Windows.Forms.Label
    Friend WithEvents LabelB As System.Windows.Forms.Label
    Friend WithEvents LabelA As System.Windows.Forms.Label
    Friend WithEvents LabelE As System.Windows.Forms.Label
    Friend WithEvents LabelD As System.Windows.Forms.Label
    Friend WithEvents lblDGColorE As System.Windows.Forms.Label
    Friend WithEvents lblDGColorD As System.Windows.Forms.Label
    Friend WithEvents GroupBoxdg As System.Windows.Forms.GroupBox
    Friend WithEvents RadioPGflg As System.Windows.Forms.RadioButton
    Friend WithEvents RadioDGflg As System.Windows.Forms.RadioButton
    Friend WithEvents chkPrintEachObj As System.Windows.Forms.CheckBox
#End Region

#Region "变量声明区"
    ''' <summary>
    ''' Fields without an initializer start at their type's default, so this flag and m_blnClose
    ''' begin False, and m_strGraphPath begins as Nothing rather than as a string instance.
    ''' </summary>
    Private m_blnIsRaiseCheckChange As Boolean
    Private m_strGraphPath As String
    Private m_blnClose As Boolean
    ''' <summary>
    ''' A class-level Const with no access modifier defaults to Private, so this limit of 120 is
    ''' visible only inside frmSystemSetting.
    ''' </summary>
    Const TIME_INTERVAL_DEFAULT_MAX As Integer = 120

    ''' <summary>
    ''' These hold the Chinese words for lock and unlock, and keeping them as named constants gives
    ''' one place to change both texts.
    ''' </summary>
    Private Const STR_LOCK As String = "加锁"
    Private Const STR_UNLOCK As String = "解锁"

    Private m_blnIstbcSysSeting As Boolean = False '标记是否使用【系统设置】窗体来【项目开工标识】
    Private m_blnIsPreviewing As Boolean = False '标记是否在【打印预览】窗体预览
    ''' <summary>
    ''' Like the flags above, these two have no initializer and so start False each time a new form
    ''' instance is created.
    ''' </summary>
    Private m_blnPromptDataGroupChged As Boolean
    Private m_blnDagouflgChged As Boolean
#End Region

End Class
