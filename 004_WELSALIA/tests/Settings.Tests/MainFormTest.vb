<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the main window as basSubMain.main does (it falls to the demo version: no dongle here),
''' notes and closes the message boxes that come up, and reaches frmMain's private members by name.
''' </summary>
Public MustInherit Class MainFormTest
    Implements IDisposable

    Protected m_Main As frmMain
    Protected ReadOnly m_Boxes As New List(Of String)
    ''' <summary>The button the message boxes are answered with; None closes them.</summary>
    Protected m_Answer As DialogResult = DialogResult.None
    ''' <summary>Dialogs of these types get filled in and confirmed as the user would.</summary>
    Protected ReadOnly m_Fill As New Dictionary(Of Type, Action(Of Form))
    Protected m_DataDir As String
    ' Dialogs closed here are disposed with the test: the program leaves them to the finalizer,
    ' which would run only at the runner's unload, after their owners are gone.
    Private ReadOnly m_Closed As New List(Of Form)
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
                m_Closed.Add(f)
                Dim answer As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = m_Answer)
                If m_Answer <> DialogResult.None AndAlso answer IsNot Nothing Then answer.PerformClick() Else f.Close()
            ElseIf m_Fill.ContainsKey(f.GetType()) AndAlso f.Visible Then
                Dim fill As Action(Of Form) = m_Fill(f.GetType())
                m_Fill.Remove(f.GetType())
                m_Closed.Add(f)
                fill(f)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes a project from the template in bin/Template (新会计制度.tpl) by the steps of frmMain.zcpgGetNew (in a
    ''' data folder of its own) and opens it through MenuOpenClick_Sub, as 打开项目 does.
    ''' </summary>
    Protected Function OpenProject() As String
        Dim root As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until IO.File.Exists(Path.Combine(root.FullName, "All.slnx"))
            root = root.Parent
        Loop
        ' The project folder holds copies of the built SysCommon.dat (the new project takes its
        ' income tables from it, in the working directory) and template.
        m_DataDir = Path.Combine(Path.GetTempPath(), "Settings.Tests prj " & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(m_DataDir, "Template"))
        IO.File.Copy(Path.Combine(root.FullName, "bin", "SysCommon.dat"), Path.Combine(m_DataDir, "SysCommon.dat"))
        Dim tpl As String = Path.Combine(m_DataDir, "Template", "新会计制度.tpl")
        IO.File.Copy(Path.Combine(root.FullName, "bin", "Template", "新会计制度.tpl"), tpl)
        Environment.CurrentDirectory = m_DataDir
        G_RegInfo.strSysDataPath = m_DataDir
        G_RegInfo.strTemplatePath = Path.GetDirectoryName(tpl)
        ' The program decrypts into the temporary folder under the file's own name: one of its own.
        Dim no As String = "S" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim prj As String = Path.Combine(m_DataDir, no & ".zpg")
        Dim ds As New DataSet
        AddBasicPrjTables(ds, no)
        IO.File.Copy(tpl, prj)
        AddWidthColumn(prj)
        Assert.Equal(0, GetTableData(prj, ds, New ArrayList({"TemplateInf", "TableInf", "FieldInf", "RowInf", "RelationInf", "PrintGroupInf"})))
        AddColumn(prj)
        AddMorePrjTables(ds)
        AddData(ds)
        AddSJ_MarPrjObjectTables(ds)
        AddReceiptTable(ds)
        Assert.Equal(0, NewDB(prj, ds, False))
        G_PrjUsedTemplate = tpl
        Run(m_Main, "MenuOpenClick_Sub", prj, "", "")
        Assert.Equal(prj, G_ProjectFileName)
        Return prj
    End Function

    Protected Shared Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim f As Reflection.FieldInfo = target.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If f IsNot Nothing Then Return f.GetValue(target)
        Return target.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(target, Nothing)
    End Function

    Protected Shared Function Run(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim m As Reflection.MethodInfo = target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        Return m.Invoke(target, args)
    End Function

    ''' <summary>Pumps messages until the condition holds or fifteen seconds pass.</summary>
    Protected Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(15)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        m_BoxCloser.Stop()
        For Each f As Form In m_Closed
            f.Dispose()
        Next
        For Each f As Form In m_Main.MdiChildren
            f.Dispose()
        Next
        G_ProjectFileName = ""
        G_DataSet = Nothing
        m_Main.Dispose()
        If m_DataDir IsNot Nothing Then
            Try
                Directory.Delete(m_DataDir, True)
            Catch ex As IOException
            End Try
        End If
    End Sub
End Class
