''' <summary>帮助 (help) menu of the main window.</summary>
Public Class HelpTests
    Inherits MainFormTest

    Private ReadOnly m_OldDir As String = Environment.CurrentDirectory
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "Settings.Tests " & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
        Environment.CurrentDirectory = m_Dir
    End Sub

    <Fact>
    Public Sub AMissingHelpFileIsReportedWithItsPath()
        G_RegInfo.strHelpPath = m_Dir
        m_Main.mnuZCPGHelp.PerformClick()
        Assert.Single(m_Boxes)
        Assert.Contains("zcpg.chm", m_Boxes(0))
        Assert.Equal(0, CInt(Member(m_Main, "m_iProc_HelpID")))
    End Sub

    <Fact>
    Public Sub TheWebsiteIsHandedToRundll32()
        Dim file As String = Path.Combine(m_Dir, "rundll32")
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "echo ""$@"" > """ & file & ".args""" & vbLf)
        Process.Start("chmod", "+x """ & file & """").WaitForExit()

        m_Main.mnuGoShpm.PerformClick()
        Assert.True(WaitFor(Function() IO.File.Exists(file & ".args") AndAlso New FileInfo(file & ".args").Length > 0))
        Assert.Equal("url.dll FileProtocolHandler www.softwarevendor.example", IO.File.ReadAllText(file & ".args").Trim())
    End Sub

    <Fact>
    Public Sub DongleLoginCountRefusesInTheDemoVersion()
        Assert.Equal(0, G_intVersion)
        ' As mnuNetZcpgNumInfo_Click shows it; disposed here, as the handler leaves it to the finalizer.
        Using dlg As New frmDogInfo
            dlg.ShowDialog()
        End Using
        Assert.Equal(New String() {"读取网络狗失败"}, m_Boxes.ToArray())
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Environment.CurrentDirectory = m_OldDir
        Try
            Directory.Delete(m_Dir, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
