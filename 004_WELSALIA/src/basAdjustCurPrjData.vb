' Brings a project's cost-method database in line with the current design, using the change log in
' the `TMP_FormZCPGModified` table of `G_DataSet` against the tables `TableInf`, `FieldInf`,
' `RowInf` and `RelationInf`. `AdjustCosTbls` works in a fixed order: dropped tables, added
' tables, renamed tables, dropped or added fields, renamed fields, field type changes, and finally
' row and relation data. Each log entry is deleted from `G_DataSet` once it is handled, so later
' filters no longer see it. The private helpers build DataTables or ALTER TABLE text from
' `FieldInf` views, or edit cells of tables loaded into a DataSet. At the end the log table is
' dropped from the database file and `SetFileEncrypto` is called on the project file.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Module basAdjustCurPrjData
	
	' -----------------------------------------------------------------
	' 更新当前工程数据以与设计数据一致
	' 更新成本法表数据
	Public Sub AdjustCosTbls()
		Dim rowTempTemp As System.Data.DataRow
		Dim dvTableInf As System.Data.DataView
		Dim dvFieldInf As System.Data.DataView
		Dim dvTMPFMZCPGModi As System.Data.DataView
		Dim drvTemp As System.Data.DataRowView
		Dim sTablesName() As String
		Dim sTableNameTemp As String
		Dim guidTBUIDTemp As System.Guid
		Dim strSQLCmdExe As String
		Dim sNewTableName As String
		Dim dsTemp As System.Data.DataSet
		Dim rowsTemp1() As System.Data.DataRow
		Dim rowsTemp2() As System.Data.DataRow
		Dim sFieldName As String
		Dim sTableOldName As String
		Dim sTableNewName As String
		Dim sDBCahcheFile As String
		Dim arrAlterCosCmds As System.Collections.ArrayList
		' -----
		Dim colNeedRB As Microsoft.VisualBasic.Collection
		
		'(1)     得到需要更新的成本法数据库文件（根据工程缓冲文件中的文件名然后转换文件名）
		
		' *** 设定状态栏 ***
		G_MainForm.lblStatus2.Text = "开始更新成本法表数据..."
		G_MainForm.lblStatus2.Refresh()
		
		' These two views are shared by all the steps below, and each lookup resets their
		' `RowFilter`, so a filter set in one step does not carry into the next.
		dvTableInf = New System.Data.DataView(G_DataSet.Tables("TableInf"))
		dvFieldInf = New System.Data.DataView(G_DataSet.Tables("FieldInf"))
		
		' ALTER statements are collected here and run only after their loop finishes, so every log
		' entry of a group is read and deleted before the database is touched.
		arrAlterCosCmds = New System.Collections.ArrayList
		
		' As the steps below treat them, `TMPModObject` 1 is a table, 2 a field, 3 a relation, 4 a
		' field attribute and 5 a row, while `TMPModType` 1 is an add, 2 a change and 4 a delete.
		dvTMPFMZCPGModi = New System.Data.DataView(G_DataSet.Tables("TMP_FormZCPGModified"))
		dvTMPFMZCPGModi.AllowDelete = True
		dvTMPFMZCPGModi.AllowNew = False
		dvTMPFMZCPGModi.AllowEdit = False
		
		'记录成本法表名称变化情况
		'(1)是否有表删除和增加
		
		Dim lbTableID As Integer
		'(2)     打开成本法数据库
		'(3)     检查是否有表删除和增加
		'(a)    如有表删除：首先删除表中不需要的数据、然后删除表
		'(b)    如有表增加：创建需要添加的表、添加默认数据（添加成本法偶【初始设计成本法】）
		'(4)     更新需要变更的表名称
		'(5)     更新字段
		'(6)     更新行
		'(g)    如有表修改：则修改表
		'(7)     更新数据
		
		Dim lTablesCount As Integer
		Dim lCurPos As Integer
		
		Dim cDBCosSet As clsAccessDB
		
		' The database worked on is the file named by `GetDecryptoFileName` for the project file.
		' If that name is empty, the sub returns before any change, leaving the log rows in
		' `G_DataSet` untouched.
		sDBCahcheFile = GetDecryptoFileName((G_ProjectFileName))
		
		If sDBCahcheFile = "" Then
			Exit Sub
		End If
		
		cDBCosSet = New clsAccessDB
		cDBCosSet.DBName = sDBCahcheFile
		
		'删除这些表
		'(3-a)
		'先从数据库中删除成本法表
		' *** 获取数组的大小 ***
		dvTMPFMZCPGModi.RowFilter = "TMPModObject=1 AND TMPModType=4"
		' Table drops come first, and the names are copied into an array first. This lets the log
		' rows be deleted while walking the view before any `DropTable` call.
		If dvTMPFMZCPGModi.Count > 0 Then
			ReDim sTablesName(dvTMPFMZCPGModi.Count - 1)
			lTablesCount = dvTMPFMZCPGModi.Count
			For	Each drvTemp In dvTMPFMZCPGModi
				
				' `lbTableID` starts at 0 because it is a freshly declared Integer; it is reset to
				' 0 again before the drop loop reuses it.
				sTablesName(lbTableID) = Trim(CString(drvTemp.Row.Item("TMPModNewName"), ""))
				lbTableID = lbTableID + 1
				'删除与此表相关的字段、行和关系信息
				'先从TMP_FormZCPGModified表中删除相关信息
				guidTBUIDTemp = CType(drvTemp.Row.Item("TMPModUID"), System.Guid)
				
				' Field (2) and relation (3) entries logged under the dropped table's UID are
				' removed, so the field steps later do not emit ALTER statements for a table that
				' no longer exists.
				rowsTemp1 = G_DataSet.Tables("TMP_FormZCPGModified").Select("TMPTBUID='" & GetGuidString(guidTBUIDTemp) & "' AND TMPModObject=2")
				
				For	Each rowTempTemp In rowsTemp1
					rowTempTemp.Delete()
				Next 
				rowTempTemp = Nothing
				
				rowsTemp2 = G_DataSet.Tables("TMP_FormZCPGModified").Select("TMPTBUID='" & GetGuidString(guidTBUIDTemp) & "' AND TMPModObject=3")
				
				For	Each rowTempTemp In rowsTemp2
					rowTempTemp.Delete()
				Next 
				rowTempTemp = Nothing
				
				drvTemp.Row.Delete()
				rowsTemp1 = Nothing
				rowsTemp2 = Nothing
			Next 
			
			lbTableID = 0
			' The value returned by `DropTable` is compared but no branch acts on it, so a failed
			' drop does not stop the remaining steps. The same holds for the other `cDBCosSet`
			' calls below.
			For	Each sTableNameTemp In sTablesName
				'删除表
				If cDBCosSet.DropTable(sTableNameTemp) <> 0 Then
				End If
				G_MainForm.AddWithProgress(lTablesCount, lbTableID + 1, "")
				lbTableID = lbTableID + 1
			Next sTableNameTemp
			
			drvTemp = Nothing
			sTableNameTemp = ""
			guidTBUIDTemp = New Guid
			sTablesName = Nothing
		End If
		
		'(3-b)
		'向数据库中添加成本法表
		dvTMPFMZCPGModi.RowFilter = "TMPModObject=1 AND TMPModType=1"
		
		If dvTMPFMZCPGModi.Count > 0 Then
			lTablesCount = dvTMPFMZCPGModi.Count
			lCurPos = 0
			' Every new table is built into `dsTemp` first. After the loop a single `CreateTable`
			' call and a single `SetData` call create all of them and write their default data.
			dsTemp = New System.Data.DataSet
			
			For	Each drvTemp In dvTMPFMZCPGModi
				guidTBUIDTemp = CType(drvTemp.Row.Item("TMPModUID"), System.Guid)
				sNewTableName = Trim(CString(drvTemp.Row.Item("TMPModNewName"), ""))
				'检查工程缓冲文件中是否有此表的定义信息。如有则添加，不然不处理。未添加数据
				dvTableInf.RowFilter = "TBUID='" & GetGuidString(guidTBUIDTemp) & "'"
				' A new table is built only when exactly one `TableInf` row has its UID. Its log
				' rows are deleted either way.
				If dvTableInf.Count = 1 Then
					dvFieldInf.RowFilter = "TBUID='" & GetGuidString(guidTBUIDTemp) & "'"
					' Sorting on `FDDisplayNo` makes `CreateCosTable` add the field columns in
					' display order.
					dvFieldInf.Sort = "FDDisplayNo"
					
					CreateCosTable(sNewTableName, dvFieldInf, dsTemp)
					'添加成本法初始数据：初始设计
					If CInteger(dvTableInf.Item(0).Row.Item("TBType"), 0) < 2 Then
						AddCosTblConstData(sNewTableName, GetGuidString(guidTBUIDTemp), dvFieldInf, dsTemp)
					End If
				End If
				
				'删除临时表中与此表相关的信息
				rowsTemp1 = G_DataSet.Tables("TMP_FormZCPGModified").Select("TMPTBUID='" & GetGuidString(guidTBUIDTemp) & "' AND TMPModObject>1")
				For	Each rowTempTemp In rowsTemp1
					rowTempTemp.Delete()
				Next 
				rowTempTemp = Nothing
				
				drvTemp.Row.Delete()
				
				G_MainForm.AddWithProgress(lTablesCount, lCurPos + 1, "")
				lCurPos = lCurPos + 1
				rowsTemp1 = Nothing
			Next 
			
			'创建表
			If cDBCosSet.CreateTable(dsTemp) <> 0 Then
			End If
			'添加缺省数据
			If cDBCosSet.SetData(dsTemp) <> 0 Then
			End If
			
			drvTemp = Nothing
			sNewTableName = ""
			guidTBUIDTemp = New Guid
			dsTemp.Dispose()
			dsTemp = Nothing
		End If
		
		'(4)     更新需要变更的表名称
		dvTMPFMZCPGModi.RowFilter = "TMPModObject=1 AND TMPModType=2"
		' Renames are applied in log order (`TMPID`), so a table renamed A to B and then B to C is
		' renamed in that same sequence.
		dvTMPFMZCPGModi.Sort = "TMPID"
		
		If dvTMPFMZCPGModi.Count > 0 Then
			lTablesCount = dvTMPFMZCPGModi.Count
			lCurPos = 0
			For	Each drvTemp In dvTMPFMZCPGModi
				'更新表名称
				If Trim(CString(drvTemp.Row.Item("TMPModOldName"), "")).Equals(Trim(CString(drvTemp.Row.Item("TMPModNewName"), ""))) Then
				Else
					' The database is called only when the trimmed old and new names differ; the
					' log row is deleted in both cases.
					If cDBCosSet.ReNameTable(Trim(CString(drvTemp.Row.Item("TMPModOldName"), "")), Trim(CString(drvTemp.Row.Item("TMPModNewName"), ""))) <> 0 Then
					End If
				End If
				drvTemp.Row.Delete()
				G_MainForm.AddWithProgress(lTablesCount, lCurPos + 1, "")
				lCurPos = lCurPos + 1
			Next 
			
			drvTemp = Nothing
		End If
		
		'(5)     更新字段
		'(a)    如果是表的字段删除或增加，则生成相应的命令，然后处理数据库中相应的字段
		dvTMPFMZCPGModi.RowFilter = "TMPModObject=2 AND (TMPModType=4 OR TMPModType=1)"
		' Sorting `TMPModType` descending puts drops (4) before adds (1). A field dropped and
		' added again under the same name is therefore removed before its new column is added.
		dvTMPFMZCPGModi.Sort = "TMPModType DESC"
		
		If dvTMPFMZCPGModi.Count > 0 Then
			lTablesCount = dvTMPFMZCPGModi.Count
			lCurPos = 0
			For	Each drvTemp In dvTMPFMZCPGModi
				'得到该字段所属的表
				guidTBUIDTemp = CType(drvTemp.Row.Item("TMPTBUID"), System.Guid)
				sTableOldName = Trim(CString(drvTemp.Row.Item("TMPModOldName"), ""))
				dvTableInf.RowFilter = "TBUID='" & GetGuidString(guidTBUIDTemp) & "'"
				If dvTableInf.Count = 1 Then
					' Field steps address the table by its current `TBUName` in `TableInf`. This
					' is why the table renames above must already have been applied.
					sTableNewName = Trim(CString(dvTableInf.Item(0).Row.Item("TBUName"), ""))
					Select Case drvTemp.Row.Item("TMPModType")
						Case 4
							' For a field drop, `TMPModOldName` supplies the column name, because
							' the field's `FieldInf` row may no longer describe it.
							strSQLCmdExe = "ALTER TABLE [" & sTableNewName & "] DROP COLUMN [" & sTableOldName & "]"
						Case 1
							' Filtering on one `FDUID` makes `AlterTableAddCol` return a statement
							' for that single field, or an empty string if the field is not in
							' `FieldInf`.
							dvFieldInf.RowFilter = "FDUID='" & GetGuidString(CType(drvTemp.Row.Item("TMPModUID"), System.Guid)) & "'"
							strSQLCmdExe = AlterTableAddCol(sTableNewName, dvFieldInf)
					End Select
					
					If strSQLCmdExe <> "" Then
						arrAlterCosCmds.Add(strSQLCmdExe)
					End If
				End If
				
				'删除此临时数据
				drvTemp.Row.Delete()
				
				sTableOldName = ""
				sTableNewName = ""
				strSQLCmdExe = ""
				
				guidTBUIDTemp = New Guid
			Next 
			
			'执行
			lTablesCount = arrAlterCosCmds.Count
			' `ExecSQLCmd` results are compared with -1 but not acted on. `lCurPos` is not reset
			' here, so the progress position continues from the loop above.
			For	Each strSQLCmdExe In arrAlterCosCmds
				If cDBCosSet.ExecSQLCmd(strSQLCmdExe, "") <> -1 Then
				End If
				G_MainForm.AddWithProgress(lTablesCount, lCurPos + 1, "")
				lCurPos = lCurPos + 1
			Next strSQLCmdExe
			arrAlterCosCmds.Clear()
		End If
		
		'(b)    如果是字段名称修改，则处理数据库中相应的字段
		dvTMPFMZCPGModi.RowFilter = "TMPModObject=2 AND TMPModType=2"
		dvTMPFMZCPGModi.Sort = "TMPID"
		If dvTMPFMZCPGModi.Count > 0 Then
			lTablesCount = dvTMPFMZCPGModi.Count
			lCurPos = 0
			For	Each drvTemp In dvTMPFMZCPGModi
				'处理数据库中那个表中改变名称的那个字段
				If Trim(CString(drvTemp.Row.Item("TMPModOldName"), "")).Equals(Trim(CString(drvTemp.Row.Item("TMPModNewName"), ""))) Then
					'名称没有变化
				Else
					' Field renames also take the table name from `TableInf`. A log entry whose
					' table is missing or duplicated there is deleted without any rename.
					guidTBUIDTemp = CType(drvTemp.Row.Item("TMPTBUID"), System.Guid)
					dvTableInf.RowFilter = "TBUID='" & GetGuidString(guidTBUIDTemp) & "'"
					If dvTableInf.Count = 1 Then
						sTableNewName = Trim(CString(dvTableInf.Item(0).Row.Item("TBUName"), ""))
						If cDBCosSet.ReNameField(sTableNewName, Trim(CString(drvTemp.Row.Item("TMPModOldName"), "")), Trim(CString(drvTemp.Row.Item("TMPModNewName"), ""))) <> 0 Then
						End If
					End If
				End If
				
				drvTemp.Row.Delete()
				
				G_MainForm.AddWithProgress(lTablesCount, lCurPos + 1, "")
				lCurPos = lCurPos + 1
			Next 
			
			drvTemp = Nothing
			guidTBUIDTemp = New Guid
			sTableNewName = ""
		End If
		
		'(6)     更新字段属性修改
		dvTMPFMZCPGModi.RowFilter = "TMPModObject=4 AND TMPModType=2"
		dvTMPFMZCPGModi.Sort = "TMPID"
		If dvTMPFMZCPGModi.Count > 0 Then
			lTablesCount = dvTMPFMZCPGModi.Count
			lCurPos = 0
			arrAlterCosCmds.Clear()
			For	Each drvTemp In dvTMPFMZCPGModi
				guidTBUIDTemp = CType(drvTemp.Row.Item("TMPTBUID"), System.Guid)
				
				dvTableInf.RowFilter = "TBUID='" & GetGuidString(guidTBUIDTemp) & "'"
				If dvTableInf.Count = 1 Then
					sTableNewName = Trim(CString(dvTableInf.Item(0).Row.Item("TBUName"), ""))
					'从主要的字段列表中得到字段信息
					dvFieldInf.RowFilter = "FDUID='" & GetGuidString(CType(drvTemp.Row.Item("TMPModUID"), System.Guid)) & "'"
					
					' `AlterTableAlterCol` may write a default `FDTextLength` back into the
					' `FieldInf` row while building the statement.
					strSQLCmdExe = AlterTableAlterCol(sTableNewName, dvFieldInf)
					If strSQLCmdExe <> "" Then
						arrAlterCosCmds.Add(strSQLCmdExe)
					End If
				End If
				
				'删除此临时数据
				drvTemp.Row.Delete()
				
				sTableNewName = ""
				strSQLCmdExe = ""
				
				guidTBUIDTemp = New Guid
				
			Next 
			
			'执行
			lTablesCount = arrAlterCosCmds.Count
			For	Each strSQLCmdExe In arrAlterCosCmds
				
				If cDBCosSet.ExecSQLCmd(strSQLCmdExe, "") <> -1 Then
				End If
				G_MainForm.AddWithProgress(lTablesCount, lCurPos + 1, "")
				lCurPos = lCurPos + 1
			Next strSQLCmdExe
			arrAlterCosCmds.Clear()
		End If
		
		
		'(7)     更新数据
		'得到所有需要更新的表，并检查其关系是否可以更新
		'先删除所有的关系数据，再添加关系数据
		'如果关系中的公式是以=开头则表明是表达式，否则是常量数据
		dvTMPFMZCPGModi.RowFilter = "(TMPModObject=3 OR TMPModObject=5) AND TMPModType>0"
		' Only relation (3) and row (5) entries remain for data changes. Since `TMPModType>0`,
		' entries with type 0 are ignored.
		dvTMPFMZCPGModi.Sort = "TMPID"
		
		Dim dsNeedCalcedCosTables As System.Data.DataSet
		Dim arrCosTblsDone As System.Collections.ArrayList
		
		dsNeedCalcedCosTables = New System.Data.DataSet
		arrCosTblsDone = New System.Collections.ArrayList
		
		If dvTMPFMZCPGModi.Count > 0 Then
			lTablesCount = dvTMPFMZCPGModi.Count
			lCurPos = 0
			
			For	Each drvTemp In dvTMPFMZCPGModi
				' Several entries for one table add its name once, so each affected table is
				' loaded a single time.
				GetNeedCosTbl(CType(drvTemp.Row.Item("TMPTBUID"), System.Guid), arrCosTblsDone)
			Next 
			
			'得到所有需要更新关系的成本法表
			If arrCosTblsDone.Count > 0 Then
				' The affected tables are read from the database file into
				' `dsNeedCalcedCosTables`, and the data edits run only when this read returns 0.
				If GetTableDataNotZip(sDBCahcheFile, dsNeedCalcedCosTables, arrCosTblsDone) = 0 Then
					'更新所有与此表相关的行和关系
					AlterCosTblRE(dsNeedCalcedCosTables)
				End If
			End If
			
		End If
		
		' `SetData` runs even when no table was loaded. `AcceptChanges` is called only on a 0
		' return, so otherwise the changes stay pending in the DataSet.
		If cDBCosSet.SetData(dsNeedCalcedCosTables) = 0 Then
			dsNeedCalcedCosTables.AcceptChanges()
		Else
		End If
		
		dvTableInf.Dispose()
		dvTableInf = Nothing
		dvFieldInf.Dispose()
		dvFieldInf = Nothing
		
		arrAlterCosCmds.Clear()
		arrAlterCosCmds = Nothing
		arrCosTblsDone.Clear()
		arrCosTblsDone = Nothing
		
		dsNeedCalcedCosTables.Dispose()
		dsNeedCalcedCosTables = Nothing
		
		'删除临时表
		If cDBCosSet.DropTable("TMP_FormZCPGModified") <> 0 Then
		End If
		' Both calls take the project file name, and the cache file is reached only through
		' `GetDecryptoFileName` at the start.
		If SetFileEncrypto((G_ProjectFileName)) <> 0 Then
		End If
	End Sub
	''' <summary>
	''' Default text length, used both as a DataColumn `MaxLength` and as the `CHAR` size whenever a
	''' field's `FDTextLength` is 0.
	''' </summary>
	Private Const DEF_FDSTR_MAXLEN64 As Integer = 64
	
	''' <summary>
	''' Adds to `dsStorage` an empty DataTable named after the cost table. It has `COSRowID` and
	''' `COSRowNo` first, then one column per field of `dvFields` in view order, then four trailing
	''' `COS` columns. No rows are added.
	''' </summary>
	Private Sub CreateCosTable(ByVal strTableName As String, ByVal dvFields As System.Data.DataView, ByRef dsStorage As System.Data.DataSet)
		Dim colTemp As System.Data.DataColumn
		Dim drvTemp As System.Data.DataRowView
		Dim dtTemp As System.Data.DataTable
		dtTemp = dsStorage.Tables.Add(strTableName)
		
		'添加固定的列
		dtTemp.Columns.Add("COSRowID", GetType(System.Guid))
		dtTemp.Columns.Add("COSRowNo", GetType(Short))
 
		For	Each drvTemp In dvFields
 
			'检查行状态类型：是否标明删除
			If CInteger(drvTemp.Row.Item("FDRowState"), 0) = 4 Then
			Else
				' Only `FDType` 2 (Short), 5 (Double), 7 (Date) and 8 (String) produce a column;
				' any other type gets none. Fields with `FDRowState` 4 are skipped.
				Select Case CInteger(drvTemp.Item("FDType"), 0)
					Case 2
						colTemp = dtTemp.Columns.Add(Trim(CStr(drvTemp.Item("FDName"))), GetType(Short))
					Case 5
						colTemp = dtTemp.Columns.Add(Trim(CStr(drvTemp.Item("FDName"))), GetType(Double))
					Case 7
						colTemp = dtTemp.Columns.Add(Trim(CStr(drvTemp.Item("FDName"))), GetType(Date))
					Case 8
						colTemp = dtTemp.Columns.Add(Trim(CStr(drvTemp.Item("FDName"))), GetType(String))
						' For example, `FDTextLength` 0 gives `MaxLength` 64, and 20 gives 20.
						If CInteger(drvTemp.Row.Item("FDTextLength"), 0) = 0 Then
							colTemp.MaxLength = DEF_FDSTR_MAXLEN64
						Else
							colTemp.MaxLength = CInteger(drvTemp.Row.Item("FDTextLength"), 0)
						End If
				End Select
			End If
		Next 
		
		'添加固定列
		dtTemp.Columns.Add("COSSubTotal", GetType(Short))
		dtTemp.Columns.Add("COSDataSource", GetType(Short))
		colTemp = dtTemp.Columns.Add("COSDataDescribe", GetType(String))
		colTemp.MaxLength = 255 'Describe字段具有显示长度
		dtTemp.Columns.Add("COSRowState", GetType(Short))
		' `COSRowID` is the key. Rows created later in `AlterCosTableRO` get a fresh Guid there,
		' while other code finds rows by `COSRowNo`.
		dtTemp.PrimaryKey = New System.Data.DataColumn() {dtTemp.Columns.Item("COSRowID")}
		
		dtTemp = Nothing
		drvTemp = Nothing
		colTemp = Nothing
	End Sub
	
	' 为成本法表添加成本法偶
	Private Sub AddCosTblConstData(ByVal strTableName As String, ByVal strTableUID As String, ByVal dvFields As System.Data.DataView, ByRef dsStorage As System.Data.DataSet)
		' Fills a table just built by `CreateCosTable` from every `RelationInf` entry of the
		' table's fields. A constant formula goes to `AddConstREInfo`, and a formula starting with
		' "=" is passed to `GatherCaculate`.
		Dim colExpressResults As Microsoft.VisualBasic.Collection
		Dim rowTemp As System.Data.DataRow
		Dim rowFD As System.Data.DataRow
		Dim rowRO As System.Data.DataRow
		Dim rowTB As System.Data.DataRow
		Dim drvFD As System.Data.DataRowView
		Dim drvRelationInf As System.Data.DataRowView
		Dim rowsDestination() As System.Data.DataRow
		Dim dvRelationInf As System.Data.DataView
		dvRelationInf = New System.Data.DataView(G_DataSet.Tables("RelationInf"))
		For	Each drvFD In dvFields
			dvRelationInf.RowFilter = "TBUID='" & strTableUID & "' AND FDUID='" & GetGuidString(CType(drvFD.Row.Item("FDUID"), System.Guid)) & "'"
			For	Each drvRelationInf In dvRelationInf
 
				'根据公式类型进行添加
				If Mid(Trim(CStr(drvRelationInf.Row.Item("REFormula"))), 1, 1) <> "=" Then
					' These `Rows.Find` calls look up the table, field and row definitions by
					' their primary-key UIDs taken from the relation.
					rowTB = G_DataSet.Tables("TableInf").Rows.Find(drvRelationInf.Row.Item("TBUID"))
					rowFD = G_DataSet.Tables("FieldInf").Rows.Find(drvRelationInf.Row.Item("FDUID"))
					rowRO = G_DataSet.Tables("RowInf").Rows.Find(drvRelationInf.Row.Item("ROUID"))
					' Target rows are those whose `COSRowNo` equals the definition's `RORowNo`; a
					' missing `RORowNo` counts as 0.
					rowsDestination = dsStorage.Tables(strTableName).Select("COSRowNo=" & CStr(CInteger(rowRO.Item("RORowNo"), 0)))
					AddConstREInfo(rowTB, rowFD, rowRO, rowsDestination, drvRelationInf, dsStorage)
					rowTB = Nothing
					rowFD = Nothing
					rowRO = Nothing
					rowsDestination = Nothing
				Else
					' Each expression relation gets its own collection, so `GatherCaculate` is
					' called once per `REUID`. An empty formula has first character "" and so is
					' treated as a constant above.
					colExpressResults = New Microsoft.VisualBasic.Collection
					colExpressResults.Add(drvRelationInf.Row.Item("REUID"))
					GatherCaculate(colExpressResults, dsStorage, True, False)
				End If
			Next 
			drvRelationInf = Nothing
		Next 
		
		drvFD = Nothing
		dvRelationInf.Dispose()
		dvRelationInf = Nothing
	End Sub
	
	''' <summary>
	''' Builds a single DROP COLUMN statement listing every field in `dvFields`. It also deletes
	''' those fields' `RelationInf` rows and their `FieldInf` rows from `G_DataSet`.
	''' </summary>
	Private Function AlterTableDropCol(ByVal strTableName As String, ByVal dvFields As System.Data.DataView) As String
		Dim drvFD As System.Data.DataRowView
		Dim drvRE As System.Data.DataRowView
		Dim dvRE As System.Data.DataView
		Dim sFieldsNeedDel As String
		Dim strAdjustCmd As String
		
		strAdjustCmd = ""
		
		dvRE = New System.Data.DataView(G_DataSet.Tables("RelationInf"))
		
		sFieldsNeedDel = ""
		
		For	Each drvFD In dvFields
			'构造需要删除的字段列表
			sFieldsNeedDel = sFieldsNeedDel & "[" & Trim(CString(drvFD.Row.Item("FDName"), "")) & "],"
			'从关系表中删除所有相关的关系
			dvRE.RowFilter = "FDUID='" & GetGuidString(CType(drvFD.Row.Item("FDUID"), System.Guid)) & "'"
			' All relations of the field are deleted, in every table, since the filter is on
			' `FDUID` only.
			For	Each drvRE In dvRE
				drvRE.Row.Delete()
			Next 
			drvRE = Nothing
			'从主要的字段信息表中删除该字段信息
			drvFD.Row.Delete()
		Next 
		'构造删除字段的sql语句
		sFieldsNeedDel = VB.Left(sFieldsNeedDel, Len(sFieldsNeedDel) - 1)
		' For example, fields A and B give "ALTER TABLE [T] DROP COLUMN [A],[B]" once the trailing
		' comma has been cut off.
		strAdjustCmd = "ALTER TABLE [" & strTableName & "] DROP COLUMN " & sFieldsNeedDel
		
		drvFD = Nothing
		dvRE.Dispose()
		dvRE = Nothing
		
		AlterTableDropCol = strAdjustCmd
		
	End Function
	
	''' <summary>
	''' Returns "ALTER TABLE [t] ADD COLUMN [name] type", with the field pairs separated by commas,
	''' or an empty string when `dvFields` has no rows.
	''' </summary>
	Private Function AlterTableAddCol(ByVal strTableName As String, ByVal dvFields As System.Data.DataView) As String
		Dim drvFD As System.Data.DataRowView
		Dim sFDTypeConvert As String
		Dim sFieldsAdd As String
		Dim strAdjustCmd As String
		Dim iFDTextLength As Integer
		Dim iFDType As Integer
		
		strAdjustCmd = ""
		
		sFieldsAdd = ""
		For	Each drvFD In dvFields
			sFieldsAdd = sFieldsAdd & "[" & Trim(CString(drvFD.Row.Item("FDName"), "")) & "] "
			
			sFDTypeConvert = ""
			
			' `FDType` 2, 5 and 7 map to SMALLINT, FLOAT and DATETIME. Every other type becomes
			' CHAR, unlike `CreateCosTable`, which adds columns only for type 8.
			Select Case CInteger(drvFD.Row.Item("FDType"), 0)
				Case 2
					sFDTypeConvert = "SMALLINT"
				Case 5
					sFDTypeConvert = "FLOAT"
				Case 7
					sFDTypeConvert = "DATETIME"
				Case Else
					' For example, a text field with `FDTextLength` 0 becomes "[Name] CHAR(64)".
					If CInteger(drvFD.Row.Item("FDTextLength"), 0) = 0 Then
						iFDTextLength = DEF_FDSTR_MAXLEN64
					Else
						iFDTextLength = CInteger(drvFD.Row.Item("FDTextLength"), 0)
					End If
					
					sFDTypeConvert = "CHAR(" & CStr(iFDTextLength) & ")"
					
			End Select
			
			sFieldsAdd = sFieldsAdd & sFDTypeConvert & ","
			
		Next 
		' The check covers an empty view, which would otherwise leave nothing to trim and no
		' statement to return.
		If sFieldsAdd <> "" Then
			sFieldsAdd = VB.Left(sFieldsAdd, Len(sFieldsAdd) - 1)
			strAdjustCmd = "ALTER TABLE [" & strTableName & "] ADD COLUMN " & sFieldsAdd
		End If
		AlterTableAddCol = strAdjustCmd
		
	End Function
	
	'修改表字段操作（改变字段类型）
	Private Function AlterTableAlterCol(ByVal strTableName As String, ByVal dvFields As System.Data.DataView) As String
		' Same type mapping as `AlterTableAddCol`, but it yields ALTER COLUMN, which sets the
		' listed columns to their current `FieldInf` types.
		Dim iFDTextLength As Integer
		Dim iFDType As Integer
		Dim drvFD As System.Data.DataRowView
		Dim sFDTypeConvert As String
		Dim sFieldsAlterType As String
		Dim strAdjustCmd As String
		
		strAdjustCmd = ""
		
		'构造改变字段属性的sql语句
		'注：包括所有的字段
		
		sFieldsAlterType = ""
		For	Each drvFD In dvFields
			
			sFieldsAlterType = sFieldsAlterType & "[" & Trim(CString(drvFD.Row.Item("FDName"), "")) & "] "
			
			sFDTypeConvert = ""
			
			Select Case CInteger(drvFD.Row.Item("FDType"), 0)
				Case 2
					sFDTypeConvert = "SMALLINT"
				Case 5
					sFDTypeConvert = "FLOAT"
				Case 7
					sFDTypeConvert = "DATETIME"
				Case Else
					If CInteger(drvFD.Row.Item("FDTextLength"), 0) = 0 Then
						iFDTextLength = DEF_FDSTR_MAXLEN64
						' Here the default of 64 is also stored in the `FieldInf` row, so the
						' design data records the length that the database column receives.
						drvFD.Row.Item("FDTextLength") = DEF_FDSTR_MAXLEN64
					Else
						iFDTextLength = CInteger(drvFD.Row.Item("FDTextLength"), 0)
					End If
					sFDTypeConvert = "CHAR(" & CStr(iFDTextLength) & ")"
			End Select
			sFieldsAlterType = sFieldsAlterType & sFDTypeConvert & ","
			
		Next 
		
		If sFieldsAlterType <> "" Then
			sFieldsAlterType = VB.Left(sFieldsAlterType, Len(sFieldsAlterType) - 1)
			strAdjustCmd = "ALTER TABLE [" & strTableName & "] ALTER COLUMN " & sFieldsAlterType
		End If
		AlterTableAlterCol = strAdjustCmd
		
	End Function
	
	''' <summary>
	''' Adds the table's `TBUName` to the list unless an identical, case-sensitive name is already
	''' there. A UID not found in `TableInf` adds nothing.
	''' </summary>
	Private Sub GetNeedCosTbl(ByVal guidTBUID As System.Guid, ByRef arrCosTblNames As System.Collections.ArrayList)
		Dim bFinded As Boolean
		Dim sTBName As String
		Dim rowTB As System.Data.DataRow
		Dim sTBNameTemp As String
		bFinded = False
		
		rowTB = G_DataSet.Tables("TableInf").Rows.Find(guidTBUID)
		
		If rowTB Is Nothing Then
		Else
			sTBName = Trim(CString(rowTB.Item("TBUName"), ""))
			For	Each sTBNameTemp In arrCosTblNames
				If sTBNameTemp.Equals(sTBName) Then
					bFinded = True
					Exit For
				End If
			Next 
			If Not bFinded Then
				arrCosTblNames.Add(sTBName)
			End If
			rowTB = Nothing
		End If
		
	End Sub
	
	''' <summary>
	''' For each loaded table, applies its row entries and then its relation entries from the log.
	''' Relations find their target cell through `COSRowNo`, so rows must already carry their final
	''' numbers.
	''' </summary>
	Private Sub AlterCosTblRE(ByRef dsNeedCosTables As System.Data.DataSet)
		Dim rowsTemp() As System.Data.DataRow
		Dim rowTB As System.Data.DataRow
		Dim dvTemp2 As System.Data.DataView
		Dim dtTemp As System.Data.DataTable
		Dim lCurPos As Integer
		Dim lTablesCount As Integer
		Dim drvTempRO As System.Data.DataRowView
		Dim drvTempDR As System.Data.DataRowView
		
		dvTemp2 = New System.Data.DataView(G_DataSet.Tables.Item("TMP_FormZCPGModified"))
		
		lTablesCount = dsNeedCosTables.Tables.Count
		lCurPos = 0
		
		For	Each dtTemp In dsNeedCosTables.Tables
			rowsTemp = G_DataSet.Tables.Item("TableInf").Select("TBUName='" & Trim(dtTemp.TableName) & "'")
			' `UBound` equal to 0 means exactly one `TableInf` row has this name; with none or
			' several, the table is skipped.
			If UBound(rowsTemp) = 0 Then
				dvTemp2.RowFilter = "TMPTBUID='" & GetGuidString(CType(rowsTemp(0).Item("TBUID"), System.Guid)) & "' AND TMPModObject=5 AND TMPModType>0"
				' Descending type order runs deletes (4), then renumbers (2), then inserts (1).
				' Each row entry is deleted from the log after it is applied.
				dvTemp2.Sort = "TMPModType DESC,TMPModOldName"
				'如果定义表包含了对本表的行修改操作，则分析需要修改的情况
				For	Each drvTempRO In dvTemp2
					AlterCosTableRO(dsNeedCosTables, drvTempRO)
					drvTempRO.Row.Delete()
				Next 
				dvTemp2.RowFilter = "TMPTBUID='" & GetGuidString(CType(rowsTemp(0).Item("TBUID"), System.Guid)) & "' AND TMPModObject=3 AND TMPModType>0"
				' Relation entries are not deleted from the log here, unlike the row entries
				' above.
				dvTemp2.Sort = "TMPModType DESC"
				
				For	Each drvTempDR In dvTemp2
					EditCosTblRE(dsNeedCosTables, drvTempDR)
				Next 
				
			End If
			
			G_MainForm.AddWithProgress(lTablesCount, lCurPos + 1, "")
			lCurPos = lCurPos + 1
		Next 
		
	End Sub
	
	''' <summary>
	''' Applies one relation log entry to the loaded tables. A delete clears the cell, and an add or
	''' change writes constant formulas. Formulas starting with "=" are left alone here.
	''' </summary>
	Private Sub EditCosTblRE(ByRef dsEditCosTables As System.Data.DataSet, ByVal drvTmp As System.Data.DataRowView)
		Dim colExpressResults As New Microsoft.VisualBasic.Collection
		Dim rowTB As System.Data.DataRow
		Dim rowRO As System.Data.DataRow
		Dim rowFD As System.Data.DataRow
		Dim rowsDestination() As System.Data.DataRow
		Dim dvRE As System.Data.DataView
		
		' For a delete, the log row stores the field UID in `TMPModOldName` and the row UID in
		' `TMPModNewName`; both are used as `Find` keys.
		If CInteger(drvTmp.Row.Item("TMPModType"), 0) = 4 Then
			rowTB = G_DataSet.Tables("TableInf").Rows.Find(drvTmp.Row.Item("TMPTBUID"))
			rowFD = G_DataSet.Tables("FieldInf").Rows.Find(Trim(CStr(drvTmp.Row.Item("TMPModOldName"))))
			rowRO = G_DataSet.Tables("RowInf").Rows.Find(Trim(CStr(drvTmp.Row.Item("TMPModNewName"))))
			
			'首先更新首行对应的关系
			If (rowRO Is Nothing = False) AndAlso (rowTB Is Nothing = False) Then
				' The cell is cleared to `DBNull` only when exactly one data row has the
				' definition's `RORowNo` and the field still exists.
				rowsDestination = dsEditCosTables.Tables.Item(Trim(CString(rowTB.Item("TBUName"), ""))).Select("COSRowNo=" & CStr(CInteger(rowRO.Item("RORowNo"), 0)))
				If (UBound(rowsDestination) = 0) And (rowFD Is Nothing = False) Then
					rowsDestination(0).Item(Trim(CString(rowFD.Item("FDName"), ""))) = System.DBNull.Value
				End If
			End If
		Else
			' Adds and changes read the relation by its UID in `TMPModUID`; a missing or
			' duplicated relation is ignored.
			dvRE = New System.Data.DataView(G_DataSet.Tables.Item("RelationInf"))
			dvRE.RowFilter = "REUID='" & GetGuidString(CType(drvTmp.Row.Item("TMPModUID"), System.Guid)) & "'"
			
			If dvRE.Count = 1 Then
				rowTB = G_DataSet.Tables("TableInf").Rows.Find(dvRE.Item(0).Row.Item("TBUID"))
				rowFD = G_DataSet.Tables("FieldInf").Rows.Find(dvRE.Item(0).Row.Item("FDUID"))
				rowRO = G_DataSet.Tables("RowInf").Rows.Find(dvRE.Item(0).Row.Item("ROUID"))
				
				If (rowRO Is Nothing = False) AndAlso (rowTB Is Nothing = False) Then
					rowsDestination = dsEditCosTables.Tables.Item(Trim(CString(rowTB.Item("TBUName"), ""))).Select("COSRowNo=" & CStr(CInteger(rowRO.Item("RORowNo"), 0)))
					
					If Mid(Trim(CString(dvRE.Item(0).Row.Item("REFormula"), "")), 1, 1) <> "=" Then
 
						Select Case CInteger(drvTmp.Row.Item("TMPModType"), 0)
							Case 1
								AddConstREInfo(rowTB, rowFD, rowRO, rowsDestination, dvRE.Item(0), dsEditCosTables)
							Case 2
								' A change writes only when exactly one row matches. `FDType` 2
								' stores `CInteger` of the formula with default 0, and unlisted
								' types store the trimmed text.
								If UBound(rowsDestination) = 0 Then
									Select Case CInteger(rowFD.Item("FDType"), 0)
										Case 2
											rowsDestination(0).Item(Trim(CString(rowFD.Item("FDName"), ""))) = CInteger(dvRE.Item(0).Row.Item("REFormula"), 0)
										Case 5
											
											' If the formula text does not convert to Double, the
											' exception is swallowed and the cell keeps its old
											' value; dates (Case 7) behave the same.
											Try 
												rowsDestination(0).Item(Trim(CString(rowFD.Item("FDName"), ""))) = CDbl(dvRE.Item(0).Row.Item("REFormula"))
											Catch excInvalidCastException As System.InvalidCastException
											End Try
										Case 7
											Try 
												rowsDestination(0).Item(Trim(CString(rowFD.Item("FDName"), ""))) = CDate(dvRE.Item(0).Row.Item("REFormula"))
											Catch excInvalidCastException As System.InvalidCastException
											End Try
										Case Else
											rowsDestination(0).Item(Trim(CString(rowFD.Item("FDName"), ""))) = Trim(CString(dvRE.Item(0).Row.Item("REFormula"), ""))
									End Select
								End If
						End Select
					End If
				End If
			End If
			
			rowTB = Nothing
			rowFD = Nothing
			rowRO = Nothing
			rowsDestination = Nothing
		End If
		
	End Sub
	
	'添加或者删除表行；同时根据添加或者删除行数情况修改行号
	Private Sub AlterCosTableRO(ByRef dsEditCosTablesRO As System.Data.DataSet, ByRef drvTempRO As System.Data.DataRowView)
		' Inserts, renumbers or deletes one data row of a loaded cost table. `TMPModOldName` and
		' `TMPModNewName` hold row numbers as text, and nothing happens if the table's UID is not
		' in `TableInf`.
		Dim rowTB As System.Data.DataRow
		Dim rowTemp As System.Data.DataRow
		Dim rowsTemp() As System.Data.DataRow
		Dim dtTemp As System.Data.DataTable
		
		rowTB = G_DataSet.Tables("TableInf").Rows.Find(drvTempRO.Row.Item("TMPTBUID"))
		
		If rowTB Is Nothing Then
			
		Else
			dtTemp = dsEditCosTablesRO.Tables.Item(Trim(CString(rowTB.Item("TBUName"), "")))
			
			
			Select Case CInteger(drvTempRO.Row.Item("TMPModType"), 0)
				Case 1
					rowTemp = dtTemp.NewRow
					rowTemp.Item("COSRowID") = System.Guid.NewGuid
					' The new row has only its key and number set; all other columns stay null
					' until relation entries fill them.
					rowTemp.Item("COSRowNo") = CInteger(drvTempRO.Row.Item("TMPModOldName"), 0)
					dtTemp.Rows.Add(rowTemp)
					rowTemp = Nothing
				Case 2
					' Only Unchanged rows match. For example, with renumbers 3→4 and then 4→5, row
					' 3 becomes 4 and is Modified, so the lookup for old 4 finds only the original
					' row 4.
					rowsTemp = dtTemp.Select("COSRowNo=" & CStr(CInteger(drvTempRO.Row.Item("TMPModOldName"), 0)), "COSRowNo", System.Data.DataViewRowState.Unchanged)
					If UBound(rowsTemp) = 0 Then
						rowsTemp(0).Item("COSRowNo") = CInteger(drvTempRO.Row.Item("TMPModNewName"), 0)
					End If
					rowsTemp = Nothing
				Case 4
					' Deletes match a row in any state, but only when exactly one row has that
					' number.
					rowsTemp = dtTemp.Select("COSRowNo=" & CStr(CInteger(drvTempRO.Row.Item("TMPModOldName"), 0)))
					If UBound(rowsTemp) = 0 Then
						rowsTemp(0).Delete()
						
					End If
					rowsTemp = Nothing
			End Select
		End If
	End Sub
End Module
