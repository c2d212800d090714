' Shared helpers for the formula tool: constants for the database file, table and field names and
' grid column type codes, routines to set up a C1FlexGrid, a string conversion that tolerates
' nulls, and a formula check. Initialize sets the row and column counts and the fixed rows and
' columns. SetColData then configures one column at a time and writes its title into row 0, so the
' grid must already have that column. CheckFormula rejects malformed text with plain string scans,
' then test-evaluates the formula with the expression parser, giving every variable the value 1.
' SetColData and CheckFormula log exceptions through WriteDebugInformation instead of passing them
' on.
Option Strict Off
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports ExpressionParser.Expression

Module DataOperate

    ' Constant
    Public Const FORMULA_DBFILE As String = "\Formula.mdb"      ' 数据库位置

    ' TABLE_CONST
    Public Const TABLENM_GT As String = "FML_GroupingTable(GT)"
    Public Const TABLENM_FT As String = "FML_FormulaTable(FT)"

    ' DB_GT
    Public Const DB_FLD_GTUID As String = "GTUID"
    Public Const DB_FLD_GROUPNAME As String = "GTGroupName"
    Public Const DB_FLD_GROUPREMARK As String = "GTGroupRemark"
    Public Const DB_FLD_GROUPORDER As String = "Order"

    ' DB_FT
    Public Const DB_FLD_FTUID As String = "FTUID"
    Public Const DB_FLD_FTNAME As String = "FTFormulaName"
    Public Const DB_FLD_FTFORMULA As String = "FTFormula"
    Public Const DB_FLD_FTFREMARK As String = "FTFormulaRemark"
    ''' <summary>
    ''' Both tables use the same field name, Order, for their order column.
    ''' </summary>
    Public Const DB_FLD_FTORDER As String = "Order"


    ' 数字输入CELL
    Public Const CELL_NUMBER As Integer = 2
    ' 小数输入CELL
    Public Const CELL_DOUBLE As Integer = 5
    ' 日期输入CELL
    Public Const CELL_DATE As Integer = 7
    ' 文本数据
    Public Const CELL_TEXTSTRING As Integer = 8
    ' COMBO框
    Public Const CELL_COMBO As Integer = 3
    ''' <summary>
    ''' These codes are the Select Case values in SetColData; code 9 gives an Object column with no
    ''' alignment set.
    ''' </summary>
    Public Const CELL_OBJECT As Integer = 9
    ' 复选CELL
    Public Const CELL_CHECK As Integer = 4
    ' 不可输入CELL
    Public Const CELL_NOTHING As Integer = 1

    '公式返回值-1：公式错误
    Public Const FORMULAR_ERR_NOTB As Integer = -1

    ' 表头列高
    Public Const HEAD_CELL_HEIGHT As Double = 30
    Public Const HIDE_COLUMN_WIDTH As Integer = 0

    '==============================
    ' 设置C1Flex表格数据格式
    '==============================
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

        Dim iRowMax As Integer
        Dim iRowLoop As Integer

        Try
                ' Row 0 holds the column titles; if iColNo is out of range, the exception is
                ' caught and logged here.
                objflexGird.Item(0, iColNo) = strTitle
                With objflexGird
                    .Cols(iColNo).WidthDisplay = dColWidth

                    ' CELL_NOTHING and any unmatched code leave the data type and alignment
                    ' unchanged, so only the title, width and flags apply.
                    Select Case iCellType
                        Case CELL_NUMBER
                            .Cols(iColNo).DataType = GetType(System.Int32)
                            .Cols(iColNo).TextAlign = TextAlignEnum.RightCenter
                        Case CELL_DOUBLE
                            .Cols(iColNo).DataType = GetType(System.Double)
                            .Cols(iColNo).TextAlign = TextAlignEnum.RightCenter
                        Case CELL_TEXTSTRING
                            .Cols(iColNo).DataType = GetType(System.String)
                            .Cols(iColNo).TextAlign = TextAlignEnum.LeftCenter
                        Case CELL_DATE
                            .Cols(iColNo).DataType = GetType(System.DateTime)
                        Case CELL_COMBO
                            ' strValue1 is read only for combo columns, where it becomes the list
                            ' of choices.
                            .Cols(iColNo).ComboList = strValue1
                        Case CELL_OBJECT
                            .Cols(iColNo).DataType = GetType(System.Object)
                        Case CELL_CHECK
                            .Cols(iColNo).DataType = GetType(System.Boolean)
                        Case CELL_NOTHING

                    End Select

                    ' TREE设定
                    If bTreeCol = True Then
                        .Tree.Column = iColNo
                        ' Keeps the last row index, cuts the grid to a header row plus one row,
                        ' then inserts level-0 nodes at indexes 1 to iRowMax. For example, 5 rows
                        ' gives iRowMax = 4; the grid drops to 2 rows, four nodes are inserted,
                        ' and 6 rows remain.
                        iRowMax = .Rows.Count - 1
                        .Rows.Count = 2
                        For iRowLoop = 1 To iRowMax
                            .Rows.InsertNode(iRowLoop, 0)
                        Next
                    End If
                    If bFixCol = True Then
                        .Cols(iColNo).AllowResizing = False
                    End If
                    If bReadOnlyCol = True Then
                        .Cols(iColNo).AllowEditing = False
                    End If
                End With

        Catch ex As Exception
            ' The error is logged and swallowed, so a failure partway through leaves the column
            ' partly configured.
            WriteDebugInformation("SetColData 出错！" & ex.Message.ToString, enumDebugInfo.DebugError)

        End Try
    End Sub
    '******************************************************************
    'Name:Initialize
    'Description:初始化Flex
    '******************************************************************
    Public Function Initialize(ByRef objflexGird As C1FlexGrid, _
                ByVal iMaxRows As Integer, _
                ByVal iVisibleCols As Integer, _
                Optional ByVal iFixRow As Integer = 0, _
                Optional ByVal iFixCol As Integer = 0, _
                Optional ByVal dHeadColHeight As Double = 0, _
                Optional ByVal lHeadRowWidth As Double = 0)

        ' Counts are set before the fixed counts, so iFixRow and iFixCol must not exceed iMaxRows
        ' and iVisibleCols.
        With objflexGird
            .Cols.Count = iVisibleCols
            .Rows.Count = iMaxRows
            .Cols.Fixed = iFixCol
            .Rows.Fixed = iFixRow

            '设置抬头高度
            If dHeadColHeight <> 0 And iFixRow <> 0 Then
                ' The header height and width apply to row 0 and column 0 only when a fixed row or
                ' fixed column exists.
                .Rows(0).Height = dHeadColHeight
            End If

            '设置抬头宽度
            If lHeadRowWidth <> 0 And iFixCol <> 0 Then
                .Cols(0).Width = lHeadRowWidth
            End If

            ' The shared Fixed style centers text in every fixed cell.
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
        End With

    End Function
    ''' <summary>
    ''' Returns strDefault for DBNull, for Nothing, or when the conversion to String throws;
    ''' otherwise returns the converted text, so the value 12 gives "12".
    ''' </summary>
    Public Function CString(ByVal objString As Object, Optional ByVal strDefault As String = "") As String
        Dim strReturn As String  '返回值
        Try
            If IsDBNull(objString) Then
                strReturn = strDefault
            ElseIf objString Is Nothing Then
                strReturn = strDefault
            Else
                strReturn = CType(objString, String)
            End If
        Catch ex As Exception
            strReturn = strDefault
        End Try
        Return strReturn
    End Function

    '###########################
    '公式检查(在载入的时候检查)
    '注：公式中对变量的定义形式为用方括号括住的形式，
    '　　如："[固定资产原值]+[固定资产增加数]-[固定资产减少数]"
    'IN:strFormula 公式
    'OUT:公式是否有效
    '###########################
    Public Function CheckFormula(ByVal strFormula As String) As Boolean

        Dim alVar As System.Collections.ArrayList
        Dim alVarNames As System.Collections.ArrayList
        Dim bResult As Boolean
        Dim lp As New ExpressionParser.Expression.ExpressionParser()

        Try
            alVar = New System.Collections.ArrayList
            ' An empty formula is thrown into the catch, which returns False and logs it; a
            ' Nothing formula also lands there when Length is read.
            If strFormula.Length < 1 Then
                Throw New Exception
            End If

            bResult = True
            Dim i As Integer
            Dim endIndex As Integer
            i = 0
            endIndex = 0

            ' 检查公式中是否有不规则的引用变量行（如："[11] +ddd[222]") 
            While i < strFormula.Length And endIndex > -1
                endIndex = strFormula.IndexOf("]", i)
                If endIndex > -1 Then
                    If endIndex < strFormula.Length - 1 Then
                        If strFormula.Substring(endIndex + 1, 1) = "[" Then
                            bResult = False
                            Exit Try ' False
                        ElseIf strFormula.Substring(endIndex + 1, 1) = " " Then
                            ' Steps over the run of spaces after ']' so the check can reach the
                            ' first character that is not a space.
                            endIndex = endIndex + 1
                            While endIndex < strFormula.Length - 1
                                If strFormula.Substring(endIndex + 1, 1) <> " " Then
                                    If strFormula.Substring(endIndex + 1, 1) = "[" Then
                                        bResult = False
                                        Exit Try ' False
                                    Else
                                        Exit While
                                    End If
                                End If
                                endIndex = endIndex + 1
                            End While
                        End If
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If
                ' The next search starts just past the bracket, or just past the spaces that were
                ' skipped.
                i = endIndex + 1
            End While

            ' 检查是否含有‘+-’或‘-+’
            endIndex = strFormula.IndexOf("+-", 0)
            If endIndex > -1 Then
                bResult = False
                Exit Try ' False
            End If
            endIndex = strFormula.IndexOf("-+", 0)
            If endIndex > -1 Then
                bResult = False
                Exit Try ' false
            End If

            ' Adds one value of 1 for each variable name the parser reports, so the evaluation
            ' tests the form of the formula and not real data.
            alVarNames = lp.GetVariables(strFormula)

            If Not alVarNames Is Nothing Then
                For i = 0 To alVarNames.Count - 1
                    alVar.Add(1)
                Next
            End If

            ' The parser is given the formula with a leading '='; the scans above ran on the text
            ' without it.
            If Not strFormula.StartsWith("=") Then
                strFormula = "=" & strFormula
            End If

            Call lp.Evaluate(strFormula, alVar)

            ' Any non-empty parser error message marks the formula invalid; the value that
            ' Evaluate returns is not used.
            If lp.ErrorMessage <> "" Then
                bResult = False
            End If

        Catch ex As Exception
            bResult = False
            WriteDebugInformation("CheckFormula 出错！" & ex.Message.ToString, enumDebugInfo.DebugError)
        Finally
            alVar = Nothing
        End Try
        Return bResult
    End Function
End Module
