''' <summary>
''' Undo/redo history of the table windows: each step is the Collection of StructUndoCell entries
''' one edit recorded. Undo hands back the latest step and moves it to the redo side; Redo hands
''' back the step undone last. Adding a new step drops what could be redone.
''' </summary>
Public Class clsUndo
    Private ReadOnly m_Undo As New List(Of Collection)
    Private ReadOnly m_Redo As New List(Of Collection)

    Public ReadOnly Property AllowUndo() As Boolean
        Get
            Return m_Undo.Count > 0
        End Get
    End Property

    Public ReadOnly Property AllowRedo() As Boolean
        Get
            Return m_Redo.Count > 0
        End Get
    End Property

    Public Sub Add(ByVal colStep As Collection)
        If colStep Is Nothing OrElse colStep.Count = 0 Then Exit Sub
        m_Undo.Add(colStep)
        m_Redo.Clear()
    End Sub

    Public Sub Undo(ByRef colStep As Collection)
        colStep = New Collection
        If m_Undo.Count = 0 Then Exit Sub
        colStep = m_Undo(m_Undo.Count - 1)
        m_Undo.RemoveAt(m_Undo.Count - 1)
        m_Redo.Add(colStep)
    End Sub

    Public Sub Redo(ByRef colStep As Collection)
        colStep = New Collection
        If m_Redo.Count = 0 Then Exit Sub
        colStep = m_Redo(m_Redo.Count - 1)
        m_Redo.RemoveAt(m_Redo.Count - 1)
        m_Undo.Add(colStep)
    End Sub

    Public Sub Clear()
        m_Undo.Clear()
        m_Redo.Clear()
    End Sub
End Class
