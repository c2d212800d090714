Imports Microsoft.Win32

''' <summary>
''' 系统设置: the dialog stores its choices in G_RegInfo, the exit writes them to the registry
''' (WriteToReg) and the next start reads them back (ReadFromReg in frmMain_Load). The registry
''' keys the program writes are put back as they were after each test.
''' </summary>
Public Class SystemSettingTests
    Inherits ProjectFixture

    ''' <summary>
    ''' These are the registry keys the program writes. Their values are copied in the constructor
    ''' and written back in Dispose.
    ''' </summary>
    Private Shared ReadOnly Keys() As String = {"SOFTWARE\VELSANIA\ZCPG1.5", "SOFTWARE\VELSANIA"}
    ''' <summary>
    ''' For each key, this maps value name to value as it stood before the test.
    ''' </summary>
    Private ReadOnly m_Saved As New Dictionary(Of String, Dictionary(Of String, Object))

    Public Sub New()
        MyBase.New(False)
        For Each k As String In Keys
            Dim values As New Dictionary(Of String, Object)
            ' CreateSubKey opens the key or creates it, so the copy works even where the key did
            ' not exist yet.
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(k)
                For Each n As String In key.GetValueNames()
                    values(n) = key.GetValue(n)
                Next
            End Using
            m_Saved(k) = values
        Next
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndReadBackAtTheNextStart()
        Dim dlg As New frmSystemSetting
        dlg.Show()
        Application.DoEvents()
        ' Each choice is set to the opposite of what the dialog shows, so the readback after the
        ' restart can only pass if the change was stored.
        Dim subtotal As Boolean = Not dlg.chkSubtotal.Checked
        Dim yuan As Boolean = Not dlg.rbtYuan.Checked
        dlg.chkSubtotal.Checked = subtotal
        ' Yuan and fen are a radio pair, so checking one clears the other, as checked after the
        ' restart.
        If yuan Then dlg.rbtYuan.Checked = True Else dlg.rbtFen.Checked = True
        dlg.rdbBakRec_20.Checked = True
        dlg.txtPGjigou.Text = "测试评估机构"
        dlg.btnOk.PerformClick()
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        dlg.Dispose()

        ' WriteToReg is run as the exit runs it. The main window is then disposed and G_RegInfo
        ' cleared, so StartMain has to read every setting back from the registry.
        CallPrivate(Main, "WriteToReg")
        Main.Dispose()
        G_RegInfo = Nothing
        StartMain()

        dlg = New frmSystemSetting
        dlg.Show()
        Application.DoEvents()
        Assert.Equal(subtotal, dlg.chkSubtotal.Checked)
        Assert.Equal(yuan, dlg.rbtYuan.Checked)
        Assert.Equal(Not yuan, dlg.rbtFen.Checked)
        Assert.Equal("测试评估机构", dlg.txtPGjigou.Text)
        dlg.Dispose()
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub CancelLeavesTheStoredSettings()
        Dim before As Integer = G_RegInfo.intSysSubtotal
        Dim dlg As New frmSystemSetting
        dlg.Show()
        Application.DoEvents()
        dlg.chkSubtotal.Checked = Not dlg.chkSubtotal.Checked
        dlg.btnCancel.PerformClick()
        Assert.Equal(DialogResult.Cancel, dlg.DialogResult)
        dlg.Dispose()
        ' Cancel leaves G_RegInfo unchanged, whatever was ticked in the dialog.
        Assert.Equal(before, G_RegInfo.intSysSubtotal)
    End Sub

    <Fact>
    Public Sub AnIntervalOutsideTenToHundredTwentyMinutesIsStoredAsTen()
        Dim dlg As New frmSystemSetting
        dlg.Show()
        Application.DoEvents()
        dlg.chbIsDuBk.Checked = True
        ' Five minutes is below the 10–120 range. OK shows a message, waited for with WaitFor,
        ' then stores 10 and writes 10 back into the text box, and m_blnClose is True.
        dlg.txtTimeInterval.Text = "5"
        dlg.btnOk.PerformClick()
        Assert.True(WaitFor(Function() Boxes.Count > 0))
        Assert.Equal(10, G_RegInfo.intSysBackupTimeinterval)
        Assert.Equal("10", dlg.txtTimeInterval.Text)
        Assert.True(CBool(Member(dlg, "m_blnClose")))
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Fewer backup records (10 to 5): each project's automatic backups in DataBack.zbk are trimmed
    ''' to its own newest five (ten and seven rows), renumbered from 1; a project with fewer keeps all.
    ''' </summary>
    <Fact>
    Public Sub FewerBackupRecordsTrimEachProjectOnItsOwn()
        ' Random project numbers keep these rows apart from any others already in DataBack.zbk.
        Dim strFull As String = "F" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim strMid As String = "M" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim strFew As String = "G" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim dt As DataTable = GetBkUpTblDat()
        For i As Integer = 1 To 19
            Dim dr As DataRow = dt.NewRow()
            dr("BKGUID") = Guid.NewGuid()
            ' For i 1–10 the project is strFull with index 1–10, for 11–17 strMid with 1–7, and
            ' for 18–19 strFew with 1–2. The mark "#i" keeps the order in which the rows were
            ' made.
            dr("BKIndex") = If(i <= 10, i, If(i <= 17, i - 10, i - 17))
            dr("BKPrjNo") = If(i <= 10, strFull, If(i <= 17, strMid, strFew))
            dr("BKXMLDataType") = 0
            dr("BKMarkDescribe") = "#" & i
            dt.Rows.Add(dr)
        Next
        ' The rows are written to DataBack.zbk, and the records setting is set to 10 so that
        ' choosing 5 means fewer.
        Assert.Equal(0, SaveBKDB())
        G_RegInfo.intSysBackupRecords = 10
        BoxAnswer = DialogResult.Yes

        Dim dlg As New frmSystemSetting
        dlg.Show()
        Application.DoEvents()
        dlg.rdbBakRec_5.Checked = True
        dlg.btnOk.PerformClick()
        dlg.Dispose()

        Dim saved As DataTable = ReadTable(M_STRBKUPTBLNM, Path.Combine(G_RegInfo.strSysBackupPath, "DataBack.zbk"))
        ' Each row of a project becomes BKIndex followed by its mark, sorted by BKIndex.
        Dim rows = Function(no As String) saved.Select("BKPrjNo='" & no & "'", "BKIndex").Select(Function(r) r("BKIndex") & CStr(r("BKMarkDescribe"))).ToArray()
        ' strFull keeps #6–#10 renumbered 1–5 and strMid keeps #13–#17, while strFew's two rows
        ' stay as 1 and 2.
        Assert.Equal({"1#6", "2#7", "3#8", "4#9", "5#10"}, rows(strFull))
        Assert.Equal({"1#13", "2#14", "3#15", "4#16", "5#17"}, rows(strMid))
        Assert.Equal({"1#18", "2#19"}, rows(strFew))
        Assert.Equal(5, G_RegInfo.intSysBackupRecords)
    End Sub

    Public Overrides Sub Dispose()
        ' The base fixture is disposed first; then, for each key, added values are deleted and the
        ' saved ones written back.
        MyBase.Dispose()
        For Each k As String In Keys
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(k)
                For Each n As String In key.GetValueNames()
                    If Not m_Saved(k).ContainsKey(n) Then key.DeleteValue(n)
                Next
                For Each pair As KeyValuePair(Of String, Object) In m_Saved(k)
                    key.SetValue(pair.Key, pair.Value)
                Next
            End Using
        Next
    End Sub
End Class
