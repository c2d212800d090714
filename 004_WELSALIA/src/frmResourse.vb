' Hosts the resource panel as an MDI child. On load it reconciles the project-template list kept
' in SysCommon.dat with the *.tpl files in the template folder, saves the list back, and then adds
' the manager buttons to the panel. Clicking a button asks the parent frmMain to open the child
' form matching the button's number. The numbers 9 and 10 passed to AddButton must therefore match
' the values tested in the click handler.
Option Strict Off
Option Explicit On 
Public Class frmResourse
    Inherits FrmMdiChild
    ''' <summary>
    ''' Project-template list that is loaded from and saved back to SysCommon.dat. Rows are keyed by
    ''' PRJTEMID, and PRJTEMTemName is the name taken from the template file.
    ''' </summary>
    Dim dtPrjTem As New DataTable
    Private Sub frmResourse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 一般知识：局部变量声明
        Dim isExist As Boolean
        Dim id() As Guid
        Dim guidPrjTem As Guid
        Dim i As Integer
        Dim j As Integer
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        ' Reconciliation runs only when the PRJ_TemInf read returns 0. The save below runs either
        ' way, with whatever dtPrjTem then holds.
        If basDBInOut.GetOneTableData(System.IO.Directory.GetCurrentDirectory() & "\SysCommon.dat", dtPrjTem, "PRJ_TemInf") = 0 Then
            Dim strFilter As String
            Dim drTem As DataRow
            Dim dtTem As DataTable
            Dim arrPath As String() = System.IO.Directory.GetFiles(G_RegInfo.strTemplatePath, "*.tpl")
            For i = 0 To arrPath.Length - 1
                dtTem = New DataTable
                If basDBInOut.GetOneTableData(arrPath(i), dtTem, "TemplateInf") = 0 Then
                    ' id grows to one slot per file position. A slot is filled only for files
                    ' whose TemplateInf read returns 0, using the TEUID of that table's first row.
                    ReDim Preserve id(i)
                    id(i) = dtTem.Rows(0)("TEUID")
                    If dtPrjTem.Rows.Count = 0 Then
                        drTem = dtPrjTem.NewRow
                        ' Strips the folder, the separator and the four-character ".tpl" suffix:
                        ' folder "C:\T" (length 4) and file "C:\T\abc.tpl" (length 12) give
                        ' Substring(5, 3) = "abc".
                        drTem.Item("PRJTEMTemName") = arrPath(i).Substring(G_RegInfo.strTemplatePath.Length + 1, arrPath(i).Length - G_RegInfo.strTemplatePath.Length - 5)
                        drTem.Item("PRJTEMID") = id(i)
                        dtPrjTem.Rows.Add(drTem)
                    Else
                        ' A template ID that is already listed is not added again, so duplicate
                        ' IDs across files yield one row.
                        strFilter = "PRJTEMID='" & id(i).ToString & "'"
                        If dtPrjTem.Select(strFilter).Length = 0 Then
                            drTem = dtPrjTem.NewRow
                            drTem.Item("PRJTEMTemName") = arrPath(i).Substring(G_RegInfo.strTemplatePath.Length + 1, arrPath(i).Length - G_RegInfo.strTemplatePath.Length - 5)
                            drTem.Item("PRJTEMID") = id(i)
                            dtPrjTem.Rows.Add(drTem)
                        End If
                    End If
                End If
            Next
            ' Sizes id to exactly one slot per file, so the loop below can index every file
            ' position.
            ReDim Preserve id(arrPath.Length - 1)
            If dtPrjTem.Rows.Count <> 0 Then
                For j = 0 To dtPrjTem.Rows.Count - 1
                    isExist = False
                    For i = 0 To arrPath.Length - 1
                        guidPrjTem = dtPrjTem.Rows(j).Item("PRJTEMID")
                        ' A row is kept when its ID string, with trailing spaces trimmed, equals
                        ' some file's ID. Otherwise it is deleted, which drops templates whose
                        ' files no longer exist.
                        If RTrim(guidPrjTem.ToString()) = RTrim(id(i).ToString()) Then
                            isExist = True
                            Exit For
                        End If
                    Next
                    If Not isExist Then
                        dtPrjTem.Rows(j).Delete()
                    End If
                Next
            End If
        End If
        basDBInOut.SavePrj(System.IO.Directory.GetCurrentDirectory() & "\SysCommon.dat", dtPrjTem)

        ' The attachment manager (9) is offered only while a project file is open; the document
        ' manager (10) is added every time.
        If G_ProjectFileName <> "" Then
            UserCtlshotResource.AddButton("附件管理器", 9)
        End If

        UserCtlshotResource.AddButton("文档管理器", 10)
    End Sub
    Private Sub UserCtlshot1_Button_Click(ByVal intClick As Integer) Handles UserCtlshotResource.Button_Click
        ' 一般知识：局部变量声明
        Dim frmMainTemp As frmMain
        frmMainTemp = Me.MdiParent
        UserCtlshotResource.SetActiveLab(intClick)

        ' The open-project condition is checked again at click time, so button 9 does nothing once
        ' no project is open.
        If intClick = 9 And G_ProjectFileName <> "" Then
            frmMainTemp.CreateChildForm(9, Nothing, 0, 0, 0, False, False, True)
        ElseIf intClick = 10 Then
            frmMainTemp.CreateChildForm(10, Nothing, 0, 0, 0, False, False, True)
        End If

    End Sub

    Private Sub frmResourse_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        UserCtlshotResource.ReSetActiveLab()
    End Sub

    Private Sub cmdResource_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdResource.Click
        If UserCtlshotResource.Visible Then
            UserCtlshotResource.Hide()
        Else
            UserCtlshotResource.Show()
        End If
    End Sub

    Private Sub frmResourse_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim p As Point
        p.X = e.X
        p.Y = e.Y
        If e.Button = MouseButtons.Right Then
            ' The menu opens at the click point. The link text is then set to offer hiding or
            ' showing the resource-selection panel, opposite to its current visibility.
            Me.C1ContextMenu.ShowContextMenu(Me, p)
            If UserCtlshotResource.Visible Then
                C1CommandLink2.Text = "隐藏""资源选择"""
            Else
                C1CommandLink2.Text = "显示""资源选择"""
            End If
        End If
    End Sub
End Class
