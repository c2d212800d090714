<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the main window as basSubMain.main does (it falls to the demo version: no dongle here),
''' notes and closes the message boxes that come up, and reaches frmMain's private members by name.
''' </summary>
Public MustInherit Class MainFormTest
    Implements IDisposable

    Protected m_Main As frmMain
    Protected ReadOnly m_Boxes As New List(Of String)
    Private WithEvents m_BoxCloser As New Timer With {.Interval = 100}

    Protected Sub New()
        G_ProjectFileName = ""
        StartMain()
        m_BoxCloser.Start()
    End Sub

    Protected Sub StartMain()
        G_intVersion = 1
        G_MainForm = New frmMain
        m_Main = G_MainForm
        m_Main.Show()
        Application.DoEvents()
    End Sub

    Private Sub m_BoxCloser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_BoxCloser.Tick
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If f.GetType().Name.Contains("MessageBox") Then
                Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                m_Boxes.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                f.Close()
            End If
        Next
    End Sub

    Protected Shared Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim f As Reflection.FieldInfo = target.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If f IsNot Nothing Then Return f.GetValue(target)
        Return target.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(target, Nothing)
    End Function

    Protected Shared Function Run(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim m As Reflection.MethodInfo = target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        Return m.Invoke(target, args)
    End Function

    ''' <summary>Pumps messages until the condition holds or five seconds pass.</summary>
    Protected Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(5)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        m_BoxCloser.Stop()
        G_ProjectFileName = ""
        m_Main.Dispose()
    End Sub
End Class
