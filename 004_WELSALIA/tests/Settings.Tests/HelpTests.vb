''' <summary>帮助 (help) menu of the main window.</summary>
Public Class HelpTests
    Inherits ProjectFixture

    Public Sub New()
        ' The fixture is started with False, as in the other settings tests.
        MyBase.New(False)
    End Sub

    <Fact>
    Public Sub AMissingHelpFileIsReportedWithItsPath()
        ' DataDir has no zcpg.chm, so the only box names that file, and m_iProc_HelpID stays 0.
        G_RegInfo.strHelpPath = DataDir
        Main.mnuZCPGHelp.PerformClick()
        Assert.Single(Boxes)
        Assert.Contains("zcpg.chm", Boxes(0))
        Assert.Equal(0, CInt(Member(Main, "m_iProc_HelpID")))
    End Sub

    <Fact>
    Public Sub TheBuiltHelpFileIsHandedToTheDesktopOpener()
        ' The desktop's opener is a script first on the path.
        Helper("xdg-open", 0)
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", DataDir & ":" & strPath)
        G_RegInfo.strHelpPath = BinDir
        Try
            Main.mnuZCPGHelp.PerformClick()
            ' The help file is passed as the single argument, taken from strHelpPath plus
            ' help/zcpg.chm.
            Assert.Equal(New String() {Path.Combine(BinDir, "help", "zcpg.chm")}, ArgsOf("xdg-open"))
        Finally
            ' PATH is restored in Finally so later tests find the usual programs.
            Environment.SetEnvironmentVariable("PATH", strPath)
        End Try
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub TheWebsiteIsHandedToRundll32()
        Helper("rundll32", 0)
        Main.mnuGoShpm.PerformClick()
        ' The site address goes to rundll32 through url.dll's FileProtocolHandler as three
        ' arguments.
        Assert.Equal("url.dll FileProtocolHandler www.softwarevendor.example", String.Join(" ", ArgsOf("rundll32")))
    End Sub

    <Fact>
    Public Sub DongleLoginCountRefusesInTheDemoVersion()
        ' G_intVersion 0 is the demo version assumed by the expected refusal message.
        Assert.Equal(0, G_intVersion)
        ' As mnuNetZcpgNumInfo_Click shows it; disposed here, as the handler leaves it to the finalizer.
        Using dlg As New frmDogInfo
            dlg.ShowDialog()
        End Using
        Assert.Equal(New String() {"读取网络狗失败"}, Boxes.ToArray())
    End Sub
End Class
