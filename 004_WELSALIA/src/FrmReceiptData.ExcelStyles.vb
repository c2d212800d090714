' Adds eight named cell styles to an Excel workbook so that sheet-building code can apply fonts,
' borders, alignment and cell locking by name. Every style uses the 宋体 font. Four styles leave
' cells unlocked so they stay editable, and four lock them. Each name is added rather than looked
' up, so this is meant to run once on a workbook that does not already have these styles.
Imports WELSALIA.clsPubTool
Imports WELSALIA.FrmInputData
Imports ExpressionParser.Parser
Imports System.Math
Imports System.Data.SqlClient
Imports WELSALIA.ClsHelper
Imports C1.Win.C1FlexGrid

Partial Public Class FrmReceiptData
    Inherits WELSALIA.FrmMdiChild

#Region "定常数"

#End Region

#Region "ExcelSheet行设定 111"

    ''' <summary>
    ''' Only adds to the workbook's Styles collection. Once each local variable is set to Nothing,
    ''' the style name is the only way to reach the style.
    ''' </summary>
    Private Sub AddCustomStyles(ByRef xlsBook As Excel.Workbook)
        ' Excelブックに、独自のスタイルを追加する

        '-------------------------
        ' 入力可能セル
        ' 宋体 10
        Dim bsItm As Excel.Style = xlsBook.Styles.Add("xlsEx_UnlockedCells")
        bsItm.Font.Name = "宋体"
        bsItm.Font.Size = 10
        ' Locked has no effect until the sheet is protected. After that, cells with this style
        ' still accept input.
        bsItm.Locked = False
        ' Clearing the variable only drops this reference. The style stays in the workbook's
        ' collection.
        bsItm = Nothing

        '-------------------------
        ' 非表示行用のスタイル。5ポイント。
        ' ※iSheet.Range(～).RowHeight = 5 で、行を隠した時の表示がすっきりするようにする
        Dim xlsStyleHideRow As Excel.Style
        xlsStyleHideRow = xlsBook.Styles.Add("xlsEx_HideRow")
        xlsStyleHideRow.Font.Name = "宋体"
        ' A 5-point font matches a row height of 5, so a row squeezed that small shows no
        ' oversized text.
        xlsStyleHideRow.Font.Size = 5
        xlsStyleHideRow.Locked = True
        xlsStyleHideRow = Nothing

        '-------------------------
        ' タイトル用のスタイル。18ポイント、太字。
        Dim bsTitle As Excel.Style = xlsBook.Styles.Add("xlsEx_Title")
        bsTitle.Font.Name = "宋体"
        bsTitle.Font.Size = 18

        ' Bold and centred on both axes, with every border continuous, so a merged title range
        ' gets a framed box.
        bsTitle.Font.Bold = True
        bsTitle.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter '垂直位置は中央
        bsTitle.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter '水平位置も中央
        bsTitle.Borders.LineStyle = Excel.XlLineStyle.xlContinuous '罫線はすべて「内側と枠線」

        ' タイトル行をロックする
        bsTitle.Locked = True
        bsTitle = Nothing

        '-------------------------
        ' 見出し項目用のスタイル。範囲設定の箇所のスタイルです
        Dim bsTitleCol As Excel.Style = xlsBook.Styles.Add("xlsEx_ColHead")
        bsTitleCol.Borders.LineStyle = Excel.XlLineStyle.xlContinuous '罫線はすべて「内側と枠線」
        bsTitleCol.Font.Name = "宋体"
        bsTitleCol.Font.Size = 10

        bsTitleCol.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter '垂直位置は中央
        bsTitleCol.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter '水平位置も中央
        bsTitleCol.WrapText = True '折り返し文字を認める
        ' The blanket border is set first. The two diagonals are then cleared and the four outer
        ' edges set again, so header cells end up boxed with no crossing lines.
        bsTitleCol.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.XlLineStyle.xlLineStyleNone
        bsTitleCol.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.XlLineStyle.xlLineStyleNone
        ' このスタイルから展開されるセルは、すべてロックする
        bsTitleCol.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
        bsTitleCol.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        bsTitleCol.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
        bsTitleCol.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
        ' Header cells are locked, so under sheet protection users cannot change the column
        ' captions.
        bsTitleCol.Locked = True
        bsTitleCol = Nothing

        '-------------------------
        ' データ部用のスタイル(文字)
        Dim xlsStyleDataCellSTR As Excel.Style
        xlsStyleDataCellSTR = xlsBook.Styles.Add("xlsEx_Cell_STR")
        xlsStyleDataCellSTR.Font.Name = "宋体"
        xlsStyleDataCellSTR.Font.Size = 10

        ' Justify vertical alignment spreads wrapped text over the full row height instead of
        ' pinning it to the top.
        xlsStyleDataCellSTR.VerticalAlignment = Excel.XlVAlign.xlVAlignJustify '垂直位置は両端揃え
        xlsStyleDataCellSTR.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft '水平位置は左揃え
        ' このスタイルから展開されるセルは、入力可能とする
        xlsStyleDataCellSTR.Locked = False
        xlsStyleDataCellSTR = Nothing

        '-------------------------
        ' データ部用のスタイル(数値)
        Dim xlsStyleDataCellVal As Excel.Style
        xlsStyleDataCellVal = xlsBook.Styles.Add("xlsEx_Cell_VAL")
        xlsStyleDataCellVal.Font.Name = "宋体"
        xlsStyleDataCellVal.Font.Size = 10
        ' With "#,##0.00", a value of 1234.5 shows as 1,234.50. Only the display changes, not the
        ' stored value.
        xlsStyleDataCellVal.NumberFormat = "#,##0.00"
        xlsStyleDataCellVal.VerticalAlignment = Excel.XlVAlign.xlVAlignJustify '垂直位置は両端揃え
        xlsStyleDataCellVal.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight '水平位置は右揃え
        ' このスタイルから展開されるセルは、入力可能とする
        xlsStyleDataCellVal.Locked = False
        xlsStyleDataCellVal = Nothing

        '-------------------------
        '   罫線のを設定します。
        Dim xlsStyleDataCell As Excel.Style
        xlsStyleDataCell = xlsBook.Styles.Add("xlsEx_Cell_Line")
        xlsStyleDataCell.Font.Name = "宋体"
        xlsStyleDataCell.Font.Size = 10

        ' Draws every border and locks the cell, for framed cells that are display-only.
        xlsStyleDataCell.Borders.LineStyle = Excel.XlLineStyle.xlContinuous '罫線はすべて「内側と枠線」
        ' このスタイルから展開されるセルは、ロックする
        xlsStyleDataCell.Locked = True
        xlsStyleDataCell = Nothing

        Dim xlsStyleDataCell1 As Excel.Style
        ' The same as xlsEx_Cell_Line except that Locked is False, so framed input cells stay
        ' editable on a protected sheet.
        xlsStyleDataCell1 = xlsBook.Styles.Add("xlsEx_UnlockedCell_Line")
        xlsStyleDataCell1.Font.Name = "宋体"
        xlsStyleDataCell1.Font.Size = 10

        xlsStyleDataCell1.Borders.LineStyle = Excel.XlLineStyle.xlContinuous '罫線はすべて「内側と枠線」
        ' このスタイルから展開されるセルは、入力可能とする
        xlsStyleDataCell1.Locked = False
        xlsStyleDataCell1 = Nothing


    End Sub

#End Region


End Class
