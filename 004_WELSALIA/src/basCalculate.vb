' Evaluates spreadsheet-style formulas stored in the global RelationInf table against per-table
' DataTables held in a calculation DataSet, and pushes each result on to the formulas that depend
' on it. CaculateFormula resolves each formula variable through FieldInf, TableInf and RowInf to a
' cell value or a comma-joined column, then hands the values to ExpressionParser. GatherCaculate
' runs a collection of relation UIDs and writes the results into the DataSet. It then calls
' CheckCellData, which recomputes same-table dependents at once and queues other-table dependents
' for a recursive GatherCaculate pass. CaculateAllTable and CaculateOneTable set the order of
' these passes, and ReGatherCalculate does a year-by-year recalculation over the Receipts tables.
Option Strict Off
Option Explicit On

Imports ExpressionParser.Expression
Imports C1.Win.C1FlexGrid

Module basCalculate

    ''' <summary>
    ''' Messages assigned to strFuncError inside CaculateFormula just before it throws on a failed
    ''' FieldInf, TableInf or RowInf lookup.
    ''' </summary>
    Private Const ERR_NO_ROWID As String = "行号没有查找到!"
    Private Const ERR_NO_FDID As String = "字段没有查找到!"
    Private Const ERR_NO_TBID As String = "表没有查找到!"
    Private Const ERR_DATA_ERR As String = "根据行号信息取得不正确"


    ''' <summary>
    ''' Method selectors passed to CaculateAllTable and CaculateOneTable; only CACULATE_MENTHOD_HB
    ''' makes CaculateOneTable run the type 3 formulas.
    ''' </summary>
    Public CACULATE_MENTHOD_SB As Integer = 1
    Public CACULATE_MENTHOD_HB As Integer = 2

    '*************************************************************
    ' 函数原型: CaculateFormula(strFormula, gTBUID, intCurRow, dsCaculate) as variant
    ' 功能:     计算指定的表的公式
    ' 参数:     strFormula - 要计算的公式
    '           gTBUID - 主计算表的UID
    '           introw-计算主行号,如果为0,表示计算公式中所有行
    ' 返回:     计算结果
    '           出错时，返回 Nothing
    ' ************************************************************
    Public Function CaculateFormula(ByRef strFormula As String, ByVal gTBUID As System.Guid, ByRef intCurRow As Integer, ByRef dsCaculate As DataSet) As Object
        ' Holds one value per formula variable, in the order getVariables returned them; this is
        ' the list given to Evaluate together with the formula text.
        Dim objVariable As ArrayList = New ArrayList

        Dim arrVars As ArrayList
        Dim objValue As Object
        Dim strFuncError As String
        Dim rowField As DataRow
        Dim rowSelect() As DataRow
        Dim rowCur As DataRow
        Dim objParser As New ExpressionParser.Expression.ExpressionParser
        Dim counterVar As Integer
        Dim intTemp As Integer
        Dim intRowNo As Integer
        Dim rowTable As DataRow
        Dim row As DataRow
        Dim strFDName As String
        Dim strTblName As String
        Dim strFieldID As String
        Dim strRowID As String
        Dim strRowData As String
        ' The caller's row, kept for same-table operands after intCurRow has been set to 0.
        Dim intCallerRow As Integer = intCurRow

        objValue = Nothing

        Try
            ' Only trailing spaces are trimmed, so text with a leading space such as " =A+B" does
            ' not start with "=" and yields Nothing.
            If Left$(RTrim(strFormula), 1) <> "=" Then
                CaculateFormula = Nothing
                Exit Function
            End If

            '得到公式中的参数
            arrVars = objParser.getVariables(strFormula)

            ' A Nothing variable list yields Nothing; an empty list skips the loop and evaluates
            ' the formula with no values.
            If arrVars Is Nothing Then
                CaculateFormula = Nothing
                Exit Function
            End If


            '把所有变量取出来进行赋值
            For counterVar = 0 To arrVars.Count - 1
                strRowID = CStr(arrVars.Item(counterVar))

                '分解出字段id和行id
                intTemp = strRowID.IndexOf("!")
                If intTemp > 0 Then
                    strFieldID = Left$(strRowID, intTemp)
                    strRowID = Mid(strRowID, intTemp + 2)
                Else
                    strFieldID = strRowID
                End If

                '根据字段id取得表id
                rowField = G_DataSet.Tables("FieldInf").Rows.Find(strFieldID)
                If rowField Is Nothing Then
                    strFuncError = ERR_NO_FDID
                    Throw New Exception
                End If

                ' The field's TBUID leads to its TableInf row; the right-trimmed TBUName is the
                ' name of the DataTable inside dsCaculate.
                rowTable = G_DataSet.Tables("TableInf").Rows.Find(rowField("TBUID"))
                If rowTable Is Nothing Then
                    strFuncError = ERR_NO_TBID
                    Throw New Exception
                End If

                '生成表名
                strTblName = CString(rowTable("TBUName"), "")
                strTblName = RTrim(strTblName)

                '取得字段名
                strFDName = CString(rowField("FDName"), "")
                strFDName = RTrim(strFDName)

                '是否有行号信息
                If intTemp > 0 Then
                    '根据行号，字段名，表名得到值
                    row = G_DataSet.Tables("RowInf").Rows.Find(strRowID)
                    If row Is Nothing Then
                        strFuncError = ERR_NO_ROWID
                        Throw New Exception
                    End If

                    '根据行号信息取得表实际存储的行号
                    intRowNo = CInt(row("RORowNo"))

                    ' The filter reads, for example, "COSRowNo=5". Exactly one match gives that
                    ' cell as right-trimmed text, while zero or several matches give "". If the
                    ' named table is not in dsCaculate, Tables() returns Nothing, Select throws,
                    ' and the whole formula yields Nothing.
                    rowSelect = dsCaculate.Tables(strTblName).Select("COSRowNo=" & intRowNo)
                    If rowSelect.Length = 1 Then
                        objVariable.Add(RTrim(CString(((rowSelect(0))(strFDName)), "")))
                    Else
                        objVariable.Add("")
                    End If

                    ' intCurRow is ByRef, so the caller sees 0 after any explicit-row operand.
                    ' CheckCellData reads this 0 as "write to the relation's own row" rather than
                    ' to the changed row.
                    intCurRow = 0
                Else
                    ' A field of the table being calculated, with no row given, is read from the
                    ' caller's current row; "" when no single row matches it (row 0).
                    If gTBUID.CompareTo(rowField("TBUID")) = 0 Then
                        rowSelect = dsCaculate.Tables(strTblName).Select("COSRowNo=" & intCallerRow)
                        If rowSelect.Length = 1 Then
                            objVariable.Add(RTrim(CString(((rowSelect(0))(strFDName)), "")))
                        Else
                            objVariable.Add("")
                        End If
                    Else
                        ' A field from another table with no row given becomes the whole column
                        ' joined with trailing commas; values 1 and 2 give "1,2,", and an empty
                        ' table gives "".
                        strRowData = ""

                        For Each rowCur In dsCaculate.Tables(strTblName).Rows
                            strRowData = strRowData & RTrim(CString(((rowCur)(strFDName)), "")) & ","
                        Next

                        objVariable.Add(strRowData)
                        ' As with row-qualified operands, the caller is told the result is not
                        ' tied to its current row.
                        intCurRow = 0
                    End If
                End If
            Next

            ' Any exception thrown by Evaluate is caught below, so a parse or evaluation failure
            ' also yields Nothing.
            objValue = objParser.Evaluate(strFormula, objVariable)

        Catch ex As Exception
            If strFuncError = "" Then
                strFuncError = ex.Message
            End If

            ' Every failure path returns Nothing, and GatherCaculate and CheckCellData write
            ' Nothing as DBNull.
            Return Nothing
        End Try

        Return objValue

    End Function
    ''' <summary>
    ''' Returns the ROUID text of the first RowInf row that has the given table UID and RORowNo, or
    ''' "" when there is none or the filter fails; CheckCellData builds its formula filter from
    ''' this.
    ''' </summary>
    Public Function GetFormulaROWUID(ByVal strTBUID As String, ByVal iRow As Integer) As String
        Dim objDataView As New DataView(G_DataSet.Tables("RowInf"))
        Try
            GetFormulaROWUID = ""
            ' Builds a filter such as "TBUID='…' And RORowNo=3"; a table UID containing an
            ' apostrophe breaks the filter, and the Catch then returns "".
            objDataView.RowFilter = "TBUID='" & strTBUID & "' And RORowNo=" & iRow
            If objDataView.Count > 0 Then
                GetFormulaROWUID = GetGuidString(CType((objDataView(0))("ROUID"), Guid))
            End If
        Catch ex As Exception
            GetFormulaROWUID = ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the TBUID of the first TableInf row with this exact name, or Nothing when no row
    ''' matches or the filter expression fails.
    ''' </summary>
    Public Function GetTBLID(ByVal strTblName As String) As Object
        Dim objDataView As New DataView(G_DataSet.Tables("TableInf"))
        Dim TBLID As Object = Nothing
        Try
            objDataView.RowFilter = "TBUName='" & strTblName & "' "
            If objDataView.Count > 0 Then
                TBLID = ((objDataView)(0))("TBUID")
            End If
            GetTBLID = TBLID
        Catch ex As Exception
            GetTBLID = TBLID
        End Try
    End Function
    ''
    '在表FieldInfo中根据UID找出相应行，返回字段所在列号
    '
    Public Function GetFldNo(ByVal gFDUID As Guid) As Integer
        Dim row As DataRow

        Try
            ' Returns the field's FDDisplayNo, falling back to 0 through CInteger; a missing field
            ' also gives 0, so the two cases cannot be told apart.
            row = G_DataSet.Tables("FieldInf").Rows.Find(gFDUID)
            If Not row Is Nothing Then
                GetFldNo = CInteger(row("FDDisplayNo"), 0)
            Else
                GetFldNo = 0
            End If
        Catch ex As Exception
            GetFldNo = 0
        End Try

    End Function
    ''
    '在表RowInfo中根据UID找出相应行，返回字段所在行
    '
    Public Function GetRowNo(ByVal gROUID As Guid) As Integer
        Dim rowInf As DataRow
        Try
            ' Returns 0 for an unknown row or a value CInt cannot convert. Callers treat 0 as "no
            ' row": GatherCaculate then selects COSRowNo=0, and CheckCellData skips the write.
            rowInf = G_DataSet.Tables("RowInf").Rows.Find(gROUID)
            If Not rowInf Is Nothing Then
                GetRowNo = CInt(rowInf("RORowNo"))
            Else
                GetRowNo = 0
            End If
        Catch ex As Exception
            GetRowNo = 0
        End Try

    End Function
    '
    '归集计算
    '  collectFormular-为字符串集合对象，里面存放一个字符串，为要归集计算的公式引用字段
    '  dsCalucate-在其中归集计算
    '  bGather-是否要进行归集，
    '  bOneTableGather-是否只进行一步归集(取所要算子的最小值) 
    '    返回值
    '       2-所处理的数据经过了多次归集
    '       1-所处理的数据至少经过了一次归集
    '       0-数据空，未做归集
    Public Function GatherCaculate(ByVal collectFormular As Collection, ByRef dsCaculate As DataSet, _
                    Optional ByVal bGather As Boolean = True, Optional ByVal bOneTabelGather As Boolean = False) As Integer

        Dim row As DataRow
        Dim rowDatas() As DataRow
        Dim rowRelation As DataRow
        Dim rowSource As DataRow
        Dim form As FrmMdiChild
        Dim guidRelation As Guid
        Dim no As Integer
        Dim intRowNo As Integer
        Dim objRet As Object
        Dim strFDName As String
        Dim strTblName As String
        Dim bDataChanged As Boolean
        Dim CollectTemp As Collection
        Dim strCaculate As String
        Dim intCurrow As Integer
        Dim nTemp As Integer
        Dim CalError As Exception

        ' Collects relation UIDs that CheckCellData queues for formulas in other tables during
        ' this pass. After the loop they are computed by a recursive call with default flags, and
        ' Finally empties the collection.
        CollectTemp = New Collection

        Try
            For no = 1 To collectFormular.Count
                bDataChanged = False

                ' Collection items are 1-based, and each item is a relation UID; under Option
                ' Strict Off it is converted to Guid here.
                guidRelation = collectFormular.Item(no)

                '
                ' 取得公式引用的字段
                '
                rowRelation = G_DataSet.Tables("RelationInf").Rows.Find(guidRelation)
                If Not rowRelation Is Nothing Then

                    ' rowSource is the formula's target table and row is its target field; neither
                    ' is null-checked, so a missing entry throws and the Catch ends the whole
                    ' pass.
                    rowSource = G_DataSet.Tables("TableInf").Rows.Find(rowRelation("TBUID"))
                    row = G_DataSet.Tables("FieldInf").Rows.Find(rowRelation("FDUID"))

                    '生成表明
                    strTblName = CString(rowSource("TBUName"), "")
                    strTblName = RTrim(strTblName)

                    '取得字段名
                    strFDName = CString(row("FDName"), "")
                    strFDName = RTrim(strFDName)

                    '添加表到数据集
                    AddTable(dsCaculate, strTblName)
                    '
                    '进行归集计算
                    '

                    If CInteger(rowRelation("REFormulaType"), 0) = 3 Then
                        '对没有行的列直接搜索
                        Dim rowSelect As DataRow

                        For Each rowSelect In dsCaculate.Tables(strTblName).Rows
                            ' A cell is recomputed when its value is 0 through CDouble (0 is also
                            ' the fallback for values it cannot convert), or when RECalcNull is 0.
                            ' With RECalcNull 1, a cell that already holds 12.5 is kept.
                            If CDouble(rowSelect(strFDName), 0) = 0 OrElse CInteger(rowRelation("RECalcNull"), 0) = 0 Then
                                ' strCaculate is passed ByRef and written back to REFormula; the
                                ' CaculateFormula code shown here never reassigns it, so the
                                ' stored text stays the same.
                                strCaculate = rowRelation!REFormula
                                intCurrow = CInteger(rowSelect("COSRowNo"), 0)
                                objRet = (CaculateFormula(strCaculate, rowRelation("TBUID"), intCurrow, dsCaculate))
                                rowRelation!REFormula = strCaculate
                                If Not objRet Is Nothing Then
                                    ' For FDType 5 fields, the result is stored as the string
                                    ' produced by Format$ with the field's FDDigitsOfDecimal
                                    ' format, not as a Double.
                                    If CInteger(row("FDType"), 0) = 5 Then
                                        objRet = Format$(CDouble(objRet, 0), GetDoubleFormatStr(CInteger(row("FDDigitsOfDecimal"), 0), 0))
                                    End If
                                    rowSelect(strFDName) = objRet
                                    bDataChanged = True
                                Else
                                    ' A failed evaluation clears the cell and still counts as a
                                    ' change, so dependents are recomputed from the DBNull.
                                    rowSelect(strFDName) = System.DBNull.Value
                                    bDataChanged = True
                                End If
                                ' The dependents of each changed row are checked at that row.
                                If bGather = True OrElse bOneTabelGather = True Then
                                    CheckCellData(row("FDUID"), CInteger(rowSelect("COSRowNo"), 0), rowSource("TBUID"), CollectTemp, dsCaculate, bOneTabelGather)
                                End If
                            End If
                        Next
                    Else
                        ' All other formula types target a single cell: the row the relation's
                        ' ROUID maps to. Because intCurrow is 0, any same-table operand with no
                        ' row reads COSRowNo=0 and gets "" unless such a row exists.
                        intRowNo = GetRowNo(rowRelation("ROUID"))
                        rowDatas = dsCaculate.Tables(strTblName).Select("COSRowNo=" & intRowNo)
                        ' If the target row is missing or duplicated in the data table, the
                        ' formula is skipped without any change.
                        If rowDatas.Length = 1 Then
                            '在数据集中查找相应的值
                            If CDouble(rowDatas(0)(strFDName), 0) = 0 OrElse CInteger(rowRelation("RECalcNull"), 0) = 0 Then
                                strCaculate = rowRelation!REFormula
                                intCurrow = 0
                                objRet = (CaculateFormula(strCaculate, rowRelation("TBUID"), intCurrow, dsCaculate))
                                rowRelation!REFormula = strCaculate
                                If Not objRet Is Nothing Then
                                    If CInteger(row("FDType"), 0) = 5 Then
                                        objRet = Format$(CDouble(objRet, 0), GetDoubleFormatStr(CInteger(row("FDDigitsOfDecimal"), 0), 0))
                                    End If
                                    rowDatas(0)(strFDName) = objRet

                                    bDataChanged = True
                                Else
                                    rowDatas(0)(strFDName) = System.DBNull.Value
                                    bDataChanged = True
                                End If
                            End If
                        End If
                    End If

                    '
                    '判断是否有数据改变
                    '
                    If bDataChanged Then

                        ' Any open child window that SearchMDIChild finds for this table is
                        ' flagged to reload, so it shows the new values.
                        form = SearchMDIChild(5, rowRelation("TBUID"))
                        If Not form Is Nothing Then
                            CType(form, FrmDataChild).Reload = True
                        End If

                        ' Type 3 formulas checked each changed row in their loop above.
                        If (bGather = True OrElse bOneTabelGather = True) AndAlso CInteger(rowRelation("REFormulaType"), 0) <> 3 Then
                            CheckCellData(row("FDUID"), intRowNo, rowSource("TBUID"), CollectTemp, dsCaculate, bOneTabelGather)
                        End If
                    End If
                End If

            Next

            ' The queued cross-table formulas run with bGather True, so their own dependents are
            ' queued in turn; the recursion stops when a pass queues nothing.
            If CollectTemp.Count > 0 Then
                GatherCaculate(CollectTemp, dsCaculate)
            End If

        Catch CalError
        Finally
            ' The loop bound is fixed at entry, and removing index 1 each time shifts the next
            ' item to the front, so every item is removed.
            If CollectTemp.Count > 0 Then
                For nTemp = 1 To CollectTemp.Count
                    CollectTemp.Remove(1)
                Next
            End If
        End Try
    End Function

    '
    ' 检查修改后的单元数据是否也有影响到其它相关单元
    ' gFldUid-被修改的字段的UID
    ' intRow-被修改的行的行号
    ' gTBUid-被修改的表的UID
    ' 它将追加新的公式到集合collTemp
    '
    Public Sub CheckCellData(ByVal gFldUid As Guid, ByVal intRow As Integer, ByVal gTBuid As Guid, ByRef collTemp As Collection, ByRef dsCaculate As DataSet, _
                  Optional ByVal bCaculateOneTable As Boolean = False)

        Dim rowRelation As DataRow
        Dim rowField As DataRow
        Dim rowForm As DataRow
        Dim rowDatas() As DataRow
        Dim intModiColNo As Integer
        Dim intModiRowNo As Integer
        Dim objRet As Object
        Dim dValue As Double

        '获取所处理的表的表名
        Dim strTable As String = GetTblName(gTBuid)
        '获取引用到该字段的公式
        Dim strCaculate As String

        ' G_Formular lists which formulas (REUID) reference which field and, optionally, which
        ' row. For field F and row 4, this matches references to F that name no row or name row
        ' 4's ROUID.
        Dim strSelect As String = "FDUID='" + gFldUid.ToString + "' And (ROUID is null Or ROUID='" + GetFormulaROWUID(gTBuid.ToString, intRow) + "')"
        For Each rowForm In G_Formular.Select(strSelect)
            ' Each reference is checked against the target table of its formula: same-table
            ' formulas are recomputed now, others are queued.
            rowRelation = G_DataSet.Tables("RelationInf").Rows.Find(rowForm("REUID"))
            '检查修改后的单元数据是否也有影响到其它相关单元
            If gTBuid.CompareTo(rowRelation("TBUID")) = 0 Then
                '通过字段的UID获取该字段所在列的列号
                '注意：因为在每个表中,第0列放的是序列号,所以要加１
                intModiColNo = GetFldNo(rowRelation("FDUID")) + 1
                ' intModiRowNo is passed ByRef. It stays at intRow when every operand is an
                ' unqualified same-table field, so "=A*B" changed on row 4 is written to row 4. An
                ' operand naming a row or another table resets it to 0, and the relation's own row
                ' is used instead.
                intModiRowNo = intRow
                strCaculate = rowRelation!REFormula
                objRet = (CaculateFormula(strCaculate, gTBuid, intModiRowNo, dsCaculate))
                rowRelation!REFormula = strCaculate

                '计算出格式化了的值
                dValue = CDouble(objRet, 0)
                rowField = G_DataSet.Tables("FieldInf").Rows.Find(rowRelation("FDUID"))
                If CInteger(rowField("FDType"), 0) = 5 Then
                    dValue = CDbl(Format$(CDouble(objRet, 0), GetDoubleFormatStr(CInteger(rowField("FDDigitsOfDecimal"), 0), 0)))
                End If

                '只修改后面的行的数据
                If intModiRowNo = 0 Then
                    '通过行的UID获取该行所在行的行号
                    intModiRowNo = GetRowNo(rowRelation("ROUID"))
                End If
                ' A row number of 0 or less, which includes an unknown ROUID, skips both the write
                ' and any further propagation.
                If intModiRowNo > 0 Then
                    '取得所处理的行的数据
                    rowDatas = dsCaculate.Tables(strTable).Select("COSRowNo=" & intModiRowNo)
                    If rowDatas.Length = 1 Then
                        '修改受到影响的单元的值
                        If objRet Is Nothing Then
                            rowDatas(0)(GetFldName(rowRelation("FDUID"))) = System.DBNull.Value
                        Else
                            rowDatas(0)(GetFldName(rowRelation("FDUID"))) = dValue
                        End If
                        '递归调用检查
                        CheckCellData(rowRelation("FDUID"), intModiRowNo, gTBuid, collTemp, dsCaculate)
                    End If
                End If
            Else
                '把这个公式追加到集合collTemp
                If bCaculateOneTable = False Then
                    AddtoFormular(rowForm("REUID"), collTemp)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Loads the named table into dsCaculate only when it is not already there, creating the
    ''' DataSet first if it is Nothing (the caller sees it through ByRef). Returns 1 only when
    ''' GetOneTableData reports 1; an existing table or a failed load gives 0.
    ''' </summary>
    Public Function AddTable(ByRef dsCaculate As DataSet, ByVal strTblName As String) As Integer
        Dim bExist As Boolean
        Dim row As DataRow
        Dim dtTable As DataTable

        AddTable = 0

        If dsCaculate Is Nothing Then
            dsCaculate = New DataSet
        End If

        bExist = False
        ' Names are compared with "=", so the match is exact and case-sensitive.
        For Each dtTable In dsCaculate.Tables
            If dtTable.TableName = strTblName Then
                bExist = True
            End If
        Next

        If Not bExist Then
            If GetOneTableData(G_ProjectFileName, dsCaculate, strTblName) = 1 Then

                AddTable = 1
            End If
        End If

    End Function

    ''' <summary>
    ''' Appends the UID only if no equal Guid is already present; the linear scan keeps the queue
    ''' free of duplicates.
    ''' </summary>
    Public Sub AddtoFormular(ByVal Uid As Guid, ByRef collectFormular As Collection)
        Dim i As Integer
        Dim bExist As Boolean

        bExist = False
        For i = 1 To collectFormular.Count
            If Uid.CompareTo(collectFormular.Item(i)) = 0 Then
                bExist = True

                Exit For
            End If
        Next i

        If Not bExist Then
            collectFormular.Add(Uid, Nothing, Nothing, Nothing)
        End If

    End Sub

    Public Function GetFldName(ByVal gFldid As Guid) As String
        Dim row As DataRow
        Try
            ' Find returns Nothing for an unknown field, reading row("FDName") then throws, and
            ' the Catch returns "".
            row = G_DataSet.Tables("FieldInf").Rows.Find(gFldid)
            GetFldName = RTrim(CString(row("FDName"), ""))
        Catch ex As Exception
            GetFldName = ""
        End Try
    End Function
    Public Function GetTblName(ByVal gTblId As Guid) As String
        Dim row As DataRow
        Try
            ' Same pattern as GetFldName: an unknown table UID ends in the Catch and returns "".
            row = G_DataSet.Tables("TableInf").Rows.Find(gTblId)
            GetTblName = RTrim(CString(row("TBUName"), ""))
        Catch ex As Exception
            GetTblName = ""
        End Try
    End Function

    ''<summary>
    ''计算所有表(数据在内存中)
    ''</summary>
    ''<param name="intCaculateMethod">计算方法(SB/HB)</param>
    Public Sub CaculateAllTable(ByVal intCaculateMethod As Integer, Optional ByVal strAftOldPrjTransFlag As String = "")
        Dim dvTableInf As DataView
        Dim rowFormula() As DataRow
        Dim row As DataRow
        Dim rowInfo As DataRow
        Dim rowView As DataRowView
        Dim rowRelation As DataRow
        Dim guidTable As Guid
        Dim intTBLevel As Integer
        Dim intMaxRow As Integer
        Dim strTblname As String
        Dim formData As DataSet
        Dim collTemp As Collection


        ' formData is a new local and is never assigned before this test, so every step below
        ' works on G_DataSet.
        If formData Is Nothing Then
            formData = G_DataSet
        End If

        dvTableInf = New DataView(formData.Tables("TableInf"))
        dvTableInf = New DataView(formData.Tables("TableInf"))

        '1.取出所有表名存入集合
        dvTableInf.RowFilter = String.Format("{0}={1}", "TBType", 1)

        collTemp = New Collection

        '所有表第一步归集
        For Each rowView In dvTableInf
            strTblname = RTrim(CString(rowView("TBUName"), ""))
            guidTable = rowView("TBUID")

            ' All relation rows whose target is this table; only those whose formula text, trimmed
            ' on both sides, starts with "=" are queued.
            rowFormula = formData.Tables("RelationInf").Select("TBUID='" & guidTable.ToString & "'")

            '先归集算子
            For Each row In rowFormula
                If Left(Trim(CString(row("REFormula"), "")), 1) = "=" Then
                    ' Formulas with RECalcNull other than 1 are queued for the first step.
                    If CInteger(row("RECalcNull"), 0) <> 1 Then
                        collTemp.Add(row("REUID"), Nothing, Nothing, Nothing)
                    End If
                End If
            Next

            '再归集最后一行
            For Each row In rowFormula
                If Left(Trim(CString(row("REFormula"), "")), 1) = "=" Then
                    rowInfo = G_DataSet.Tables("RowInf").Rows.Find(row("ROUID"))
                    If Not rowInfo Is Nothing Then
                        intMaxRow = GetMaxRowNo(formData.Tables(strTblname))
                        If intMaxRow > 0 Then
                            If CInteger(rowInfo("RORowNo"), 0) = intMaxRow Then
                                collTemp.Add(row("REUID"), Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' bGather False and bOneTabelGather False: results are written without calling
        ' CheckCellData, so nothing is propagated at this step.
        GatherCaculate(collTemp, formData, False)
        collTemp = Nothing

        '2.根据表底级次从小到大归集计算各表公式
        For intTBLevel = 9 To 1 Step -1
            dvTableInf.RowFilter = "TBType=" & 0 & " And TBLevel=" & intTBLevel
            If dvTableInf.Count > 0 Then
                For Each rowView In dvTableInf
                    CaculateOneTable(rowView("TBUID"), formData, intCaculateMethod)
                Next
            End If
        Next

        '3.计算主表的合计行和合计列
        If strAftOldPrjTransFlag <> FLAG_OLD_PROJECT Then
            ' Only the first level-0 table that has a non-empty TBUIDUpLevel is calculated,
            ' followed by the first level-0 table whose TBUIDUpLevel is null.
            dvTableInf.RowFilter = "TBUIDUpLevel<>'' And TBLevel=0"
            If dvTableInf.Count > 0 Then
                CaculateOneTable(dvTableInf(0)("TBUID"), formData, intCaculateMethod)
            End If

            dvTableInf.RowFilter = String.Format("{0}=0 AND {1} IS NULL", "TBLevel", "TBUIDUpLevel")
            If dvTableInf.Count > 0 Then
                CaculateOneTable(dvTableInf(0)("TBUID"), formData, intCaculateMethod)
            End If
        End If

    End Sub

    '<summary>
    '计算含有合并列数据(在内存中,执行完会把原数据覆盖)
    '</summary>
    '<param name="arrWXHImportTables">类型为合并列的表名</param>
    Public Sub CalcWXHImportZZLCol(ByVal arrWXHImportTables As ArrayList)
        Dim rowField As DataRow
        Dim rowRelation As DataRow
        Dim formData As DataSet
        Dim guidTable As Guid
        Dim collTemp As Collection
        Dim formulaRowDatas() As DataRow

        If Not G_DataSet Is Nothing Then
            formData = G_DataSet
        End If

        collTemp = New Collection

        Dim strTblName As String
        Dim rowTblInfo() As DataRow

        ' Each name must match exactly one TableInf row before that table's relation rows are
        ' taken.
        For Each strTblName In arrWXHImportTables
            rowTblInfo = formData.Tables("TableInf").Select("TBUName='" & strTblName & "'")
            If rowTblInfo.Length = 1 Then
                guidTable = rowTblInfo(0)("TBUID")
                formulaRowDatas = formData.Tables("RelationInf").Select("TBUID='" & guidTable.ToString & "'")
            End If
            rowTblInfo = Nothing

            For Each rowRelation In formulaRowDatas
                If Left(Trim(CString(rowRelation("REFormula"), "")), 1) = "=" Then
                    rowField = formData.Tables("FieldInf").Rows.Find(rowRelation("FDUID"))
                    If Not rowField Is Nothing Then
                        ' Only "=" formulas whose target field has FDAnalysisUsed 4099 are queued.
                        If CInteger(rowField("FDAnalysisUsed"), 0) = 4099 Then
                            collTemp.Add(rowRelation("REUID"), Nothing, Nothing, Nothing)
                        End If
                    End If
                End If
            Next

            formulaRowDatas = Nothing
        Next

        ' The queued formulas run once with bGather False, so their results are not propagated to
        ' dependents.
        GatherCaculate(collTemp, formData, False)
        collTemp = Nothing
    End Sub

    '*************************************************************
    ' 函数原型: CaculateOneTable(guid, dsCaculate) as variant
    ' 功能:     计算指定的表的所有公式
    ' 参数:     guid-计算表的UID
    '           dsCaculate-计算的数据集合
    ' 返回:     无
    Private Sub CaculateOneTable(ByVal tGuid As Guid, ByRef objdataset As DataSet, ByVal intCaculateMethod As Integer)
        ' Sorts the table's formulas by REFormulaType into three queues; any other type is
        ' ignored.
        Dim collGuerySum As Collection
        Dim collHebingSum As Collection
        Dim collDaku As Collection
        Dim rowRelation As DataRow
        Dim i As Integer

        collGuerySum = New Collection
        collHebingSum = New Collection
        collDaku = New Collection

        '获取表中所有的公式
        For Each rowRelation In G_DataSet.Tables("RelationInf").Select("TBUID='" & tGuid.ToString & "'")
            Select Case CInteger(rowRelation("REFormulaType"), _
                     0)
                Case 2
                    collHebingSum.Add(rowRelation("REUID"), Nothing, Nothing, Nothing)
                Case 1
                    collGuerySum.Add(rowRelation("REUID"), Nothing, Nothing, Nothing)
                Case 3
                    collDaku.Add(rowRelation("REUID"), Nothing, Nothing, Nothing)
            End Select
        Next

        '计算行合计公式
        Call GatherCaculate(collHebingSum, objdataset, False)

        '计算列合计公式
        Call GatherCaculate(collGuerySum, objdataset, False, True)

        '计算数据汇总公式
        If intCaculateMethod = CACULATE_MENTHOD_HB Then
            Call GatherCaculate(collDaku, objdataset, False)
        End If

    End Sub

    Public Function GetMaxRowNo(ByVal objDataTbl As DataTable) As Integer
        Dim objDataView As DataView


        GetMaxRowNo = 0
        objDataView = New DataView(objDataTbl)
        ' The highest COSRowNo comes first in the descending sort; an empty table returns 0, and a
        ' null value falls back to 0 through CInteger.
        objDataView.Sort = "COSRowNo DESC"
        If objDataView.Count > 0 Then
            GetMaxRowNo = CInteger(objDataView(0)("COSRowNo"), 0)
        End If
    End Function

    ''
    '从表TableInfo中根据UID中找出相应表,返回调整描述
    ''16-转入描述
    ''32-转出描述
    '
    Public Function GetAdjustStr(ByVal strTBUID As String, ByVal intMethod As Integer) As String
        Dim rowInf As DataRow
        GetAdjustStr = ""
        ' Any intMethod other than 16 or 32, or an unknown table, returns "". For a TBDescribe of
        ' "X", 16 gives "由X转入" and 32 gives "转往X".
        rowInf = G_DataSet.Tables("TableInf").Rows.Find(strTBUID)
        If Not rowInf Is Nothing Then
            Select Case intMethod
                Case 16
                    GetAdjustStr = "由" & RTrim(CString(rowInf("TBDescribe"), "")) & "转入"
                Case 32
                    GetAdjustStr = "转往" & RTrim(CString(rowInf("TBDescribe"), ""))
            End Select
        End If
    End Function

    ''' <summary>
    ''' Recalculates Receipts formulas year by year. For each relation, operands come from
    ''' G_ReFormular in F_RENo order, the result goes to the target row's "第{i}年" column, and
    ''' formulas that reference that cell are recalculated recursively for the same year only.
    ''' </summary>
    Public Function ReGatherCalculate(ByVal CollectFormular As Collection, ByRef dsCalculate As DataSet, _
Optional ByVal intCol As Integer = 0) As Integer

        Dim row As DataRow, rowTotal As DataRow, rowRowInf As DataRow
        Dim rowRelation As DataRow, rowReceipt As DataRow, rowValue As DataRow, rowInfo As DataRow
        Dim rowData As DataRowView, dataFilter As DataView

        Dim objParser As New ExpressionParser.Expression.ExpressionParser
        Dim DaKuFormula() As DataRow, varCol As ArrayList, DaKuFormular1 As ArrayList
        Dim CollectFormular1 As Collection
        Dim form As FrmMdiChild
        Dim no As Integer, intRow As Integer, intTemp As Integer, i As Integer, intYear As Integer
        Dim DBVar As Double
        Dim guidRow As Guid
        Dim strRelation As String, strProjectID As String
        Dim strWhere As String, strRowData As String

        Try

            ' intTemp holds CSIncomeYearCount; it is compared with the forecast year count further
            ' down to decide whether "以后年度" is computed.
            intYear = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"), 0)
            intTemp = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSIncomeYearCount"), 0)

            DaKuFormular1 = New ArrayList
            varCol = New ArrayList
            CollectFormular1 = New Collection
            For no = 1 To CollectFormular.Count

                rowRelation = G_DataSet.Tables("Receipts_RelationInf").Rows.Find(CollectFormular.Item(no))

                If Not rowRelation Is Nothing Then


                    strRelation = RTrim(rowRelation.Item("RTFormula"))
                    strProjectID = String.Format("{0} = '{1}'", "RTUID", rowRelation.Item("RTUID"))
                    DaKuFormula = G_ReFormular.Select(strProjectID, "F_RENo")
                    ' Years run from 1 to CSForecastYearCount. With RTFormulaArea 1, only column
                    ' intCol runs, so a top-level call with intCol 0 processes "第0年" only.
                    intRow = 1 : intYear = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"), 0)
                    If rowRelation.Item("RTFormulaArea") = 1 Then
                        intRow = intCol : intYear = intRow
                    End If

                    For i = intRow To intYear

                        varCol.Clear()
                        strWhere = "第" & i & "年"

                        For Each row In DaKuFormula

                            guidRow = CType(row("RWUID"), Guid)

                            rowInfo = G_DataSet.Tables("Receipts_RowInf").Rows.Find(guidRow)

                            If Not rowInfo Is Nothing Then

                                ' Operand rows with RWSpecialRow 8 read from Table_FixRow; other
                                ' rows read from the receipt table named by RSName. DBNull counts
                                ' as 0, and a missing value row adds nothing to varCol.
                                If rowInfo("RWSpecialRow") = 8 Then
                                    rowValue = G_DataSet.Tables("Table_FixRow").Rows.Find(rowInfo("RWUID"))
                                    If Not rowValue Is Nothing Then
                                        If rowValue(strWhere) Is System.DBNull.Value Then
                                            varCol.Add(0)
                                        Else
                                            varCol.Add(rowValue(strWhere))
                                        End If

                                    End If

                                Else

                                    rowReceipt = G_DataSet.Tables("Receipts_Inf").Rows.Find(rowInfo("RSUID"))
                                    If Not rowReceipt Is Nothing Then

                                        rowValue = G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows.Find(rowInfo("RWUID"))
                                        If Not rowValue Is Nothing Then
                                            If rowValue(strWhere) Is System.DBNull.Value Then
                                                varCol.Add(0)
                                            Else
                                                varCol.Add(rowValue(strWhere))
                                            End If
                                        End If

                                    End If

                                End If

                            Else

                                ' An operand that is not a Receipts_RowInf row is taken as a
                                ' Receipts_Inf table, and its whole year column is joined. For
                                ' values 3, DBNull and 5, the text ",3,0,5" becomes "3,0,5", while
                                ' an empty table gives "0".
                                rowReceipt = G_DataSet.Tables("Receipts_Inf").Rows.Find(guidRow)

                                If Not rowReceipt Is Nothing Then

                                    dataFilter = New DataView(G_DataSet.Tables(RTrim(rowReceipt("RSName"))))
                                    strRowData = ""
                                    For Each rowData In dataFilter
                                        If rowData(strWhere) Is System.DBNull.Value Then

                                            strRowData = strRowData & "," & 0

                                        Else
                                            strRowData = strRowData & "," & rowData(strWhere)
                                        End If
                                    Next


                                    If strRowData <> "" Then
                                        strRowData = strRowData.Remove(0, 1)
                                    Else
                                        strRowData = 0
                                    End If


                                    varCol.Add(strRowData)

                                Else
                                    ' An operand that is neither a known row nor a known receipt
                                    ' table ends the whole call at once.
                                    Exit Function
                                End If

                            End If

                            rowInfo = Nothing : rowValue = Nothing : rowReceipt = Nothing : dataFilter = Nothing

                        Next
                        ' The evaluation result is converted with CDbl and written to the target
                        ' row of the receipt table, or to Table_FixRow when that row is not in the
                        ' receipt table.
                        DBVar = CDbl(objParser.Evaluate(strRelation, varCol))
                        rowReceipt = G_DataSet.Tables("Receipts_Inf").Rows.Find(rowRelation.Item("RSUID"))

                        If Not rowReceipt Is Nothing Then

                            rowValue = G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows.Find(rowRelation.Item("RWUID"))
                            If Not rowValue Is Nothing Then
                                rowValue(strWhere) = DBVar
                            Else
                                rowValue = G_DataSet.Tables("Table_FixRow").Rows.Find(rowRelation.Item("RWUID"))
                                If Not rowValue Is Nothing Then
                                    rowValue(strWhere) = DBVar
                                End If
                            End If

                        End If

                        '更新原窗体
                        form = SearchMDIChild(14, rowRelation.Item("RSUID"))
                        If Not form Is Nothing Then
                            CType(form, FrmReceiptData).Reload = True
                        End If

                        ' Finds formulas whose operand is the cell just written (same RWUID and
                        ' RFFDNum equal to RTCol) and recalculates them for year i only.
                        strProjectID = String.Format("{0} = '{1}' And {2} = {3}", _
                                                     "RWUID", rowRelation.Item("RWUID"), "RFFDNum", rowRelation.Item("RTCol"))
                        For Each row In G_ReFormular.Select(strProjectID)
                            AddtoFormular(CType(row("RTUID"), Guid), CollectFormular1)
                        Next

                        ReGatherCalculate(CollectFormular1, G_DataSet, i)

                    Next


                    ' rowReceipt here is the target table found after the last year's evaluation,
                    ' and strWhere is the last year processed. The block below runs only when that
                    ' year is the last forecast year.
                    If rowReceipt("RSType") = 3 Then

                        intYear = CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"), 0)

                        If strWhere = "第" & intYear & "年" Then
                            If CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSComputeMethod"), 0) = 1 Then

                                ' "以后年度" is filled only when CSComputeMethod is 1 and the income
                                ' and forecast year counts differ. A target row with RWSpecialRow
                                ' 3 is scaled from the first RWSpecialRow 2 row: 50 / 200 × 1000
                                ' gives 250, and a zero divisor gives 0. Other rows copy their
                                ' last-year value.
                                If intTemp <> intYear Then
                                    rowInfo = G_DataSet.Tables("Receipts_RowInf").Rows.Find(rowValue("RowID"))
                                    If rowInfo("RWSpecialRow") = 3 Then
                                        For i = 0 To G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows.Count - 1
                                            rowInfo = G_DataSet.Tables("Receipts_RowInf").Rows.Find(G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows(i)("RowID"))
                                            If rowInfo("RWSpecialRow") = 2 Then
                                                If CDouble(G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows(i)(strWhere), 0) = 0 Then
                                                    rowValue("以后年度") = 0
                                                Else
                                                    rowValue("以后年度") = CDouble(rowValue(strWhere), 0) / CDouble(G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows(i)(strWhere), 0) * CDouble(G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows(i)("以后年度"), 0)
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        rowValue("以后年度") = rowValue(strWhere)
                                    End If
                                End If
                            End If

                            ' For a target row with RWSpecialRow 3, DBVar sums its year columns
                            ' 1..intYear, adds "以后年度" under the same condition, then adds the
                            ' table's "期末残余价值" (RSType 2) or "直接变现价值" (RSType 3) column over all
                            ' rows.
                            rowInfo = G_DataSet.Tables("Receipts_RowInf").Rows.Find(rowRelation.Item("RWUID"))
                            If Not rowInfo Is Nothing Then
                                If rowInfo("RWSpecialRow") = 3 Then
                                    DBVar = 0.0#
                                    For i = 1 To intYear
                                        DBVar = DBVar + rowValue("第" & i & "年")
                                    Next

                                    If CInteger(G_DataSet.Tables("Receipts_CS").Rows(0).Item("CSComputeMethod"), 0) = 1 Then
                                        If intTemp <> intYear Then
                                            DBVar = DBVar + rowValue("以后年度")
                                        End If
                                    End If

                                    rowReceipt = G_DataSet.Tables("Receipts_Inf").Rows.Find(rowInfo.Item("RSUID"))
                                    If Not rowReceipt Is Nothing Then
                                        If rowReceipt("RSType") = 2 Then
                                            For i = 0 To G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows.Count - 1
                                                DBVar = DBVar + CDouble(G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows(i)("期末残余价值"), 0)
                                            Next
                                        ElseIf rowReceipt("RSType") = 3 Then
                                            For i = 0 To G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows.Count - 1
                                                DBVar = DBVar + CDouble(G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows(i)("直接变现价值"), 0)
                                            Next
                                        End If
                                    End If

                                    strProjectID = String.Format("{0} = '{1}' And {2} = {3}", _
                                                                 "RSUID", rowReceipt.Item("RSUID"), "RWSpecialRow", 7)

                                    ' The total goes into column index 3 of every row of the table
                                    ' that has RWSpecialRow 7.
                                    For Each rowRowInf In G_DataSet.Tables("Receipts_RowInf").Select(strProjectID)
                                        rowTotal = G_DataSet.Tables(RTrim(rowReceipt("RSName"))).Rows.Find(rowRowInf("RWUID"))
                                        If Not rowTotal Is Nothing Then
                                            rowTotal(3) = DBVar
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns 1/(1+objValue)^n, with n equal to intFrequency when intFrequency &gt; 1. For
    ''' intFrequency 3 and 0.1: 1.1^3 = 1.331, giving about 0.7513. Any intFrequency of 1 or less, 0
    ''' included, returns 1/(1+objValue).
    ''' </summary>
    Public Function CalculateFrequency(ByVal intFrequency As Integer, _
         ByVal objValue As Double) As Double
        Dim intLoop As Integer

        CalculateFrequency = 1.0# + objValue
        If intFrequency > 1 Then
            For intLoop = 2 To intFrequency
                CalculateFrequency = CalculateFrequency * (1.0# + objValue)
            Next
        End If
        CalculateFrequency = 1.0# / CalculateFrequency
    End Function
End Module
