''' <summary>
''' Dialog for editing one stored formula row: on load it fills a function list and a grid of the
''' formula's distinct variables, and the formula, name and remark boxes, from the row in the shared
''' DataSet. Double-clicking a variable or function, or pressing an operator button, splices text
''' into the formula box at the caret. OK and the Closing prompt both check the formula, make sure
''' it starts with "=", and write name, formula and remark back into that same DataRow. Two fields
''' coordinate closing: m_sign suppresses the save prompt after OK or Cancel, and m_bClose decides
''' whether Closing lets the form close.
''' </summary>
Public Class frmDefineDialog
    ''' <summary>
    ''' Set to 1 by a valid OK and by Cancel so that Closing skips the save prompt; it stays 0
    ''' otherwise, so a title-bar close asks first.
    ''' </summary>
    Dim m_sign As Integer
    Dim m_guidFT As Guid
    ''' <summary>
    ''' Shared with the caller; edits are written straight into its row rather than into a copy.
    ''' </summary>
    Dim m_dsFormula As DataSet
    ''' <summary>
    ''' Read by Closing as "let the close proceed"; handlers set it just before assigning
    ''' DialogResult.
    ''' </summary>
    Dim m_bClose As Boolean

    ''' <summary>
    ''' Leaves m_dsFormula Nothing, and Load dereferences it, so a usable dialog needs the
    ''' two-argument constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Fields are stored before InitializeComponent; Load then uses them to find the row by its
    ''' GUID.
    ''' </summary>
    Public Sub New(ByVal dsFormula As DataSet, ByVal guidft As Guid)
        MyBase.New()
        m_dsFormula = dsFormula
        m_guidFT = guidft
        InitializeComponent()
    End Sub

    Private Sub frmSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetstructFunc()
        Dim i As Integer
        ' Prepares the variable grid; column 1 later holds the variable names and is what the
        ' double-click, copy, paste and delete handlers read or write.
        DataOperate.Initialize(Me.c1fgVariable, 49, 2, 1, 1, 20, 0)
        DataOperate.SetColData(Me.c1fgVariable, 0, "序号", 30, DataOperate.CELL_NUMBER, "", "", False, True, True)
        DataOperate.SetColData(Me.c1fgVariable, 1, "变量名称", 220, DataOperate.CELL_TEXTSTRING, "", "", False, False, False)
        Me.Label3.ForeColor = Color.Black
        ' Numbers every data row in column 0 starting at 1; the header row 0 is left alone.
        For i = 1 To Me.c1fgVariable.Rows.Count - 1
            Me.c1fgVariable(i, 0) = i
        Next

        '初始化控件

        Dim drTemp As DataRow = Me.m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(Me.m_guidFT)
        ' Rows.Find looks the row up by primary-key value, so the table must be keyed on the GUID
        ' passed in.
        Me.txtName.Text = Trim(DataOperate.CString(drTemp("FTFormulaName"), ""))
        ' The name is shown read-only, yet OK and Closing still write it back unchanged.
        Me.txtName.Enabled = False
        Me.txtFormula.Text = Trim(DataOperate.CString(drTemp("FTFormula"), ""))
        Me.c1fgVariable.Focus()
        Me.txtDescription.Text = Trim(DataOperate.CString(drTemp("FTFormulaRemark"), ""))
        ' Blanks the variable-name column from row 1 down, so only variables parsed from the
        ' current formula are listed.
        Me.c1fgVariable.Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, 1, Me.c1fgVariable.Rows.Count - 1, Me.c1fgVariable.Cols.Count - 1)

        Dim al As New ArrayList
        Dim ep As New ExpressionParser.Expression.ExpressionParser
        ' GetVariables may return a name more than once; the loop below lists each only once.
        al = ep.GetVariables(Me.txtFormula.Text)

        '将变量插入变量列表

        Dim iVal As Integer
        Dim jVal As Integer
        Dim kVal As Integer
        If al.Count > 0 Then
            ' kVal is the next free grid row. Each parsed name is compared with rows 1..kVal-1
            ' and, on a match, GoTo skips the insert. For A, B, A the grid gets row 1 = A and row
            ' 2 = B, and kVal ends at 3.
            kVal = 1  '将无重复变量插入变量列表
            For iVal = 0 To al.Count - 1
                jVal = 1
                ' With kVal still 1 nothing has been listed yet, so the duplicate search is
                ' skipped.
                If jVal < kVal Then
                    For jVal = 1 To kVal - 1
                        If Me.c1fgVariable(jVal, 1) = al(iVal) Then
                            GoTo Cycle1
                        End If
                    Next
                End If
                Me.c1fgVariable(kVal, 1) = al(iVal)
                kVal = kVal + 1
Cycle1:
            Next
        End If

        ' Arms Closing so a plain title-bar close ends in the save prompt.
        Me.m_bClose = True
        Me.c1fgFormulaDefine.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        If DataOperate.CheckFormula(Me.txtFormula.Text) Then
            Dim strText As String = Me.txtFormula.Text
            ' Trimmed text is kept if it already starts with "=", otherwise "=" is prepended to
            ' the untrimmed text and the Trim below tidies it: "  A+B " becomes "=  A+B ".
            If Trim(strText).StartsWith("=") = True Then
                strText = Trim(Me.txtFormula.Text)
            Else
                strText = "=" + strText
            End If
            Dim drTemp As DataRow = Me.m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(Me.m_guidFT)
            drTemp("FTFormulaName") = Trim(Me.txtName.Text)
            drTemp("FTFormula") = Trim(strText)
            drTemp("FTFormulaRemark") = Trim(Me.txtDescription.Text)
        Else
            MessageBox.Show("输入的公式无效!", "公式检验", MessageBoxButtons.OK)
            Me.txtFormula.SelectAll()
            Me.txtFormula.Focus()
            ' The form then tries to close with DialogResult.OK. Setting these flags first makes
            ' Closing cancel that close without asking.
            Me.m_bClose = False
            Me.m_sign = 0
            Me.DialogResult = DialogResult.OK
            Exit Sub
        End If

        ' With m_sign = 1 and m_bClose = True, Closing skips its prompt and lets the dialog close
        ' with OK.
        Me.m_sign = 1
        Me.m_bClose = True
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Inserts the current row's variable as "[name]", replacing any selection. With "=+" and the
    ''' caret at 1, choosing X gives "=[X]+" and the caret moves to 4; on an empty cell the caret
    ''' returns to where it was.
    ''' </summary>
    Private Sub c1fgVariable_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgVariable.DoubleClick
        Dim cursorPosition As Integer = Me.txtFormula.SelectionStart
        If Me.c1fgVariable(Me.c1fgVariable.Row, 1) Is Nothing = False Then
            Dim strText As String = Me.c1fgVariable(Me.c1fgVariable.Row, 1).ToString()
            strText = "[" + strText + "]"
            If Me.txtFormula.SelectionLength > 0 Then
                Me.txtFormula.Text = txtFormula.Text.Remove(cursorPosition, Me.txtFormula.SelectionLength).Insert(cursorPosition, strText)
            ElseIf Me.txtFormula.SelectionLength = 0 Then
                Me.txtFormula.Text = txtFormula.Text.Insert(cursorPosition, strText)
            End If
            cursorPosition = cursorPosition + Len(strText)
        End If

        Me.txtFormula.Select(cursorPosition, 0)
        Me.txtFormula.Focus()
    End Sub

    Private Sub c1fgFormulaDefine_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgFormulaDefine.DoubleClick
        Dim cursorPosition As Integer = Me.txtFormula.SelectionStart
        ' Worked out before AddToFormula changes the text, since that call may prepend "=" and
        ' move everything right.
        Dim bAddEqual As Boolean = cursorPosition = 0 OrElse Mid(RTrim(Me.txtFormula.Text), 1, 1) <> "="
        ' Column 0 holds the function name as filled by SetstructFunc; "()" is appended so the
        ' call is inserted with empty parentheses.
        Dim strText As String = Me.c1fgFormulaDefine(Me.c1fgFormulaDefine.Row, 0).ToString()
        strText = strText + "()"

        AddToFormula(strText)


        ' This places the caret between the parentheses. AddToFormula adds a leading "=" to a
        ' formula that lacks one, which accounts for the extra position whenever that prefix is added.
        ' For example, with "" and SUM the text becomes "=SUM()" and the caret sits at 5. With
        ' "=A+" and the caret at 3 it becomes "=A+SUM()" and the caret sits at 7.
        If bAddEqual Then
            Me.txtFormula.Select(cursorPosition + Len(strText), 0)
        ElseIf cursorPosition > 0 Then
            Me.txtFormula.Select(cursorPosition + Len(strText) - 1, 0)
        End If
        Me.txtFormula.Focus()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' m_sign = 1 keeps Closing from asking about saving, so Cancel discards edits without a
        ' prompt.
        Me.m_bClose = True
        Me.m_sign = 1
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub c1fgFormulaDefine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgFormulaDefine.Click
        Me.c1fgFormulaDefine.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
    End Sub

    Private Sub frmDefineDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Prompts only when neither OK nor Cancel set m_sign to 1 and nothing has already refused
        ' the close, as with a title-bar close.
        If Me.m_sign <> 1 And Me.m_bClose = True Then
            Dim iResult As Integer = MsgBox("是否保存对公式的修改?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, Me.Text)
            If iResult = MsgBoxResult.Yes Then
                ' Yes saves exactly as OK does; an invalid formula cancels the close and keeps the
                ' dialog open without touching m_bClose.
                If DataOperate.CheckFormula(txtFormula.Text) Then
                    Dim strText As String = Me.txtFormula.Text
                    If Trim(strText).StartsWith("=") Then
                        strText = Trim(Me.txtFormula.Text)
                    Else
                        strText = "=" + strText
                    End If
                    Dim drTemp As DataRow = Me.m_dsFormula.Tables("FML_FormulaTable(FT)").Rows.Find(Me.m_guidFT)
                    drTemp("FTFormulaName") = Trim(Me.txtName.Text)
                    drTemp("FTFormula") = Trim(strText)
                    drTemp("FTFormulaRemark") = Trim(Me.txtDescription.Text)
                Else
                    MessageBox.Show("输入的公式无效!", "公式检验", MessageBoxButtons.OK)
                    e.Cancel = True
                    Exit Sub
                End If

            ElseIf iResult = MsgBoxResult.Cancel Then
                Me.m_bClose = False
            ElseIf iResult = MsgBoxResult.No Then
                Me.m_bClose = True
            End If
        End If
        ' Cancel in the prompt, or a failed OK that cleared the flag, keeps the form open.
        e.Cancel = Not (Me.m_bClose)
        ' Re-arms the flag so the next close attempt starts from "allowed" and, if m_sign is still
        ' 0, prompts again.
        Me.m_bClose = True
    End Sub

    ''' <summary>
    ''' Each operator button inserts its one character at SelectionStart, leaves any selected text
    ''' in place, and puts the caret just after the new character; Trim on a single character
    ''' changes nothing.
    ''' </summary>
    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        Dim cursorPosition As Integer
        Dim strText As String = "("

        cursorPosition = Me.txtFormula.SelectionStart
        Me.txtFormula.Text = Me.txtFormula.Text.Insert(cursorPosition, Trim(strText))
        Me.txtFormula.SelectionStart = cursorPosition + Len(Trim(strText))
        Me.txtFormula.Focus()
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        Dim cursorPosition As Integer
        Dim strText As String = ")"

        cursorPosition = Me.txtFormula.SelectionStart
        Me.txtFormula.Text = Me.txtFormula.Text.Insert(cursorPosition, Trim(strText))
        Me.txtFormula.SelectionStart = cursorPosition + Len(Trim(strText))
        Me.txtFormula.Focus()
    End Sub

    ''' <summary>
    ''' Same insert-at-caret pattern as the parenthesis buttons, here for "+"; the minus, multiply
    ''' and divide buttons follow it too.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim cursorPosition As Integer
        Dim strText As String = "+"

        cursorPosition = Me.txtFormula.SelectionStart
        Me.txtFormula.Text = Me.txtFormula.Text.Insert(cursorPosition, Trim(strText))
        Me.txtFormula.SelectionStart = cursorPosition + Len(Trim(strText))
        Me.txtFormula.Focus()
    End Sub

    Private Sub btnMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinus.Click
        Dim cursorPosition As Integer
        Dim strText As String = "-"

        cursorPosition = Me.txtFormula.SelectionStart
        Me.txtFormula.Text = Me.txtFormula.Text.Insert(cursorPosition, Trim(strText))
        Me.txtFormula.SelectionStart = cursorPosition + Len(Trim(strText))
        Me.txtFormula.Focus()
    End Sub

    Private Sub btnMultiple_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMultiple.Click
        Dim cursorPosition As Integer
        Dim strText As String = "*"

        cursorPosition = Me.txtFormula.SelectionStart
        Me.txtFormula.Text = Me.txtFormula.Text.Insert(cursorPosition, Trim(strText))
        Me.txtFormula.SelectionStart = cursorPosition + Len(Trim(strText))
        Me.txtFormula.Focus()
    End Sub

    Private Sub btnDivide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDivide.Click
        Dim cursorPosition As Integer
        Dim strText As String = "/"

        cursorPosition = Me.txtFormula.SelectionStart
        Me.txtFormula.Text = Me.txtFormula.Text.Insert(cursorPosition, Trim(strText))
        Me.txtFormula.SelectionStart = cursorPosition + Len(Trim(strText))
        Me.txtFormula.Focus()
    End Sub

    ''' <summary>
    ''' Ctrl+C and Ctrl+V go through CopyAndPaste; Ctrl+D, Delete and Backspace blank the current
    ''' row's name cell, which removes that variable from the list without renumbering.
    ''' </summary>
    Private Sub c1fgVariable_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles c1fgVariable.KeyDown
        If e.Control = True Then
            Select Case e.KeyCode
                Case Keys.C
                    Me.CopyAndPaste(Keys.C)
                Case Keys.V
                    Me.CopyAndPaste(Keys.V)
                Case Keys.D
                    Me.c1fgVariable(Me.c1fgVariable.Row, 1) = ""
            End Select
        End If

        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            Me.c1fgVariable(Me.c1fgVariable.Row, 1) = ""
        End If
    End Sub

    ''' <summary>
    ''' Row 0 is the header; rows 1 to 28 pair a function name in column 0 with its description in
    ''' column 1, and the double-click handler inserts column 0 as typed, so "[MOD]" goes in with
    ''' its brackets.
    ''' </summary>
    Private Sub SetstructFunc()
        Me.c1fgFormulaDefine(0, 0) = "函数名称"
        Me.c1fgFormulaDefine(0, 1) = "函数说明"

        Me.c1fgFormulaDefine(1, 0) = "ABS"
        Me.c1fgFormulaDefine(1, 1) = "返回数字的绝对值，绝对值没有符号"

        Me.c1fgFormulaDefine(2, 0) = "ACOS"
        Me.c1fgFormulaDefine(2, 1) = "返回数字的反余弦值"

        Me.c1fgFormulaDefine(3, 0) = "ASIN"
        Me.c1fgFormulaDefine(3, 1) = "返回数字的反正弦值"

        Me.c1fgFormulaDefine(4, 0) = "ATAN"
        Me.c1fgFormulaDefine(4, 1) = "返回数字的反正切值"

        Me.c1fgFormulaDefine(5, 0) = "AVERAGE"
        Me.c1fgFormulaDefine(5, 1) = "返回参数的平均值"

        Me.c1fgFormulaDefine(6, 0) = "COS"
        Me.c1fgFormulaDefine(6, 1) = "返回数字的余弦值"

        Me.c1fgFormulaDefine(7, 0) = "DEGREE"
        Me.c1fgFormulaDefine(7, 1) = "将弧度转换为度"

        Me.c1fgFormulaDefine(8, 0) = "EXP"
        Me.c1fgFormulaDefine(8, 1) = "返回 e 的指定数乘幂"

        Me.c1fgFormulaDefine(9, 0) = "FACT"
        Me.c1fgFormulaDefine(9, 1) = "返回数字的阶乘"

        Me.c1fgFormulaDefine(10, 0) = "FLOOR"
        Me.c1fgFormulaDefine(10, 1) = "将数字朝着零的方向向下舍入"

        Me.c1fgFormulaDefine(11, 0) = "INT"
        Me.c1fgFormulaDefine(11, 1) = "将数字向下舍入为最接近的整数"

        Me.c1fgFormulaDefine(12, 0) = "INV"
        Me.c1fgFormulaDefine(12, 1) = "返回数字参数的倒数"

        Me.c1fgFormulaDefine(13, 0) = "LN"
        Me.c1fgFormulaDefine(13, 1) = "返回数字的自然对数"

        Me.c1fgFormulaDefine(14, 0) = "LOG"
        Me.c1fgFormulaDefine(14, 1) = "返回数字的指定底数的对数"

        Me.c1fgFormulaDefine(15, 0) = "LOG10"
        Me.c1fgFormulaDefine(15, 1) = "返回数字的常用对数"

        Me.c1fgFormulaDefine(16, 0) = "MAX"
        Me.c1fgFormulaDefine(16, 1) = "返回一组值中的最大值"

        Me.c1fgFormulaDefine(17, 0) = "MIN"
        Me.c1fgFormulaDefine(17, 1) = "返回一组值中的最小值"

        Me.c1fgFormulaDefine(18, 0) = "[MOD]"
        Me.c1fgFormulaDefine(18, 1) = "返回两数相除的余数"

        Me.c1fgFormulaDefine(19, 0) = "PI"
        Me.c1fgFormulaDefine(19, 1) = "返回∏值"

        Me.c1fgFormulaDefine(20, 0) = "POWER"
        Me.c1fgFormulaDefine(20, 1) = "返回数的乘幂结果"

        Me.c1fgFormulaDefine(21, 0) = "PRODUCT"
        Me.c1fgFormulaDefine(21, 1) = "将所有以参数形式给出的数字相乘"

        Me.c1fgFormulaDefine(22, 0) = "RADIANS"
        Me.c1fgFormulaDefine(22, 1) = "将度转换为弧度"

        Me.c1fgFormulaDefine(23, 0) = "ROUND"
        Me.c1fgFormulaDefine(23, 1) = "将数字舍入到指定位数"

        Me.c1fgFormulaDefine(24, 0) = "SIN"
        Me.c1fgFormulaDefine(24, 1) = "返回给定角度的正弦值"

        Me.c1fgFormulaDefine(25, 0) = "SQRT"
        Me.c1fgFormulaDefine(25, 1) = "返回正平方根"

        Me.c1fgFormulaDefine(26, 0) = "SQUARE"
        Me.c1fgFormulaDefine(26, 1) = "返回平方"

        Me.c1fgFormulaDefine(27, 0) = "SUM"
        Me.c1fgFormulaDefine(27, 1) = "将参数求和"

        Me.c1fgFormulaDefine(28, 0) = "TAN"
        Me.c1fgFormulaDefine(28, 1) = "返回给定角度的正切值"
    End Sub

    ''' <summary>
    ''' Splices strText into the right-trimmed formula at the caret and makes sure the result starts
    ''' with "=". With "=A+" and the caret at 3, "SUM()" gives "=A+SUM()" and the caret is set to 9,
    ''' which the double-click handler then overrides.
    ''' </summary>
    Private Sub AddToFormula(ByVal strText As String)
        Dim strTemp As String
        Dim cursorPosition As Integer = Me.txtFormula.SelectionStart
        ' At caret 0 strTemp stays Nothing, and concatenation treats that as empty, so the text
        ' goes in at the front.
        If cursorPosition > 0 Then strTemp = Mid(RTrim(Me.txtFormula.Text), 1, cursorPosition)
        strTemp = strTemp + strText + Mid(RTrim(Me.txtFormula.Text), cursorPosition + 1)
        Me.txtFormula.Text = strTemp
        Me.txtFormula.SelectionStart = cursorPosition + Len(strText) + 1
        ' Only the first character is checked, so leading spaces count as missing "=": " A"
        ' becomes "= A", and the caret goes one further right to allow for the prefix.
        If Mid(RTrim(strTemp), 1, 1) <> "=" Then
            strTemp = "=" + strTemp
            Me.txtFormula.Text = strTemp
            Me.txtFormula.SelectionStart = cursorPosition + Len(strText) + 2
        Else
            Me.txtFormula.Text = strTemp
            Me.txtFormula.SelectionStart = cursorPosition + Len(strText) + 1
        End If
    End Sub

    Private Sub CopyAndPaste(ByVal KeyCode As Keys)
        Dim iData As IDataObject

        Select Case KeyCode
            Case Keys.C
                Me.c1fgVariable.Select(Me.c1fgVariable.Row, 1, True)
                ' Copies the current row's name cell text; passing True keeps the data on the
                ' clipboard after the application exits.
                Clipboard.SetDataObject(Me.c1fgVariable.Clip, True)
            Case Keys.V
                iData = Clipboard.GetDataObject()
                ' Pastes only when the clipboard holds a string, writing it into column 1 of the
                ' current row through the grid's Clip text.
                If iData.GetDataPresent(Type.GetType("System.String")) Then
                    Me.c1fgVariable.Select(Me.c1fgVariable.Row, 1, False)
                    Me.c1fgVariable.Clip = CStr(iData.GetData(DataFormats.UnicodeText))
                    Me.c1fgVariable.Select(Me.c1fgVariable.Row, 1, True)
                End If
        End Select
    End Sub
End Class
