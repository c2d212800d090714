''' <summary>
''' 添加/编辑对话框: one text box per field of [设备价格信息] in table column order (行业ID … 入库时间),
''' the key 编号 aside. frmMain sets Text, fills AllData for an edit and reads it back after OK.
''' </summary>
Public Class Frmnew
    Inherits System.Windows.Forms.Form

    Private m_txtFields(13) As TextBox
    Private m_aryOld(13) As String

    Public Sub New()
        MyBase.New()
        Dim strNames() As String = {strIndtryID, strCtgryID, strPrductNm, strSpecType, strPrmt, strPrice, strRemark, _
                                    strFactory, strAddress, strPostNo, strTel, strFax, strContactor, strData}
        '字段长度与 AddBasicTables 一致，0 = 不限
        Dim iLens() As Integer = {8, 8, 128, 64, 255, 0, 255, 128, 128, 6, 32, 32, 16, 4}
        Dim i As Integer
        For i = 0 To 13
            Dim lab As New Label
            lab.Text = strNames(i)
            lab.SetBounds(12, 15 + i * 28, 70, 20)
            m_txtFields(i) = New TextBox
            m_txtFields(i).SetBounds(90, 12 + i * 28, 300, 21)
            If iLens(i) > 0 Then m_txtFields(i).MaxLength = iLens(i)
            m_aryOld(i) = ""
            Me.Controls.Add(lab)
            Me.Controls.Add(m_txtFields(i))
        Next
        Dim btnOK As New Button
        btnOK.Text = "确定"
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(220, 410, 80, 24)
        Dim btnCancel As New Button
        btnCancel.Text = "取消"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(310, 410, 80, 24)
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(404, 446)
    End Sub

    ''' <summary>
    ''' The 14 field texts. Setting it also keeps them as the originals IsTextChanged compares with.
    ''' </summary>
    Public Property AllData() As String()
        Get
            Dim aryData(13) As String
            Dim i As Integer
            For i = 0 To 13
                aryData(i) = m_txtFields(i).Text
            Next
            Return aryData
        End Get
        Set(ByVal Value As String())
            Dim i As Integer
            For i = 0 To 13
                m_aryOld(i) = CString(Value(i), "")
                m_txtFields(i).Text = m_aryOld(i)
            Next
        End Set
    End Property

    Public ReadOnly Property IsTextChanged() As Boolean
        Get
            Dim i As Integer
            For i = 0 To 13
                If m_txtFields(i).Text <> m_aryOld(i) Then Return True
            Next
            Return False
        End Get
    End Property

End Class
