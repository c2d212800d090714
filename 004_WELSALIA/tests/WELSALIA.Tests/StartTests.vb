<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start of WELSALIA as basSubMain.main does it: no dongle answers here, so the main window
''' falls to the demo version, and a command behind the licence check refuses.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly m_Main As frmMain
    Private ReadOnly m_Boxes As New List(Of String)
    Private WithEvents m_BoxCloser As New Timer With {.Interval = 100}

    Public Sub New()
        G_intVersion = 1
        G_MainForm = New frmMain
        m_Main = G_MainForm
    End Sub

    ''' <summary>Notes the text of each message box that comes up (Mono's MessageBoxForm) and closes it.</summary>
    Private Sub m_BoxCloser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_BoxCloser.Tick
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If f.GetType().Name.Contains("MessageBox") Then
                Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                m_Boxes.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                f.Close()
            End If
        Next
    End Sub

    <Fact>
    Public Sub MainWindowLoadsAsDemoVersionWithoutAKey()
        m_Main.Show()
        Application.DoEvents()

        Assert.Equal(0, G_intVersion)
        Assert.Contains("演示版", m_Main.Text)
        Assert.Same(m_Main, G_MainForm)
        Assert.NotNull(m_Main.Menu)
        Assert.False(m_Main.Timer2.Enabled)
    End Sub

    <Fact>
    Public Sub GuardedCommandRefusesInDemoVersion()
        m_Main.Show()
        Application.DoEvents()
        G_ProjectFileName = "open.zpg"

        m_BoxCloser.Start()
        m_Main.mnuPrintBlank_Cos.PerformClick()
        m_BoxCloser.Stop()

        Assert.Equal(New String() {MSG_DEMO_VERSION}, m_Boxes.ToArray())
        Assert.Empty(m_Main.MdiChildren)
        Assert.Equal(1, CheckCurrentSystemExecute(False))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        G_ProjectFileName = ""
        m_Main.Dispose()
    End Sub
End Class
