Option Explicit On

Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Runtime.InteropServices

Public NotInheritable Class PageSetupDialogEx
	Private Sub New()
	End Sub
	Public Shared ReadOnly Property IsMetric() As Boolean
		Get
			' determine if this user is configured for metric measurement.

			' define and acquire a buffer to hold the acquired value
			Dim i As Integer
			Dim sb As New System.Text.StringBuilder(10)
			' get the user's LCID

			' Where there is no Kernel32 (Mono on Linux) the calls fail and i stays 0.
			Try
			Dim lcid As Integer = GetUserDefaultLCID()

			' get locale information for the user's LCID
			i = GetLocaleInfo(lcid, LOCALE_IMEASURE, sb, sb.Capacity)
			Catch ex As DllNotFoundException
			End Try

			' if 'i' is 0, the API call was unsuccessful (error value is 122), so attempt a
			' slower, but safe function. otherwise, judge the buffer contents.
			If (i = 0) Then
				Return (RegionInfo.CurrentRegion.IsMetric)
			Else
				' the returned value is in a string. '0' indicates metric, '1' indicates non-
				' metric (typically imperial).
				Return (sb.ToString = "0")
			End If
		End Get
	End Property
	Public Shared Overloads Function ShowDialog(ByVal dlg As PageSetupDialog, ByVal owner As System.Windows.Forms.IWin32Window, ByRef SavedMargins As Margins) As DialogResult

		'validate the dialog parameter
		If dlg Is Nothing OrElse dlg.Document Is Nothing Then

		Else
			' save the margin values from the default page settings to the local variable.
			' this establishes a set of defaults in case the user's locale settings cause
			' some interference with the designed flow. 
			SavedMargins = dlg.Document.DefaultPageSettings.Margins

			' convert the margin settings from hundredths of an inch to tenths of a millimeter
			' PrinterUnitConvert class is a tool intended for this purpose.
			' Only the Windows dialog reads them so; Mono's dialog takes hundredths of an inch.
			If IsMetric AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
				dlg.Document.DefaultPageSettings.Margins = PrinterUnitConvert.Convert(dlg.Document.DefaultPageSettings.Margins, PrinterUnit.Display, PrinterUnit.TenthsOfAMillimeter)
			End If

			' action to be taken if successful
			' save the default margin settings back to the data member
			Dim Result As System.Windows.Forms.DialogResult
			Result = dlg.ShowDialog(owner)
			If Result = Windows.Forms.DialogResult.OK Then
				SavedMargins = dlg.Document.DefaultPageSettings.Margins
			End If
			Return Result
		End If
	End Function

    Private Declare Auto Function GetLocaleInfo Lib "Kernel32" (ByVal lcid As Integer, ByVal lctype As Integer, ByVal lcdata As System.Text.StringBuilder, ByVal cchData As Integer) As Integer
    <DllImport("Kernel32", EntryPoint:="GetUserDefaultLCID")>
    Private Shared Function GetUserDefaultLCID() As Integer
    End Function
    Private Const LOCALE_IMEASURE As Integer = &HD
End Class
