''' <summary>
''' Gives a C1FlexGrid copy, cut and paste through the Windows clipboard, choosing the action from
''' the key passed in. Copy and cut place the Clip text of the current selection on the clipboard
''' and store the block's row and column counts in module fields; cut also blanks the block. Paste
''' reads string data back and lays it into the grid from the current cell.
''' </summary>
Module basCpyandCutandpst

    Private m_arrFDUID() As String
    ''' <summary>
    ''' Rows and columns in the last copied or cut block; selecting rows 1 to 2 and columns 1 to 3
    ''' stores 2 and 3.
    ''' </summary>
    Private m_CopyRow As Int32
    Private m_CopyCol As Int32
    Private m_PasteFlexName As System.String

    Public m_dataSet As New System.Data.DataSet

    Public Sub CopyAndPaste(ByVal Flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal KeyCode As System.Windows.Forms.Keys)
        '------------------------------------------------------------------------
        '功能：C1Flex的通用的复制、剪切和粘贴函数
        '说明：C1Flex中可以通过系统函数实现复制和剪切的clip，但是却没有粘贴的
        '    函数，而这个函数使得经常的复制和剪切成为了一件可有可无的事情，
        '    本函数是在原先复制帕斯特函数的基础上进行改进，并且改进成为通用
        '    函数。
        '------------------------------------------------------------------------
        Dim intLoopRow As Int32
        Dim intLoopCol As Int32
        Dim objDataObject As System.Windows.Forms.IDataObject
        Dim objClipBoard
        Select Case KeyCode
            Case System.Windows.Forms.Keys.C
                Flex.Select(Flex.Row, Flex.Col, Flex.RowSel, Flex.ColSel, False)
                ' False means the clipboard data is not kept after the application exits; the cut
                ' branch passes True so its data stays.
                System.Windows.Forms.Clipboard.SetDataObject(Flex.Clip, False)
                '将被复制（即选中）的单元格的行差和列差赋予全局变量
                m_CopyRow = Flex.RowSel - Flex.Row + 1
                m_CopyCol = Flex.ColSel - Flex.Col + 1
            Case System.Windows.Forms.Keys.X
                Flex.Select(Flex.Row, Flex.Col, Flex.RowSel, Flex.ColSel, True)
                System.Windows.Forms.Clipboard.SetDataObject(Flex.Clip, True)
                '将被复制（即选中）的单元格的行差和列差赋予全局变量
                m_CopyRow = Math.Abs(Flex.RowSel - Flex.Row) + 1
                m_CopyCol = Math.Abs(Flex.ColSel - Flex.Col) + 1
                '清空Flex的选中区域
                For intLoopRow = Math.Min(Flex.Row, Flex.RowSel) To Math.Max(Flex.Row, Flex.RowSel)
                    For intLoopCol = Math.Min(Flex.Col, Flex.ColSel) To Math.Max(Flex.Col, Flex.ColSel)
                        Flex.Rows(intLoopRow).Item(intLoopCol) = System.DBNull.Value
                    Next
                    If Flex.Rows.Item(intLoopRow) Is Nothing Then
                        Flex.Rows.Remove(intLoopRow)
                    End If
                Next
            Case System.Windows.Forms.Keys.V
                'clip是没有粘贴的方法的，只能自己编写代码实现了。
                objDataObject = System.Windows.Forms.Clipboard.GetDataObject
                If objDataObject.GetDataPresent(System.Type.GetType("System.String")) = True Then
                    ' Extending the selection to the last row and column gives the pasted text
                    ' room to fill cells from the current cell onward, after which the selection
                    ' collapses back to that single cell.
                    Flex.Select(Flex.Row, Flex.Col, Flex.Rows.Count - 1, Flex.Cols.Count - 1, False)
                    objClipBoard = CType(objDataObject.GetData(System.Type.GetType("System.String")), String)
                    Flex.Clip = CType(objDataObject.GetData(System.Type.GetType("System.String")), String)
                    Flex.Select(Flex.Row, Flex.Col, False)
                End If
        End Select
    End Sub
End Module
