' Helpers for a C1FlexGrid used as a tree. One sizes the grid and its fixed rows and columns, and
' one moves the node on the current row. Another expands or collapses that node, and the last sets
' a column's title, width and editor type and can make it the tree column. Move and cell-type
' codes are the public integer constants declared here. The node routines act on the grid's
' current Row, so the caller must set the selection first.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports System


Module basFlexGird
    ''' <summary>
    ''' Move codes for ChangeGrade; each maps to one NodeMoveEnum value, and any other number leaves
    ''' the node in place.
    ''' </summary>
    Public Const FLEXGIRD_MOVEOUT As Integer = 0
    Public Const FLEXGIRD_MOVEIN As Integer = 1
    Public Const FLEXGIRD_MOVEUP As Integer = 2
    Public Const FLEXGIRD_MOVEDOWN As Integer = 3
    Public Const FLEXGIRD_MOVEFIRST As Integer = 4
    Public Const FLEXGIRD_MOVELAST As Integer = 5

    Public Const CELL_NUMBER As Integer = 1     '数字类型(或小数)
    Public Const CELL_TEXTSTRING As Integer = 2 '字符串类型
    Public Const CELL_COMBO As Integer = 3      '下拉列表类型
    ''' <summary>
    ''' CELL_HIDE has no branch in SetColData, so such a column keeps its current data type and gets
    ''' no combo list.
    ''' </summary>
    Public Const CELL_HIDE As Integer = 4       '只显示不可编辑类型

   ''' <summary>
   ''' Counts are set before the fixed counts. Fixed cells get centered text, and a zero header size
   ''' leaves the header row and column sizes unchanged.
   ''' </summary>
   Function Initialize(ByRef objflexGird As C1FlexGrid, ByVal iMaxRows As Integer, ByVal iVisibleCols As Integer, Optional ByVal iFixRow As Integer = 0, Optional ByVal iFixCol As Integer = 0, Optional ByVal dHeadColHeight As Double = 0, Optional ByVal lHeadRowWidth As Double = 0)
    Dim tempObjGird As C1.Win.C1FlexGrid.C1FlexGrid
        tempObjGird = objflexGird
        With tempObjGird
            .Cols.Count = iVisibleCols
            .Rows.Count = iMaxRows
            .Cols.Fixed = iFixCol
            .Rows.Fixed = iFixRow
            If dHeadColHeight <> 0 And iFixCol <> 0 Then
                .Rows(0).Height = dHeadColHeight
            End If
            If dHeadColHeight <> 0 And iFixRow <> 0 Then
                .Cols(0).Width = lHeadRowWidth

            End If
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
        End With
        tempObjGird = Nothing
    End Function

    Sub ChangeGrade(ByRef objflexGird As C1.Win.C1FlexGrid.C1FlexGrid, ByVal iIndex As Integer)
        Dim oNode As Node

        ' Any failure during the move is swallowed by the empty Catch, so the call then silently
        ' does nothing.
        Try
            oNode = objflexGird.Rows(objflexGird.Row).Node
            If (oNode Is Nothing) Then
                objflexGird.Rows.InsertNode(objflexGird.Row, 0)
            End If

            Select Case iIndex
                Case FLEXGIRD_MOVEOUT
                    oNode.Move(NodeMoveEnum.Out)
                Case FLEXGIRD_MOVEIN
                    oNode.Move(NodeMoveEnum.[In])
                Case FLEXGIRD_MOVEUP
                    oNode.Move(NodeMoveEnum.Up)
                Case FLEXGIRD_MOVEDOWN
                    oNode.Move(NodeMoveEnum.Down)
                Case FLEXGIRD_MOVEFIRST
                    oNode.Move(NodeMoveEnum.First)
                Case FLEXGIRD_MOVELAST
                    oNode.Move(NodeMoveEnum.Last)
            End Select
        Catch
        End Try
    End Sub

    Sub FlexGirdExpand(ByRef objflexGird As C1FlexGrid, ByVal bExpand As Boolean)

        ' A row outside the tree has no Node, so only node rows change their expand state.
        Dim oNode As Node = objflexGird.Rows(objflexGird.Row).Node
        If (oNode IsNot Nothing) Then
            oNode.Expanded = bExpand
        End If

    End Sub

    Public Function SetColData(ByRef objflexGird As C1.Win.C1FlexGrid.C1FlexGrid, ByVal iColNo As Integer, ByVal strTitle As String, ByVal dColWidth As Double, ByVal iCellType As Integer, Optional ByVal strValue1 As String = "", Optional ByVal strValue2 As String = "", Optional ByVal bTreeCol As Boolean = False)
        Dim iRow, iLastRow As Integer
        Try
            ' Row 0 holds the column title.
            objflexGird.Item(0, iColNo) = strTitle
            With objflexGird
                .Cols(iColNo).WidthDisplay = dColWidth
                Select Case iCellType
                    Case CELL_NUMBER
                        .Cols(iColNo).DataType = GetType(Decimal)

                    Case CELL_TEXTSTRING
                        .Cols(iColNo).DataType = GetType(String)

                    Case CELL_COMBO
                        ' strValue1 goes to ComboList as it stands, so it uses the grid's
                        ' pipe-separated list format.
                        .Cols(iColNo).ComboList = strValue1

                End Select
                If bTreeCol Then
                    .Tree.Column = iColNo
                    ' The grid is cut to the title row plus one row. Then a level-0 node row is
                    ' inserted at each position from 1 up to the old last index.
                    iLastRow = .Rows.Count - 1
                    .Rows.Count = 2

                    For iRow = 1 To iLastRow
                        .Rows.InsertNode(iRow, 0)
                    Next iRow
                End If
            End With
        Catch ex As Exception
            ' Errors are rethrown to the caller, unlike ChangeGrade, which discards them.
            Throw ex
        End Try
    End Function

End Module
