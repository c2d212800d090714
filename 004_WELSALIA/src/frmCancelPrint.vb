''' <summary>
''' Shows a progress box while a print job runs on another thread. It listens to the preview form's
''' ThreadDone event, and each page notice updates the name and page labels and brings the box into
''' view. The Cancel button raises a flag and closes the box, and the print side reads that flag
''' through IsCancelThread to decide whether to stop.
''' </summary>
Public Class frmCancelPrint

    Public Sub New()
        MyBase.New()
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Thread As System.Threading.Thread
    Private m_strPrintName As String
#Region " 打印进度 - Begin "

    Private WithEvents frm As frmRptChild

    Public Sub New(ByVal frmPreview As frmRptChild, _
                ByVal CurThread As System.Threading.Thread, ByVal strPrintName As String)
        MyBase.New()
        InitializeComponent()
        Me.frm = frmPreview
        Me.Thread = CurThread
        m_strPrintName = strPrintName
    End Sub

    ''' <summary>
    ''' Reset to False on every Load and set to True only by the Cancel button.
    ''' </summary>
    Private m_Cancel As Boolean

    Private Sub frmCancelPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = " "

        m_Cancel = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.m_Cancel = True
            Me.Close()
        Catch ex As System.Threading.ThreadAbortException
        End Try
    End Sub

    Private Sub PageDoneEventHandler(ByVal strDGName As String, ByVal intMaxPages As Integer, ByVal intPageNo As Integer) Handles frm.ThreadDone
        ' The print thread raises the event: the box is shown and updated on the preview's own thread.
        If frm.InvokeRequired Then
            ' Return keeps this call, made on the print thread, from touching the labels; the
            ' invoked copy does the update instead.
            frm.Invoke(New frmRptChild.ThreadDoneEventHandler(AddressOf PageDoneEventHandler), strDGName, intMaxPages, intPageNo)
            Return
        End If
        Me.lblPrintingName.Text = "正在打印  " & strDGName
        ' A page count of zero or less clears the page label, e.g. 5 pages at page 2 shows "共 5 页
        ' 第 2 页".
        If intMaxPages > 0 Then
            Me.lblPage.Text = "共 " & CStr(intMaxPages) & " 页  第 " & CStr(intPageNo) & " 页"
        Else
            Me.lblPage.Text = ""
        End If

        Me.Show()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Typed as Object though it holds the Boolean flag, so callers convert it before testing.
    ''' </summary>
    Public ReadOnly Property IsCancelThread() As Object
        Get
            Return Me.m_Cancel
        End Get
    End Property

#End Region

End Class
