''' <summary>The template the build ships (bin/Template/新会计制度.tpl), opened and changed in the window.</summary>
Public Class ShippedTemplateTests
    Implements IDisposable

    Private ReadOnly d As New Designer

    <Fact>
    Public Sub DeletedTableLeavesNoneOfItsFieldsInTheSavedFile()
        ' Climbs from the test binaries' folder to the one holding All.slnx, which is where
        ' bin/Template lives.
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(dir, "All.slnx"))
            dir = IO.Path.GetDirectoryName(dir)
        Loop
        Dim tpl As String = d.Folder & "\新会计制度.tpl"
        ' The copy goes into the Designer's folder, so the shipped file itself is never changed.
        IO.File.Copy(IO.Path.Combine(dir, "bin", "Template", "新会计制度.tpl"), tpl)
        ' Registered before the open command runs, so the picker is answered as soon as it shows.
        d.Answer(Of frmOpenTPL)(Sub(f)
                                    f.lstTPL.SelectedItem = "新会计制度"
                                    f.btnOk.PerformClick()
                                End Sub)
        d.Run("cmdFileOpen_Click")
        ' The id is read before the delete so that FieldInf can be checked for it afterwards.
        Dim id As Guid = CType(d.Table("表6")("TBUID"), Guid)
        ' SelectTable takes a grid row, which is one past the zero-based list index.
        d.SelectTable(d.TableNames().IndexOf("表6") + 1)
        d.Run("cmdDelTbl_Click")
        d.Run("cmdFileSave_Click")

        ' The window deletes only the TableInf row; the file's foreign key takes the table's fields with it.
        Dim plain As String = tpl & ".mdb"
        Dim fields As New DataTable
        Assert.Equal(0, New clsFileCrypto().DecryptFile(tpl, plain))
        Assert.Equal(0, New clsAccessDB(plain).GetData("SELECT * FROM FieldInf", fields, True))
        Assert.DoesNotContain(id, fields.Rows.Cast(Of DataRow)().Select(Function(r) r("TBUID")))
        Assert.Empty(d.Boxes)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.Dispose()
    End Sub
End Class
