''' <summary>
''' A dialog for building a spreadsheet-style formula for a receipt table by inserting built-in
''' function names and cell references at the caret in txtFormula. On load it fills the function
''' table shown in lstFunc. It then lists the table identified by m_guidRSUID first in cmbTB and
''' every other Receipts_Inf row after it, keeping the matching GUIDs in m_arrGUIDRS at the same
''' positions. Choosing a table rebuilds the column list in cmbFD from that table's RSType, and
''' ShowFD turns the chosen column position into a letter. Every insertion goes through
''' AddToFormula, and cmdOK copies the edited text into m_strFormula for the caller to read through
''' GetFormula.
''' </summary>
Public Class frmFormula
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pairs the name that is inserted into the formula with the explanation that is shown in
    ''' labExplain.
    ''' </summary>
    Private Structure structFunction
        Dim strName As String
        Dim strExplain As String
    End Structure

    Private m_guidRSUID As Guid
    Private m_guidRTUID As Guid
    Private m_strFormula As String
    Private m_strChangedFormula As String
    Private m_ReceiptsDataSet As DataSet
    Private m_intROIsAllowEdit As Integer
    Private m_intREIsCalcNull As Integer
    ''' <summary>
    ''' Filled by SetstructFunc; index i describes item i of lstFunc, because addFuncList adds the
    ''' entries in array order.
    ''' </summary>
    Private m_structFunc() As structFunction
    '这个数据结构,在引用单据,引用行时,用来临时存储各单据的GUID
    Private m_arrGUIDRS As ArrayList
    ''' <summary>
    ''' Rebuilt by AddFDlist, with one FIELD_ code for each caption it adds to cmbFD, in the same
    ''' order.
    ''' </summary>
    Private m_arrFields As ArrayList

    ''' <summary>
    ''' Must equal the number of entries that SetstructFunc fills, because addFuncList reads every
    ''' index from 0 to this value minus 1.
    ''' </summary>
    Const INTER_FUNCTION_COUNT As Integer = 37
    ''' <summary>
    ''' Compared with the RSType of the selected Receipts_Inf row to decide which columns cmbFD
    ''' offers.
    ''' </summary>
    Const TABLE_KIND_MXB As Integer = 1
    Const TABLE_KIND_ZJJS As Integer = 2
    Const TABLE_KIND_HZJS As Integer = 3

    ''' <summary>
    ''' Captions shown in cmbFD; each one is added together with the matching FIELD_ code below.
    ''' </summary>
    Const CELL_FIELD_ITEM As String = "项目"
    Const CELL_FIELD_PARAMETER As String = "各年相等参数设置"
    Const CELL_FIELD_YEARS As String = "第N年"
    Const CELL_FIELD_AFTERYEAR As String = "以后年度"
    Const CELL_FIELD_QMCYJZ As String = "期末残余价值"
    Const CELL_FIELD_ZJBXJZ As String = "直接变现价值"

    Const FIELD_ITEM As Integer = 2
    Const FIELD_CSSZ As Integer = 3
    Const FIELD_YEARS As Integer = 4
    Const FIELD_AFTERYEARS As Integer = 5
    Const FIELD_QMCYJZ As Integer = 6
    Const FIELD_ZJBXJZ As Integer = 7

    ''' <summary>
    ''' Sets no dataset, formula or GUIDs, and the Load handler reads m_ReceiptsDataSet.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The DataSet reference is kept, so Receipts_Inf is read from the caller's live dataset when
    ''' the form loads.
    ''' </summary>
    Public Sub New(ByRef ReceiptsDataSet As DataSet, ByVal guidRSUID As Guid, ByVal strFormula As String, ByVal guidRTUID As Guid)
        MyBase.New()

        '保留表的数据集以及各级用户和单位ID
        m_ReceiptsDataSet = ReceiptsDataSet
        m_guidRSUID = guidRSUID
        m_guidRTUID = guidRTUID

        '保留公式
        m_strFormula = strFormula

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the formula passed to the constructor until cmdOK replaces it with the edited text.
    ''' </summary>
    Public ReadOnly Property GetFormula() As String
        Get
            Return m_strFormula
        End Get
    End Property

    Public ReadOnly Property GetChangedFormula() As String
        Get
            Return m_strChangedFormula
        End Get
    End Property

    ''' <summary>
    ''' Returns the integer flag as decimal text, so 0 becomes "0".
    ''' </summary>
    Public ReadOnly Property GetREInf() As String
        Get
            Return CStr(m_intREIsCalcNull)
        End Get
    End Property

    Public ReadOnly Property GetROInf() As String
        Get
            Return CStr(m_intROIsAllowEdit)
        End Get
    End Property

    ''' <summary>
    ''' The order matters: the function table must exist before it is listed, and setting
    ''' cmbTB.SelectedIndex inside AddTBlist raises cmbTB_SelectedIndexChanged, which fills cmbFD.
    ''' </summary>
    Private Sub frmSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '初始化函数数组
        SetstructFunc()

        '将函数添加到函数列表中
        Call addFuncList()
        '初始化 '公式编辑'下的默认设置
        lstFunc.SelectedIndex = 0
        ' Set directly, because selecting an index in code does not raise lstFunc.Click.
        labExplain.Text = m_structFunc(0).strExplain

        '将表名添加到表名列表中
        Call AddTBlist()
        ' Row 0 is the starting row, so an unedited reference reads like "[A0]".
        txtRow.Text = "0"
        '将原始公式添加到公式编辑器
        txtFormula.Text = m_strFormula
        Call LoadRERowInf()
    End Sub

    Private Sub LoadRERowInf()
    End Sub

    Private Sub addFuncList()
        Dim i As Integer
        For i = 0 To INTER_FUNCTION_COUNT - 1
            lstFunc.Items.Add(m_structFunc(i).strName)
        Next
    End Sub

    Private Sub AddTBlist()
        Dim drv As DataRowView
        ' Sorting on RSNo puts the other tables into cmbTB in RSNo order.
        Dim dvw As New DataView(m_ReceiptsDataSet.Tables("Receipts_Inf"))

        dvw.Sort = "RSNo"
        ' If no row has this RSUID, m_arrGUIDRS stays unassigned and cmbTB stays empty.
        dvw.RowFilter = String.Format("{0} = '{1}'", "RSUID", m_guidRSUID)
        If dvw.Count > 0 Then
            m_arrGUIDRS = New ArrayList
            m_arrGUIDRS.Add(m_guidRSUID)
            cmbTB.Items.Add(RTrim(CStr(dvw(0).Item("RSName"))))
            ' The second filter keeps every other table and appends it after index 0, which keeps
            ' cmbTB and m_arrGUIDRS aligned.
            dvw.RowFilter = String.Format("{0} <> '{1}'", "RSUID", m_guidRSUID)
            For Each drv In dvw
                m_arrGUIDRS.Add(drv.Item("RSUID"))
                cmbTB.Items.Add(RTrim(CStr(drv.Item("RSName"))))

            Next
            cmbTB.SelectedIndex = 0
        End If
    End Sub

    Private Sub AddFDlist(ByVal iIndex As Integer)
        Dim guidRSUID As Guid
        Dim drCur As DataRow


        ' The GUID is taken from the current cmbTB position; Rows.Find searches on the primary key
        ' of Receipts_Inf, so that key must be RSUID.
        guidRSUID = m_arrGUIDRS(cmbTB.SelectedIndex)
        '不能使用dvw.find,因为基于排序函数,基于sort
        drCur = m_ReceiptsDataSet.Tables("Receipts_Inf").Rows.Find(guidRSUID)
        If Not drCur Is Nothing Then
            m_arrFields = New ArrayList()
            ' Kind 1 offers 2 columns, kind 2 offers 5 and kind 3 offers 4; any other RSType adds
            ' nothing.
            Select Case drCur.Item("RSType")
                Case TABLE_KIND_MXB
                    cmbFD.Items.Clear()
                    m_arrFields.Add(FIELD_ITEM)
                    cmbFD.Items.Add(CELL_FIELD_ITEM)
                    m_arrFields.Add(FIELD_YEARS)
                    cmbFD.Items.Add(CELL_FIELD_YEARS)
                Case TABLE_KIND_ZJJS
                    cmbFD.Items.Clear()
                    m_arrFields.Add(FIELD_ITEM)
                    cmbFD.Items.Add(CELL_FIELD_ITEM)
                    m_arrFields.Add(FIELD_CSSZ)
                    cmbFD.Items.Add(CELL_FIELD_PARAMETER)
                    m_arrFields.Add(FIELD_YEARS)
                    cmbFD.Items.Add(CELL_FIELD_YEARS)
                    m_arrFields.Add(FIELD_AFTERYEARS)
                    cmbFD.Items.Add(CELL_FIELD_AFTERYEAR)
                    m_arrFields.Add(FIELD_QMCYJZ)
                    cmbFD.Items.Add(CELL_FIELD_QMCYJZ)
                Case TABLE_KIND_HZJS
                    cmbFD.Items.Clear()
                    m_arrFields.Add(FIELD_ITEM)
                    cmbFD.Items.Add(CELL_FIELD_ITEM)
                    m_arrFields.Add(FIELD_YEARS)
                    cmbFD.Items.Add(CELL_FIELD_YEARS)
                    m_arrFields.Add(FIELD_AFTERYEARS)
                    cmbFD.Items.Add(CELL_FIELD_AFTERYEAR)
                    m_arrFields.Add(FIELD_ZJBXJZ)
                    cmbFD.Items.Add(CELL_FIELD_ZJBXJZ)
            End Select
            cmbFD.SelectedIndex = 0
        End If
    End Sub

    Private Sub SetstructFunc()
        ' An upper bound of 37 gives 38 slots, and only 0 to 36 are filled and listed.
        ReDim m_structFunc(INTER_FUNCTION_COUNT)

        m_structFunc(0).strName = "ABS"
        m_structFunc(0).strExplain = "返回数字的绝对值，绝对值没有符号"

        m_structFunc(1).strName = "ACOS"
        m_structFunc(1).strExplain = "返回数字的反余弦值"

        m_structFunc(2).strName = "ASIN"
        m_structFunc(2).strExplain = "返回数字的反正弦值"

        m_structFunc(3).strName = "ATAN"
        m_structFunc(3).strExplain = "返回数字的反正切值"

        m_structFunc(4).strName = "AVERAGE"
        m_structFunc(4).strExplain = "返回参数的平均值"

        ' Bracketed names are inserted exactly as written, with "()" appended by cmdAddFunc_Click.
        m_structFunc(5).strName = "[CHAR]"
        m_structFunc(5).strExplain = "返回由代码数字指定的字符"

        m_structFunc(6).strName = "COS"
        m_structFunc(6).strExplain = "返回数字的余弦值"

        m_structFunc(7).strName = "[DATE]"
        m_structFunc(7).strExplain = "返回代表特定日期的序列号"

        m_structFunc(8).strName = "DEGREE"
        m_structFunc(8).strExplain = "将弧度转换为度"

        m_structFunc(9).strName = "EXP"
        m_structFunc(9).strExplain = "返回 e 的指定数乘幂"

        m_structFunc(10).strName = "FACT"
        m_structFunc(10).strExplain = "返回数字的阶乘"

        m_structFunc(11).strName = "FLOOR"
        m_structFunc(11).strExplain = "将数字朝着零的方向向下舍入"

        m_structFunc(12).strName = "INT"
        m_structFunc(12).strExplain = "将数字向下舍入为最接近的整数"

        m_structFunc(13).strName = "INV"
        m_structFunc(13).strExplain = "返回数字参数的倒数"

        m_structFunc(14).strName = "LEFT"
        m_structFunc(14).strExplain = "返回文本值最左边的字符"

        m_structFunc(15).strName = "LEN"
        m_structFunc(15).strExplain = "返回文本字符串中的字符个数"

        m_structFunc(16).strName = "LN"
        m_structFunc(16).strExplain = "返回数字的自然对数"

        m_structFunc(17).strName = "LOG"
        m_structFunc(17).strExplain = "返回数字的指定底数的对数"

        m_structFunc(18).strName = "LOG10"
        m_structFunc(18).strExplain = "返回数字的常用对数"

        m_structFunc(19).strName = "LOWER"
        m_structFunc(19).strExplain = "将文本转换为小写形式"

        m_structFunc(20).strName = "MAX"
        m_structFunc(20).strExplain = "返回一组值中的最大值"

        m_structFunc(21).strName = "MIN"
        m_structFunc(21).strExplain = "返回一组值中的最小值"

        m_structFunc(22).strName = "[MOD]"
        m_structFunc(22).strExplain = "返回两数相除的余数"

        m_structFunc(23).strName = "NOW"
        m_structFunc(23).strExplain = "返回当前日期和时间所对应的序列号"

        m_structFunc(24).strName = "PI"
        m_structFunc(24).strExplain = "返回∏值"

        m_structFunc(25).strName = "POWER"
        m_structFunc(25).strExplain = "返回数的乘幂结果"

        m_structFunc(26).strName = "PRODUCT"
        m_structFunc(26).strExplain = "将所有以参数形式给出的数字相乘"

        m_structFunc(27).strName = "RADIANS"
        m_structFunc(27).strExplain = "将度转换为弧度"

        m_structFunc(28).strName = "ROUND"
        m_structFunc(28).strExplain = "将数字舍入到指定位数"

        m_structFunc(29).strName = "SIN"
        m_structFunc(29).strExplain = "返回给定角度的正弦值"

        m_structFunc(30).strName = "SQRT"
        m_structFunc(30).strExplain = "返回正平方根"

        m_structFunc(31).strName = "SQUARE"
        m_structFunc(31).strExplain = "返回平方"

        m_structFunc(32).strName = "SUBSTRING"
        m_structFunc(32).strExplain = "检索子字符串"

        m_structFunc(33).strName = "SUM"
        m_structFunc(33).strExplain = "将参数求和"

        m_structFunc(34).strName = "TAN"
        m_structFunc(34).strExplain = "返回给定角度的正切值"

        m_structFunc(35).strName = "Rtrim"
        m_structFunc(35).strExplain = "除了单词之间的单个空格外，清除文本中所有的空格"

        m_structFunc(36).strName = "UPPER"
        m_structFunc(36).strExplain = "将文本转换成大写形式"
    End Sub

    ''' <summary>
    ''' Splices strText into the right-trimmed formula at the caret, then makes sure the text starts
    ''' with "=". The caret moves past the inserted text.
    ''' </summary>
    Private Sub AddToFormula(ByVal strText As String)
        Dim intPos As Integer
        Dim strRes As String

        intPos = txtFormula.SelectionStart

        ' When the caret is at 0, strRes stays Nothing, and the concatenation below treats it as
        ' an empty string.
        If intPos > 0 Then
            strRes = Mid(RTrim$(txtFormula.Text), 1, intPos)
        End If

        ' Mid from intPos+1 takes everything after the caret; trailing spaces are dropped from
        ' both halves.
        strRes = strRes & strText & Mid(RTrim$(txtFormula.Text), intPos + 1)

        txtFormula.Text = strRes
        txtFormula.SelectionStart = intPos + Len(strText) + 1

        ' Example: with empty text and the caret at 0, inserting "ABS()" gives "ABS()", which
        ' becomes "=ABS()" with the caret set to 0+5+2=7.
        If Mid(RTrim$(strRes), 1, 1) <> "=" Then
            strRes = "=" & strRes
            txtFormula.Text = strRes
            txtFormula.SelectionStart = intPos + Len(strText) + 2
        Else
            txtFormula.Text = strRes
            txtFormula.SelectionStart = intPos + Len(strText) + 1
        End If
    End Sub

#Region " 函数窗体 "

    Private Sub lstFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFunc.Click
        ' Relies on lstFunc positions matching m_structFunc indexes.
        labExplain.Text = m_structFunc(lstFunc.SelectedIndex).strExplain
    End Sub

    Private Sub cmdAddFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddFunc.Click
        ' Inserts the bare call, for example "SUM()", and the user types the arguments inside it.
        AddToFormula(m_structFunc(lstFunc.SelectedIndex).strName & "()")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Only stores the text; the caller reads it back through GetFormula.
        m_strFormula = txtFormula.Text
    End Sub

#End Region

    Private Sub cmdAddFD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddFD.Click
        ' A reference into another table is prefixed with the table name and "!".
        If Not m_arrGUIDRS(cmbTB.SelectedIndex).Equals(m_guidRSUID) Then
            ' Example: table "X", the second column (index 1) and row "3" give "[X!B3]"; the
            ' dialog's own table would give "[B3]".
            AddToFormula("[" & cmbTB.Text & "!" & ShowFD(cmbFD.SelectedIndex) & RTrim$(txtRow.Text) & "]")
        Else
            AddToFormula("[" & ShowFD(cmbFD.SelectedIndex) & RTrim$(txtRow.Text) & "]")
        End If
    End Sub

    Private Sub cmbTB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTB.SelectedIndexChanged

        ' AddFDlist clears the list again for known kinds, then selects the first column.
        cmbFD.Items.Clear()
        Call AddFDlist(cmbTB.SelectedIndex)
        cmbFD.SelectedIndex = 0

    End Sub

    Private Sub txtRow_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRow.KeyPress
        Call txtNumberKeyPress(txtRow, e.KeyChar)
    End Sub

    ''' <summary>
    ''' Maps a zero-based column position to spreadsheet letters: 0 gives "A", 25 gives "Z" and 26
    ''' gives "AA".
    ''' </summary>
    Private Function ShowFD(ByVal intPos As Integer) As String
        Dim strC As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        If intPos > 25 Then
            ' Example: 27 gives Fix(27/26)-1=0, which is "A", and 27 Mod 26=1, which is "B", so
            ' the result is "AB".
            ShowFD = strC(CInt(Fix(intPos / 26) - 1)) & strC(intPos Mod 26)
        Else
            ShowFD = strC(intPos)
        End If
    End Function
End Class
