' Dialog for picking one row from a grid. The constructor only stores an id string, display text
' and a flag. Clicking the grid turns OK off when the selected row has no value in column 0, and
' back on otherwise. The OK handler then copies columns 0, 1 and 3 and the row index into fields,
' which the read-only properties return. Until OK succeeds, those properties return Nothing.
Option Strict Off
Option Explicit On

Public Class frmSelGzdgTbs
    Inherits System.Windows.Forms.Form
    Private m_strTblId As String
    Private m_TblId As System.Guid
    Private m_intEvaluateMode As Integer
    Private m_strDGId As String                                 '工作底稿id
    Private m_strDGName As String                               '工作底稿名称
    Private m_strType As String                               '工作底稿类型
    Private m_strRow As String                               '工作底稿行
    Private m_TBName As String
    Private m_intflg As Integer
    Private m_arrDecTablesList As ArrayList

    ''' <summary>
    ''' Call InitializeComponent first so that the grid and buttons exist before any handler can
    ''' run. The three arguments are only stored here.
    ''' </summary>
    Public Sub New(ByVal strTbGuid As String, ByVal strText As String, Optional ByVal iflg As Integer = 0)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        m_TBName = strText
        m_intflg = iflg
        m_strTblId = strTbGuid
    End Sub

    '返回选中的工作底稿数据集
    '********************************************************
    '属        性:  GetSelTables
    '功        能： 返回选中的工作底稿数据集
    '********************************************************
    Public ReadOnly Property GetSelTables() As ArrayList
        Get
            GetSelTables = Me.m_arrDecTablesList
        End Get
    End Property
    '返回选中的工作底稿行
    '********************************************************
    '属        性:  selectDG_Row
    '功        能： 返回选中的工作底稿行
    '********************************************************
    Public ReadOnly Property selectDG_Row() As String
        Get
            ' The row number is kept as text. For example, selected row 5 is returned as "5".
            selectDG_Row = Me.m_strRow
        End Get
    End Property
    '返回选中的工作底稿名称
    '********************************************************
    '属        性:  selectDG_Name
    '功        能： 返回选中的工作底稿名称
    '********************************************************
    Public ReadOnly Property selectDG_Name() As String
        Get
            selectDG_Name = Me.m_strDGName
        End Get
    End Property
    '返回选中的工作底稿ID
    '********************************************************
    '属        性:  selectDG_Guid
    '功        能：返回选中的工作底稿ID
    '********************************************************
    Public ReadOnly Property selectDG_Guid() As String
        Get
            selectDG_Guid = Me.m_strDGId
        End Get
    End Property
    '返回选中的工作底稿Type
    '********************************************************
    '属        性:  selectDG_Type
    '功        能：返回选中的工作底稿Type
    '********************************************************
    Public ReadOnly Property selectDG_Type() As String
        Get
            selectDG_Type = Me.m_strType
        End Get
    End Property


    Private Sub frmSelGzdgTbs_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click
        ' Column 0 is hidden and holds the id, so a null id marks an empty row. Leaving here keeps
        ' the earlier values, and clearing the dialog result keeps OK from reaching the caller.
        If C1FGridDeclareTbls(C1FGridDeclareTbls.RowSel, 0) Is Nothing Then Me.DialogResult = System.Windows.Forms.DialogResult.None : Exit Sub
        ' Trim drops spaces around the id, and column 2 is never read. If a cell in column 1 or 3
        ' is empty while column 0 has an id, the value handed to Trim is whatever CString returns
        ' for Nothing with "" passed as the second argument.
        m_strDGId = Trim(CString(C1FGridDeclareTbls(C1FGridDeclareTbls.RowSel, 0), ""))
        m_strDGName = Trim(CString(C1FGridDeclareTbls(C1FGridDeclareTbls.RowSel, 1), ""))
        m_strType = Trim(CString(C1FGridDeclareTbls(C1FGridDeclareTbls.RowSel, 3), ""))
        ' RowSel is an Integer. With Option Strict Off it is converted to text when stored here,
        ' so row 3 becomes "3".
        m_strRow = C1FGridDeclareTbls.RowSel
    End Sub
    Private Sub SetChildData(ByVal objDataRowView As DataRowView, ByRef intIdx As Integer)
        Dim objDRView As DataRowView
        Dim objDVuew As DataView
    End Sub

    ''' <summary>
    ''' Clicking a row re-checks column 0 on every click. A later click on a filled row undoes an
    ''' earlier disable.
    ''' </summary>
    Private Sub C1FGridDeclareTbls_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C1FGridDeclareTbls.Click
        If C1FGridDeclareTbls(C1FGridDeclareTbls.RowSel, 0) Is Nothing Then
            ' The user is warned that an empty entry cannot be chosen, and OK stays disabled until
            ' a filled row is clicked.
            MsgBox("工作底稿列表不能选择一条空数据，请重新选择！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "注意")
            btnOk.Enabled = False
            Exit Sub

        Else
            btnOk.Enabled = True
        End If
    End Sub
End Class
