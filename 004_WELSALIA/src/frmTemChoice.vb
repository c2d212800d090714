' Lists the template names tied to the current template and lets the user pick from them. The load
' handler reads the TEM_TemManager table from SysCommon.dat in the working directory and fills
' lbTem. cmbOK is enabled only while an item is selected. Clicking it stores the selected items,
' which callers read through strTemName.
Imports System.Data.DataRowView
Imports System.Data.DataView
Imports System.Data.DataRowCollection
Imports System.Data.DataTable
Imports System.Data.DataRow
Imports System.text.RegularExpressions

Partial Public Class frmTemChoice
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmTemChoice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tblInf As New DataTable
        Dim DR As DataRowView
        Dim DV As DataView
        Dim i As Integer = 0
        Dim newObj() As Object
        ' The key comes from the first row of the shared TemplateInf table, so that table must
        ' hold at least one row before the form loads.
        Dim guidTEUID As Guid = CType(G_DataSet.Tables("TemplateInf").Rows(0)("TEUID"), System.Guid)
        ' The list is filled only when GetOneTableData returns 0; any other result leaves lbTem
        ' empty.
        If GetOneTableData(Environment.CurrentDirectory & "\SysCommon.dat", tblInf, "TEM_TemManager") = 0 Then
            DV = New DataView(tblInf)
            Dim DataStr As String = "PRJTEMNoID='" & guidTEUID.ToString & "'"
            ' Keeps only rows whose PRJTEMNoID equals the GUID's string form.
            DV.RowFilter = DataStr
            If DV.Count <> 0 Then
                For Each DR In DV
                    ' The array grows by one slot per row, and Preserve keeps the names already
                    ' stored; three matching rows end at indices 0 to 2.
                    ReDim Preserve newObj(i)
                    newObj(i) = RTrim(CStr(DR("TEMName")))
                    i = i + 1
                Next
                lbTem.Items.AddRange(newObj)
            End If
        End If
    End Sub

    Dim strTemCLT As ListBox.SelectedObjectCollection
    Private Sub lbTem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbTem.SelectedIndexChanged
        If Not lbTem.SelectedItem Is Nothing Then
            cmbOK.Enabled = True
        Else
            cmbOK.Enabled = False
        End If
    End Sub

    Public ReadOnly Property strTemName() As ListBox.SelectedObjectCollection
        Get
            Return strTemCLT
        End Get
    End Property

    Private Sub cmbOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOK.Click
        ' The selection is stored only here, so strTemName stays Nothing unless OK was clicked.
        strTemCLT = lbTem.SelectedItems
    End Sub
End Class
