' Edits the tree of table definitions that c1fgTblView shows from the "TableInf" table of
' m_dataSet, and fills c1fgFldView from "FieldInf" for the selected table. Column 1 of each grid
' row holds a table's ID, which is the key for Rows.Find. Row 2 column 1 holds the ID of the
' top-level parent, and table rows start at row 3, so every upward scan stops there. Sibling order
' lives in TBLevelPosition and is shifted, counted and reassigned here. Field commands take
' m_InputUndo.Backup before the edit and call AddUndo after it. The show/hide and up/down buttons
' follow the current row's node.
Option Strict Off
Option Explicit On

Partial Public Class frmTableDsnMain
	Inherits System.Windows.Forms.Form

    '定义当前字段最大序号

    '判断单元格内容是否改变

#Region "Edit table"
    ''' <summary>
    ''' Runs only when the focused control is a flex grid. It expands that grid's nodes, puts focus
    ''' back on it and recomputes the show/hide buttons, which read c1fgTblView's current row.
    ''' </summary>
    Private Sub cmdShowSub_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdShowSub.Click
        System.Diagnostics.Debug.WriteLine("用户操作：点击显示子表")
        System.Diagnostics.Debug.Flush()

        If TypeOf Me.ActiveControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim gird As C1.Win.C1FlexGrid.C1FlexGrid = CType(Me.ActiveControl, C1.Win.C1FlexGrid.C1FlexGrid)
            Call basFlexGird.FlexGirdExpand(gird, True)
            Me.ActiveControl = gird
            Call SetEnableShowHideCMD()
        End If
    End Sub
    ''' <summary>
    ''' Mirrors cmdShowSub_Click but collapses the nodes, so the same focus and button-state steps
    ''' follow.
    ''' </summary>
    Private Sub cmdHideSub_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdHideSub.Click
        System.Diagnostics.Debug.WriteLine("用户操作：点击隐藏子表")
        System.Diagnostics.Debug.Flush()

        If TypeOf Me.ActiveControl Is C1.Win.C1FlexGrid.C1FlexGrid Then
            Dim gird As C1.Win.C1FlexGrid.C1FlexGrid = CType(Me.ActiveControl, C1.Win.C1FlexGrid.C1FlexGrid)
            Call basFlexGird.FlexGirdExpand(gird, False)
            Me.ActiveControl = gird
            Call SetEnableShowHideCMD()
        End If
    End Sub

    ''' <summary>
    ''' An iLevel of -1 stands for the data source and returns row 2's ID. Otherwise the loop walks
    ''' upward from the row above iCurRow and returns the first row at node level iLevel, which is
    ''' the nearest ancestor at that depth. For example, a level-2 row at row 7 with iLevel 1 checks
    ''' rows 6, 5, 4 and 3 in turn. If no row matches, the unassigned String result is Nothing.
    ''' </summary>
    Private Function SearchUpGradTBUID(ByVal iLevel As Integer, ByVal iCurRow As Integer) As String
        '功能说明：
        '   从子表，往前搜索上级表单,返回代表上级表单的ID
        Dim i As Integer
        If iLevel = -1 Then '上级是数据源
            SearchUpGradTBUID = CString(c1fgTblView.Rows(2)(1), "")
        Else
            For i = iCurRow - 1 To 3 Step -1
                If c1fgTblView.Rows(i).Node.Level = iLevel Then
                    SearchUpGradTBUID = CString(c1fgTblView.Rows(i)(1), "")
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Counts the rows above iCurRow, down to row 3, that sit at node level iLevel and whose
    ''' TableInf record has strUpGradTBUID as its parent, which gives the number of earlier
    ''' siblings. For example, if rows 3 and 5 are top-level tables under the data source and
    ''' iCurRow is 6, the result is 2. Rows with an empty ID or no TableInf record are skipped. Zero
    ''' means both "first position" and "nothing found".
    ''' </summary>
    Private Function GetLeverPosition(ByVal iLevel As Integer, ByVal strUpGradTBUID As String, ByVal iCurRow As Integer) As Integer
        '功能说明：
        '   本函数用于获取设定的表在所在结构级上的位置（序号）。
        '返回说明：
        '   integer  函数运行成功返回实际计算的位置，不成功返回0值。
        '参数说明：
        '   iLevel   integer  报表结构的级值
        '   strUpGradTBUID   string   当前表单所处结构的上级表单的DBUID
        '   iCurRow          integer  当前表单所在的行
        Dim i As Integer
        Dim strFindTBUID As String
        Dim rowFind As DataRow
        Dim iPosition As Integer = 0

        For i = iCurRow - 1 To 3 Step -1
            If c1fgTblView.Rows(i).Node.Level = iLevel Then
                strFindTBUID = CString(c1fgTblView.GetData(i, 1), "")
                If strFindTBUID <> "" Then
                    rowFind = m_dataSet.Tables("TableInf").Rows.Find(strFindTBUID)
                    If Not (rowFind Is Nothing) Then
                        ' This is a text comparison, so GetGuidString must format the ID the same
                        ' way as strUpGradTBUID. Only trailing blanks of the argument are trimmed.
                        If GetGuidString(CType(rowFind("TBUIDUpLevel"), Guid)) = RTrim(strUpGradTBUID) Then
                            iPosition = iPosition + 1
                        End If
                    End If
                End If
            End If
        Next
        GetLeverPosition = iPosition
    End Function

    ''' <summary>
    ''' Shifts the TBLevelPosition of the current row's table and of every later sibling under the
    ''' same parent by +1 when bMove is set, and by -1 otherwise. For example, siblings at 0, 1 and
    ''' 2 with the current table at 1 become 0, 2 and 3, which frees slot 1. A later call with False
    ''' selects the same rows, because their positions moved together, so it restores 0, 1, 2. The
    ''' Integer result is never assigned.
    ''' </summary>
    Private Function RowsLeverPositionChange(ByVal iCurRow As Integer, ByVal bMove As Boolean) As Integer
        '此函数的功能是：当节点上移或下移时，调整同级别的各节点（原页码所在节点后与移动后节点所属父节点相关的子节点）的上下关系。
        Dim rowFind As DataRow
        Dim row As DataRow
        Dim arowCurs() As DataRow
        Dim strCurTBUID As String
        Dim strFind As String
        Dim iAdj As Integer
        Dim i As Integer

        If bMove Then
            iAdj = 1
        Else
            iAdj = -1
        End If

        strCurTBUID = CString(c1fgTblView.GetData(iCurRow, 1), "")
        If strCurTBUID <> "" Then
            rowFind = m_dataSet.Tables("TableInf").Rows.Find(strCurTBUID)
            If Not (rowFind Is Nothing) Then
                ' The filter includes the current table itself (>=), so the current table moves
                ' along with the siblings after it.
                strFind = "TBUIDUpLevel=" & "'" & GetGuidString(CType(rowFind("TBUIDUpLevel"), Guid)) & "'" & " AND TBLevelPosition>=" & CInteger(rowFind("TBLevelPosition"), 0)
                arowCurs = m_dataSet.Tables("TableInf").Select(strFind)
                For i = 0 To arowCurs.Length - 1
                    row = arowCurs(i)
                    row("TBLevelPosition") = CInteger(row("TBLevelPosition"), 0) + iAdj
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens the frmTBInfo dialog in one of three ways. A row without an ID is treated as the first
    ''' table: level 1 under row 2's parent, and the insert flag is cleared. An insert puts the new
    ''' table one level below the current node's depth under the nearest shallower ancestor and
    ''' gives it the current row's slot. An edit passes the existing ID.
    ''' </summary>
    Private Sub EditTBData(ByVal bInsert As Boolean)
        Dim dlgTbInfo As frmTBInfo = New frmTBInfo
        Dim strOldTBUID As String
        Dim bShifted As Boolean

        Try
            ' This ID picks the mode, and on OK it also decides whether formulas get rechecked.
            strOldTBUID = CString(c1fgTblView.GetData(c1fgTblView.Row, 1), "")
            If RTrim(strOldTBUID) = "" Then
                '这是第一个表单
                dlgTbInfo.SetLever = 1
                dlgTbInfo.UpGradeTBUID = c1fgTblView.GetData(2, 1)
                dlgTbInfo.SetPosition = GetLeverPosition(0, c1fgTblView.GetData(2, 1), c1fgTblView.Row)
                bInsert = False
            Else
                If bInsert Then
                    ' TBLevel is the grid node level plus one, as the first-table branch shows by
                    ' using 1 for a level-0 row.
                    dlgTbInfo.SetLever = c1fgTblView.Rows(c1fgTblView.Row).Node.Level + 1
                    ' At node level 0 this passes -1, so the parent becomes the data source in row
                    ' 2.
                    dlgTbInfo.UpGradeTBUID = SearchUpGradTBUID(c1fgTblView.Rows(c1fgTblView.Row).Node.Level - 1, c1fgTblView.Row)
                    ' Siblings are shifted before the dialog opens, so the position computed next
                    ' is free when the dialog saves the new table. bShifted records this so the
                    ' Finally block can undo it.
                    Call RowsLeverPositionChange(c1fgTblView.Row, True)
                    bShifted = True
                    dlgTbInfo.SetPosition = GetLeverPosition(c1fgTblView.Rows(c1fgTblView.Row).Node.Level, dlgTbInfo.UpGradeTBUID, c1fgTblView.Row)
                Else
                    dlgTbInfo.SelTBUID = strOldTBUID
                End If
            End If

            ' The grid is rebuilt only in this OK path, so on Cancel c1fgTblView.Row still points
            ' at the shifted table when Finally shifts the siblings back.
            If dlgTbInfo.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If strOldTBUID <> "" Then
                    Call ReCheckFormular(strOldTBUID, FORMULAR_TB_TABLELVCHANGE, False)
                End If
                If dlgTbInfo.HasTBInfoChanged Then
                    Call m_InputUndo.SetCanAdd() '表内容变化，设置为能存储
                    Call ShowTBView()
                End If
            End If

            Exit Sub
        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, exp.Source)
        Finally
            ' An insert that ends without OK (Cancel or an exception) added no table, so the
            ' siblings shifted for it move back.
            If bShifted And dlgTbInfo.DialogResult <> Windows.Forms.DialogResult.OK Then
                Call RowsLeverPositionChange(c1fgTblView.Row, False)
            End If
            dlgTbInfo.Dispose()
        End Try
    End Sub
    '删除子表，当本表删除时
    Private Sub DelChildTbl(ByVal strTBUID As String)
        '功能说明：
        '   当本表删除时，如果有子表，循环删除
        '   一般情况下，如果有子表，用户会做出非删除本表的选择，所以该函数很少被调用
        '参数说明：
        '   strTBUID    本表的UUID
        '返回说明：
        '   无
        Dim row As DataRow
        Dim rowFind As DataRow
        Dim i As Integer

        ' Deletes depth-first: each child's subtree is removed by recursion before this record is
        ' marked deleted, so every descendant goes with it. An ID not found in TableInf does
        ' nothing.
        rowFind = m_dataSet.Tables("TableInf").Rows.Find(strTBUID)
        If Not (rowFind Is Nothing) Then
            Dim arowChilds() As DataRow
            Dim strFind As String

            ' TBUIDUpLevel is matched as text, so strTBUID must be in the same text form that
            ' GetGuidString produces for the recursive calls.
            strFind = "TBUIDUpLevel='" & strTBUID & "'"
            arowChilds = m_dataSet.Tables("TableInf").Select(strFind)
            For i = 0 To arowChilds.Length - 1
                row = arowChilds(i)
                Me.DelChildTbl(GetGuidString(CType(row("TBUID"), Guid)))
            Next
            rowFind.Delete()
            Call m_InputUndo.SetCanAdd() '表内容变化，设置为能存储
        End If
    End Sub
    ''' <summary>
    ''' Commits an in-grid edit of row iEditRow, where column 2 is the name, column 3 the kind text
    ''' and column 4 the description. A row without an ID creates a new top-level record, and a row
    ''' with an ID updates its record. Empty names and names containing any character in
    ''' aiIvalidChar are rejected. Duplicate names are rejected unless bCopy is set, in which case
    ''' "1" is appended until the name is unique.
    ''' </summary>
    Public Sub Grid_EditTbl(ByVal iEditRow As Integer, Optional ByVal bCopy As Boolean = False)
        Dim rowTb As DataRow
        Dim rowNew As DataRow
        Dim strTbname As String
        Dim strOldTBUID As String
        Dim aiIvalidChar() As Char = {Microsoft.VisualBasic.ChrW(91), Microsoft.VisualBasic.ChrW(93), Microsoft.VisualBasic.ChrW(33), Microsoft.VisualBasic.ChrW(46), Microsoft.VisualBasic.ChrW(39), Microsoft.VisualBasic.ChrW(126), Microsoft.VisualBasic.ChrW(96)}
        Dim newTBUID As Guid
        strOldTBUID = CStr(c1fgTblView.Rows(iEditRow).Item(1)) '当前行的TBUID

        If RTrim(strOldTBUID) = "" Then
            '增加记录
            strTbname = RTrim(CStr(c1fgTblView.Rows(iEditRow).Item(2)))
            If strTbname = "" Then
                MsgBox(USW_TBNM_IS_NULL, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            ElseIf strTbname.IndexOfAny(aiIvalidChar) <> -1 Then '表名称中的非法字符
                MsgBox(USW_TBNM_IS_INVALID, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                c1fgTblView.Rows(iEditRow).Item(2) = "" '清空表名称
                Exit Sub
            Else
                If bCopy Then
                    ' For example, if "Sales" and "Sales1" already exist, the result is "Sales11".
                    ' Appending stops once the name reaches 64 characters, and if the name is
                    ' still taken the method gives up with a message.
                    Do While (IsTBNameExist(strTbname) = True)
                        If strTbname.Length < 64 Then
                            strTbname = strTbname + "1"
                        Else
                            MsgBox(USW_TBNM_IS_TOO_LONG, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                            Exit Sub
                        End If
                    Loop
                Else
                    If (IsTBNameExist(strTbname) = True) Then
                        MsgBox(USW_TBNM_HAS_EXISTED, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                        c1fgTblView.Rows(iEditRow).Item(2) = ""
                        Exit Sub
                    End If
                End If
            End If

            ' Fields are set by column index: 0 is the ID, 1 the name, 2 the description, 3 the
            ' type code, 4 the level, 5 the parent, 6 to 8 zero and 9 the sibling position. Level
            ' 1 and the row 2 parent make every table added this way a top-level one.
            rowNew = m_dataSet.Tables("TableInf").NewRow

            newTBUID = System.Guid.NewGuid
            rowNew(0) = newTBUID
            ' The new ID is also written back to grid column 1, so later lookups by row find this
            ' record.
            c1fgTblView.Rows(iEditRow).Item(1) = newTBUID.ToString
            rowNew(1) = strTbname
            rowNew(2) = RTrim(CStr(c1fgTblView.Rows(iEditRow).Item(4))) + ""
            ' Each kind text maps to a type code: the MXY kind to 1, the MXW kind to 2 and any
            ' other text to 0.
            If Trim(CStr(c1fgTblView.Rows(iEditRow).Item(3))) = TABLAE_KIND_MXY Then
                rowNew(3) = 1
            ElseIf Trim(CStr(c1fgTblView.Rows(iEditRow).Item(3))) = TABLAE_KIND_MXW Then
                rowNew(3) = 2
                Call DelRow(strOldTBUID)
            Else
                rowNew(3) = 0
            End If

            rowNew(4) = 1

            '上级表单的UUID
            rowNew(5) = GetGUIDByStr(c1fgTblView.GetData(2, 1))
            rowNew(6) = 0
            rowNew(7) = 0
            rowNew(8) = 0
            ' The position is the number of top-level siblings above iEditRow, so the new table
            ' ranks after them.
            rowNew(9) = GetLeverPosition(0, c1fgTblView.GetData(2, 1), iEditRow)
            m_dataSet.Tables("TableInf").Rows.Add(rowNew)

            Call m_InputUndo.SetCanAdd() '表内容变化，设置为能存储
            ' Column 0 of the current grid row receives the row number iEditRow.
            c1fgTblView.Rows(c1fgTblView.Row).Item(0) = iEditRow
        Else
            '修改现有记录
            rowTb = m_dataSet.Tables("TableInf").Rows.Find(strOldTBUID)
            strTbname = RTrim(CStr(c1fgTblView.Rows(iEditRow).Item(2)))
            If Not (rowTb Is Nothing) Then
                If strTbname = "" Then
                    MsgBox(USW_TBNM_IS_NULL, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                    ' When a name is rejected, the grid cell gets the stored name back, so the
                    ' grid and the record stay the same.
                    c1fgTblView.Rows(iEditRow).Item(2) = RTrim(CStr(rowTb("TBUName"))) '保持表名称的原始值
                    Exit Sub
                ElseIf strTbname.IndexOfAny(aiIvalidChar) <> -1 Then '表名称中的非法字符
                    MsgBox(USW_TBNM_IS_INVALID, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                    strTbname = RTrim(CStr(rowTb("TBUName"))) '保持表名称的原始值
                    c1fgTblView.Rows(iEditRow).Item(2) = strTbname
                    Exit Sub
                Else
                    ' The duplicate check runs only when the name really changed, so keeping a
                    ' name never clashes with its own record.
                    If RTrim(CStr(rowTb("TBUName"))) <> strTbname Then
                        If bCopy Then
                            Do While (IsTBNameExist(strTbname) = True)
                                If strTbname.Length < 64 Then
                                    strTbname = strTbname + "1"
                                Else
                                    MsgBox(USW_TBNM_IS_TOO_LONG, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                                    Exit Sub
                                End If
                            Loop
                        Else
                            If (IsTBNameExist(strTbname) = True) Then
                                MsgBox(USW_TBNM_HAS_EXISTED, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
                                c1fgTblView.Rows(iEditRow).Item(2) = RTrim(CStr(rowTb("TBUName")))
                                Exit Sub
                            End If
                        End If
                    End If
                    rowTb("TBUName") = strTbname
                End If

                rowTb("TBDescribe") = RTrim(CStr(c1fgTblView.Rows(iEditRow).Item(4))) + ""
                ' Switching to the MXY kind or to the plain kind clears TBPreDefineWXHkm.
                ' Switching to the MXW kind deletes the table's extra RowInf rows only while that
                ' flag is 0.
                If RTrim(CStr(c1fgTblView.Rows(iEditRow).Item(3))) = TABLAE_KIND_MXY Then
                    rowTb("TBType") = 1
                    rowTb("TBPreDefineWXHkm") = 0
                ElseIf RTrim(CStr(c1fgTblView.Rows(iEditRow).Item(3))) = TABLAE_KIND_MXW Then
                    rowTb("TBType") = 2
                    If CInteger(rowTb("TBPreDefineWXHkm"), 0) = 0 Then
                        Call DelRow(strOldTBUID)
                    End If
                Else
                    rowTb("TBType") = 0
                    rowTb("TBPreDefineWXHkm") = 0
                End If
                Call ReCheckFormular(strOldTBUID, FORMULAR_TB_TABLELVCHANGE, False)
                ' m_bCellChange is set outside this method. Undo storage is enabled only when it
                ' says a cell changed.
                If m_bCellChange Then
                    Call m_InputUndo.SetCanAdd() '表内容变化，设置为能存储
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recursively changes TBLevel for a table and all its descendants: bGrade set subtracts 1, and
    ''' clear adds 1. The recursion filters on TBUIDUpLevel, which is not modified here, so the
    ''' child-before-parent order does not affect which rows are reached.
    ''' </summary>
    Private Sub ChangeChildGrade(ByVal strUpGradeDBUID As String, ByVal bGrade As Boolean)
        Dim rowTb As DataRow
        Dim rowChild As DataRow
        Dim arowChilds() As DataRow
        Dim strFind As String
        Dim i As Integer

        rowTb = m_dataSet.Tables("TableInf").Rows.Find(strUpGradeDBUID)
        If Not (rowTb Is Nothing) Then
            strFind = "TBUIDUpLevel='" & strUpGradeDBUID & "'"
            arowChilds = m_dataSet.Tables("TableInf").Select(strFind)
            For i = 0 To arowChilds.Length - 1
                rowChild = arowChilds(i)
                Me.ChangeChildGrade(GetGuidString(CType(rowChild("TBUID"), Guid)), bGrade)
            Next
            If bGrade Then
                rowTb("TBLevel") = CInteger(rowTb("TBLevel"), 0) - 1
            Else
                rowTb("TBLevel") = CInteger(rowTb("TBLevel"), 0) + 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves the former parent's children that are positioned after iBefPosition under
    ''' strUpGradeTBUID and numbers them after that parent's current highest position, which is -1
    ''' when it has no children. For example, if the new parent has children at 0 and 1, and former
    ''' siblings sit at 3 and 4 with iBefPosition 2, those two become positions 2 and 3. They are
    ''' numbered in the order Select returns them.
    ''' </summary>
    Private Sub SetUpGradeDBUID(ByVal strUpGradeTBUID As String, ByVal strBefUpGradeDBUID As String, ByVal iBefPosition As Integer)
        '设置原上级表单的下级表单的次序（LevelPosition）
        Dim rowChild As DataRow
        Dim arowChilds() As DataRow
        Dim strFind As String
        Dim i As Integer
        Dim iMaxNo As Integer = -1

        strFind = "TBUIDUpLevel='" & strUpGradeTBUID & "'" '已在该级数的表单
        arowChilds = m_dataSet.Tables("TableInf").Select(strFind)
        For i = 0 To arowChilds.Length - 1
            rowChild = arowChilds(i)
            If Not (rowChild Is Nothing) Then
                If CInteger(rowChild("TBLevelPosition"), 0) > iMaxNo Then
                    iMaxNo = CInteger(rowChild("TBLevelPosition"), 0)
                End If
            End If
        Next

        arowChilds = m_dataSet.Tables("TableInf").Select("TBUIDUpLevel='" & strBefUpGradeDBUID & "' AND TBLevelPosition>" & iBefPosition)
        For i = 0 To arowChilds.Length - 1
            rowChild = arowChilds(i)
            If Not (rowChild Is Nothing) Then
                iMaxNo = iMaxNo + 1
                rowChild("TBUIDUpLevel") = GetGUIDByStr(strUpGradeTBUID)
                rowChild("TBLevelPosition") = iMaxNo
            End If
        Next
    End Sub
    '删除行（只能删除预定义无限行的子行）
    Private Sub DelRow(ByVal strTBUID As String)
        Dim rowRow As DataRow
        Dim arowRows() As DataRow
        Dim strFind As String
        Dim i As Integer

        ' Keeps RORowNo 1 and deletes every later RowInf row of the table, which is the cleanup
        ' run when a table becomes the MXW kind.
        strFind = "TBUID=" & "'" & strTBUID & "'" & " And RORowNo>1"
        arowRows = m_dataSet.Tables("RowInf").Select(strFind)
        For i = 0 To arowRows.Length - 1
            rowRow = arowRows(i)
            rowRow.Delete()
        Next
    End Sub
    ''' <summary>
    ''' Walks all descendants depth-first and raises the ByRef iLevel to the largest TBLevel found.
    ''' The caller's starting value acts as the floor. For example, a seed of 2 with a child at
    ''' level 3 and a grandchild at level 4 gives 4. An empty ID leaves iLevel unchanged.
    ''' </summary>
    Private Sub GetChildLever(ByVal strTBUID As String, ByRef iLevel As Integer)
        Dim row As DataRow
        Dim arowChild() As DataRow
        Dim i As Integer

        If strTBUID <> "" Then
            arowChild = m_dataSet.Tables("TableInf").Select("TBUIDUpLevel='" & strTBUID & "'")
            For i = 0 To arowChild.Length - 1
                row = arowChild(i)
                If CInteger(row("TBLevel"), 0) > iLevel Then
                    iLevel = CInteger(row("TBLevel"), 0)
                End If
                Call GetChildLever(GetGuidString(CType(row("TBUID"), Guid)), iLevel)
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Resets every column except column 0 of the current row to the Normal style. That style comes
    ''' from c1fgDataView's style collection, not from c1fgTblView's.
    ''' </summary>
    Private Sub c1fgTblView_LeaveCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgTblView.LeaveCell
        Dim i As Integer
        For i = 1 To c1fgTblView.Cols.Count - 1
            Dim fontStyle As C1.Win.C1FlexGrid.CellStyle = c1fgDataView.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Normal)
            c1fgTblView.SetCellStyle(c1fgTblView.Row, i, fontStyle)
        Next i
    End Sub

    ''' <summary>
    ''' A level-0 row cannot be promoted, and a level-9 row cannot be demoted. Between those levels,
    ''' demotion is blocked when the row directly above is exactly one level shallower, which means
    ''' it is this row's parent. For level 1 and deeper, the row above always exists.
    ''' </summary>
    Private Sub SetEnableUpDownCMD()
        '设置上移、下移按钮的状态
        If (Me.c1fgTblView.Rows(Me.c1fgTblView.Row).Node.Level = 0) Then
            cmdUpgrd.Enabled = False
            cmdDowngrd.Enabled = True
        ElseIf (Me.c1fgTblView.Rows(Me.c1fgTblView.Row).Node.Level = 9) Then
            cmdUpgrd.Enabled = True
            cmdDowngrd.Enabled = False
        Else
            If Me.c1fgTblView.Rows(Me.c1fgTblView.Row).Node.Level = Me.c1fgTblView.Rows(Me.c1fgTblView.Row - 1).Node.Level + 1 Then
                cmdUpgrd.Enabled = True
                cmdDowngrd.Enabled = False
            Else
                cmdUpgrd.Enabled = True
                cmdDowngrd.Enabled = True
            End If
        End If
    End Sub

    Private Sub c1fgTblView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1fgTblView.Click
        SetEnableShowHideCMD() '设置工具条上的扩展行与缩并行按钮的可用性
    End Sub

    ''' <summary>
    ''' Show is enabled only for a collapsed node that has children, and Hide only for an expanded
    ''' node with children. Both are disabled for a leaf.
    ''' </summary>
    Private Sub SetEnableShowHideCMD()
        With Me.c1fgTblView
            If .Rows(.Row).Node.Children > 0 Then
                If .Rows(.Row).Node.Expanded Then
                    Me.cmdShowSub.Enabled = False
                    Me.cmdHideSub.Enabled = True
                Else
                    Me.cmdShowSub.Enabled = True
                    Me.cmdHideSub.Enabled = False
                End If
            Else
                Me.cmdShowSub.Enabled = False
                Me.cmdHideSub.Enabled = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Clears the field grid from row 1 down, then writes each FieldInf row of the selected table
    ''' at the grid row equal to its FDDisplayNo. That means the display number directly selects the
    ''' row. m_iMaxFdNo ends as the field count, and it is reset only when a table is selected.
    ''' </summary>
    Private Sub ShowFDView()
        Dim rowTb As DataRow
        Dim fdrows() As DataRow
        Dim fdrow As DataRow

        Dim strTBUID As String
        Dim intFdNo As Integer
        Dim iRow As Integer
        With Me.c1fgFldView
            ' The flag is set only for the duration of Clear, so other code can tell that cell
            ' changes come from the clear and not from user edits.
            m_bGirdClear = True '显示GIRD单元内容时，记录是否Clear gird
            .Clear(C1.Win.C1FlexGrid.ClearFlags.Content, 1, 0, Me.c1fgFldView.Rows.Count - 1, Me.c1fgFldView.Cols.Count - 1)
            m_bGirdClear = False '显示GIRD单元内容时，记录是否Clear gird

            strTBUID = CString(Me.c1fgTblView.GetData(Me.c1fgTblView.Row, 1), "")
            If RTrim(strTBUID) <> "" Then
                rowTb = m_dataSet.Tables("TableInf").Rows.Find(strTBUID)
                m_iMaxFdNo = 0
                fdrows = m_dataSet.Tables("FieldInf").Select("TBUID='" & strTBUID & "'")
                For iRow = 0 To fdrows.Length - 1
                    fdrow = fdrows(iRow)

                    intFdNo = CInt(fdrow("FDDisplayNo"))
                    .SetData(intFdNo, 1, GetGuidString(CType(fdrow("FDUID"), Guid)))
                    .Item(intFdNo, 0) = intFdNo
                    .Item(intFdNo, 2) = fdrow("FDName")
                    ' Only the four known database type codes get a type text. Any other code
                    ' leaves column 3 empty after the clear.
                    If Val(fdrow("FDType")) = DB_FDTYPE_INT Then
                        .Item(intFdNo, 3) = FDTYPE_INT
                    ElseIf Val(fdrow("FDType")) = DB_FDTYPE_DOUBLE Then
                        .Item(intFdNo, 3) = FDTYPE_DBL
                    ElseIf Val(fdrow("FDType")) = DB_FDTYPE_DATE Then
                        .Item(intFdNo, 3) = FDTYPE_DATE
                    ElseIf Val(fdrow("FDType")) = DB_FDTYPE_STRING Then
                        .Item(intFdNo, 3) = FDTYPE_STR
                    End If
                    .Item(intFdNo, 4) = fdrow("FDDescribe")
                    ' Column 5 is filled only when G_FromZCPGTableNm is non-empty.
                    If G_FromZCPGTableNm <> "" Then
                        .Item(intFdNo, 5) = fdrow("FDRowAdd")
                    End If

                    m_iMaxFdNo = m_iMaxFdNo + 1
                Next
            End If
        End With
    End Sub

    Private Sub cmdNewFld_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdNewFld.Click
        System.Diagnostics.Debug.WriteLine("用户操作：增加字段记录")
        System.Diagnostics.Debug.Flush()
        ' The dataset is backed up before the edit so that AddUndo can record the state before the
        ' change.
        m_InputUndo.Backup(basDBio.m_dataSet)
        EditFdData(True)
        AddUndo()
    End Sub

    Private Sub cmdFDInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdFDInfo.Click
        System.Diagnostics.Debug.WriteLine("用户操作：显示字段信息")
        System.Diagnostics.Debug.Flush()
        m_InputUndo.Backup(basDBio.m_dataSet)
        EditFdData(False)
        AddUndo()
    End Sub

    Private Sub cmdDelFld_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs) Handles cmdDelFld.Click
        System.Diagnostics.Debug.WriteLine("用户操作：删除字段")
        System.Diagnostics.Debug.Flush()
        m_InputUndo.Backup(basDBio.m_dataSet)
        DelFld()
        AddUndo()
    End Sub

    Private Sub c1fgFldView_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles c1fgFldView.DoubleClick
        System.Diagnostics.Debug.WriteLine("用户操作：双击字段信息")
        System.Diagnostics.Debug.Flush()
        m_InputUndo.Backup(basDBio.m_dataSet)
        EditFdData(False)
        AddUndo()
    End Sub

    ''' <summary>
    ''' A double-click in column 3 opens the field dialog with the same backup/undo bracket and sets
    ''' e.Cancel, which stops the grid's own double-click handling for that cell.
    ''' </summary>
    Private Sub c1fgFldView_BeforeDoubleClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles c1fgFldView.BeforeDoubleClick
        If Me.c1fgFldView.Col = 3 Then
            Me.m_InputUndo.Backup(basDBio.m_dataSet)
            Me.EditFdData(False)
            Me.AddUndo()
            e.Cancel = True
        End If
    End Sub


End Class
