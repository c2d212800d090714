Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Imports VB = Microsoft.VisualBasic
Partial Public Class frmPrjInfo
    Inherits System.Windows.Forms.Form
#Region " Windows 窗体设计器生成的代码 "
#End Region

End Class
