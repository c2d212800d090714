' Registers a set of named cell styles in the given workbook so that sheet-building code can later
' apply font, border, alignment, number format and lock state to a range just by assigning a style
' name. Each block calls Styles.Add, sets properties on the returned style, and then drops the
' local reference before the variable is reused. Because Excel rejects a style name that already
' exists in the workbook, this runs once per workbook, before any range refers to these names.
Partial Public Class frmReceiptWidth
    Inherits FrmMdiChild

    '创建自定义风格'
    Private Sub AddCustomStyles(ByRef xlsBook As Excel.Workbook)
        '未锁定单元, 模板中点特定区域录入数据时,单元格的样式 '
        Dim pStyle As Excel.Style = xlsBook.Styles.Add("xlsEx_UnlockedCells")
        pStyle.Font.Name = "宋体"
        pStyle.Font.Size = 10
        ' Locked only takes effect once the sheet is protected; False keeps these input cells
        ' editable after protection.
        pStyle.Locked = False
        ' Clearing the variable releases only this reference; the style itself stays in the
        ' workbook's Styles collection.
        pStyle = Nothing

        '隐藏行的格式'
        pStyle = xlsBook.Styles.Add("xlsEx_HideRow")
        pStyle.Font.Name = "宋体"
        pStyle.Font.Size = 5
        pStyle.Locked = True
        pStyle = Nothing

        '标题格式'
        pStyle = xlsBook.Styles.Add("xlsEx_Title")
        pStyle.Font.Name = "宋体"
        pStyle.Font.Size = 18
        pStyle.Font.Bold = True
        pStyle.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        pStyle.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        ' Setting LineStyle on the Borders collection itself applies it to every border of the
        ' style at once.
        pStyle.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
        pStyle.Locked = True
        pStyle = Nothing

        '列头单元格 '
        pStyle = xlsBook.Styles.Add("xlsEx_ColHead")
        pStyle.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
        pStyle.Font.Name = "宋体"
        pStyle.Font.Size = 10
        pStyle.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        pStyle.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        pStyle.WrapText = True
        ' The blanket setting above also reaches the diagonals, so both are cleared here and the
        ' four outer edges restated, leaving a plain boxed header.
        pStyle.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.XlLineStyle.xlLineStyleNone
        pStyle.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.XlLineStyle.xlLineStyleNone
        pStyle.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
        pStyle.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        pStyle.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
        pStyle.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
        pStyle.Locked = True
        pStyle = Nothing

        '字符串单元格'
        pStyle = xlsBook.Styles.Add("xlsEx_Cell_STR")
        pStyle.Font.Name = "宋体"
        pStyle.Font.Size = 10
        pStyle.VerticalAlignment = Excel.XlVAlign.xlVAlignJustify
        pStyle.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        pStyle.Locked = False
        pStyle = Nothing

        '数值型单元格 '
        pStyle = xlsBook.Styles.Add("xlsEx_Cell_VAL")
        pStyle.Font.Name = "宋体"
        pStyle.Font.Size = 10
        ' Thousands separator with two decimals, so 1234.5 displays as 1,234.50.
        pStyle.NumberFormat = "#,##0.00"
        pStyle.VerticalAlignment = Excel.XlVAlign.xlVAlignJustify
        pStyle.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        pStyle.Locked = False
        pStyle = Nothing

        '无底色行单元格(常用于合计行)'
        '字体10,边框,锁定,不着色 '
        pStyle = xlsBook.Styles.Add("xlsEx_Cell_Line")
        pStyle.Font.Name = "宋体"
        pStyle.Font.Size = 10
        pStyle.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
        ' Same look as the next style; the two differ only in Locked.
        pStyle.Locked = True
        pStyle = Nothing

        '文本行单元格 '
        '字体10,边框,不锁定,不着色 '
        pStyle = xlsBook.Styles.Add("xlsEx_UnlockedCell_Line")
        pStyle.Font.Name = "宋体"
        pStyle.Font.Size = 10
        pStyle.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
        pStyle.Locked = False
        pStyle = Nothing
    End Sub

End Class
