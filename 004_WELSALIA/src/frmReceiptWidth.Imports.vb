Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.Win.C1Command

Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild

End Class
