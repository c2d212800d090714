' Holds the constructor, disposal logic and control fields of a WinForms project-information form,
' plus a few private fields for the form's own state. The constructor builds the control tree
' through InitializeComponent, and Dispose tears down the designer's component container. The
' declared controls are grouped under name prefixes PI, AF and WT. These prefixes match the tab
' pages tbpPI, tbpPI_AF and tbpPI_WT inside tbcPrjInfo, with tbpPI_OTHER as a fourth page. Buttons
' btnOk, btnCancel and btnDef, a DataSet and a Boolean flag complete the form's state.
Imports System.Windows.Forms
Partial Public Class frmPrjInfo
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' The base Form constructor must run before InitializeComponent, so the window object exists
    ''' before controls are created and added to it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Overrides the Form disposal hook so the designer's component container is released along
    ''' with the form.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, not during finalization; managed
        ' components are released only in that case.
        If disposing Then
            ' components stays Nothing when no designer component needing disposal was created, so
            ' the test avoids a null reference on that path.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base Form still releases its window handle and child controls
        ' even when disposing is False.
        MyBase.Dispose(disposing)
    End Sub

    '!!! 请勿使用代码编辑器修改。
    Friend WithEvents Label32 As System.Windows.Forms.Label
    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses. If a field
    ''' is assigned a different control, those handlers move to the new instance.
    ''' </summary>
    Friend WithEvents txtWT_StatusBrief As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_GuildBrief As System.Windows.Forms.TextBox
    Friend WithEvents cbxWT_GuildKind As System.Windows.Forms.ComboBox
    Friend WithEvents cbxWT_FirmKind As System.Windows.Forms.ComboBox
    Friend WithEvents txtWT_UpLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_Functionary As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_Phone As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_ArtificialPerson As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_ZCZB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    ''' <summary>
    ''' One of the tab pages inside tbcPrjInfo. The WT-prefixed text boxes and combo boxes form the
    ''' field set placed on it by name.
    ''' </summary>
    Friend WithEvents tbpPI_WT As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnDef As System.Windows.Forms.Button
    Friend WithEvents txtAF_Frdaibiao As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAF_PGjigou As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents tbpPI_OTHER As System.Windows.Forms.TabPage
    Friend WithEvents txtmoban_info As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents dtpPI_Benchmark As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbxPI_EvaluateMode As System.Windows.Forms.ComboBox
    Friend WithEvents txtAF_Remark As System.Windows.Forms.TextBox
    Friend WithEvents txtPI_SubjectName As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_EvaluateScope As System.Windows.Forms.TextBox
    Friend WithEvents txtPI_AssetFirm As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txtAF_EvaluatePurpose As System.Windows.Forms.TextBox
    Friend WithEvents txtPI_Functionary As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_MainProblem As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txtAF_Special As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_StatusBrief As System.Windows.Forms.TextBox
    Friend WithEvents txtPI_SubjectNo As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_GuildBrief As System.Windows.Forms.TextBox
    Friend WithEvents cbxAF_GuildKind As System.Windows.Forms.ComboBox
    Friend WithEvents cbxAF_FirmKind As System.Windows.Forms.ComboBox
    Friend WithEvents txtAF_Phone As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_UpLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_ContractPerson As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txtAF_WorkScope As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_Functionary As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtAF_ArtificialPerson As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtAF_Address As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    ''' <summary>
    ''' Tab page for the AF-prefixed fields, which repeat most WT field names (Name, Phone, UpLevel,
    ''' GuildKind, FirmKind) and add evaluation fields such as EvaluatePurpose and EvaluateScope.
    ''' </summary>
    Friend WithEvents tbpPI_AF As System.Windows.Forms.TabPage
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    ''' <summary>
    ''' btnOk, btnCancel and btnDef are the form's action buttons; their handlers are bound through
    ''' the WithEvents fields.
    ''' </summary>
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents txtPI_Evaluater As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtWT_Special As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These later fields use unqualified type names such as TabPage and Label, which resolve
    ''' through the Imports System.Windows.Forms at the top.
    ''' </summary>
    Friend WithEvents tbpPI As TabPage
    Friend WithEvents tbcPrjInfo As TabControl
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtPI_Client As TextBox

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' The doubled quote inside the literal is VB's escape for one quote character, so the message
    ''' lists / \ " | * &lt; &gt; : ; ? as the rejected characters.
    ''' </summary>
    Private Const USW_PISNO_IS_NOT_VALID As String = "含有非法字符！不能包含 /\""|*<>:;? "
    ''' <summary>
    ''' DataSet held for the lifetime of the form instance and shared by its methods.
    ''' </summary>
    Private m_dsProjectInfo As DataSet
    ''' <summary>
    ''' Instance flag that starts as False, the default for a Boolean field, until code on the form
    ''' sets it.
    ''' </summary>
    Private m_bClose As Boolean

End Class
