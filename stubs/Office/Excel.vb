' Stand-in for Microsoft Excel automation (the Excel interop types, here in namespace Excel, which
' the files reach as Excel.X or through Imports Excel), needing the Excel host program. It keeps workbooks, sheets, cell values and formats in memory; Workbooks.Open,
' Workbook.Save and Workbook.SaveAs read and write real .xls files (cell values, column widths,
' merged cells, hidden rows and columns) through the project's own C1.ZenraFen C1XLBook. Only the members the program calls.
Imports System.Runtime.InteropServices
Imports C1.ZenraFen

Namespace Global.Excel

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlVAlign
        xlVAlignCenter = -4108
        xlVAlignJustify = -4130
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
    End Enum

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
    End Enum

    <ProgId("Excel.Application"), ComVisible(True)>
    Public Class Application
        Public DisplayAlerts As Boolean = True
        Public IgnoreRemoteRequests As Boolean
        Public ScreenUpdating As Boolean = True
        Public SheetsInNewWorkbook As Integer = 3
        Public StandardFontSize As Double = 11
        Public UserControl As Boolean
        Public Visible As Boolean
        Public ReadOnly Workbooks As Workbooks
        Friend Clipboard As Range

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        Public Sub Quit()
            Workbooks.List.Clear()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Workbook)
        Private ReadOnly m_app As Application

        Friend Sub New(ByVal app As Application)
            m_app = app
        End Sub

        Public Function Add() As Workbook
            Dim wb As New Workbook(m_app)
            For i As Integer = 1 To Math.Max(1, m_app.SheetsInNewWorkbook)
                wb.Worksheets.Add(After:=If(wb.Worksheets.Count = 0, Nothing, wb.Worksheets(wb.Worksheets.Count)))
            Next
            List.Add(wb)
            Return wb
        End Function

        ''' <summary>Reads an .xls file: sheet names, cell values, column widths, merged cells.</summary>
        Public Function Open(ByVal Filename As String) As Workbook
            Dim book As New C1XLBook()
            book.Load(Filename)
            Dim wb As New Workbook(m_app)
            wb.FullName = Filename
            For s As Integer = 0 To book.Sheets.Count - 1
                Dim xs As XLSheet = book.Sheets(s)
                Dim ws As Worksheet = wb.Worksheets.Add(After:=If(wb.Worksheets.Count = 0, Nothing, wb.Worksheets(wb.Worksheets.Count)))
                ws.Name = xs.Name
                For r As Integer = 0 To xs.Rows.Count - 1
                    For c As Integer = 0 To xs.Columns.Count - 1
                        Dim v As Object = xs(r, c).Value
                        If v IsNot Nothing Then ws.Cell(r + 1, c + 1).Value = v
                    Next
                Next
                For c As Integer = 0 To xs.Columns.Count - 1
                    If xs.Columns(c).Width > 0 Then ws.ColWidths(c + 1) = xs.Columns(c).Width / 1440.0 * 72 / 5.25
                Next
                For Each cr As XLCellRange In xs.MergedCells
                    ws.Merged.Add(New Integer() {cr.RowFrom + 1, cr.ColumnFrom + 1, cr.RowTo + 1, cr.ColumnTo + 1})
                Next
                For r As Integer = 0 To xs.Rows.Count - 1
                    If Not xs.Rows(r).Visible Then ws.HiddenRows.Add(r + 1)
                Next
                For c As Integer = 0 To xs.Columns.Count - 1
                    If Not xs.Columns(c).Visible Then ws.HiddenCols.Add(c + 1)
                Next
            Next
            List.Add(wb)
            Return wb
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Application As Application
        Public ReadOnly Worksheets As Sheets
        Public ReadOnly Styles As New Styles()
        Public FullName As String
        Public KeepChangeHistory As Boolean
        Public SaveLinkValues As Boolean
        Public UpdateRemoteReferences As Boolean
        Friend ProtectStructure As Boolean
        Friend ActiveSheet As Worksheet

        Friend Sub New(ByVal app As Application)
            Application = app
            Worksheets = New Sheets(Me)
            ' Only the Normal style is created, unlike Excel, whose new workbooks also hold
            ' built-in styles such as Comma, Currency and Percent.
            Styles.Add("Normal")
        End Sub

        Public ReadOnly Property Sheets() As Sheets
            Get
                Return Worksheets
            End Get
        End Property

        Public Sub Protect(Optional ByVal Password As Object = Nothing, Optional ByVal [Structure] As Object = Nothing, Optional ByVal Windows As Object = Nothing)
            ProtectStructure = [Structure] IsNot Nothing AndAlso CBool([Structure])
        End Sub

        Public Sub Save()
            If String.IsNullOrEmpty(FullName) Then Throw New COMException("The workbook has no file name yet.")
            SaveAs(FullName)
        End Sub

        ''' <summary>Writes the workbook as an .xls file through C1XLBook.</summary>
        Public Sub SaveAs(ByVal Filename As Object)
            ' Only cell values (a formula goes in as its text), column widths, merged areas and
            ' hidden rows and columns are written; row heights, number formats, alignment,
            ' locking, wrap, sheet visibility and protection are dropped, unlike Excel, which
            ' saves them all.
            Dim book As New C1XLBook()
            book.Sheets.Clear()
            For Each ws As Worksheet In Worksheets
                Dim xs As XLSheet = book.Sheets.Add(ws.Name)
                For Each kv As KeyValuePair(Of Long, Cell) In ws.Cells_
                    Dim v As Object = kv.Value.Value
                    If v Is Nothing AndAlso Not String.IsNullOrEmpty(kv.Value.Formula) Then v = kv.Value.Formula
                    If v IsNot Nothing Then xs(CInt(kv.Key \ 1000) - 1, CInt(kv.Key Mod 1000) - 1).Value = v
                Next
                For Each kv As KeyValuePair(Of Integer, Double) In ws.ColWidths
                    xs.Columns(kv.Key - 1).Width = CInt(kv.Value * 5.25 / 72 * 1440)
                Next
                For Each m As Integer() In ws.Merged
                    xs.MergedCells.Add(m(0) - 1, m(1) - 1, m(2) - m(0) + 1, m(3) - m(1) + 1)
                Next
                For Each r As Integer In ws.HiddenRows
                    xs.Rows(r - 1).Visible = False
                Next
                For Each c As Integer In ws.HiddenCols
                    xs.Columns(c - 1).Visible = False
                Next
            Next
            If book.Sheets.Count = 0 Then book.Sheets.Add("Sheet1")
            book.Save(CStr(Filename))
            FullName = CStr(Filename)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
            ' With SaveChanges omitted, changes are discarded without a prompt, unlike Excel,
            ' which asks the user when the workbook has unsaved changes and alerts are on.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then
                If Filename IsNot Nothing Then SaveAs(Filename) Else Save()
            End If
            Application.Workbooks.List.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly m_list As New List(Of Worksheet)
        Private ReadOnly m_book As Workbook

        Friend Sub New(ByVal book As Workbook)
            m_book = book
        End Sub

        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing) As Worksheet
            Dim ws As New Worksheet(m_book)
            Dim n As Integer = m_list.Count + 1
            Do While m_list.Exists(Function(w) w.Name = "Sheet" & n)
                n += 1
            Loop
            ws.Name = "Sheet" & n
            If Before IsNot Nothing Then
                m_list.Insert(m_list.IndexOf(CType(Before, Worksheet)), ws)
            ElseIf After IsNot Nothing Then
                m_list.Insert(m_list.IndexOf(CType(After, Worksheet)) + 1, ws)
            Else
                ' With neither Before nor After, the new sheet always goes first, unlike Excel,
                ' which puts it before the active sheet.
                m_list.Insert(0, ws)
            End If
            m_book.ActiveSheet = ws
            Return ws
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        ''' <summary>A 1-based position or a sheet name; an unknown name throws, as in Excel.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then
                    Dim ws As Worksheet = m_list.Find(Function(w) w.Name = CStr(Index))
                    If ws Is Nothing Then Throw New COMException("No sheet named " & CStr(Index))
                    Return ws
                End If
                Return m_list(CInt(Index) - 1)
            End Get
        End Property

        Friend Function IndexOf(ByVal ws As Worksheet) As Integer
            Return m_list.IndexOf(ws) + 1
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    ''' <summary>One cell's content and format.</summary>
    Public Class Cell
        Public Value As Object
        Public Formula As String
        Public NumberFormat As String
        Public Locked As Boolean = True
        Public HorizontalAlignment As Object
        Public VerticalAlignment As Object
        Public WrapText As Boolean
    End Class

    Public Class Worksheet
        Public Const MaxRows As Integer = 65536
        Public Const MaxCols As Integer = 256
        Public Name As String
        Public Visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible
        Public ReadOnly Parent As Workbook
        Friend ReadOnly Cells_ As New Dictionary(Of Long, Cell)
        Friend ReadOnly ColWidths As New Dictionary(Of Integer, Double)
        Friend ReadOnly RowHeights As New Dictionary(Of Integer, Double)
        Friend ReadOnly HiddenRows As New HashSet(Of Integer)
        Friend ReadOnly HiddenCols As New HashSet(Of Integer)
        Friend ReadOnly Merged As New List(Of Integer())
        Friend Selection As Range
        Friend IsProtected As Boolean

        Friend Sub New(ByVal book As Workbook)
            Parent = book
        End Sub

        Friend Function Cell(ByVal row As Integer, ByVal col As Integer) As Cell
            Dim key As Long = CLng(row) * 1000 + col
            Dim c As Cell = Nothing
            If Not Cells_.TryGetValue(key, c) Then
                c = New Cell()
                Cells_(key) = c
            End If
            Return c
        End Function

        Friend Function PeekCell(ByVal row As Integer, ByVal col As Integer) As Cell
            Dim c As Cell = Nothing
            Cells_.TryGetValue(CLng(row) * 1000 + col, c)
            Return c
        End Function

        Public ReadOnly Property Index() As Integer
            Get
                Return Parent.Worksheets.IndexOf(Me)
            End Get
        End Property

        Public Sub Activate()
            Parent.ActiveSheet = Me
        End Sub

        Public Sub Protect(Optional ByVal Password As Object = Nothing)
            IsProtected = True
        End Sub

        Public Sub Unprotect(Optional ByVal Password As Object = Nothing)
            ' The password is never checked, unlike Excel, where unprotecting a sheet protected
            ' with a password fails if the password is wrong.
            IsProtected = False
        End Sub

        Public ReadOnly Property Cells() As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeMode.Cells)
            End Get
        End Property

        Public ReadOnly Property Rows() As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeMode.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns() As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeMode.Columns)
            End Get
        End Property

        ''' <summary>"A1", "A1:C5", "3:5" (whole rows), "A:C" (whole columns), or a Range; with Cell2 the
        ''' rectangle spanning both.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a As Range = ToRange(Cell1)
                If Cell2 Is Nothing Then Return a
                Dim b As Range = ToRange(Cell2)
                Return New Range(Me, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2), RangeMode.Cells)
            End Get
        End Property

        ''' <summary>From A1 to the last row and column holding a value.</summary>
        Public ReadOnly Property UsedRange() As Range
            Get
                ' The range always starts at A1 and counts only cells with a value or formula,
                ' unlike Excel, where formatted cells count too and the used range can begin below
                ' or right of A1.
                Dim maxR As Integer = 1, maxC As Integer = 1
                For Each kv As KeyValuePair(Of Long, Cell) In Cells_
                    If kv.Value.Value Is Nothing AndAlso String.IsNullOrEmpty(kv.Value.Formula) Then Continue For
                    maxR = Math.Max(maxR, CInt(kv.Key \ 1000))
                    maxC = Math.Max(maxC, CInt(kv.Key Mod 1000))
                Next
                Return New Range(Me, 1, 1, maxR, maxC, RangeMode.Cells)
            End Get
        End Property

        ''' <summary>Pastes what Range.Copy took at the top-left cell of the selection.</summary>
        Public Sub Paste()
            Dim src As Range = Parent.Application.Clipboard
            If src Is Nothing OrElse Selection Is Nothing Then Throw New COMException("Nothing to paste.")
            Dim snap As New List(Of KeyValuePair(Of Integer(), Cell))
            For Each kv As KeyValuePair(Of Long, Cell) In src.Sheet.Cells_
                Dim r As Integer = CInt(kv.Key \ 1000), c As Integer = CInt(kv.Key Mod 1000)
                If r >= src.R1 AndAlso r <= src.R2 AndAlso c >= src.C1 AndAlso c <= src.C2 Then
                    snap.Add(New KeyValuePair(Of Integer(), Cell)(New Integer() {r - src.R1, c - src.C1}, kv.Value))
                End If
            Next
            For Each p As KeyValuePair(Of Integer(), Cell) In snap
                Dim d As Cell = Cell(Selection.R1 + p.Key(0), Selection.C1 + p.Key(1))
                d.Value = p.Value.Value : d.Formula = p.Value.Formula : d.NumberFormat = p.Value.NumberFormat
                d.HorizontalAlignment = p.Value.HorizontalAlignment : d.VerticalAlignment = p.Value.VerticalAlignment
                d.WrapText = p.Value.WrapText : d.Locked = p.Value.Locked
            Next
            If src.Mode = RangeMode.Rows Or (src.C1 = 1 And src.C2 = MaxCols) Then
                For r As Integer = src.R1 To src.R2
                    If src.Sheet.RowHeights.ContainsKey(r) Then RowHeights(Selection.R1 + r - src.R1) = src.Sheet.RowHeights(r)
                Next
            End If
        End Sub

        Private Function ToRange(ByVal cell As Object) As Range
            If TypeOf cell Is Range Then Return CType(cell, Range)
            Dim parts() As String = CStr(cell).Replace("$", "").ToUpperInvariant().Split(":"c)
            Dim a() As Integer = ParseRef(parts(0))
            Dim b() As Integer = If(parts.Length > 1, ParseRef(parts(1)), a)
            Dim mode As RangeMode = RangeMode.Cells
            If a(0) = 0 Then a(0) = 1 : b(0) = MaxRows : mode = RangeMode.Columns
            If a(1) = 0 Then a(1) = 1 : b(1) = MaxCols : mode = RangeMode.Rows
            Return New Range(Me, Math.Min(a(0), b(0)), Math.Min(a(1), b(1)), Math.Max(a(0), b(0)), Math.Max(a(1), b(1)), mode)
        End Function

        ''' <summary>"B12" gives {12, 2}; "B" gives {0, 2}; "12" gives {12, 0}.</summary>
        Friend Shared Function ParseRef(ByVal s As String) As Integer()
            Dim col As Integer = 0, i As Integer = 0
            Do While i < s.Length AndAlso Char.IsLetter(s(i))
                col = col * 26 + (AscW(s(i)) - AscW("A"c) + 1)
                i += 1
            Loop
            Dim row As Integer = If(i < s.Length, Integer.Parse(s.Substring(i)), 0)
            If row = 0 AndAlso col = 0 Then Throw New COMException("Bad cell reference: " & s)
            Return New Integer() {row, col}
        End Function
    End Class

    Public Enum RangeMode
        Cells
        Rows
        Columns
    End Enum

    Public Class Range
        Implements IEnumerable
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Friend ReadOnly Mode As RangeMode

        Friend Sub New(ByVal ws As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal mode As RangeMode)
            Sheet = ws : Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2 : Me.Mode = mode
        End Sub

        Public ReadOnly Property Worksheet() As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Row() As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column() As Integer
            Get
                Return C1
            End Get
        End Property

        ''' <summary>In a Rows range the n-th row (or "3:5"), in a Columns range the n-th column (or
        ''' "A:C"), else the cell at (RowIndex, ColumnIndex) counted from the range's top-left.</summary>
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Range
            Get
                If ColumnIndex Is Nothing AndAlso Mode = RangeMode.Rows Then
                    If TypeOf RowIndex Is String Then
                        Dim p() As String = CStr(RowIndex).Split(":"c)
                        Return New Range(Sheet, R1 + CInt(p(0)) - 1, C1, R1 + CInt(p(p.Length - 1)) - 1, C2, RangeMode.Rows)
                    End If
                    Return New Range(Sheet, R1 + CInt(RowIndex) - 1, C1, R1 + CInt(RowIndex) - 1, C2, RangeMode.Rows)
                End If
                If ColumnIndex Is Nothing AndAlso Mode = RangeMode.Columns Then
                    If TypeOf RowIndex Is String Then
                        Dim p() As String = CStr(RowIndex).ToUpperInvariant().Split(":"c)
                        Return New Range(Sheet, R1, C1 + Worksheet.ParseRef(p(0))(1) - 1, R2, C1 + Worksheet.ParseRef(p(p.Length - 1))(1) - 1, RangeMode.Columns)
                    End If
                    Return New Range(Sheet, R1, C1 + CInt(RowIndex) - 1, R2, C1 + CInt(RowIndex) - 1, RangeMode.Columns)
                End If
                If ColumnIndex Is Nothing Then
                    Dim n As Integer = CInt(RowIndex) - 1, w As Integer = C2 - C1 + 1
                    Return New Range(Sheet, R1 + n \ w, C1 + n Mod w, R1 + n \ w, C1 + n Mod w, RangeMode.Cells)
                End If
                Dim r As Integer = R1 + CInt(RowIndex) - 1, c As Integer = C1 + CInt(ColumnIndex) - 1
                Return New Range(Sheet, r, c, r, c, RangeMode.Cells)
            End Get
        End Property

        Public ReadOnly Property Rows() As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeMode.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns() As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeMode.Columns)
            End Get
        End Property

        Public ReadOnly Property Cells() As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeMode.Cells)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Select Case Mode
                    Case RangeMode.Rows : Return R2 - R1 + 1
                    Case RangeMode.Columns : Return C2 - C1 + 1
                    Case Else : Return (R2 - R1 + 1) * (C2 - C1 + 1)
                End Select
            End Get
        End Property

        Private Iterator Function Each_() As IEnumerable(Of Cell)
            For r As Integer = R1 To R2
                For c As Integer = C1 To C2
                    Yield Sheet.Cell(r, c)
                Next
            Next
        End Function

        Private Function Used() As IEnumerable(Of Cell)
            ' Whole rows or columns: only the cells that exist, never 16 million empty ones.
            If CLng(R2 - R1 + 1) * (C2 - C1 + 1) > 4096 Then
                Dim list As New List(Of Cell)
                For Each kv As KeyValuePair(Of Long, Cell) In Sheet.Cells_
                    Dim r As Integer = CInt(kv.Key \ 1000), c As Integer = CInt(kv.Key Mod 1000)
                    If r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2 Then list.Add(kv.Value)
                Next
                Return list
            End If
            Return Each_()
        End Function

        ''' <summary>One cell: its value (Nothing when empty). Several: a 1-based 2-D array.</summary>
        Public Property Value() As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then
                    Dim c As Cell = Sheet.PeekCell(R1, C1)
                    Return If(c Is Nothing, Nothing, c.Value)
                End If
                Dim a As Array = Array.CreateInstance(GetType(Object), New Integer() {R2 - R1 + 1, C2 - C1 + 1}, New Integer() {1, 1})
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        Dim x As Cell = Sheet.PeekCell(r, c)
                        If x IsNot Nothing Then a.SetValue(x.Value, r - R1 + 1, c - C1 + 1)
                    Next
                Next
                Return a
            End Get
            Set(ByVal v As Object)
                If TypeOf v Is Array AndAlso CType(v, Array).Rank = 2 Then
                    Dim a As Array = CType(v, Array)
                    ' Cells past the array's size keep their old values, unlike Excel, which fills
                    ' them with #N/A when the array is smaller than the range.
                    For i As Integer = 0 To Math.Min(a.GetLength(0), R2 - R1 + 1) - 1
                        For j As Integer = 0 To Math.Min(a.GetLength(1), C2 - C1 + 1) - 1
                            Sheet.Cell(R1 + i, C1 + j).Value = a.GetValue(a.GetLowerBound(0) + i, a.GetLowerBound(1) + j)
                        Next
                    Next
                Else
                    For Each c As Cell In If(v Is Nothing, Used(), Each_())
                        c.Value = v : c.Formula = Nothing
                    Next
                End If
            End Set
        End Property

        Public Property Value2() As Object
            Get
                ' Value2 is the same as Value here, unlike Excel, where Value2 gives dates and
                ' currency as plain Double.
                Return Value
            End Get
            Set(ByVal v As Object)
                Value = v
            End Set
        End Property

        Public Property Text() As Object
            Get
                ' The number format and column width are ignored, unlike Excel, where Text is the
                ' formatted string the cell displays.
                Return If(Value Is Nothing, "", CStr(Value))
            End Get
            Set(ByVal v As Object)
                Value = v
            End Set
        End Property

        ''' <summary>Formulas are kept as text, not calculated; a constant is stored as the value.</summary>
        Public Property Formula() As Object
            Get
                Dim c As Cell = Sheet.PeekCell(R1, C1)
                If c Is Nothing Then Return ""
                If Not String.IsNullOrEmpty(c.Formula) Then Return c.Formula
                Return If(c.Value Is Nothing, "", CStr(c.Value))
            End Get
            Set(ByVal v As Object)
                Dim s As String = If(v Is Nothing, "", CStr(v))
                For Each c As Cell In Each_()
                    If s.StartsWith("=") Then
                        c.Formula = s : c.Value = Nothing
                    Else
                        c.Formula = Nothing : c.Value = If(s = "", Nothing, v)
                    End If
                Next
            End Set
        End Property

        Public WriteOnly Property NumberFormat() As Object
            Set(ByVal v As Object)
                For Each c As Cell In Each_()
                    c.NumberFormat = CStr(v)
                Next
            End Set
        End Property

        Public WriteOnly Property NumberFormatLocal() As Object
            Set(ByVal v As Object)
                ' The format is stored as given, unlike Excel, which reads NumberFormatLocal in
                ' the user's locale format codes.
                NumberFormat = v
            End Set
        End Property

        Public WriteOnly Property Locked() As Object
            Set(ByVal v As Object)
                For Each c As Cell In Used()
                    c.Locked = CBool(v)
                Next
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment() As Object
            Set(ByVal v As Object)
                For Each c As Cell In Used()
                    c.HorizontalAlignment = v
                Next
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment() As Object
            Set(ByVal v As Object)
                For Each c As Cell In Used()
                    c.VerticalAlignment = v
                Next
            End Set
        End Property

        Public WriteOnly Property WrapText() As Object
            Set(ByVal v As Object)
                For Each c As Cell In Used()
                    c.WrapText = CBool(v)
                Next
            End Set
        End Property

        Public WriteOnly Property ColumnWidth() As Object
            Set(ByVal v As Object)
                For c As Integer = C1 To C2
                    Sheet.ColWidths(c) = CDbl(v)
                Next
            End Set
        End Property

        Public WriteOnly Property RowHeight() As Object
            Set(ByVal v As Object)
                For r As Integer = R1 To Math.Min(R2, R1 + 65535)
                    Sheet.RowHeights(r) = CDbl(v)
                Next
            End Set
        End Property

        ''' <summary>Hides whole rows of a Rows range, else whole columns.</summary>
        Public Property Hidden() As Object
            Get
                If Mode = RangeMode.Columns Then Return Sheet.HiddenCols.Contains(C1)
                Return Sheet.HiddenRows.Contains(R1)
            End Get
            Set(ByVal v As Object)
                If Mode = RangeMode.Columns Then
                    For c As Integer = C1 To C2
                        If CBool(v) Then Sheet.HiddenCols.Add(c) Else Sheet.HiddenCols.Remove(c)
                    Next
                Else
                    For r As Integer = R1 To R2
                        If CBool(v) Then Sheet.HiddenRows.Add(r) Else Sheet.HiddenRows.Remove(r)
                    Next
                End If
            End Set
        End Property

        Public ReadOnly Property Font() As Font
            Get
                ' Each call gives a fresh Font tied to no cell, so settings made on it are lost,
                ' unlike Excel, which applies them to the range.
                Return New Font()
            End Get
        End Property

        Public ReadOnly Property Borders() As Borders
            Get
                ' Each call gives a fresh Borders tied to no cell, so borders set through it are
                ' lost, unlike Excel, which draws them on the range.
                Return New Borders()
            End Get
        End Property

        Public Sub Merge(Optional ByVal Across As Object = Nothing)
            ' Across is ignored, so the whole rectangle always becomes one merged area, unlike
            ' Excel, where Across:=True merges each row separately.
            Sheet.Merged.Add(New Integer() {R1, C1, R2, C2})
        End Sub

        Public Sub [Select]()
            Sheet.Selection = Me
        End Sub

        Public Sub Copy(Optional ByVal Destination As Object = Nothing)
            ' Destination is ignored and nothing is copied until Worksheet.Paste, unlike Excel,
            ' which copies straight to Destination when it is given.
            Sheet.Parent.Application.Clipboard = Me
        End Sub

        ''' <summary>Inserts as many empty rows as the range spans at its top, moving the rows below
        ''' (with their heights) down.</summary>
        Public Sub Insert(Optional ByVal Shift As Object = Nothing)
            ' Shift is ignored and whole rows in all columns move down, unlike Excel, which for a
            ' range not spanning whole rows shifts only the cells within the range's columns, down
            ' or right.
            Dim n As Integer = R2 - R1 + 1
            Dim moved As New List(Of KeyValuePair(Of Long, Cell))
            For Each kv As KeyValuePair(Of Long, Cell) In Sheet.Cells_
                If kv.Key \ 1000 >= R1 Then moved.Add(kv)
            Next
            For Each kv As KeyValuePair(Of Long, Cell) In moved
                Sheet.Cells_.Remove(kv.Key)
            Next
            For Each kv As KeyValuePair(Of Long, Cell) In moved
                Sheet.Cells_(kv.Key + CLng(n) * 1000) = kv.Value
            Next
            Dim heights As New List(Of KeyValuePair(Of Integer, Double))
            For Each kv As KeyValuePair(Of Integer, Double) In Sheet.RowHeights
                If kv.Key >= R1 Then heights.Add(kv)
            Next
            For Each kv As KeyValuePair(Of Integer, Double) In heights
                Sheet.RowHeights.Remove(kv.Key)
            Next
            For Each kv As KeyValuePair(Of Integer, Double) In heights
                Sheet.RowHeights(kv.Key + n) = kv.Value
            Next
            For Each m As Integer() In Sheet.Merged
                If m(0) >= R1 Then m(0) += n : m(2) += n
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Range)
            For i As Integer = 1 To Count
                list.Add(Item(i))
            Next
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Font
        Public Bold As Object
        Public Name As Object
        Public Size As Object
        Public Color As Object
    End Class

    Public Class Border
        Public LineStyle As Object
        Public Weight As Object
    End Class

    Public Class Borders
        Private ReadOnly m_items As New Dictionary(Of Integer, Border)
        Private m_lineStyle As Object
        Private m_weight As Object

        Default Public ReadOnly Property Item(ByVal Index As XlBordersIndex) As Border
            Get
                Dim b As Border = Nothing
                If Not m_items.TryGetValue(Index, b) Then
                    b = New Border()
                    m_items(Index) = b
                End If
                Return b
            End Get
        End Property

        Public Property LineStyle() As Object
            Get
                Return m_lineStyle
            End Get
            Set(ByVal v As Object)
                ' Only borders already fetched through Item on this object take the new style,
                ' unlike Excel, where setting LineStyle on Borders sets every edge.
                m_lineStyle = v
                For Each b As Border In m_items.Values
                    b.LineStyle = v
                Next
            End Set
        End Property

        Public Property Weight() As Object
            Get
                Return m_weight
            End Get
            Set(ByVal v As Object)
                m_weight = v
                For Each b As Border In m_items.Values
                    b.Weight = v
                Next
            End Set
        End Property
    End Class

    Public Class Style
        Public ReadOnly Name As String
        Public ReadOnly Font As New Font()
        Public ReadOnly Borders As New Borders()
        Public HorizontalAlignment As Object
        Public VerticalAlignment As Object
        Public Locked As Object
        Public NumberFormat As Object
        Public WrapText As Object

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class Styles
        Private ReadOnly m_items As New Dictionary(Of String, Style)

        Public Function Add(ByVal Name As String) As Style
            If m_items.ContainsKey(Name) Then Throw New COMException("A style named " & Name & " exists.")
            Dim s As New Style(Name)
            m_items(Name) = s
            Return s
        End Function

        ''' <summary>The named style, or Nothing when the workbook has none of that name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Style
            Get
                Dim s As Style = Nothing
                ' An unknown name gives Nothing, unlike Excel, which raises an error.
                m_items.TryGetValue(CStr(Index), s)
                Return s
            End Get
        End Property
    End Class
End Namespace
