Option Strict Off
Option Explicit On 

Imports System
Imports ADODB
Imports System.Security
Imports C1.Win
Imports C1.Win.C1Command

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

End Class
