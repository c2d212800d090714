Imports C1.ZenraFen

''' <summary>
''' Writes an .xls workbook from its text form: "SHEET name" starts a sheet, "A1 | text" puts a
''' text into a cell, "#" starts a comment. Usage: ExcelTemplates source.txt target.xls
''' </summary>
Module basExcelTemplates

    Function Main(ByVal args() As String) As Integer
        Dim book As New C1XLBook()
        book.Sheets.Clear()
        Dim sheet As XLSheet = Nothing
        For Each strLine As String In File.ReadAllLines(args(0))
            strLine = strLine.Trim()
            If strLine = "" OrElse strLine.StartsWith("#") Then Continue For
            If strLine.StartsWith("SHEET ") Then
                sheet = book.Sheets.Add(strLine.Substring(6).Trim())
                Continue For
            End If
            Dim parts() As String = strLine.Split(New Char() {"|"c}, 2)
            Dim strRef As String = parts(0).Trim().ToUpperInvariant()
            Dim intCol As Integer = 0, i As Integer = 0
            Do While Char.IsLetter(strRef(i))
                intCol = intCol * 26 + AscW(strRef(i)) - AscW("A"c) + 1
                i += 1
            Loop
            sheet(Integer.Parse(strRef.Substring(i)) - 1, intCol - 1).Value = parts(1).Trim()
        Next
        book.Save(args(1))
        Console.WriteLine("{0}: {1} sheet(s)", args(1), book.Sheets.Count)
        Return 0
    End Function
End Module
