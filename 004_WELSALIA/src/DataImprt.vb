' Imports an Excel .xls file into one of the application's tables. The user picks a file, which is
' opened in a hidden Excel instance, then picks a target table. That table's id is looked up in
' the shared TableInf table, any child window already showing it is closed, and the open workbook
' is handed to the import form. Whatever the outcome, the Finally block closes and releases every
' Excel object still held.
Imports System.IO
Imports Excel

Module DataImprt
    '导入xls数据
    Public Function xlsDataImport() As Integer
        '成功返回0，失败返回-1，1表示中止
        '1－选择导入的文件，2－选择表，3－关闭如果已打开的子窗体，4－打开导入窗体
        Dim MyExcel As Excel.Application = Nothing
        Dim MyWb As Workbook = Nothing
        Dim MyWbs As Workbooks = Nothing
        Dim TBSelect As New frmTableSelect(FORM_TBL_SELECT_SINGLE, EVALUATE_MODE_COSTS, 0)
        Dim OFD2 As New OpenFileDialog()
        Dim strFn As String, TBName As String
        Try
            With OFD2
                .RestoreDirectory = True
                .Title = "请选择所要导入的Excel文件"
                .CheckPathExists = True
                .CheckFileExists = True
                .Multiselect = False
                .Filter = "Excel文档(*.xls)|*.xls"
                If .ShowDialog = DialogResult.OK Then
                    strFn = .FileName
                    If File.Exists(strFn) Then
                        '打开
                        MyExcel = New Excel.ApplicationClass()
                        ' Hidden, non-interactive Excel with alerts off, so opening the file
                        ' raises no prompts.
                        MyExcel.DisplayAlerts = False
                        MyExcel.UserControl = False
                        MyExcel.Visible = False
                        MyWbs = MyExcel.Workbooks
                        MyWb = MyWbs.Add
                        ' The blank workbook is closed unsaved and released, and MyWb is cleared,
                        ' so the Finally block only handles the workbook opened next.
                        MyWb.Close(False)
                        NAR(MyWb)
                        MyWb = Nothing
                        MyWb = MyWbs.Open(strFn)
                    End If
                Else
                    Return 1
                End If
                '选择表
                TBSelect.ShowDialog()
                TBName = TBSelect.SelectedTable
                If TBName Is Nothing Then Return 1
                Dim rowsTableInf() As DataRow = G_DataSet.Tables("TableInf").Select("TBUName='" & TBName & "'")
                ' The table must match exactly one TableInf row; zero or several matches abort
                ' with 1.
                If rowsTableInf.Length <> 1 Then Return 1
                '关闭其他子窗体
                Dim frmM As FrmMdiChild = SearchMDIChild(5, rowsTableInf(0)("TBUID"))
                If Not frmM Is Nothing Then
                    ' Pending unsaved row edits in the already open window are discarded before it
                    ' closes.
                    CType(frmM, FrmDataChild).DataTable.RejectChanges()
                    frmM.Close()
                    frmM = Nothing
                End If
                Dim frmImport As New FrmExceltoAccess(TBName, strFn, MyWb)
                ' OK from the import form means success (0); any other result counts as a user
                ' abort (1).
                If frmImport.ShowDialog() = DialogResult.OK Then
                    Return 0
                Else
                    Return 1
                End If
            End With
        Catch euex As Exception
            MsgBox(euex.Message, MsgBoxStyle.Critical, "Error!")
            Return -1
        Finally
            ' Release order is workbook (closed unsaved), then the Workbooks collection, then
            ' Excel itself is quit.
            If Not MyWb Is Nothing Then
                MyWb.Close(False)
                NAR(MyWb)
            End If
            If Not MyWbs Is Nothing Then
                NAR(MyWbs)
            End If
            If Not MyExcel Is Nothing Then
                MyExcel.Quit()
                NAR(MyExcel)
            End If
        End Try
    End Function
End Module
