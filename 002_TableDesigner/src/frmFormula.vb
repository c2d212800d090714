' A formula editor dialog for one table that inserts built-in function calls and bracketed field
' references at the caret of txtFormula. Load fills m_structFunc before the function list, since
' the list and its explanations are indexed into that array. It then fills the table list and the
' first table's fields, and reads the relation and row flags of an existing field. m_strTB and
' m_strFD hold GUID strings in the same order as the cmbTB and cmbFD items, so a selected index
' maps straight to an id. On OK the two check boxes go into the RelationInf and RowInf rows of
' m_dataSet when m_strREUID is set, and otherwise into the fields the Get properties return.
Option Strict Off
Option Explicit On 
Public Class frmFormula

	Private m_strTBUID As String
	Private m_strREUID As String		'相应的关系识别号 若为空则表示为新加字段
	Private m_strFormula As String
	Private m_intROIsAllowEdit As Integer	'主表的此行是否可以编辑
	Private m_intREIsCalcNull As Integer	'是否空值计算
	'定义函数的结构 名称和说明
	Private Structure structFunction
		Dim strName As String
		Dim strExplain As String
	End Structure
	''' <summary>
	''' Sized by SetstructFunc with upper bound INTER_FUNCTION_COUNT, so it has 38 slots; slot 37 is
	''' never filled or listed.
	''' </summary>
	Private m_structFunc() As structFunction
	'租株结构数组
	Private m_strTB() As String
	''' <summary>
	''' Parallel to cmbFD items for the currently selected table; rebuilt by AddFDlist.
	''' </summary>
	Private m_strFD() As String
	'定义函数的个数
	Private Const INTER_FUNCTION_COUNT As Integer = 37

	'********以下是Get属性*********
	Public ReadOnly Property GetFormula() As String
		Get
			' Holds the constructor's formula until OK is clicked, then the right-trimmed text of
			' txtFormula.
			GetFormula = m_strFormula
		End Get
	End Property
	Public ReadOnly Property GetREInf() As String
		Get
			' "1" or "0"; only the new-field branch of cmdOK sets it, so with a relation id it
			' stays at the Integer default "0".
			GetREInf = CStr(m_intREIsCalcNull)
		End Get
	End Property
	Public ReadOnly Property GetROInf() As String
		Get
			GetROInf = CStr(m_intROIsAllowEdit)
		End Get
	End Property

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	''' <summary>
	''' The ids and formula are stored before InitializeComponent because the Load handler reads
	''' them to fill the lists and the text box.
	''' </summary>
	Public Sub New(ByVal strTBUID As String, ByVal strFormula As String, ByVal strREUID As String)
		MyBase.New()
		m_strTBUID = strTBUID
		m_strREUID = strREUID
		m_strFormula = strFormula
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call
	End Sub


	''' <summary>
	''' Order matters: the function array must exist before addFuncList and labExplain read it.
	''' AddTBlist also loads the first table's fields.
	''' </summary>
	Private Sub frmSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'公式添加函数列表
		SetstructFunc()
		addFuncList()
		' Setting the index in code does not raise lstFunc.Click, so the first explanation is
		' assigned directly below.
		lstFunc.SelectedIndex = 0
		'函数的选择说明
		labExplain.Text = m_structFunc(0).strExplain
		'添加所有该表有关联的表
		AddTBlist()
		'行号每次都默认为0
		txtRow.Text = "0"
		'添加公式到公式编辑文本中
		txtFormula.Text = m_strFormula
		'如果是修改一个字段，则先读取原来该字段已经设置好的信息
		LoadRERowInf()
	End Sub

	''' <summary>
	''' Fills the two check boxes. ckbIsAllowEdit is hidden for a TBType 2 table, but its state is
	''' still read on OK.
	''' </summary>
	Private Sub LoadRERowInf()
		Dim rowRE, rowRO As DataRow
		Dim rowTB As DataRow
		rowTB = m_dataSet.Tables("TableInf").Rows.Find(GetGUIDByStr((m_strTBUID)))
		If Not rowTB Is Nothing Then
			If CInteger(rowTB("TBType"), 0) = 2 Then
				'变量主表
				Me.ckbIsAllowEdit.Visible = False
			Else
				Me.ckbIsAllowEdit.Visible = True
			End If
		End If

		' Visibility is decided before this exit so it also applies to a new field, which has no
		' relation row to read.
		If m_strREUID = "" Then
			Exit Sub
		End If
		rowRE = m_dataSet.Tables("RelationInf").Rows.Find(GetGUIDByStr(m_strREUID))
		If Not rowRE Is Nothing Then
			'好的 读出来 显示
			'空值计算
			If CInteger(rowRE("RECalcNull"), 0) = 1 Then
				ckbIsCalcNull.CheckState = System.Windows.Forms.CheckState.Checked
			Else
				ckbIsCalcNull.CheckState = System.Windows.Forms.CheckState.Unchecked
			End If
			'此行可以编辑
			rowRO = m_dataSet.Tables("RowInf").Rows.Find(rowRE("ROUID"))
			If Not rowRO Is Nothing Then
				If CInteger(rowRO("RORowEditable"), 0) = 1 Then
					ckbIsAllowEdit.CheckState = System.Windows.Forms.CheckState.Checked
				Else
					ckbIsAllowEdit.CheckState = System.Windows.Forms.CheckState.Unchecked
				End If
			End If
		End If
	End Sub

	Private Sub addFuncList()
		Dim I As Integer
		' Lists entries 0 to 36 in array order, so a list index equals an m_structFunc index.
		For I = 0 To INTER_FUNCTION_COUNT - 1
			lstFunc.Items.Add(m_structFunc(I).strName)
		Next
	End Sub


	''' <summary>
	''' Table order is the own table first, then its lower-level tables (TBType not 1) by
	''' TBLevelPosition, then every TBType 1 table except itself by TBLevel and TBLevelPosition. A
	''' lower-level or TBType 1 table is added only when GetFldNumber is above 0. Example: own A,
	''' lower tables B (GetFldNumber 0) and C, TBType 1 table D gives cmbTB A, C, D and m_strTB {A,
	''' C, D}.
	''' </summary>
	Private Sub AddTBlist()
		'增加表格 包括自身及其所有的从表
		Dim rowTB As DataRow
		Dim drvTB As DataRowView
		Dim dvTB As DataView
		Dim intCount As Integer
		dvTB = New DataView(m_dataSet.Tables("TableInf"))
		rowTB = m_dataSet.Tables("TableInf").Rows.Find(GetGUIDByStr(m_strTBUID))
		If Not rowTB Is Nothing Then
			ReDim m_strTB(0)
			m_strTB(0) = m_strTBUID
			cmbTB.Items.Add(RTrim(CString(rowTB("TBUName"), "")))
			intCount = 1

			dvTB.Sort = "TBLevelPosition"
			dvTB.RowFilter = "TBUIDUpLevel='" & m_strTBUID & "' And TBType<>" & CStr(1)
			For Each drvTB In dvTB
				If GetFldNumber(GetGuidString(CType(drvTB("TBUID"), Guid))) > 0 Then
					ReDim Preserve m_strTB(intCount)
					m_strTB(intCount) = GetGuidString(CType(drvTB("TBUID"), Guid))
					cmbTB.Items.Add(RTrim(CString(drvTB("TBUName"), "")))
					intCount = intCount + 1
				End If
			Next

			dvTB.Sort = "TBLevel,TBLevelPosition"
			dvTB.RowFilter = "TBType=" & CStr(1)
			For Each drvTB In dvTB
				' Skips the own table so it is not listed twice when it is itself TBType 1.
				If GetGuidString(CType(drvTB("TBUID"), Guid)) <> m_strTBUID Then
					If GetFldNumber(GetGuidString(CType(drvTB("TBUID"), Guid))) > 0 Then
						ReDim Preserve m_strTB(intCount)
						m_strTB(intCount) = GetGuidString(CType(drvTB("TBUID"), Guid))
						cmbTB.Items.Add(RTrim(CString(drvTB("TBUName"), "")))
						intCount = intCount + 1
					End If
				End If
			Next
			AddFDlist(0)
			' Changing the index from -1 to 0 raises SelectedIndexChanged, which clears cmbFD and
			' reloads the same fields, so the list is not doubled.
			cmbTB.SelectedIndex = 0
		End If
	End Sub

	''' <summary>
	''' Appends the fields of m_strTB(iIndex), sorted by FDDisplayNo, to cmbFD without clearing it,
	''' so callers must clear it first. With no fields the ReDim never runs, m_strFD keeps its old
	''' contents and cmbFD is disabled.
	''' </summary>
	Private Sub AddFDlist(ByVal iIndex As Integer)
		'添加相关表的字段列表
		Dim drvFD As DataRowView
		Dim dvFD As DataView
		Dim intCount As Integer
		dvFD = New DataView(m_dataSet.Tables("FieldInf"))
		dvFD.Sort = "FDDisplayNo"
		dvFD.RowFilter = "TBUID='" & m_strTB(iIndex) & "'"

		intCount = 0
		For Each drvFD In dvFD
			ReDim Preserve m_strFD(intCount)
			m_strFD(intCount) = GetGuidString(CType(drvFD("FDUID"), Guid))
			cmbFD.Items.Add(RTrim(CString(drvFD("FDName"), "")))
			intCount = intCount + 1
		Next
		If dvFD.Count < 1 Then
			cmbFD.Enabled = False
		Else
			cmbFD.Enabled = True
			cmbFD.SelectedIndex = 0
		End If
	End Sub


	Private Sub SetstructFunc()
		' Upper bound 37, so indices 0 to 37 exist for the 37 entries set below.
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
	''' Splices strText into the right-trimmed formula at the caret, then ensures a leading "=".
	''' Example: text "=A+B", caret 2, strText "X" gives "=A" &amp; "X" &amp; "+B" = "=AX+B". With
	''' empty text and strText "SUM()" the result is "=SUM()". The caret moves Len(strText)+1 past
	''' its old spot, or +2 when "=" was prepended.
	''' </summary>
	Private Sub AddToFormula(ByVal strText As String)
		Dim intCursor As Integer
		Dim strFormula As String

		'假如没有选择相关函数或字段，则取消本次动作
		intCursor = txtFormula.SelectionStart
		' With the caret at 0 the left part stays Nothing, which concatenates as empty, so strText
		' lands at the front.
		If intCursor > 0 Then
			strFormula = Mid(RTrim(txtFormula.Text), 1, intCursor)
		End If
		strFormula = strFormula & strText & Mid(RTrim(txtFormula.Text), intCursor + 1)
		txtFormula.Text = strFormula
		txtFormula.SelectionStart = intCursor + Len(strText) + 1
		'增加等号
		If Mid(RTrim(strFormula), 1, 1) <> "=" Then
			strFormula = "=" & strFormula
			txtFormula.Text = strFormula
			txtFormula.SelectionStart = intCursor + Len(strText) + 2
		Else
			txtFormula.Text = strFormula
			txtFormula.SelectionStart = intCursor + Len(strText) + 1
		End If
	End Sub


	Private Sub lstFunc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFunc.Click
		labExplain.Text = m_structFunc(lstFunc.SelectedIndex).strExplain
	End Sub

	Private Sub cmdAddFunc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddFunc.Click
		Dim strFormula As String
		' Inserts the bare name with empty parentheses, e.g. "SUM()"; arguments are typed by hand.
		strFormula = m_structFunc(lstFunc.SelectedIndex).strName & "()"
		AddToFormula(strFormula)
	End Sub

	''' <summary>
	''' The trimmed formula is always kept in m_strFormula. An existing relation gets its flags
	''' written as 1 or 0 into the DataSet rows, while a new one keeps them in the fields for the
	''' caller.
	''' </summary>
	Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		'就这一个操作 改写公式 然后退出
		Dim rowRE, rowRO As DataRow
		m_strFormula = RTrim(txtFormula.Text)
		'公式是自动写入的
		If m_strREUID <> "" Then
			rowRE = m_dataSet.Tables("RelationInf").Rows.Find(GetGUIDByStr(m_strREUID))
			If Not rowRE Is Nothing Then
				'空值计算
				If ckbIsCalcNull.CheckState = System.Windows.Forms.CheckState.Checked Then
					rowRE("RECalcNull") = 1
				Else
					rowRE("RECalcNull") = 0
				End If
				' The row flag lives on the RowInf row linked through the relation's ROUID;
				' without that row only RECalcNull is stored.
				rowRO = m_dataSet.Tables("RowInf").Rows.Find(rowRE("ROUID"))
				If Not rowRO Is Nothing Then
					'此行可以编辑
					'通过方程确认的某些数据列以后要存为此表的非编辑列
					If ckbIsAllowEdit.CheckState = System.Windows.Forms.CheckState.Checked Then
						rowRO("RORowEditable") = 1
					Else
						rowRO("RORowEditable") = 0
					End If
				End If
			End If
		Else
			'新增的
			If ckbIsAllowEdit.CheckState = System.Windows.Forms.CheckState.Checked Then
				m_intROIsAllowEdit = 1
			Else
				m_intROIsAllowEdit = 0
			End If
			If ckbIsCalcNull.CheckState = System.Windows.Forms.CheckState.Checked Then
				m_intREIsCalcNull = 1
			Else
				m_intREIsCalcNull = 0
			End If
		End If
	End Sub

	Private Sub cmdAddFD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddFD.Click
		Dim strFormula As String
		' Both indices are needed to index m_strTB and m_strFD; -1 means nothing is selected.
		If cmbTB.SelectedIndex < 0 Or cmbFD.SelectedIndex < 0 Then
			Exit Sub
		End If
		'先判断该字段所属的表的类型 分两种情况讨论
		If m_strTB(cmbTB.SelectedIndex) <> m_strTBUID Then
			'主从表之间的关系的公式的自动生成
			strFormula = "[" & cmbTB.Text & "!" & GetFormulaShowFD(m_strFD(cmbFD.SelectedIndex)) & RTrim(txtRow.Text) & "]"
		Else
			'主表内部的公式的自动生成
			strFormula = "[" & GetFormulaShowFD(m_strFD(cmbFD.SelectedIndex)) & RTrim(txtRow.Text) & "]"
		End If
		AddToFormula(strFormula)
	End Sub

	Private Sub cmbTB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTB.SelectedIndexChanged
		' Cleared first because AddFDlist only appends items.
		cmbFD.Items.Clear()
		AddFDlist(cmbTB.SelectedIndex)
		If cmbFD.Items.Count > 0 Then
			cmbFD.SelectedIndex = 0
		End If
	End Sub

	Private Sub txtRow_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRow.KeyPress
		txtNumberKeyPress(txtRow, e.KeyChar)
	End Sub
End Class
