' Lets the user choose which pages to print from a grid with one row per page, a flag in column 0
' and a page caption in column 1. The page count given to the constructor drives the "共n页" label
' and the rows that are built on Load. Clicks on column 0 and the select-all and select-none
' buttons change the flags. OK then reads the flags back into a comma-separated page list and a
' count, which the read-only properties expose.
Option Explicit On 

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Public Class frmPrintPageSelect
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器需要该调用。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The count must be stored before Load runs, because Load builds the label and the rows from
    ''' it. The parameterless constructor leaves it at 0, so the grid stays empty.
    ''' </summary>
    Public Sub New(ByVal iAllPage As Integer)

        MyBase.New()

        m_intPages = iAllPage

        'Windows 窗体设计器需要该调用。
        InitializeComponent()

    End Sub

#End Region

    Private m_guidTbl As Guid
    Private m_intPages As Integer

    Private m_strSelectedPage As String
    Private m_intSelectedPageCount As Integer

    Private Sub frmPrintPageSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        Me.lblSubTitle.Text = "共" & m_intPages & "页"

        '控件初始化
        'Ⅰ表格初始化
        With Me.C1FlexTable
            ' Only the header row is kept, so page n lands at row n and row indexes match page
            ' numbers.
            .Rows.Count = 1
            .Tree.Column = 1
            .SelectionMode = SelectionModeEnum.Row
        End With

        ShowTBView(m_intPages)

        Dim dr As DataRow
        Dim strWhere As String
    End Sub

    Private Sub ShowTBView(ByVal intPages As Integer)
        Dim i As Integer

        '设置表格属性及表头
        If intPages = 0 Then
            Exit Sub
        End If

        '设置表格数据
        If intPages = 0 Then Exit Sub
        For i = 1 To intPages
            SetTBRowData(i)
        Next
    End Sub

    Private Sub SetTBRowData(ByRef intIdx As Integer)
        Dim j As Integer

        With Me.C1FlexTable
            ' j is never assigned, so each page is inserted as a level-0 tree node at its own row
            ' index.
            .Rows.InsertNode(intIdx, j)
            ' Every page starts flagged with 1, which the CBool check in btnOk_Click reads as
            ' selected.
            .Item(intIdx, 0) = 1
            .Item(intIdx, 1) = "第" & intIdx & "页"

        End With
    End Sub

    Private Sub C1FlexTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexTable.Click
        ' Only the flag column toggles, and only when at least one page row exists below the
        ' header.
        If Me.C1FlexTable.Col = 0 AndAlso Me.C1FlexTable.Rows.Count > 1 Then
            Me.C1FlexTable.Item(Me.C1FlexTable.Row, Me.C1FlexTable.Col) = Not (Me.C1FlexTable.Item(Me.C1FlexTable.Row, Me.C1FlexTable.Col))
        End If
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        RowSelect(True)
    End Sub

    Private Sub RowSelect(ByVal bSelect As Boolean)
        Dim i As Integer

        ' The loop starts at 1 to skip the header row.
        For i = 1 To Me.C1FlexTable.Rows.Count - 1
            Me.C1FlexTable.Item(i, 0) = bSelect
        Next

    End Sub

    Private Sub BtnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectNone.Click
        RowSelect(False)
    End Sub

    Public ReadOnly Property SelectedPage() As String
        Get
            Return m_strSelectedPage
        End Get
    End Property

    Public ReadOnly Property SelectedPageCount() As Integer
        Get
            Return m_intSelectedPageCount
        End Get
    End Property

    Public ReadOnly Property AllPages() As Integer
        Get
            Return m_intPages
        End Get
    End Property

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim i As Integer
        Dim intPages As Integer
        Dim strPages() As String
        Dim bFirst As Boolean

        intPages = 0
        ' The results are reset so that pressing OK again does not append to an earlier list.
        m_strSelectedPage = ""
        m_intSelectedPageCount = 0
        bFirst = True
        ' Pages are walked in order and the checked ones are joined with commas. For example, with
        ' pages 1, 3 and 4 checked out of 5, SelectedPage becomes "1,3,4" and SelectedPageCount
        ' becomes 3.
        For i = 1 To m_intPages
            If CBool(Me.C1FlexTable.Item(i, 0)) = True Then
                If bFirst = True Then
                    bFirst = False
                    m_strSelectedPage = i.ToString
                Else
                    m_strSelectedPage = m_strSelectedPage & "," & i.ToString
                End If

                m_intSelectedPageCount = m_intSelectedPageCount + 1
            End If
        Next

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
