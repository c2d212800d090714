''' <summary>Edit jobs: undo, copy and paste, find and replace.</summary>
Public Class EditTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own Designer with its own window and template folder, torn down in
    ''' Dispose.
    ''' </summary>
    Private ReadOnly d As New Designer

    ''' <summary>
    ''' Every test starts from template "T1" with table "A" inserted at table-grid row 3, giving the
    ''' tables 表1, 表2, A.
    ''' </summary>
    Public Sub New()
        d.NewTemplate("T1")
        d.InsertTable(3, "A")
    End Sub

    <Fact>
    Public Sub UndoTakesBackTheLastStep()
        d.InsertTable(4, "B")
        ' Undo takes back only the second insert, both from the grid and from TableInf, and leaves
        ' "A" in place.
        d.Run("cmdUndo_Click")

        Assert.Equal({"表1", "表2", "A"}, d.TableNames())
        Assert.Empty(m_dataSet.Tables("TableInf").Select("TBUName='B'"))
    End Sub

    <Fact>
    Public Sub CopiedTableIsPastedUnderANewName()
        d.Main.ActiveControl = d.Main.c1fgTblView
        d.SelectTable(2)
        d.Run("cmdCopy_Click")
        d.SelectTable(4)
        d.Run("cmdPaste_Click")

        ' The pasted copy of 表2 goes in at row 4, after A. It takes the name 表21, the copied name
        ' with "1" appended, because 表2 is taken.
        Assert.Equal({"表1", "表2", "A", "表21"}, d.TableNames())
        Assert.Single(m_dataSet.Tables("TableInf").Select("TBUName='表21'"))
    End Sub

    <Fact>
    Public Sub ReplaceAllRenamesTheTables()
        d.Main.ActiveControl = d.Main.c1fgTblView
        d.SelectTable(1)
        d.Answer(Of frmFind)(Sub(f)
                                 ' Every 表 in every table name is replaced, and "A", which has
                                 ' none, stays as it is.
                                 f.txtFind.Text = "表"
                                 f.txtReplace.Text = "Sheet"
                                 f.cmdReplaceAll.PerformClick()
                                 f.cmdClose.PerformClick()
                             End Sub)
        d.Run("cmdReplace_Click")

        Assert.Equal({"Sheet1", "Sheet2", "A"}, d.TableNames())
        Assert.Single(m_dataSet.Tables("TableInf").Select("TBUName='Sheet2'"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.Dispose()
    End Sub
End Class
