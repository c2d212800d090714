Partial Public Class ProjectJobsTests

    ''' <summary>Writes one table of an old-version project: columns Field1.. and its rows.</summary>
    Private Shared Sub AddOldTable(ByVal db As clsAccessDB, ByVal strName As String, ByVal types As Type(), ParamArray rows As Object()())
        Dim dt As New DataTable(strName)
        For i As Integer = 0 To types.Length - 1
            dt.Columns.Add("Field" & (i + 1), types(i))
        Next
        Assert.Equal(0, db.CreateTable(dt))
        For Each r As Object() In rows
            dt.Rows.Add(r)
        Next
        Assert.Equal(0, db.SetData(dt))
    End Sub

    <Fact>
    Public Sub OldVersionProjectIsConvertedFromBehindTheCheck()
        ' An old-version project as the open dialog lists it (a plain .mdb with its TableEnviron row;
        ' Field12 1 picks the template 新会计制度), with one table mapped to 表1 (its 账面价值 of
        ' 资产总计) and no staff rows.
        Dim strOld As String = Path.Combine(DataDir, "Data", "J10OLD.mdb")
        Dim db As New clsAccessDB With {.DBName = strOld}
        Assert.Equal(0, db.CreateDatabase())
        Dim s As Type = GetType(String)
        AddOldTable(db, "TableEnviron", {s, s, s, s, s, s, s, s, s, s, s, GetType(Integer)},
                    New Object() {"丙公司评估", "丙公司", "31", "2005", "12", "", "", "某评估所", "王五", "赵六", "某机构", 1})
        AddOldTable(db, "TableInf", {s, s, s, s, s, GetType(Integer)}, New Object() {"T1", "表1", "", "", "", 1})
        AddOldTable(db, "TableColInf", {s, s})
        AddOldTable(db, "TablePeople", {s, s, s, s})
        AddOldTable(db, "T1", {s, GetType(Double)}, New Object() {"资产总计", 1000.0})

        ' The open dialog refuses in the demo version before it converts; behind the check it calls:
        Dim strNew As String = DataFile("J10OLD")
        Dim strErr As String = ""
        Assert.Equal(0, DataTransform(strOld, strNew, strErr))

        Assert.Equal("", strErr)
        Assert.Equal("Ver1.54", ReadTable("TemplateInf", strNew).Rows(0)("TEVersion"))
        Dim prj As DataRow = ReadTable("INF_ProjectInf", strNew).Rows(0)
        Assert.Equal("J10OLD", prj("PISubjectNo"))
        Assert.Equal("丙公司评估", prj("PISubjectName"))
        Assert.Equal("丙公司", prj("PIClient"))
        Assert.Equal(#12/31/2005#, CDate(prj("PIBenchmark")))
        ' The current version's columns (from the template; AddWidthColumn adds any that are missing).
        Assert.True(prj.Table.Columns.Contains("PICoin"))
        Assert.True(ReadTable("INF_AssetFirmInf", strNew).Columns.Contains("WTZczb"))
        Dim fields As DataTable = ReadTable("FieldInf", strNew)
        Assert.True(fields.Columns.Contains("FDRowAdd"))
        Assert.True(fields.Columns.Contains("FDDisplayWidthDefault"))
        Assert.Equal(1000.0, CDbl(ReadTable("表1", strNew).Select("COSRowNo=1")(0)("账面价值")))
    End Sub

End Class
