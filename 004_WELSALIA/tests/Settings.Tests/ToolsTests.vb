''' <summary>
''' 工具 (tools): the helper programs are started from the working directory. Each test works in
''' a folder of its own holding small scripts under the helpers' names, which write their
''' arguments down and end with a chosen exit code.
''' </summary>
Public Class ToolsTests
    Inherits MainFormTest

    Private ReadOnly m_OldDir As String = Environment.CurrentDirectory
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "Settings.Tests " & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
        Environment.CurrentDirectory = m_Dir
    End Sub

    Private Sub Helper(ByVal name As String, ByVal exitCode As Integer)
        Dim file As String = Path.Combine(m_Dir, name)
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & file & ".args""" & vbLf & "exit " & exitCode & vbLf)
        Process.Start("chmod", "+x """ & file & """").WaitForExit()
    End Sub

    Private Function ArgsOf(ByVal name As String) As String()
        Dim file As String = Path.Combine(m_Dir, name & ".args")
        Assert.True(WaitFor(Function() IO.File.Exists(file) AndAlso New FileInfo(file).Length > 0), name & " was not started")
        Return IO.File.ReadAllLines(file)
    End Function

    <Fact>
    Public Sub TableDesignerGetsTheProjectAndTheTableAndExitCodeOneAsksForAReload()
        Helper("TableDesigner.exe", 1)
        G_ProjectFileName = Path.Combine(m_Dir, "my prj.zpg")

        m_Main.StartProcTblDesignEX("{0A}", "订单")

        Assert.False(m_Main.Enabled)
        Assert.Equal(New String() {G_ProjectFileName, "-tID={0A}", "-tNM=订单"}, ArgsOf("TableDesigner.exe"))
        Assert.True(WaitFor(Function() Member(m_Main, "m_ProcessTBDSN") Is Nothing))
        Assert.Equal(1, CInt(Member(m_Main, "m_ProcTBDSNRet")))
        Assert.True(CBool(Member(m_Main, "m_bActiveNow")))
    End Sub

    <Fact>
    Public Sub TableDesignerExitCodeElevenOnlyEnablesTheWindowAgain()
        Helper("TableDesigner.exe", 11)
        G_ProjectFileName = Path.Combine(m_Dir, "a.zpg")

        Run(m_Main, "StartProcTblDesign")
        Assert.Equal(New String() {G_ProjectFileName}, ArgsOf("TableDesigner.exe"))
        Assert.True(WaitFor(Function() Member(m_Main, "m_ProcessTBDSN") Is Nothing))
        Assert.Equal(11, CInt(Member(m_Main, "m_ProcTBDSNRet")))

        Run(m_Main, "frmMain_Activated", m_Main, EventArgs.Empty)
        Assert.Equal(0, CInt(Member(m_Main, "m_ProcTBDSNRet")))
        Assert.True(m_Main.Enabled)
    End Sub

    <Fact>
    Public Sub AMissingTableDesignerIsReported()
        G_ProjectFileName = Path.Combine(m_Dir, "a.zpg")
        m_Main.StartProcTblDesignEX("{0A}", "订单")
        Assert.True(WaitFor(Function() m_Boxes.Count > 0))
        Assert.Null(Member(m_Main, "m_ProcessTBDSN"))
    End Sub

    <Fact>
    Public Sub FormulaToolAndPriceStartFromTheWorkingDirectory()
        Helper("FormulaTool.exe", 0)
        Helper("Price.exe", 0)
        Run(m_Main, "StartFormular", 2)
        Run(m_Main, "StartProcPrice", 2)
        Assert.Empty(ArgsOf("FormulaTool.exe").Where(Function(a) a <> ""))
        Assert.Empty(ArgsOf("Price.exe").Where(Function(a) a <> ""))
        Assert.Empty(m_Boxes)
    End Sub

    <Fact>
    Public Sub WithoutACalculatorTheCommandFailsQuietlyAndCanBeClickedAgain()
        m_Main.mnuCalcTool.PerformClick()
        Assert.Null(Member(m_Main, "m_ProcessCalc"))
        Assert.True(m_Main.cmdCalcTool.Enabled)
        Assert.Empty(m_Boxes)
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
