''' <summary>
''' 工具 (tools): the helper programs are started from the program's folder. Each test puts
''' small scripts under the helpers' names beside WELSALIA.exe, which write their arguments down
''' (in the test's own folder) and end with a chosen exit code.
''' </summary>
Public Class ToolsTests
    Inherits ProjectFixture

    Public Sub New()
        MyBase.New(False)
    End Sub

    <Fact>
    Public Sub TableDesignerGetsTheProjectAndTheTableAndExitCodeOneAsksForAReload()
        Beside("TableDesigner.exe", 1)
        G_ProjectFileName = Path.Combine(DataDir, "my prj.zpg")

        Main.StartProcTblDesignEX("{0A}", "订单")

        Assert.False(Main.Enabled)
        Assert.Equal(New String() {G_ProjectFileName, "-tID={0A}", "-tNM=订单"}, ArgsOf("TableDesigner.exe"))
        Assert.True(WaitFor(Function() Member(Main, "m_ProcessTBDSN") Is Nothing))
        Assert.Equal(1, CInt(Member(Main, "m_ProcTBDSNRet")))
        Assert.True(CBool(Member(Main, "m_bActiveNow")))
    End Sub

    <Fact>
    Public Sub TableDesignerExitCodeElevenOnlyEnablesTheWindowAgain()
        Beside("TableDesigner.exe", 11)
        G_ProjectFileName = Path.Combine(DataDir, "a.zpg")

        CallPrivate(Main, "StartProcTblDesign")
        Assert.Equal(New String() {G_ProjectFileName}, ArgsOf("TableDesigner.exe"))
        Assert.True(WaitFor(Function() Member(Main, "m_ProcessTBDSN") Is Nothing))
        Assert.Equal(11, CInt(Member(Main, "m_ProcTBDSNRet")))

        CallPrivate(Main, "frmMain_Activated", Main, EventArgs.Empty)
        Assert.Equal(0, CInt(Member(Main, "m_ProcTBDSNRet")))
        Assert.True(Main.Enabled)
    End Sub

    <Fact>
    Public Sub AMissingTableDesignerIsReported()
        G_ProjectFileName = Path.Combine(DataDir, "a.zpg")
        Main.StartProcTblDesignEX("{0A}", "订单")
        Assert.True(WaitFor(Function() Boxes.Count > 0))
        Assert.Null(Member(Main, "m_ProcessTBDSN"))
        Assert.True(Main.Enabled)
        Assert.Equal(FormWindowState.Normal, Main.WindowState)
    End Sub

    <Fact>
    Public Sub FormulaToolAndPriceStartBesideTheProgram()
        Beside("FormulaTool.exe", 0)
        Beside("Price.exe", 0)
        CallPrivate(Main, "StartFormular", 2)
        CallPrivate(Main, "StartProcPrice", 2)
        Assert.Empty(ArgsOf("FormulaTool.exe").Where(Function(a) a <> ""))
        Assert.Empty(ArgsOf("Price.exe").Where(Function(a) a <> ""))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub TheCalculatorBesideTheProgramHandsOnToTheDesktopCalculator()
        ' The program runs in its folder, where the build puts calc.exe; the desktop's calculator is a script first on the path.
        Helper("xcalc", 0)
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", DataDir & ":" & strPath)
        Environment.CurrentDirectory = BinDir
        Try
            Main.mnuCalcTool.PerformClick()
            ArgsOf("xcalc")
        Finally
            Environment.SetEnvironmentVariable("PATH", strPath)
            Environment.CurrentDirectory = DataDir
        End Try
        Assert.Empty(Boxes)
    End Sub
End Class
