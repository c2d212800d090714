Imports C1.Win.C1Command
#Region " MAIN FORM "
Imports System.Data.OleDb
Imports Microsoft.Win32

Partial Public Class frmMain

    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    Public Sub New()
        ' Visual Basic requires MyBase.New as the first statement, so the base Form exists before
        ' InitializeComponent adds controls to it.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed parts are released only on an explicit Dispose; on the finalizer path they may
        ' already be finalized, so they are left alone.
        If disposing Then
            ' components can be Nothing, so it is checked before use to avoid a
            ' NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call always runs, even without components, so the form's own handle and
        ' controls are still released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

#End Region

    Dim TREEVIEW_MENUITEM_ENABLECOLOR As Color = Color.Black
    Dim TREEVIEW_MENUITEM_DISABLECOLOR As Color = Color.Gray
    Dim m_bActiveNow As Boolean = True
    Dim m_bIsMdiFormHeadToolVisible As Boolean = True

    Dim m_iProc_HelpID As Integer = 0

    Public m_blnZero As Boolean = False
    ''' <summary>
    ''' A single PrinterSettings instance lives as long as the form, so printer choices carry over
    ''' between uses. It starts from the system default printer.
    ''' </summary>
    Public dlgPrinterSettings As New System.Drawing.Printing.PrinterSettings()

End Class
#End Region
