''' <summary>
''' A dialog that lists tables from the project file for the user to tick. On load, the TableInf
''' table is read into a DataSet. Level-1 rows, and then their descendants, are added to the checked
''' list in depth-first order. Clicking OK copies the trimmed names of the checked items into a
''' list, which callers read through GetCosTBList. That list is Nothing until OK has been clicked.
''' </summary>
Public Class frmCosDataPort

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

    End Sub

    Private m_dsCosData As DataSet

    Private m_arrCosTBNames As ArrayList

    Public ReadOnly Property GetCosTBList() As ArrayList
        Get
            Return m_arrCosTBNames
        End Get
    End Property

    Private Sub frmCosDataPort_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim arrTblsList As New ArrayList

        m_dsCosData = New DataSet()

        arrTblsList.Add("TableInf")
        ' The list is filled only when GetTableData returns 0.
        If GetTableData(G_ProjectFileName, m_dsCosData, arrTblsList) = 0 Then
            ShowTable(m_dsCosData.Tables("TableInf"), arrTblsList)
        End If

        If clbSelCosTB.Items.Count <> 0 Then
            clbSelCosTB.SelectedIndex = 0
        End If

        arrTblsList.Clear()
        arrTblsList = Nothing

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim i As Integer
        ' A new list is built on every click, so earlier selections are dropped.
        m_arrCosTBNames = New ArrayList

        If clbSelCosTB.CheckedItems.Count > 0 Then
            For i = 0 To clbSelCosTB.CheckedItems.Count - 1
                m_arrCosTBNames.Add(Trim(CString(clbSelCosTB.CheckedItems(i), "")))
            Next
        End If
    End Sub

    Private Sub ckbSelAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckbSelAll.CheckedChanged
        Dim i As Integer
        If ckbSelAll.Checked Then
            For i = 0 To clbSelCosTB.Items.Count - 1
                clbSelCosTB.SetItemChecked(i, True)
            Next
        Else
            For i = 0 To clbSelCosTB.Items.Count - 1
                clbSelCosTB.SetItemChecked(i, False)
            Next

        End If
    End Sub

    ' 显示表格文件
    Private Sub ShowTable(ByVal dtTBSource As DataTable, ByRef arrTblsList As ArrayList)
        Dim bCurr As Boolean
        Dim dtvTBSource As DataView
        Dim drvItem As DataRowView

        If dtTBSource Is Nothing Then Exit Sub

        dtvTBSource = New DataView(dtTBSource)
        dtvTBSource.Sort = "TBLevel,TBLevelPosition"
        ' Combined with the TBLevel > 0 test below, only level-1 rows start a branch, in level and
        ' position order.
        dtvTBSource.RowFilter = "TBLevel< 2"

        For Each drvItem In dtvTBSource
            If CInteger(drvItem("TBLevel"), 0) > 0 Then
                If CInteger(drvItem("TBType"), 0) > 0 Then
                    ' Only rows with TBType above 0 become items, and they are added unchecked
                    ' because bCurr keeps its default of False.
                    clbSelCosTB.Items.Add(Trim(CStr(drvItem.Row("TBUName"))), bCurr)
                End If

                SetChildData(drvItem, dtTBSource, arrTblsList)

            End If

        Next

    End Sub
    ' 显示子表格文件
    Private Sub SetChildData(ByVal objDataRowView As DataRowView, ByVal dtTBSource As DataTable, ByRef arrTblsList As ArrayList)
        Dim bCurr As Boolean
        Dim drvChildItem As DataRowView
        Dim dtvTBSource As DataView
        Dim UpLevelID As Guid

        If objDataRowView Is Nothing Then Exit Sub

        dtvTBSource = New DataView(dtTBSource)
        dtvTBSource.Sort = "TBLevelPosition"

        UpLevelID = objDataRowView("TBUID")
        ' Children are found by matching their parent's TBUID as text, so each branch lists rows
        ' whose TBUIDUpLevel equals it, ordered by position.
        dtvTBSource.RowFilter = "TBUIDUpLevel='" & UpLevelID.ToString & "'"

        For Each drvChildItem In dtvTBSource
            If CInteger(drvChildItem("TBType"), 0) > 0 Then
                clbSelCosTB.Items.Add(Trim(CStr(drvChildItem.Row("TBUName"))), bCurr)
            End If
            ' Recursion runs even for rows that were not listed, so the descendants of grouping
            ' rows with TBType 0 still appear.
            SetChildData(drvChildItem, dtTBSource, arrTblsList)
        Next

    End Sub

End Class
