''' <summary>
''' Answers the dialogs and message boxes a program shows while a test drives it: a timer acts on
''' them as soon as they show up. FormulaTool.Tests and Price.Tests (linked) build on it.
''' </summary>
Public MustInherit Class FormDriver
    Protected ReadOnly m_timers As New List(Of Timer)
    Protected ReadOnly m_messages As New List(Of String)

    ''' <summary>Acts once on the first visible form that fits, as soon as the program shows it.</summary>
    Protected Sub WhenShown(ByVal fits As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        Dim tm As New Timer With {.Interval = 20}
        AddHandler tm.Tick, Sub()
                                For Each frm As Form In Application.OpenForms
                                    If frm.Visible AndAlso fits(frm) Then
                                        tm.Stop()
                                        act(frm)
                                        Return
                                    End If
                                Next
                            End Sub
        m_timers.Add(tm)
        tm.Start()
    End Sub

    ''' <summary>Answers the next message box and keeps its text.</summary>
    Protected Sub Answer(ByVal result As DialogResult)
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm",
                  Sub(f)
                      m_messages.Add(MessageText(f))
                      f.DialogResult = result
                  End Sub)
    End Sub

    Private Shared Function MessageText(ByVal f As Form) As String
        For Each fld In f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If fld.FieldType Is GetType(String) AndAlso fld.Name.Contains("text") Then Return CStr(fld.GetValue(f))
        Next
        Return f.Text
    End Function
End Class
