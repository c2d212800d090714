' Keeps up to ten change snapshots of a DataSet so that edits can be stepped back. Backup captures
' the pending changes and clears the add flag, and SetCanAdd sets it again. Add stores the
' snapshot only if SetCanAdd was called after the latest Backup. Undo applies the entry at the
' current position through basDBio.ReNewDataset and steps back one place without removing that
' entry.
Option Strict On
Public Class clsUndo

    Private Const UNDO_MAX_COUNT As Integer = 10

    Private m_UndoCollection As New Collection
    Private m_dsBackup As DataSet
    Private m_iPos As Integer = 0
    Private m_bAdd As Boolean = False

    ''' <summary>
    ''' This is the current position in the history, not the number of stored entries, which can be
    ''' higher after Undo.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return m_iPos
        End Get
    End Property

    Public Sub SetCanAdd()
        m_bAdd = True
    End Sub

    Public Sub Backup(ByVal objdataset As DataSet)
        If objdataset Is Nothing Then Return
        If objdataset.HasChanges() Then
            Try
                ' GetChanges copies only the changed rows, which may break relations with
                ' unchanged parent rows, so constraints are off during the copy. A failed copy
                ' leaves no snapshot.
                objdataset.EnforceConstraints = False
                m_dsBackup = objdataset.GetChanges
            Catch ex As Exception
                m_dsBackup = Nothing
            Finally
                objdataset.EnforceConstraints = True
            End Try
        Else
            m_dsBackup = Nothing
        End If
        m_bAdd = False
    End Sub

    Public Sub Add()
        Dim objDatSet As DataSet
        If m_bAdd = False Then Return
        ' When the history is full, the oldest entry (Collection index 1) is dropped. Otherwise
        ' entries above the position are discarded: with 5 entries at position 2, index 3 is
        ' removed three times, and the new entry makes the count 3.
        If m_iPos = UNDO_MAX_COUNT Then
            objDatSet = CType(m_UndoCollection.Item(1), DataSet)
            objDatSet = Nothing
            m_UndoCollection.Remove(1)
        Else
            If m_UndoCollection.Count > 0 Then
                If m_iPos < m_UndoCollection.Count Then
                    Dim i As Integer
                    Dim iCount As Integer = m_UndoCollection.Count
                    For i = m_iPos + 1 To iCount
                        objDatSet = CType(m_UndoCollection.Item(m_iPos + 1), DataSet)
                        objDatSet = Nothing
                        m_UndoCollection.Remove(m_iPos + 1)
                    Next
                End If
            End If
        End If
        m_UndoCollection.Add(m_dsBackup, Nothing, Nothing, Nothing)
        m_iPos = m_UndoCollection.Count
    End Sub

    Function Undo(ByRef objDataSet As DataSet) As String
        Dim objdata As DataSet
        Dim sMsg As String = ""
        If m_iPos > 0 Then
            objdata = CType(m_UndoCollection.Item(m_iPos), DataSet)

            ' Pending edits are rejected first. An entry that is Nothing, meaning there were no
            ' changes at backup time, is undone by that rejection alone.
            objDataSet.RejectChanges()
            If Not objdata Is Nothing Then
                basDBio.ReNewDataset(objDataSet, objdata)
            End If
            m_iPos = m_iPos - 1

        End If
        Return sMsg
    End Function

    Sub Clear()
        If m_UndoCollection.Count > 0 Then
            Dim iLast As Integer = m_UndoCollection.Count
            Dim i As Integer
            For i = 1 To iLast
                m_UndoCollection.Remove(1)
            Next
        End If
        m_iPos = 0
    End Sub
End Class
