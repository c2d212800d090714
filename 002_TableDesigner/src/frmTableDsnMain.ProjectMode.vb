' Extends the main designer form with three jobs: walking the TableInf hierarchy to pick the next
' table to print, resetting print state around a print run, and, when opened on
' G_FromZCPGFileName, loading that file with file commands disabled and logging every pending
' dataset change to a change-record table. GetNextTBUID drives the recursive SearchChildData, and
' the two share the field m_CurrentPrintTBUID and a ByRef found flag. SetTmpModifiedTable takes
' GetChanges from TableInf, FieldInf, RelationInf and RowInf, turns each changed row into a record
' through AddTmpModTableRecords, then creates or saves that table through NewTable or SaveTable.
Imports System.Drawing.Printing

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Imports System.Data.OleDb
Imports System.Math


Partial Public Class frmTableDsnMain
    Inherits System.Windows.Forms.Form

#Region "追加代码"



#End Region

    '得到下一个UID值
    'm_CurrentPrintTBUID以m_dataSet(TableInf)的第一个表为基准,循环
    'm_CurrentPrintTBUID决定是否打印完
    Private Sub GetNextTBUID()
        Dim bDone As Boolean

        Dim objFDView As New DataView(m_dataSet.Tables("FieldInf"))
        Dim objTBView As New DataView(m_dataSet.Tables("TableInf"))

        Dim strLastTBUID As String

        ' The previous UID is kept and the field cleared, because SearchChildData writes
        ' m_CurrentPrintTBUID only when it reaches the table after strLastTBUID; an empty field
        ' afterwards means no table follows.
        strLastTBUID = m_CurrentPrintTBUID
        m_CurrentPrintTBUID = ""

        ' Root rows are ordered by level and position, and only Item(0) is walked, so the
        ' traversal starts from the first root table.
        objTBView.Sort = "TBLevel,TBLevelPosition"
        objTBView.RowFilter = "TBLevel=0"

        bDone = False

        Do While bDone = False
            ' The walk is a depth-first preorder: a table comes before its children, and children
            ' come in TBLevelPosition order.
            SearchChildData(strLastTBUID, objTBView.Item(0), False)
            If RTrim(m_CurrentPrintTBUID) <> "" Then
                objFDView.RowFilter = "TBUID='" & m_CurrentPrintTBUID & "'"
                ' Tables with no FieldInf rows are skipped by searching again from them. Example:
                ' order A, B, C with last = A; B has no fields, so last becomes B and the next
                ' pass returns C.
                If objFDView.Count > 0 Then
                    bDone = True
                Else
                    strLastTBUID = m_CurrentPrintTBUID
                    m_CurrentPrintTBUID = ""
                End If
            Else
                ' An empty result means the tree is exhausted, which ends printing.
                bDone = True
            End If
        Loop

    End Sub

    ''' <summary>
    ''' bFound is ByRef through every recursive call, so a match set deep in one branch carries to
    ''' the next sibling or the parent's next child. Example: R has children A and B, A has child
    ''' A1; searching for A sets the flag at A and records A1; if A had no children, B would be
    ''' recorded.
    ''' </summary>
    Private Function SearchChildData(ByVal strTBUID As String, ByVal objDataRowView As DataRowView, ByRef bFound As Boolean) As String
        '查找strTBUID的下一个表的表UID（只查找第一张），并用m_CurrentPrintTBUID记录下
        '先执行查找,当bfound当时才可以执行查找.
        '执行查找,执行递归调用；

        If objDataRowView Is Nothing Then
            Exit Function
        End If

        ' The flag is tested before this node is compared, so the matching table itself is never
        ' recorded, only the next one visited. Clearing the flag keeps later nodes from
        ' overwriting the result.
        If bFound Then
            m_CurrentPrintTBUID = basDBio.GetGuidString(objDataRowView.Item("TBUID"))
            '结束递归,可以优化掉.
            bFound = False
        End If

        Dim objTBView As New DataView(m_dataSet.Tables("TableInf"))
        objTBView.Sort = "TBLevelPosition"

        objTBView.RowFilter = "TBUIDUpLevel='" & basDBio.GetGuidString(objDataRowView.Item("TBUID")) & "'"


        ' Setting the flag here makes the first child of the matching table, if any, the next one
        ' recorded.
        If basDBio.GetGuidString(objDataRowView.Item("TBUID")) = strTBUID Then
            bFound = True
        Else
            '执行判断，如果到了自己所在章节，True,是寻找下一个
        End If

        Dim objEnumView As DataRowView
        For Each objEnumView In objTBView
            SearchChildData = SearchChildData(strTBUID, objEnumView, bFound)
        Next

    End Function

    Private Sub m_pDoc_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles m_pDoc.BeginPrint

        ' Page numbering restarts at 1 for each print run.
        m_iCurrentPage = 1


    End Sub

    Private Sub m_pDoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles m_pDoc.EndPrint


        ' Clearing the page and the current UID makes the next print run start again from the top
        ' of the table tree.
        m_iCurrentPage = 0
        m_CurrentPrintTBUID = ""

        Dim iAllPages As Integer
        iAllPages = GetAllPages()

        ' The page range is set to GetAllPages so the next print dialog offers 1 to N; with zero
        ' pages the previous settings stay as they are.
        If iAllPages > 0 Then
            m_pDoc.PrinterSettings.MinimumPage = 1
            m_pDoc.PrinterSettings.FromPage = 1
            m_pDoc.PrinterSettings.MaximumPage = iAllPages
            m_pDoc.PrinterSettings.ToPage = iAllPages
        End If

    End Sub

    ''' <summary>
    ''' Loads the file named in G_FromZCPGFileName and uses G_FromZCPGTableNm as the title when one
    ''' is set.
    ''' </summary>
    Private Sub LoadFromZCPGSystem()
        DataLoad(G_FromZCPGFileName)

        If G_FromZCPGTableNm <> "" Then
            Me.Text = G_FromZCPGTableNm
        Else
            Me.Text = "表结构管理工具 从项目-" & G_FromZCPGFileName & "调用。  " & _
                "注意：通过关闭窗体来保存更改！"
        End If

        ' SetEnable(True) runs first because it would otherwise re-enable the file and level
        ' commands turned off below; with these off, changes are kept only by closing the form, as
        ' the title says.
        SetEnable(True)
        cmdFileSaveAs.Enabled = False
        cmdFileDel.Enabled = False
        cmdFileClose.Enabled = False
        cmdFileOpen.Enabled = False
        cmdFileNew.Enabled = False
        cmdmnuRecFile.Enabled = False
        cmdFileSave.Enabled = False

        cmdUpgrd.Enabled = False
        cmdDowngrd.Enabled = False

    End Sub

    '把数据库表的更改写入临时表。。。
    '结构：TMPID(bigint)，TMPTBUID,TMPModUID,TMPModObject,TMPModType,TMPModOldName，TMPModNewName
    'TMPID,一个自动计数字段
    'TMPModType, 1=add,2=Modified,4=delete
    'TMPModOldName，TMPModNewName,长度均为255
    'TMPModObject,记录修改的条目，1=表，2=字段，3=钩稽,5=行号信息
    Private Sub SetTmpModifiedTable()

        Dim bNewTableFlag As Boolean

        Dim objCloumn As DataColumn
        Dim objRow As DataRow
        Dim objTable As DataTable


        ' The record table is built once and kept in m_dtTmpTable; bNewTableFlag later picks
        ' NewTable for the first write and SaveTable for later ones.
        If m_dtTmpTable Is Nothing Then
            bNewTableFlag = True

            m_dtTmpTable = New DataTable("TMP_FormZCPGModified")
            With m_dtTmpTable
                ' TMPID is an auto-incrementing Long and the primary key, so every record added
                ' gets its own number.
                objCloumn = .Columns.Add("TMPID", GetType(Long))
                objCloumn.AutoIncrement = True

                .Columns.Add("TMPTBUID", GetType(Guid))
                .Columns.Add("TMPModUID", GetType(Guid))
                .Columns.Add("TMPModObject", GetType(Int16))
                .Columns.Add("TMPModType", GetType(Int16))

                objCloumn = .Columns.Add("TMPModOldName", GetType(String))
                objCloumn.MaxLength = 255

                objCloumn = .Columns.Add("TMPModNewName", GetType(String))
                objCloumn.MaxLength = 255

                .PrimaryKey = New DataColumn() {.Columns("TMPID")}
            End With
        Else
            bNewTableFlag = False
        End If

        ' GetChanges returns Nothing when a table has no pending changes, and otherwise a separate
        ' table holding only the changed rows.
        If Not m_dataSet.Tables("TableInf").GetChanges Is Nothing Then
            objTable = m_dataSet.Tables("TableInf").GetChanges

            Debug.WriteLine("表更改个数: " & CStr(objTable.Rows.Count))
            Debug.Flush()


            AddTmpModTableRecords(objTable, m_dtTmpTable)
            ' Reset empties the copy once its rows have been recorded.
            objTable.Reset()
            objTable = Nothing
        End If

        If Not m_dataSet.Tables("FieldInf").GetChanges Is Nothing Then
            objTable = m_dataSet.Tables("FieldInf").GetChanges

            Debug.WriteLine("字段更改个数: " & CStr(objTable.Rows.Count))
            Debug.Flush()
            AddTmpModTableRecords(objTable, m_dtTmpTable)
            objTable.Reset()
            objTable = Nothing
        End If

        If Not m_dataSet.Tables("RelationInf").GetChanges Is Nothing Then
            objTable = m_dataSet.Tables("RelationInf").GetChanges

            Debug.WriteLine("钩稽关系更改个数: " & CStr(objTable.Rows.Count))
            Debug.Flush()
            AddTmpModTableRecords(objTable, m_dtTmpTable)
            objTable.Reset()
            objTable = Nothing
        End If

        If Not m_dataSet.Tables("RowInf").GetChanges Is Nothing Then
            objTable = m_dataSet.Tables("RowInf").GetChanges

            Debug.WriteLine("行号信息更改个数: " & CStr(objTable.Rows.Count))
            Debug.Flush()
            AddTmpModTableRecords(objTable, m_dtTmpTable)
            objTable.Reset()
            objTable = Nothing
        End If

        ' Rows.Count includes records accepted by earlier calls, so once any change has been
        ' logged G_ReturnVal stays 1.
        If m_dtTmpTable.Rows.Count > 0 Then
            G_ReturnVal = 1
            If bNewTableFlag Then
                If NewTable(G_FromZCPGFileName, m_dtTmpTable) <> 0 Then
                    Debug.WriteLine("临时表创建失败！")
                    Debug.Flush()
                Else
                    ' AcceptChanges runs only when NewTable returns 0; on failure the rows stay
                    ' pending and are offered again next time.
                    m_dtTmpTable.AcceptChanges()

                    Debug.WriteLine("记录模版修改的临时表成功创建！")
                    Debug.Flush()
                End If
            Else

                If SaveTable(G_FromZCPGFileName, m_dtTmpTable) <> 0 Then
                    Debug.WriteLine("保存临时表失败！")
                    Debug.Flush()
                Else
                    ' As above, SaveTable must return 0 before the records are marked as stored.
                    m_dtTmpTable.AcceptChanges()

                    Debug.WriteLine("保存临时表成功！")
                    Debug.Flush()
                End If
            End If
        End If
    End Sub

    Private Sub AddTmpModTableRecords(ByVal dtModifiedTable As DataTable, ByRef dtTempRecordTable As DataTable)

        Debug.WriteLine("AddTmpModTableRecords")

        Dim objRow As DataRow, objNewRow As DataRow

        Dim iModObject As Integer
        Dim strName As String, strUIDColumn As String
        Dim iRowState As DataRowState

        ' GetChanges keeps the source TableName, so the name picks the UID column, name column and
        ' object code for that kind of change.
        Select Case dtModifiedTable.TableName

            Case "TableInf"
                ' strUIDColumn names the UID column of the changed item, and strName names its name
                ' column. RelationInf has no name column, so its added and modified records leave
                ' both name columns unset.
                strUIDColumn = "TBUID"
                strName = "TBUName"
                iModObject = DEF_MODOBJECT_TB
            Case "FieldInf"
                strUIDColumn = "FDUID"
                strName = "FDName"
                iModObject = DEF_MODOBJECT_FD
            Case "RelationInf"
                strUIDColumn = "REUID"
                strName = ""
                iModObject = DEF_MODOBJECT_RE

            Case "RowInf"
                strUIDColumn = "ROUID"
                strName = "RORowNo"
                iModObject = DEF_MODOBJECT_RO
        End Select

        For Each objRow In dtModifiedTable.Rows

            ' Each changed row gives exactly one record; rows in any other state are skipped.
            Select Case objRow.RowState
                ' A new item has no earlier name, so old and new name both take the current value.
                Case DataRowState.Added
                    objNewRow = dtTempRecordTable.NewRow
                    objNewRow.Item("TMPTBUID") = objRow.Item("TBUID")
                    objNewRow.Item("TMPModUID") = objRow.Item(strUIDColumn)
                    objNewRow.Item("TMPModObject") = iModObject
                    objNewRow.Item("TMPModType") = 1
                    If strName <> "" Then
                        objNewRow.Item("TMPModOldName") = objRow.Item(strName)
                        objNewRow.Item("TMPModNewName") = objRow.Item(strName)
                    End If
                    dtTempRecordTable.Rows.Add(objNewRow)
                    objNewRow = Nothing


                Case DataRowState.Modified
                    objNewRow = dtTempRecordTable.NewRow
                    objNewRow.Item("TMPTBUID") = objRow.Item("TBUID")
                    objNewRow.Item("TMPModUID") = objRow.Item(strUIDColumn)

                    '目前有些表更新当作删除、增加处理，先做个变通处理。
                    Dim iRowModObject As Integer = iModObject
                    ' A field whose FDType changed is recorded as DEF_MODOBJECT_FD_TYPE instead of
                    ' DEF_MODOBJECT_FD, which separates a type change from a rename. Code 4 is not in
                    ' the list above SetTmpModifiedTable.
                    If iModObject = DEF_MODOBJECT_FD Then
                        ' CInteger turns a null FDType into 0 before Original and Current are
                        ' compared.
                        If CInteger(objRow.Item("FDType", DataRowVersion.Original), 0) <> _
                            CInteger(objRow.Item("FDType", DataRowVersion.Current), 0) Then
                            iRowModObject = DEF_MODOBJECT_FD_TYPE
                        End If
                    End If

                    objNewRow.Item("TMPModObject") = iRowModObject

                    objNewRow.Item("TMPModType") = 2
                    If strName <> "" Then
                        ' Original and Current give the name before and after the edit, e.g.
                        ' FDName "A" renamed to "B" records old "A" and new "B".
                        objNewRow.Item("TMPModOldName") = objRow.Item(strName, DataRowVersion.Original)
                        objNewRow.Item("TMPModNewName") = objRow.Item(strName, DataRowVersion.Current)
                    End If

                    dtTempRecordTable.Rows.Add(objNewRow)
                    objNewRow = Nothing

                Case DataRowState.Deleted
                    ' A deleted row cannot be read in its Current version, so RejectChanges
                    ' restores it; this acts on the GetChanges copy, not on m_dataSet, and leaves
                    ' Original and Current equal, so both name columns hold the deleted name.
                    objRow.RejectChanges()

                    Debug.WriteLine("AddTmpModTableRecords,delete")
                    Debug.Flush()
                    objNewRow = dtTempRecordTable.NewRow
                    objNewRow.Item("TMPTBUID") = objRow.Item("TBUID")
                    objNewRow.Item("TMPModUID") = objRow.Item(strUIDColumn)
                    objNewRow.Item("TMPModObject") = iModObject
                    objNewRow.Item("TMPModType") = 4

                    If strName <> "" Then
                        objNewRow.Item("TMPModOldName") = objRow.Item(strName, DataRowVersion.Original)
                        objNewRow.Item("TMPModNewName") = objRow.Item(strName, DataRowVersion.Current)
                    Else
                        ' A deleted relation has no name column, so its FDUID and ROUID are stored
                        ' as text in the two name columns instead.
                        objNewRow.Item("TMPModOldName") = GetGuidString(objRow.Item("FDUID"))
                        objNewRow.Item("TMPModNewName") = GetGuidString(objRow.Item("ROUID"))
                    End If

                    dtTempRecordTable.Rows.Add(objNewRow)

                    Debug.WriteLine("AddTmpModTableRecords,delete end")
                    Debug.Flush()
                    objNewRow = Nothing
            End Select
        Next objRow


    End Sub

    Private Sub cmdHelpInfo_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelpInfo.Click
        ' The help-info command runs the formula-type pass below.
        testSetFormulaType()
    End Sub



    ''' <summary>
    ''' For every relation of every table whose trimmed REFormula starts with "=", the formula is
    ''' passed through ChangeFormulaToShow and ChangeFormulaToDB, and only the resulting formula
    ''' type is written to REFormulaType. A null or empty formula fails the "=" test and is left
    ''' alone.
    ''' </summary>
    Private Sub testSetFormulaType()

        Dim objRowTB As DataRow, objRowRELA As DataRow
        Dim iRowAdd As Integer
        Dim guidTBUID As Guid
        Dim iFormulaType As Integer

        Dim strFormula As String
        Dim I As Integer


        Me.Cursor = Cursors.AppStarting

        For Each objRowTB In m_dataSet.Tables("TableInf").Rows

            guidTBUID = objRowTB.Item("TBUID")

            For Each objRowRELA In m_dataSet.Tables("RelationInf").Select("TBUID='" & GetGuidString(guidTBUID) & "'")
                '得到新格式公式
                If Mid(Trim(CString(objRowRELA.Item("REFormula"), "")), 1, 1) = "=" Then

                    strFormula = CString(objRowRELA.Item("REFormula"), "")
                    ChangeFormulaToShow(strFormula, GetGuidString(objRowRELA.Item("TBUID")))

                    ' iRowAdd starts at 0 and is passed into each call and replaced by its result,
                    ' so the value runs on from one relation to the next across all tables.
                    iRowAdd = ChangeFormulaToDB(strFormula, GetGuidString(guidTBUID), iRowAdd, iFormulaType)

                    objRowRELA.Item("REFormulaType") = iFormulaType

                End If
            Next
        Next

        Me.Cursor = Cursors.Default

        MsgBox("Done!")

    End Sub

End Class
