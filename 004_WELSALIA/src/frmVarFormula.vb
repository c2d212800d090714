' Builds a variable name and a spreadsheet-style formula from the "TableInf" and "FieldInf" tables
' of a DataSet handed to the form. On load, tables fill cmbTB in level order and their GUID
' strings go into m_strTB at matching indexes. Choosing a table refills cmbFD, with the field
' GUIDs kept in m_strFD at matching indexes. The add button inserts a "[table!ColumnRow]"
' reference at the caret in txtFormula, and OK copies the trimmed name and formula into the values
' behind VariableName and Formula.
Option Explicit On

Public Class frmVarFormula
    ''' <summary>
    ''' Field GUID strings, index-aligned with cmbFD items, so cmbFD.SelectedIndex picks the field
    ''' for GetFormulaShowFD.
    ''' </summary>
    Private m_strFD() As String
    Private m_strTB() As String

    ''' <summary>
    ''' Next free slot in m_strTB, shared by tblList and the recursive tblArrange so array order
    ''' follows cmbTB item order.
    ''' </summary>
    Private intCount As Integer = 0

    Private m_strFormula As String
    Private m_strVariable As String

    ''' <summary>
    ''' The load routines read its TableInf and FieldInf tables, so the DataSet passed to the second
    ''' constructor must contain both.
    ''' </summary>
    Private dsTPL As DataSet = New DataSet()

    '构造函数
    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub
    Public Sub New(ByVal dsTem As DataSet)
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        dsTPL = dsTem
    End Sub

    '=========================================================================
    'Description :窗体打开函数
    '=========================================================================
    Private Sub frmVarFormula_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' tblList must fill m_strTB before AddFDlist(0) reads index 0; setting cmbTB.SelectedIndex
        ' then raises SelectedIndexChanged, which clears and refills cmbFD again.
        tblList()
        AddFDlist(0)
        cmbTB.SelectedIndex = 0
        txtRow.Text = 0

    End Sub

    '=========================================================================
    'Description :表的排列顺序,先判断tblevel=0 的进行排列，然后按照TBLevel加序号的顺序。
    '=========================================================================
    Private Sub tblList()
        Dim objDataRowView As DataRowView
        Dim objDataView As New DataView(dsTPL.Tables("TableInf"))
        objDataView.Sort = "TBLevel,TBLevelPosition"
        ' Sorting by TBLevel first lists every level-0 table, then each level-1 table followed
        ' depth-first by its descendants, e.g. A(0), B(1), C(child of B) gives A, B, C.
        objDataView.RowFilter = "TBLevel< 2"
        For Each objDataRowView In objDataView
            If CInteger(objDataRowView("TBLevel"), 0) = 0 Then
                Me.cmbTB.Items.Add(RTrim(CString(objDataRowView("TBUName"), "")))
                ReDim Preserve m_strTB(intCount)
                m_strTB(intCount) = GetGuidString(objDataRowView("TBUID"))
                intCount += 1

            Else
                Me.cmbTB.Items.Add(RTrim(CString(objDataRowView("TBUName"), "")))
                ReDim Preserve m_strTB(intCount)
                m_strTB(intCount) = GetGuidString(objDataRowView("TBUID"))
                intCount += 1

                tblArrange(objDataRowView, dsTPL.Tables("TableInf"))
            End If
        Next objDataRowView
    End Sub

    '=========================================================================
    'Description :表的排列
    '=========================================================================
    Public Sub tblArrange(ByVal objDataRowView As DataRowView, ByVal dtTBSource As DataTable)

        If objDataRowView Is Nothing Then
            Exit Sub
        End If

        Dim objDataRowView1 As DataRowView
        Dim objDataView As New DataView(dtTBSource)
        Dim guidTBUID As System.Guid
        objDataView.Sort = "TBLevelPosition"
        guidTBUID = objDataRowView("TBUID")
        ' Children are matched by the parent's GUID text in TBUIDUpLevel and ordered by
        ' TBLevelPosition; recursion descends to any depth.
        objDataView.RowFilter = "TBUIDUpLevel='" & guidTBUID.ToString & "'"

        For Each objDataRowView1 In objDataView
            Me.cmbTB.Items.Add(RTrim(CString(objDataRowView1("TBUName"), "")))
            ReDim Preserve m_strTB(intCount)
            m_strTB(intCount) = GetGuidString(objDataRowView1("TBUID"))
            intCount += 1

            tblArrange(objDataRowView1, dtTBSource)

        Next objDataRowView1

    End Sub

    ''' <summary>
    ''' Rewrites m_strFD from index 0 for the table at iIndex, so callers clear cmbFD first to keep
    ''' items and GUIDs aligned.
    ''' </summary>
    Private Sub AddFDlist(ByVal iIndex As Integer)
        Dim objDataRowView As DataRowView
        Dim i As Integer
        Dim objDataView As New DataView(dsTPL.Tables("FieldInf"))
        objDataView.Sort = "FDDisplayNo"
        objDataView.RowFilter = "TBUID='" & m_strTB(iIndex) & "'"

        For Each objDataRowView In objDataView
            ReDim Preserve m_strFD(i)
            m_strFD(i) = (GetGuidString(objDataRowView("FDUID")))

            Me.cmbFD.Items.Add(RTrim(CString(objDataRowView("FDName"), "")))
            i += 1
        Next objDataRowView

        ' With no fields the combo is disabled and keeps SelectedIndex -1, which cmdAddFD_Click
        ' checks before indexing m_strFD.
        If objDataView.Count < 1 Then
            Me.cmbFD.Enabled = False
        Else
            Me.cmbFD.Enabled = True
            Me.cmbFD.SelectedIndex = 0
        End If

    End Sub

    Private Sub cmbTB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTB.SelectedIndexChanged
        Me.cmbFD.Items.Clear()
        AddFDlist(Me.cmbTB.SelectedIndex)
        If Me.cmbFD.Items.Count > 0 Then
            Me.cmbFD.SelectedIndex = 0
        End If
    End Sub

    '=========================================================================
    'Description :将所选择函数插入到当前焦点的位置，如果焦点在代码第一个则加载最前面
    '=========================================================================
    Private Sub AddToFormula(ByVal strText As String)
        ' With the caret at 0 strBuffer stays Nothing and concatenates as empty. Example: text
        ' "=A", caret 2, inserting "[T!B0]" gives "=A" & "[T!B0]" & "" = "=A[T!B0]".
        Dim iPosition As Integer = Me.txtFormula.SelectionStart
        Dim strBuffer As String
        If iPosition > 0 Then
            strBuffer = Mid(RTrim(Me.txtFormula.Text), 1, iPosition)
        End If

        strBuffer = strBuffer & strText & Mid(RTrim(Me.txtFormula.Text), iPosition + 1)

        Me.txtFormula.Text = strBuffer
        Me.txtFormula.SelectionStart = iPosition + Len(strText) + 1

        ' Keeps a leading "=": inserting "[T!A0]" into an empty box gives "=[T!A0]", and the caret
        ' moves one further to allow for the added sign.
        If Mid(RTrim(strBuffer), 1, 1) <> "=" Then
            strBuffer = "=" & strBuffer
            Me.txtFormula.Text = strBuffer
            Me.txtFormula.SelectionStart = iPosition + Len(strText) + 2
        Else
            Me.txtFormula.Text = strBuffer
            Me.txtFormula.SelectionStart = iPosition + Len(strText) + 1
        End If
    End Sub

    Private Sub txtRow_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRow.KeyPress
        ' A True result marks the key handled, so the character is not typed.
        e.Handled = txtNumberKeyPress(Me.txtRow, e.KeyChar)
    End Sub

    Private Sub cmdAddFD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddFD.Click
        If Me.cmbFD.SelectedIndex < 0 Then Exit Sub
        ' Example: table "Sales", a field with FDDisplayNo 3 and row "5" give "[Sales!C5]".
        AddToFormula("[" & Me.cmbTB.Text & "!" & GetFormulaShowFD(m_strFD(Me.cmbFD.SelectedIndex)) & RTrim(Me.txtRow.Text) & "]")
    End Sub

    Public ReadOnly Property VariableName() As String
        Get
            Return m_strVariable
        End Get
    End Property
    Public ReadOnly Property Formula() As String

        Get
            Return m_strFormula
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        m_strVariable = RTrim(txtVarName.Text)
        m_strFormula = RTrim(Me.txtFormula.Text)
    End Sub
    '检查数字函数
    Public Function txtNumberKeyPress(ByVal txtCheck As TextBox, ByVal checkChar As Char) As Boolean
        ' Returns True to reject a key. Digits and backspace (code 8) pass, except a "0" at
        ' position 0 of non-empty text unless the whole text is selected, and any digit typed
        ' after a lone "0". Any exception also rejects.
        Try
            Dim blnNoNumber As Boolean = False
            If Not Char.IsDigit(checkChar) Then
                If Asc(checkChar) <> 8 Then
                    blnNoNumber = True
                End If
            Else
                If txtCheck.Text.Length >= 1 Then
                    If txtCheck.SelectionStart = 0 Then
                        If checkChar = "0" Then
                            If txtCheck.SelectionLength <> txtCheck.Text.Length Then
                                blnNoNumber = True
                            End If
                        End If
                    Else
                        If RTrim(txtCheck.Text) = "0" And txtCheck.SelectionStart <> 0 Then
                            blnNoNumber = True
                        End If
                    End If
                End If
            End If
            Return blnNoNumber
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Rows.Find needs FieldInf to have a primary key on FDUID; if Find throws, the Catch returns
    ''' "".
    ''' </summary>
    Public Function GetFormulaShowFD(ByVal strFDUID As String) As String
        Dim objDataRowView As DataRowView
        Dim strFD As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim i As Integer
        Try
            GetFormulaShowFD = ""
            Dim dr As DataRow
            dr = dsTPL.Tables("FieldInf").Rows.Find(strFDUID)

            If Not dr Is Nothing Then
                ' Converts the 1-based FDDisplayNo to column letters: 1→A, 26→Z, 27→AA (i=26,
                ' Fix(26/26)-1=0, 26 Mod 26=0), 53→BA. Values of 0 or below, or past two letters
                ' (i≥702), index outside strFD, throw, and yield "".
                i = CInteger(dr("FDDisplayNo"), 0) - 1
                If i > 25 Then
                    GetFormulaShowFD = strFD.Chars(Fix(i / 26) - 1) & strFD.Chars(i Mod 26)
                Else : GetFormulaShowFD = strFD.Chars(i)
                End If

            End If
        Catch ex As Exception
            Return ""
        End Try

    End Function

End Class
