''' <summary>The cell formulas of the cost tables (basCalculate.CaculateFormula over ExpressionParser).</summary>
Public Class CalculationTests
    Inherits ProjectFixture

    ''' <summary>表2's 资产总计 账面价值: =[账面价值!货币资金]+[账面价值!固定资产], as stored in the project.</summary>
    Private Function TotalFormula(ByRef tbuid As Guid) As String
        ' Looks up 表2's TBUID in TableInf, then finds the FDUID of its 账面价值 field and the ROUID of
        ' its row 3, and returns the REFormula of the RelationInf row that matches both.
        ' Select(...)(0) throws if any lookup finds no row. Because tbuid is ByRef, callers also
        ' get the table's id.
        Dim t2 As DataRow = G_DataSet.Tables("TableInf").Select("TBUName='表2'")(0)
        tbuid = CType(t2("TBUID"), Guid)
        ' Guid columns are compared to their quoted string form inside the Select filter, so each
        ' id is written between single quotes.
        Dim fd As Object = G_DataSet.Tables("FieldInf").Select("TBUID='" & tbuid.ToString & "' AND FDName='账面价值'")(0)("FDUID")
        Dim ro As Object = G_DataSet.Tables("RowInf").Select("TBUID='" & tbuid.ToString & "' AND RORowNo=3")(0)("ROUID")
        Return CStr(G_DataSet.Tables("RelationInf").Select("FDUID='" & fd.ToString & "' AND ROUID='" & ro.ToString & "'")(0)("REFormula"))
    End Function

    <Fact>
    Public Sub FormulaAddsTheCellsItNames()
        Dim t2 As DataTable = G_DataSet.Tables("表2")
        t2.Select("COSRowNo=1")(0)("账面价值") = 300
        t2.Select("COSRowNo=2")(0)("账面价值") = 1000
        Dim tbuid As Guid

        ' Rows 1 and 2 hold 300 and 1000, so the total formula evaluated for row 3 of 表2 gives 300
        ' + 1000 = 1300.
        Assert.Equal(1300.0, CDbl(CaculateFormula(TotalFormula(tbuid), tbuid, 3, G_DataSet)))
    End Sub

    ''' <summary>The first cell of 表2's total formula ([账面价值!货币资金]) and its field without a row ([账面价值]).</summary>
    Private Function CellAndField(ByRef tbuid As Guid) As String()
        ' Substring(1) drops the leading "=", and the first piece before "+" is the first
        ' bracketed cell. The returned pair is that cell and its part before "!" closed again with
        ' "]", which is a field reference with no row.
        Dim cell As String = TotalFormula(tbuid).Substring(1).Split("+"c)(0)
        Return {cell, cell.Split("!"c)(0) & "]"}
    End Function

    <Fact>
    Public Sub FieldWithoutARowCountsAsNothingWhereNoRowIsCurrent()
        G_DataSet.Tables("表2").Select("COSRowNo=1")(0)("账面价值") = 300
        Dim tbuid As Guid
        ' refs(0) is the fixed cell and refs(1) the bare field. The formula below puts the bare
        ' field first and is evaluated at row 0, where the field adds nothing, so only the cell's
        ' 300 remains.
        Dim refs As String() = CellAndField(tbuid)

        ' Row 0, as GatherCaculate calculates a formula of a fixed row.
        Assert.Equal(300.0, CDbl(CaculateFormula("=" & refs(1) & "+" & refs(0), tbuid, 0, G_DataSet)))
    End Sub

    <Fact>
    Public Sub FieldWithoutARowAfterAFixedCellIsReadFromTheCurrentRow()
        Dim t2 As DataTable = G_DataSet.Tables("表2")
        t2.Select("COSRowNo=1")(0)("账面价值") = 300
        t2.Select("COSRowNo=2")(0)("账面价值") = 1000
        Dim tbuid As Guid
        Dim refs As String() = CellAndField(tbuid)

        ' Here the fixed cell comes first and the bare field is read from row 2: 300 from row 1's
        ' cell plus row 2's 1000 gives 1300.
        Assert.Equal(1300.0, CDbl(CaculateFormula("=" & refs(0) & "+" & refs(1), tbuid, 2, G_DataSet)))
    End Sub

    <Fact>
    Public Sub ChangedCellRecomputesTheFormulaOfAnIntegerField()
        Dim tbuid As Guid
        ' Called only to fill tbuid through its ByRef parameter; the formula text is not needed.
        TotalFormula(tbuid)
        Dim fd As DataRow = G_DataSet.Tables("FieldInf").Select("TBUID='" & tbuid.ToString & "' AND FDName='账面价值'")(0)
        ' The field is switched to the integer type before the values are set, so the
        ' recalculation is tested on an integer field.
        fd("FDType") = DB_FDTYPE_INT
        Dim t2 As DataTable = G_DataSet.Tables("表2")
        t2.Select("COSRowNo=1")(0)("账面价值") = 300
        t2.Select("COSRowNo=2")(0)("账面价值") = 1000

        ' CheckCellData is given the changed field, row 1, the table id and an empty Collection.
        ' The test expects it to rewrite row 3's total to 300 + 1000.
        CheckCellData(CType(fd("FDUID"), Guid), 1, tbuid, New Collection, G_DataSet)
        Assert.Equal(1300.0, CDbl(t2.Select("COSRowNo=3")(0)("账面价值")))
    End Sub

    ''' <summary>A column formula (type 3) gathered after a formula of row 2: the rows it changed have their dependents recomputed, row 2 not.</summary>
    <Fact>
    Public Sub ColumnFormulaRecomputesTheDependentsOfTheRowsItChanged()
        Dim tbuid As Guid
        TotalFormula(tbuid)
        ' Maps a field name of 表2 to its FDUID in FieldInf.
        Dim fd As Func(Of String, Object) = Function(name) G_DataSet.Tables("FieldInf").Select("TBUID='" & tbuid.ToString & "' AND FDName='" & name & "'")(0)("FDUID")
        Dim ro2 As Object = G_DataSet.Tables("RowInf").Select("TBUID='" & tbuid.ToString & "' AND RORowNo=2")(0)("ROUID")
        Dim t2 As DataTable = G_DataSet.Tables("表2")
        Dim r1 As DataRow = t2.Select("COSRowNo=1")(0)
        Dim r2 As DataRow = t2.Select("COSRowNo=2")(0)
        ' Row 1 leaves 评估价值 and 增值额 empty so that formulas can fill them. Row 2 has both filled,
        ' so its 增值额 of 7 must survive.
        r1("账面价值") = 100 : r1("调整后账面值") = 40 : r1("评估价值") = DBNull.Value : r1("增值额") = DBNull.Value
        r2("账面价值") = 500 : r2("调整后账面值") = 30 : r2("评估价值") = 80 : r2("增值额") = 7
        ' First in the list: row 2's 增值额 (=评估价值-调整后账面值), kept as it stands, as it is not empty.
        Dim reRow2 As DataRow = G_DataSet.Tables("RelationInf").Select("FDUID='" & fd("增值额").ToString & "' AND ROUID='" & ro2.ToString & "'")(0)
        reRow2("RECalcNull") = 1
        ' Then 评估价值 = 账面价值 as a column formula, filling the empty cells (row 1, not row 2).
        Dim reColumn As DataRow = G_DataSet.Tables("RelationInf").NewRow()
        reColumn("REUID") = Guid.NewGuid() : reColumn("TBUID") = tbuid : reColumn("FDUID") = fd("评估价值")
        ' The column formula names the field only by its FDUID in brackets, with no row part.
        ' REFormulaType 3 marks it as a column formula.
        reColumn("REFormula") = "=[" & fd("账面价值").ToString & "]" : reColumn("REFormulaType") = 3 : reColumn("RECalcNull") = 1
        G_DataSet.Tables("RelationInf").Rows.Add(reColumn)

        Dim coll As New Collection
        coll.Add(reRow2("REUID"))
        coll.Add(reColumn("REUID"))
        ' The Collection order matters: row 2's formula is listed before the column formula that
        ' changes other rows.
        GatherCaculate(coll, G_DataSet, True, False)

        ' Row 1's 评估价值 takes 账面价值 100, and its 增值额 is recomputed as 100 − 40 = 60. Row 2's 增值额
        ' stays 7 rather than 80 − 30 = 50.
        Assert.Equal(Of Object)(100.0, r1("评估价值"))
        Assert.Equal(Of Object)(60.0, r1("增值额"))
        Assert.Equal(Of Object)(7.0, r2("增值额"))
    End Sub

    <Fact>
    Public Sub BrokenFormulasGiveNothing()
        Dim tbuid As Guid
        Dim f As String = TotalFormula(tbuid)
        ' Replaces everything before the first "!" with a new Guid, so the reference names no
        ' field of the table.
        Dim unknownField As String = "=[" & Guid.NewGuid().ToString() & "!" & f.Split("!"c)(1)

        ' The three inputs are an unknown field, a formula ending in a trailing "+", and plain
        ' text without "=". Each is expected to give Nothing rather than throw.
        Assert.Null(CaculateFormula(unknownField, tbuid, 3, G_DataSet))
        Assert.Null(CaculateFormula(f & "+", tbuid, 3, G_DataSet))
        Assert.Null(CaculateFormula("资产总计", tbuid, 3, G_DataSet))
    End Sub
End Class
