' Keeps the template model in the shared DataSet m_dataSet and checks and rewrites the formulas
' stored in it. CreateDSFromXSD rebuilds the schema (TemplateInf, TableInf, FieldInf, RowInf,
' RelationInf, PrintGroupInf) and seeds it with default rows. Formulas exist in two text forms: a
' display form with column letters, row numbers and table names, such as "[表2!B3]", and an
' internal form with FieldInf and RowInf GUIDs, such as "[fduid!rouid]". ChangeFormulaToDB and
' ChangeFormulaToShow convert between the two forms through the letter, number and GUID lookups.
' After a structural edit, ReCheckFormular chooses the affected tables and CheckFormular
' re-validates, rewrites or deletes their RelationInf formulas, recording a FORMULAR_* code in
' REFormulaState. The lookups read m_dataSet directly, so its schema must exist before they are
' called.
Option Strict Off
Option Explicit On

Module basDBio
	'/*------------------------------------------------------------*/
	'/* module name : basDBio                                      */
	'/*                                                            */
	'/* module title : business oper of template file module      */
	'/*------------------------------------------------------------*/
	
	'模板数据集
	Public m_dataSet As New System.Data.DataSet
	
	'创建新的数据集
	Function CreateDSFromXSD() As Object
		' Clear empties the rows and Reset drops every table, relation and constraint, so the
		' schema below is built from scratch each time. The order matters: the tables and foreign
		' keys must exist before the default TableInf and FieldInf rows are added, and the table
		' rows must come before their field rows.
		m_dataSet.Clear()
		m_dataSet.Reset()
		AddBasSysTables(m_dataSet)
		AddBasSysData(m_dataSet)
		AddTablePrtGrpDefine(m_dataSet)
	End Function
	
	'  定义公式处理结果常数集，1--5,公式操作，6--9 报表模板修改操作
	Public Const FORMULAR_ERR_DEFINE As Integer = -8
	'  新建
	Public Const FORMULAR_RIGHT As Integer = 0
	'  汇总
	Public Const FORMULAR_OTHER_TB_GATHER As Integer = 1
	'  取跨表数
	Public Const FORMULAR_OTHER_TB_GET As Integer = 2
	'  本表取数
	Public Const FORMULAR_MY_TB_GET As Integer = 3
	
	' 错误
	'  公式的表错误
	Public Const FORMULAR_ERR_NOTB As Integer = -1
	'  公式的字段错误
	Public Const FORMULAR_ERR_NOFD As Integer = -2
	'  公式的行列错误
	Public Const FORMULAR_ERR_NOROW As Integer = -3
	'  公式的树关系错误
	Public Const FORMULAR_ERR_TREE As Integer = -4
	'  包含表名的公式只能在汇总表中
	Public Const FORMULAR_ERR_MUSTHZ As Integer = -6
	
	'  增加行
	Public Const FORMULAR_ROW_ADD As Integer = 1
	'  删除行
	Public Const FORMULAR_ROW_DEL As Integer = 2
	'  增加列
	Public Const FORMULAR_COL_ADD As Integer = 3
	'  删除列
	Public Const FORMULAR_COL_DEL As Integer = 4
	'  删除表
	Public Const FORMULAR_TB_DEL As Integer = 5
	''' <summary>
	''' Codes 6 to 8 are operation kinds for ReCheckFormular, like ROW_ADD to TB_DEL. The positive
	''' values 1 to 5 also appear among the formula-type codes (1 to 3), so a value's meaning
	''' depends on which parameter it is passed to. The negative FORMULAR_ERR_* codes and
	''' FORMULAR_RIGHT (0) are the values stored in RelationInf.REFormulaState.
	''' </summary>
	Public Const FORMULAR_TB_GRADECHANGE_CHECKERR As Integer = 6
	Public Const FORMULAR_TB_GRADECHANGE_CHECKRIGHT As Integer = 7
	Public Const FORMULAR_TB_TABLELVCHANGE As Integer = 8
	
	'错误定义
	Public Const FORMULAR_ERR_DEFINE_TEXT As String = "公式格式错误！"
	Public Const FORMULAR_ERR_NOTB_TEXT As String = "公式中表名不存在！"
	Public Const FORMULAR_ERR_NOFD_TEXT As String = "公式中字段不存在！"
	Public Const FORMULAR_ERR_NOROW_TEXT As String = "公式中行不存在！"
	Public Const FORMULAR_ERR_TREE_TEXT As String = "本表与公式中的表不属于父子关系或者公式中的表不是明细表（有限行）！"
	Public Const FORMULAR_ERR_MUSTMXW_TEXT As String = "包含列运算的公式，只存在明细表！"
	Public Const FORMULAR_ERR_MUSTHZ_TEXT As String = "包含表名的公式，只存在汇总表！"
	
	''' <summary>
	''' TableInf.TBType values. Only a table of type INTTB_HZ may hold formulas that name another
	''' table, and the referenced table must either be of type INTTB_MXY or have the current table
	''' as its TBUIDUpLevel.
	''' </summary>
	Public Const INTTB_HZ As Integer = 0 '汇总表
	Public Const INTTB_MXY As Integer = 1 '有限行明细表
	Public Const INTTB_MXW As Integer = 2 '无限行明细表
	
	''' <summary>
	''' Appends one TemplateInf row built from the arguments. TemplateInf must already exist, which
	''' CreateDSFromXSD ensures. TEUID is the primary key, so adding a second row with the same id
	''' raises a constraint exception to the caller.
	''' </summary>
	Function AddTEData(TE_id As System.Guid, TE_name As String, TE_des As String, TE_ver As String, TE_usc As Integer)
		'add template head form name to template set
		
		Dim newrow As System.Data.DataRow
		
		'add templat head record
		newrow = m_dataSet.Tables("TemplateInf").NewRow()
		newrow("TEUID") = TE_id
		newrow("TEUName") = TE_name
		newrow("TEDescribe") = TE_des
		newrow("TEUserCount") = TE_usc
		newrow("TEVersion") = TE_ver
		newrow("TERowState") = 0
		
		'for operate use
		newrow("TEUID2") = TE_id
		' TEUID2 holds a second copy of the id in the same row, alongside the key column.
		m_dataSet.Tables("TemplateInf").Rows.Add(newrow)
		'release
		newrow = Nothing
	End Function
	
	'//********************************************************************
	'//   功能：判断模板名称是否存在，存在返回true,不存在返回false
	'//   参数：strEditTEUName      -要验证的模板名称
	'//   返回：True                -表示存在该模板
	'//         False               -表示不存在该模板
	'//********************************************************************
	Function IsTEUNameExist(strEditTEUName As String) As Boolean
		' Opens every template file in the save folder and compares its stored name. The first
		' match returns True without reading the remaining files.
		Dim strFile As String
		Dim tplFiles() As String
		Dim dsOpenFlag As New System.Data.DataSet
		
		Try
			' The folder comes from G_RegInfo.strTplSavePath. An IOException here or while opening
			' a file leaves the function at its default result, False.
			tplFiles = System.IO.Directory.GetFiles(G_RegInfo.strTplSavePath, "*.tpl")
			
			For Each strFile In tplFiles
				' A single scratch DataSet is reused for every file. Reset removes the previous
				' file's TemplateInf table so that the Tables.Add below does not fail with a
				' duplicate table name.
				dsOpenFlag.Clear()
				dsOpenFlag.Reset()
				' With a three-letter extension, Directory.GetFiles also matches longer extensions
				' that begin with "tpl". This test keeps only names that really end in ".tpl", and
				' the test is case-sensitive.
				If RTrim(strFile).EndsWith(".tpl") Then
					dsOpenFlag.Tables.Add("TemplateInf")
					' Only files for which OpenDB returns 0 are compared; any other file is
					' silently skipped.
					If (OpenDB(strFile, dsOpenFlag, OPEN_TABLE_TE) = 0) Then
						' The stored name is right-trimmed but the argument is not, and the
						' comparison is exact and case-sensitive. For example, a file whose name
						' is stored as "Plan  " matches "Plan" but does not match "plan".
						If (RTrim(CStr(dsOpenFlag.Tables("TemplateInf").Rows(0).Item("TEUName"))) = strEditTEUName) Then
							IsTEUNameExist = True
							Exit Function
						End If
					End If
				End If
			Next
			IsTEUNameExist = False
		Catch ex As System.IO.IOException
			Exit Function
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：判断表名称是否存在，存在返回true,不存在返回false
	'//   参数：strEditTBName       -要验证的表名称
	'//   返回：True                -表示存在该表
	'//         False               -表示不存在该表
	'//********************************************************************
	Function IsTBNameExist(strEditTBName As String) As Boolean
		Dim dvSearch As New System.Data.DataView(m_dataSet.Tables("TableInf"))
		' Single quotes are doubled so that a name such as O'Brien stays one RowFilter string
		' literal. The RowFilter match follows the DataSet's CaseSensitive setting, which is off
		' by default.
		dvSearch.RowFilter = "TBUName='" & Replace(strEditTBName, "'", "''") & "'"
		
		If (dvSearch.Count > 0) Then
			IsTBNameExist = True
		Else
			IsTBNameExist = False
		End If
	End Function
	
	'//********************************************************************
	'//   功能：判断字段名称是否存在，存在返回true,不存在返回false
	'//   参数：strTBUID            -字段所在的表Guid
	'//         strEditFDName       -要验证的字段名称
	'//   返回：True                -表示存在该字段
	'//         False               -表示不存在该字段
	'//********************************************************************
	Function IsFDNameExist(strTBUID As String, strEditFDName As String) As Boolean
		Dim dvSearch As New System.Data.DataView(m_dataSet.Tables("FieldInf"))
		' Field names need to be unique only within one table. strTBUID is inserted as is, so it
		' must be a GUID string in the form GetGuidString produces.
		dvSearch.RowFilter = "FDName='" & Replace(strEditFDName, "'", "''") & "' And TBUID='" & strTBUID & "'"
		
		If (dvSearch.Count > 0) Then
			IsFDNameExist = True
		Else
			IsFDNameExist = False
		End If
	End Function
	
	'//********************************************************************
	'//   功能：取出字段在公式中的显示格式（列字母）
	'//   参数：strFDUID            -公式中的字段Guid号
	'//   返回：公式显示格式
	'//********************************************************************
	Function GetFormulaShowFD(strFDUID As String) As String
		Dim rowsor As System.Data.DataRowView
		Dim iColIndex As Integer
		Dim rTemp As System.Data.DataRow
		Dim strparm As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
		
		Try
			GetFormulaShowFD = ""
			rTemp = m_dataSet.Tables("FieldInf").Rows.Find(strFDUID)
			If (Not rTemp Is Nothing) Then
				' FDDisplayNo is 1-based and the column letters are 0-based. For example, display
				' number 3 gives index 2, which is "C".
				iColIndex = CInteger(rTemp.Item("FDDisplayNo"), 0) - 1
				' Beyond Z the code uses two letters. Display number 28 gives index 27,
				' Fix(27/26)-1 = 0 gives "A" and 27 Mod 26 = 1 gives "B", so the result is "AB".
				' Display number 27 gives "AA", and the largest number that maps is 702, which
				' gives "ZZ".
				If (iColIndex > 25) Then
					GetFormulaShowFD = strparm.Chars(CInt(Fix(iColIndex / 26) - 1)) & strparm.Chars(iColIndex Mod 26)
				Else
					GetFormulaShowFD = strparm.Chars(iColIndex)
				End If
			End If
		Catch ex As System.Exception
			' A missing field yields "" through the Nothing check. An index outside the alphabet
			' (display number 0 or above 702) throws in Chars and also ends up as "".
			GetFormulaShowFD = ""
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：根据公式中的列字母取出字段的Guid号
	'//   参数：strTBUID            -公式中的表Guid号
	'//         strFDShow           -公式显示格式
	'//   返回：字段的Guid号
	'//********************************************************************
	Function GetFormulaFDUID(strTBUID As String, strFDShow As String) As String
		Dim rowsor As System.Data.DataRowView
		Dim strInfAphas As String
		Dim iCou As Integer
		Dim iFDDisplayNo As Integer
		
		Dim dvSearch As New System.Data.DataView(m_dataSet.Tables("FieldInf"))
		Dim strparm As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
		iFDDisplayNo = 0
		GetFormulaFDUID = ""
		
		' Reads the letters as a base-26 number with A=1, which is the inverse of
		' GetFormulaShowFD. For "AB", the first pass gives 0*26+1 = 1 and the second gives 1*26+2
		' = 28. A character outside A to Z contributes 0 after its multiply step.
		For iCou = 0 To strFDShow.Length - 1
			strInfAphas = UCase(strFDShow.Chars(iCou))
			iFDDisplayNo = iFDDisplayNo * 26 + strparm.IndexOf(strInfAphas) + 1
		Next
		
		' The formula's table and the computed display number together pick the field.
		dvSearch.RowFilter = "TBUID='" & strTBUID & "' And FDDisplayNo=" & CStr(iFDDisplayNo)
		' Exactly one match is required. When no field or several fields share the display number,
		' the result stays "", which ChangeFormulaToDB reports as FORMULAR_ERR_NOFD.
		If (dvSearch.Count = 1) Then
			GetFormulaFDUID = GetGuidString(dvSearch(0).Item("FDUID"))
		End If
		
	End Function
	
	'//********************************************************************
	'//   功能：对显示格式的公式进行检查是否正确
	'//   参数：strFormula          -要检测的公式
	'//   返回：True                -公式是对的
	'//         False               -公式错误
	'//********************************************************************
	Function CheckFormula(strFormula As String) As Boolean
		Dim varArguments As New System.Collections.ArrayList
		Dim varVariable As System.Collections.ArrayList
		Dim Params As New ExpressionParser.Expression.ExpressionParser()
		Dim iCou As Integer
		
		Try
			' An empty string is thrown here and so reported as False, while text that does not
			' start with "=" is a plain value and counts as valid.
			If (strFormula.Length < 1) Then
				Throw New System.Exception
			End If
			
			If Trim(strFormula).StartsWith("=") = False Then
				CheckFormula = True
				Exit Function
			End If
			
			CheckFormula = True
			
			' 检查其传参的正确性
			varVariable = Params.GetVariables(strFormula)
			' Every variable is bound to the value 1 in the order GetVariables returned them, so
			' only the shape of the formula is tested, not real cell data. For example,
			' "=[A1]+[B2]*2" evaluates to 3 and passes.
			If varVariable Is Nothing = False Then
				For iCou = 0 To varVariable.Count - 1
					' 形式参数列表
					varArguments.Add(1)
				Next
			End If
			
			' 检测公式是否能够计算
			If Params.Evaluate(strFormula, varArguments) Is Nothing Then
				' A parse or evaluation error either returns Nothing or throws. Both cases give
				' False.
				CheckFormula = False
			End If
			
		Catch expMain As System.Exception
			CheckFormula = False
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：对显示格式的公式进行检查是否正确，同时将显示格式改变为内部格式
	'//   参数：strFormula          -要检测的公式
	'//         strTBUID            -公式所在TBUID
	'//         intMetheds          -保留参数
	'//         intFormulaType      -返回公式的取数方式
	'//                              1：汇总；2：取跨表数；3：本表取数
	'//   返回：0                   -OK，成功
	'//        <0                   -公式错误
	'//********************************************************************
	Function ChangeFormulaToDB(ByRef strFormula As String, strTBUID As String, ByRef intMetheds As Integer, Optional ByRef intFormulaType As Integer = 1) As Integer
		
		Dim Params As ExpressionParser.Expression.ExpressionParser
		Dim varVariable As System.Collections.ArrayList
		
		Params = New ExpressionParser.Expression.ExpressionParser()
		
		Dim iCou As Integer
		' The error code starts at FORMULAR_ERR_DEFINE, so an unexpected exception (for example, a
		' reference too short to split) is reported as a format error.
		Dim intErr As Integer = FORMULAR_ERR_DEFINE
		Dim iExclPos As Integer
		Dim iRet As Integer
		Dim nowTBrow As System.Data.DataRow
		Dim resultrows() As System.Data.DataRow
		Dim tbto As System.Data.DataRow
		
		Dim dvSearch As New System.Data.DataView
		
		Dim strSearchTo As String
		Dim strFDName As String
		Dim strTemp As String
		Dim strSearchFrom As String
		Dim strROWUID As String
		Dim strSearch As String
		Dim chrTemp As String
		
		Try
			
			ChangeFormulaToDB = 0
			
			' Non-formula text ends through the Catch with intErr = FORMULAR_RIGHT, so the
			' function returns 0, the text is left untouched and intFormulaType keeps the caller's
			' value.
			If Left(RTrim(strFormula), 1) <> "=" Then
				intErr = FORMULAR_RIGHT
				Throw New System.Exception
			End If
			
			'    默认的公式含表汇总的方式
			intFormulaType = FORMULAR_OTHER_TB_GATHER
			
			' Each variable is the text found between square brackets, such as "B5" or "表2!B5".
			' The same text wrapped in brackets is searched for below and replaced in strFormula.
			varVariable = Params.GetVariables(strFormula)
			
			' The row for the formula's own table is needed for its TBType and TBUID. The
			' table-type checks below read it.
			nowTBrow = m_dataSet.Tables("TableInf").Rows.Find(strTBUID)
			
			'找到其所有的可能变量
			If varVariable Is Nothing = False Then
				For iCou = 0 To varVariable.Count - 1
					'将变量转换为数据库读取的格式
					strSearchFrom = CStr(varVariable(iCou))
					'找到
					iExclPos = strSearchFrom.IndexOf("!")
					' An exclamation mark at position 0 or later marks a table-qualified
					' reference. A leading "!" (position 0) is treated as no table.
					If iExclPos > 0 Then
						strSearch = Left(strSearchFrom, iExclPos)
						' Table names are looked up by TBUName, and only the first match is used.
						' A name with no match gives FORMULAR_ERR_NOTB.
						resultrows = m_dataSet.Tables("TableInf").Select("TBUName='" & Replace(strSearch, "'", "''") & "'")
						If resultrows.Length = 0 Then
							
							intErr = FORMULAR_ERR_NOTB
							Throw New System.Exception
							
						ElseIf resultrows.Length > 0 Then
							tbto = resultrows(0)
							
							' A reference that names a table, even the formula's own table, is
							' allowed only in a summary table (INTTB_HZ). Otherwise the result is
							' FORMULAR_ERR_MUSTHZ.
							If CInteger(nowTBrow.Item("TBType"), 0) <> INTTB_HZ Then
								intErr = FORMULAR_ERR_MUSTHZ
								Throw New System.Exception
							Else
								' The referenced table must be a limited-row detail table
								' (INTTB_MXY) or a direct child of the current table. Any other
								' table gives FORMULAR_ERR_TREE.
								If CInteger(tbto.Item("TBType"), 0) <> INTTB_MXY Then
									If GetGuidString(tbto.Item("TBUIDUpLevel")) <> GetGuidString(nowTBrow.Item("TBUID")) Then
										intErr = FORMULAR_ERR_TREE
										Throw New System.Exception
									End If
								End If
							End If
						End If
						' IndexOf is 0-based and Mid is 1-based, so iExclPos + 2 starts just after
						' the "!". For "表2!B5", the table part is "表2" and the rest is "B5".
						strTemp = Mid(strSearchFrom, iExclPos + 2)
					Else
						' An unqualified reference always points to the formula's own table.
						tbto = nowTBrow
						strTemp = strSearchFrom
					End If
					
					' 将列名和行号分开
					chrTemp = strTemp.Chars(1)
					' The column part is one letter when the second character is a digit and two
					' letters otherwise. For example, "B5" splits into "B" and "5", and "AB12"
					' splits into "AB" and "12".
					If IsNumeric(chrTemp) Then
						strFDName = Left(strTemp, 1)
						strTemp = Mid(strTemp, 2)
					Else
						strFDName = Left(strTemp, 2)
						strTemp = Mid(strTemp, 3)
					End If
					
					'将FD名称转换为FDUID
					strFDName = GetFormulaFDUID(GetGuidString(tbto.Item("TBUID")), strFDName)
					' Any reference into another table switches the type to FORMULAR_OTHER_TB_GET,
					' and a later whole-column reference cannot change it back.
					If GetGuidString(tbto.Item("TBUID")) <> GetGuidString(nowTBrow.Item("TBUID")) Then
						intFormulaType = FORMULAR_OTHER_TB_GET
					End If
					
					If strFDName = "" Then
						intErr = FORMULAR_ERR_NOFD
						Throw New System.Exception
					End If
					' The remainder after the letters must be numeric. Otherwise the error code
					' FORMULAR_ERR_DEFINE is returned.
					If Not IsNumeric(strTemp) Then
						intErr = FORMULAR_ERR_DEFINE
						Throw New System.Exception
					End If
					
					'将行数转换为UID
					If CInteger(strTemp, -1) = 0 Then
						' Row 0 means the whole column. The internal form is then "[fduid]" with
						' no row part, and the type becomes FORMULAR_MY_TB_GET unless another
						' table is already involved.
						strSearchTo = "[" & strFDName & "]"
						If intFormulaType <> FORMULAR_OTHER_TB_GET Then
							intFormulaType = FORMULAR_MY_TB_GET
						End If
					Else
						' Any other number is looked up as an RORowNo in the referenced table's
						' rows, giving "[fduid!rouid]". A number with no row gives
						' FORMULAR_ERR_NOROW.
						strROWUID = GetFormulaROWUID(GetGuidString(tbto.Item("TBUID")), CInteger(strTemp, 0))
						strSearchTo = "[" & strFDName & "!" & strROWUID & "]"
						If strROWUID = "" Then
							intErr = FORMULAR_ERR_NOROW : Throw New System.Exception
						End If
					End If
					
					'将strSearchFrom 转换为strSearchTo
					strSearchFrom = "[" & strSearchFrom & "]"
					' InStr uses a text (case-insensitive) comparison and finds only the first
					' occurrence, so each variable entry replaces one bracketed reference in the
					' formula.
					iRet = InStr(strFormula, strSearchFrom, CompareMethod.Text)
					' strFormula is ByRef and is rewritten one reference at a time. On a later
					' error, the caller's text is left partly converted, which is why
					' CheckFormular passes in a copy and keeps the result only when the return
					' value is 0.
					strFormula = Mid(strFormula, 1, iRet - 1) & strSearchTo & Mid(strFormula, iRet + Len(strSearchFrom))
				Next iCou
			End If
			ChangeFormulaToDB = 0
		Catch ex As System.Exception
			' The return value is the code of the first failing check. Callers store it directly
			' in REFormulaState.
			ChangeFormulaToDB = intErr
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：行到行Guid的转化
	'//   参数：strTBUID            - 行所在表的Guid
	'//         iRow                - 行的ROWNO
	'//   返回：本行所在的行的Guid号
	'//********************************************************************
	Function GetFormulaROWUID(strTBUID As String, iRow As Integer) As String
		Dim dvSearch As New System.Data.DataView(m_dataSet.Tables("RowInf"))
		Try
			GetFormulaROWUID = ""
			'  在RowInf找到strTBUID的行
			dvSearch.RowFilter = "TBUID='" & strTBUID & "' And RORowNo=" & CStr(iRow)
			If dvSearch.Count > 0 Then
				GetFormulaROWUID = GetGuidString(dvSearch(0).Item("ROUID"))
			End If
		Catch ex As System.Exception
			GetFormulaROWUID = ""
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：对内部格式的公式进行转换成显示格式，同时检查数据一致性
	'//   参数：strFormula          -要检测的公式
	'//         strTBUID            -公式所在表的UID
	'//   返回：0                   -OK，成功
	'//        <0                   -公式错误
	'//********************************************************************
	Function ChangeFormulaToShow(ByRef strFormula As String, strTBUID As String) As Integer
		
		Dim Params As ExpressionParser.Expression.ExpressionParser
		Dim varVariable As System.Collections.ArrayList
		
		Params = New ExpressionParser.Expression.ExpressionParser()
		
		Dim iCou As Integer
		Dim lenshow As Integer
		Dim iExclPos As Integer
		Dim iRet As Integer
		Dim rowTB As System.Data.DataRow
		Dim rowFD As System.Data.DataRow
		Dim rowROW As System.Data.DataRow
		Dim rowTB2 As System.Data.DataRow
		Dim strTemp As String
		Dim strFDUID As String
		Dim strVariable As String
		Dim strROWUID As String
		
		Try
			'    初始化赋值
			ChangeFormulaToShow = 0
			lenshow = -1
			
			' Like ChangeFormulaToDB, text that does not start with "=" is left alone and returns
			' 0.
			If Left(RTrim(strFormula), 1) <> "=" Then
				Exit Function
			End If
			
			varVariable = Params.GetVariables(strFormula)
			
			If varVariable Is Nothing = False Then
				For iCou = 0 To varVariable.Count - 1
					'将变量转换为显示的格式
					strVariable = CStr(varVariable(iCou))
					'找到
					iExclPos = strVariable.IndexOf("!")
					' The internal variable is "fduid" or "fduid!rouid". The part before "!" is
					' always a field GUID.
					If iExclPos > 0 Then
						strFDUID = Left(strVariable, iExclPos)
						strROWUID = Mid(strVariable, iExclPos + 2)
					Else
						strFDUID = strVariable
					End If
					
					'1. 查其strFDUID所在的表strTBUID是否跨表
					'2. 查其strFDUID 是否存在现在表TBUID
					rowFD = m_dataSet.Tables("FieldInf").Rows.Find(strFDUID)
					' A field that no longer exists, for example after a column was deleted, makes
					' the whole conversion return -1.
					If rowFD Is Nothing Then
						Throw New System.Exception
					End If
					' The comparison is between strings, so strTBUID must be in the same
					' lower-case, hyphenated form that GetGuidString gives.
					If GetGuidString(rowFD.Item("TBUID")) = strTBUID Then
						strTemp = "[" & GetFormulaShowFD(strFDUID)
					Else
						rowTB2 = m_dataSet.Tables("TableInf").Rows.Find(rowFD.Item("TBUID"))
						rowTB = m_dataSet.Tables("TableInf").Rows.Find(strTBUID)
						
						If rowTB2 Is Nothing OrElse rowTB Is Nothing Then
							Throw New System.Exception
						End If
						
						' This repeats the tree rule of ChangeFormulaToDB, with one extra
						' allowance: a sibling table under the same parent. A violation only sets
						' the result to -1, and the conversion still runs to the end.
						If CInteger(rowTB2.Item("TBType"), 0) <> INTTB_MXY Then
							If GetGuidString(rowTB2.Item("TBUIDUpLevel")) <> strTBUID Then
								If GetGuidString(rowTB2.Item("TBUIDUpLevel")) <> GetGuidString(rowTB.Item("TBUIDUpLevel")) Then
									ChangeFormulaToShow = -1
								End If
							End If
						End If
						
						' A cross-table reference is shown with the other table's trimmed name,
						' for example "[表2!B".
						strTemp = "[" & RTrim(CStr(rowTB2.Item("TBUName"))) & "!" & GetFormulaShowFD(strFDUID)
					End If
					
					If iExclPos > 0 Then
						rowROW = m_dataSet.Tables("RowInf").Rows.Find(strROWUID)
						If rowROW Is Nothing Then
							Throw New System.Exception
						End If
						strTemp = strTemp & RTrim(CString(rowROW.Item("RORowNo"), "")) & "]"
					Else
						' A reference with no row GUID is shown as row 0, which ChangeFormulaToDB
						' reads back as a whole-column reference.
						strTemp = strTemp & "0]"
					End If
					strVariable = "[" & strVariable & "]"
					
					' As in ChangeFormulaToDB, only the first case-insensitive match of the
					' bracketed internal text is replaced per variable.
					iRet = InStr(strFormula, strVariable, CompareMethod.Text)
					strFormula = Mid(strFormula, 1, iRet - 1) & strTemp & Mid(strFormula, iRet + Len(strVariable))
				Next iCou
			End If
		Catch ex As System.Exception
			' Any missing table, field or row ends here with -1, leaving strFormula partly
			' converted.
			ChangeFormulaToShow = -1
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：更新公式，检索字段\表\行的检索正确性，同时也作为公式的汇总的参数判断
	'//   参数：strTBUID            -所更新公式所在的表的UID
	'//         iType               -操作类型
	'//         bTableMXY           -更新表的明细表的行
	'//   返回：0                   -OK，成功
	'//         1                   -出错
	'//********************************************************************
	Function ReCheckFormular(strTBUID As String, iType As Integer, Optional bTableMXY As Boolean = False) As Integer
		
		Dim rowOne As System.Data.DataRow
		Dim rowsor As System.Data.DataRowView
		Dim strNext As String
		
		Dim dvSearch As New System.Data.DataView(m_dataSet.Tables("TableInf"))
		
		ReCheckFormular = 0
		
		Try
			
			' An unknown table id, like any exception from the checks below, makes the function
			' return 1.
			rowOne = m_dataSet.Tables("TableInf").Rows.Find(strTBUID)
			If rowOne Is Nothing Then
				Throw New System.Exception
			End If
			Select Case iType
				'    增加行
				Case FORMULAR_ROW_ADD
					' A change to a limited-row detail table can affect formulas in any table that
					' is not an unlimited-row detail table, so all such tables are rechecked.
					If CInteger(rowOne.Item("TBType"), 0) = INTTB_MXY Then
						dvSearch.RowFilter = "TBType<>" & CStr(INTTB_MXW)
						For Each rowsor In dvSearch
							CheckFormular(GetGuidString(rowsor.Item("TBUID")), FORMULAR_ERR_NOROW, True)
						Next rowsor
					Else
						' For other tables, only the table itself and its parent (when it has one)
						' are rechecked. Formulas with a NOROW error there get another chance to
						' resolve now that a row exists.
						If Not IsDBNull(rowOne.Item("TBUIDUpLevel")) Then
							strNext = GetGuidString(rowOne.Item("TBUIDUpLevel"))
							CheckFormular(strNext, FORMULAR_ERR_NOROW, True)
						End If
						' The same pass as above, for the table's own formulas that failed with a
						' missing row.
						CheckFormular(strTBUID, FORMULAR_ERR_NOROW, True)
					End If
					
					'    增加列
				Case FORMULAR_COL_ADD
					' Adding a column re-evaluates formulas that failed with FORMULAR_ERR_NOFD,
					' over the same set of tables as adding a row.
					If CInteger(rowOne.Item("TBType"), 0) = INTTB_MXY Then
						dvSearch.RowFilter = "TBType<>" & CStr(INTTB_MXW)
						For Each rowsor In dvSearch
							CheckFormular(GetGuidString(rowsor.Item("TBUID")), FORMULAR_ERR_NOFD, True)
						Next rowsor
					Else
						If Not IsDBNull(rowOne.Item("TBUIDUpLevel")) Then
							strNext = GetGuidString(rowOne.Item("TBUIDUpLevel"))
							CheckFormular(strNext, FORMULAR_ERR_NOFD, True)
						End If
						CheckFormular(strTBUID, FORMULAR_ERR_NOFD, True)
					End If
					
					'    删除行，删除列 => 检索正确性
				Case FORMULAR_ROW_DEL, FORMULAR_COL_DEL
					' After a delete, formulas in state 0 are re-verified with bDel True, so any
					' formula whose field or row is now gone is removed from RelationInf.
					If CInteger(rowOne.Item("TBType"), 0) = INTTB_MXY Then
						dvSearch.RowFilter = "TBType<>" & CStr(INTTB_MXW)
						For Each rowsor In dvSearch
							CheckFormular(GetGuidString(rowsor.Item("TBUID")), FORMULAR_RIGHT, True)
						Next rowsor
					Else
						If Not IsDBNull(rowOne.Item("TBUIDUpLevel")) Then
							strNext = GetGuidString(rowOne.Item("TBUIDUpLevel"))
							CheckFormular(strNext, FORMULAR_RIGHT, True)
						End If
						CheckFormular(strTBUID, FORMULAR_RIGHT, True)
					End If
					
					'    删除表
				Case FORMULAR_TB_DEL
					' bTableMXY widens the recheck to every table that is not of type INTTB_MXW.
					' Otherwise only strTBUID's own formulas are checked.
					If bTableMXY Then
						dvSearch.RowFilter = "TBType<>" & CStr(INTTB_MXW)
						For Each rowsor In dvSearch
							CheckFormular(GetGuidString(rowsor.Item("TBUID")), FORMULAR_RIGHT, True)
						Next rowsor
					Else
						CheckFormular(strTBUID, FORMULAR_RIGHT, True)
					End If
					
				' The table's valid formulas are checked without deleting: failures are rewritten
				' and receive an error state. The parent's tree errors are then retried.
				Case FORMULAR_TB_GRADECHANGE_CHECKERR
					CheckFormular(strTBUID, FORMULAR_RIGHT, False)
					
					' 校对树结构
					strNext = GetGuidString(rowOne.Item("TBUIDUpLevel"))
					CheckFormular(strNext, FORMULAR_ERR_TREE, True)
					
					'    名称和级次变更
				Case FORMULAR_TB_GRADECHANGE_CHECKRIGHT
					' Only the table's own valid formulas are re-verified, without deleting any.
					CheckFormular(strTBUID, FORMULAR_RIGHT, False)
					dvSearch.RowFilter = "TBUIDUpLevel='" & strTBUID & "'"
					
					'    表的层次变更
				Case FORMULAR_TB_TABLELVCHANGE
					
					' After a level change, the parent's valid formulas are re-verified first.
					' Then its MUSTHZ errors and the TREE and MUSTHZ errors of every table under
					' that parent are retried.
					strNext = GetGuidString(rowOne.Item("TBUIDUpLevel"))
					' check father
					CheckFormular(strNext, FORMULAR_RIGHT, False)
					CheckFormular(strNext, FORMULAR_ERR_MUSTHZ, True)
					
					' 所有的后继  check跨表
					dvSearch.RowFilter = "TBUIDUpLevel='" & strNext & "'"
					For Each rowsor In dvSearch
						CheckFormular(GetGuidString(rowsor.Item("TBUID")), FORMULAR_ERR_TREE, True)
						CheckFormular(GetGuidString(rowsor.Item("TBUID")), FORMULAR_ERR_MUSTHZ, True)
					Next rowsor
					
			End Select
			
		Catch ex As System.Exception
			' Any exception, including one raised inside CheckFormular, makes the function return
			' 1 with no detail.
			ReCheckFormular = 1
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：对内部格式的公式进行转化，并且重新存盘
	'//   参数：strTBUID            -公式所在TBUID
	'//         iType               -查询的过滤选项（公式状态）
	'//         bDel                -是否删除，默认是删除
	'//   返回：无
	'//********************************************************************
	Sub CheckFormular(strTBUID As String, iType As Integer, Optional bDel As Boolean = True)
		'将RelationInf中的strTBUID之后的都处理了
		Dim rowOne As System.Data.DataRow
		Dim iret As Integer
		Dim iCouT As Integer
		Dim newtb As Integer
		
		'    取出数据的所有后继
		Dim rows() As System.Data.DataRow
		' Only the given table's formulas that currently hold state iType are processed.
		rows = m_dataSet.Tables("RelationInf").Select("TBUID='" & strTBUID & "' And REFormulaState=" & CStr(iType))
		If rows Is Nothing Then
			Exit Sub
		End If
		Dim rowOneTemp As System.Data.DataRow
		
		Dim arrUID() As String
		Dim strTemp As String
		Dim strTemp2 As String
		
		iCouT = 0
		' Two modes. With FORMULAR_RIGHT, valid formulas are re-verified and failures are deleted
		' or marked. With an error code, failed formulas are retried.
		Select Case iType
			Case FORMULAR_RIGHT
				For Each rowOne In rows
					' Formulas stored in state 0 are in internal form. Empty formulas are skipped
					' in both branches.
					strTemp = RTrim(CString(rowOne.Item("REFormula"), ""))
					If strTemp <> "" Then
						' This evaluation only tests shape, with every variable bound to 1. A
						' formula that fails it is collected at once.
						If CheckFormula(strTemp) Then
							strTemp2 = strTemp
							' The conversion runs on a copy. A nonzero result means a field, row
							' or table reference no longer resolves or breaks the tree rule.
							iret = ChangeFormulaToShow(strTemp2, strTBUID)
							If iret <> 0 Then
								' Failing formulas are collected by REUID in this first pass and
								' dealt with in a second pass, which finds each row again by
								' primary key.
								ReDim Preserve arrUID(iCouT)
								arrUID(iCouT) = GetGuidString(rowOne.Item("REUID"))
								iCouT = iCouT + 1
								' When not deleting, the failed formula is kept in its converted
								' display form, so the user sees table names and letters rather
								' than GUIDs.
								If Not bDel Then
									rowOne.Item("REFormula") = strTemp2
								End If
							End If
						Else
							ReDim Preserve arrUID(iCouT)
							arrUID(iCouT) = GetGuidString(rowOne.Item("REUID"))
							iCouT = iCouT + 1
						End If
					End If
				Next rowOne
				
				' The arrUID array stays Nothing when no formula failed, and the second pass is
				' then skipped.
				If Not arrUID Is Nothing Then
					For iCouT = 0 To arrUID.Length - 1
						rowOneTemp = m_dataSet.Tables("RelationInf").Rows.Find(arrUID(iCouT))
						If rowOneTemp Is Nothing = False Then
							' bDel removes each failed formula. Otherwise the display text is run
							' back through ChangeFormulaToDB, and only the resulting code is
							' written to REFormulaState; the converted text itself is not stored.
							If bDel Then
								rowOneTemp.Delete()
							Else
								strTemp = RTrim(CString(rowOneTemp.Item("REFormula"), ""))
								rowOneTemp.Item("REFormulaState") = ChangeFormulaToDB(strTemp, strTBUID, newtb)
							End If
						End If
					Next iCouT
				End If
			' Formulas in these error states are stored in display form, and each one is retried
			' against the current structure.
			Case FORMULAR_ERR_NOROW, FORMULAR_ERR_NOFD, FORMULAR_ERR_TREE, FORMULAR_ERR_MUSTHZ
				For Each rowOne In rows
					strTemp = RTrim(CString(rowOne.Item("REFormula"), ""))
					If strTemp <> "" Then
						If CheckFormula(strTemp) Then
							strTemp2 = strTemp
							' newtb receives the formula type but is not saved.
							iret = ChangeFormulaToDB(strTemp2, strTBUID, newtb)
							' The internal text is stored only on success (0). On failure the
							' display text is kept, so that it can be retried again on a later
							' structural change.
							If iret = 0 Then
								rowOne.Item("REFormula") = strTemp2
							Else
								rowOne.Item("REFormula") = strTemp
							End If
							' The row's state becomes 0 on success or the new error code on
							' failure. This moves the formula to the set handled by the matching
							' CheckFormular branch on the next call.
							rowOne.Item("REFormulaState") = iret
						Else
							rowOne.Item("REFormula") = strTemp
							' A formula that cannot be evaluated at all is marked
							' FORMULAR_ERR_DEFINE. No later call retries it, because none passes
							' that state to this Sub.
							rowOne.Item("REFormulaState") = FORMULAR_ERR_DEFINE
						End If
					End If
				Next rowOne
		End Select
	End Sub
	
	'//********************************************************************
	'//   功能：公式错误的错误编号的转义
	'//   参数：iErr                -传入的错误编号
	'//   返回：错误编号对应的错误说明
	'//********************************************************************
	Function GetErrText(iErr As Integer) As String
		' Maps the codes stored in REFormulaState to their messages.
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
			' Codes with no case, including 0 and the positive values, give an empty string.
			Case Else
				GetErrText = ""
		End Select
	End Function
	
	'//********************************************************************
	'//   功能：取出行的最大行号
	'//   参数：strTBUID            -公式所在TBUID
	'//   返回：最大的行号
	'//********************************************************************
	Function GetMaxRENo(strTBUID As String) As Integer
		Dim dvSearch As New System.Data.DataView(m_dataSet.Tables("RowInf"))
		'  row 有序
		
		dvSearch.Sort = "RORowNo DESC"
		' Because of the descending sort set just above, the first row in the view holds the
		' table's largest RORowNo.
		dvSearch.RowFilter = "TBUID='" & strTBUID & "'"
		If dvSearch.Count > 0 Then
			' A table with no rows leaves the result at the Integer default of 0.
			GetMaxRENo = (CInteger(dvSearch(0).Item("RORowNo"), 0))
		End If
	End Function
	
	'//********************************************************************
	'//   功能：取出指定列的Guid号
	'//   参数：strTBUID            -列所在TBUID
	'//         iCol                -指定列的编号
	'//   返回：strFDUID            -得到的指定列的Guid号
	'//********************************************************************
	Function GetFDUID(strTBUID As String, iCol As Integer) As String
		Dim dvSearch As New System.Data.DataView(m_dataSet.Tables("FieldInf"))
		GetFDUID = ""
		' This is the numeric counterpart of GetFormulaFDUID. The first field with the given
		' display number wins, and a miss returns "".
		dvSearch.RowFilter = "TBUID='" & strTBUID & "' And FDDisplayNo=" & CStr(iCol)
		If dvSearch.Count > 0 Then
			GetFDUID = GetGuidString(dvSearch(0).Item("FDUID"))
		End If
		
	End Function
	
	'//********************************************************************
	'//   功能：将数据集中的所有表合并到主数据集中
	'//   参数：objDataSetAll       -主数据集
	'//         objDataSet          -需要合并的表所在的数据集
	'//********************************************************************
	Function ReNewDataset(ByRef objDataSetAll As System.Data.DataSet, objDataSet As System.Data.DataSet) As Integer
		
		Dim iCou As Integer
		Dim iTable As Integer
		Try
			' An empty source DataSet is thrown and caught immediately, so nothing is merged.
			If objDataSet.Tables.Count < 1 Then
				Throw New System.Exception
			End If
			
			' Constraints are switched off on the source DataSet, not on the target, which the
			' loop below writes to.
			objDataSet.EnforceConstraints = False
			
			For iTable = 0 To objDataSet.Tables.Count - 1
				For iCou = 0 To objDataSet.Tables(iTable).Rows.Count - 1
					' Rows go to the target table with the same name. When there is none,
					' Tables(name) gives Nothing and ReNewOneDataRow skips the row, because its
					' exception is swallowed there.
					ReNewOneDataRow(objDataSetAll.Tables(objDataSet.Tables(iTable).TableName), objDataSet.Tables(iTable).Rows(iCou))
				Next
			Next
		Catch ex As System.Exception
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：根据一个记录更新另外一张表中的数据
	'//   参数：objDataTable        -更新后的表
	'//         objDataRow          -需要更新的记录
	'//********************************************************************
	Function ReNewOneDataRow(ByRef objDataTable As System.Data.DataTable, objDataRow As System.Data.DataRow) As Integer
		Dim iCou As Integer
		Dim arrKeys() As System.Data.DataColumn
		Dim arrValues() As String
		Dim rowsTemp As System.Data.DataRow
		Dim newRow As System.Data.DataRow
		Dim rowFlag As Boolean
		
		Try
			
			If objDataTable Is Nothing OrElse objDataRow Is Nothing Then
				Throw New System.Exception
			End If
			
			' A Deleted row's current values cannot be read. RejectChanges restores the source row
			' to Unchanged so that its key can be read, which changes the caller's row state as a
			' side effect.
			If objDataRow.RowState = DataRowState.Deleted Then
				objDataRow.RejectChanges()
				rowFlag = True
			Else
				rowFlag = False
			End If
			
			'取出表的所有的主码和值
			arrKeys = objDataTable.PrimaryKey
			' A target table with no primary key gets no changes at all, not even for Added rows.
			If Not arrKeys Is Nothing Then
				If arrKeys.Length > 0 Then
					ReDim arrValues(arrKeys.Length - 1)
					For iCou = 0 To arrKeys.Length - 1
						' The key values are taken as strings and passed to Rows.Find as an object
						' array, in key-column order.
						arrValues(iCou) = objDataRow(arrKeys(iCou).ColumnName).ToString()
					Next
					
					'找到这个主码的记录
					If rowFlag Then
						' A restored deleted row removes the target row with the same key, if one
						' exists.
						rowsTemp = objDataTable.Rows.Find(CType(arrValues, Object()))
						If rowsTemp Is Nothing = False Then
							rowsTemp.Delete()
						End If
					Else
						Select Case objDataRow.RowState
							' Unchanged rows fall through every case and leave the target
							' untouched.
							Case DataRowState.Added
								'create the row
								newRow = objDataTable.NewRow()
								'copy all items
								For iCou = 0 To objDataTable.Columns.Count - 1
									' Columns are copied by position, so source and target must
									' have the same column order. A mismatch throws and the row is
									' silently skipped.
									newRow.Item(iCou) = objDataRow.Item(iCou)
								Next
								
								objDataTable.Rows.Add(newRow)
							Case DataRowState.Deleted
								
							Case DataRowState.Modified
								' A modified row overwrites every column of the target row with
								' the same key. A key with no target row is ignored.
								rowsTemp = objDataTable.Rows.Find(CType(arrValues, Object()))
								If rowsTemp Is Nothing = False Then
									For iCou = 0 To objDataTable.Columns.Count - 1
										rowsTemp.Item(iCou) = objDataRow.Item(iCou)
									Next
								End If
						End Select
					End If
				End If
			End If
		Catch ex As System.Exception
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：取出指定表的列数
	'//   参数：strTBUID            -指定的表
	'//   返回：FieldCount          -指定表的列数，出错时为0
	'//********************************************************************
	Function GetFldNumber(strTBUID As String) As Integer
		Try
			Dim dvSearch As New System.Data.DataView(m_dataSet.Tables("FieldInf"))
			' Counts every FieldInf row of the table, so the result equals the number of columns
			' the table has. It returns 0 on an error or an unknown table.
			dvSearch.RowFilter = "TBUID='" & strTBUID & "'"
			If dvSearch.Count > 0 Then
				GetFldNumber = dvSearch.Count
			Else
				GetFldNumber = 0
			End If
		Catch ex As System.Exception
			GetFldNumber = 0
		End Try
		
	End Function
	
	'//********************************************************************
	'//   功能：Guid的取出String值
	'//   参数：gGuid               -传入参数
	'//   返回：""                  - error
	'//         strGuid             -返回的值
	'//********************************************************************
	Function GetGuidString(gGuid As Object) As String
		Try
			' For a Guid, ToString gives the lower-case, hyphenated form that all the RowFilter
			' and comparison strings in this module depend on. DBNull gives "", and Nothing
			' throws, which is caught.
			GetGuidString = gGuid.ToString
		Catch ex As System.Exception
			' Callers treat "" as not found. For example, GetFormulaFDUID and GetFormulaROWUID
			' leave "" when there is no match, and ChangeFormulaToDB turns that into an error
			' code.
			GetGuidString = ""
		End Try
	End Function
	
	'//********************************************************************
	'//   功能：字符串转化为guid类型
	'//   参数：strGUID             -传入的字符串
	'//   返回：guid类型的值
	'//********************************************************************
	Function GetGUIDByStr(strGuid As String) As System.Guid
		' gUid starts as the value of New System.Guid and is returned unchanged when the text is
		' blank or cannot be parsed.
		Dim gUid As New System.Guid
		
		Try
			If RTrim(strGuid) <> "" Then
				gUid = New System.Guid(strGuid)
			End If
			GetGUIDByStr = gUid
		Catch ex As System.Exception
			GetGUIDByStr = gUid
		End Try
	End Function
	
	' 说明：该函数包含了模板表的打印分组结构定义
	Private Sub AddTablePrtGrpDefine(ByRef dsDataSet As System.Data.DataSet)
		
		Dim newrow As System.Data.DataRow
		Dim dtPrintGroup As System.Data.DataTable
		
		Try
			
			' PrintGroupInf
			' 为打印时使用，在用户定义打印时，使用分组定义具体定制的打印格式
			Try
				
				' The six default print-group rows are numbered 1 to 6 through PGIFDGpIdx and
				' receive fresh GUIDs on every rebuild. PGIType and PGIMemo are left null.
				dtPrintGroup = dsDataSet.Tables.Add("PrintGroupInf")
				dtPrintGroup.Columns.Add("PGIUID", GetType(System.Guid))
				dtPrintGroup.Columns.Add("PGIFDGroupName", GetType(String))
				dtPrintGroup.Columns.Add("PGIFDGpIdx", GetType(Short))
				' 0 - 预留， 1 - 定制， 2 - 一般只是预定义
				dtPrintGroup.Columns.Add("PGIType", GetType(Short))
				dtPrintGroup.Columns.Add("PGIMemo", GetType(String))
				' The PGIUID key column is set before any row is added, so a duplicate id would be
				' rejected.
				dtPrintGroup.PrimaryKey = New System.Data.DataColumn() {dtPrintGroup.Columns.Item("PGIUID")}
				dtPrintGroup = Nothing
				
				' 默认的打印分组记录
				newrow = dsDataSet.Tables("PrintGroupInf").NewRow()
				newrow.Item("PGIUID") = System.Guid.NewGuid
				newrow.Item("PGIFDGroupName") = "账面价值"
				newrow.Item("PGIFDGpIdx") = 1
				dsDataSet.Tables("PrintGroupInf").Rows.Add(newrow)
				
				newrow = dsDataSet.Tables("PrintGroupInf").NewRow()
				newrow.Item("PGIUID") = System.Guid.NewGuid
				newrow.Item("PGIFDGroupName") = "评估价值"
				newrow.Item("PGIFDGpIdx") = 2
				dsDataSet.Tables("PrintGroupInf").Rows.Add(newrow)
				
				newrow = dsDataSet.Tables("PrintGroupInf").NewRow()
				newrow.Item("PGIUID") = System.Guid.NewGuid
				newrow.Item("PGIFDGpIdx") = 3
				newrow.Item("PGIFDGroupName") = "调整后账面价值"
				dsDataSet.Tables("PrintGroupInf").Rows.Add(newrow)
				
				newrow = dsDataSet.Tables("PrintGroupInf").NewRow()
				newrow.Item("PGIUID") = System.Guid.NewGuid
				newrow.Item("PGIFDGroupName") = "增值额"
				newrow.Item("PGIFDGpIdx") = 4
				dsDataSet.Tables("PrintGroupInf").Rows.Add(newrow)
				
				newrow = dsDataSet.Tables("PrintGroupInf").NewRow()
				newrow.Item("PGIUID") = System.Guid.NewGuid
				newrow.Item("PGIFDGroupName") = "增值率"
				newrow.Item("PGIFDGpIdx") = 5
				dsDataSet.Tables("PrintGroupInf").Rows.Add(newrow)
				
				newrow = dsDataSet.Tables("PrintGroupInf").NewRow()
				newrow.Item("PGIUID") = System.Guid.NewGuid
				newrow.Item("PGIFDGroupName") = "账面已付金额"
				newrow.Item("PGIFDGpIdx") = 6
				dsDataSet.Tables("PrintGroupInf").Rows.Add(newrow)
				
			Catch expadd As System.Exception
				' A failure is only written to the debug output. The PrintGroupInf rows added
				' before the failure remain, and CreateDSFromXSD still completes.
				System.Diagnostics.Debug.Write("sub AddTablePrtGrpDefine add dttable Error -- " & expadd.Message & expadd.StackTrace)
				System.Diagnostics.Debug.Flush()
			End Try
			
		Finally
			newrow = Nothing
		End Try
	End Sub
	
	' 说明：该函数包含了创建用户数据集的相关信息，类似数据库的创建表的语法
	Private Sub AddBasSysTables(ByRef dsNewBasSysDataSet As System.Data.DataSet)
		Dim columnInf As System.Data.DataColumn
		Dim KeyConstraint As System.Data.ForeignKeyConstraint
		Dim dtTemplate As System.Data.DataTable
		Dim dtTable As System.Data.DataTable
		Dim dtField As System.Data.DataTable
		Dim dtRow As System.Data.DataTable
		Dim dtRelation As System.Data.DataTable
		
		'template define
		dtTemplate = dsNewBasSysDataSet.Tables.Add("TemplateInf")
		' TemplateInf holds the template header that AddTEData fills in and IsTEUNameExist reads
		' back from each file.
		dtTemplate.Columns.Add("TEUID", GetType(Guid))
		columnInf = dtTemplate.Columns.Add("TEUName", GetType(String))
		columnInf.MaxLength = 64
		columnInf = dtTemplate.Columns.Add("TEDescribe", GetType(String))
		columnInf.MaxLength = 255
		dtTemplate.Columns.Add("TEUserCount", GetType(Short))
		columnInf = dtTemplate.Columns.Add("TEVersion", GetType(String))
		columnInf.MaxLength = 32
		dtTemplate.Columns.Add("TERowState", GetType(Short))
		'read only, not need save
		dtTemplate.Columns.Add("TEUID2", GetType(Guid))
		' Each table gets a single-column GUID primary key (TEUID, TBUID, FDUID, ROUID, REUID).
		' The Rows.Find lookups elsewhere in this module depend on these keys.
		dtTemplate.PrimaryKey = New DataColumn() {dtTemplate.Columns.Item("TEUID")}
		dtTemplate = Nothing
		
		' table define
		dtTable = dsNewBasSysDataSet.Tables.Add("TableInf")
		' 标识id：定位用
		dtTable.Columns.Add("TBUID", GetType(Guid))
		' 表名称
		columnInf = dtTable.Columns.Add("TBUName", GetType(String))
		columnInf.MaxLength = 64
		' 表的描述
		columnInf = dtTable.Columns.Add("TBDescribe", GetType(String))
		columnInf.MaxLength = 255
		' 表的类型
		dtTable.Columns.Add("TBType", GetType(Short))
		' 表的级次
		dtTable.Columns.Add("TBLevel", GetType(Short))
		' 表的上级表
		dtTable.Columns.Add("TBUIDUpLevel", GetType(Guid))
		' 方法标识
		dtTable.Columns.Add("TBAnalysisMethods", GetType(Short))
		' 计算方式
		dtTable.Columns.Add("TBReckonMode", GetType(Short))
		' 表的行列数量固定
		dtTable.Columns.Add("TBRowState", GetType(Short))
		' 所生成的树的位置
		dtTable.Columns.Add("TBLevelPosition", GetType(Short))
		'1. 是否上报（0，不上报，1上报）
		dtTable.Columns.Add("TBForDeclare", GetType(Short))
		'2. 是否分析、调整（0，不，1是）
		dtTable.Columns.Add("TBAdjustType", GetType(Short))
		dtTable.Columns.Add("TBPreDefineWXHkm", GetType(Short))
		' TBUIDUpLevel is not covered by a constraint. The parent-child links that the formula
		' tree rules check are therefore kept only by this module's code.
		dtTable.PrimaryKey = New DataColumn() {dtTable.Columns("TBUID")}
		dtTable = Nothing
		
		' field define
		dtField = dsNewBasSysDataSet.Tables.Add("FieldInf")
		' 表标识：参照表定义
		dtField.Columns.Add("TBUID", GetType(Guid))
		'  字段的id标识
		dtField.Columns.Add("FDUID", GetType(System.Guid))
		' 字段的显示名称
		columnInf = dtField.Columns.Add("FDName", GetType(System.String))
		columnInf.MaxLength = 64
		' 字段的注释
		columnInf = dtField.Columns.Add("FDDescribe", GetType(System.String))
		columnInf.MaxLength = 255
		' 字段类型
		dtField.Columns.Add("FDType", GetType(Short))
		'  字段的显示位置
		dtField.Columns.Add("FDDisplayNo", GetType(Short))
		'  字段的显示长度,以像素为单位
		dtField.Columns.Add("FDDisplayWidth", GetType(Short))
		'  字段的小数位数
		dtField.Columns.Add("FDDigitsOfDecimal", GetType(Short))
		'  记录的状态标识
		dtField.Columns.Add("FDRowState", GetType(Short))
		'  字段的最大的文本长度
		dtField.Columns.Add("FDTextLength", GetType(Short))
		'  字段是否打印
		dtField.Columns.Add("FDPrintFlag", GetType(Short))
		'  字段是否含有分析数据
		dtField.Columns.Add("FDAnalysisUsed", GetType(Short))
		dtField.Columns.Add("FDForDeclare", GetType(Short))
		dtField.Columns.Add("FDForSubTotal", GetType(Short))
		columnInf = dtField.Columns.Add("FDPrintName", GetType(System.String))
		columnInf.MaxLength = 64
		dtField.Columns.Add("FDPrintGroupID", GetType(System.Guid))
		dtField.Columns.Add("FDRowAdd", GetType(Short))
		dtField.Columns.Add("FDDisplayWidthDefault", GetType(Short))
		dtField.Columns.Add("FDDisplayWidthPrint", GetType(Short))
		' FDDisplayNo is the number that the column letters encode. GetFormulaFDUID and GetFDUID
		' filter on it, so each value should be unique within a table.
		dtField.PrimaryKey = New DataColumn() {dtField.Columns("FDUID")}
		dtField = Nothing
		' row define
		dtRow = dsNewBasSysDataSet.Tables.Add("RowInf")
		' RORowNo is the row number used in display-form formulas. GetFormulaROWUID maps it to
		' ROUID, and GetMaxRENo reads its maximum.
		dtRow.Columns.Add("ROUID", GetType(System.Guid))
		' 模板表的标识
		dtRow.Columns.Add("TBUID", GetType(System.Guid))
		' 行号
		dtRow.Columns.Add("RORowNo", GetType(Integer))
		dtRow.Columns.Add("RORowState", GetType(Short))
		dtRow.Columns.Add("RORowEditable", GetType(Short))
		dtRow.PrimaryKey = New DataColumn() {dtRow.Columns.Item("ROUID")}
		dtRow = Nothing
		
		' relation define
		dtRelation = dsNewBasSysDataSet.Tables.Add("RelationInf")
		' 表相关的参照
		dtRelation.Columns.Add("TBUID", GetType(System.Guid))
		' 字段相关的参照
		dtRelation.Columns.Add("FDUID", GetType(System.Guid))
		' 公式的id标识
		dtRelation.Columns.Add("REUID", GetType(System.Guid))
		' 公式的文本描述
		columnInf = dtRelation.Columns.Add("REFormula", GetType(System.String))
		' A stored cell reference is "[" + 36 + "!" + 36 + "]", which is 75 characters. Past 255
		' clsAccessDB writes the column as TEXT, which holds any length.
		columnInf.MaxLength = Integer.MaxValue
		' 此记录的行的增减记录处理标识
		dtRelation.Columns.Add("RERowState", GetType(Short))
		' REFormulaState holds FORMULAR_RIGHT or one of the negative FORMULAR_ERR_* codes, and
		' CheckFormular selects rows by it.
		dtRelation.Columns.Add("REFormulaState", GetType(Short))
		' 行的uid
		dtRelation.Columns.Add("ROUID", GetType(System.Guid))
		' 计算空值的公式设计
		dtRelation.Columns.Add("RECalcNull", GetType(Short))
		' 公式的类型 0、分析，1普通
		dtRelation.Columns.Add("REFormulaType", GetType(Short))
		dtRelation.PrimaryKey = New DataColumn() {dtRelation.Columns("REUID")}
		dtRelation = Nothing
		
		' These foreign keys use the default cascade rules. Deleting a TableInf row also deletes
		' that table's FieldInf, RowInf and RelationInf rows, and deleting a field or row deletes
		' the formulas that point to it.
		KeyConstraint = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("TableInf").Columns("TBUID"), dsNewBasSysDataSet.Tables("FieldInf").Columns("TBUID"))
		dsNewBasSysDataSet.Tables("FieldInf").Constraints.Add(KeyConstraint)
		KeyConstraint = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("TableInf").Columns("TBUID"), dsNewBasSysDataSet.Tables("RowInf").Columns("TBUID"))
		dsNewBasSysDataSet.Tables("RowInf").Constraints.Add(KeyConstraint)
		KeyConstraint = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("TableInf").Columns("TBUID"), dsNewBasSysDataSet.Tables("RelationInf").Columns("TBUID"))
		dsNewBasSysDataSet.Tables("RelationInf").Constraints.Add(KeyConstraint)
		' A null FDUID or ROUID is allowed by a foreign key. This lets a RelationInf row refer to
		' a whole column without a row.
		KeyConstraint = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("FieldInf").Columns("FDUID"), dsNewBasSysDataSet.Tables("RelationInf").Columns("FDUID"))
		dsNewBasSysDataSet.Tables("RelationInf").Constraints.Add(KeyConstraint)
		' The last constraint ties RelationInf.ROUID to RowInf.ROUID. Because of this chain, the
		' table-level rows must be loaded before the rows that depend on them.
		KeyConstraint = New ForeignKeyConstraint(dsNewBasSysDataSet.Tables("RowInf").Columns("ROUID"), dsNewBasSysDataSet.Tables("RelationInf").Columns("ROUID"))
		dsNewBasSysDataSet.Tables("RelationInf").Constraints.Add(KeyConstraint)
		
		KeyConstraint = Nothing
		columnInf = Nothing
	End Sub
	
	' 模板定义中，初始化默认的汇总表和它们的字段
	Private Sub AddBasSysData(ByRef dsNewBasSysDataSet As System.Data.DataSet)
		Dim BasSysDataRow As System.Data.DataRow
		Dim uid1 As System.Guid
		' The two ids are created first because 表2 points to 表1 through TBUIDUpLevel, and both
		' tables' field rows refer back to them.
		uid1 = System.Guid.NewGuid
		Dim uid2 As System.Guid
		uid2 = System.Guid.NewGuid
		
		' 表1定义
		BasSysDataRow = dsNewBasSysDataSet.Tables("TableInf").NewRow
		' 表1 is a root summary table (TBType 0, TBUIDUpLevel left null). Formulas in it may
		' therefore refer to its child 表2, as in "[表2!B3]".
		BasSysDataRow("TBUID") = uid1
		BasSysDataRow("TBUName") = "表1"
		BasSysDataRow("TBDescribe") = "资产评估结果--汇总表"
		BasSysDataRow("TBType") = 0
		BasSysDataRow("TBLevel") = 0
		' 方法标识默认值
		BasSysDataRow("TBAnalysisMethods") = 3
		' 默认的汇总表的计算方式为0
		BasSysDataRow("TBReckonMode") = 0
		BasSysDataRow("TBRowState") = 0
		BasSysDataRow("TBLevelPosition") = 0
		' The table rows are added before any field row, as the FieldInf to TableInf foreign key
		' requires.
		dsNewBasSysDataSet.Tables("TableInf").Rows.Add(BasSysDataRow)
		
		' 表2定义
		BasSysDataRow = dsNewBasSysDataSet.Tables("TableInf").NewRow
		BasSysDataRow("TBUID") = uid2
		BasSysDataRow("TBUName") = "表2"
		BasSysDataRow("TBDescribe") = "资产评估结果--分类汇总表"
		BasSysDataRow("TBType") = 0
		BasSysDataRow("TBLevel") = 0
		' 表2 is also a summary table (TBType 0), placed under 表1 at level position 1.
		BasSysDataRow("TBUIDUpLevel") = uid1
		' 方法标识
		BasSysDataRow("TBAnalysisMethods") = 3
		' 默认的汇总表的计算方式为0
		BasSysDataRow("TBReckonMode") = 0
		BasSysDataRow("TBRowState") = 0
		BasSysDataRow("TBLevelPosition") = 1
		dsNewBasSysDataSet.Tables("TableInf").Rows.Add(BasSysDataRow)
		
		' Field define
		' 表1中的field
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		' 表1 receives six fields with display numbers 1 to 6, so its formula columns are A to F.
		' Column A is the text field and B to F are numeric with 2 decimal places.
		BasSysDataRow("TBUID") = uid1
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "项目"
		BasSysDataRow("FDDescribe") = "资产评估结果--汇总表Field1"
		BasSysDataRow("FDType") = DB_FDTYPE_STRING
		' Display numbers run from 1 with no gaps, so each field maps to exactly one column
		' letter.
		BasSysDataRow("FDDisplayNo") = 1
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 0
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 255
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "项目"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid1
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "账面价值"
		BasSysDataRow("FDDescribe") = "资产评估结果--汇总表Field2"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 2
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "账面价值"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid1
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "调整后账面值"
		BasSysDataRow("FDDescribe") = "资产评估结果--汇总表Field3"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 3
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "调整后账面值"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid1
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "评估价值"
		BasSysDataRow("FDDescribe") = "资产评估结果--汇总表Field4"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 4
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "评估价值"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid1
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "增值额"
		BasSysDataRow("FDDescribe") = "资产评估结果--汇总表Field5"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 5
		BasSysDataRow("FDDisplayWidth") = 100
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "增值额"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid1
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "增值率%"
		BasSysDataRow("FDDescribe") = "资产评估结果--汇总表Field6"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 6
		BasSysDataRow("FDDisplayWidth") = 100
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "增值率%"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		' 表2中的field
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		' 表2 receives seven fields, A to G, with the same pattern: a text column first, then
		' numeric columns.
		BasSysDataRow("TBUID") = uid2
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "科目名称"
		BasSysDataRow("FDDescribe") = "资产评估结果--分类汇总表Field1"
		BasSysDataRow("FDType") = DB_FDTYPE_STRING
		BasSysDataRow("FDDisplayNo") = 1
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 0
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 255
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "科目名称"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid2
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "账面价值"
		BasSysDataRow("FDDescribe") = "资产评估结果--分类汇总表Field2"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 2
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "账面价值"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid2
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "账面调整值"
		BasSysDataRow("FDDescribe") = "资产评估结果--分类汇总表Field3"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 3
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "账面调整值"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid2
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "调整后账面值"
		BasSysDataRow("FDDescribe") = "资产评估结果--分类汇总表Field4"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 4
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "调整后账面值"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid2
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "评估价值"
		BasSysDataRow("FDDescribe") = "资产评估结果--分类汇总表Field5"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 5
		BasSysDataRow("FDDisplayWidth") = 80
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "评估价值"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid2
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "增值额"
		BasSysDataRow("FDDescribe") = "资产评估结果--分类汇总表Field6"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		BasSysDataRow("FDDisplayNo") = 6
		BasSysDataRow("FDDisplayWidth") = 100
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "增值额"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		BasSysDataRow = dsNewBasSysDataSet.Tables("FieldInf").NewRow
		BasSysDataRow("TBUID") = uid2
		BasSysDataRow("FDUID") = System.Guid.NewGuid
		BasSysDataRow("FDName") = "增值率%"
		BasSysDataRow("FDDescribe") = "资产评估结果--分类汇总表Field7"
		BasSysDataRow("FDType") = DB_FDTYPE_DOUBLE
		' The highest display number here, 7, maps to column G.
		BasSysDataRow("FDDisplayNo") = 7
		BasSysDataRow("FDDisplayWidth") = 100
		BasSysDataRow("FDDigitsOfDecimal") = 2
		BasSysDataRow("FDRowState") = 0
		BasSysDataRow("FDTextLength") = 50
		BasSysDataRow("FDPrintFlag") = DEF_FDPRINTFLAG_PRINT
		BasSysDataRow("FDAnalysisUsed") = 0
		BasSysDataRow("FDPrintName") = "增值率%"
		dsNewBasSysDataSet.Tables("FieldInf").Rows.Add(BasSysDataRow)
		
		
		BasSysDataRow = Nothing
	End Sub
	
	'注册表信息
	Public Structure StructureRegInfo
		''' <summary>
		''' The application's settings record, kept in the single global G_RegInfo. Of its members,
		''' only strTplSavePath is read in this module: IsTEUNameExist uses it as the folder to
		''' scan.
		''' </summary>
		Dim strVersion As String
		Dim strWindowState As String
		Dim lngWindowLeft As Long
		Dim lngWindowTop As Long
		Dim lngWindowHeight As Long
		Dim lngWindowWidth As Long
		Dim strRecentFileList1 As String
		Dim strRecentFileList2 As String
		Dim strRecentFileList3 As String
		Dim strRecentFileList4 As String
		''' <summary>
		''' The folder that IsTEUNameExist searches for template files.
		''' </summary>
		Dim strTplSavePath As String
	End Structure
	
	Public blnIsNewTpl As Boolean
	'注册表值
	Public G_RegInfo As StructureRegInfo '全局变量
	''' <summary>
	''' The registry key path and the value-name strings that go with the StructureRegInfo settings.
	''' </summary>
	Public Const REGISTRY_ROOT_PATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\VELSANIA\TableRelation1.0"
	Public Const REGISTRY_ITEMNAME_VERSION As String = "Version"
	Public Const REGISTRY_ITEMNAME_WINDOWSHOWMODE As String = "WindowShowMode"
	Public Const REGISTRY_ITEMNAME_WINDOWLEFT As String = "WindowLeft"
	Public Const REGISTRY_ITEMNAME_WINDOWTOP As String = "WindowTop"
	Public Const REGISTRY_ITEMNAME_WINDOWHEIGHT As String = "WindowHeight"
	Public Const REGISTRY_ITEMNAME_WINDOWWIDTH As String = "WindowWidth"
	Public Const REGISTRY_ITEMNAME_RECFILE_LIST1 As String = "RecentlyUsedFileList1"
	Public Const REGISTRY_ITEMNAME_RECFILE_LIST2 As String = "RecentlyUsedFileList2"
	Public Const REGISTRY_ITEMNAME_RECFILE_LIST3 As String = "RecentlyUsedFileList3"
	Public Const REGISTRY_ITEMNAME_RECFILE_LIST4 As String = "RecentlyUsedFileList4"
	Public Const REGISTRY_ITEMNAME_TEMPLATEPATH As String = "TemplatePath"
End Module
