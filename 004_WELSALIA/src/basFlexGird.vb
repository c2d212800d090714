' Sets up C1FlexGrid controls as outline grids: it sizes the grid and its fixed header, defines
' each column's title, width, data type, format and editing rights, and moves or expands tree
' nodes. SetColData writes titles into row 0, so Initialize should give the grid at least one row
' first. A column marked as the tree column is rebuilt as node rows, and ChangeGrade and
' FlexGirdExpand then act on the node in the current row.
Option Strict Off
Option Explicit On 

Imports System.Data.Common
Imports ADODB
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.FileIO

Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid

Module basFlexGird
    ''' <summary>
    ''' Direction codes for ChangeGrade; each one selects one NodeMoveEnum value.
    ''' </summary>
    Public Const FLEXGIRD_MOVEOUT = 0
    Public Const FLEXGIRD_MOVEIN = 1
    Public Const FLEXGIRD_MOVEUP = 2
    Public Const FLEXGIRD_MOVEDOWN = 3
    Public Const FLEXGIRD_MOVEFIRST = 4
    Public Const FLEXGIRD_MOVELAST = 5

    ''' <summary>
    ''' Cell kinds for the iCellType argument of SetColData; they pick the column's DataType,
    ''' alignment, format or combo list.
    ''' </summary>
    Public Const CELL_NUMBER As Integer = 2
    Public Const CELL_DOUBLE As Integer = 5
    Public Const CELL_DATE As Integer = 7
    Public Const CELL_TEXTSTRING As Integer = 8
    Public Const CELL_COMBO As Integer = 3
    Public Const CELL_OBJECT As Integer = 9
    Public Const CELL_CHECK As Integer = 4
    Public Const CELL_NOTHING As Integer = 1


    '功能描述：初始化 C1FlexGird 控件
    '参数说明：objflexGird ----- C1FlexGird 控件
    '         iMaxRows ------- C1FlexGird 行数
    '         iVisibleCols ------- C1FlexGird 显示的列数
    '         iFixRow ----- 固定行数
    '         iFixCol ----- 固定列数
    '         dHeadColHeight ----- 表头行高
    '         lHeadRowWidth ----- 表头列宽
    Public Function Initialize(ByRef objflexGird As C1FlexGrid, _
                                  ByVal iMaxRows As Integer, _
                                  ByVal iVisibleCols As Integer, _
                                  Optional ByVal iFixRow As Integer = 0, _
                                  Optional ByVal iFixCol As Integer = 0, _
                                  Optional ByVal dHeadColHeight As Double = 0, _
                                  Optional ByVal lHeadRowWidth As Double = 0)
        ' Row and column counts are set before the fixed counts so that the fixed headers fall
        ' inside the sized grid.
        With objflexGird
            .Cols.Count = iVisibleCols
            .Rows.Count = iMaxRows
            .Cols.Fixed = iFixCol
            .Rows.Fixed = iFixRow
            ' The header height goes only to row 0, and only when a fixed row exists and a nonzero
            ' height is given; CInt rounds a height such as 20.6 to 21.
            If dHeadColHeight <> 0 AndAlso iFixRow <> 0 Then
                .Rows(0).Height = CInt(dHeadColHeight)
            End If
            ' The header width goes only to column 0, under the same rule as the height above.
            If lHeadRowWidth <> 0 AndAlso iFixCol <> 0 Then
                .Cols(0).Width = CInt(lHeadRowWidth)
            End If
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
        End With
    End Function


    '功能描述：在 C1FlexGrid 中反缩进和缩进节点
    '参数说明：objflexGird ----- C1FlexGird 控件
    '         iIndex ----- 移动方向，具体取值见模块开头所定义的常量
    '创建时间：2001.4.4
    Public Sub ChangeGrade(ByRef objflexGird As C1FlexGrid, ByVal iIndex As Integer)
        Dim objNode As Node
        Try
            ' Works on the row holding the cursor; a row that is not yet part of the outline has
            ' no Node.
            objNode = objflexGird.Rows(objflexGird.Row).Node
            If objNode Is Nothing Then
                ' A plain row is given a level-0 node at the same index, so it can be moved.
                objNode = objflexGird.Rows.InsertNode(objflexGird.Row, 0)
            End If
            ' An unknown iIndex matches no case and moves nothing, though the node inserted above
            ' stays. Any exception, for example from an impossible move, is swallowed below.
            Select Case iIndex
                Case FLEXGIRD_MOVEOUT
                    objNode.Move(NodeMoveEnum.Out)
                Case FLEXGIRD_MOVEIN
                    objNode.Move(NodeMoveEnum.In)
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
            '错误处理
        End Try
    End Sub

    '功能描述：展开或合拢当前节点整个子树
    '参数说明：objflexGird ----- C1FlexGird 控件
    '         bExpand ----- 合拢还是展开，true 展开，false 合拢
    Public Sub FlexGirdExpand(ByRef objflexGird As C1FlexGrid, ByVal bExpand As Boolean)
        Dim objNode As Node
        objNode = objflexGird.Rows(objflexGird.Row).Node
        ' A row without a node is left unchanged.
        If objNode Is Nothing Then Exit Sub
        objNode.Expanded = bExpand
    End Sub

    '功能描述：设置 C1FlexGrid 列所代表的数据
    '参数说明：objflexGird ----- C1FlexGrid 控件
    '         iColNo ----- 列号
    '         strTitle ----- 本列标题
    '         dColWidth ----- 列宽度
    '         iCellType ----- 单元格种类，取值范围见模块开头所定义的常量，用 Const -> ComboList 中不能有
    '         strValue1 ----- CELL_DOUBLE -> 小数点前插入‘，’的位数
    '                         CELL_COMBO -> ComboList 中的条目，将内容用“|”隔离
    '         strValue2 ----- CELL_DOUBLE -> 小数点后的位数
    '         bTreeCol ----- 是否做 Tree 字段
    '         bFixCol ----- 是否为固定列，不能调整大小
    '         bReadOnlyCol ----- 本列是否只读
    Public Sub SetColData(ByRef objflexGird As C1FlexGrid, _
                              ByVal iColNo As Integer, _
                              ByVal strTitle As String, _
                              ByVal dColWidth As Double, _
                              ByVal iCellType As Integer, _
                              Optional ByVal strValue1 As String = "", _
                              Optional ByVal strValue2 As String = "", _
                              Optional ByVal bTreeCol As Boolean = False, _
                              Optional ByVal bFixCol As Boolean = False, _
                              Optional ByVal bReadOnlyCol As Boolean = False)
        Dim i As Integer, iTemp As Integer
        Try
            ' The title goes into cell (0, iColNo), so row 0 serves as the header row.
            objflexGird(0, iColNo) = strTitle
            With objflexGird
                .Cols.Item(iColNo).WidthDisplay = CInt(dColWidth)
                Select Case iCellType
                    Case CELL_NUMBER
                        .Cols.Item(iColNo).DataType = GetType(System.Int32)
                        .Cols.Item(iColNo).TextAlign = TextAlignEnum.RightCenter
                    Case CELL_DOUBLE
                        .Cols.Item(iColNo).DataType = GetType(Double)
                        .Cols.Item(iColNo).TextAlign = TextAlignEnum.RightCenter
                        ' strValue1 and strValue2 are turned into integers by basCommon.CInteger
                        ' with 0 as its second argument. GetDoubleFormatStr then builds the
                        ' column's display format from them.
                        .Cols.Item(iColNo).Format = basCommon.GetDoubleFormatStr(basCommon.CInteger(strValue1, 0), basCommon.CInteger(strValue2, 0))
                    Case CELL_TEXTSTRING
                        .Cols.Item(iColNo).DataType = GetType(System.String)
                        .Cols.Item(iColNo).TextAlign = TextAlignEnum.LeftCenter
                    Case CELL_DATE
                        .Cols.Item(iColNo).DataType = GetType(System.DateTime)
                    Case CELL_COMBO
                        ' A combo column gets only the "|"-separated item list, with no DataType
                        ' or alignment. A date column gets only a DataType, and CELL_NOTHING
                        ' leaves the column as it was.
                        .Cols.Item(iColNo).ComboList = strValue1
                    Case CELL_OBJECT
                        .Cols.Item(iColNo).DataType = GetType(System.Object)
                    Case CELL_CHECK
                        .Cols.Item(iColNo).DataType = GetType(System.Boolean)
                    Case CELL_NOTHING
                End Select
                If bTreeCol Then
                    .Tree.Column = iColNo
                    ' iTemp counts the rows below row 0. With 10 rows, iTemp is 9 and the grid is
                    ' cut to 2 rows, dropping rows 2 to 9. Nine level-0 nodes are then inserted at
                    ' indexes 1 to 9, giving 11 rows, and the old row 1 ends up as row 10.
                    iTemp = .Rows.Count - 1
                    .Rows.Count = 2
                    For i = 1 To iTemp
                        .Rows.InsertNode(i, 0)
                    Next
                End If

                ' Fixed here only stops resizing; the column does not join the grid's fixed
                ' columns.
                If bFixCol Then
                    .Cols.Item(iColNo).AllowResizing = False
                End If
                If bReadOnlyCol Then
                    .Cols.Item(iColNo).AllowEditing = False
                End If
            End With
        Catch ex As Exception
            ' Errors go back to the caller, unlike ChangeGrade, which hides them.
            Throw ex
        End Try
    End Sub
End Module
