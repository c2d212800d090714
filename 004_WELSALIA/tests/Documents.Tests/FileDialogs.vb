''' <summary>Answers the file dialog that Mono's WinForms shows next, as a user choosing a file would.</summary>
Friend Module FileDialogs
    Public Function AnswerFileDialog(ByVal strFile As String) As Timer
        Dim t As New Timer With {.Interval = 200}
        Dim seen As Integer = 0
        AddHandler t.Tick,
            Sub()
                Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "DialogForm" AndAlso x.Visible)
                If frm Is Nothing Then Return
                seen += 1
                If seen < 3 Then Return
                t.Stop()
                Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim dlg As Object = frm.GetType().GetField("owner", flags).GetValue(frm)
                ' What Mono's dialog keeps when a file is chosen; its close then counts as OK.
                GetType(FileDialog).GetField("fileNames", flags).SetValue(dlg, New String() {strFile})
                GetType(FileDialog).GetField("disable_form_closed_event", flags).SetValue(dlg, True)
                frm.DialogResult = DialogResult.OK
            End Sub
        t.Start()
        Return t
    End Function
End Module
