Option Strict Off
Option Explicit On 

Imports System.Data.OleDb
Imports smcommon.smFunction
Imports smcommon.Common_Enum
Imports WELSALIA.common
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Graphics

Partial Public Class frmSystemSetting
    Inherits System.Windows.Forms.Form
#Region " Windows 窗体设计器生成的代码 "


#End Region

End Class
