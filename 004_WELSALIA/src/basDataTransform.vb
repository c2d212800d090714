' Converts an old-format project file into a new project file built from a template. DataTransform
' reads the old environment row, uses its Field12 value (0 to 3) to pick a template by name
' through GetModelFile, and records that choice in m_Model_Type. It then copies the template to
' the new path, writes the basic project tables into it, and calls BeginTrans. BeginTrans fills
' the project and evaluation headers and hands each old data table, with its field and table
' metadata, to DoCopy. DoCopy reads m_Model_Type to apply rules for particular tables, so
' DataTransform must set it before BeginTrans runs.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Module basDataTransform

#Region "常量定义"
    ''' <summary>
    ''' Error text prefix. The template name that was not found is appended to it.
    ''' </summary>
    Const ERR_GET_MODLEFILE As String = "取得模板文件失败："
#End Region

#Region "变量定义"
    ''' <summary>
    ''' Set by DataTransform from the old Field12 value (0, 1, 2 or 3) and read by DoCopy. It is
    ''' module state and is only assigned in a matching branch, so a Field12 outside 0 to 3 leaves
    ''' the value from an earlier call in place.
    ''' </summary>
    Private m_Model_Type As Integer
#End Region


#Region "主函数代码"
    ''' <summary>
    ''' Returns 0 on success. It returns 1 when a step exits early: the old file can't be read, it
    ''' has no environment row, or BeginTrans fails. It returns -1 when an exception is thrown, with
    ''' strErrMessage holding the reason.
    ''' </summary>
    Public Function DataTransform(ByVal strOldDataFileName As String, ByVal strNewDataFileName As String, Optional ByRef strErrMessage As String = "") As Integer
        Dim intFlagGoOn As Integer
        Dim dsOldFile As DataSet
        Dim dsVarProp As DataSet

        Dim lstStr As ArrayList

        ' Starts as failure so that every Exit Try returns 1. Only the last step of the Try sets
        ' it to 0.
        intFlagGoOn = 1

        Try

            dsOldFile = New DataSet()
            lstStr = New ArrayList()
            lstStr.Add("TableEnviron")

            Dim strDefaultModelFile As String
            Dim strRemark As String

            ' A nonzero result is treated as failure, as it is for the other basDBInOut calls
            ' here. Exit Try returns 1 and leaves strErrMessage untouched.
            If basDBInOut.GetTableDataNotZip(strOldDataFileName, dsOldFile, lstStr) Then Exit Try
            If dsOldFile.Tables("TableEnviron").Rows.Count = 0 Then Exit Try

            ' Each branch pairs a template name with the model type DoCopy uses later. The message
            ' is set before the empty Throw so that the Catch keeps it rather than the exception's
            ' own text.
            If CInteger(dsOldFile.Tables("TableEnviron").Rows(0)("Field12"), 0) = 0 Then
                strDefaultModelFile = GetModelFile("标准会计制度")
                If strDefaultModelFile = "" Then
                    strErrMessage = ERR_GET_MODLEFILE & "标准会计制度"
                    Throw New Exception()
                End If
                m_Model_Type = 0
            ElseIf CInteger(dsOldFile.Tables("TableEnviron").Rows(0)("Field12"), 0) = 1 Then
                strDefaultModelFile = GetModelFile("新会计制度")
                If strDefaultModelFile = "" Then
                    strErrMessage = ERR_GET_MODLEFILE & "新会计制度"
                    Throw New Exception()
                End If
                m_Model_Type = 1
            ElseIf CInteger(dsOldFile.Tables("TableEnviron").Rows(0)("Field12"), 0) = 2 Then
                strDefaultModelFile = GetModelFile("新准则会计制度")
                If strDefaultModelFile = "" Then
                    strErrMessage = ERR_GET_MODLEFILE & "新准则会计制度"
                    Throw New Exception()
                End If
                m_Model_Type = 2
            ElseIf CInteger(dsOldFile.Tables("TableEnviron").Rows(0)("Field12"), 0) = 3 Then
                strDefaultModelFile = GetModelFile("新准则中评协格式")
                If strDefaultModelFile = "" Then
                    strErrMessage = ERR_GET_MODLEFILE & "新准则中评协格式"
                    Throw New Exception()
                End If

                m_Model_Type = 3
            End If


            dsVarProp = New DataSet()
            ' dsVarProp receives the basic project tables, which CreatePrjFile then writes into
            ' the new file.
            basNewPrj.AddBasicPrjTables(dsVarProp, strRemark)

            ' The template must be copied first, overwriting any existing file, because
            ' CreatePrjFile and BeginTrans both work on the file at strNewDataFileName.
            System.IO.File.Copy(strDefaultModelFile, strNewDataFileName, True)

            '第二步：将原文件数据进行转移
            G_MainForm.lblStatus2.Text = "正在作转换前准备..."
            G_MainForm.lblStatus2.Refresh()

            '创建新文件
            If basNewPrj.CreatePrjFile(strNewDataFileName, dsVarProp, strErrMessage) <> 0 Then Throw New Exception()

            '转换数据
            If BeginTrans(strOldDataFileName, strNewDataFileName) Then Exit Try

            ' Runs only after the converted data has been saved by BeginTrans.
            basDBInOut.AddWidthColumn(strNewDataFileName)
            G_MainForm.lblStatus2.Text = "项目文件转换完成！"

            G_MainForm.lblStatus2.Refresh()

            intFlagGoOn = 0

        Catch ex As Exception
            ' A message set before the throw wins over the exception's text.
            If strErrMessage = "" Then strErrMessage = ex.Message
            Return -1
        End Try

        Return intFlagGoOn
    End Function
#End Region


#Region "私有函数过程"

    ''' <summary>
    ''' Returns 0 after the converted data is saved and 1 on any error. On error nothing is saved,
    ''' because SavePrj is the last step. It works in two passes: first the header tables, then
    ''' every old data table listed in TableInf with Field6 at most 6.
    ''' </summary>
    Private Function BeginTrans(ByVal strOldFileName As String, ByVal strNewFileName As String) As Integer
        Dim intTableNum As Integer      '定义记录数

        Dim lstOldTable As ArrayList
        Dim lstNewTable As ArrayList

        Dim dvTables As DataView                    '表信息Dataview
        Dim dvField As DataView
        Dim dvTbl As DataView

        Dim dsOldData As DataSet
        Dim dsNewData As DataSet

        Try
            dsOldData = New DataSet()
            lstOldTable = New ArrayList()
            lstOldTable.Clear()

            ' TableColInf is loaded here and kept for the whole run because DoCopy reads it for
            ' column checks.
            lstOldTable.Add("TableEnviron")
            lstOldTable.Add("TableInf")
            lstOldTable.Add("TableColInf")
            lstOldTable.Add("TablePeople")


            dsNewData = New DataSet()
            lstNewTable = New ArrayList()
            lstNewTable.Clear()
            ' TableInf and FieldInf in the new file describe each new table and its fields. Both
            ' are used to find the target and its column types.
            lstNewTable.Add("INF_ProjectInf")
            lstNewTable.Add("INF_EvaluateInf")
            lstNewTable.Add("TableInf")
            lstNewTable.Add("FieldInf")

            If basDBInOut.GetTableDataNotZip(strOldFileName, dsOldData, lstOldTable) Then Throw New Exception()
            ' The conversion needs the old environment row. All the project header values come
            ' from its first row.
            If dsOldData.Tables("TableEnviron").Rows.Count = 0 Then Throw New Exception()

            Dim dvEnvirion As DataView
            dvEnvirion = New DataView(dsOldData.Tables("TableEnviron"))

            If basDBInOut.GetTableData(strNewFileName, dsNewData, lstNewTable) Then Throw New Exception()

            Dim rowNewProjectInf As DataRow
            Dim rowNewEvaluateInf As DataRow
            Dim arrNewEvaluteInf As DataRow()
            Dim rowPeople As DataRow
            Dim strSubjectNo As String

            '处理INF_ProjectInf和INF_EvaluateInf表 

            strSubjectNo = System.IO.Path.GetFileNameWithoutExtension(strNewFileName)
            ' A template that already has a project row is updated in place. Otherwise a new row
            ' is built and added after it is filled.
            If dsNewData.Tables("INF_ProjectInf").Rows.Count = 0 Then
                rowNewProjectInf = dsNewData.Tables("INF_ProjectInf").NewRow()
            Else
                rowNewProjectInf = dsNewData.Tables("INF_ProjectInf").Rows(0)
            End If

            ' Each conversion gets a fresh project ID. PISubjectNo is the new file's name without
            ' its extension.
            rowNewProjectInf("PIUID") = Guid.NewGuid()
            rowNewProjectInf("PISubjectNo") = strSubjectNo
            rowNewProjectInf("PISubjectName") = RTrim(CString(dvEnvirion(0).Row("Field1"), ""))
            rowNewProjectInf("PIAssetFirm") = RTrim(CString(dvEnvirion(0).Row("Field8"), ""))
            rowNewProjectInf("PIClient") = RTrim(CString(dvEnvirion(0).Row("Field2"), ""))
            rowNewProjectInf("PIFunctionary") = RTrim(CString(dvEnvirion(0).Row("Field9"), ""))
            rowNewProjectInf("PIEvaluater") = RTrim(CString(dvEnvirion(0).Row("Field10"), ""))
            ' Joins three old fields into a '#a/b/c#' string, taken in the order Field4, Field5,
            ' Field3. For example, values "2005", "6" and "30" give "#2005/6/30#".
            rowNewProjectInf("PIBenchmark") = "#" & Trim(CString(dvEnvirion(0).Row("Field4"), "")) & "/" & Trim(CString(dvEnvirion(0).Row("Field5"), "")) & "/" & Trim(CString(dvEnvirion(0).Row("Field3"), "")) & "#"
            rowNewProjectInf("PIInstitution") = RTrim(CString(dvEnvirion(0).Row("Field11"), ""))
            rowNewProjectInf("PIJuridicalPerson") = G_RegInfo.strPIJuridicalPerson
            rowNewProjectInf("PIEvaluateMode") = 0
            ' Only the newly created row needs adding. An existing row was already edited in
            ' place.
            If dsNewData.Tables("INF_ProjectInf").Rows.Count = 0 Then
                dsNewData.Tables("INF_ProjectInf").Rows.Add(rowNewProjectInf)
            End If

            rowNewProjectInf = Nothing

            dvEnvirion.Dispose()
            dvEnvirion = Nothing

            If dsOldData.Tables("TableInf").Rows.Count = 0 Then Throw New Exception()

            dvTables = New DataView(dsOldData.Tables("TableInf"))
            dvTables.Sort = "Field1"

            ' Maps each old people row to its evaluation row through a chain of lookups: old
            ' Field1, then the old TableInf Field2, then the new TableInf TBUName and its TBUID,
            ' then Rows.Find on INF_EvaluateInf, which needs a primary key on that table. A name
            ' that matches zero old tables, or more than one, is skipped.
            For Each rowPeople In dsOldData.Tables("TablePeople").Rows
                dvTables.RowFilter = "Field1='" & Trim(CString(rowPeople("Field1"), "")) & "'"
                If dvTables.Count <> 1 Then
                    Continue For
                End If
                ' A TBUName with no match makes the index (0) throw, as does a TBUID that Find
                ' can't locate. That ends the conversion with 1.
                arrNewEvaluteInf = dsNewData.Tables("TableInf").Select("TBUName='" & dvTables(0).Row("Field2") & "'")
                rowNewEvaluateInf = dsNewData.Tables("INF_EvaluateInf").Rows.Find(arrNewEvaluteInf(0)("TBUID"))
                rowNewEvaluateInf("EITableFiller") = RTrim(CString(rowPeople("Field2"), ""))
                rowNewEvaluateInf("EIEvaluater") = RTrim(CString(rowPeople("Field3"), ""))
                ' A fill date is written only when the old value is not blank. A value CDate can't
                ' convert leaves the field as it was.
                If RTrim(CString(rowPeople("Field4"), "")) <> "" Then
                    Try
                        rowNewEvaluateInf("EITableFillDate") = CDate(rowPeople("Field4"))
                    Catch exp As InvalidCastException

                    End Try
                End If
            Next
            rowNewEvaluateInf = Nothing

            G_MainForm.lblStatus2.Text = "正在对数据进行转换..."
            G_MainForm.lblStatus2.Refresh()

            ' Replaces the per-person filter. From here on dvTables lists only the tables with
            ' Field6 at most 6, in Field1 order. Both the table lists and the progress count
            ' follow this view.
            dvTables.RowFilter = "Field6<=6"
            dvTables.Sort = "Field1"

            ' The two lists are reused as paired name lists: entry n of lstOldTable is the source
            ' of entry n of lstNewTable.
            lstOldTable.Clear()
            lstNewTable.Clear()
            '取得需要转换的所有表
            Dim vMyRow As System.Data.DataRowView

            For Each vMyRow In dvTables
                lstOldTable.Add(RTrim(CString(vMyRow("Field1"), "")))
                lstNewTable.Add(RTrim(CString(vMyRow("Field2"), "")))
            Next


            '取得资产评估结果附表及相关表的内容
            If basDBInOut.GetTableDataNotZip(strOldFileName, dsOldData, lstOldTable) Then Throw New Exception()
            If basDBInOut.GetTableData(strNewFileName, dsNewData, lstNewTable) Then Throw New Exception()

            ' The progress position advances once for each row of dvTables, whether that table is
            ' copied, skipped or empty, so it ends at dvTables.Count.
            intTableNum = 1
            dvField = New DataView(dsNewData.Tables("FieldInf"))

            dvTbl = New DataView(dsNewData.Tables("TableInf"))

            For Each vMyRow In dvTables
                Dim drTblTmp As DataRow()
                ' An old table with no rows is not copied, so its new table keeps the template
                ' content, but it still counts for progress.
                If dsOldData.Tables(RTrim(CString(vMyRow("Field1"), ""))).Rows.Count <> 0 Then
                    drTblTmp = dsNewData.Tables("TableInf").Select("TBUName='" & RTrim(CString(vMyRow("Field2"), "")) & "'")
                    ' Without exactly one TableInf row for the new name, the field metadata can't
                    ' be chosen, so the table is skipped.
                    If drTblTmp.Length <> 1 Then
                        G_MainForm.AddWithProgress(dvTables.Count, intTableNum, CString(Trim(vMyRow("Field1")), ""))
                        intTableNum = intTableNum + 1
                        Continue For
                    End If
                    ' DoCopy looks up fields by position, so this view must hold only this table's
                    ' fields, sorted by display order.
                    dvField.RowFilter = "TBUID='" & basCommon.GetGuidString(drTblTmp(0)("TBUID")) & "'"
                    dvField.Sort = "FDDisplayNo"

                    dvTbl.RowFilter = "TBUID='" & basCommon.GetGuidString(drTblTmp(0)("TBUID")) & "'"
                    ' Any error DoCopy passes on reaches this method's Catch, which abandons the
                    ' whole conversion before anything is saved.
                    DoCopy(dsOldData.Tables(RTrim(CString(vMyRow("Field1"), ""))), dsNewData.Tables(RTrim(CString(vMyRow("Field2"), ""))), dvField, dvTbl, dsOldData.Tables("TableColInf"))
                End If

                G_MainForm.AddWithProgress(dvTables.Count, intTableNum, CString(Trim(vMyRow("Field1")), ""))
                intTableNum = intTableNum + 1
            Next

            G_MainForm.lblStatus2.Text = "正在保存对数据的转换..."
            G_MainForm.lblStatus2.Refresh()


            G_MainForm.m_ProgressBarRaiser = PGBRAISER_SAVE
            ' AcceptChanges runs only after a successful save, so a failed save leaves the changes
            ' pending when the DataSet is disposed.
            If basDBInOut.SavePrj(strNewFileName, dsNewData, Nothing) Then Throw New Exception()
            dsNewData.AcceptChanges()

            Return 0
        Catch exp As Exception
            ' Reports one completed step with no table name before returning failure.
            G_MainForm.AddWithProgress(1, 1, "")
            Return 1
        Finally
            ' Runs on both the success and the failure path. Each object is checked for Nothing
            ' because an early failure can leave some of them unassigned.
            If Not lstOldTable Is Nothing Then
                lstOldTable.Clear()
                lstOldTable = Nothing
            End If
            If Not lstNewTable Is Nothing Then
                lstNewTable.Clear()
                lstNewTable = Nothing
            End If
            If Not dvTables Is Nothing Then
                dvTables.Dispose()
                dvTables = Nothing
            End If
            If Not dvTbl Is Nothing Then
                dvTbl.Dispose()
                dvTbl = Nothing
            End If
            If Not dvField Is Nothing Then
                dvField.Dispose()
                dvField = Nothing
            End If
            If Not dsOldData Is Nothing Then
                dsOldData.Dispose()
                dsOldData = Nothing
            End If
            If Not dsNewData Is Nothing Then
                dsNewData.Dispose()
                dsNewData = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Copies one old table into its new table. dvFields must hold this table's field rows sorted
    ''' by FDDisplayNo, because fields are looked up by position, and dvTable must hold its TableInf
    ''' row. Columns are removed from dtSource itself. Errors are written to the Debug output and
    ''' then passed on to the caller.
    ''' </summary>
    Private Sub DoCopy(ByVal dtSource As DataTable, ByRef dtDest As DataTable, ByVal dvFields As DataView, ByVal dvTable As DataView, ByVal dtOldVerColInf As DataTable)
        ' Three strategies are chosen by TBType. Type 2 appends new destination rows. Types 1 and
        ' 0 overwrite existing destination rows by their position in COSRowNo order.
        Try

            If dtSource.Columns.Count > 0 Then
                ' The loop runs backward because Remove shifts the indices of later columns. A
                ' forward loop would skip the column after each one removed.
                For i As Integer = dtSource.Columns.Count - 1 To 0 Step -1
                    Dim dcOldColumn As DataColumn
                    dcOldColumn = dtSource.Columns(i)
                    If Trim(dcOldColumn.ColumnName).StartsWith("NewField") Then
                        dtSource.Columns.Remove(dcOldColumn)
                    End If
                    ' Under model type 1 the old Table03-13 also loses its Field2, so its later
                    ' columns move one place left before they are mapped by position.
                    If m_Model_Type = 1 Then '新会计制度下删除表"Table03-13"中的字段‘Field2'
                        If dtSource.TableName.Equals("Table03-13") Then
                            If dcOldColumn.ColumnName.Equals("Field2") Then
                                dtSource.Columns.Remove(dcOldColumn)
                            End If
                        End If
                    End If
                    dcOldColumn = Nothing
                Next i
            End If


            Dim dvData As DataView
            ' Source rows are read in their stored order, because this view has no sort.
            dvData = New DataView(dtSource)

            ' With no TableInf row for the target, nothing is copied.
            If dvTable.Count = 1 Then
                Select Case CInteger(dvTable(0).Row("TBType"), 0)
                    Case 2  '评估表，复杂表箅
                        '首先删除类型
                        If CInteger(dvTable(0).Row("TBPreDefineWXHkm"), 0) = 1 Then
                            For Each rowOld As DataRow In dtDest.Rows
                                rowOld.Delete()
                            Next
                        End If


                        ' -1 means no shift. Otherwise it is the first source column whose
                        ' destination moves one place right.
                        Dim nInsertColumnIndex As Integer = -1
                        Dim strSqlWhere As String
                        Dim rows() As DataRow
                        ' Under model type 0, three tables are checked in TableColInf for a
                        ' matching column entry. If there is none, the old data lacks that column,
                        ' so later values shift right by one and the destination column at the gap
                        ' is left unfilled.
                        If m_Model_Type = 0 Then
                            Select Case Trim(dtSource.TableName)
                                Case "Table05-02-01"
                                    ' With this table, the filter becomes Field1='Table05-02-01'
                                    ' AND Field3='实际数量' AND Field2=6 AND Field18<>'-1'.
                                    strSqlWhere = String.Format("{0}='{1}' AND {2}='{3}' AND {4}={5} AND {6}<>'{7}'", "Field1", dtSource.TableName, "Field3", "实际数量", "Field2", 6, "Field18", "-1")
                                    rows = dtOldVerColInf.Select(strSqlWhere)
                                    If rows.Length < 1 Then
                                        nInsertColumnIndex = 5
                                    End If
                                Case "Table05-02-02"
                                    strSqlWhere = String.Format("{0}='{1}' AND {2}='{3}' AND {4}={5} AND {6}<>'{7}'", "Field1", dtSource.TableName, "Field3", "实际数量", "Field2", 5, "Field18", "-1")
                                    rows = dtOldVerColInf.Select(strSqlWhere)
                                    If rows.Length < 1 Then
                                        nInsertColumnIndex = 4
                                    End If
                                Case "Table05-02-03"
                                    strSqlWhere = String.Format("{0}='{1}' AND {2}='{3}' AND {4}={5} AND {6}<>'{7}'", "Field1", dtSource.TableName, "Field3", "实际数量", "Field2", 6, "Field18", "-1")
                                    rows = dtOldVerColInf.Select(strSqlWhere)
                                    If rows.Length < 1 Then
                                        nInsertColumnIndex = 5
                                    End If
                            End Select
                        End If


                        Dim j As Integer
                        Dim k As Integer
                        Dim nIndex As Integer
                        Dim bPure As Boolean
                        Dim rowDest As DataRow

                        ' COSRowNo numbers the appended rows from 1, in source order.
                        j = 1
                        For Each rowVar As System.Data.DataRowView In dvData
                            rowDest = dtDest.NewRow()

                            rowDest("COSRowID") = Guid.NewGuid
                            rowDest("COSRowNo") = j

                            ' A row whose Property is 1 copies only source column 0, into
                            ' destination column 2, and is marked with data source 4097. Every
                            ' other row is marked 0.
                            If CInteger(rowVar.Row("Property"), 0) = 1 Then
                                bPure = True
                                k = 0
                                rowDest(k + 2) = CString(rowVar.Row(k), "")
                            Else
                                bPure = False
                                ' The last four source columns are never copied. Source column k
                                ' normally goes to destination column k+2.
                                For k = 0 To dvData.Table.Columns.Count - 5
                                    nIndex = k + 2
                                    ' Both checks are needed because k is always at least -1. With
                                    ' nInsertColumnIndex 5, k=4 goes to column 6 and k=5 goes to
                                    ' column 8, leaving column 7 unset. Field metadata then comes
                                    ' from dvFields(6) for k=5.
                                    If k >= nInsertColumnIndex Then
                                        If nInsertColumnIndex <> -1 Then
                                            nIndex = k + 2 + 1
                                        End If
                                    End If
                                    ' Any error converting or storing one cell is swallowed. That
                                    ' cell keeps its default, and the row is still added.
                                    Try
                                        ' Field metadata is indexed by destination position minus
                                        ' 2, so dvFields must line up with the destination columns
                                        ' from index 2 on.
                                        Select Case CInteger(dvFields(nIndex - 2)("FDType"), 0)
                                            Case 2  '数字
                                                rowDest(nIndex) = CInteger(rowVar.Row(k), 0)
                                            Case 5  '货币
                                                Try
                                                    rowDest(nIndex) = CDouble(rowVar.Row(k), 0)
                                                Catch exp As InvalidCastException
                                                End Try

                                            Case 7  '日期
                                                Try
                                                    rowDest(nIndex) = CDate(rowVar.Row(k))
                                                Catch exp As InvalidCastException
                                                End Try

                                            Case Else

                                                '对于其它默认值相应的字段长度
                                                Dim strTmp As String

                                                strTmp = Trim(CString(rowVar.Row(k), ""))
                                                ' Text longer than FDTextLength is cut to that
                                                ' length. Shorter text is stored as it is after
                                                ' trimming.
                                                If strTmp.Length > CInteger(dvFields(nIndex - 2)("FDTextLength"), 0) Then
                                                    ' Overlong text keeps FDTextLength characters:
                                                    ' with a limit of 10, a 12-character value is stored
                                                    ' as 10. A limit of 0 stores an empty string.
                                                    strTmp = strTmp.Substring(0, CInteger(dvFields(nIndex - 2)("FDTextLength"), 0))
                                                End If
                                                rowDest(nIndex) = strTmp
                                        End Select

                                    Catch exp As Exception

                                    End Try
                                Next k

                            End If
                            ' Every appended row is stored with a zero subtotal, an empty
                            ' description and row state 0.
                            rowDest("COSSubTotal") = 0

                            If bPure Then
                                rowDest("COSDataSource") = 4097
                            Else
                                rowDest("COSDataSource") = 0
                            End If
                            rowDest("COSDataDescribe") = ""
                            rowDest("COSRowState") = 0

                            dtDest.Rows.Add(rowDest)
                            rowDest = Nothing

                            j = j + 1
                        Next

                    ' Only certain tables are filled for each model type: 表11 under 0, 表13 and 表14
                    ' under 1, 表12 and 表13 under 2. Other tables, and every table under model type
                    ' 3, are left unchanged.
                    Case 1
                        '复杂表
                        Dim dvDDest As DataView
                        dvDDest = New DataView(dtDest)
                        dvDDest.Sort = "COSRowNo"

                        Dim nDestRow As Integer
                        Dim i As Integer
                        Dim nCol As Integer
                        Dim strTmp As String

                        nDestRow = 0

                        If m_Model_Type = 0 Then
                            If Trim(dtDest.TableName).Equals("表11") Then
                                ' Tables of type 1 are filled in place, so the destination must
                                ' already hold at least as many rows as the source, ordered by
                                ' COSRowNo. A short destination throws out to DoCopy's Catch, which
                                ' passes the error on, and the conversion fails.
                                For Each rowVar As System.Data.DataRowView In dvData
                                    ' Source column n goes to destination column n+1 and uses
                                    ' field n-1. For example, source column 2 fills destination
                                    ' column 3 typed by dvFields(1). Source columns 0 and 1 are
                                    ' not copied.
                                    i = 1

                                    '后面的列数应该在数组dtDest中去掉一列
                                    '因为前面有一列为"序号"，在dtSource中的数据未包括此列数据
                                    For nCol = 2 To dvData.Table.Columns.Count - 1
                                        ' Only currency and date cast errors are caught here. Any
                                        ' other error stops the table and is passed on to the
                                        ' caller.
                                        Select Case CInteger(dvFields(i)("FDType"), 0)
                                            Case 2  '数字
                                                dvDDest(nDestRow).Row(nCol + 1) = CInteger(rowVar.Row(nCol), 0)
                                            Case 5  '货币
                                                Try
                                                    dvDDest(nDestRow).Row(nCol + 1) = CDouble(rowVar.Row(nCol), 0)
                                                Catch exp As InvalidCastException
                                                End Try

                                            Case 7  '日期
                                                Try
                                                    dvDDest(nDestRow).Row(nCol + 1) = CDate(rowVar.Row(nCol))
                                                Catch exp As InvalidCastException
                                                End Try
                                            Case Else
                                                '对于其它默认值相应的字段长度
                                                strTmp = Trim(CString(rowVar.Row(nCol), ""))
                                                If strTmp.Length > CInteger(dvFields(i)("FDTextLength"), 0) Then
                                                    strTmp = strTmp.Substring(0, CInteger(dvFields(i)("FDTextLength"), 0))
                                                End If
                                                dvDDest(nDestRow).Row(nCol + 1) = strTmp

                                        End Select
                                        i = i + 1
                                    Next nCol
                                    nDestRow = nDestRow + 1
                                Next

                            End If
                        ElseIf m_Model_Type = 1 Then
                            ' Same mapping as the model type 0 branch, applied to two tables.
                            If Trim(dtDest.TableName).Equals("表13") OrElse Trim(dtDest.TableName).Equals("表14") Then
                                For Each rowVar As System.Data.DataRowView In dvData
                                    i = 1

                                    '后面的列数应该在数组dtDest中去掉一列
                                    '因为前面有一列为"序号"，在dtSource中的数据未包括此列数据
                                    For nCol = 2 To dvData.Table.Columns.Count - 1
                                        Select Case CInteger(dvFields(i)("FDType"), 0)
                                            Case 2  '数字
                                                dvDDest(nDestRow).Row(nCol + 1) = CInteger(rowVar.Row(nCol), 0)
                                            Case 5  '货币
                                                Try
                                                    dvDDest(nDestRow).Row(nCol + 1) = CDouble(rowVar.Row(nCol), 0)
                                                Catch exp As InvalidCastException
                                                End Try

                                            Case 7  '日期
                                                Try
                                                    dvDDest(nDestRow).Row(nCol + 1) = CDate(rowVar.Row(nCol))
                                                Catch exp As InvalidCastException
                                                End Try

                                            Case Else

                                                '对于其它默认值相应的字段长度
                                                strTmp = Trim(CString(rowVar.Row(nCol), ""))
                                                If strTmp.Length > CInteger(dvFields(i)("FDTextLength"), 0) Then
                                                    strTmp = strTmp.Substring(0, CInteger(dvFields(i)("FDTextLength"), 0))
                                                End If
                                                dvDDest(nDestRow).Row(nCol + 1) = strTmp
                                        End Select
                                        i = i + 1

                                    Next nCol
                                    nDestRow = nDestRow + 1
                                Next
                            End If
                        ElseIf m_Model_Type = 2 Then
                            ' Same mapping again, except that a currency value that fails as a
                            ' double is retried as an integer.
                            If Trim(dtDest.TableName).Equals("表12") OrElse Trim(dtDest.TableName).Equals("表13") Then
                                For Each rowVar As System.Data.DataRowView In dvData
                                    i = 1

                                    '后面的列数应该在数组dtDest中去掉一列
                                    '因为前面有一列为"序号"，在dtSource中的数据未包括此列数据
                                    For nCol = 2 To dvData.Table.Columns.Count - 1
                                        Select Case CInteger(dvFields(i)("FDType"), 0)
                                            Case 2  '数字
                                                dvDDest(nDestRow).Row(nCol + 1) = CInteger(rowVar.Row(nCol), 0)
                                            Case 5  '货币
                                                Try
                                                    dvDDest(nDestRow).Row(nCol + 1) = CDouble(rowVar.Row(nCol), 0)
                                                Catch exp As InvalidCastException
                                                    '对不符合输入要求的默认为 地址0 的 0
                                                    dvDDest(nDestRow).Row(nCol + 1) = CInteger(rowVar.Row(nCol), 0)
                                                End Try

                                            Case 7  '日期
                                                Try
                                                    dvDDest(nDestRow).Row(nCol + 1) = CDate(rowVar.Row(nCol))
                                                Catch exp As InvalidCastException
                                                End Try

                                            Case Else

                                                '对于其它默认值相应的字段长度
                                                strTmp = Trim(CString(rowVar.Row(nCol), ""))
                                                If strTmp.Length > CInteger(dvFields(i)("FDTextLength"), 0) Then
                                                    strTmp = strTmp.Substring(0, CInteger(dvFields(i)("FDTextLength"), 0))
                                                End If
                                                dvDDest(nDestRow).Row(nCol + 1) = strTmp
                                        End Select
                                        i = i + 1

                                    Next nCol
                                    nDestRow = nDestRow + 1
                                Next
                            End If
                        End If
                        dvDDest.Dispose()
                        dvDDest = Nothing

                    ' Type 0 tables are also filled in place in COSRowNo order. The column mapping
                    ' depends on whether TBLevel is 0 or greater. A negative level copies nothing.
                    Case 0
                        '表层次为0，表格类型为标准表历史遗留问题，类型为2的已经自动转为1
                        Dim nDestRow As Integer
                        Dim bFlag As Boolean = False
                        Dim dvDest As DataView
                        dvDest = New DataView(dtDest)
                        dvDest.Sort = "COSRowNo"

                        Dim i As Integer
                        Dim nCol As Integer
                        Dim nRow As Integer
                        Dim strTmp As String
                        Dim strTmp2 As String

                        nDestRow = 0

                        ' The row shift below applies only under model type 1, to a top-level
                        ' table with no TBUIDUpLevel.
                        If m_Model_Type = 1 Then
                            If CInteger(dvTable(0).Row("TBLevel"), 0) = 0 Then
                                If IsDBNull(dvTable(0).Row("TBUIDUpLevel")) Then
                                    bFlag = True
                                End If
                            End If
                        End If

                        ' At level 0, source column 0 is not copied. Source column n goes to
                        ' destination column n+2 with field n. strTmp keeps the row's Field1 label
                        ' so currency values can be redirected.
                        If CInteger(dvTable(0).Row("TBLevel"), 0) = 0 AndAlso CInteger(dvTable(0).Row("TBType"), 0) = 0 Then
                            For Each rowVar As System.Data.DataRowView In dvData
                                i = 1

                                '前面多出一列的序号
                                strTmp = Trim(CString(rowVar.Row("Field1"), ""))


                                For nCol = 1 To dvData.Table.Columns.Count - 1
                                    Select Case CInteger(dvFields(i)("FDType"), 0)
                                        Case 2  '数字
                                            dvDest(nDestRow).Row(nCol + 2) = CInteger(rowVar.Row(nCol), 0)
                                        Case 5  '货币
                                            ' For the flagged table, currency values of the row
                                            ' labelled 在建工程 go to the next destination row, and
                                            ' those of 固定资产减值准备 go to the previous one. For
                                            ' example, the fifth source row (nDestRow 4) labelled
                                            ' 在建工程 writes its amounts to view row 5. Its other
                                            ' column types still go to row 4.
                                            If bFlag Then
                                                If strTmp.Equals("在建工程") Then
                                                    nRow = nDestRow + 1
                                                ElseIf strTmp.Equals("固定资产减值准备") Then
                                                    nRow = nDestRow - 1
                                                Else
                                                    nRow = nDestRow
                                                End If
                                            Else
                                                nRow = nDestRow
                                            End If
                                            ' Stops a 固定资产减值准备 label on the first row from writing
                                            ' to row -1.
                                            If nRow >= 0 Then
                                                Try
                                                    dvDest(nRow).Row(nCol + 2) = CDouble(rowVar.Row(nCol), 0)
                                                Catch exp As InvalidCastException

                                                End Try
                                            End If
                                        Case 7  '日期
                                            Try
                                                dvDest(nDestRow).Row(nCol + 2) = CDate(rowVar.Row(nCol))
                                            Catch exp As InvalidCastException
                                            End Try
                                        Case Else
                                            '对于其它默认值相应的字段长度
                                            strTmp2 = Trim(CString(rowVar.Row(nCol), ""))
                                            If strTmp2.Length > CInteger(dvFields(i)("FDTextLength"), 0) Then
                                                strTmp2 = strTmp2.Substring(0, CInteger(dvFields(i)("FDTextLength"), 0))
                                            End If
                                            dvDest(nDestRow).Row(nCol + 2) = strTmp2
                                    End Select
                                    i = i + 1

                                Next nCol
                                nDestRow = nDestRow + 1
                            Next
                        ElseIf (CInteger(dvTable(0).Row("TBLevel"), 0) > 0 AndAlso CInteger(dvTable(0).Row("TBType"), 0) = 0) Then
                            For Each rowVar As System.Data.DataRowView In dvData
                                i = 2


                                For nCol = 2 To dvData.Table.Columns.Count - 1
                                    Select Case CInteger(dvFields(i)("FDType"), 0)
                                        Case 2  '数字
                                            dvDest(nDestRow).Row(nCol + 2) = CInteger(rowVar.Row(nCol), 0)
                                        Case 5  '货币
                                            Try
                                                dvDest(nDestRow).Row(nCol + 2) = CDouble(rowVar.Row(nCol), 0)
                                            Catch exp As InvalidCastException
                                            End Try
                                        Case 7  '日期
                                            Try
                                                dvDest(nDestRow).Row(nCol + 2) = CDate(rowVar.Row(nCol))
                                            Catch exp As InvalidCastException
                                            End Try
                                        Case Else
                                            '对于其它默认值相应的字段长度
                                            strTmp2 = Trim(CString(rowVar.Row(nCol), ""))
                                            If strTmp2.Length > CInteger(dvFields(i)("FDTextLength"), 0) Then
                                                strTmp2 = strTmp2.Substring(0, CInteger(dvFields(i)("FDTextLength"), 0))
                                            End If
                                            dvDest(nDestRow).Row(nCol + 2) = strTmp2
                                    End Select
                                    i = i + 1

                                Next nCol
                                nDestRow = nDestRow + 1
                            Next

                        End If
                        dvDest.Dispose()
                        dvDest = Nothing

                End Select

            End If
        Catch ex As Exception
            Debug.WriteLine("过程 DoCopy 错误。" & ex.Message)
            Debug.Flush()
            Throw
        End Try
    End Sub

#End Region

#Region "取得相应的模板文件"

    ''' <summary>
    ''' Returns the path of the first .tpl file in the template folder whose TemplateInf name equals
    ''' strModeName and whose TERowState is not 2. It returns "" when an exception is thrown, and
    ''' Nothing when no file matches.
    ''' </summary>
    Private Function GetModelFile(ByVal strModeName As String) As String
        '根据会计制度类型得到模板文件
        Dim strFileName As String
        Dim arrLst As ArrayList
        Dim rowTmp1 As DataRow

        '从内置及用户所指定的模板目录中查找
        Dim strFiles() As String
        Dim nIndex As Integer
        Dim strRet As String

        Dim dsEnviron As DataSet
        dsEnviron = New DataSet()
        Try
            ' On Windows, a three-character pattern such as *.tpl also matches longer extensions
            ' that begin with tpl. The EndsWith check below filters those out.
            strFiles = IO.Directory.GetFiles(G_RegInfo.strTemplatePath, "*.tpl")
            nIndex = 0

            arrLst = New ArrayList()
            arrLst.Add("TemplateInf")
            Dim strFileTmp As String
            For Each strFileTmp In strFiles

                ' Clear and Reset empty the DataSet, so each template is read without tables left
                ' over from the file before it.
                dsEnviron.Clear()
                dsEnviron.Reset()

                If Trim(strFileTmp.ToLower()).EndsWith(".tpl") Then
                    strFileName = strFileTmp

                    '从指定的模板文件中取表信息
                    If basDBInOut.GetTableData(strFileName, dsEnviron, arrLst) = 0 Then
                        If Not dsEnviron Is Nothing Then
                            ' A template whose TemplateInf has no rows throws here. That ends the
                            ' whole search with "" rather than moving on to the next file.
                            rowTmp1 = dsEnviron.Tables("TemplateInf").Rows(0)
                            If rowTmp1("TERowState") <> 2 Then
                                If Trim(CString(rowTmp1("TEUName"), "")) = strModeName Then
                                    strRet = strFileName
                                    ' The first match in GetFiles order wins, so two templates
                                    ' with the same name resolve to whichever is listed first.
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next strFileTmp

            ' With no match, strRet is still Nothing. In VB, Nothing = "" is True, so
            ' DataTransform's empty check treats it as not found.
            Return strRet

        Catch ex As Exception
            ' Any error, such as a missing template folder, returns "", which DataTransform
            ' reports as a missing template.
            strRet = ""
            Return strRet
        End Try
    End Function

#End Region
End Module
