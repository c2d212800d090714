' Declares a command holder field for this Windows Forms form.
Partial Public Class frmTableDsnMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Property Definitions "
    ''' <summary>
    ''' WithEvents lets Handles clauses in any part of this partial class receive its events.
    ''' </summary>
    Private WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
#End Region
End Class
