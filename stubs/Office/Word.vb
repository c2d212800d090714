' Stand-in for Microsoft Word automation (Microsoft.Office.Interop.Word, Microsoft.Office.Core,
' VBIDE), which needs the Word host program. A document is kept as text and merge fields; a file
' is read and written as UTF-8 text in which a merge field stands as «name», or as «name=result»
' once a result is set. Documents carry no tables and no macros. Only the members the program calls.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Global.Microsoft.Office.Core
    Public Enum MsoAutomationSecurity
        msoAutomationSecurityLow = 1
        msoAutomationSecurityByUI = 2
        msoAutomationSecurityForceDisable = 3
    End Enum
End Namespace

Namespace Global.VBIDE
    Public Class CodeModule
        Friend Lines As New List(Of String)

        Public ReadOnly Property CountOfLines() As Integer
            Get
                Return Lines.Count
            End Get
        End Property

        Public Sub DeleteLines(ByVal StartLine As Integer, Optional ByVal Count As Integer = 1)
            If Count > 0 Then Lines.RemoveRange(StartLine - 1, Count)
        End Sub
    End Class

    Public Class VBComponent
        Public ReadOnly Name As String
        Public ReadOnly CodeModule As New CodeModule()

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class VBComponents
        Implements IEnumerable
        Private ReadOnly m_list As New List(Of VBComponent) From {New VBComponent("ThisDocument")}

        ''' <summary>
        ''' Removing the ThisDocument component succeeds silently in this stub, unlike Word's VBIDE,
        ''' which refuses to remove a document's own module.
        ''' </summary>
        Public Sub Remove(ByVal component As VBComponent)
            m_list.Remove(component)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of VBComponent)(m_list).GetEnumerator()
        End Function
    End Class

    Public Class VBProject
        Public ReadOnly VBComponents As New VBComponents()
    End Class
End Namespace

Namespace Global.Microsoft.Office.Interop.Word
    Public Enum WdAlertLevel
        wdAlertsNone = 0
        wdAlertsAll = -1
    End Enum

    Public Enum WdFieldType
        wdFieldMergeField = 59
    End Enum

    Public Enum WdParagraphAlignment
        wdAlignParagraphLeft = 0
        wdAlignParagraphCenter = 1
        wdAlignParagraphRight = 2
    End Enum

    Public Enum WdColor
        wdColorBlack = 0
        wdColorRed = 255
    End Enum

    ''' <summary>A run of plain text, or a merge field (FieldName set) showing Text as its result.</summary>
    Friend Class Segment
        Public Text As String
        Public FieldName As String

        Public Function Clone() As Segment
            Return New Segment With {.Text = Text, .FieldName = FieldName}
        End Function

        Public ReadOnly Property Shown() As String
            Get
                If FieldName IsNot Nothing AndAlso Text Is Nothing Then Return "«" & FieldName & "»"
                Return Text
            End Get
        End Property
    End Class

    <ProgId("Word.Application"), ComVisible(True)>
    Public Class Application
        Public AutomationSecurity As Microsoft.Office.Core.MsoAutomationSecurity
        Public DisplayAlerts As WdAlertLevel = WdAlertLevel.wdAlertsAll
        Public Visible As Boolean
        Public ReadOnly Documents As Documents
        Public ReadOnly Selection As Selection
        Friend Clipboard As List(Of Segment)

        Public Sub New()
            Documents = New Documents(Me)
            Selection = New Selection(Me)
        End Sub

        ''' <summary>
        ''' All three arguments are ignored and nothing is ever saved, unlike Word, which saves,
        ''' discards or prompts according to SaveChanges before quitting.
        ''' </summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal OriginalFormat As Object = Nothing, Optional ByVal RouteDocument As Object = Nothing)
            For Each doc As Document In Documents.List
                doc.Closed = True
            Next
            Documents.List.Clear()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Documents
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Document)
        Private ReadOnly m_app As Application

        Friend Sub New(ByVal app As Application)
            m_app = app
        End Sub

        ''' <summary>Reads the file as text; «name» becomes a merge field. A missing file throws.</summary>
        Public Function Open(ByRef FileName As Object, Optional ByRef ConfirmConversions As Object = Nothing, Optional ByRef [ReadOnly] As Object = Nothing,
                             Optional ByRef AddToRecentFiles As Object = Nothing, Optional ByRef PasswordDocument As Object = Nothing, Optional ByRef PasswordTemplate As Object = Nothing,
                             Optional ByRef Revert As Object = Nothing, Optional ByRef WritePasswordDocument As Object = Nothing, Optional ByRef WritePasswordTemplate As Object = Nothing,
                             Optional ByRef Format As Object = Nothing, Optional ByRef Encoding As Object = Nothing, Optional ByRef Visible As Object = Nothing) As Document
            ' Every argument but FileName is ignored, so ReadOnly here does not stop a later Save
            ' from writing the file, unlike Word.
            Dim path As String = CStr(FileName)
            If Not File.Exists(path) Then Throw New COMException("The file could not be found: " & path)
            Dim doc As New Document(m_app, path)
            Dim text As String = File.ReadAllText(path, System.Text.Encoding.UTF8)
            Dim pos As Integer = 0
            Do
                Dim a As Integer = text.IndexOf("«"c, pos)
                Dim b As Integer = If(a < 0, -1, text.IndexOf("»"c, a))
                If b < 0 Then
                    If pos < text.Length Then doc.Content.Add(New Segment With {.Text = text.Substring(pos)})
                    Exit Do
                End If
                If a > pos Then doc.Content.Add(New Segment With {.Text = text.Substring(pos, a - pos)})
                Dim field() As String = text.Substring(a + 1, b - a - 1).Split(New Char() {"="c}, 2)
                doc.Content.Add(New Segment With {.FieldName = field(0), .Text = If(field.Length > 1, field(1), Nothing)})
                pos = b + 1
            Loop
            List.Add(doc)
            Return doc
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Document
        Friend ReadOnly App As Application
        Friend ReadOnly Content As New List(Of Segment)
        Private m_fullName As String
        ''' <summary>A closed document (or one of a Word that quit) is gone: reading it throws, as in Word.</summary>
        Friend Closed As Boolean
        ''' <summary>
        ''' The project is always reachable here, unlike Word, which throws when access to the VBA
        ''' project object model is not trusted.
        ''' </summary>
        Public ReadOnly VBProject As New VBIDE.VBProject()

        Friend Sub New(ByVal app As Application, ByVal fullName As String)
            Me.App = app
            m_fullName = fullName
        End Sub

        Public ReadOnly Property Name() As String
            Get
                If Closed Then Throw New COMException("The object has been deleted.")
                Return System.IO.Path.GetFileName(m_fullName)
            End Get
        End Property

        Public ReadOnly Property Path() As String
            Get
                If Closed Then Throw New COMException("The object has been deleted.")
                Return System.IO.Path.GetDirectoryName(m_fullName)
            End Get
        End Property

        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Friend ReadOnly Property Length() As Integer
            Get
                Dim n As Integer = 0
                For Each s As Segment In Content
                    n += If(s.Shown, "").Length
                Next
                Return n
            End Get
        End Property

        Public Function Range(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing) As Range
            Return New Range(Me, If(Start Is Nothing, 0, CInt(Start)), If([End] Is Nothing, Length, CInt([End])))
        End Function

        Public Sub Save()
            SaveAs(m_fullName)
        End Sub

        Public Sub SaveAs(ByRef FileName As Object, Optional ByRef FileFormat As Object = Nothing)
            Dim sb As New System.Text.StringBuilder()
            For Each s As Segment In Content
                sb.Append(If(s.FieldName IsNot Nothing AndAlso s.Text IsNot Nothing, "«" & s.FieldName & "=" & s.Text & "»", s.Shown))
            Next
            File.WriteAllText(CStr(FileName), sb.ToString(), System.Text.Encoding.UTF8)
            m_fullName = CStr(FileName)
        End Sub

        Public Sub Close(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef OriginalFormat As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing)
            ' Only a Boolean True saves. Word also takes WdSaveOptions values such as
            ' wdSaveChanges (-1), which are not Boolean here, so the document closes without
            ' saving.
            If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then Save()
            App.Documents.List.Remove(Me)
            Closed = True
        End Sub
    End Class

    ''' <summary>A character span of a document; Start and End count the shown text.</summary>
    Public Class Range
        Friend ReadOnly Doc As Document
        Public ReadOnly Start As Integer
        Public ReadOnly [End] As Integer

        Friend Sub New(ByVal doc As Document, ByVal start As Integer, ByVal [end] As Integer)
            Me.Doc = doc : Me.Start = start : Me.End = [end]
        End Sub

        Public Property Text() As String
            Get
                Dim all As New System.Text.StringBuilder()
                For Each s As Segment In Doc.Content
                    all.Append(s.Shown)
                Next
                Return all.ToString().Substring(Start, [End] - Start)
            End Get
            Set(ByVal value As String)
                Replace(New List(Of Segment) From {New Segment With {.Text = value}})
            End Set
        End Property

        Public Sub [Select]()
            Doc.App.Selection.Target = Me
            Doc.App.Selection.Field = Nothing
        End Sub

        Public Sub Paste()
            Replace(Doc.App.Clipboard.ConvertAll(Function(s) s.Clone()))
        End Sub

        ''' <summary>Puts segs in place of the segments the span touches.</summary>
        Friend Sub Replace(ByVal segs As List(Of Segment))
            Dim pos As Integer = 0, first As Integer = -1, last As Integer = -1
            For i As Integer = 0 To Doc.Content.Count - 1
                Dim n As Integer = If(Doc.Content(i).Shown, "").Length
                If pos + n > Start AndAlso pos < [End] Then
                    If first < 0 Then first = i
                    last = i
                End If
                pos += n
            Next
            If first < 0 Then
                Doc.Content.InsertRange(If(Start = 0, 0, Doc.Content.Count), segs)
            Else
                Doc.Content.RemoveRange(first, last - first + 1)
                Doc.Content.InsertRange(first, segs)
            End If
        End Sub

        Friend Function Segments() As List(Of Segment)
            Dim pos As Integer = 0, list As New List(Of Segment)
            For Each s As Segment In Doc.Content
                Dim n As Integer = If(s.Shown, "").Length
                If pos + n > Start AndAlso pos < [End] Then list.Add(s.Clone())
                pos += n
            Next
            Return list
        End Function
    End Class

    ''' <summary>Code or Result of a field.</summary>
    Public Class FieldText
        Private ReadOnly m_seg As Segment
        Private ReadOnly m_isCode As Boolean

        Friend Sub New(ByVal seg As Segment, ByVal isCode As Boolean)
            m_seg = seg : m_isCode = isCode
        End Sub

        Public Property Text() As String
            Get
                If m_isCode Then Return " MERGEFIELD " & m_seg.FieldName & " \* MERGEFORMAT "
                Return m_seg.Shown
            End Get
            Set(ByVal value As String)
                ' Writing the code text throws in this stub, while Word lets Field.Code.Text be
                ' set.
                If m_isCode Then Throw New COMException("The field code is not editable here.")
                m_seg.Text = value
            End Set
        End Property
    End Class

    Public Class Field
        Friend ReadOnly Doc As Document
        Friend ReadOnly Seg As Segment

        Friend Sub New(ByVal doc As Document, ByVal seg As Segment)
            Me.Doc = doc : Me.Seg = seg
        End Sub

        Public ReadOnly Property Type() As WdFieldType
            Get
                ' Every field reports itself as a merge field, unlike Word, which gives each field
                ' its own type.
                Return WdFieldType.wdFieldMergeField
            End Get
        End Property

        Public ReadOnly Property Code() As FieldText
            Get
                Return New FieldText(Seg, True)
            End Get
        End Property

        Public ReadOnly Property Result() As FieldText
            Get
                Return New FieldText(Seg, False)
            End Get
        End Property

        Public Sub [Select]()
            Doc.App.Selection.Target = Nothing
            Doc.App.Selection.Field = Me
        End Sub
    End Class

    ''' <summary>The document's fields as they are now, as in Word: a field replaced by text is gone.</summary>
    Public Class Fields
        Implements IEnumerable
        Private ReadOnly m_doc As Document

        Friend Sub New(ByVal doc As Document)
            m_doc = doc
        End Sub

        Private Function List() As List(Of Field)
            Dim l As New List(Of Field)
            For Each s As Segment In m_doc.Content
                If s.FieldName IsNot Nothing Then l.Add(New Field(m_doc, s))
            Next
            Return l
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return List().Count
            End Get
        End Property

        Public Function Item(ByVal index As Integer) As Field
            Return List()(index - 1)
        End Function

        ''' <summary>Walks by position, as Word does, so replacing the current field skips the next one.</summary>
        Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim i As Integer = 1
            Do While i <= Count
                Yield Item(i)
                i += 1
            Loop
        End Function
    End Class

    Public Class Font
        ''' <summary>
        ''' Font.Color and ParagraphFormat.Alignment only store what is assigned. Unlike Word, the
        ''' selected text is not changed.
        ''' </summary>
        Public Color As Object
    End Class

    Public Class ParagraphFormat
        Public Alignment As WdParagraphAlignment
    End Class

    ''' <summary>What was last selected: a span (Range.Select) or a field (Field.Select).</summary>
    Public Class Selection
        Private ReadOnly m_app As Application
        Friend Target As Range
        Friend Field As Field
        Public ReadOnly Font As New Font()
        Public ReadOnly ParagraphFormat As New ParagraphFormat()

        Friend Sub New(ByVal app As Application)
            m_app = app
        End Sub

        ''' <summary>Setting it puts plain text where the selection was (a selected field goes).</summary>
        Public WriteOnly Property Text() As String
            Set(ByVal value As String)
                If Field IsNot Nothing Then
                    Dim i As Integer = Field.Doc.Content.IndexOf(Field.Seg)
                    Field.Doc.Content(i) = New Segment With {.Text = value}
                    Field = New Field(Field.Doc, Field.Doc.Content(i))
                ElseIf Target IsNot Nothing Then
                    Target.Text = value
                End If
            End Set
        End Property

        Public Sub TypeText(ByVal Text As String)
            If Field IsNot Nothing Then
                Field.Seg.Text = If(Field.Seg.FieldName Is Nothing, Field.Seg.Text & Text, Text)
            ElseIf Target IsNot Nothing Then
                Target.Text = Text
            End If
        End Sub

        Public Sub Delete()
            Text = ""
        End Sub

        Public Sub Copy()
            If Target IsNot Nothing Then
                m_app.Clipboard = Target.Segments()
            ElseIf Field IsNot Nothing Then
                m_app.Clipboard = New List(Of Segment) From {Field.Seg.Clone()}
            End If
        End Sub

        ''' <summary>Documents here hold no tables, so there is no table at the selection.</summary>
        Public ReadOnly Property Tables() As Tables
            Get
                Return New Tables()
            End Get
        End Property

        Public ReadOnly Property Cells() As Tables
            Get
                Return New Tables()
            End Get
        End Property

        Public Sub InsertRowsBelow(Optional ByVal NumRows As Object = Nothing)
            Throw New COMException("The selection is not in a table.")
        End Sub
    End Class

    Public Class Tables
        Public ReadOnly Property Count() As Integer
            Get
                Return 0
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As Object
            Throw New COMException("The selection is not in a table.")
        End Function
    End Class
End Namespace
