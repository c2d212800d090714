' Dialog for editing one table row's settings: item name, decimal places, special-row choice and
' add-child-row flag. Load copies the member fields into the controls and fills the special-row
' list according to the table type. btnOK validates the decimal places and writes the controls
' back to the fields, which callers then read through the Get properties. For detail tables the
' stored code SPECIAL_ROWS_GDH appears as list index 1 and is mapped back on OK; for calculation
' tables the stored value is the list index itself.
Option Strict Off
Option Explicit On 
Public Class frmRowInf
    Dim m_strItemName As String
    Dim m_intDotAfter As Integer
    Dim m_intSpecialRow As Integer
    ''' <summary>
    ''' Holds CInt of a Boolean, so it is -1 when checked and 0 when not.
    ''' </summary>
    Dim m_intIsAddChildRow As Integer
    Dim m_strTableType As String

    Const SPECIAL_ROW_ZXL = "折线率"
    Const SPECIAL_ROW_ZXXS = "折线系数"
    Const SPECIAL_ROW_XZ = "现值"
    Const SPECIAL_ROW_QMCZBXJZ = "期末残值变现系数"
    Const SPECIAL_ROW_YYZCBXJZ = "溢余资产变现价值"
    Const SPECIAL_ROW_FJYXZCBXJZ = "非经营性资产变现价值"
    Const SPECIAL_ROW_XZHJ = "现值合计"

    Const SPECIAL_ROW_GDH = "固定行"
    Const SPECIAL_ROW_JSFCE = "技术分成额"
    Const SPECIAL_ROW_SDS = "所得税"
    Const SPECIAL_ROW_JSFCLR = "分成利润"

    Const TABLE_TYPE_MXB = "明细表"
    Const TABLE_TYPE_ZJJS = "直接计算表"
    Const TABLE_TYPE_HZJS = "汇总计算表"

    Private Sub frmRowInf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtItemName.Text = m_strItemName
        txtDotAfter.Text = CStr(m_intDotAfter)

        ' A table type other than the three named leaves the list as designed before SelectedIndex
        ' is set below.
        Select Case m_strTableType
            Case TABLE_TYPE_MXB
                If m_intSpecialRow = SPECIAL_ROWS_GDH Then m_intSpecialRow = 1

                cmbSpecialRow.Items.Clear()
                cmbSpecialRow.Items.Add("")
                cmbSpecialRow.Items.Add(SPECIAL_ROW_GDH)

                ' The add-child-row box is disabled for detail tables.
                ckbIsAddChildRow.Enabled = False

            Case TABLE_TYPE_ZJJS, TABLE_TYPE_HZJS
                cmbSpecialRow.Items.Clear()
                cmbSpecialRow.Items.Add("")
                cmbSpecialRow.Items.Add(SPECIAL_ROW_ZXL)
                cmbSpecialRow.Items.Add(SPECIAL_ROW_ZXXS)
                cmbSpecialRow.Items.Add(SPECIAL_ROW_XZ)
                cmbSpecialRow.Items.Add(SPECIAL_ROW_QMCZBXJZ)
                cmbSpecialRow.Items.Add(SPECIAL_ROW_YYZCBXJZ)
                cmbSpecialRow.Items.Add(SPECIAL_ROW_FJYXZCBXJZ)
                cmbSpecialRow.Items.Add(SPECIAL_ROW_XZHJ)

                ' The second blank entry, at index 8, separates entries 1–7 from entries 9–11.
                ' Stored special-row values are list indexes, so they depend on this exact order.
                cmbSpecialRow.Items.Add("")
                cmbSpecialRow.Items.Add(SPECIAL_ROW_JSFCE)
                cmbSpecialRow.Items.Add(SPECIAL_ROW_SDS)
                cmbSpecialRow.Items.Add(SPECIAL_ROW_JSFCLR)

                ' Under Option Strict Off any nonzero value, such as the -1 stored by OK, checks
                ' the box.
                ckbIsAddChildRow.Checked = m_intIsAddChildRow

        End Select

        ' The stored value is used directly as a list index, so it must lie within the list just
        ' filled.
        cmbSpecialRow.SelectedIndex = m_intSpecialRow
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' CInt throws on empty or non-numeric text; keep the dialog open and copy nothing back.
        Dim intDotAfter As Integer
        Try
            intDotAfter = CInt(txtDotAfter.Text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            System.Windows.Forms.MessageBox.Show("小数位数必须是整数。")
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            txtDotAfter.Focus()
            Exit Sub
        End Try
        m_strItemName = txtItemName.Text
        m_intDotAfter = intDotAfter
        ' For a detail table, index 1 is converted back to the SPECIAL_ROWS_GDH code; index 0
        ' stays 0.
        m_intSpecialRow = cmbSpecialRow.SelectedIndex
        If m_strTableType = TABLE_TYPE_MXB Then
            If m_intSpecialRow = 1 Then m_intSpecialRow = SPECIAL_ROWS_GDH
        End If
        ' CInt(True) is -1 in Visual Basic, so a checked box stores -1 rather than 1.
        m_intIsAddChildRow = CInt(ckbIsAddChildRow.Checked)


    End Sub

    ''' <summary>
    ''' None of these properties declares a type, so each returns Object and callers receive the
    ''' field value boxed.
    ''' </summary>
    Public ReadOnly Property GetItemName()
        Get
            GetItemName = m_strItemName
        End Get
    End Property

    Public ReadOnly Property GetDotAfter()
        Get
            GetDotAfter = m_intDotAfter
        End Get
    End Property

    Public ReadOnly Property GetSpecialRow()
        Get
            GetSpecialRow = m_intSpecialRow
        End Get
    End Property

    Public ReadOnly Property GetIsAddChildRow()
        Get
            GetIsAddChildRow = m_intIsAddChildRow
        End Get
    End Property
End Class
