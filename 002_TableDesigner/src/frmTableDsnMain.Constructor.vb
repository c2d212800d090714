' Builds the form through the designer layout, then gives it a new clsUndo for input and sets
' m_bGirdClear to False; Dispose frees designer components only when disposing is True.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32.Registry
Imports System.Drawing.Printing

Partial Public Class frmTableDsnMain 
    Inherits System.Windows.Forms.Form

    Private WithEvents m_pDoc As PrintDocument = New PrintDocument
    
#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        m_InputUndo = New clsUndo()
        m_bGirdClear = False
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Base cleanup runs whether disposing is True or False.
        MyBase.Dispose(disposing)
    End Sub

#End Region
End Class
