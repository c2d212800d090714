' Starts the application on a main form after marking the build as non-demo. It also finds an open
' MDI child window by style and an optional Guid tag.
Option Strict Off
Option Explicit On
Module basSubMain
    <STAThread()> _
    Public Sub main()
        ' A value of 1 makes CheckCurrentSystemExecute go on to the key checks instead of showing
        ' the demo warning.
        G_intVersion = 1
        G_MainForm = New frmMain
        Application.Run(G_MainForm)
    End Sub

    ''' <summary>
    ''' Returns the first child whose FormStyle matches and, when objSearch is given, whose Tag
    ''' equals it as a Guid, or Nothing if no child matches. Every MDI child is assumed to be a
    ''' FrmMdiChild.
    ''' </summary>
    Function SearchMDIChild(ByVal intstyle As Integer, Optional ByVal objSearch As Object = Nothing) As FrmMdiChild
        Dim frmChild As FrmMdiChild
        Dim frmTemp As System.Windows.Forms.Form
        Dim mfgChildGuid As System.Guid
        Dim bolSearch As Boolean

        If G_MainForm.MdiChildren.Length > 0 Then
            For Each frmTemp In G_MainForm.MdiChildren
                frmChild = frmTemp
                If frmChild.FormStyle = intstyle Then
                    If objSearch Is Nothing Then
                        bolSearch = True
                        Exit For
                    Else
                        mfgChildGuid = objSearch
                        If mfgChildGuid.CompareTo(frmChild.Tag) = 0 Then
                            bolSearch = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        If bolSearch Then
            SearchMDIChild = frmChild
        Else
            SearchMDIChild = Nothing
        End If
    End Function
End Module
