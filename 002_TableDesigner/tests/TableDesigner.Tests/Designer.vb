<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window as a user drives it: a command runs its own handler, and each dialog it opens
''' is answered by the action queued for that dialog's type. Message boxes (Mono's MessageBoxForm)
''' are noted and answered with BoxAnswer. Templates go to a fresh temporary template folder.
''' </summary>
Public Class Designer
    Implements IDisposable

    Public ReadOnly Main As frmTableDsnMain
    Public ReadOnly Folder As String
    Public ReadOnly Boxes As New List(Of String)
    Public BoxAnswer As DialogResult = DialogResult.OK
    Private ReadOnly m_Answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private WithEvents m_Timer As New Timer With {.Interval = 50}
    ' The window writes its settings to the machine's registry when it closes; they are put back.
    Private Const SETTINGS As String = "SOFTWARE\VELSANIA\TableRelation1.0"
    Private ReadOnly m_Settings As Dictionary(Of String, Object)

    ''' <summary>With a project file (and table id/name) the window starts as WELSALIA starts it.</summary>
    Public Sub New(Optional ByVal project As String = "", Optional ByVal tableId As String = Nothing, Optional ByVal tableName As String = Nothing)
        Folder = IO.Path.Combine(IO.Path.GetTempPath(), "td-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SETTINGS)
            If key IsNot Nothing Then m_Settings = key.GetValueNames().ToDictionary(Function(n) n, Function(n) key.GetValue(n))
        End Using
        G_FromZCPGFileName = project
        G_FromZCPGTableId = tableId
        G_FromZCPGTableNm = tableName
        Main = New frmTableDsnMain
        Main.Show()
        Application.DoEvents()
        G_RegInfo.strTplSavePath = Folder
        m_Timer.Start()
    End Sub

    ''' <summary>Queues the answer to the next dialog of type T.</summary>
    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        m_Answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) f.GetType() Is GetType(T), Sub(f) act(DirectCast(f, T))))
    End Sub

    ''' <summary>Queues the answer to the next dialog of this title (Mono's own print and file dialogs).</summary>
    Public Sub Answer(ByVal title As String, ByVal act As Action(Of Form))
        m_Answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) f.Text = title, act))
    End Sub

    ''' <summary>Runs a handler of the main window by name, as its command or event would.</summary>
    Public Function Run(ByVal handler As String, ByVal ParamArray args() As Object) As Object
        Dim m As Reflection.MethodInfo = GetType(frmTableDsnMain).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        Dim a(m.GetParameters().Length - 1) As Object
        args.CopyTo(a, 0)
        Try
            Return m.Invoke(Main, a)
        Catch ex As Reflection.TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse f Is Main Then Continue For
            If f.GetType().Name.Contains("MessageBox") Then
                Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Boxes.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                f.DialogResult = BoxAnswer
                Continue For
            End If
            Dim i As Integer = m_Answers.FindIndex(Function(p) p.Key(f))
            If i >= 0 Then
                Dim act As Action(Of Form) = m_Answers(i).Value
                m_Answers.RemoveAt(i)
                f.BeginInvoke(act, f)
            End If
        Next
    End Sub

    ''' <summary>File > New through frmTEInfo, as a user names the new template.</summary>
    Public Sub NewTemplate(ByVal name As String)
        Answer(Of frmTEInfo)(Sub(f)
                                 f.txtTE_name.Text = name
                                 f.btnOK.PerformClick()
                             End Sub)
        Run("cmdFileNew_Click")
    End Sub

    ''' <summary>Puts the table grid's cursor on a row, as a click on it does.</summary>
    Public Sub SelectTable(ByVal row As Integer)
        Main.c1fgTblView.Focus()
        Main.c1fgTblView.Select(row, 2)
        Run("c1fgTblView_EnterCell")
    End Sub

    ''' <summary>Clicks an item of the main menu; under Mono the open menu takes the focus first.</summary>
    Public Sub MenuClick(ByVal menu As String, ByVal item As String)
        Dim m As ToolStripMenuItem = Main.C1MainMenu1.Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text.StartsWith(menu))
        m.ShowDropDown()
        m.DropDown.Focus()
        m.DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text.StartsWith(item)).PerformClick()
        m.HideDropDown()
    End Sub

    ''' <summary>Table > New table through frmTBInfo.</summary>
    Public Sub InsertTable(ByVal row As Integer, ByVal name As String)
        SelectTable(row)
        Answer(Of frmTBInfo)(Sub(f)
                                 f.txtTB_name.Text = name
                                 f.btnOK.PerformClick()
                             End Sub)
        Run("cmdNewTbl_Click")
    End Sub

    Public Function Table(ByVal name As String) As DataRow
        Return m_dataSet.Tables("TableInf").Select("TBUName='" & name & "'").Single()
    End Function

    Public Function TableNames() As List(Of String)
        Dim names As New List(Of String)
        For r As Integer = 1 To Main.c1fgTblView.Rows.Count - 1
            Dim s As String = CString(Main.c1fgTblView(r, 2), "")
            If s = "" Then Exit For
            names.Add(s)
        Next
        Return names
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        Main.Dispose()
        ' A closed window drops the shared data set, as the program does before it ends.
        m_dataSet = New DataSet
        G_FromZCPGFileName = ""
        G_FromZCPGTableId = Nothing
        G_FromZCPGTableNm = Nothing
        G_ReturnVal = 0
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(SETTINGS, False)
        If m_Settings IsNot Nothing Then
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(SETTINGS)
                For Each v As KeyValuePair(Of String, Object) In m_Settings
                    key.SetValue(v.Key, v.Value)
                Next
            End Using
        End If
        Try
            IO.Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
