' Edits one field definition as a modal dialog over the shared DataSet in basDBio, either adding a
' new row to "FieldInf" or rewriting an existing one. The caller sets SelTBUID, SelFDUID, SelRow
' and CtlEnbale before the form loads. An empty SelFDUID means a new field; otherwise the row with
' that key is loaded into the controls. btnOK_Click validates the name, writes the row and sets
' DialogResult, while the Closing handler uses m_bClose to keep the form open after a failed
' check, and HasFDInfoChanged then tells the caller whether a row was written.
Option Strict Off
Option Explicit On 

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class frmFDInfo

    Public Sub New()
        MyBase.New()

        ' 该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Read only in Load, and only when basMain.G_FromZCPGTableId is not empty. In that case it
    ''' decides whether the display order, type, description and detail button are enabled. If the
    ''' caller never sets it, it is False and those controls are disabled.
    ''' </summary>
    Public WriteOnly Property CtlEnbale() As Boolean
        Set(ByVal Value As Boolean)
            m_CtlEnbale = Value
        End Set
    End Property

    Private m_intRowIdx As Integer  '控件所在行
    Private m_bClose As Boolean     '是否允许关闭窗体
    Private m_blnShowDetail As Boolean  '是否已经显示详细信息
    Private m_strSelTBUID As String '当前数据表的标识，用于查找得到表名
    Private m_strSelFDUID As String '当前字段的标识，用于查找得到字段名
    Private m_strFDNMChanged As String  '记录修改前的字段名
    ''' <summary>
    ''' Assigned only by cbxFD_FX_SelectedIndexChanged. btnOK_Click writes it unchanged into
    ''' FDAnalysisUsed on both the add and the update path.
    ''' </summary>
    Private m_intFDAnalysisUsed As Integer  ' 固定资产卡片的字段分析类型
    ''' <summary>
    ''' Found in Load by SelFDUID and written back in place by btnOK_Click, which sets it to Nothing
    ''' after the update.
    ''' </summary>
    Private m_CurDataRow As DataRow     '记录当前修改的字段
    Private m_blnHasChanged As Boolean  '信息是否被修改
    Private m_CtlEnbale As Boolean

    ''' <summary>
    ''' False after Load. It becomes True only when btnOK_Click has added or updated a row, so a
    ''' cancelled dialog or a failed check leaves it False.
    ''' </summary>
    Public ReadOnly Property HasFDInfoChanged() As Boolean
        Get
            HasFDInfoChanged = m_blnHasChanged
        End Get
    End Property
    ''' <summary>
    ''' Used only when adding a field: Load copies it into the display order box, and btnOK_Click
    ''' takes FDDisplayNo from that box.
    ''' </summary>
    Public WriteOnly Property SelRow() As Integer
        Set(ByVal Value As Integer)
            m_intRowIdx = Value
        End Set
    End Property

    Public WriteOnly Property SelTBUID() As String
        Set(ByVal Value As String)
            m_strSelTBUID = Value
        End Set
    End Property

    Public WriteOnly Property SelFDUID() As String
        Set(ByVal Value As String)
            m_strSelFDUID = Value
        End Set
    End Property

    ''' <summary>
    ''' Positions of the items in cbxFD_type. Load and cbxFD_type_SelectedIndexChanged rely on the
    ''' list order matching these indexes.
    ''' </summary>
    Const CMB_FDTYPE_INDEX_INT = 0
    Const CMB_FDTYPE_INDEX_DBL = 1
    Const CMB_FDTYPE_INDEX_DATE = 2
    Const CMB_FDTYPE_INDEX_STR = 3

    ''' <summary>
    ''' Stored FDType codes that Load maps to the combo indexes above. Any other stored code is
    ''' shown as the text item.
    ''' </summary>
    Const FDType_INT = 2
    Const FDType_DOUBLE = 5
    Const FDType_DATE = 7

    Private Const BTN_TEXT_BASICINFO As String = "基本信息(&B)︽"
    Private Const BTN_TEXT_MOREDETAILS As String = "详细信息(&M)︾"
    Private Const USW_FDNM_IS_NULL As String = "字段名称不能为空！"
    Private Const USW_FDNM_HAS_EXISTED As String = "该字段名称已经存在！"
    Private Const USW_FDNM_IS_NOT_VALID As String = "字段名称中含有非法字符！"

    ''' <summary>
    ''' Fills the controls from the existing FieldInf row, or with defaults for a new field, then
    ''' trims the analysis list and sets control states. Setting the check boxes and combos here
    ''' raises their change handlers, which enable or disable the dependent controls.
    ''' </summary>
    Private Sub frmFDInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim intTBType As Integer
        Dim strPrintName As String
        Dim drGroup As DataRow()
        Dim rowI As DataRow

        lblMemo.Text = String.Format("提示：打印名称中可以用 {0} 符号设置打印时的强制换行。" & vbCrLf & "例如：将字段打印名称设置为""委托代销{0}单位名称""后，该字段分成两行打印。", "|")

        '增加打印分组名
        cbxFD_PrtGroup.Items.Add("")
        ' Group names are added in PGIFDGpIdx order after a blank first entry. Choosing the blank
        ' entry later means the field has no print group.
        drGroup = basDBio.m_dataSet.Tables("PrintGroupInf").Select("", "PGIFDGpIdx")
        For i = 0 To drGroup.Length - 1
            rowI = drGroup(i)
            cbxFD_PrtGroup.Items.Add(CString(rowI.Item("PGIFDGroupName"), ""))
        Next
        rowI = Nothing
        If m_strSelFDUID <> "" Then
            ' Rows.Find looks up by the primary key of FieldInf, so SelFDUID must hold that key
            ' value.
            m_CurDataRow = basDBio.m_dataSet.Tables("FieldInf").Rows.Find(m_strSelFDUID)
            If Not m_CurDataRow Is Nothing Then

                txtFD_Name.Text = RTrim(CString(m_CurDataRow("FDName"), ""))
                ' Kept so btnOK_Click can skip the duplicate-name check when the name was not
                ' changed.
                m_strFDNMChanged = txtFD_Name.Text
                txtFD_des.Text = RTrim(CString(m_CurDataRow("FDDescribe"), ""))
                If m_CurDataRow.Item("FDType") = FDType_INT Then
                    cbxFD_type.Text = Me.cbxFD_type.Items.Item(CMB_FDTYPE_INDEX_INT)
                ElseIf m_CurDataRow.Item("FDType") = FDType_DOUBLE Then    '实数
                    cbxFD_type.Text = Me.cbxFD_type.Items.Item(CMB_FDTYPE_INDEX_DBL)
                    Me.cmbDot.Enabled = True
                ElseIf m_CurDataRow.Item("FDType") = FDType_DATE Then    '日期型
                    cbxFD_type.Text = Me.cbxFD_type.Items.Item(CMB_FDTYPE_INDEX_DATE)
                Else    'm_CurDataRow.Item("FDType")>=10 字符串
                    cbxFD_type.Text = Me.cbxFD_type.Items.Item(CMB_FDTYPE_INDEX_STR)
                    Me.txtFD_TextLen.Enabled = True
                End If

                txtFD_displayno.Text = CInteger(m_CurDataRow.Item("FDDisplayNo"), 0)
                '小数点位数
                Me.cmbDot.SelectedIndex = CInteger(m_CurDataRow.Item("FDDigitsOfDecimal"), 0) + 1

                txtFD_TextLen.Text = RTrim(Str(m_CurDataRow.Item("FDTextLength")))
                ' &H1 = 2^0 = 1
                If (CInteger(m_CurDataRow.Item("FDPrintFlag"), 0) And &H1) = &H1 Then
                    ckbFD_IsPrint.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    ckbFD_IsPrint.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                If (CInteger(m_CurDataRow.Item("FDForDeclare"), 0) And &H1) = &H1 Then
                    ckbFD_IsCheck.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    ckbFD_IsCheck.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                If (CInteger(m_CurDataRow.Item("FDForSubTotal"), 0) And &H1) = &H1 Then
                    ckbFD_IsSubTotal.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    ckbFD_IsSubTotal.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If

                ' GetFD_AnalysisUsed turns the stored code into a list index; for example, 1025
                ' gives index 6. Codes it does not list give index 0.
                cbxFD_FX.Text = cbxFD_FX.Items(GetFD_AnalysisUsed(m_CurDataRow.Item("FDAnalysisUsed")))
                '如果没有设置打印名称就默认用字段名
                strPrintName = basCommon.CString(m_CurDataRow.Item("FDPrintName"), "")
                ' A blank or whitespace-only print name falls back to the field name.
                If Trim(strPrintName) = "" Then strPrintName = basCommon.CString(m_CurDataRow.Item("FDName"), "")
                txtFD_PrtName.Text = RTrim(strPrintName)

                ' The group name is shown only when the stored ID still matches a PrintGroupInf
                ' row. Otherwise the combo keeps its blank default.
                If Not IsDBNull(m_CurDataRow.Item("FDPrintGroupID")) Then
                    rowI = basDBio.m_dataSet.Tables("PrintGroupInf").Rows.Find(m_CurDataRow.Item("FDPrintGroupID"))
                    If Not rowI Is Nothing Then
                        cbxFD_PrtGroup.Text = CString(rowI.Item("PGIFDGroupName"), "")
                    End If
                    rowI = Nothing
                End If
            End If
        Else
            ' Defaults for a new field: integer type, display order from SelRow, printing on and
            ' the first analysis entry.
            cbxFD_type.Text = Me.cbxFD_type.Items.Item(CMB_FDTYPE_INDEX_INT)

            txtFD_displayno.Text = m_intRowIdx
            ckbFD_IsPrint.CheckState = System.Windows.Forms.CheckState.Checked

            cbxFD_FX.Text = cbxFD_FX.Items(0)

        End If

        'Modify the "Increment Rate" rely on the table type

        rowI = basDBio.m_dataSet.Tables("TableInf").Rows.Find(m_strSelTBUID)
        If Not rowI Is Nothing Then
            intTBType = CInteger(rowI.Item("TBType"), 0)
        End If
        ' intTBType stays 0 when the table row is not found. "增值率" is kept only for type 2
        ' tables.
        If intTBType <> 2 Then
            cbxFD_FX.Items.Remove("增值率")
        End If

        ' These controls are locked or unlocked only in this mode; outside it they keep their
        ' designer state.
        If basMain.G_FromZCPGTableId <> "" Then
            Me.txtFD_displayno.Enabled = m_CtlEnbale
            Me.cbxFD_type.Enabled = m_CtlEnbale
            Me.txtFD_des.Enabled = m_CtlEnbale
            Me.btnMoreDetail.Enabled = m_CtlEnbale

        End If
        ' Reset after the control assignments above, so nothing done while loading counts as a
        ' change and the first close is allowed.
        m_blnHasChanged = False
        m_blnShowDetail = False
        m_bClose = True

    End Sub

    ''' <summary>
    ''' Validates the name, then adds or updates the FieldInf row. Each failed check sets m_bClose
    ''' to False and returns without setting DialogResult, so the form stays open with the focus on
    ''' the name box.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Eight characters, given by character code, that may not appear in a field name. The name
        ' is rejected if it contains any of them.
        Dim InvalidChar(7) As Char
        InvalidChar(0) = Chr(91)
        InvalidChar(1) = Chr(93)
        InvalidChar(2) = Chr(33)
        InvalidChar(3) = Chr(46)
        InvalidChar(4) = Chr(39)
        InvalidChar(5) = Chr(126)
        InvalidChar(6) = Chr(96)
        InvalidChar(7) = Chr(124)

        '如果输入的字段名称为空
        If RTrim(txtFD_Name.Text) = "" Then
            MsgBox(USW_FDNM_IS_NULL, MsgBoxStyle.Exclamation, Me.Text)
            txtFD_Name.Focus()
            m_bClose = False
            Exit Sub
        Else
            ' Only trailing spaces are removed before the check, so leading spaces stay part of
            ' the name.
            If RTrim(txtFD_Name.Text).IndexOfAny(InvalidChar) <> -1 Then
                MsgBox(USW_FDNM_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text)
                txtFD_Name.Focus()
                txtFD_Name.SelectAll()
                m_bClose = False
                Exit Sub
            End If
        End If

        ' The duplicate check runs for every new field. For an existing field it runs only when
        ' the trimmed name differs from the one loaded in Load, so saving an unchanged name does
        ' not match itself.
        If RTrim(m_strSelFDUID) = "" Or m_strFDNMChanged <> RTrim(txtFD_Name.Text) Then
            If basDBio.IsFDNameExist(m_strSelTBUID, RTrim(txtFD_Name.Text)) Then
                MsgBox(USW_FDNM_HAS_EXISTED, MsgBoxStyle.Exclamation, Me.Text)
                txtFD_Name.Focus()
                txtFD_Name.SelectAll()
                m_bClose = False
                Exit Sub
            End If
        End If

        If m_strSelFDUID = "" Then
            Dim drNew As DataRow
            'Insert Data 未选中任何行，添加数据
            drNew = basDBio.m_dataSet.Tables("FieldInf").NewRow
            ' TBUID and FDUID are stored as GUIDs; the table key is converted from the string
            ' passed in SelTBUID.
            drNew.Item("TBUID") = GetGUIDByStr(m_strSelTBUID)
            drNew.Item("FDUID") = System.Guid.NewGuid
            drNew.Item("FDName") = txtFD_Name.Text & ""
            drNew.Item("FDDescribe") = txtFD_des.Text & ""
            ' The type code is taken from the last character of the type combo text, so each
            ' item's text must end with its code digit. Val of a non-digit gives 0.
            drNew.Item("FDType") = Val(Strings.Right(cbxFD_type.Text, 1))
            ' A new field takes its display order from the text box, which Load fills with SelRow.
            drNew.Item("FDDisplayNo") = Val(txtFD_displayno.Text)
            ' Fixed defaults for a new field. In G_FromZCPGTableId mode, the default and print
            ' widths copy the same 80.
            drNew.Item("FDDisplayWidth") = 80
            drNew.Item("FDRowAdd") = 1
            If basMain.G_FromZCPGTableId <> "" Then
                drNew.Item("FDDisplayWidthDefault") = drNew.Item("FDDisplayWidth")
                drNew.Item("FDDisplayWidthPrint") = drNew.Item("FDDisplayWidth")
            End If

            ' Undoes the +1 offset applied in Load; for example, index 3 stores 2 decimal digits.
            drNew.Item("FDDigitsOfDecimal") = Me.cmbDot.SelectedIndex - 1   '小数点后位数

            drNew.Item("FDRowState") = 0
            drNew.Item("FDTextLength") = CInteger(Val(Me.txtFD_TextLen.Text), 0)    '文本长度

            If ckbFD_IsPrint.CheckState = System.Windows.Forms.CheckState.Checked Then
                drNew.Item("FDPrintFlag") = 1
            Else
                drNew.Item("FDPrintFlag") = 0
            End If
            If ckbFD_IsCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
                drNew.Item("FDForDeclare") = 1
            Else
                drNew.Item("FDForDeclare") = 0
            End If
            If ckbFD_IsSubTotal.CheckState = System.Windows.Forms.CheckState.Checked Then
                drNew.Item("FDForSubTotal") = 1
            Else
                drNew.Item("FDForSubTotal") = 0
            End If
            drNew.Item("FDAnalysisUsed") = m_intFDAnalysisUsed

            ' Print name and group are written only while printing is checked. Otherwise the
            ' columns keep their values, which for a new row are the column defaults.
            If ckbFD_IsPrint.Checked = True Then
                drNew.Item("FDPrintName") = txtFD_PrtName.Text & ""
                If Trim(basCommon.CString(cbxFD_PrtGroup.Text, "")) = "" Then
                    drNew.Item("FDPrintGroupID") = DBNull.Value
                Else
                    Dim drGroup As DataRow()
                    ' Single quotes in the group name are doubled so the DataTable filter
                    ' expression stays valid. The group ID is set only on exactly one match; for a
                    ' new row, zero or several matches leave the column unset.
                    drGroup = basDBio.m_dataSet.Tables("PrintGroupInf").Select(String.Format("{0}='{1}'", "PGIFDGroupName", cbxFD_PrtGroup.Text.Replace("'", "''")))
                    If drGroup.Length = 1 Then
                        drNew.Item("FDPrintGroupID") = drGroup(0).Item("PGIUID")
                    End If
                    drGroup = Nothing
                End If
            End If

            basDBio.m_dataSet.Tables("FieldInf").Rows.Add(drNew)
            drNew = Nothing
            m_blnHasChanged = True
        Else
            ' Updata Data 选中了一行数据，修改数据

            m_CurDataRow.Item("FDName") = RTrim(txtFD_Name.Text) & ""
            ' Unlike the add path, the update path trims trailing spaces from the name and
            ' description.
            m_CurDataRow.Item("FDDescribe") = RTrim(txtFD_des.Text) & ""
            m_CurDataRow.Item("FDType") = Val(Strings.Right(cbxFD_type.Text, 1))
            m_CurDataRow.Item("FDDisplayNo") = Val(txtFD_displayno.Text)

            m_CurDataRow.Item("FDDigitsOfDecimal") = Me.cmbDot.SelectedIndex - 1   '小数点后位数

            ' Unlike the add path, the text length is stored as the raw Val result without
            ' CInteger.
            m_CurDataRow.Item("FDTextLength") = Val(txtFD_TextLen.Text) '文本长度
            ' &H1 = 2^0 = 1
            If ckbFD_IsPrint.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' Checking sets bit 0 and keeps the other bits, while unchecking clears the whole
                ' value. For example, a stored 6 becomes 7 when checked and 0 when unchecked.
                m_CurDataRow.Item("FDPrintFlag") = CInteger(Me.m_CurDataRow.Item("FDPrintFlag"), 0) Or &H1
            Else
                m_CurDataRow.Item("FDPrintFlag") = 0
            End If
            If ckbFD_IsCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
                m_CurDataRow.Item("FDForDeclare") = CInteger(Me.m_CurDataRow.Item("FDForDeclare"), 0) Or &H1
            Else
                m_CurDataRow.Item("FDForDeclare") = 0
            End If
            If ckbFD_IsSubTotal.CheckState = System.Windows.Forms.CheckState.Checked Then
                m_CurDataRow.Item("FDForSubTotal") = CInteger(Me.m_CurDataRow.Item("FDForSubTotal"), 0) Or &H1
            Else
                m_CurDataRow.Item("FDForSubTotal") = 0
            End If

            m_CurDataRow.Item("FDAnalysisUsed") = m_intFDAnalysisUsed

            If ckbFD_IsPrint.Checked = True Then
                m_CurDataRow.Item("FDPrintName") = txtFD_PrtName.Text & ""
                If Trim(basCommon.CString(cbxFD_PrtGroup.Text, "")) = "" Then
                    m_CurDataRow.Item("FDPrintGroupID") = DBNull.Value
                Else
                    Dim drGroup As DataRow()
                    drGroup = basDBio.m_dataSet.Tables("PrintGroupInf").Select(String.Format("{0}='{1}'", "PGIFDGroupName", cbxFD_PrtGroup.Text.Replace("'", "''")))
                    ' On update, zero or several matching groups clear the group ID to DBNull.
                    If drGroup.Length = 1 Then
                        m_CurDataRow.Item("FDPrintGroupID") = drGroup(0).Item("PGIUID")
                    Else
                        m_CurDataRow.Item("FDPrintGroupID") = DBNull.Value
                    End If
                    drGroup = Nothing
                End If
            End If
            ' Dropped after writing, since the dialog does not touch the row again.
            m_CurDataRow = Nothing
            m_blnHasChanged = True
        End If

        m_bClose = True
        ' Setting DialogResult on a modal form closes it. m_bClose is True here, so the Closing
        ' handler lets the close go through.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Sets m_bClose first, so the Closing handler does not cancel this close even after a failed
    ''' OK check.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmFDInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' btnOK_Click closes with DialogResult OK only after its checks pass. A failed check sets
        ' m_bClose to False, which cancels the next close once. The flag is then reset, so the
        ' next close attempt goes through unless it is blocked again.
        e.Cancel = Not m_bClose
        m_bClose = True
    End Sub

    '显示更多信息信息
    Private Sub btnMoreDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoreDetail.Click
        ' Toggles the detail group box and resizes the form between 375 and 205 pixels tall. The
        ' state is tracked in m_blnShowDetail, which Load resets to the collapsed state.
        If m_blnShowDetail = False Then
            Me.gbxMoreDetail.Visible = True
            Me.btnMoreDetail.Text = BTN_TEXT_BASICINFO
            m_blnShowDetail = True
            Me.gbxMoreDetail.Visible = True
            Me.Height = 375
        Else
            Me.gbxMoreDetail.Visible = False
            Me.btnMoreDetail.Text = BTN_TEXT_MOREDETAILS
            m_blnShowDetail = False
            Me.gbxMoreDetail.Visible = False
            Me.Height = 205
        End If

    End Sub

    ''' <summary>
    ''' Converts the list index to the stored analysis code and keeps it for btnOK_Click; for
    ''' example, index 4 gives 514.
    ''' </summary>
    Private Sub cbxFD_FX_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxFD_FX.SelectedIndexChanged
        m_intFDAnalysisUsed = SetFD_AnalysisUsed(cbxFD_FX.SelectedIndex)
        cbxFD_FX.Text = cbxFD_FX.Items(cbxFD_FX.SelectedIndex)
    End Sub

    Private Sub cbxFD_type_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxFD_type.SelectedIndexChanged

        ' Each type sets the decimal combo, where index 1 means 0 digits and index 3 means 2. The
        ' text length is enabled only for text. Subtotals are allowed only for integer and real
        ' fields, and the check box is cleared for the others.
        Select Case cbxFD_type.SelectedIndex
            Case CMB_FDTYPE_INDEX_INT  '整数
                Me.cmbDot.Enabled = False
                Me.cmbDot.SelectedIndex = 1
                Me.txtFD_TextLen.Enabled = False
                Me.ckbFD_IsSubTotal.Enabled = True

            Case CMB_FDTYPE_INDEX_DBL  '实数:6位精度
                Me.cmbDot.Enabled = True
                Me.txtFD_TextLen.Enabled = False
                Me.cmbDot.SelectedIndex = 3
                Me.ckbFD_IsSubTotal.Enabled = True

            Case CMB_FDTYPE_INDEX_DATE  '日期
                Me.cmbDot.Enabled = False
                Me.cmbDot.SelectedIndex = 1
                Me.txtFD_TextLen.Enabled = False
                Me.ckbFD_IsSubTotal.CheckState = System.Windows.Forms.CheckState.Unchecked
                Me.ckbFD_IsSubTotal.Enabled = False

            Case CMB_FDTYPE_INDEX_STR  '文本  "Character",
                Me.cmbDot.Enabled = False
                Me.cmbDot.SelectedIndex = 1

                Me.txtFD_TextLen.Enabled = True
                ' Picking the text type resets the length to 255 each time, replacing what was
                ' typed.
                Me.txtFD_TextLen.Text = 255
                Me.ckbFD_IsSubTotal.CheckState = System.Windows.Forms.CheckState.Unchecked
                Me.ckbFD_IsSubTotal.Enabled = False


        End Select


    End Sub

    '获得 字段分析类型的下标
    Private Function GetFD_AnalysisUsed(ByVal intDefFD_AU As Integer) As Integer
        ' Maps a stored analysis code to its position in cbxFD_FX, the reverse of
        ' SetFD_AnalysisUsed. A code not listed falls through, and the function returns 0, the
        ' Integer default, so Load shows the first entry.
        Select Case intDefFD_AU
            Case 256      '     0x0100
                Return 1
            Case 512      '     0x0200
                Return 2
            Case 513      '     0x0201
                Return 3
            Case 514      '     0x0202
                Return 4
            Case 1024     '     0x0400
                Return 5
            Case 1025     '     0x0401
                Return 6
            Case 1026
                Return 7
            Case 2048     '     0x0800
                Return 8
            Case 2049
                Return 9
            Case 2050
                Return 10
            Case 4096     '     0x1000
                Return 11
            Case 4097
                Return 12
            Case 4099
                Return 13
            Case 0
                Return 0
        End Select


    End Function

    '设置 字段分析类型的值
    Private Function SetFD_AnalysisUsed(ByVal intFXIndex As Integer) As Integer
        ' Maps a cbxFD_FX index back to the stored code. Indexes outside 0 to 13 return 0, the
        ' Integer default. This table must stay in step with GetFD_AnalysisUsed.
        Select Case intFXIndex
            Case 1          '     0x0100
                Return 256
            Case 2          '     0x0200
                Return 512
            Case 3          '     0x0201
                Return 513
            Case 4          '     0x0202
                Return 514
            Case 5          '     0x0400
                Return 1024
            Case 6          '     0x0401
                Return 1025
            Case 7
                Return 1026
            Case 8          '     0x0800
                Return 2048
            Case 9
                Return 2049
            Case 10
                Return 2050
            Case 11         '     0x1000
                Return 4096
            Case 12
                Return 4097
            Case 13
                Return 4099
            Case 0
                Return 0
        End Select

    End Function

    Private Sub AllowNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFD_TextLen.KeyPress
        ' txtNumberKeyPress decides for each key. A True result marks the key as handled, so it
        ' does not reach the text length box.
        e.Handled = txtNumberKeyPress(sender, e.KeyChar)
    End Sub

    Private Sub txtFD_TextLen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFD_TextLen.KeyDown
        ' Turns off the input method editor on every key down in the text length box.
        txtFD_TextLen.ImeMode = Windows.Forms.ImeMode.Disable
    End Sub

    Private Sub ckbFD_IsPrint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbFD_IsPrint.CheckedChanged
        ' Print name and group can be edited only while printing is checked, which matches
        ' btnOK_Click writing them only in that case.
        Me.txtFD_PrtName.Enabled = Me.ckbFD_IsPrint.Checked
        Me.cbxFD_PrtGroup.Enabled = Me.ckbFD_IsPrint.Checked
    End Sub


    Private Sub txtFD_Name_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFD_Name.TextChanged

    End Sub
End Class
