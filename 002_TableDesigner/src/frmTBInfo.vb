' Edits one entry of the "TableInf" table in the shared m_dataSet through a dialog. Load fills the
' controls from the row found by SelTBUID, or fills defaults for a new entry, and enables each
' analysis-method checkbox only when some field of that table in "FieldInf" carries the matching
' bits. btnOK_Click checks the name, then either adds a new row or writes back into m_CurDataRow,
' and sets HasTBInfoChanged. SelTBUID, UpGradeTBUID, SetLever and SetPosition must be set before
' the form loads, because Load and btnOK_Click read them. m_bClose links btnOK_Click to the
' Closing handler so that a failed check keeps the dialog open.
Imports System.ComponentModel

Partial Public Class frmTBInfo

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' Empty (or Nothing, which VB compares equal to "") means a new table is being created;
    ''' otherwise it is the key used to find the row in "TableInf".
    ''' </summary>
    Private m_strSelTBUID As String
    Private m_strUpGradeTBUID As String
    ''' <summary>
    ''' Written as the level of a new row and shown in cbxTB_level when creating; ignored when
    ''' editing an existing row.
    ''' </summary>
    Private m_iLever As Integer
    Private m_iPosition As Integer
    ''' <summary>
    ''' The row being edited; it stays Nothing for a new table, which is how the RowInf cleanup
    ''' after saving is skipped for new rows.
    ''' </summary>
    Private m_CurDataRow As DataRow
    ''' <summary>
    ''' Read by the Closing handler: False cancels one close attempt, True lets the form close.
    ''' </summary>
    Private m_bClose As Boolean
    Private m_blnShowDetail As Boolean
    ''' <summary>
    ''' Holds the name as loaded, so btnOK_Click runs the uniqueness check only when the name was
    ''' actually changed.
    ''' </summary>
    Private m_strTBNMChanged As String
    Private m_blnHasChanged As Boolean

    ''' <summary>
    ''' Each constant is a distinct bit, so the five choices pack into one TBAnalysisMethods
    ''' integer; for example 1 and 4 together store 5.
    ''' </summary>
    Private Const ANALYSIS_ZMJE = &H1       '账面金额
    Private Const ANALYSIS_TZJE = &H2       '调整金额
    Private Const ANALYSIS_CXTJ = &H4       '重新统计
    Private Const ANALYSIS_FZTZ = &H8       '负值调整
    Private Const ANALYSIS_ZLPX = &H10      '账龄排序

    '表名称为空
    Private Const USW_TBNM_IS_NULL As String = "表名称不能为空！"
    '表名称含有非法字符
    Private Const USW_TBNM_IS_NOT_VALID As String = "表名称中含有非法字符！"
    '该表名称已经存在
    Private Const USW_TBNM_HAS_EXISTED As String = "该表名称已经存在！"
    '基本信息|>
    Private Const BTN_TEXT_BASICINFO As String = "基本信息(&B)︽"
    '更多信息|>
    Private Const BTN_TEXT_MOREDETAILS As String = "详细信息(&M)︾"

    '判断是否有修改接口
    Public ReadOnly Property HasTBInfoChanged() As Boolean
        Get
            Return m_blnHasChanged
        End Get
    End Property
    '获取/设置上级表的标识符
    Public Property UpGradeTBUID() As String
        Get
            Return m_strUpGradeTBUID
        End Get
        Set(ByVal vNewValue As String)
            m_strUpGradeTBUID = vNewValue
        End Set
    End Property
    '设置当前命令表的层次 |>
    Public WriteOnly Property SetLever() As Integer
        Set(ByVal vNewValue As Integer)
            m_iLever = vNewValue
        End Set
    End Property
    '设置命令表的位置 |>
    Public WriteOnly Property SetPosition() As Integer
        Set(ByVal vNewValue As Integer)
            m_iPosition = vNewValue
        End Set
    End Property
    '设置当前命令表的标识符
    Public WriteOnly Property SelTBUID() As String
        Set(ByVal vNewValue As String)
            m_strSelTBUID = vNewValue
        End Set
    End Property

    '表信息
    Private Sub frmTBInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Filled by GetCurTB_Fields with one FDAnalysisUsed value per field of the selected table.
        Dim arrPerFlds() As Integer

        ' All five analysis boxes start disabled; they are enabled below only when the field bits
        ' allow it, and a new table keeps all of them disabled.
        ckbH01.Enabled = False
        ckbH02.Enabled = False
        ckbH04.Enabled = False
        ckbH08.Enabled = False
        ckbH16.Enabled = False

        If m_strSelTBUID <> "" Then
            '获取前置字段的分析方法
            If GetCurTB_Fields(m_strSelTBUID, arrPerFlds) Then
                '如果有需要重新统计和负值调整的字段，方开放“重新统计”与“负值调整”这两个分析方法
                If BitCompare(256, arrPerFlds) And _
                    BitCompare(1024, arrPerFlds) And _
                    BitCompare(2048, arrPerFlds) Then
                    ckbH04.Enabled = True       '重新统计
                    ckbH08.Enabled = True       '负值调整

                End If
                '如果有需要账面金额的字段，方开放账面金额
                If BitCompare(512, arrPerFlds) And _
                    BitCompare(2048, arrPerFlds) Then
                    ckbH01.Enabled = True       '账面金额
                End If
                '如果有需要调整金额的字段，方开放调整金额
                If BitCompare(1024, arrPerFlds) And _
                    BitCompare(2048, arrPerFlds) Then
                    ckbH02.Enabled = True      '调整金额
                End If
                If BitCompare(4096, arrPerFlds) Then
                    ckbH16.Enabled = True       '账龄排序
                End If

            End If

            ' Rows.Find needs a primary key on "TableInf"; if no row matches, the controls keep
            ' their designer defaults.
            m_CurDataRow = m_dataSet.Tables("TableInf").Rows.Find(m_strSelTBUID)

            If Not m_CurDataRow Is Nothing Then
                txtTB_name.Text = RTrim(CType(m_CurDataRow.Item("TBUName"), String))
                m_strTBNMChanged = txtTB_name.Text
                txtTB_des.Text = RTrim(CType(m_CurDataRow.Item("TBDescribe"), String))
                ' The stored type and level are used directly as item indexes, so they must lie
                ' within the combo ranges.
                cbxTB_type.Text = cbxTB_type.Items(CType(m_CurDataRow.Item("TBType"), Integer))
                cbxTB_level.Text = cbxTB_level.Items(CType(m_CurDataRow.Item("TBLevel"), Integer))
                '处理分析方法
                ReadTBAnalysMethods(CType(m_CurDataRow.Item("TBAnalysisMethods"), Integer))
                txtTB_am.Text = CString(m_CurDataRow.Item("TBAnalysisMethods"), "")
                Dim vBuf As Object
                ' Stored values 0, 1, 2 and 5 map to combo items 0 to 3, the reverse of the Select
                ' Case in btnOK_Click; any other value leaves the combo text unchanged.
                vBuf = CInteger(m_CurDataRow.Item("TBReckonMode"), 0)
                If vBuf = 0 Then                        '无标志
                    cbxTB_GroupAnalysis.Text = cbxTB_GroupAnalysis.Items(0)
                ElseIf vBuf = 1 Then                    '长期投资清查评估明细表
                    cbxTB_GroupAnalysis.Text = cbxTB_GroupAnalysis.Items(1)
                ElseIf vBuf = 2 Then                    '资产评估结果分类汇总表
                    cbxTB_GroupAnalysis.Text = cbxTB_GroupAnalysis.Items(2)
                ElseIf vBuf = 5 Then                    '固定资产清查评估汇总表
                    cbxTB_GroupAnalysis.Text = cbxTB_GroupAnalysis.Items(3)
                End If

                ' The adjust type is stored as combo index plus one, with 0 meaning none; both 0
                ' and 1 show item 0, and a stored 3 shows item 2.
                If CInteger(m_CurDataRow.Item("TBType"), 0) > 0 Then
                    If CInteger(m_CurDataRow.Item("TBAdjustType"), 0) = 0 Then
                        cbxTB_AdjType.Text = cbxTB_AdjType.Items(0)
                    Else
                        cbxTB_AdjType.Text = cbxTB_AdjType.Items(CInteger(m_CurDataRow.Item("TBAdjustType"), 0) - 1)
                    End If
                Else
                    ' A type of 0 or less has no adjust type, so the combo is reset and locked,
                    ' matching cbxTB_type_SelectedIndexChanged.
                    cbxTB_AdjType.SelectedIndex = 0
                    cbxTB_AdjType.Enabled = False
                End If


                If CInteger(m_CurDataRow.Item("TBType") = 2, 0) Then
                    ckbIsPreKMWXH.Enabled = True
                    If CInteger(m_CurDataRow.Item("TBPreDefineWXHkm"), 0) = 1 Then
                        ckbIsPreKMWXH.Checked = True
                    End If
                End If

            End If

        Else

            ' Defaults for a new table: the level comes from SetLever, and the other combos take
            ' their first item.
            cbxTB_level.Text = CStr(m_iLever)
            cbxTB_type.Text = cbxTB_type.Items(0)
            cbxTB_AdjType.Text = cbxTB_AdjType.Items(0)
            cbxTB_GroupAnalysis.Text = cbxTB_GroupAnalysis.Items(0)
            cbxTB_AdjType.Enabled = False
        End If

        '初始化变量
        m_blnHasChanged = False
        m_blnShowDetail = False
        m_bClose = True
        txtTB_name.Select()

        ' When G_FromZCPGTableNm is set, name, type and level are locked and the detail panel
        ' cannot be opened.
        If G_FromZCPGTableNm <> "" Then
            txtTB_name.Enabled = False
            cbxTB_type.Enabled = False
            cbxTB_level.Enabled = False
            btnMoreDetail.Enabled = False
        End If

    End Sub

    '保存信息
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim newtbrow As DataRow
        ' Characters rejected in a table name; the check uses the right-trimmed text.
        Dim cTBIlegalChar() As Char = {"["c, "]"c, "!"c, "."c, "'"c, "~"c, "`"c}
        Dim strTBName As String

        If RTrim(txtTB_name.Text) = "" Then
            MsgBox(USW_TBNM_IS_NULL, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
            txtTB_name.Focus()
            ' The dialog stays open after the message: DialogResult is set only at the end.
            m_bClose = False
            Exit Sub
        End If
        '包含非法字符 |>
        strTBName = RTrim(txtTB_name.Text)
        ' Example: "A.B" gives index 1, which is not -1, so it is rejected.
        If strTBName.IndexOfAny(cTBIlegalChar) <> -1 Then
            MsgBox(USW_TBNM_IS_NOT_VALID, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
            txtTB_name.Focus()
            txtTB_name.SelectAll()
            m_bClose = False
            Exit Sub
        End If

        '判断名称唯一性
        If RTrim(m_strSelTBUID) = "" Or Not m_strTBNMChanged = RTrim(txtTB_name.Text) Then
            If IsTBNameExist(RTrim(txtTB_name.Text)) Then
                MsgBox(USW_TBNM_HAS_EXISTED, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
                txtTB_name.Focus()
                txtTB_name.SelectAll()
                m_bClose = False
                Exit Sub
            End If
        End If

        If RTrim(m_strSelTBUID) = "" Then
            ' New row path: a fresh Guid becomes the key, and columns 0 to 5, 8 and 9 are filled
            ' by position, so they depend on the column order of "TableInf".
            newtbrow = m_dataSet.Tables("TableInf").NewRow


            newtbrow.Item(0) = Guid.NewGuid
            newtbrow.Item(1) = txtTB_name.Text + ""
            newtbrow.Item(2) = txtTB_des.Text + ""
            ' The type number is the last character of the combo text passed through Val; a text
            ' ending in "2" stores 2, and a non-digit stores 0.
            newtbrow.Item(3) = Val(Microsoft.VisualBasic.Right(cbxTB_type.Text, 1))
            newtbrow.Item(4) = m_iLever
            ' GetGUIDByStr turns the parent identifier set through UpGradeTBUID into the stored
            ' value.
            newtbrow.Item(5) = GetGUIDByStr(m_strUpGradeTBUID)
            newtbrow.Item("TBAnalysisMethods") = GetTBAnalysMethods()
            Select Case cbxTB_GroupAnalysis.SelectedIndex
                Case 0  '无标记 |>
                    newtbrow.Item("TBReckonMode") = 0
                Case 1  '长期投资清查评估明细表 |>
                    newtbrow.Item("TBReckonMode") = 1
                Case 2  '资产评估结果分类汇总表 |>
                    newtbrow.Item("TBReckonMode") = 2
                Case 3  '固定资产清查评估汇总表 |>
                    ' The fourth combo item is stored as 5, not 3, matching the mapping read in
                    ' Load and checked in cbxTB_GroupAnalysis_SelectedIndexChanged.
                    newtbrow.Item("TBReckonMode") = 5
            End Select

            newtbrow.Item(8) = 0
            newtbrow.Item(9) = m_iPosition
            If cbxTB_type.SelectedIndex > 0 Then
                ' Stored as the adjust combo index plus one, so the first item becomes 1 and 0 is
                ' kept for tables with type index 0.
                newtbrow.Item("TBAdjustType") = cbxTB_AdjType.SelectedIndex + 1
            Else
                newtbrow.Item("TBAdjustType") = 0
            End If
            If cbxTB_type.SelectedIndex = 2 Then  '明细表（无限行）
                ' For a new row the flag is written only when checked; otherwise the column keeps
                ' whatever NewRow gave it.
                If ckbIsPreKMWXH.Checked Then
                    newtbrow.Item("TBPreDefineWXHkm") = 1
                End If
            End If

            m_dataSet.Tables("TableInf").Rows.Add(newtbrow)
            newtbrow = Nothing
            m_blnHasChanged = True
        Else
            ' Edit path: the same fields are written into the existing row by column name, and
            ' here the unlimited-row flag is written both ways.
            m_CurDataRow.Item("TBUName") = RTrim(txtTB_name.Text) + ""
            m_CurDataRow.Item("TBDescribe") = RTrim(txtTB_des.Text) + ""
            m_CurDataRow.Item("TBType") = Val(Microsoft.VisualBasic.Right(cbxTB_type.Text, 1))
            m_CurDataRow.Item("TBAnalysisMethods") = GetTBAnalysMethods()
            Select Case cbxTB_GroupAnalysis.SelectedIndex
                Case 0  '无标记 |>
                    m_CurDataRow.Item("TBReckonMode") = 0
                Case 1  '长期投资清查评估明细表 |>
                    m_CurDataRow.Item("TBReckonMode") = 1
                Case 2  '资产评估结果分类汇总表 |>
                    m_CurDataRow.Item("TBReckonMode") = 2
                Case 3  '固定资产清查评估汇总表 |>
                    m_CurDataRow.Item("TBReckonMode") = 5
            End Select

            If cbxTB_type.SelectedIndex > 0 Then
                m_CurDataRow.Item("TBAdjustType") = cbxTB_AdjType.SelectedIndex + 1
            Else
                m_CurDataRow.Item("TBAdjustType") = 0
            End If
            If cbxTB_type.SelectedIndex = 2 Then  '明细表（无限行）
                If ckbIsPreKMWXH.Checked Then
                    m_CurDataRow.Item("TBPreDefineWXHkm") = 1
                Else
                    m_CurDataRow.Item("TBPreDefineWXHkm") = 0
                End If
            End If
            m_blnHasChanged = True


        End If
        ' Runs only after an edit. When the type is 2 and the flag is off, every RowInf row of
        ' this table with RORowNo above 1 is deleted, which leaves only row 1.
        If Not m_CurDataRow Is Nothing Then
            If CInteger(Val(Microsoft.VisualBasic.Right(cbxTB_type.Text, 1)), 0) = 2 Then
                If CInteger(m_CurDataRow.Item("TBPreDefineWXHkm"), 0) = 0 Then
                    Dim arrRowInf() As DataRow, drRow As DataRow
                    Dim i As Integer

                    ' Select returns an array, so calling Delete on its rows inside the loop does
                    ' not disturb the iteration.
                    arrRowInf = m_dataSet.Tables("RowInf").Select("TBUID='" + m_strSelTBUID + "' And RORowNo>1")
                    For i = 0 To arrRowInf.Length - 1
                        drRow = arrRowInf(i)
                        drRow.Delete()
                    Next

                End If
            End If
        End If
        ' Setting DialogResult on a modal form closes it, and m_bClose = True lets the Closing
        ' handler allow that close.
        m_bClose = True
        Me.DialogResult = DialogResult.OK
    End Sub

    '关闭时判断 |>
    Private Sub frmTBInfo_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' btnOK_Click closes the form with DialogResult OK only after its checks pass; a failed
        ' check clears m_bClose, which cancels the next close once. The flag is set back to True
        ' here so the close attempt after that is allowed.
        e.Cancel = Not m_bClose
        ' Resetting the flag here means only the close that follows a failed check is blocked.
        m_bClose = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Clears any block left by a failed OK check so that Cancel always closes.
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub txtTB_rm_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Handled = True drops the typed character, so the key is kept only when txtNumberKeyPress
        ' returns False.
        e.Handled = txtNumberKeyPress(CType(sender, System.Windows.Forms.TextBox), e.KeyChar)
    End Sub

    '更多信息 |>
    Private Sub btnMoreDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoreDetail.Click
        ' Toggles the detail area. The form heights 337 and 211 must fit the layout of
        ' gbxMoreDetail and GroupBox1 when shown and when hidden.
        If Not m_blnShowDetail Then
            gbxMoreDetail.Visible = True
            btnMoreDetail.Text = BTN_TEXT_BASICINFO
            m_blnShowDetail = True
            Label2.Visible = True
            GroupBox1.Visible = True
            Me.Height = 337
        Else
            gbxMoreDetail.Visible = False
            btnMoreDetail.Text = BTN_TEXT_MOREDETAILS
            m_blnShowDetail = False
            Label2.Visible = False
            GroupBox1.Visible = False
            Me.Height = 211
        End If
    End Sub

    '获取分析方法
    Private Function GetTBAnalysMethods() As Integer
        ' Adds the bit of each checked box; because every bit is distinct, the sum is the same as
        ' a bitwise Or. For example, boxes 2 and 16 give 18.
        Dim intMethods As Integer = 0
        If ckbH01.Checked Then
            intMethods += ANALYSIS_ZMJE    '账面金额的Bit值为1
        End If
        If ckbH02.Checked Then
            intMethods += ANALYSIS_TZJE    '调整金额的Bit值为2
        End If
        If ckbH04.Checked Then
            intMethods += ANALYSIS_CXTJ    '重新统计的Bit值为4
        End If
        If ckbH08.Checked Then
            intMethods += ANALYSIS_FZTZ    '负值调整的Bit值为8
        End If
        If ckbH16.Checked Then
            intMethods += ANALYSIS_ZLPX    '账龄排序的Bit值为16
        End If

        GetTBAnalysMethods = intMethods
    End Function

    '读取分析方法
    Private Sub ReadTBAnalysMethods(ByVal intTBAM As Integer)
        ' Only sets boxes, never clears them; a value of 18 checks ckbH02 and ckbH16 and leaves
        ' the others as they were.
        If (intTBAM And ANALYSIS_ZMJE) <> 0 Then ckbH01.CheckState = CheckState.Checked    '账面金额
        If (intTBAM And ANALYSIS_TZJE) <> 0 Then ckbH02.CheckState = CheckState.Checked    '调整金额
        If (intTBAM And ANALYSIS_CXTJ) <> 0 Then ckbH04.CheckState = CheckState.Checked    '重新统计
        If (intTBAM And ANALYSIS_FZTZ) <> 0 Then ckbH08.CheckState = CheckState.Checked    '负值调整
        If (intTBAM And ANALYSIS_ZLPX) <> 0 Then ckbH16.CheckState = CheckState.Checked    '账龄排序
    End Sub

    '获取当前表的所有字段
    Private Function GetCurTB_Fields(ByVal strCurTBUID As String, ByRef intAnalysisUsed() As Integer) As Boolean
        Dim dvVal As DataView
        Dim intI As Integer

        ' Builds the list of analysis bits for all fields whose TBUID matches the given table.
        dvVal = New DataView(m_dataSet.Tables("FieldInf"))
        dvVal.RowFilter = "TBUID='" + strCurTBUID + "'"

        '重新初始化字段数组 |>
        If dvVal.Count > 0 Then
            For intI = 0 To dvVal.Count - 1
                ' The array grows by one element per matching field; three fields give indexes 0
                ' to 2.
                ReDim Preserve intAnalysisUsed(intI)
                intAnalysisUsed(intI) = CInteger(dvVal.Item(intI).Item("FDAnalysisUsed"), 0)
            Next
            GetCurTB_Fields = True
        Else
            ' With no fields the array is left untouched and False is returned, so Load skips
            ' every BitCompare call.
            GetCurTB_Fields = False
        End If

    End Function

    '比较相与是否大于0
    Private Function BitCompare(ByVal intBitPos As Integer, ByVal intArr() As Integer) As Boolean
        Dim intValueOfArr As Integer

        ' True as soon as any element has a bit in common with intBitPos; an empty array gives
        ' False.
        For Each intValueOfArr In intArr
            If (intValueOfArr And intBitPos) <> 0 Then
                BitCompare = True
                Exit Function
            End If
        Next

        BitCompare = False
    End Function

    '调整类型|>
    Private Sub cbxTB_type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxTB_type.SelectedIndexChanged
        '调整类型
        If cbxTB_type.SelectedIndex = 0 Then
            cbxTB_AdjType.Enabled = False
            ckbIsPreKMWXH.Checked = False
            ckbIsPreKMWXH.Enabled = False
        Else
            If cbxTB_type.SelectedIndex = 2 Then   '明细表（无限行）
                ckbIsPreKMWXH.Enabled = True
            Else
                ckbIsPreKMWXH.Checked = False
                ckbIsPreKMWXH.Enabled = False
            End If
            cbxTB_AdjType.Enabled = True
        End If

        ' When G_FromZCPGFileName is set, the type may be changed only for a new table or a row
        ' whose RowState is still Added, so types of stored tables stay fixed.
        If G_FromZCPGFileName <> "" Then
            If m_strSelTBUID = "" Then
                cbxTB_type.Enabled = True
            Else
                Dim drTable As System.Data.DataRow
                drTable = m_dataSet.Tables("TableInf").Rows.Find(m_strSelTBUID)
                If Not drTable Is Nothing Then
                    If drTable.RowState = DataRowState.Added Then
                        cbxTB_type.Enabled = True
                    Else
                        cbxTB_type.Enabled = False
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub cbxTB_GroupAnalysis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxTB_GroupAnalysis.SelectedIndexChanged
        Dim dvVal As DataView

        ' Each special mark may belong to only one table: the filter looks for another table in
        ' "TableInf" with the same stored mode and excludes this one by TBUID.
        dvVal = New DataView(m_dataSet.Tables("TableInf"))
        Select Case cbxTB_GroupAnalysis.SelectedIndex
            ' Index 1 stores mode 1, index 2 stores mode 2 and index 3 stores mode 5, as in
            ' btnOK_Click.
            Case 1
                dvVal.RowFilter = "TBReckonMode=" + CStr(1) + " AND TBUID<>'" + m_strSelTBUID + "'"
                If dvVal.Count > 0 Then
                    MsgBox(LTrim(RTrim(CType(dvVal.Item(0).Row.Item("TBUName"), String))) + "  已近设置了该标记，每一个模版中只允许有一张表设置为--长期投资清查评估明细表。", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "提示：")

                    ' Resetting to index 0 runs this handler again; case 0 has no check, so the
                    ' second pass only disposes a fresh view.
                    cbxTB_GroupAnalysis.SelectedIndex = 0
                End If

            Case 2
                dvVal.RowFilter = "TBReckonMode=" + CStr(2) + " AND TBUID<>'" + m_strSelTBUID + "'"
                If dvVal.Count > 0 Then
                    MsgBox(LTrim(RTrim(CType(dvVal.Item(0).Row.Item("TBUName"), String))) + "  已近设置了该标记，每一个模版中只允许有一张表设置为--资产评估结果分类汇总表。", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "提示：")

                    cbxTB_GroupAnalysis.SelectedIndex = 0
                End If

            Case 3
                dvVal.RowFilter = "TBReckonMode=" + CStr(5) + " AND TBUID<>'" + m_strSelTBUID + "'"
                If dvVal.Count > 0 Then
                    MsgBox(LTrim(RTrim(CType(dvVal.Item(0).Row.Item("TBUName"), String))) + "  已近设置了该标记，每一个模版中只允许有一张表设置为--固定资产清查评估汇总表。", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "提示：")

                    cbxTB_GroupAnalysis.SelectedIndex = 0
                End If

        End Select
        dvVal.Dispose()
        dvVal = Nothing
    End Sub

End Class
