Option Explicit On 

Imports Microsoft.VisualBasic
Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' Entry point and the globals filled from the command line.
''' </summary>
Module basMain

    ''' <summary>
    ''' Main returns this as the process exit code after the main form closes.
    ''' </summary>
    Public G_ReturnVal As Integer = 0
    Public G_FromZCPGFileName As String = ""
    Public G_FromZCPGTableId As String
    Public G_FromZCPGTableNm As String
    Public G_FromTblViewIndex As String

    <STAThread()> _
    Public Function Main(ByVal CmdArgs() As String) As Integer

        'Only Running On One Device if the program is running
        Dim tblProcess() As Process

        Dim procIndex As Integer

        'Bring one prog to activity if it has been running
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then

            ' UBound above 0 means at least two processes share this name. This one then activates
            ' the other instance's window and returns without opening a form.
            tblProcess = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)

            Dim procHwnd As IntPtr

            For procIndex = 0 To UBound(tblProcess)
                procHwnd = tblProcess(procIndex).MainWindowHandle
                ' This process has not shown a form yet, so its handle is zero and it is skipped.
                ' Only the first process with a window is activated.
                If procHwnd.ToInt32 <> 0 Then
                    Dim WindowTitle As String
                    WindowTitle = tblProcess(procIndex).MainWindowTitle
                    AppActivate(WindowTitle)
                    Exit For
                End If
            Next

        Else

            'Debug For File, Do it at first statment
            'copy the files in bin file folder to debug file fodler 
            'if needed to debug the prog use debug mode
            CreateDebugFile()

            Dim frmTempTableMain As New frmTableDsnMain

            'B插入开始处（原来的代码）
            If CmdArgs.Length > 0 Then
                Dim arg As String
                For Each arg In CmdArgs
                    ' "-tID=" and "-tNM=" take the text after index 5. For example, "-tID=abc"
                    ' gives "abc". Other "-t" arguments are ignored.
                    If arg.StartsWith("-t") Then
                        Dim argKey As String = Mid(arg, 3, 3)
                        If argKey = "ID=" Then
                            G_FromZCPGTableId = arg.Substring(5)
                        ElseIf argKey = "NM=" Then
                            G_FromZCPGTableNm = arg.Substring(5)
                        End If
                    ElseIf G_FromZCPGFileName.Length = 0 Then
                        G_FromZCPGFileName = arg
                    End If
                Next

                ' The table name is shown when one was passed; otherwise the project file name is
                ' shown.
                If G_FromZCPGTableNm <> "" Then
                    MsgBox("修改表：" + G_FromZCPGTableNm + Chr(13) + "注意：修改完成后可直接关闭模版工具来保存修改！", MsgBoxStyle.Information, G_FromZCPGTableNm)
                Else
                    MsgBox("项目文件：" + G_FromZCPGFileName + "调用模版工具！" + Chr(13) + "注意：修改完成后可直接关闭模版工具来保存修改！", MsgBoxStyle.Information)
                End If

                'UPD 2006/2/10: 解决项目文件名中或表名中含有空格，被去掉的问题
                G_FromZCPGFileName = RTrim$(G_FromZCPGFileName)
            End If

            ' Blocks until the main form closes, so G_ReturnVal is read only after that.
            Application.Run(frmTempTableMain)

        End If

        Return G_ReturnVal

    End Function

End Module
