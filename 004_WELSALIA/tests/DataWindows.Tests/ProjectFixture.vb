<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window as basSubMain.main starts it (no key: demo version), with a new project made
''' from the shipped template by the steps of frmMain.zcpgGetNew and opened by MenuOpenClick_Sub.
''' Message boxes that come up are noted and closed.
''' Without a project (blnOpenProject False) the data folder holds Data, Template (a copy of the
''' shipped template) and Backup folders of its own, set in G_RegInfo for the project jobs.
''' </summary>
Public MustInherit Class ProjectFixture
    Implements IDisposable

    Protected Main As frmMain
    Protected ReadOnly Boxes As New List(Of String)
    ''' <summary>The button a message box is answered with; None closes it.</summary>
    Protected BoxAnswer As DialogResult = DialogResult.None
    Protected ReadOnly DataDir As String
    ''' <summary>The build's bin folder, with the shipped SysCommon.dat and templates.</summary>
    Protected ReadOnly BinDir As String
    Private Shared ReadOnly s_Temp As String = Path.GetTempPath()
    Private WithEvents m_BoxCloser As New Timer With {.Interval = 50}
    Private ReadOnly m_Dialogs As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly m_Beside As New List(Of String)

    Protected Sub New(Optional ByVal blnOpenProject As Boolean = True)
        Dim dir As String = Path.GetDirectoryName(GetType(ProjectFixture).Assembly.Location)
        Do Until File.Exists(Path.Combine(dir, "All.slnx"))
            dir = Path.GetDirectoryName(dir)
        Loop
        ' The program reads SysCommon.dat from the working directory: each test works on its own
        ' copy of the shipped one, beside its project.
        BinDir = Path.Combine(dir, "bin")
        DataDir = Path.Combine(s_Temp, "dw" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataDir)
        File.Copy(Path.Combine(BinDir, "SysCommon.dat"), Path.Combine(DataDir, "SysCommon.dat"))
        Environment.CurrentDirectory = DataDir

        StartMain()
        m_BoxCloser.Start()
        Try
            If blnOpenProject Then
                OpenNewProject(Path.Combine(BinDir, "Template"))
            Else
                For Each strSub As String In {"Data", "Template", "Backup"}
                    Directory.CreateDirectory(Path.Combine(DataDir, strSub))
                Next
                File.Copy(Path.Combine(BinDir, "Template", "新会计制度.tpl"), Path.Combine(DataDir, "Template", "新会计制度.tpl"))
                G_RegInfo.strSysDataPath = Path.Combine(DataDir, "Data")
                G_RegInfo.strTemplatePath = Path.Combine(DataDir, "Template")
                G_RegInfo.strSysBackupPath = Path.Combine(DataDir, "Backup")
            End If
        Catch
            ' xunit calls no Dispose after a failed constructor: stop the box closer here.
            Dispose()
            Throw
        End Try
    End Sub

    Protected Sub StartMain()
        G_intVersion = 1
        G_MainForm = New frmMain
        Main = G_MainForm
        Main.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>A new project from the shipped template, made and opened as frmMain does it.</summary>
    Private Sub OpenNewProject(ByVal strTemplatePath As String)
        G_RegInfo.strSysDataPath = DataDir
        G_RegInfo.strTemplatePath = strTemplatePath

        Dim tpl As String = Path.Combine(G_RegInfo.strTemplatePath, "新会计制度.tpl")
        ' The project is decrypted to %TEMP%\~<number>: each test takes its own number.
        Dim no As String = "DW" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim prj As String = Path.Combine(DataDir, no & ".zpg")
        Dim ds As New DataSet
        AddBasicPrjTables(ds, no)
        File.Copy(tpl, prj)
        AddWidthColumn(prj)
        Assert.Equal(0, GetTableData(prj, ds, New ArrayList({"TemplateInf", "TableInf", "FieldInf", "RowInf", "RelationInf", "PrintGroupInf"})))
        AddColumn(prj)
        AddMorePrjTables(ds)
        AddData(ds)
        AddSJ_MarPrjObjectTables(ds)
        AddReceiptTable(ds)
        Assert.Equal(0, NewDB(prj, ds, False))
        G_PrjUsedTemplate = tpl
        CallPrivate(Main, "MenuOpenClick_Sub", prj, "", "")
        Assert.Equal(prj, G_ProjectFileName)
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>Reads a table afresh from the project file (or another data file), as MenuOpenClick_Sub reads it.</summary>
    Protected Function ReadTable(ByVal strTable As String, Optional ByVal strFile As String = Nothing) As DataTable
        Dim ds As New DataSet
        Assert.Equal(0, GetTableData(If(strFile, G_ProjectFileName), ds, New ArrayList({strTable})))
        Return ds.Tables(strTable)
    End Function

    ''' <summary>A project file in the Data folder (started without a project).</summary>
    Protected Function DataFile(ByVal strNo As String) As String
        Return Path.Combine(DataDir, "Data", strNo & ".zpg")
    End Function

    ''' <summary>新建项目 as a user answers its three dialogs: number, template, project information.</summary>
    Protected Sub NewProject(ByVal strNo As String, ByVal strName As String)
        AnswerNewProject(strNo, strName)
        Main.mnuNewOpen.PerformClick()
        Application.DoEvents()
        Assert.Equal(DataFile(strNo), G_ProjectFileName)
    End Sub

    ''' <summary>The answers a user gives the dialogs of 新建项目: number, template, project information.</summary>
    Protected Sub AnswerNewProject(ByVal strNo As String, ByVal strName As String)
        WhenShown(Of frmNewPrj)(Sub(f)
                                    ' A user can type the number only into an enabled box.
                                    If f.txtPrjNo.Enabled Then f.txtPrjNo.Text = strNo
                                    f.btnOk.PerformClick()
                                End Sub)
        WhenShown(Of frmOpenTPL)(Sub(f) CType(f.Controls.Find("btnOk", True)(0), Button).PerformClick())
        WhenShown(Of frmPrjInfo)(Sub(f)
                                     f.txtPI_SubjectName.Text = strName
                                     f.txtPI_Evaluater.Text = "张三,李四"
                                     f.btnOk.PerformClick()
                                 End Sub)
    End Sub

    ''' <summary>Presses a button of a child window's toolbar (FrmMdiChild.AddMenuBtn).</summary>
    Protected Shared Sub PressButton(ByVal frm As FrmMdiChild, ByVal intTag As Integer)
        Dim btn As UserButton = frm.Controls.Find("PanelTool", True)(0).Controls.OfType(Of UserButton)().First(Function(b) CInt(b.Tag) = intTag)
        GetType(FrmMdiChild).GetMethod("BtnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(frm, {btn, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clicks a dialog button whose DialogResult closes the dialog in the order of .NET: the
    ''' form's Click handler first, then the close (Mono closes the dialog before the handler).
    ''' </summary>
    Protected Shared Sub ClickThenClose(ByVal dlg As Form, ByVal btn As Button)
        CallPrivate(dlg, btn.Name & "_Click", btn, EventArgs.Empty)
        dlg.DialogResult = btn.DialogResult
    End Sub

    Protected Shared Function CallPrivate(ByVal obj As Object, ByVal strName As String, ParamArray args() As Object) As Object
        Dim t As Type = obj.GetType()
        Do
            Dim m As Reflection.MethodInfo = t.GetMethods(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly) _
                .FirstOrDefault(Function(x) x.Name = strName AndAlso x.GetParameters().Length = args.Length)
            If m IsNot Nothing Then Return m.Invoke(obj, args)
            t = t.BaseType
        Loop
    End Function

    Protected Shared Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim f As Reflection.FieldInfo = target.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If f IsNot Nothing Then Return f.GetValue(target)
        Return target.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(target, Nothing)
    End Function

    ''' <summary>Types text into a grid cell through its editor, as the user does.</summary>
    Protected Shared Sub Type(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal col As Integer, ByVal text As String)
        grid.Select(row, col)
        Assert.True(grid.StartEditing(row, col))
        grid.Editor.Text = text
        grid.FinishEditing()
        Application.DoEvents()
    End Sub

    ''' <summary>Runs a command as its menu item or toolbar button does.</summary>
    Protected Shared Sub Run(ByVal cmd As C1.Win.C1Command.C1Command)
        CallPrivate(cmd, "Invoke", New Object() {Nothing})
        Application.DoEvents()
    End Sub

    ''' <summary>Pumps messages until the condition holds or fifteen seconds pass.</summary>
    Protected Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(15)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    ''' <summary>
    ''' A script under a helper program's name in the working directory, which writes its
    ''' arguments down (one a line) and ends with the exit code given.
    ''' </summary>
    Protected Sub Helper(ByVal name As String, ByVal exitCode As Integer)
        Dim file As String = Path.Combine(DataDir, name)
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > """ & file & ".args""" & vbLf & "exit " & exitCode & vbLf)
        Process.Start("chmod", "+x """ & file & """").WaitForExit()
    End Sub

    ''' <summary>A helper script (Helper) moved beside WELSALIA.exe, where the build puts the tools.</summary>
    Protected Sub Beside(ByVal name As String, ByVal exitCode As Integer)
        Helper(name, exitCode)
        Dim file As String = Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), name)
        IO.File.Delete(file)
        IO.File.Move(Path.Combine(DataDir, name), file)
        m_Beside.Add(file)
    End Sub

    Protected Function ArgsOf(ByVal name As String) As String()
        Dim file As String = Path.Combine(DataDir, name & ".args")
        Assert.True(WaitFor(Function() IO.File.Exists(file) AndAlso New FileInfo(file).Length > 0), name & " was not started")
        Return IO.File.ReadAllLines(file)
    End Function

    ''' <summary>Fills in a dialog of type T once it shows, as the user would.</summary>
    Protected Sub WhenShown(Of T As Form)(ByVal fill As Action(Of T))
        m_Dialogs.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) fill(CType(f, T))))
    End Sub

    Private Sub m_BoxCloser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_BoxCloser.Tick
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            Dim i As Integer = m_Dialogs.FindIndex(Function(d) d.Key Is f.GetType() AndAlso f.Visible)
            If i >= 0 Then
                Dim fill As Action(Of Form) = m_Dialogs(i).Value
                m_Dialogs.RemoveAt(i)
                ' Run after this tick, so message boxes the dialog shows are closed too.
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        fill(f)
                                                    Catch ex As Exception
                                                        Boxes.Add(ex.Message)
                                                    End Try
                                                    ' A dialog left open would wait for ever: note it and end it.
                                                    If f.Visible AndAlso f.DialogResult = DialogResult.None Then
                                                        Boxes.Add(f.GetType().Name & " left open")
                                                        f.Dispose()
                                                    End If
                                                End Sub))
            End If
            If f.GetType().Name.Contains("MessageBox") Then
                Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Boxes.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                If BoxAnswer = DialogResult.None Then f.Close() Else f.DialogResult = BoxAnswer
            End If
        Next
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Main.MdiChildren
            f.Dispose()
        Next
        G_ProjectFileName = ""
        G_DataSet = Nothing
        Main.Dispose()
        m_BoxCloser.Stop()
        For Each file As String In m_Beside
            IO.File.Delete(file)
        Next
        ' Connections the program leaves to the finalizer let go of the files before the next test.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Try
            Directory.Delete(DataDir, True)
        Catch
        End Try
    End Sub
End Class
