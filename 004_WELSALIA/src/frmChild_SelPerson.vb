' A dialog for picking people from a checked list. The caller passes whether filler or assessor
' staff are wanted, plus a list of names already chosen and separated by 、. On load, the people
' table is read from SysCommon.dat in the current directory and filtered by APIKind. Each matching
' name is listed, with earlier choices checked. OK rebuilds the 、-separated list from the checked
' items, and GetPersonNames returns it.
Option Strict Off
Option Explicit On 
Imports System.Data.OleDb
Imports System.IO
Public Class frmChild_SelPerson

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private m_blnIsFillerPerson As Boolean
    Private m_strCheckedNames As String

    ''' <summary>
    ''' Until OK is clicked, strPersonNames is the value GetPersonNames returns, so closing without
    ''' OK hands back the names passed in.
    ''' </summary>
    Public Sub New(ByVal blnAPIKind As Boolean, ByVal strPersonNames As String)
        MyBase.New()
        m_blnIsFillerPerson = blnAPIKind
        m_strCheckedNames = strPersonNames
        InitializeComponent()
    End Sub

    Public ReadOnly Property GetPersonNames() As String
        Get
            Return m_strCheckedNames
        End Get
    End Property

    Private Sub frmChild_SelPerson_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetPersons()

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        m_strCheckedNames = ""
        Dim objItem1 As Object
        For Each objItem1 In Me.clbPersonList.CheckedItems
            ' Each checked name is trimmed and followed by 、, and the trailing separator is
            ' removed below, e.g. A and B give "A、B"; none checked gives an empty string.
            m_strCheckedNames = m_strCheckedNames & Trim(CStr(objItem1)) & "、"
        Next
        If m_strCheckedNames <> "" Then
            m_strCheckedNames = m_strCheckedNames.Remove(Len(m_strCheckedNames) - 1, 1)
        End If
    End Sub

    Private Sub GetPersons()
        If File.Exists(System.Environment.CurrentDirectory & "\SysCommon.dat") Then
            Dim list_TableNames As New ArrayList
            list_TableNames.Add("PER_ALLPersonalInf")
            Dim ds_Person As New DataSet
            ' Only a return of 0 is treated as success; any other result leaves the list empty,
            ' which disables OK further down.
            If GetTableData(System.Environment.CurrentDirectory & "\SysCommon.dat", ds_Person, list_TableNames) = 0 Then
                Dim dv_Person As New DataView(ds_Person.Tables("PER_ALLPersonalInf"))
                If m_blnIsFillerPerson = True Then
                    Me.Text = Me.Text & "填表人员"
                    ' Kinds 3 and 7 appear in both filters, so such a person is listed in either
                    ' mode.
                    dv_Person.RowFilter = "APIKind=" & CStr(2) & " or APIKind=" & CStr(3) & " or APIKind=" & CStr(6) & " or APIKind=" & CStr(7)
                Else
                    Me.Text = Me.Text & "评估人员"
                    dv_Person.RowFilter = "APIKind=" & CStr(1) & " or APIKind=" & CStr(3) & " or APIKind=" & CStr(5) & " or APIKind=" & CStr(7)
                End If
                If dv_Person.Count <> 0 Then
                    Dim drv As DataRowView
                    For Each drv In dv_Person
                        Dim ckState As CheckState = CheckState.Unchecked
                        ' Names from the incoming list are compared exactly as given, while the
                        ' row's name is trimmed first.
                        For Each name1 As String In m_strCheckedNames.Split("、"c)
                            If name1 = Trim(CStr(drv.Row("APIName"))) Then
                                ckState = CheckState.Checked
                                Exit For
                            End If
                        Next
                        ' The untrimmed APIName is added, and OK trims it again when the result is
                        ' built.
                        clbPersonList.Items.Add(drv.Row("APIName"), ckState)
                    Next
                End If
                dv_Person.Dispose()
                dv_Person = Nothing
            End If
            list_TableNames.Clear()
            list_TableNames = Nothing
            ds_Person.Dispose()
            ds_Person = Nothing
        End If
        ' With nothing listed (file missing, read failure or no matching rows), OK is disabled, so
        ' the passed-in names stay as the result.
        If clbPersonList.Items.Count = 0 Then
            btnOk.Enabled = False
        End If
    End Sub
    
End Class
