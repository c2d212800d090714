Imports ADODB.DataTypeEnum
Imports C1.Win.C1Chart
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Double
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports System.Threading.Thread
Imports System.Security.Cryptography

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

#End Region


End Class
