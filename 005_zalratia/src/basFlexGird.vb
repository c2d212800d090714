' Sets up ComponentOne C1FlexGrid controls as editable grids and outline trees. Initialize sizes
' the grid and its fixed header row and column. SetColData is then called once per column to write
' its title into row 0 and to set width, data type, alignment, format or combo list. Marking a
' column as the tree column rebuilds the data rows as outline nodes. ChangeGrade and
' FlexGirdExpand act on the node of the grid's current row.
Option Explicit On 

Imports C1.Win.C1FlexGrid

Module basFlexGird
    '行动作
    Public Const FLEXGIRD_MOVEOUT As Integer = 0
    Public Const FLEXGIRD_MOVEIN As Integer = 1
    Public Const FLEXGIRD_MOVEUP As Integer = 2
    Public Const FLEXGIRD_MOVEDOWN As Integer = 3
    Public Const FLEXGIRD_MOVEFIRST As Integer = 4
    Public Const FLEXGIRD_MOVELAST As Integer = 5

    '列API
    Public Const CELL_NUMBER = 2
    Public Const CELL_DOUBLE = 5
    Public Const CELL_DATE = 7
    Public Const CELL_TEXTSTRING = 8
    Public Const CELL_COMBO = 3
    Public Const CELL_OBJECT = 9

    Public Const CELL_CHECK = 4
    Public Const CELL_NOTHING = 1

    '目前暂不考虑小数点位数以及星期格式等的合理性
    Function Initialize(ByRef objflexGird As C1FlexGrid, _
                        ByVal iMaxRows As Integer, _
                        ByVal iVisibleCols As Integer, _
                        Optional ByVal iFixRow As Integer = 0, _
                        Optional ByVal iFixCol As Integer = 0, _
                        Optional ByVal dHeadColHeight As Double = 0, _
                        Optional ByVal lHeadRowWidth As Double = 0)
        With objflexGird
            .Cols.Count = iVisibleCols
            .Rows.Count = iMaxRows
            .Cols.Fixed = iFixCol
            .Rows.Fixed = iFixRow
            ' The header height goes to row 0 only when a fixed row exists and a nonzero height
            ' was given. Likewise, the width goes to column 0 only when there is a fixed column.
            If dHeadColHeight <> 0 And iFixRow <> 0 Then
                .Rows(0).Height = CInt(dHeadColHeight)
            End If
            If lHeadRowWidth <> 0 And iFixCol <> 0 Then
                .Cols(0).Width = CInt(lHeadRowWidth)
            End If
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
        End With
    End Function

    Sub ChangeGrade(ByRef objflexGird As C1FlexGrid, ByVal iIndex As Integer)
        Dim objNode As Node

        Try
            ' Works on the row under the cursor. A plain row has no node, so a level-0 node row is
            ' inserted at that index, pushing the plain row down, and that new node is the one
            ' moved.
            objNode = objflexGird.Rows(objflexGird.Row).Node
            If objNode Is Nothing Then
                objNode = objflexGird.Rows.InsertNode(objflexGird.Row, 0)
            End If
            Select Case iIndex
                Case FLEXGIRD_MOVEOUT
                    objNode.Move(NodeMoveEnum.Out)
                Case FLEXGIRD_MOVEIN
                    objNode.Move(NodeMoveEnum.[In])
                Case FLEXGIRD_MOVEUP
                    objNode.Move(NodeMoveEnum.Up)
                Case FLEXGIRD_MOVEDOWN
                    objNode.Move(NodeMoveEnum.Down)
                Case FLEXGIRD_MOVEFIRST
                    objNode.Move(NodeMoveEnum.First)
                Case FLEXGIRD_MOVELAST
                    objNode.Move(NodeMoveEnum.Last)
            End Select

        Catch ex As Exception
        End Try
    End Sub

    Sub FlexGirdExpand(ByRef objflexGird As C1FlexGrid, ByVal bExpand As Boolean)
        Dim objNode As Node

        objNode = objflexGird.Rows(objflexGird.Row).Node
        ' Rows without a node are left alone, so calling this on a plain row does nothing.
        If Not objNode Is Nothing Then objNode.Expanded = bExpand
    End Sub

    Sub SetColData(ByRef objflexGird As C1FlexGrid, _
                   ByVal iColNo As Integer, _
                   ByVal strTitle As String, _
                   ByVal dColWidth As Double, _
                   ByVal iCellType As Integer, _
                   Optional ByVal strValue1 As String = "", _
                   Optional ByVal strValue2 As String = "", _
                   Optional ByVal bTreeCol As Boolean = False, _
                   Optional ByVal bFixCol As Boolean = False, _
                   Optional ByVal bReadOnlyCol As Boolean = False)
        Try
            ' Row 0 is treated as the header row, so the title overwrites that cell whether or not
            ' row 0 is fixed.
            objflexGird(0, iColNo) = strTitle
            With objflexGird
                .Cols(iColNo).WidthDisplay = CInt(dColWidth)
                Select Case iCellType
                    Case CELL_DATE
                        .Cols(iColNo).DataType = GetType(System.DateTime)
                    Case CELL_TEXTSTRING
                        .Cols(iColNo).DataType = GetType(String)
                        .Cols(iColNo).TextAlign = TextAlignEnum.LeftCenter
                    Case CELL_NUMBER
                        .Cols(iColNo).DataType = GetType(Integer)
                        .Cols(iColNo).TextAlign = TextAlignEnum.RightCenter
                    Case CELL_DOUBLE
                        .Cols(iColNo).DataType = GetType(Double)
                        .Cols(iColNo).TextAlign = TextAlignEnum.RightCenter
                        ' For CELL_DOUBLE, strValue1 holds the decimal count, converted by
                        ' basCommon.CInteger with 0 as its second argument; for example, "2" gives
                        ' the format 0.00.
                        .Cols(iColNo).Format = GetDoubleFormatStr(basCommon.CInteger(strValue1, 0))
                    Case CELL_COMBO
                        ' For CELL_COMBO, strValue1 is used unchanged as the combo list, and no
                        ' data type is set.
                        .Cols(iColNo).ComboList = strValue1
                    Case CELL_OBJECT
                        .Cols(iColNo).DataType = GetType(Object)
                    Case CELL_CHECK
                        .Cols(iColNo).DataType = GetType(Boolean)
                    Case CELL_NOTHING
                        '无需任何属性
                End Select
                If bTreeCol Then
                    Dim iRowCount As Integer

                    ' Making this the tree column cuts the grid to rows 0 and 1, then inserts a
                    ' level-0 node row at each index 1 to iRowCount. For example, with 11 rows,
                    ' iRowCount is 10, the count drops to 2, and ten nodes are inserted, pushing
                    ' the old row 1 to the end.
                    .Tree.Column = iColNo
                    iRowCount = .Rows.Count - 1
                    .Rows.Count = 2
                    For i As Integer = 1 To iRowCount
                        .Rows.InsertNode(i, 0)
                    Next
                End If
                If bFixCol Then
                    .Cols(iColNo).AllowResizing = False
                End If
                If bReadOnlyCol Then       'bReadOnlyCol
                    .Cols(iColNo).AllowEditing = False
                End If
            End With

        Catch ex As Exception

            Throw ex
        End Try
    End Sub

    Function GetDoubleFormatStr(ByVal intNum As Integer) As String
        Dim strNum As String

        ' Gives "0." followed by intNum zeros, so 3 gives 0.000. A count of 0 or below leaves "0."
        ' because the loop does not run.
        strNum = "0."
        For i As Integer = 0 To intNum - 1
            strNum = strNum & "0"
        Next

        Return strNum
    End Function

End Module
