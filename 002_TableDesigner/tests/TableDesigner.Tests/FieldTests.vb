''' <summary>Field jobs on the structure tab.</summary>
Public Class FieldTests
    Implements IDisposable

    Private ReadOnly d As New Designer

    ''' <summary>
    ''' Reads the field names from column 2 of the field grid, starting at row 1 and stopping at the
    ''' first empty cell.
    ''' </summary>
    Private Function FieldNames() As List(Of String)
        Dim names As New List(Of String)
        For r As Integer = 1 To d.Main.c1fgFldView.Rows.Count - 1
            Dim s As String = CString(d.Main.c1fgFldView(r, 2), "")
            If s = "" Then Exit For
            names.Add(s)
        Next
        Return names
    End Function

    ''' <summary>
    ''' The field grid gets the focus so the field commands act on it and on the selected row.
    ''' </summary>
    Private Sub SelectField(ByVal row As Integer)
        d.Main.c1fgFldView.Focus()
        d.Main.c1fgFldView.Select(row, 2)
    End Sub

    <Fact>
    Public Sub InsertedFieldPushesTheLaterFieldsDown()
        d.NewTemplate("T1")
        d.SelectTable(1)
        SelectField(2)
        Dim stayedOpen As Boolean
        ' The first name already exists in the table, so OK is refused: the dialog stays open with
        ' DialogResult None and one message box is noted. The second name, 新字段, is then accepted.
        d.Answer(Of frmFDInfo)(Sub(f)
                                   f.txtFD_Name.Text = "账面价值"
                                   f.btnOK.PerformClick()
                                   stayedOpen = f.DialogResult = DialogResult.None
                                   f.txtFD_Name.Text = "新字段"
                                   f.btnOK.PerformClick()
                               End Sub)
        ' MenuClick matches both the menu and its item by the start of their text.
        d.MenuClick("字段", "插入字段")

        Assert.Equal({"项目", "新字段", "账面价值", "调整后账面值", "评估价值", "增值额", "增值率%"}, FieldNames())
        ' FDDisplayNo in FieldInf is renumbered 1 to 7 to follow the grid order, with the new
        ' field taking 2.
        Assert.Equal(Enumerable.Range(1, 7), FieldNames().Select(Function(n) CInt(m_dataSet.Tables("FieldInf").Select("FDName='" & n & "' AND TBUID='" & CString(d.Main.c1fgTblView(1, 1), "") & "'").Single()("FDDisplayNo"))))
        Assert.True(stayedOpen)
        Assert.Equal({"该字段名称已经存在！"}, d.Boxes)
    End Sub

    <Fact>
    Public Sub DeletedFieldsCloseTheGapInTheNumbering()
        d.NewTemplate("T1")
        d.SelectTable(1)
        ' Rows 2 and 3 (账面价值 and 调整后账面值) are selected as one range and deleted together.
        d.Main.c1fgFldView.Select(2, 2, 3, 2)
        d.Run("cmdDelFld_Click")

        Assert.Equal({"项目", "评估价值", "增值额", "增值率%"}, FieldNames())
        ' The fields left behind are renumbered 1 to 4, so no gap stays at 2 and 3.
        Assert.Equal({1, 2, 3, 4}, FieldNames().Select(Function(n) CInt(m_dataSet.Tables("FieldInf").Select("FDName='" & n & "' AND TBUID='" & CString(d.Main.c1fgTblView(1, 1), "") & "'").Single()("FDDisplayNo"))))
    End Sub

    <Fact>
    Public Sub InGridEditRenamesAField()
        d.NewTemplate("T1")
        d.SelectTable(1)
        SelectField(2)
        ' The new name is written straight into the cell, and AfterEdit is then run as an ended
        ' in-place edit would run it, so the rename reaches FieldInf.
        d.Main.c1fgFldView(2, 2) = "原值"
        d.Run("c1fgFldView_AfterEdit", d.Main.c1fgFldView, New C1.Win.C1FlexGrid.RowColEventArgs(2, 2))

        Assert.Equal("原值", FieldNames()(1))
        Assert.Single(m_dataSet.Tables("FieldInf").Select("FDName='原值'"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.Dispose()
    End Sub
End Class
