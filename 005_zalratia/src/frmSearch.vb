''' <summary>
''' 查询对话框: two conditions (field, text contained in it), joined with AND. ExecSQLCMD hands back the
''' condition that frmMain puts after WHERE, or "" when no text was typed.
''' </summary>
Public Class frmSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 0 and index 1 of the two arrays belong together: one field combo and the text box
    ''' searched in that field.
    ''' </summary>
    Private m_cmbField(1) As ComboBox
    Private m_txtValue(1) As TextBox
    ''' <summary>
    ''' Starts empty, so a dialog closed with Cancel or without pressing 查询 hands back "" from
    ''' ExecSQLCMD.
    ''' </summary>
    Private m_strSQL As String = ""

    Public Sub New()
        MyBase.New()
        Dim strNames() As String = {strIndtryID, strCtgryID, strPrductNm, strSpecType, strPrmt, strPrice, strRemark, _
                                    strFactory, strAddress, strPostNo, strTel, strFax, strContactor, strData}
        Dim i As Integer
        For i = 0 To 1
            Dim lab As New Label
            lab.Text = "条件" & (i + 1) & "："
            lab.SetBounds(12, 17 + i * 32, 50, 20)
            m_cmbField(i) = New ComboBox
            m_cmbField(i).DropDownStyle = ComboBoxStyle.DropDownList
            m_cmbField(i).Items.AddRange(strNames)
            ' Row 1 starts on strPrductNm and row 2 on strSpecType, so each combo holds a valid
            ' name from the fixed list before the user picks one.
            m_cmbField(i).SelectedIndex = 2 + i
            m_cmbField(i).SetBounds(65, 14 + i * 32, 100, 21)
            m_txtValue(i) = New TextBox
            m_txtValue(i).SetBounds(175, 14 + i * 32, 200, 21)
            Me.Controls.Add(lab)
            Me.Controls.Add(m_cmbField(i))
            Me.Controls.Add(m_txtValue(i))
        Next
        Dim btnOK As New Button
        btnOK.Text = "查询"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(205, 84, 80, 24)
        ' The handler builds the condition while the click is handled, before the modal dialog
        ' returns OK, so the caller reads a finished string.
        AddHandler btnOK.Click, AddressOf btnOK_Click
        Dim btnCancel As New Button
        btnCancel.Text = "取消"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(295, 84, 80, 24)
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Text = "查询"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(390, 120)
    End Sub

    ''' <summary>
    ''' The condition after WHERE, e.g. [产品名称] LIKE '%泵%' AND [生产厂家] LIKE '%上海%'.
    ''' </summary>
    Public ReadOnly Property ExecSQLCMD() As String
        Get
            Return m_strSQL
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer
        ' Reset on each click, so a second query from the same dialog does not append to the first
        ' one.
        m_strSQL = ""
        For i = 0 To 1
            ' A blank box drops its row. For example, with only row 2 filled with 泵, the result is
            ' one condition, [field] LIKE '%泵%', with no leading AND.
            If m_txtValue(i).Text <> "" Then
                If m_strSQL <> "" Then m_strSQL = m_strSQL & " AND "
                '字段名来自固定列表；文本中的单引号成对写出
                m_strSQL = m_strSQL & "[" & m_cmbField(i).Text & "] LIKE '%" & Replace(m_txtValue(i).Text, "'", "''") & "%'"
            End If
        Next
    End Sub

End Class
