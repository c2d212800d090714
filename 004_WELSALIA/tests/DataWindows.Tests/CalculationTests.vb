''' <summary>The cell formulas of the cost tables (basCalculate.CaculateFormula over ExpressionParser).</summary>
Public Class CalculationTests
    Inherits ProjectFixture

    ''' <summary>表2's 资产总计 账面价值: =[账面价值!货币资金]+[账面价值!固定资产], as stored in the project.</summary>
    Private Function TotalFormula(ByRef tbuid As Guid) As String
        Dim t2 As DataRow = G_DataSet.Tables("TableInf").Select("TBUName='表2'")(0)
        tbuid = CType(t2("TBUID"), Guid)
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

        Assert.Equal(1300.0, CDbl(CaculateFormula(TotalFormula(tbuid), tbuid, 3, G_DataSet)))
    End Sub

    ''' <summary>The first cell of 表2's total formula ([账面价值!货币资金]) and its field without a row ([账面价值]).</summary>
    Private Function CellAndField(ByRef tbuid As Guid) As String()
        Dim cell As String = TotalFormula(tbuid).Substring(1).Split("+"c)(0)
        Return {cell, cell.Split("!"c)(0) & "]"}
    End Function

    <Fact>
    Public Sub FieldWithoutARowCountsAsNothingWhereNoRowIsCurrent()
        G_DataSet.Tables("表2").Select("COSRowNo=1")(0)("账面价值") = 300
        Dim tbuid As Guid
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

        Assert.Equal(1300.0, CDbl(CaculateFormula("=" & refs(0) & "+" & refs(1), tbuid, 2, G_DataSet)))
    End Sub

    <Fact>
    Public Sub ChangedCellRecomputesTheFormulaOfAnIntegerField()
        Dim tbuid As Guid
        TotalFormula(tbuid)
        Dim fd As DataRow = G_DataSet.Tables("FieldInf").Select("TBUID='" & tbuid.ToString & "' AND FDName='账面价值'")(0)
        fd("FDType") = DB_FDTYPE_INT
        Dim t2 As DataTable = G_DataSet.Tables("表2")
        t2.Select("COSRowNo=1")(0)("账面价值") = 300
        t2.Select("COSRowNo=2")(0)("账面价值") = 1000

        CheckCellData(CType(fd("FDUID"), Guid), 1, tbuid, New Collection, G_DataSet)
        Assert.Equal(1300.0, CDbl(t2.Select("COSRowNo=3")(0)("账面价值")))
    End Sub

    <Fact>
    Public Sub BrokenFormulasGiveNothing()
        Dim tbuid As Guid
        Dim f As String = TotalFormula(tbuid)
        Dim unknownField As String = "=[" & Guid.NewGuid().ToString() & "!" & f.Split("!"c)(1)

        Assert.Null(CaculateFormula(unknownField, tbuid, 3, G_DataSet))
        Assert.Null(CaculateFormula(f & "+", tbuid, 3, G_DataSet))
        Assert.Null(CaculateFormula("资产总计", tbuid, 3, G_DataSet))
    End Sub
End Class
