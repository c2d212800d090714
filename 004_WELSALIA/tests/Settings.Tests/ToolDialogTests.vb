''' <summary>
''' The dialogs of 调整恢复 (behind the licence check), 收益法表结构编辑 and 系统信息导入导出 (both
''' hidden by the code) open on a project and show its data, as their handlers show them.
''' </summary>
Public Class ToolDialogTests
    Inherits ProjectFixture

    <Fact>
    Public Sub UndoAdjustmentsRefusesInTheDemoAndBehindTheCheckListsNoAdjustmentsOfANewProject()
        Main.mnuRestoreAdj.PerformClick()
        Assert.Equal(New String() {MSG_DEMO_VERSION}, Boxes.ToArray())

        Using dlg As New frmReArrange
            dlg.Show()
            Application.DoEvents()
            Assert.Equal(1, dlg.C1FlexTable.Rows.Count)
        End Using
        Assert.Single(Boxes)
    End Sub

    <Fact>
    Public Sub IncomeTableStructureEditShowsTheIncomeTables()
        Using dlg As New frmReceiptsEdit
            dlg.Show()
            Application.DoEvents()
            Dim names As String() = Enumerable.Range(0, dlg.cfgTableName.Rows.Count).Select(Function(r) CStr(dlg.cfgTableName(r, 2))).ToArray()
            Assert.Contains(CStr(G_DataSet.Tables("Receipts_Inf").Rows(0)("RSName")).Trim(), names.Select(Function(n) If(n, "").Trim()))
        End Using
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub SystemInformationImportExportListsTheTemplates()
        Using dlg As New frmSysInExport
            dlg.Show()
            Application.DoEvents()
            Assert.Equal(New Object() {"新会计制度"}, dlg.lstTemplateSel.Items.Cast(Of Object)().ToArray())
            Assert.Equal(0, dlg.lstTemplateSel.SelectedIndex)
        End Using
        Assert.Empty(Boxes)
    End Sub
End Class
