''' <summary>
''' Keeps the in-memory template store in the shared m_dataSet and the rules for the cell formulas
''' stored in it. Tables, their columns, rows and formulas live in TableInf, FieldInf, RowInf and
''' RelationInf, whose schema and starter rows are built by AddBasSysTables, AddBasSysData and
''' AddTablePrtGrpDefine. A formula in display form, such as =[表2!B3]+[C0], is syntax-checked by
''' CheckFormula and rewritten by ChangeFormulaToDB into an id form of bracketed field and row
''' GUIDs, using GetFormulaFDUID and GetFormulaROWUID; the resulting code, 0 or a negative
''' FORMULAR_ERR_ value, is kept in REFormulaState. After a structural edit, ReCheckFormular picks
''' the affected tables and CheckFormular re-resolves or deletes their formulas by state.
''' ReNewDataset and ReNewOneDataRow merge a changed DataSet back into a full one by primary key.
''' </summary>
Module basDBio

    '汇总类算法
    '1>算法标识
    Public Const FORMULAR_ERR_DEFINE As Integer = -8
    ''' <summary>
    ''' FORMULAR_RIGHT (0) is the success value of ChangeFormulaToDB and the REFormulaState of a
    ''' formula whose references all resolved; FORMULAR_ERR_DEFINE (-8) above is the fallback code
    ''' for any failure that carries no more specific code.
    ''' </summary>
    Public Const FORMULAR_RIGHT As Integer = 0
    Public Const FORMULAR_OTHER_TB_GATHER As Integer = 1
    Public Const FORMULAR_OTHER_TB_GET As Integer = 2
    Public Const FORMULAR_MY_TB_GET As Integer = 3


    ''' <summary>
    ''' Negative resolution codes: ChangeFormulaToDB returns one, CheckFormular stores it in
    ''' REFormulaState, and GetErrText turns it into the matching message. Each is also a state that
    ''' CheckFormular can be asked to re-evaluate.
    ''' </summary>
    Public Const FORMULAR_ERR_NOTB As Integer = -1
    Public Const FORMULAR_ERR_NOFD As Integer = -2
    Public Const FORMULAR_ERR_NOROW As Integer = -3
    Public Const FORMULAR_ERR_TREE As Integer = -4
    Public Const FORMULAR_ERR_MUSTHZ As Integer = -6

    ''' <summary>
    ''' Kinds of structural change passed as iType to ReCheckFormular; its Select Case tests the
    ''' same values 1 to 8 as literals, so renumbering these would make the two disagree.
    ''' </summary>
    Public Const FORMULAR_ROW_ADD As Integer = 1
    Public Const FORMULAR_ROW_DEL As Integer = 2
    Public Const FORMULAR_COL_ADD As Integer = 3
    Public Const FORMULAR_COL_DEL As Integer = 4
    Public Const FORMULAR_TB_DEL As Integer = 5
    Public Const FORMULAR_TB_GRADECHANGE_CHECKERR As Integer = 6
    Public Const FORMULAR_TB_GRADECHANGE_CHECKRIGHT As Integer = 7
    Public Const FORMULAR_TB_TABLELVCHANGE As Integer = 8

    ''' <summary>
    ''' Messages for the codes above, chosen by GetErrText.
    ''' </summary>
    Public Const FORMULAR_ERR_DEFINE_TEXT As String = "公式格式错误！"
    Public Const FORMULAR_ERR_NOTB_TEXT As String = "公式中表名不存在！"
    Public Const FORMULAR_ERR_NOFD_TEXT As String = "公式中字段不存在！"
    Public Const FORMULAR_ERR_NOROW_TEXT As String = "公式中行不存在！"
    Public Const FORMULAR_ERR_TREE_TEXT As String = "本表与公式中的表不属于父子关系或者公式中的表不是明细表（有限行）！"
    Public Const FORMULAR_ERR_MUSTMXW_TEXT As String = "包含列运算的公式，只存在明细表！"
    Public Const FORMULAR_ERR_MUSTHZ_TEXT As String = "包含表名的公式，只存在汇总表！"

    '表类型定义
    Public Const INTTB_HZ As Integer = 0
    Public Const INTTB_MXY As Integer = 1
    Public Const INTTB_MXW As Integer = 2

    ''' <summary>
    ''' Shared store read and written by the lookups and formula routines of this module; it must
    ''' already hold the TemplateInf, TableInf, FieldInf, RowInf and RelationInf tables built by
    ''' AddBasSysTables before any of them is called.
    ''' </summary>
    Public m_dataSet As DataSet = New DataSet
    Public blnIsNewTpl As Boolean

    '模板信息
    '添加一条模版信息
    Public Function AddTEData(ByVal TE_id As Guid, ByVal TE_name As String, ByVal TE_des As String, ByVal TE_ver As String, ByVal TE_usc As Integer)
        ' Appends a TemplateInf row with TERowState 0 and TEUID2 copied from TE_id. A TE_id that
        ' already exists violates the TEUID primary key, and with no Try here the exception
        ' reaches the caller.
        Dim drNew As DataRow
        drNew = m_dataSet.Tables("TemplateInf").NewRow

        drNew("TEUID") = TE_id
        drNew("TEUName") = TE_name
        drNew("TEDescribe") = TE_des
        drNew("TEUserCount") = TE_usc
        drNew("TEVersion") = TE_ver
        drNew("TERowState") = 0
        drNew("TEUID2") = TE_id

        m_dataSet.Tables("TemplateInf").Rows.Add(drNew)
        drNew = Nothing
    End Function
    '返回模板名是否存在
    Public Function IsTEUNameExist(ByVal strEditTEUName As String) As Boolean
        Dim strSql As String
        Dim arrName() As String
        Dim dsData As DataSet = New DataSet
        Try
        Catch ex As System.IO.IOException
        End Try
    End Function

    '查找表名称是否已存在
    Public Function IsTBNameExist(ByVal strEditTBName As String) As Boolean
        ' Table names are unique across the whole store, not per parent; single quotes are doubled
        ' so a name containing ' still forms a valid RowFilter literal. True means at least one
        ' TableInf row matched.
        Dim dv As DataView
        dv = New DataView(m_dataSet.Tables("TableInf"))
        dv.RowFilter = "TBUName='" & Replace(strEditTBName, "'", "''") & "'"
        If dv.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    '查找字段名称是否已存在
    Public Function IsFDNameExist(ByVal strTBUID As String, ByVal strEditFDName As String) As Boolean
        ' Field names only need to be unique within one table, so the filter pairs the name with
        ' TBUID; quotes in the name are doubled for the RowFilter literal.
        Dim dv As DataView
        dv = New DataView(m_dataSet.Tables("FieldInf"))

        dv.RowFilter = "FDName='" & Replace(strEditFDName, "'", "''") & "' And TBUID='" & strTBUID & "'"
        If dv.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    '返回公式显示字段名组成的字符串,格式如：A1，BC
    Public Function GetFormulaShowFD(ByVal strFDUID As String) As String
        Dim dr As DataRowView
        Dim iFDDisplayNo As Integer
        Dim strColLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim dvrRow As DataRow

        Try
            GetFormulaShowFD = ""
            ' Rows.Find works because FDUID is FieldInf's primary key; an unknown id leaves the
            ' result empty.
            dvrRow = m_dataSet.Tables("FieldInf").Rows.Find(strFDUID)

            If Not dvrRow Is Nothing Then
                ' Display numbers start at 1 and are shifted to a 0-based index; a missing or zero
                ' FDDisplayNo becomes -1, the indexing below throws, and the Catch returns an
                ' empty string.
                iFDDisplayNo = CInteger(dvrRow.Item("FDDisplayNo"), 0) - 1

                ' Past Z the name has two letters: the quotient picks the first and the remainder
                ' the second. Example: FDDisplayNo 28 gives index 27, Fix(27/26)-1 = 0 so 'A', 27
                ' Mod 26 = 1 so 'B', result 'AB'; FDDisplayNo 26 stays 'Z'. Only two letters are
                ' produced, so numbers above 702 ('ZZ') run past the letter table and end in the
                ' Catch.
                If iFDDisplayNo > 25 Then
                    GetFormulaShowFD = strColLetters(Fix(iFDDisplayNo / 26) - 1) & _
                                    strColLetters(iFDDisplayNo Mod 26)
                Else
                    GetFormulaShowFD = strColLetters(iFDDisplayNo)
                End If
            End If

        Catch exp As Exception
            GetFormulaShowFD = ""
        End Try
    End Function

    '返回由表名和公式显示字段返回字段标识
    Public Function GetFormulaFDUID(ByVal strTBUID As String, ByVal strFDShow As String) As String
        Dim dr As DataRowView
        Dim iFDDisplayNo As Integer
        Dim strColLetters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim iIndex As Integer
        Dim dv As DataView
        Dim strDisplayNo As String

        dv = New DataView(m_dataSet.Tables("FieldInf"))
        iFDDisplayNo = 0
        GetFormulaFDUID = ""

        ' Reads the letters as a base-26 number in which A=1 and Z=26, the inverse of
        ' GetFormulaShowFD: 'B' gives 2, 'AB' gives 1*26+2 = 28. Lower case is accepted through
        ' UCase; a character outside A-Z adds 0 because IndexOf returns -1.
        For iIndex = 0 To strFDShow.Length - 1
            strDisplayNo = UCase(strFDShow.Chars(iIndex))
            iFDDisplayNo = iFDDisplayNo * 26 + strColLetters.IndexOf(strDisplayNo) + 1
        Next

        ' The match must be unique: no field, or two fields sharing the number, both give an empty
        ' string, which ChangeFormulaToDB reports as FORMULAR_ERR_NOFD.
        dv.RowFilter = "TBUID='" & strTBUID & "' And FDDisplayNo=" & iFDDisplayNo
        If dv.Count = 1 Then
            GetFormulaFDUID = GetGuidString(dv.Item(0)("FDUID"))
        End If
    End Function

    ''' <summary>
    ''' Syntax check only: the formula must begin with '=' after trimming, and it passes when the
    ''' parser can evaluate it with every variable set to 1. Column and row references are not
    ''' looked up here; ChangeFormulaToDB does that.
    ''' </summary>
    Public Function CheckFormula(ByVal strFormula As String) As Boolean
        Dim arrValue As New ArrayList
        Dim i As Integer

        Dim oPar As ExpressionParser.Expression.ExpressionParser
        oPar = New ExpressionParser.Expression.ExpressionParser
        Dim arr As ArrayList

        Try
            ' An empty string is routed into the Catch, so it returns False like every other
            ' failure, including a parser exception.
            If strFormula.Length < 1 Then
                Throw New Exception
            End If

            If Not Trim(strFormula).StartsWith("=") Then
                Return False
            End If

            ' One dummy value per variable, in the parser's variable order, so Evaluate receives a
            ' complete argument list; a formula without variables gets an empty list.
            arr = oPar.GetVariables(strFormula)
            If Not arr Is Nothing Then
                For i = 0 To arr.Count - 1
                    arrValue.Add(1)
                Next
            End If

            ' A Nothing result from Evaluate counts as a failed parse.
            If oPar.Evaluate(strFormula, arrValue) Is Nothing Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rewrites strFormula in place from display references to id references and returns 0 or a
    ''' negative FORMULAR_ERR_ code. A reference like 表2!B3 becomes [FDUID!ROUID], and row number 0,
    ''' as in C0, becomes [FDUID] for the whole column. intFormulaType ends as 2 if any reference
    ''' points to another table, else 3 if any whole-column reference appears, else 1. On failure
    ''' strFormula keeps every replacement made before the failing reference, so callers convert a
    ''' copy.
    ''' </summary>
    Public Function ChangeFormulaToDB(ByRef strFormula As String, ByVal strTBUID As String, ByRef intMetheds As Integer, Optional ByRef intFormulaType As Integer = 1) As Integer
        Dim arr As ArrayList
        Dim i As Integer
        Dim oPar As New ExpressionParser.Expression.ExpressionParser
        Dim strValue As String
        Dim iIndex As Integer
        Dim iIndexFD As Integer
        Dim strFormulaIT As String

        Dim drWant As DataRow
        Dim draWantList() As DataRow
        Dim drThis As DataRow
        Dim strRowNo As String
        Dim strFDUID As String
        Dim strTBName As String
        Dim strNewValue As String
        Dim strROUID As String
        Dim iSelectIndex As Integer
        Dim dv As New DataView

        Try
            ChangeFormulaToDB = 0

            ' Only trailing spaces are ignored: the first character itself must be '='.
            If Left(RTrim(strFormula), 1) <> "=" Then
                iIndex = FORMULAR_ERR_DEFINE
                Throw New Exception
            End If

            intFormulaType = 1

            arr = oPar.GetVariables(strFormula)
            ' drThis is the table that owns the formula; an unknown strTBUID leaves it Nothing,
            ' and the first reference that reads it throws, ending as FORMULAR_ERR_DEFINE. A
            ' formula without variables returns 0 without reading it.
            drThis = m_dataSet.Tables("TableInf").Rows.Find(strTBUID)
            If Not arr Is Nothing Then
                For i = 0 To arr.Count - 1
                    strValue = CType(arr.Item(i), String)
                    ' A '!' after at least one character marks a table-qualified reference; one
                    ' starting with '!' (index 0) is handled as unqualified.
                    iIndexFD = strValue.IndexOf("!")
                    If iIndexFD > 0 Then
                        strTBName = Left(strValue, iIndexFD)
                        ' The referenced table is found by its display name; only the first match
                        ' is used.
                        draWantList = m_dataSet.Tables("TableInf").Select("TBUName='" & strTBName & "'")
                        If draWantList.Length = 0 Then
                            iIndex = FORMULAR_ERR_NOTB
                            Throw New Exception
                        End If

                        If draWantList.Length > 0 Then
                            drWant = draWantList(0)

                            '此处不处理跨树之间的关系
                            If CInteger(drThis("TBType"), 0) <> INTTB_HZ Then
                                iIndex = FORMULAR_ERR_MUSTHZ
                                Throw New Exception
                            End If

                            ' An INTTB_MXY table may be referenced from any INTTB_HZ table; any
                            ' other type must be a direct child of this table, its TBUIDUpLevel
                            ' equal to this TBUID.
                            If CInteger(drWant("TBType"), 0) <> INTTB_MXY Then
                                If GetGuidString(drWant("TBUIDUpLevel")) <> GetGuidString(drThis("TBUID")) Then
                                    iIndex = FORMULAR_ERR_TREE
                                    Throw New Exception
                                End If
                            End If

                        End If

                        ' Mid is 1-based, so iIndexFD + 2 starts just after the '!': for '表2!B3'
                        ' iIndexFD is 2 and the remainder is 'B3'.
                        strFormulaIT = Mid(strValue, iIndexFD + 2)
                    Else
                        drWant = drThis
                        strFormulaIT = strValue
                    End If

                    ' Whether the second character is a digit decides between one and two column
                    ' letters: 'B3' gives column B and row 3, 'AB12' gives column AB and row 12. A
                    ' reference one character long throws here and comes back as
                    ' FORMULAR_ERR_DEFINE.
                    strRowNo = strFormulaIT(1)

                    If IsNumeric(strRowNo) Then
                        strFDUID = Left(strFormulaIT, 1)
                        strFormulaIT = Mid(strFormulaIT, 2)
                    Else
                        strFDUID = Left(strFormulaIT, 2)
                        strFormulaIT = Mid(strFormulaIT, 3)
                    End If

                    ' Letters are resolved against the referenced table, not the owning one.
                    strFDUID = GetFormulaFDUID(GetGuidString(drWant("TBUID")), strFDUID)

                    If GetGuidString(drWant("TBUID")) <> GetGuidString(drThis("TBUID")) Then
                        intFormulaType = 2
                    End If

                    If strFDUID = "" Then
                        iIndex = FORMULAR_ERR_NOFD
                        Throw New Exception
                    End If

                    ' What follows the letters must be a row number; 'B3x' fails with
                    ' FORMULAR_ERR_DEFINE.
                    If Not IsNumeric(strFormulaIT) Then
                        iIndex = FORMULAR_ERR_DEFINE
                        Throw New Exception
                    End If
                    ' Row 0 stands for the whole column and needs no RowInf match.
                    If CInteger(strFormulaIT, -1) = 0 Then
                        strNewValue = "[" & strFDUID & "]"
                        If intFormulaType <> 2 Then
                            intFormulaType = 3
                        End If
                    Else
                        ' Any other number must exist as RORowNo in the referenced table,
                        ' otherwise FORMULAR_ERR_NOROW is reported.
                        strROUID = GetFormulaROWUID(GetGuidString(drWant("TBUID")), CInteger(strFormulaIT, 0))

                        strNewValue = "[" & strFDUID & "!" & strROUID & "]"

                        If strROUID = "" Then
                            iIndex = FORMULAR_ERR_NOROW
                            Throw New Exception
                        End If
                    End If

                    ' References are bracketed in the formula, so the bracketed text is located
                    ' ignoring case and its first occurrence is replaced: '=[B3]*2' becomes
                    ' '=[<FDUID>!<ROUID>]*2'. If the text is not found, InStr gives 0, Mid
                    ' receives a length of -1 and throws, ending as FORMULAR_ERR_DEFINE.
                    strValue = "[" & strValue & "]"

                    iSelectIndex = InStr(strFormula, strValue, CompareMethod.Text)
                    strFormula = Mid(strFormula, 1, iSelectIndex - 1) & strNewValue & Mid(strFormula, iSelectIndex + Len(strValue))
                Next
            End If

            ChangeFormulaToDB = 0
        Catch ex As Exception
            ' Exceptions thrown without a code being set (parser errors, a too-short reference, a
            ' reference missing from the text) still report FORMULAR_ERR_DEFINE, so 0 comes back
            ' only when the loop completes.
            If iIndex = 0 Then iIndex = FORMULAR_ERR_DEFINE
            ChangeFormulaToDB = iIndex
        End Try

    End Function

    '根据行编号返回行内部标识
    Public Function GetFormulaROWUID(ByVal strTBUID As String, ByVal iRow As Integer) As String
        ' Turns a display row number into the ROUID used in id-form formulas; the first matching
        ' row wins, and an unmatched number or a failing filter returns an empty string.
        Dim dv As New DataView(m_dataSet.Tables("RowInf"))
        Try
            GetFormulaROWUID = ""


            dv.RowFilter = "TBUID='" & strTBUID & "' And RORowNo=" & iRow
            If dv.Count > 0 Then
                GetFormulaROWUID = GetGuidString((dv.Item(0)("ROUID")))
            End If
        Catch ex As Exception
            GetFormulaROWUID = ""
        End Try
    End Function

    '互相检查公式
    Public Function ReCheckFormular(ByVal strTBUID As String, ByVal iType As Integer, Optional ByVal bTableMXY As Boolean = False) As Integer
        ' Chooses whose formulas to revisit after a change of kind iType (FORMULAR_ROW_ADD to
        ' FORMULAR_TB_TABLELVCHANGE) on table strTBUID and has CheckFormular re-evaluate the
        ' formulas in a given state there. Returns 1 when the table is unknown or a step throws,
        ' otherwise the Integer default 0.
        Dim dv As DataView = New DataView(m_dataSet.Tables("TableInf"))
        Dim drWant As DataRowView
        Dim drThis As DataRow
        Dim strTmpTBUID As String

        Try
            drThis = m_dataSet.Tables("TableInf").Rows.Find(strTBUID)
            If drThis Is Nothing Then Throw New Exception

            Select Case iType
                Case 1
                    ' Additions can only repair formulas, so after a row is added those waiting in
                    ' FORMULAR_ERR_NOROW get another try. An INTTB_MXY table can be referenced
                    ' from anywhere, so every table except INTTB_MXW ones is rechecked; otherwise
                    ' only the parent, which may reference this table, and the table itself.
                    If CInteger(drThis("TBType"), 0) = INTTB_MXY Then
                        dv.RowFilter = "TBType<>" & INTTB_MXW
                        For Each drWant In dv
                            CheckFormular(GetGuidString(drWant("TBUID")), FORMULAR_ERR_NOROW)
                        Next
                    Else
                        strTmpTBUID = GetGuidString(drThis("TBUIDUpLevel"))

                        CheckFormular(strTmpTBUID, FORMULAR_ERR_NOROW)
                        CheckFormular(strTBUID, FORMULAR_ERR_NOROW)
                    End If

                ' Column addition mirrors row addition, retrying formulas stuck in
                ' FORMULAR_ERR_NOFD.
                Case 3
                    If CInteger(drThis("TBType"), 0) = INTTB_MXY Then
                        dv.RowFilter = "TBType<>" & INTTB_MXW
                        For Each drWant In dv
                            CheckFormular(GetGuidString(drWant("TBUID")), FORMULAR_ERR_NOFD)
                        Next
                    Else
                        strTmpTBUID = GetGuidString(drThis("TBUIDUpLevel"))
                        CheckFormular(strTmpTBUID, FORMULAR_ERR_NOFD)
                        CheckFormular(strTBUID, FORMULAR_ERR_NOFD)
                    End If
                ' Deletions can only break formulas, so the sweep targets currently valid ones
                ' (FORMULAR_RIGHT); with CheckFormular's default bDel=True, any that no longer
                ' convert are deleted.
                Case 2, 4
                    If CInteger(drThis("TBType"), 0) = INTTB_MXY Then
                        dv.RowFilter = "TBType<>" & INTTB_MXW
                        For Each drWant In dv
                            CheckFormular(GetGuidString(drWant("TBUID")), FORMULAR_RIGHT)
                        Next
                    Else
                        strTmpTBUID = GetGuidString(drThis("TBUIDUpLevel"))
                        CheckFormular(strTmpTBUID, FORMULAR_RIGHT)
                        CheckFormular(strTBUID, FORMULAR_RIGHT)
                    End If
                ' For a deleted table, bTableMXY widens the sweep to every non-INTTB_MXW table,
                ' matching the rule that an INTTB_MXY table can be referenced from anywhere.
                Case 5
                    If bTableMXY Then
                        dv.RowFilter = "TBType<>" & INTTB_MXW
                        For Each drWant In dv
                            CheckFormular(GetGuidString(drWant("TBUID")), FORMULAR_RIGHT)
                        Next
                    Else
                        CheckFormular(strTBUID, FORMULAR_RIGHT)
                    End If
                ' With bDel False, valid formulas that broke are kept and marked with their new
                ' code instead of deleted; the parent's FORMULAR_ERR_TREE formulas are retried
                ' because the tree relation changed.
                Case 6
                    CheckFormular(strTBUID, FORMULAR_RIGHT, False)

                    strTmpTBUID = GetGuidString(drThis("TBUIDUpLevel"))
                    CheckFormular(strTmpTBUID, FORMULAR_ERR_TREE)
                ' Same treatment for this table, extended to each direct child found through
                ' TBUIDUpLevel.
                Case 7
                    CheckFormular(strTBUID, FORMULAR_RIGHT, False)

                    dv.RowFilter = "TBUIDUpLevel='" & strTBUID & "'"
                    For Each drWant In dv
                        CheckFormular(GetGuidString(drWant("TBUID")), FORMULAR_RIGHT, False)
                    Next
                ' A type or level change touches both rules checked in ChangeFormulaToDB, so the
                ' parent's valid and FORMULAR_ERR_MUSTHZ formulas, and the FORMULAR_ERR_TREE and
                ' FORMULAR_ERR_MUSTHZ formulas of all its children, this table included, are
                ' revisited.
                Case 8
                    strTmpTBUID = GetGuidString(drThis("TBUIDUpLevel"))
                    CheckFormular(strTmpTBUID, FORMULAR_RIGHT, False)
                    CheckFormular(strTmpTBUID, FORMULAR_ERR_MUSTHZ)

                    dv.RowFilter = "TBUIDUpLevel='" & strTmpTBUID & "'"

                    For Each drWant In dv
                        CheckFormular(GetGuidString(drWant("TBUID")), FORMULAR_ERR_TREE)
                        CheckFormular(GetGuidString(drWant("TBUID")), FORMULAR_ERR_MUSTHZ)
                    Next
            End Select
        Catch ex As Exception
            ReCheckFormular = 1
        End Try
    End Function

    '对内部的检查公式
    Public Sub CheckFormular(ByVal strTBUID As String, ByVal iType As Integer, Optional ByVal bDel As Boolean = True)
        ' Re-evaluates the RelationInf formulas of one table whose REFormulaState equals iType.
        ' For FORMULAR_RIGHT, formulas failing CheckFormula or ChangeFormulaToShow are deleted
        ' when bDel is True, or kept and given the code ChangeFormulaToDB now returns. For the
        ' four retryable error states each formula is converted again, storing the id form on
        ' success and the new code in every case. Any other iType changes nothing.
        Dim drWant As DataRow
        Dim strFormula As String
        Dim iIndex As Integer
        Dim draWantList() As DataRow
        Dim arrBadList() As String
        Dim I As Integer

        '得到列表
        draWantList = m_dataSet.Tables("RelationInf").Select("TBUID='" & strTBUID & "' And REFormulaState=" & iType)
        If draWantList Is Nothing Then Exit Sub

        I = 0
        Select Case iType
            Case FORMULAR_RIGHT
                For Each drWant In draWantList
                    ' Blank formulas are skipped in both branches.
                    strFormula = RTrim(CString(drWant("REFormula"), ""))

                    If strFormula <> "" Then
                        If CheckFormula(strFormula) Then
                            Dim strNewFormular As String = strFormula
                            ' The conversion runs on a copy; a result other than FORMULAR_RIGHT
                            ' marks the row as bad.
                            iIndex = ChangeFormulaToShow(strNewFormular, strTBUID)
                            If iIndex <> FORMULAR_RIGHT Then
                                ReDim Preserve arrBadList(I)
                                arrBadList(I) = GetGuidString(drWant("REUID"))
                                I += 1

                                ' When rows are kept, the copy produced by ChangeFormulaToShow
                                ' replaces the stored formula, and the second pass below converts
                                ' that text with ChangeFormulaToDB to get the new state code.
                                If bDel = False Then
                                    drWant("REFormula") = strNewFormular
                                End If
                            End If
                        Else
                            ReDim Preserve arrBadList(I)
                            arrBadList(I) = GetGuidString(drWant("REUID"))
                            I += 1
                        End If
                    End If
                Next

                ' With no bad rows the array is never allocated, so Nothing means there is nothing
                ' more to do.
                If arrBadList Is Nothing Then Exit Sub

                Dim drDel As DataRow
                ' Bad rows are found again by REUID after the scan, so nothing is deleted until
                ' every selected row has been examined.
                For I = 0 To arrBadList.Length - 1
                    drDel = m_dataSet.Tables("RelationInf").Rows.Find(arrBadList(I))
                    If Not drDel Is Nothing Then
                        If bDel Then
                            drDel.Delete()
                        Else
                            strFormula = RTrim(CString(drDel("REFormula"), ""))
                            ' Only REFormulaState changes here, to 0 or a negative code; the
                            ' converted text is not stored.
                            drDel("REFormulaState") = ChangeFormulaToDB(strFormula, strTBUID, 0)
                        End If
                    End If
                Next

            Case FORMULAR_ERR_MUSTHZ, FORMULAR_ERR_TREE, FORMULAR_ERR_NOROW, FORMULAR_ERR_NOFD
                For Each drWant In draWantList
                    strFormula = RTrim(CString(drWant("REFormula"), ""))

                    If strFormula <> "" Then
                        If CheckFormula(strFormula) Then
                            Dim strNewFormular As String = strFormula
                            ' A copy is converted because ChangeFormulaToDB rewrites its argument
                            ' in place and can leave it half converted on failure; the original
                            ' text is written back in that case.
                            iIndex = ChangeFormulaToDB(strNewFormular, strTBUID, 0)

                            If iIndex = 0 Then
                                drWant("REFormula") = strNewFormular
                            Else
                                drWant("REFormula") = strFormula
                            End If

                            ' The new code replaces the old state, so a formula can move from one
                            ' error state to another, or to 0 once it resolves.
                            drWant("REFormulaState") = iIndex
                        Else
                            drWant("REFormula") = strFormula
                            ' A formula that no longer parses is parked in FORMULAR_ERR_DEFINE, a
                            ' state none of the ReCheckFormular sweeps revisit.
                            drWant("REFormulaState") = FORMULAR_ERR_DEFINE
                        End If
                    End If
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Maps a resolution code to its message; 0 and any unlisted value give an empty string.
    ''' </summary>
    Public Function GetErrText(ByVal iErr As Integer) As String
        Select Case iErr
            Case FORMULAR_ERR_DEFINE
                GetErrText = FORMULAR_ERR_DEFINE_TEXT
            Case FORMULAR_ERR_NOTB
                GetErrText = FORMULAR_ERR_NOTB_TEXT
            Case FORMULAR_ERR_NOFD
                GetErrText = FORMULAR_ERR_NOFD_TEXT
            Case FORMULAR_ERR_NOROW
                GetErrText = FORMULAR_ERR_NOROW_TEXT
            Case FORMULAR_ERR_TREE
                GetErrText = FORMULAR_ERR_TREE_TEXT
            Case FORMULAR_ERR_MUSTHZ
                GetErrText = FORMULAR_ERR_MUSTHZ_TEXT
            Case Else
                GetErrText = ""
        End Select
    End Function

    '得到当前表中行编号最大值
    Public Function GetMaxRENo(ByVal strTBUID As String) As Integer
        ' Sorting descending and taking the first filtered row yields the largest RORowNo of the
        ' table; a table without rows returns the Integer default 0.
        Dim dv As DataView
        dv = New DataView(m_dataSet.Tables("RowInf"))

        dv.Sort = "RORowNo DESC"
        dv.RowFilter = "TBUID='" & strTBUID & "'"
        If dv.Count > 0 Then
            GetMaxRENo = CInteger(dv.Item(0)("RORowNo"), 0)
        End If
    End Function

    ''' <summary>
    ''' Looks a field up by its 1-based numeric display number instead of letters, returning the
    ''' first match or an empty string; unlike GetFormulaFDUID it does not require the number to be
    ''' unique.
    ''' </summary>
    Public Function GetFDUID(ByVal strTBUID As String, ByVal iCol As Integer) As String
        Dim dv As DataView
        dv = New DataView(m_dataSet.Tables("FieldInf"))

        GetFDUID = ""
        dv.RowFilter = "TBUID='" & strTBUID & "' And FDDisplayNo=" & iCol
        If dv.Count > 0 Then
            GetFDUID = GetGuidString(dv.Item(0)("FDUID"))
        End If
    End Function

    '由新deteset里面将信息更新到原有的dataset中
    Public Function ReNewDataset(ByRef objDataSetAll As DataSet, ByVal objDataSet As DataSet) As Integer
        ' Merges every row of objDataSet into the same-named table of objDataSetAll through
        ' ReNewOneDataRow. Tables are matched by name only, a row that fails is skipped while the
        ' rest still merge, and any error, including an empty objDataSet, is swallowed, so the
        ' result is the Integer default 0 whatever happens.
        Dim iIndex As Integer
        Dim iRowIndex As Integer
        Dim dcKey() As DataColumn
        Dim objRelation As DataRelation

        Try
            If objDataSet.Tables.Count < 1 Then Throw New Exception()

            ' Constraint checking is switched off on the incoming set, which ReNewOneDataRow
            ' modifies when it rolls back row deletions; the target set keeps its own setting.
            objDataSet.EnforceConstraints = False

            For iIndex = 0 To objDataSet.Tables.Count - 1
                ' Rows is walked by index; deleted rows stay in the collection until changes are
                ' accepted, which is how deletions reach ReNewOneDataRow.
                For iRowIndex = 0 To objDataSet.Tables(iIndex).Rows.Count - 1
                    ReNewOneDataRow(objDataSetAll.Tables(objDataSet.Tables(iIndex).TableName), objDataSet.Tables(iIndex).Rows(iRowIndex))
                Next
            Next

        Catch ex As Exception
        End Try
    End Function

    '将一行为最新状态
    Public Function ReNewOneDataRow(ByRef objDataTable As DataTable, ByVal objDataRow As DataRow) As Integer
        ' Applies one incoming row's pending change to the matching row of objDataTable, located
        ' by the target's primary key: Added rows are copied in, Modified rows overwrite the
        ' existing row, Deleted rows delete it, and Unchanged rows are ignored. Tables without a
        ' primary key are left untouched, errors such as a duplicate key are swallowed, and the
        ' return value is always the Integer default 0.
        Dim blnDelete As Boolean
        Dim iIndex As Integer
        Dim drWant As DataRow
        Dim dcKey() As DataColumn
        Dim objKeyValue() As Object
        Dim drNew As DataRow
        Dim iColIndex As Integer
        Dim dvrRowState As DataRowState

        Try
            If objDataTable Is Nothing OrElse objDataRow Is Nothing Then Throw New Exception()

            ' A deleted row's current values cannot be read, so the deletion is rolled back first
            ' to reach the key; this also restores the row in the source set, and blnDelete keeps
            ' the original intent.
            If objDataRow.RowState = DataRowState.Deleted Then
                objDataRow.RejectChanges()
                blnDelete = True
            Else
                blnDelete = False
            End If

            dcKey = objDataTable.PrimaryKey

            If Not dcKey Is Nothing Then
                If dcKey.Length > 0 Then
                    ReDim objKeyValue(dcKey.Length - 1)

                    ' Key values are read from the source row by the target's key column names, so
                    ' both tables must share those names.
                    For iIndex = 0 To dcKey.Length - 1
                        objKeyValue(iIndex) = objDataRow(dcKey(iIndex).ColumnName)
                    Next

                    If blnDelete Then
                        drWant = objDataTable.Rows.Find(objKeyValue)
                        If Not drWant Is Nothing Then
                            drWant.Delete()
                        End If
                    Else
                        Select Case objDataRow.RowState
                            Case DataRowState.Added
                                drNew = objDataTable.NewRow
                                ' Columns are copied by position up to the target's column count,
                                ' so both tables must have the same column order and the source at
                                ' least as many columns.
                                For iIndex = 0 To objDataTable.Columns.Count - 1
                                    drNew(iIndex) = objDataRow(iIndex)
                                Next

                                objDataTable.Rows.Add(drNew)
                            Case DataRowState.Deleted
                            Case DataRowState.Modified
                                ' A Modified row whose key is absent from the target is dropped,
                                ' not added.
                                drWant = objDataTable.Rows.Find(objKeyValue)
                                If Not drWant Is Nothing Then
                                    For iIndex = 0 To objDataTable.Columns.Count - 1
                                        drWant(iIndex) = objDataRow(iIndex)
                                    Next
                                End If

                        End Select
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Counts the FieldInf rows that belong to the table; 0 when it has none or the lookup throws.
    ''' </summary>
    Function GetFldNumber(ByVal strTBUID As String) As Integer
        Try
            Dim dv As DataView
            dv = New DataView(m_dataSet.Tables("FieldInf"))

            dv.RowFilter = "TBUID='" & strTBUID & "'"
            If dv.Count > 0 Then
                Return dv.Count
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Adds a PrintGroupInf table keyed by a new GUID per row and seeds six groups with PGIFDGpIdx
    ''' 1 to 6, leaving PGIType and PGIMemo null. If the data set already has a PrintGroupInf table,
    ''' Tables.Add throws and the Catch ends the routine without adding rows.
    ''' </summary>
    Private Sub AddTablePrtGrpDefine(ByRef dsDataSet As DataSet)
        Dim dcaNew() As DataColumn
        Dim ropPrgrInf As DataRow

        Try
            With dsDataSet.Tables.Add("PrintGroupInf")
                .Columns.Add("PGIUID", GetType(System.Guid))
                .Columns.Add("PGIFDGroupName", GetType(System.String))
                .Columns.Add("PGIFDGpIdx", GetType(System.Int16))
                .Columns.Add("PGIType", GetType(System.Int16))
                .Columns.Add("PGIMemo", GetType(System.String))

                ReDim dcaNew(0)
                dcaNew(0) = .Columns("PGIUID")
                .PrimaryKey = dcaNew
            End With

            ropPrgrInf = dsDataSet.Tables("PrintGroupInf").NewRow
            ropPrgrInf("PGIUID") = System.Guid.NewGuid
            ropPrgrInf("PGIFDGroupName") = "账面价值"
            ropPrgrInf("PGIFDGpIdx") = 1
            dsDataSet.Tables("PrintGroupInf").Rows.Add(ropPrgrInf)

            ropPrgrInf = dsDataSet.Tables("PrintGroupInf").NewRow
            ropPrgrInf("PGIUID") = System.Guid.NewGuid
            ropPrgrInf("PGIFDGroupName") = "评估价值"
            ropPrgrInf("PGIFDGpIdx") = 2
            dsDataSet.Tables("PrintGroupInf").Rows.Add(ropPrgrInf)

            ropPrgrInf = dsDataSet.Tables("PrintGroupInf").NewRow
            ropPrgrInf("PGIUID") = System.Guid.NewGuid
            ropPrgrInf("PGIFDGpIdx") = 3
            ropPrgrInf("PGIFDGroupName") = "调整后账面价值"
            dsDataSet.Tables("PrintGroupInf").Rows.Add(ropPrgrInf)

            ropPrgrInf = dsDataSet.Tables("PrintGroupInf").NewRow
            ropPrgrInf("PGIUID") = System.Guid.NewGuid
            ropPrgrInf("PGIFDGroupName") = "增值额"
            ropPrgrInf("PGIFDGpIdx") = 4
            dsDataSet.Tables("PrintGroupInf").Rows.Add(ropPrgrInf)

            ropPrgrInf = dsDataSet.Tables("PrintGroupInf").NewRow
            ropPrgrInf("PGIUID") = System.Guid.NewGuid
            ropPrgrInf("PGIFDGroupName") = "增值率"
            ropPrgrInf("PGIFDGpIdx") = 5
            dsDataSet.Tables("PrintGroupInf").Rows.Add(ropPrgrInf)

            ropPrgrInf = dsDataSet.Tables("PrintGroupInf").NewRow
            ropPrgrInf("PGIUID") = System.Guid.NewGuid
            ropPrgrInf("PGIFDGroupName") = "账面已付金额"
            ropPrgrInf("PGIFDGpIdx") = 6
            dsDataSet.Tables("PrintGroupInf").Rows.Add(ropPrgrInf)

        Catch ex As Exception

        Finally
            ropPrgrInf = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Creates the five template tables in dsNewBasSysDataSet, each with a single GUID primary key,
    ''' then links them with foreign keys. The data set must not already hold any of these table
    ''' names, because Tables.Add throws on a duplicate and nothing here catches it.
    ''' </summary>
    Private Sub AddBasSysTables(ByRef dsNewBasSysDataSet As DataSet)
        Dim rcNew As DataColumn
        Dim fcKey As ForeignKeyConstraint
        Dim dtRelationInf As DataTable
        Dim dtRowInf As DataTable
        Dim dtFieldInf As DataTable
        Dim dtNewTableInf As DataTable
        Dim dcaNew() As DataColumn

        '模板表定义
        With dsNewBasSysDataSet.Tables.Add("TemplateInf")
            .Columns.Add("TEUID", GetType(System.Guid))

            rcNew = .Columns.Add("TEUName", GetType(System.String)) : rcNew.MaxLength = 64
            rcNew = .Columns.Add("TEDescribe", GetType(System.String)) : rcNew.MaxLength = 255
            .Columns.Add("TEUserCount", GetType(System.Int16))
            rcNew = .Columns.Add("TEVersion", GetType(System.String)) : rcNew.MaxLength = 32
            .Columns.Add("TERowState", GetType(System.Int16))

            ' AddTEData fills TEUID2 with the same value as TEUID.
            .Columns.Add("TEUID2", GetType(System.Guid))

            ReDim dcaNew(0)
            dcaNew(0) = .Columns("TEUID")
            .PrimaryKey = dcaNew
        End With

        '表格定义
        dtNewTableInf = dsNewBasSysDataSet.Tables.Add("TableInf")
        With dtNewTableInf
            .Columns.Add("TBUID", GetType(System.Guid))
            rcNew = .Columns.Add("TBUName", GetType(System.String)) : rcNew.MaxLength = 64
            rcNew = .Columns.Add("TBDescribe", GetType(System.String)) : rcNew.MaxLength = 255
            .Columns.Add("TBType", GetType(System.Int16))
            .Columns.Add("TBLevel", GetType(System.Int16))
            ' TBUIDUpLevel holds the parent table's TBUID and has no constraint; ChangeFormulaToDB
            ' and ReCheckFormular read the table tree from it, and AddBasSysData leaves it null
            ' for 表1.
            .Columns.Add("TBUIDUpLevel", GetType(System.Guid))
            .Columns.Add("TBAnalysisMethods", GetType(System.Int16))
            .Columns.Add("TBReckonMode", GetType(System.Int16))
            .Columns.Add("TBRowState", GetType(System.Int16))

            .Columns.Add("TBLevelPosition", GetType(System.Int16))
            .Columns.Add("TBForDeclare", GetType(System.Int16))
            .Columns.Add("TBAdjustType", GetType(System.Int16))
            .Columns.Add("TBPreDefineWXHkm", GetType(Int16))

            ReDim dcaNew(0)
            dcaNew(0) = .Columns("TBUID")
            .PrimaryKey = dcaNew
        End With

        '字段定义
        dtFieldInf = dsNewBasSysDataSet.Tables.Add("FieldInf")
        With dtFieldInf
            .Columns.Add("TBUID", GetType(System.Guid))
            .Columns.Add("FDUID", GetType(System.Guid))
            rcNew = .Columns.Add("FDName", GetType(System.String)) : rcNew.MaxLength = 64
            rcNew = .Columns.Add("FDDescribe", GetType(System.String)) : rcNew.MaxLength = 255
            .Columns.Add("FDType", GetType(System.Int16))
            ' FDDisplayNo is the 1-based column position that GetFormulaShowFD and GetFormulaFDUID
            ' convert to and from column letters.
            .Columns.Add("FDDisplayNo", GetType(System.Int16))
            .Columns.Add("FDDisplayWidth", GetType(System.Int16))
            .Columns.Add("FDDigitsOfDecimal", GetType(System.Int16))
            .Columns.Add("FDRowState", GetType(System.Int16))
            .Columns.Add("FDTextLength", GetType(System.Int16))
            .Columns.Add("FDPrintFlag", GetType(System.Int16))
            .Columns.Add("FDAnalysisUsed", GetType(System.Int16))

            .Columns.Add("FDForDeclare", GetType(System.Int16))
            .Columns.Add("FDForSubTotal", GetType(System.Int16))

            rcNew = .Columns.Add("FDPrintName", GetType(System.String)) : rcNew.MaxLength = 64

            .Columns.Add("FDPrintGroupID", GetType(System.Guid))

            ReDim dcaNew(0)
            dcaNew(0) = .Columns("FDUID")
            .PrimaryKey = dcaNew
        End With

        '行定义
        dtRowInf = dsNewBasSysDataSet.Tables.Add("RowInf")
        With dtRowInf
            .Columns.Add("ROUID", GetType(System.Guid))
            .Columns.Add("TBUID", GetType(System.Guid))
            ' RORowNo is the row number written in display references such as B3; GetFormulaROWUID
            ' maps it to ROUID.
            .Columns.Add("RORowNo", GetType(System.Int32))
            .Columns.Add("RORowState", GetType(System.Int16))

            .Columns.Add("RORowEditable", GetType(System.Int16))

            ReDim dcaNew(0)
            dcaNew(0) = .Columns("ROUID")
            .PrimaryKey = dcaNew
        End With

        '关系定义
        dtRelationInf = dsNewBasSysDataSet.Tables.Add("RelationInf")
        With dtRelationInf
            .Columns.Add("TBUID", GetType(System.Guid))
            .Columns.Add("FDUID", GetType(System.Guid))
            .Columns.Add("REUID", GetType(System.Guid))
            ' Valid formulas are stored in the id form, where each cell reference carries two GUID
            ' strings (75 characters). Past 255 clsAccessDB writes the column as TEXT, which holds
            ' any length (the Jet stand-in reads it back with this MaxLength).
            rcNew = .Columns.Add("REFormula", GetType(System.String)) : rcNew.MaxLength = Integer.MaxValue
            .Columns.Add("RERowState", GetType(System.Int16))

            ' REFormulaState holds 0 or the negative FORMULAR_ERR_ code from the last conversion,
            ' and CheckFormular selects rows by it.
            .Columns.Add("REFormulaState", GetType(System.Int16))

            .Columns.Add("ROUID", GetType(System.Guid))
            .Columns.Add("RECalcNull", GetType(System.Int16))

            '公式类型
            '0 此表，Union,
            '1 此表，Get,
            '2 不同表内容，Get,
            '3 此表，Sum,
            .Columns.Add("REFormulaType", GetType(System.Int16))

            ReDim dcaNew(0)
            dcaNew(0) = .Columns("REUID")
            .PrimaryKey = dcaNew
        End With

        '表定义表间约束
        'TableInf表中TBUID字段作为主表，FieldInf,RowInf,RelationInf作为字表

        '定义约束时，注意这两者的数据类型必须相同，都是GUID
        fcKey = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("TableInf").Columns("TBUID"), dsNewBasSysDataSet.Tables("FieldInf").Columns("TBUID"))
        ' Each constraint needs a unique parent column, which the primary keys set above provide,
        ' so the keys must exist before these lines. Under ForeignKeyConstraint's default cascade
        ' rules, deleting a TableInf row also deletes its FieldInf, RowInf and RelationInf rows,
        ' and a changed key cascades the same way.
        dsNewBasSysDataSet.Tables("FieldInf").Constraints.Add(fcKey)

        '定义table和row表之间约束关系
        fcKey = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("TableInf").Columns("TBUID"), dsNewBasSysDataSet.Tables("RowInf").Columns("TBUID"))
        dsNewBasSysDataSet.Tables("RowInf").Constraints.Add(fcKey)

        '定义table和relation表之间约束关系
        fcKey = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("TableInf").Columns("TBUID"), dsNewBasSysDataSet.Tables("RelationInf").Columns("TBUID"))
        dsNewBasSysDataSet.Tables("RelationInf").Constraints.Add(fcKey)

        '定义field和relation表之间约束关系
        fcKey = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("FieldInf").Columns("FDUID"), dsNewBasSysDataSet.Tables("RelationInf").Columns("FDUID"))
        ' Deleting a field or a row likewise removes the RelationInf rows pointing to it; a null
        ' FDUID or ROUID in RelationInf passes these constraints.
        dsNewBasSysDataSet.Tables("RelationInf").Constraints.Add(fcKey)

        '定义row和relation表之间约束关系
        fcKey = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("RowInf").Columns("ROUID"), dsNewBasSysDataSet.Tables("RelationInf").Columns("ROUID"))
        dsNewBasSysDataSet.Tables("RelationInf").Constraints.Add(fcKey)

        fcKey = Nothing

        rcNew = Nothing
    End Sub
    Private Sub AddBasSysData(ByRef dsNewBasSysDataSet As DataSet)
        ' Seeds a new template with two INTTB_HZ tables, 表1 at the top and 表2 as its child through
        ' TBUIDUpLevel, plus their fields: six for 表1 and seven for 表2, numbered from 1 so their
        ' letters run A-F and A-G. TableInf rows go in before FieldInf rows because the foreign
        ' key on FieldInf.TBUID needs the parent to exist. No RowInf or RelationInf rows are
        ' created.
        Dim drAnZan As DataRow
        Dim gidTable1ID As System.Guid
        Dim gidTable2ID As System.Guid

        '表格定义
        '资产原始信息 1
        drAnZan = dsNewBasSysDataSet.Tables("TableInf").NewRow
        gidTable1ID = System.Guid.NewGuid()
        drAnZan("TBUID") = gidTable1ID
        drAnZan("TBUName") = "表1"
        drAnZan("TBDescribe") = "资产评估结果--汇总表"
        ' TBType 0 is INTTB_HZ, which ChangeFormulaToDB requires before a formula may name another
        ' table.
        drAnZan("TBType") = 0
        drAnZan("TBLevel") = 0

        drAnZan("TBAnalysisMethods") = 3
        drAnZan("TBReckonMode") = 0
        drAnZan("TBRowState") = 0
        drAnZan("TBLevelPosition") = 0
        dsNewBasSysDataSet.Tables("TableInf").Rows.Add(drAnZan)

        '资产原始信息 2
        drAnZan = dsNewBasSysDataSet.Tables("TableInf").NewRow
        gidTable2ID = System.Guid.NewGuid()
        drAnZan("TBUID") = gidTable2ID
        drAnZan("TBUName") = "表2"
        drAnZan("TBDescribe") = "资产评估结果--分类汇总表"
        drAnZan("TBType") = 0
        drAnZan("TBLevel") = 0
        ' Making 表1 the parent lets 表1's formulas reference 表2 by name, because 表2 is not
        ' INTTB_MXY and must therefore be a direct child.
        drAnZan("TBUIDUpLevel") = gidTable1ID
        drAnZan("TBAnalysisMethods") = 3
        drAnZan("TBReckonMode") = 0
        drAnZan("TBRowState") = 0
        drAnZan("TBLevelPosition") = 1
        dsNewBasSysDataSet.Tables("TableInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable1ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "项目"
        drAnZan("FDDescribe") = "资产评估结果--汇总表Field1"
        ' The first field of each table differs from the rest: FDType 8, 0 decimals and a text
        ' length of 255, while the value fields below use FDType 5 with 2 decimals and length 50.
        drAnZan("FDType") = 8
        drAnZan("FDDisplayNo") = 1
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 0
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 255
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0

        drAnZan("FDPrintName") = "项目"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable1ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "账面价值"
        drAnZan("FDDescribe") = "资产评估结果--汇总表Field2"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 2
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "账面价值"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable1ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "调整后账面值"
        drAnZan("FDDescribe") = "资产评估结果--汇总表Field3"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 3
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "调整后账面值"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable1ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "评估价值"
        drAnZan("FDDescribe") = "资产评估结果--汇总表Field4"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 4
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "评估价值"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable1ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "增值额"
        drAnZan("FDDescribe") = "资产评估结果--汇总表Field5"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 5
        drAnZan("FDDisplayWidth") = 100
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "增值额"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable1ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "增值率%"
        drAnZan("FDDescribe") = "资产评估结果--汇总表Field6"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 6
        drAnZan("FDDisplayWidth") = 100
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "增值率%"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable2ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "科目名称"
        drAnZan("FDDescribe") = "资产评估结果--分类汇总表Field1"
        drAnZan("FDType") = 8
        drAnZan("FDDisplayNo") = 1
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 0
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 255
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "科目名称"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable2ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "账面价值"
        drAnZan("FDDescribe") = "资产评估结果--分类汇总表Field2"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 2
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "账面价值"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable2ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "账面调整值"
        drAnZan("FDDescribe") = "资产评估结果--分类汇总表Field3"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 3
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "账面调整值"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable2ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "调整后账面值"
        drAnZan("FDDescribe") = "资产评估结果--分类汇总表Field4"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 4
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "调整后账面值"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable2ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "评估价值"
        drAnZan("FDDescribe") = "资产评估结果--分类汇总表Field5"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 5
        drAnZan("FDDisplayWidth") = 80
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "评估价值"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable2ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "增值额"
        drAnZan("FDDescribe") = "资产评估结果--分类汇总表Field6"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 6
        drAnZan("FDDisplayWidth") = 100
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "增值额"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = dsNewBasSysDataSet.Tables("FieldInf").NewRow
        drAnZan("TBUID") = gidTable2ID
        drAnZan("FDUID") = System.Guid.NewGuid()
        drAnZan("FDName") = "增值率%"
        drAnZan("FDDescribe") = "资产评估结果--分类汇总表Field7"
        drAnZan("FDType") = 5
        drAnZan("FDDisplayNo") = 7
        drAnZan("FDDisplayWidth") = 100
        drAnZan("FDDigitsOfDecimal") = 2
        drAnZan("FDRowState") = 0
        drAnZan("FDTextLength") = 50
        drAnZan("FDPrintFlag") = 1
        drAnZan("FDAnalysisUsed") = 0
        drAnZan("FDPrintName") = "增值率%"
        dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(drAnZan)

        drAnZan = Nothing

    End Sub
End Module
