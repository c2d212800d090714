''' <summary>
''' A dialog for a template's identity fields. On load it either makes a new GUID with a zero user
''' count and the version constant, or reads name, description, user count and version from the
''' first row of the shared TemplateInf table. OK checks the name (not blank, accepted by
''' CheckFullPath, not already taken unless unchanged), then either calls CreateDSFromXSD and
''' AddTEData or writes the fields back into that row. m_bClose links the button handlers to the
''' Closing handler, so a failed check keeps the dialog open.
''' </summary>
Public Class frmTEInfo

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' bNew is stored before InitializeComponent so that Load can see which mode to use.
    ''' </summary>
    Public Sub New(ByVal bNew As Boolean)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        m_blnIsNewTpl = bNew
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

#Region " 私有数据成员 "

    ''' <summary>
    ''' Only the Boolean constructor sets this, so the parameterless constructor always opens in
    ''' edit mode.
    ''' </summary>
    Private m_blnIsNewTpl As Boolean
    Private m_bClose As Boolean
    ''' <summary>
    ''' Holds the right-trimmed name as loaded, so an edit that keeps the name skips the duplicate
    ''' check; in new mode it stays Nothing.
    ''' </summary>
    Private m_strTENMChanged As String

    'Guid of the template
    Private m_TEGuid As Guid

#End Region

#Region " 公共常量 "

    Private Const USW_TENM_HAS_EXISTED As String = "该模版名称已经存在！"
    Private Const USW_TENM_IS_NULL As String = "模版名称不能为空！"
    Private Const USW_TENM_IS_INVALID As String = "该模版名称含有非法字符！"

#End Region

    Private Sub frmTEInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_blnIsNewTpl Then
            'generate a new guid
            m_TEGuid = Guid.NewGuid

            txtTE_ID.Text = m_TEGuid.ToString
            txtTE_usercnt.Text = CStr(0)
            txtTE_ver.Text = TEMPLATE_DATABASE_VERSION9
        Else
            ' Edit mode assumes TemplateInf has at least one row and reads only row 0.
            m_TEGuid = CType(basDBio.m_dataSet.Tables("TemplateInf").Rows(0).Item("TEUID"), Guid)
            txtTE_ID.Text = m_TEGuid.ToString
            txtTE_name.Text = RTrim(basDBio.m_dataSet.Tables("TemplateInf").Rows(0).Item("TEUName"))
            m_strTENMChanged = txtTE_name.Text

            txtTE_des.Text = RTrim(basDBio.m_dataSet.Tables("TemplateInf").Rows(0).Item("TEDescribe"))
            ' Str puts a leading space before non-negative numbers, e.g. 5 becomes " 5".
            txtTE_usercnt.Text = Str(basDBio.m_dataSet.Tables("TemplateInf").Rows(0).Item("TEUserCount"))
            txtTE_ver.Text = RTrim(basDBio.m_dataSet.Tables("TemplateInf").Rows(0).Item("TEVersion"))
        End If

        m_bClose = True
        txtTE_name.Select()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If RTrim(txtTE_name.Text) = "" Then
            MsgBox(USW_TENM_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
            txtTE_name.Focus()
            m_bClose = False
            Exit Sub
        End If

        If Not basCommon.CheckFullPath(RTrim(txtTE_name.Text)) Then
            MsgBox(USW_TENM_IS_INVALID, MsgBoxStyle.Exclamation, Me.Text)
            txtTE_name.Focus()
            txtTE_name.SelectAll()
            m_bClose = False
            Exit Sub
        End If

        ' Or evaluates both operands; a new template's name is always checked, an edited one only
        ' when its trimmed text differs from the loaded name.
        If m_blnIsNewTpl Or m_strTENMChanged <> RTrim(txtTE_name.Text) Then
            If basDBio.IsTEUNameExist(RTrim(txtTE_name.Text)) Then
                MsgBox(USW_TENM_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
                txtTE_name.Focus()
                txtTE_name.SelectAll()
                m_bClose = False
                Exit Sub
            End If
        End If

        If m_blnIsNewTpl Then
            Me.Cursor = Cursors.WaitCursor
            Me.Invalidate()
            Me.Update()

            basDBio.CreateDSFromXSD()
            basDBio.AddTEData(m_TEGuid, RTrim(txtTE_name.Text), RTrim(txtTE_des.Text), RTrim(txtTE_ver.Text), CInt(txtTE_usercnt.Text))
        Else
            ' The row is changed in place; the GUID and user count are not written back.
            basDBio.m_dataSet.Tables("TemplateInf").Rows(0).Item("TEUName") = RTrim(txtTE_name.Text)
            basDBio.m_dataSet.Tables("TemplateInf").Rows(0).Item("TEDescribe") = RTrim(txtTE_des.Text)
            basDBio.m_dataSet.Tables("TemplateInf").Rows(0).Item("TEVersion") = RTrim(txtTE_ver.Text)
        End If

        Me.Cursor = Cursors.Default
        m_bClose = True
        ' Assigning DialogResult closes the modal dialog; Closing then sees m_bClose True and
        ' allows it.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub



    ''' <summary>
    ''' btnOK_Click closes the dialog with DialogResult OK only after its checks pass. A failed check
    ''' sets m_bClose to False, which cancels the next close once. The flag is then reset so a later
    ''' close from the title bar still works.
    ''' </summary>
    Private Sub frmTEInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub



End Class
