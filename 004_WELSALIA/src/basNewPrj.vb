' Builds the in-memory DataSet of an evaluation project and fills it with its starting rows.
' CreatePrjFile drives the main path: it loads the definition tables from the project file,
' AddMorePrjTables turns each TableInf row and its FieldInf rows into a data table, AddData writes
' the constant relation values and the evaluation rows, AddSJ_MarPrjObjectTables and
' AddReceiptTable add the market and income tables, and NewDB receives the result. The order
' matters because each step reads tables, or adjusted field definitions, that an earlier step
' created. The other public routines add separate table groups (persons, market system, document
' templates, print groups) or rebuild the formula index tables held in G_Formular and
' G_ReFormular.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data

Module basNewPrj
	''' <summary>
	''' Length limits applied through DataColumn.MaxLength. Assigning a longer string to such a
	''' column throws an ArgumentException, so these values cap what each text field can hold.
	''' </summary>
	Const DEF_FDSTR_MAXLEN32 As Integer = 32
	Const DEF_FDSTR_MAXLEN64 As Integer = 64
	Const DEF_FDSTR_MAXLEN255 As Integer = 255
	Const DEF_FDSTR_MAXLEN1024 As Integer = 1024
	Const DEF_FDSTR_MAXLEN40 As Integer = 40
	
    '********************************************************************
    '函 数 名：AddBasicPrjTables
    '功能描述：增加最基本的工程项目结构
    '输入参数：
    '       dsNew - 传入Dataset参数
    '       strPrjNo - 项目编号
    '返 回 值：
    '修改记录：
    '********************************************************************
	Public Sub AddBasicPrjTables(ByRef dsNew As DataSet, ByVal strPrjNo As String)
		' Creates the project table and the asset-firm table, both keyed by PIUID. It inserts one
		' row into each, sharing a fresh GUID, and then adds TabCNHInf through AddCNH_new.
		' Tables.Add throws if dsNew already has a table with either name, so this runs once per
		' dataset.
		Dim cColumn As System.Data.DataColumn
		Dim rowNew As System.Data.DataRow
        Dim guidPIUID As Guid
		Dim tbAdd As DataTable
		
		'----------------------------------------------------
		'项目信息表
		tbAdd = dsNew.Tables.Add("INF_ProjectInf")
		With tbAdd
			' PIUID becomes the primary key at the end of this block. The row inserted below gets
			' a new GUID here, and the asset-firm row reuses it.
			.Columns.Add("PIUID", GetType(System.Guid))
			' With MaxLength 64, a strPrjNo longer than 64 characters makes the PISubjectNo
			' assignment in the insert step throw.
			cColumn = .Columns.Add("PISubjectNo", GetType(String))
			cColumn.MaxLength = DEF_FDSTR_MAXLEN64
			cColumn = .Columns.Add("PISubjectName", GetType(String))
			cColumn.MaxLength = DEF_FDSTR_MAXLEN64
			cColumn = .Columns.Add("PIAssetFirm", GetType(String))
			cColumn.MaxLength = DEF_FDSTR_MAXLEN255
			cColumn = .Columns.Add("PIClient", GetType(String))
			cColumn.MaxLength = DEF_FDSTR_MAXLEN255

            cColumn = .Columns.Add("PIFunctionary", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN32
            cColumn = .Columns.Add("PIEvaluater", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN32

            ' PIBenchmark stays DBNull in the inserted row. AddData later copies it into every
            ' INF_EvaluateInf row as the fill date.
            .Columns.Add("PIBenchmark", GetType(Date))
            .Columns.Add("PIEvaluateMode", GetType(Short))

            '2005.02.19.增加项目锁定标识，用来标识项目是否处于锁定状态。
            .Columns.Add("PISubjectLock", GetType(Short)) '数据库默认为0

            '密码字段
            cColumn = .Columns.Add("PIPassword", GetType(String))
            ' This limit of 8 characters is written as a literal instead of using one of the
            ' module constants.
            cColumn.MaxLength = 8
            cColumn = .Columns.Add("PIInstitution", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("PIJuridicalPerson", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64

            cColumn = .Columns.Add("PICoin", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN32
            cColumn = .Columns.Add("PIWCoin", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN32

            ' The key makes a second row with the same PIUID raise a ConstraintException, and it
            ' lets Rows.Find look rows up by PIUID.
            .PrimaryKey = New DataColumn() {.Columns("PIUID")}
        End With
        tbAdd = Nothing
        '----------------------------------------------------
        '资产机构信息表
        tbAdd = dsNew.Tables.Add("INF_AssetFirmInf")
        With tbAdd
            ' PIUID is also this table's primary key, so it holds at most one row per project
            ' GUID. No constraint to INF_ProjectInf is declared; the two tables are linked only by
            ' the shared value.
            .Columns.Add("PIUID", GetType(System.Guid))

            cColumn = .Columns.Add("AFName", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFAddress", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFArtificialPerson", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("AFPhone", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("AFFunctionary", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("AFFirmKind", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN32
            cColumn = .Columns.Add("AFGuildKind", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN32
            cColumn = .Columns.Add("AFUpLevel", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFContractPerson", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("AFWorkScope", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFGuildBrief", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFStatusBrief", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFSpecial", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFMainProblem", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFEvaluatePurpose", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFEvaluateScope", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFRemark", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("AFZczb", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255

            '委托方信息
            cColumn = .Columns.Add("WTName", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            ' The WT columns repeat the AF column set with the same lengths, so the client's
            ' details sit in the same single row as the asset firm's.
            cColumn = .Columns.Add("WTAddress", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTArtificialPerson", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("WTPhone", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("WTFunctionary", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("WTFirmKind", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN32
            cColumn = .Columns.Add("WTGuildKind", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN32
            cColumn = .Columns.Add("WTUpLevel", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTContractPerson", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            cColumn = .Columns.Add("WTWorkScope", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTGuildBrief", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTStatusBrief", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTSpecial", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTMainProblem", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTEvaluatePurpose", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTEvaluateScope", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTRemark", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255
            cColumn = .Columns.Add("WTZczb", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN255

            .PrimaryKey = New DataColumn() {.Columns("PIUID")}
        End With
        tbAdd = Nothing

        '向两基本表插入记录
        rowNew = dsNew.Tables("INF_ProjectInf").NewRow()
        ' One GUID serves both rows, so the asset-firm row can be found with the project's PIUID.
        guidPIUID = System.Guid.NewGuid()
        rowNew("PIUID") = guidPIUID
        ' Only the key and the project number are filled. Every other column of both rows starts
        ' as DBNull.
        rowNew("PISubjectNo") = strPrjNo
        dsNew.Tables("INF_ProjectInf").Rows.Add(rowNew)
        rowNew = Nothing

        rowNew = dsNew.Tables("INF_AssetFirmInf").NewRow()
        rowNew("PIUID") = guidPIUID
        dsNew.Tables("INF_AssetFirmInf").Rows.Add(rowNew)
        rowNew = Nothing

		' AddCNH_new adds TabCNHInf with its single version-0 row, which completes the basic set.
		AddCNH_new(dsNew)

	End Sub

    '********************************************************************
    '函 数 名：AddMorePrjTables
    '功能描述：增加其它扩展的工程表（主要是各表结构的管理表和数据表）
    '输入参数：
    '         dsPrj - 传入Dataset参数
    '返 回 值：
    '修改记录：
    '********************************************************************
    Public Sub AddMorePrjTables(ByRef dsPrj As DataSet)
        ' Builds one data table per TableInf row from its FieldInf rows. It then adds the fixed
        ' evaluation, group, attachment and document tables, declares the foreign keys among the
        ' definition tables, and finally adds BK_of_ADJUST. TableInf, FieldInf, RowInf and
        ' RelationInf must already be in dsPrj. Each trimmed TBUName must be distinct, because
        ' Tables.Add throws DuplicateNameException on a repeated name.
        Dim tbAdd As System.Data.DataTable
        Dim tbDataNew As System.Data.DataTable
        Dim cColumn As System.Data.DataColumn
        Dim rowFind As System.Data.DataRow
        Dim rowvTable As DataRowView
        Dim vTable As DataView
        Dim ForeignKeyConstraint As System.Data.ForeignKeyConstraint
        Dim nMaxLen As Integer
        Dim guidTBUID As System.Guid

        For Each rowFind In dsPrj.Tables("TableInf").Rows
            ' The data table is named after TBUName. AddData and AddConstREInfo later find it by
            ' TBUName again.
            tbDataNew = dsPrj.Tables.Add(Trim(rowFind.Item("TBUName")))

            '表数据记录资料的主关键字
            tbDataNew.Columns.Add("COSRowID", GetType(System.Guid))
            ' COSRowID is the row key. COSRowNo is the row position that AddData and
            ' AddConstREInfo compare with RowInf.RORowNo.
            tbDataNew.Columns.Add("COSRowNo", GetType(Integer))    '行序号


            '获取表信息
            guidTBUID = CType(rowFind.Item("TBUID"), System.Guid)

            '获取字段信息 
            vTable = New DataView(dsPrj.Tables("FieldInf"))
            ' Restricts FieldInf to this table's fields by comparing TBUID with the GUID's string
            ' form. Sorting on FDDisplayNo makes the columns appear in display order.
            vTable.RowFilter = "TBUID='" & guidTBUID.ToString & "'"
            vTable.Sort = "FDDisplayNo"
            For Each rowvTable In vTable

                ' FDType picks the column type: 2 Integer, 5 Double, 7 Date, 8 String. A field
                ' with any other code gets no column in the data table.
                Select Case CInteger(rowvTable.Item("FDType"), 0)
                    Case 2 'Integer
                        cColumn = tbDataNew.Columns.Add(Trim(rowvTable.Item("FDName")), GetType(Integer))


                    Case 5 'Double
                        cColumn = tbDataNew.Columns.Add(Trim(rowvTable.Item("FDName")), GetType(Double))

                    Case 7 'Date
                        cColumn = tbDataNew.Columns.Add(Trim(rowvTable.Item("FDName")), GetType(Date))

                    Case 8 'String
                        cColumn = tbDataNew.Columns.Add(Trim(rowvTable.Item("FDName")), GetType(String))
                        ' A zero FDTextLength is replaced by 64 in the FieldInf row as well as in
                        ' the column, so MaxLength and the stored definition agree. For example, a
                        ' string field defined with length 0 ends up with MaxLength 64 and
                        ' FDTextLength 64.
                        If CInteger(rowvTable.Row.Item("FDTextLength"), 0) = 0 Then
                            nMaxLen = DEF_FDSTR_MAXLEN64
                            rowvTable.Row.Item("FDTextLength") = DEF_FDSTR_MAXLEN64
                        Else
                            nMaxLen = CInteger(rowvTable.Row.Item("FDTextLength"), 0)
                        End If
                        cColumn.MaxLength = nMaxLen
                End Select

            Next

            ' The bookkeeping columns are appended after the loop, so they follow every defined
            ' field in column order.
            tbDataNew.Columns.Add("COSSubTotal", GetType(Short))
            tbDataNew.Columns.Add("COSDataSource", GetType(Short))
            cColumn = tbDataNew.Columns.Add("COSDataDescribe", GetType(String))
            cColumn.MaxLength = DEF_FDSTR_MAXLEN64
            tbDataNew.Columns.Add("COSRowState", GetType(Short))     'Not CseAdd 0 Cse Add Not modified 1 Cse Modifed 2 Cse modifing 4 ,其中4=1+2+0

            ' Keying on COSRowID lets Rows.Find reach data rows. A duplicate COSRowID raises a
            ' ConstraintException.
            tbDataNew.PrimaryKey = New DataColumn() {tbDataNew.Columns("COSRowID")}
            tbDataNew = Nothing

        Next

        '----------------------------------------------------
        '填表人及日期表信息
        tbAdd = dsPrj.Tables.Add("INF_EvaluateInf")

        ' Keyed by TBUID, so this table holds at most one filler row per definition table. AddData
        ' adds one row for each TableInf row.
        tbAdd.Columns.Add("TBUID", GetType(System.Guid))

        cColumn = tbAdd.Columns.Add("EITableFiller", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255

        cColumn = tbAdd.Columns.Add("EIEvaluater", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255

        tbAdd.Columns.Add("EITableFillDate", GetType(Date))

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("TBUID")}
        tbAdd = Nothing
        '----------------------------------------------------
        '分组信息表
        tbAdd = dsPrj.Tables.Add("INF_GroupInf")

        ' GIIndex is an Integer primary key that callers must supply. It is not auto-incremented.
        tbAdd.Columns.Add("GIIndex", GetType(Integer))
        tbAdd.Columns.Add("PIUID", GetType(System.Guid))

        '249的结构改为表数据记录的主关键字

        tbAdd.Columns.Add("COSRowID", GetType(System.Guid))

        tbAdd.Columns.Add("GIProportion", GetType(Double))
        tbAdd.Columns.Add("GIOverlap", GetType(Double))
        tbAdd.Columns.Add("GILinkageFlag", GetType(Boolean))
        tbAdd.Columns.Add("GIEvaluateType", GetType(Short))
        cColumn = tbAdd.Columns.Add("GIContext", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("GIIndex")}
        tbAdd = Nothing

        '增加附件定义表
        tbAdd = dsPrj.Tables.Add("ATT_AttachManager")

        ' ATTRowNo is an Int32 key supplied by the caller. Unlike the MAR link tables, it is not
        ' auto-incremented.
        tbAdd.Columns.Add("ATTRowNo", GetType(Int32))
        tbAdd.Columns.Add("ATTName", GetType(String))
        tbAdd.Columns.Add("ATTKind", GetType(Int32))
        tbAdd.Columns.Add("ATTDate", GetType(Date))
        tbAdd.Columns.Add("ATTDescribe", GetType(String))
        tbAdd.Columns.Add("ATTRowState", GetType(Short))

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("ATTRowNo")}
        tbAdd = Nothing

        '增加模板管理表
        tbAdd = dsPrj.Tables.Add("DOC_DocManager")

        ' DOCRowID is the GUID key. DOC_TEMRowNo is a plain GUID column with no constraint
        ' declared here.
        tbAdd.Columns.Add("DOCRowID", GetType(System.Guid))
        tbAdd.Columns.Add("DOC_TEMRowNo", GetType(System.Guid))

        cColumn = tbAdd.Columns.Add("DOCName", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255

        tbAdd.Columns.Add("DOCKind", GetType(Int32))
        tbAdd.Columns.Add("DOCDate", GetType(Date))
        tbAdd.Columns.Add("DOCDescribe", GetType(String))
        tbAdd.Columns.Add("DOCRowState", GetType(Int32))

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("DOCRowID")}
        tbAdd = Nothing


        ' TableInf.TBUID becomes the parent of the TBUID column in FieldInf, RelationInf and
        ' RowInf. Adding a constraint checks the rows already loaded, so a child TBUID with no
        ' matching TableInf row makes Add throw. Under the default Cascade rules, deleting or
        ' re-keying a TableInf row carries through to its children.
        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsPrj.Tables("TableInf").Columns("TBUID"), System.Data.DataColumn), CType(dsPrj.Tables("FieldInf").Columns("TBUID"), System.Data.DataColumn))
        dsPrj.Tables("FieldInf").Constraints.Add(ForeignKeyConstraint)

        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsPrj.Tables("TableInf").Columns("TBUID"), System.Data.DataColumn), CType(dsPrj.Tables("RelationInf").Columns("TBUID"), System.Data.DataColumn))
        dsPrj.Tables("RelationInf").Constraints.Add(ForeignKeyConstraint)

        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsPrj.Tables("TableInf").Columns("TBUID"), System.Data.DataColumn), CType(dsPrj.Tables("RowInf").Columns("TBUID"), System.Data.DataColumn))
        dsPrj.Tables("RowInf").Constraints.Add(ForeignKeyConstraint)

        ' FieldInf.FDUID and RowInf.ROUID are likewise made parents of the matching RelationInf
        ' columns, so each relation must point at an existing field and row.
        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsPrj.Tables("FieldInf").Columns("FDUID"), System.Data.DataColumn), CType(dsPrj.Tables("RelationInf").Columns("FDUID"), System.Data.DataColumn))
        dsPrj.Tables("RelationInf").Constraints.Add(ForeignKeyConstraint)

        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsPrj.Tables("RowInf").Columns("ROUID"), System.Data.DataColumn), CType(dsPrj.Tables("RelationInf").Columns("ROUID"), System.Data.DataColumn))
        dsPrj.Tables("RelationInf").Constraints.Add(ForeignKeyConstraint)

        'Bk of InTo 相关表
        AddBKofAdjust(dsPrj)

    End Sub

    '********************************************************************
    '函 数 名：AddData
    '功能描述：增加数据，主要是关系新定义所对应的数据。
    '输入参数：
    '           dsPrj - 工程项目对象
    '返 回 值：
    '修改记录：
    '********************************************************************
    Public Sub AddData(ByRef dsPrj As DataSet)
        ' Works in two passes. First, every RelationInf row whose formula does not start with '='
        ' is written as a constant into its data table. Then one INF_EvaluateInf row is added per
        ' TableInf row. It needs the data tables and INF_EvaluateInf from AddMorePrjTables, plus
        ' at least one INF_ProjectInf row.
        Dim view As New DataView(dsPrj.Tables("RelationInf"))
        Dim rowView As DataRowView
        Dim row As System.Data.DataRow  '表定义
        Dim rowFDInf As System.Data.DataRow '字段定义
        Dim rowRWInf As System.Data.DataRow '行定义
        Dim row1 As DataRow
        Dim rowRERow() As DataRow
        Dim vTable As DataView
        Dim tbEteInfo As DataTable

        For Each rowView In view
            ' Formulas beginning with '=' are indexed by CreateFormularIndexTable. Only the other
            ' relations are treated as literal constants here.
            If Mid$(Trim$(rowView.Row.Item("REFormula")), 1, 1) <> "=" Then
                '根据relationinf获取数据信息。

                '获取表定义行
                row = dsPrj.Tables("TableInf").Rows.Find(rowView.Item("TBUID"))
                '获取字段定义行
                rowFDInf = dsPrj.Tables("FieldInf").Rows.Find(rowView.Item("FDUID"))
                '获取行定义行
                rowRWInf = dsPrj.Tables("RowInf").Rows.Find(rowView.Item("ROUID"))

                '判断所对应的Tables中是否有值
                rowRERow = dsPrj.Tables(RTrim(row.Item("TBUName"))).Select("COSRowNo=" & CStr(CInteger(rowRWInf.Item("RORowNo"), 0)))
                ' The Select just before this finds the data rows whose COSRowNo equals the RowInf
                ' row's RORowNo. AddConstREInfo adds a row when none match and updates the first
                ' match otherwise. The foreign keys from AddMorePrjTables make the three Find
                ' calls above resolve to existing definition rows.
                AddConstREInfo(row, rowFDInf, rowRWInf, rowRERow, rowView, dsPrj)

                '全页表格添加空行
                If CInteger(row.Item("TBType"), 0) = 1 Then
                    ' For TBType 1, each constant is followed by filling the gaps below the
                    ' highest COSRowNo, so every row number from 1 upward exists. See
                    ' DoAddEmptyRow for a worked case.
                    tbEteInfo = dsPrj.Tables(RTrim(row.Item("TBUName")))
                    DoAddEmptyRow(tbEteInfo)
                End If
            End If

            row = Nothing
            rowFDInf = Nothing
            rowRWInf = Nothing
            rowRERow = Nothing
        Next
        rowView = Nothing

        view.Dispose()
        view = Nothing

        ' The second pass runs over all table definitions, whether or not they have relations.
        vTable = New DataView(dsPrj.Tables("TableInf"))

        For Each rowView In vTable

            row1 = dsPrj.Tables("INF_EvaluateInf").NewRow()

            ' Filler and evaluator start as empty strings. The fill date copies PIBenchmark from
            ' the first INF_ProjectInf row, and Rows(0) throws if that table has no rows. A
            ' repeated TBUID in TableInf would violate the INF_EvaluateInf key.
            row1.Item("TBUID") = rowView.Row.Item("TBUID")
            row1.Item("EITableFiller") = ""
            row1.Item("EIEvaluater") = ""
            '此处获取到得日期与评估基准日保持一致
            row1.Item("EITableFillDate") = dsPrj.Tables("INF_ProjectInf").Rows(0).Item("PIBenchmark")

            dsPrj.Tables("INF_EvaluateInf").Rows.Add(row1)
        Next
        row1 = Nothing
        rowView = Nothing

        vTable.Dispose()
        vTable = Nothing

    End Sub
    '********************************************************************
    '函 数 名：AddConstREInfo
    '功能描述：增加常数RelationInf对应的数据
    '输入参数：
    '           drTableInf - 表定义
    '           drFieldInf - 字段定义
    '           drRowInf - 行定义
    '           drRERowSearch - 数据集合中所对应行
    '           drvRelationInf - RelationInf定义－通过Relationinf获取相关定义
    '           dsDataset - 数据集
    '返 回 值：
    '修改记录：
    '********************************************************************
    Public Sub AddConstREInfo(ByVal drTableInf As DataRow, ByVal drFieldInf As DataRow, ByVal drRowInf As DataRow, ByRef drRERowSearch() As DataRow, ByVal drvRelationInf As DataRowView, ByRef dsDataset As DataSet)
        ' Writes the relation's REFormula text as a constant into one cell: the column named by
        ' the field definition, in the data row whose COSRowNo equals RORowNo. Tables with TBType
        ' above 2 are left untouched. drRERowSearch is the Select result that AddData prepared; a
        ' null or empty array means a new row is needed.
        Dim drRERowNew As System.Data.DataRow
        Dim strInputValue As String
        Dim excInvalid1 As System.InvalidCastException
        Dim excInvalid2 As System.InvalidCastException
        Dim excInvalid3 As System.InvalidCastException
        Dim excInvalid4 As System.InvalidCastException

        If CInteger(drTableInf.Item("TBType"), 0) <= 2 Then

            If drRERowSearch Is Nothing OrElse drRERowSearch.Length < 1 Then
                '当没有所对应的表数据行时，增加一数据行
                drRERowNew = dsDataset.Tables(RTrim(drTableInf.Item("TBUName"))).NewRow
                ' The new row gets a fresh key and the row number from RowInf. A later relation
                ' for the same row number then finds this row through AddData's Select and updates
                ' it instead of adding another.
                drRERowNew.Item("COSRowID") = System.Guid.NewGuid()
                drRERowNew.Item("COSRowNo") = CInteger(drRowInf.Item("RORowNo"), 0)
                Select Case CInteger(drFieldInf.Item("FDType"), 0)

                    Case 2 'Integer
                        ' The Integer case converts through CInteger with 0 as its second
                        ' argument. The Double and Date cases are instead wrapped in Try blocks.
                        drRERowNew.Item(Trim(CString(drFieldInf.Item("FDName"), ""))) = CInteger(drvRelationInf.Row.Item("REFormula"), 0)
                    Case 5 'Double
                        ' An InvalidCastException from CDbl or CDate is swallowed, which leaves
                        ' the cell DBNull. The new row is still added below, holding only its key
                        ' and row number.
                        Try
                            drRERowNew.Item(Trim(CString(drFieldInf.Item("FDName"), ""))) = CDbl(drvRelationInf.Row.Item("REFormula"))
                        Catch excInvalid1
                        End Try
                    Case 7 'Date
                        Try
                            drRERowNew.Item(Trim(CString(drFieldInf.Item("FDName"), ""))) = CDate(drvRelationInf.Row.Item("REFormula"))
                        Catch excInvalid2
                        End Try

                    ' Every FDType other than 2, 5 and 7, including 8, is written as right-trimmed
                    ' text.
                    Case Else
                        strInputValue = RTrim(CString(drvRelationInf.Row.Item("REFormula"), ""))
                        If strInputValue.Length > CInteger(drFieldInf.Item("FDTextLength"), 0) Then
                            ' Text longer than FDTextLength is cut to FDTextLength characters.
                            ' With FDTextLength 64, a 100-character constant keeps 64.
                            ' AddMorePrjTables has already replaced a zero FDTextLength with 64
                            ' for string fields. A zero here would leave an empty string.
                            strInputValue = strInputValue.Substring(0, CInteger(drFieldInf.Item("FDTextLength"), 0))
                        End If
                        drRERowNew.Item(Trim(CString(drFieldInf.Item("FDName"), ""))) = strInputValue
                End Select

                ' Adding the row runs the COSRowID key check and the MaxLength checks of the
                ' string columns.
                dsDataset.Tables(Trim(drTableInf.Item("TBUName"))).Rows.Add(drRERowNew)
                drRERowNew = Nothing
            Else '已有所对应的数据行时，更新相应字段的值
                ' Only the first matching row is updated. If several rows share the COSRowNo, the
                ' others keep their values. A failed Double or Date conversion leaves the existing
                ' value in place.
                Select Case CInteger(drFieldInf.Item("FDType"), 0)

                    Case 2 'Integer
                        drRERowSearch(0).Item(Trim(CString(drFieldInf.Item("FDName"), ""))) = CInteger(drvRelationInf.Row.Item("REFormula"), 0)
                    Case 5 'Double
                        Try
                            drRERowSearch(0).Item(Trim(CString(drFieldInf.Item("FDName"), ""))) = CDbl(drvRelationInf.Row.Item("REFormula"))
                        Catch excInvalid3
                        End Try
                    Case 7 'Date
                        Try
                            drRERowSearch(0).Item(Trim(CString(drFieldInf.Item("FDName"), ""))) = CDate(drvRelationInf.Row.Item("REFormula"))
                        Catch excInvalid4
                        End Try

                    Case Else
                        ' As in the new-row branch, text longer than FDTextLength is shortened
                        ' so that it fits the MaxLength set from FDTextLength.
                        strInputValue = RTrim(CString(drvRelationInf.Row.Item("REFormula"), ""))
                        If strInputValue.Length > CInteger(drFieldInf.Item("FDTextLength"), 0) Then
                            strInputValue = strInputValue.Substring(0, CInteger(drFieldInf.Item("FDTextLength"), 0))
                        End If
                        drRERowSearch(0).Item(Trim(CString(drFieldInf.Item("FDName"), ""))) = strInputValue
                End Select

            End If
        End If

    End Sub

    '********************************************************************
    '函 数 名：AddSysTables_PersonInf
    '功能描述：增加人员信息的管理表
    '输入参数：
    '           dsAddPerInfo - 数据集
    '返 回 值：
    '修改记录：
    '********************************************************************
    Public Sub AddSysTables_PersonInf(ByRef dsAddPerInfo As DataSet)

        ' Adds the standalone person table, keyed by APIUID and with no rows. Its name must not
        ' already exist in the dataset.
        Dim tbAdd As System.Data.DataTable
        Dim cColumn As System.Data.DataColumn

        tbAdd = dsAddPerInfo.Tables.Add("PER_ALLPersonalInf")
        tbAdd.Columns.Add("APIUID", GetType(System.Guid))
        cColumn = tbAdd.Columns.Add("APIName", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN64
        tbAdd.Columns.Add("APIKind", GetType(Short))  'Personal kind,1 Business ,2 Market,3 Financial
        cColumn = tbAdd.Columns.Add("APIContact", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN64
        cColumn = tbAdd.Columns.Add("APIDescribe", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("APIUID")}
        tbAdd = Nothing

    End Sub

    '********************************************************************
    '函 数 名：AddSysTables_MarSysTables
    '功能描述：增加了市场法的数据信息及结构
    '输入参数：
    '           dsAddSJ - 数据集
    '返 回 值：
    '修改记录：
    '********************************************************************
    Public Sub AddSysTables_MarSysTables(ByRef dsAddSJ As DataSet)

        ' Builds four empty market tables: elements, their sub-elements, species, and a
        ' species-to-element link table. Foreign keys then make sub-elements and links reference
        ' existing parent rows.
        Dim tbAdd As System.Data.DataTable
        Dim cColumn As System.Data.DataColumn
        Dim ForeignKeyConstraint As System.Data.ForeignKeyConstraint
        'Add MAR_Elements

        tbAdd = dsAddSJ.Tables.Add("MAR_Elements")
        tbAdd.Columns.Add("MEUID", GetType(System.Guid))
        cColumn = tbAdd.Columns.Add("MEName", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        cColumn = tbAdd.Columns.Add("MEDescribe", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        tbAdd.Columns.Add("MSECount", GetType(Short))

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("MEUID")}
        tbAdd = Nothing

        'Add 评估因素(Elements)分指标

        tbAdd = dsAddSJ.Tables.Add("MAR_SubElements")
        tbAdd.Columns.Add("MSEUID", GetType(System.Guid))
        tbAdd.Columns.Add("MEUID", GetType(System.Guid))
        cColumn = tbAdd.Columns.Add("MSEName", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        cColumn = tbAdd.Columns.Add("MSEDescribe", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("MSEUID")}
        tbAdd = Nothing

        'Add 物种类别 Species

        tbAdd = dsAddSJ.Tables.Add("MAR_Species")
        tbAdd.Columns.Add("MSUID", GetType(System.Guid))
        cColumn = tbAdd.Columns.Add("MSName", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        cColumn = tbAdd.Columns.Add("MSDescribe", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        ' MSUseEleStr allows up to 1024 characters, the largest text limit in this module.
        cColumn = tbAdd.Columns.Add("MSUseEleStr", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN1024
        tbAdd.Columns.Add("MSIsAreaState", GetType(Short))

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("MSUID")}

        tbAdd = Nothing

        'Add 物种类别－评估因素关联定义 Species_Elements

        tbAdd = dsAddSJ.Tables.Add("MAR_Species_Elements")
        ' MSTEID is a Long auto-increment key. With the default seed 0 and step 1, rows added
        ' without a value get 0, 1, 2 and so on.
        cColumn = tbAdd.Columns.Add("MSTEID", GetType(Long))
        cColumn.AutoIncrement = True

        tbAdd.Columns.Add("MSUID", GetType(System.Guid))
        tbAdd.Columns.Add("MEUID", GetType(System.Guid))
        tbAdd.Columns.Add("MEPosition", GetType(Short))

        tbAdd.PrimaryKey = New DataColumn() {tbAdd.Columns("MSTEID")}
        tbAdd = Nothing

        ' MAR_Elements.MEUID is the parent of MEUID in both MAR_SubElements and
        ' MAR_Species_Elements, and MAR_Species.MSUID is the parent of MAR_Species_Elements.MSUID.
        ' Under the default Cascade rule, deleting an element or species also removes its
        ' dependent rows.
        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsAddSJ.Tables("MAR_Elements").Columns("MEUID"), System.Data.DataColumn), CType(dsAddSJ.Tables("MAR_SubElements").Columns("MEUID"), System.Data.DataColumn))
        dsAddSJ.Tables("MAR_SubElements").Constraints.Add(ForeignKeyConstraint)

        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsAddSJ.Tables("MAR_Species").Columns("MSUID"), System.Data.DataColumn), CType(dsAddSJ.Tables("MAR_Species_Elements").Columns("MSUID"), System.Data.DataColumn))
        dsAddSJ.Tables("MAR_Species_Elements").Constraints.Add(ForeignKeyConstraint)

        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsAddSJ.Tables("MAR_Elements").Columns("MEUID"), System.Data.DataColumn), CType(dsAddSJ.Tables("MAR_Species_Elements").Columns("MEUID"), System.Data.DataColumn))
        dsAddSJ.Tables("MAR_Species_Elements").Constraints.Add(ForeignKeyConstraint)

    End Sub
    ''' <summary>
    ''' Adds the template catalogue. PRJ_TemInf is the root; TEM_TemManager documents and
    ''' VAR_VarManager variables both point to it through PRJTEMNoID; INF_Relation pairs a document
    ''' with a variable. The dataset is passed ByVal, but as a reference type the added tables are
    ''' still visible to the caller.
    ''' </summary>
    Public Sub AddSysTables_DocManagerTables(ByVal dsAddDM As DataSet)
        Dim tbManager As DataTable
        Dim tbVarManager As DataTable
        Dim tbRelation As DataTable
        Dim tbProjectTemInf As DataTable
        Dim keyConst As ForeignKeyConstraint
        Dim cColumn As DataColumn
     
        '**************************************************************
        'Add tbProjectTemInf 工程－模版信息表
        tbProjectTemInf = dsAddDM.Tables.Add("PRJ_TemInf")
        'Project template name
        cColumn = tbProjectTemInf.Columns.Add("PRJTEMTemName", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        ' PRJTEMID is added after the name column but becomes the table's key.
        tbProjectTemInf.Columns.Add("PRJTEMID", GetType(System.Guid))
        '-------Primary key --------

        tbProjectTemInf.PrimaryKey = New DataColumn() {tbProjectTemInf.Columns("PRJTEMID")}

        tbProjectTemInf = Nothing
        '**************************************************************
        'Add Document template tables template

        'Add tbManger tables
        tbManager = dsAddDM.Tables.Add("TEM_TemManager")
        'Document row ID
        tbManager.Columns.Add("TEMRowID", GetType(System.Guid))
        'Document name
        cColumn = tbManager.Columns.Add("TEMName", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        'Add kind
        tbManager.Columns.Add("TEMKind", GetType(Integer))
        'Add date
        tbManager.Columns.Add("TEMDate", GetType(Date))
        'Add decription
        tbManager.Columns.Add("TEMDescribe", GetType(String))
        'Add state
        tbManager.Columns.Add("TEMRowState", GetType(Integer))
        'Add template ID
        tbManager.Columns.Add("PRJTEMNoID", GetType(System.Guid))

        'Set primary key
        tbManager.PrimaryKey = New DataColumn() {tbManager.Columns("TEMRowID")}

        tbManager = Nothing
        '*************************************************************
        'Add TEM_VarManger variant row information
        tbVarManager = dsAddDM.Tables.Add("VAR_VarManager")
        'Variant row ID
        tbVarManager.Columns.Add("VARRowNoID", GetType(System.Guid))
        'Variant name
        cColumn = tbVarManager.Columns.Add("VARName", GetType(String))
        ' VAR_VarManager stores its description in a column that reuses the name TEMDescribe.
        cColumn.MaxLength = DEF_FDSTR_MAXLEN64
        'Variant formulation
        tbVarManager.Columns.Add("VARFomula", GetType(String))
        'Variant decription
        tbVarManager.Columns.Add("TEMDescribe", GetType(String))
        'Variant state
        tbVarManager.Columns.Add("VARRowState", GetType(Integer))
        'Add template ID
        tbVarManager.Columns.Add("PRJTEMNoID", GetType(System.Guid))

        'Add primary key
        tbVarManager.PrimaryKey = New DataColumn() {tbVarManager.Columns("VARRowNoID")}

        tbVarManager = Nothing
        '*************************************************************
        'Add INF_Relation variant and the template tables
        tbRelation = dsAddDM.Tables.Add("INF_Relation")

        'Relation row ID
        tbRelation.Columns.Add("RELRowNo", GetType(Integer))
        'Document ID
        tbRelation.Columns.Add("RELTEMID", GetType(System.Guid))

        'Variant ID
        tbRelation.Columns.Add("RELVARID", GetType(System.Guid))
        'Add primary Key 
        tbRelation.PrimaryKey = New DataColumn() {tbRelation.Columns("RELRowNo")}
        tbRelation = Nothing
        '*************************************************************
        'Now make the relationship between tbProjectTemInf,tbVarmanager and tbTemManager
        keyConst = New ForeignKeyConstraint(dsAddDM.Tables("TEM_TemManager").Columns("TEMRowID"), dsAddDM.Tables("INF_Relation").Columns("RELTEMID"))
        dsAddDM.Tables("INF_Relation").Constraints.Add(keyConst)
        keyConst = New ForeignKeyConstraint(dsAddDM.Tables("VAR_VarManager").Columns("VARRowNoID"), dsAddDM.Tables("INF_Relation").Columns("RELVARID"))
        dsAddDM.Tables("INF_Relation").Constraints.Add(keyConst)
        keyConst = New ForeignKeyConstraint(dsAddDM.Tables("PRJ_TemInf").Columns("PRJTEMID"), dsAddDM.Tables("VAR_VarManager").Columns("PRJTEMNoID"))
        dsAddDM.Tables("VAR_VarManager").Constraints.Add(keyConst)
        keyConst = New ForeignKeyConstraint(dsAddDM.Tables("PRJ_TemInf").Columns("PRJTEMID"), dsAddDM.Tables("TEM_TemManager").Columns("PRJTEMNoID"))
        dsAddDM.Tables("TEM_TemManager").Constraints.Add(keyConst)
        

    End Sub
    ''' <summary>
    ''' Adds the empty per-project market object table and its object-element link table, with a
    ''' foreign key from the links to MAR_Objects.MOUID.
    ''' </summary>
    Public Sub AddSJ_MarPrjObjectTables(ByRef dsAddObjTbls As DataSet)

        Dim ForeignKeyConstraint As System.Data.ForeignKeyConstraint
        Dim cColumn As System.Data.DataColumn
        Dim tbObj As DataTable
        Dim tbObj_Elements As DataTable

        '***********************************************************
        'Add MAR_Objecct tables
        tbObj = dsAddObjTbls.Tables.Add("MAR_Objects")

        tbObj.Columns.Add("MOUID", GetType(System.Guid))
        tbObj.Columns.Add("MSUID", GetType(System.Guid))
        cColumn = tbObj.Columns.Add("MOName", GetType(String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        cColumn = tbObj.Columns.Add("MODescribe", GetType(String))
        '1024
        cColumn.MaxLength = DEF_FDSTR_MAXLEN1024

        tbObj.Columns.Add("M0RelaCount", GetType(Short))
        tbObj.Columns.Add("MOUnitPrice", GetType(Double))
        tbObj.Columns.Add("MOAccount", GetType(Double))
        tbObj.Columns.Add("MOEvaPrice", GetType(Double))

        tbObj.PrimaryKey = New DataColumn() {tbObj.Columns("MOUID")}
        tbObj = Nothing

        'Add MAR_Object_Elements table
        tbObj_Elements = dsAddObjTbls.Tables.Add("MAR_Objects_Elements")
        ' Uses the same auto-increment Long key pattern as MAR_Species_Elements.
        cColumn = tbObj_Elements.Columns.Add("MOEID", GetType(Long))
        cColumn.AutoIncrement = True
        tbObj_Elements.Columns.Add("MOUID", GetType(System.Guid))
        tbObj_Elements.Columns.Add("MEUID", GetType(System.Guid))

        tbObj_Elements.PrimaryKey = New DataColumn() {tbObj_Elements.Columns("MOEID")}
        tbObj_Elements = Nothing

        ' Only MOUID is constrained. MEUID in the link table is not checked against any table
        ' here.
        ForeignKeyConstraint = New System.Data.ForeignKeyConstraint(CType(dsAddObjTbls.Tables("MAR_Objects").Columns("MOUID"), System.Data.DataColumn), CType(dsAddObjTbls.Tables("MAR_Objects_Elements").Columns("MOUID"), System.Data.DataColumn))
        dsAddObjTbls.Tables("MAR_Objects_Elements").Constraints.Add(ForeignKeyConstraint)


    End Sub
    '建立公式索引表
    Public Sub CreateFormularIndexTable(ByRef objDataset As DataSet)
        ' Rebuilds the global G_Formular table, named FOR_CellInf, with one row for each cell
        ' reference found in each '=' formula of RelationInf. This records which formulas read a
        ' given field and row. F_No numbers the references within one formula, starting from 1.
        Dim alstParas As ArrayList
        Dim iIdx As Integer
        Dim k As Integer
        Dim nSplitPos As Integer
        Dim strFlag As String
        Dim strFDValue As String
        Dim strROValue As String
        Dim rowCellNew As DataRow
        Dim rowFDInf As DataRow
        Dim rowReInf As DataRow
        Dim parser As ExpressionParser.Expression.ExpressionParser
        Dim objForeignKeyConstraint As ForeignKeyConstraint
        
        '清除索引表结构 

        If G_Formular Is Nothing Then
            G_Formular = New DataTable
        Else
            ' Clear drops the rows and Reset also drops the columns and constraints. That lets the
            ' Columns.Add calls below run again without duplicate column names.
            G_Formular.Clear()
            G_Formular.Reset()
        End If

        G_Formular.TableName = "FOR_CellInf"

        With G_Formular
            .Columns.Add("F_No", GetType(Integer)) '公式行号
            .Columns.Add("TBUID", GetType(Guid)) '记录所在表ID
            .Columns.Add("FDUID", GetType(Guid)) '公式所在字段
            .Columns.Add("ROUID", GetType(Guid)) '公式所在行ID
            .Columns.Add("REUID", GetType(Guid)) '公式所对应的关系行
            .Columns.Add("RESTATE", GetType(Short)) '公式状态，0：不显示，1：正在显示，3：已显示
        End With

        ' Every relation is scanned, but only formulas whose trimmed text starts with '=' are
        ' parsed. These are exactly the relations AddData skips.
        For Each rowReInf In objDataset.Tables("RelationInf").Rows
            If Mid$(Trim$(rowReInf.Item("REFormula")), 1, 1) = "=" Then

                ' A new parser is created for each formula. GetVariables returns the referenced
                ' names, and a Nothing result skips the formula.
                parser = New ExpressionParser.Expression.ExpressionParser()

                alstParas = parser.GetVariables(Trim$(rowReInf.Item("REFormula")))
                If Not (alstParas Is Nothing) Then
                    ' k restarts at 1 for each formula and rises only when a reference resolves,
                    ' so references that are dropped leave no gap in F_No.
                    k = 1
                    For iIdx = 0 To alstParas.Count - 1
                        strFlag = CStr(alstParas.Item(iIdx))
                        nSplitPos = strFlag.IndexOf("!")
                        ' A '!' after the first character splits the name into a FieldInf key and
                        ' a RowInf key. Example: "abc!xyz" gives IndexOf 3; Left$ takes "abc", and
                        ' Mid$ from 1-based position 5 takes "xyz", which skips the '!'.
                        If nSplitPos > 0 Then
                            strFDValue = Left$(strFlag, nSplitPos)
                            strROValue = Mid$(strFlag, nSplitPos + 2)

                            rowFDInf = objDataset.Tables("FieldInf").Rows.Find(strFDValue)
                            ' The reference is indexed only when Rows.Find locates both keys.
                            ' Otherwise it is dropped without any message.
                            If Not rowFDInf Is Nothing AndAlso _
                                       Not objDataset.Tables("RowInf").Rows.Find(strROValue) Is Nothing Then
                                ' 增加行信息
                                rowCellNew = G_Formular.NewRow

                                rowCellNew.Item("F_No") = k
                                ' TBUID is taken from the field's definition row, so the index
                                ' records which data table holds the referenced cell.
                                rowCellNew.Item("TBUID") = rowFDInf.Item("TBUID")
                                rowCellNew.Item("FDUID") = GetGUIDByStr(strFDValue)
                                rowCellNew.Item("ROUID") = GetGUIDByStr(strROValue)
                                rowCellNew.Item("REUID") = rowReInf.Item("REUID")
                                ' Each index row carries the owning relation's REUID and
                                ' REFormulaType, so all references of one formula share these two
                                ' values.
                                rowCellNew.Item("RESTATE") = CInteger(rowReInf.Item("REFormulaType"), 0)

                                G_Formular.Rows.Add(rowCellNew)
                                rowCellNew = Nothing
                                k = k + 1
                            End If
                        Else
                            ' Without a '!', or with '!' as the first character, the whole name is
                            ' taken as a field key. ROUID then stays DBNull for that entry.
                            strFDValue = strFlag
                            rowFDInf = objDataset.Tables("FieldInf").Rows.Find(strFDValue)
                            If Not rowFDInf Is Nothing Then
                                rowCellNew = G_Formular.NewRow

                                rowCellNew.Item("F_No") = k
                                rowCellNew.Item("TBUID") = rowFDInf.Item("TBUID")
                                rowCellNew.Item("FDUID") = GetGUIDByStr(strFDValue)

                                rowCellNew.Item("REUID") = rowReInf.Item("REUID")
                                rowCellNew.Item("RESTATE") = CInteger(rowReInf.Item("REFormulaType"), 0)

                                G_Formular.Rows.Add(rowCellNew)
                                k = k + 1
                                rowCellNew = Nothing
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' AcceptChanges commits all pending changes in objDataset's tables, turning their Added
        ' and Modified rows into Unchanged.
        objDataset.AcceptChanges()
    End Sub

    '建立指标体系公式索引表
    Public Sub CreateReFormularIndexTable(ByRef objDataset As DataSet)
        ' Uses the same rebuild pattern for the income-method formulas. G_ReFormular, named
        ' RE_ColInf, gets one row per reference in each Receipts_RelationInf formula with
        ' RTFormulaUse = 1.
        Dim alstParas As ArrayList
        Dim iIdx As Integer
        Dim k As Integer
        Dim strFlag As String
        Dim strFDValue As String
        Dim strROValue As String
        Dim rowCellNew As DataRow
        Dim rowFDInf As DataRow
        Dim vTableReInf As DataView
        Dim rowView As DataRowView
        Dim parser As ExpressionParser.Expression.ExpressionParser
        Dim objForeignKeyConstraint As ForeignKeyConstraint
        Dim nRENo As Integer
        Dim rowReRowInf As DataRow
        Dim rowRowInf As DataRow
        '清除索引表结构 

        If G_ReFormular Is Nothing Then
            G_ReFormular = New DataTable
        Else
            ' Reset removes the old columns so the same columns can be added again below.
            G_ReFormular.Clear()
            G_ReFormular.Reset()
        End If

        G_ReFormular.TableName = "RE_ColInf"

        With G_ReFormular
            .Columns.Add("F_RENo", GetType(Integer)) '公式行号
            .Columns.Add("RSUID", GetType(Guid)) '记录所在表ID
            .Columns.Add("RFFDNum", GetType(Integer)) '公式所在字段序号
            .Columns.Add("RWUID", GetType(Guid)) '公式所在行ID
            .Columns.Add("RTUID", GetType(Guid)) '公式所对应的关系行
            .Columns.Add("REState", GetType(Short)) '公式状态，0：不显示，1：正在显示，3：已显示
        End With
        vTableReInf = New DataView(objDataset.Tables("Receipts_RelationInf"))
        ' RTFormulaUse 1 selects formula relations. AddReceiptData and AddReceiptFixRowData copy
        ' only the relations with 0, as literal values.
        vTableReInf.RowFilter = String.Format("{0} = {1}", "RTFormulaUse", 1)

        For Each rowView In vTableReInf
            parser = New ExpressionParser.Expression.ExpressionParser()

            alstParas = parser.GetVariables(Trim$(rowView.Item("RTFormula")))
            If Not (alstParas Is Nothing) Then
                k = 1
                For iIdx = 0 To alstParas.Count - 1
                    strFlag = CStr(alstParas.Item(iIdx))
                    ' Here the part before '!' is a row key, and the part after is turned into a
                    ' field number through CInteger and then CStr. Example: "r1!3" gives row key
                    ' "r1" and "3" for the Integer RFFDNum column.
                    nRENo = strFlag.IndexOf("!")
                    strROValue = Left$(strFlag, nRENo)
                    strFDValue = CStr(CInteger(Mid$(strFlag, nRENo + 2), 0))
                    ' The row key is first looked up in Receipts_RowInf. When it is absent there,
                    ' it is tried as a key of Receipts_Inf in the global G_DataSet rather than
                    ' objDataset. In both cases, RSUID of the found row names the owning income
                    ' table.
                    rowReRowInf = objDataset.Tables("Receipts_RowInf").Rows.Find(strROValue)
                    If Not rowReRowInf Is Nothing Then
                        ' 增加行信息
                        rowCellNew = G_ReFormular.NewRow

                        rowCellNew.Item("F_RENo") = k
                        rowCellNew.Item("RSUID") = rowReRowInf.Item("RSUID")
                        rowCellNew.Item("RFFDNum") = strFDValue
                        rowCellNew.Item("RWUID") = GetGUIDByStr(strROValue)

                        rowCellNew.Item("RTUID") = rowView.Item("RTUID")
                        ' REState takes the relation's RTFormulaArea value.
                        rowCellNew.Item("REState") = CInteger(rowView.Item("RTFormulaArea"), 0)


                        G_ReFormular.Rows.Add(rowCellNew)
                        rowCellNew = Nothing
                        k = k + 1
                    Else
                        rowRowInf = G_DataSet.Tables("Receipts_Inf").Rows.Find(strROValue)
                        If Not rowRowInf Is Nothing Then
                            ' 增加行信息
                            rowCellNew = G_ReFormular.NewRow

                            rowCellNew.Item("F_RENo") = k
                            rowCellNew.Item("RSUID") = rowRowInf.Item("RSUID")
                            rowCellNew.Item("RFFDNum") = strFDValue
                            rowCellNew.Item("RWUID") = GetGUIDByStr(strROValue)

                            rowCellNew.Item("RTUID") = rowView.Item("RTUID")
                            rowCellNew.Item("REState") = CInteger(rowView.Item("RTFormulaArea"), 0)


                            G_ReFormular.Rows.Add(rowCellNew)
                            rowCellNew = Nothing
                            k = k + 1
                        End If
                    End If
                Next
            End If
        Next
        ' As in CreateFormularIndexTable, the dataset's pending changes are committed at the end.
        objDataset.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Creates a new project file: loads six definition tables from strPrjFileName, builds the full
    ''' project schema and data in dsNewprj, and passes it to NewDB. Returns 0 on success; any other
    ''' value also sets strErrMessage. Once the load succeeds, the caller's dataset is cleared and,
    ''' because the parameter is ByRef, the caller's variable is set to Nothing whatever NewDB
    ''' returns.
    ''' </summary>
    Public Function CreatePrjFile(ByVal strPrjFileName As String, ByRef dsNewprj As DataSet, Optional ByRef strErrMessage As String = "") As Integer

        Dim alstTableList As ArrayList = New ArrayList()
        Dim nRet As Integer

        ' GetTableData reads these six tables from the file. AddMorePrjTables and AddData depend
        ' on TableInf, FieldInf, RowInf and RelationInf being among them.
        alstTableList.Add("TemplateInf")
        alstTableList.Add("TableInf")
        alstTableList.Add("FieldInf")
        alstTableList.Add("RowInf")
        alstTableList.Add("RelationInf")
        alstTableList.Add("PrintGroupInf")

        ' A nonzero result skips every build step. The dataset is then left as GetTableData left
        ' it, and the error message is set.
        nRet = GetTableData(strPrjFileName, dsNewprj, alstTableList)
        If nRet = 0 Then
            ' AddColumn receives only the file name and runs before any schema step.
            AddColumn(strPrjFileName)
            '增加其它的表结构
            AddMorePrjTables(dsNewprj)

            ' AddData must follow AddMorePrjTables, which creates the data tables and
            ' INF_EvaluateInf that it fills and sets the default text lengths. INF_ProjectInf must
            ' also be present by then, because AddData reads its first row.
            AddData(dsNewprj)
            '增加其它的表结构
            AddSJ_MarPrjObjectTables(dsNewprj)

            ' AddReceiptTable returns nothing, so a failed SysCommon.dat load does not change nRet
            ' and NewDB still runs.
            AddReceiptTable(dsNewprj)

            ' NewDB receives the assembled dataset. A zero result commits the changes and stores
            ' the file name in G_ProjectFileName as the current project.
            nRet = NewDB(strPrjFileName, dsNewprj, False)
            If nRet = 0 Then
                '将庶新的数据集
                dsNewprj.AcceptChanges()
                G_ProjectFileName = strPrjFileName

            End If
            ' This runs after NewDB whatever its result, so the caller cannot reuse the dataset
            ' after this call.
            dsNewprj.Clear()
            dsNewprj = Nothing
        End If

        alstTableList = Nothing

        If nRet <> 0 Then
            strErrMessage = "新建工程失败"
        End If
        CreatePrjFile = nRet

    End Function

    ''' <summary>
    ''' Fills gaps in COSRowNo with blank rows so that every number from 1 up to the current maximum
    ''' exists. Example: rows numbered 2 and 5 give a maximum of 5; the loop checks 1 to 4 and adds
    ''' rows 1, 3 and 4, each with a fresh COSRowID. An empty table, or one whose maximum is 1, is
    ''' left as it is.
    ''' </summary>
    Private Sub DoAddEmptyRow(ByRef dtEditDataTable As DataTable)
        Dim rowData As DataRow
        Dim rowCOS() As DataRow

        Dim vTbCS As DataView
        Dim intRowNo As Integer
        Dim intMaxRowNo As Integer

        '获取第一行行号
        rowCOS = dtEditDataTable.Select("", "COSRowNo DESC")

        '行数组为空
        If rowCOS Is Nothing Then
            Exit Sub
        End If

        If rowCOS.Length > 0 Then
            vTbCS = New DataView(dtEditDataTable)
            ' The descending sort puts the highest COSRowNo first, so element 0 holds the maximum.
            intMaxRowNo = CInteger(rowCOS(0).Item("COSRowNo"), 0)
            For intRowNo = 1 To intMaxRowNo - 1
                ' The filter is reset for each number. A count of zero means no row carries that
                ' number yet.
                vTbCS.RowFilter = "COSRowNo=" & intRowNo
                If vTbCS.Count = 0 Then
                    rowData = dtEditDataTable.NewRow
                    rowData.Item("COSRowID") = System.Guid.NewGuid()
                    rowData.Item("COSRowNo") = intRowNo
                    dtEditDataTable.Rows.Add(rowData)
                    rowData = Nothing
                End If
            Next
            vTbCS.Dispose()
            vTbCS = Nothing
        End If
        rowCOS = Nothing
    End Sub
    ''' <summary>
    ''' Adds the empty BK_of_ADJUST table: nine Double amount columns in three groups of three,
    ''' keyed by AJROWID and followed by two GUID columns.
    ''' </summary>
    Public Sub AddBKofAdjust(ByRef dsNew As DataSet)
        '增加账面值、账面原值、账面净值、调整、评估值表

        Dim dt2 As DataTable

        dt2 = dsNew.Tables.Add("BK_of_ADJUST")

        dt2.Columns.Add("AJROWID", GetType(System.Guid))
        dt2.Columns.Add("账面价值", GetType(System.Double))
        dt2.Columns.Add("账面原值", GetType(System.Double))
        dt2.Columns.Add("账面净值", GetType(System.Double))

        dt2.Columns.Add("调整后账面值", GetType(System.Double))
        dt2.Columns.Add("调整后账面原值", GetType(System.Double))
        dt2.Columns.Add("调整后账面净值", GetType(System.Double))

        dt2.Columns.Add("评估价值", GetType(System.Double))
        dt2.Columns.Add("评估原值", GetType(System.Double))
        dt2.Columns.Add("评估净值", GetType(System.Double))
        ' AJOutTblGuid and AJInTblGuid are plain GUID columns with no constraint declared.
        dt2.Columns.Add("AJOutTblGuid", GetType(System.Guid))
        dt2.Columns.Add("AJInTblGuid", GetType(System.Guid))

        dt2.PrimaryKey = New DataColumn() {dt2.Columns("AJROWID")}
        dt2 = Nothing

    End Sub
    ''' <summary>
    ''' Adds two side-by-side column sets to an existing table. The second set repeats the names
    ''' with a leading space so they count as distinct columns. A table that already has any of
    ''' these names makes Add throw.
    ''' </summary>
    Public Sub AddAssert_Debt(ByRef dtData As DataTable)
        Dim cCol As DataColumn

        With dtData
            .Columns.Add("序号", GetType(System.Int32))
            cCol = .Columns.Add("科目名称", GetType(System.String))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64
            .Columns.Add("账面价值", GetType(System.Double))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64
            .Columns.Add("调整后账面值", GetType(System.Double))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64

            .Columns.Add(" 序号", GetType(System.Int32))
            cCol = .Columns.Add(" 科目名称", GetType(System.String))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64
            .Columns.Add(" 账面价值", GetType(System.Double))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64
            .Columns.Add(" 调整后账面值", GetType(System.Double))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64
        End With
    End Sub

    ''' <summary>
    ''' Same layout as AddAssert_Debt without the adjusted-value columns, giving three columns per
    ''' side.
    ''' </summary>
    Public Sub AddAssert_Debt_new(ByRef dtData As DataTable)
        Dim cCol As DataColumn

        With dtData
            .Columns.Add("序号", GetType(System.Int32))
            cCol = .Columns.Add("科目名称", GetType(System.String))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64
            .Columns.Add("账面价值", GetType(System.Double))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64

            .Columns.Add(" 序号", GetType(System.Int32))
            cCol = .Columns.Add(" 科目名称", GetType(System.String))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64
            .Columns.Add(" 账面价值", GetType(System.Double))
            cCol.MaxLength = DEF_FDSTR_MAXLEN64
        End With
    End Sub
    '********************************************************************
    '函 数 名：AddCNH_new
    '功能描述：增加CNH报表条 
    '输入参数：
    '       dsNew - 数据集
    '返 回 值：
    '修改记录：
    '********************************************************************
    Public Sub AddCNH_new(ByRef dsNew As DataSet)
        ' Adds TabCNHInf keyed by CNHVersion and inserts one row with CNHVersion 0; every other
        ' column is DBNull. Because the version is the key, adding a second row with version 0
        ' raises a ConstraintException.
        Dim tbNew As System.Data.DataTable
        Dim cColumn As System.Data.DataColumn
        Dim rowNew As System.Data.DataRow

        tbNew = dsNew.Tables.Add("TabCNHInf")
        '评估项目编号
        cColumn = tbNew.Columns.Add("CNHPGBM", GetType(System.String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN64
        '委托方
        cColumn = tbNew.Columns.Add("CNHWTF", GetType(System.String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN64
        '评估目的
        cColumn = tbNew.Columns.Add("CNHPGMD", GetType(System.String))
        cColumn.MaxLength = DEF_FDSTR_MAXLEN255
        '开始采用的准则日期
        tbNew.Columns.Add("CNHDate", GetType(System.DateTime))
        '开始采用的CNH准则表的版本标志 2002 +1 2003 + 0
        tbNew.Columns.Add("CNHVersion", GetType(System.Int16))


        tbNew.PrimaryKey = New DataColumn() {tbNew.Columns("CNHVersion")}
        tbNew = Nothing

        rowNew = dsNew.Tables("TabCNHInf").NewRow()
        rowNew("CNHVersion") = 0
        dsNew.Tables("TabCNHInf").Rows.Add(rowNew)
        rowNew = Nothing

    End Sub
    ''' <summary>
    ''' Adds PrintGroupInf with six fixed group rows, with PGIFDGpIdx 1 to 6 in that order. Any
    ''' exception is caught and discarded. For example, a DuplicateNameException occurs when the
    ''' dataset already has a PrintGroupInf table, and the call then adds nothing. A failure part
    ''' way through keeps the rows added before it.
    ''' </summary>
    Public Sub AddTablePrtGrpDefine(ByRef dsDataSet As DataSet)
        Dim tb As DataTable
        Dim r As DataRow

        Try
            tb = dsDataSet.Tables.Add("PrintGroupInf")
            With tb
                .Columns.Add("PGIUID", GetType(System.Guid))  '定义字段
                .Columns.Add("PGIFDGroupName", GetType(System.String))   '输出名称
                .Columns.Add("PGIFDGpIdx", GetType(System.Int16)) '定义排序顺序
                .Columns.Add("PGIType", GetType(System.Int16))    '类型
                .Columns.Add("PGIMemo", GetType(System.String)) '说明
                .PrimaryKey = New DataColumn() {.Columns("PGIUID")}
            End With

            'Add Record
            r = dsDataSet.Tables("PrintGroupInf").NewRow
            ' Each row gets a fresh GUID key. PGIType and PGIMemo are left DBNull.
            r.Item("PGIUID") = System.Guid.NewGuid
            r.Item("PGIFDGroupName") = "账面价值"
            r.Item("PGIFDGpIdx") = 1
            dsDataSet.Tables("PrintGroupInf").Rows.Add(r)


            r = dsDataSet.Tables("PrintGroupInf").NewRow
            r.Item("PGIUID") = System.Guid.NewGuid
            r.Item("PGIFDGroupName") = "评估价值"
            r.Item("PGIFDGpIdx") = 2
            dsDataSet.Tables("PrintGroupInf").Rows.Add(r)

            r = dsDataSet.Tables("PrintGroupInf").NewRow
            r.Item("PGIUID") = System.Guid.NewGuid
            r.Item("PGIFDGpIdx") = 3
            r.Item("PGIFDGroupName") = "调整后账面价值"
            dsDataSet.Tables("PrintGroupInf").Rows.Add(r)

            r = dsDataSet.Tables("PrintGroupInf").NewRow
            r.Item("PGIUID") = System.Guid.NewGuid
            r.Item("PGIFDGroupName") = "增值额"
            r.Item("PGIFDGpIdx") = 4
            dsDataSet.Tables("PrintGroupInf").Rows.Add(r)

            r = dsDataSet.Tables("PrintGroupInf").NewRow
            r.Item("PGIUID") = System.Guid.NewGuid
            r.Item("PGIFDGroupName") = "增值率"
            r.Item("PGIFDGpIdx") = 5
            dsDataSet.Tables("PrintGroupInf").Rows.Add(r)

            r = dsDataSet.Tables("PrintGroupInf").NewRow
            r.Item("PGIUID") = System.Guid.NewGuid
            r.Item("PGIFDGroupName") = "账面已付金额"
            r.Item("PGIFDGpIdx") = 6

            dsDataSet.Tables("PrintGroupInf").Rows.Add(r)
        Catch exc As Exception
        Finally
            r = Nothing
        End Try

    End Sub
    '增加收益法到新建的工程中：
    Public Sub AddReceiptTable(ByVal dsNewPrj As DataSet)
        '从SysCommon.dat提取的整个数据集中拆出相应的结构
        Dim dsReceipt As DataSet
        ' Loads the four income-method definition tables from SysCommon.dat into a private
        ' dataset, copies each one into dsNewPrj, and then builds the income data tables from
        ' them.
        Dim dtInf As DataTable
        Dim dtRowInf As DataTable
        Dim alstTableList As ArrayList
        Dim dtCSInf As DataTable

        dsReceipt = New DataSet

        '1.1获取表信息
        alstTableList = New ArrayList()
        alstTableList.Add("Receipts_Inf")
        alstTableList.Add("Receipts_RowInf")
        alstTableList.Add("Receipts_RelationInf")
        alstTableList.Add("Receipts_CS")
        ' The path comes from the process's current directory, which can differ from the program
        ' folder. If loading fails, a message is shown and the income tables are not added.
        If (GetTableData(System.Environment.CurrentDirectory + "\SysCommon.dat", dsReceipt, alstTableList) <> 0) Then
            MsgBox("获取收益法数据集失败")
            Exit Sub
        End If

        '1.2 拆分Receipts_Inf表
        dtInf = dsReceipt.Tables("Receipts_Inf").Clone()
        ' A DataTable can belong to only one DataSet. Each loaded table is therefore cloned, which
        ' copies only the schema, and its rows are copied before the copy is added to dsNewPrj.
        AddReceiptBaseData(dsReceipt.Tables("Receipts_Inf"), dtInf)
        dsNewPrj.Tables.Add(dtInf)
        '1.3 拆分Receipts_RowInf表
        dtRowInf = dsReceipt.Tables("Receipts_RowInf").Clone()
        AddReceiptBaseData(dsReceipt.Tables("Receipts_RowInf"), dtRowInf)
        dsNewPrj.Tables.Add(dtRowInf)
        '1.4 拆分Receipts_RelationInf表
        dtRowInf = dsReceipt.Tables("Receipts_RelationInf").Clone()
        ' dtRowInf is reused for the relation copy; the earlier copy already belongs to dsNewPrj.
        AddReceiptBaseData(dsReceipt.Tables("Receipts_RelationInf"), dtRowInf)
        dsNewPrj.Tables.Add(dtRowInf)
        '1.5 拆分Receipts_CS表
        dtCSInf = dsReceipt.Tables("Receipts_CS").Clone()
        AddReceiptBaseData(dsReceipt.Tables("Receipts_CS"), dtCSInf)
        dsNewPrj.Tables.Add(dtCSInf)

        '2.根据Receipts_inf建立各收益法表
        CreateReceiptDataTb(dsNewPrj, dsReceipt)

    End Sub
    '根据Receipts_inf建立各收益法表
    Public Sub CreateReceiptDataTb(ByVal dsNewPrj As DataSet, ByVal dsReceipt As DataSet)
        ' For each Receipts_Inf row, RSType 1, 2 or 3 decides which column layout the table named
        ' RSName gets, and AddReceiptData then fills its ordinary rows. After the loop, the
        ' special rows of all these tables go into Table_FixRow.
        Dim vRS As DataView
        Dim drvRS As DataRowView
        Dim objRSKind As Object

        vRS = New DataView(dsReceipt.Tables("Receipts_Inf"))

        For Each drvRS In vRS
            objRSKind = drvRS.Item("RSType")
            Select Case objRSKind
                'the tb of rentIncome
                Case 1
                    AddReceiptMXB(dsNewPrj, drvRS, dsReceipt)
                    'the tb of change
                Case 2
                    AddReceiptZJJS(dsNewPrj, drvRS, dsReceipt)
                    'the tb of immid change
                Case 3
                    AddReceiptHZJS(dsNewPrj, drvRS, dsReceipt)
            End Select

            ' The table is looked up by the same right-trimmed RSName that was used when it was
            ' created.
            AddReceiptData(CType(drvRS.Item("RSUID"), Guid), RTrim(drvRS.Item("RSName")), dsNewPrj)

        Next

        '2.7.Add FixedRow Table
        AddReceiptFixRow(dsNewPrj)
        '2.8.Add FixRow Data
        AddReceiptFixRowData(dsNewPrj)
    End Sub
    '绘制收益法明细表
    Private Sub AddReceiptMXB(ByRef dsNewPrj As DataSet, ByVal drvRS As DataRowView, ByVal dsReceipt As DataSet)
        ' Column layout for RSType 1: key, row number, item text, one Double column per forecast
        ' year, and ReSubTotal. The year count is CSForecastYearCount of the first Receipts_CS
        ' row; with 3, it adds 第1年, 第2年 and 第3年.
        Dim dtNew As DataTable
        Dim cItem As DataColumn
        Dim nYearNum As Integer
        Dim strTBName As String
        Dim nYear As Integer

        strTBName = RTrim(drvRS.Item("RSName"))
        nYearNum = CInt(dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))

        dtNew = dsNewPrj.Tables.Add(strTBName)
        With dtNew
            .Columns.Add("RowID", GetType(Guid))  '行ID
            .Columns.Add("RowNo", GetType(Integer))   '行序号
            cItem = .Columns.Add("项目", GetType(String))   '列1 项目 
            cItem.MaxLength = DEF_FDSTR_MAXLEN32
            For nYear = 1 To nYearNum
                .Columns.Add("第" & CStr(nYear) & "年", GetType(Double))    '列3 金额 
            Next
            .Columns.Add("ReSubTotal", GetType(Integer))  '小计类型
            .PrimaryKey = New DataColumn() {.Columns("RowID")}  '设置主关键字
        End With
        dtNew = Nothing

    End Sub
    '绘制用户自定义表
    Private Sub AddReceiptZJJS(ByVal dsNewPrj As DataSet, ByVal drvRS As DataRowView, ByVal dsReceipt As DataSet)
        ' Column layout for RSType 2: like RSType 1, but with 各年相等参数设置 before the year columns and
        ' 期末残余价值 and UpLevelRow after them. AddReceiptData fills UpLevelRow for the child rows it
        ' generates.
        Dim dtNew As DataTable
        Dim cItem As DataColumn
        Dim nYearNum As Integer
        Dim strTBName As String
        Dim nYear As Integer

        strTBName = RTrim(drvRS.Item("RSName"))
        nYearNum = CInt(dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))

        dtNew = dsNewPrj.Tables.Add(strTBName)
        With dtNew
            .Columns.Add("RowID", GetType(Guid))  '行ID
            .Columns.Add("RowNo", GetType(Integer))   '行序号
            cItem = .Columns.Add("项目", GetType(String))   '列1 项目 
            cItem.MaxLength = DEF_FDSTR_MAXLEN32
            .Columns.Add("各年相等参数设置", GetType(Double))    '列2 折现率
            For nYear = 1 To nYearNum
                .Columns.Add("第" & CStr(nYear) & "年", GetType(Double))    '列3 金额
            Next
            ' 以后年度 is added only when CSComputeMethod is 1 and either CSIncomeYear is nonzero or
            ' CSIncomeYearCount exceeds CSForecastYearCount. Example: with method 1 and income
            ' year 0, 10 income years against 5 forecast years adds the column, while 5 against 5
            ' does not.
            If dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSComputeMethod") = 1 Then

                If dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSIncomeYear") = 0 Then
                    If dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSIncomeYearCount") > _
                        dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount") Then
                        .Columns.Add("以后年度", GetType(Double))
                    End If

                Else
                    .Columns.Add("以后年度", GetType(Double))
                End If
            End If

            .Columns.Add("期末残余价值", GetType(Double))  '列4 期末残余
            .Columns.Add("UpLevelRow", GetType(Guid))

            .PrimaryKey = New DataColumn() {.Columns("RowID")}  '设置主关键字
        End With
        dtNew = Nothing

    End Sub
    '绘制直接变现收益法
    Private Sub AddReceiptHZJS(ByRef dsNewPrj As DataSet, ByVal drvRS As DataRowView, ByVal dsReceipt As DataSet)
        ' Column layout for RSType 3: the same year and 以后年度 rules as RSType 2, ending with 直接变现价值
        ' instead of 期末残余价值 and UpLevelRow.
        Dim dtNew As DataTable
        Dim cItem As DataColumn
        Dim nYearNum As Integer
        Dim strTBName As String
        Dim nYear As Integer

        strTBName = RTrim(drvRS.Item("RSName"))
        nYearNum = CInt(dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))

        dtNew = dsNewPrj.Tables.Add(strTBName)
        With dtNew
            .Columns.Add("RowID", GetType(Guid))  '行ID
            .Columns.Add("RowNo", GetType(Integer))   '行序号
            cItem = .Columns.Add("项目", GetType(String))   '列1 项目 
            cItem.MaxLength = DEF_FDSTR_MAXLEN32
            For nYear = 1 To nYearNum
                .Columns.Add("第" & CStr(nYear) & "年", GetType(Double))    '列3 金额
            Next
            If dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSComputeMethod") = 1 Then

                If dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSIncomeYear") = 0 Then
                    If dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSIncomeYearCount") > _
                        dsReceipt.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount") Then
                        .Columns.Add("以后年度", GetType(Double))
                    End If

                Else
                    .Columns.Add("以后年度", GetType(Double))
                End If
            End If
            .Columns.Add("直接变现价值", GetType(Double))

            .PrimaryKey = New DataColumn() {.Columns("RowID")}  '设置主关键字
        End With
        dtNew = Nothing

    End Sub
    '2.7.Add Fixed Row Table
    Public Sub AddReceiptFixRow(ByRef dsNewPrj As DataSet)
        ' Table_FixRow holds the special rows of every income table together, and RSUID tells
        ' which table each row belongs to. Its year count is read from the Receipts_CS copy
        ' already added to dsNewPrj, so AddReceiptTable's copy step must run first.
        Dim dtNew As DataTable
        Dim cItem As DataColumn

        Dim nYearNum As Integer
        Dim strTBName As String
        Dim nYear As Integer

        strTBName = "Table_FixRow"
        nYearNum = CInt(dsNewPrj.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))

        dtNew = dsNewPrj.Tables.Add(strTBName)
        With dtNew
            .Columns.Add("RowID", GetType(Guid))  '行ID
            .Columns.Add("RowNo", GetType(Integer))   '行序号
            .Columns.Add("RSUID", GetType(Guid))  '表ID
            cItem = .Columns.Add("项目", GetType(String))   '列1 项目 
            cItem.MaxLength = DEF_FDSTR_MAXLEN32

            For nYear = 1 To nYearNum
                .Columns.Add("第" & CStr(nYear) & "年", GetType(Double))    '列3 金额
            Next

            .PrimaryKey = New DataColumn() {.Columns("RowID")}  '设置主关键字
        End With
        dtNew = Nothing

    End Sub
    '拆分出基本数据
    Public Sub AddReceiptBaseData(ByVal dtOldTable As DataTable, ByRef dtNewTable As DataTable)
        ' Copies every row by column position, so the target must have the same column order,
        ' which Clone guarantees. The copies are added as new rows in the Added state and are
        ' checked against the target's constraints.
        Dim i As Integer
        Dim j As Integer
        Dim rowInsert As DataRow

        For i = 0 To dtOldTable.Rows.Count - 1
            rowInsert = dtNewTable.NewRow
            For j = 0 To dtOldTable.Columns.Count - 1
                rowInsert(j) = dtOldTable.Rows(i).Item(j)
            Next
            dtNewTable.Rows.Add(rowInsert)
        Next

    End Sub
    '2.3 Add Normal Data
    Public Sub AddReceiptData(ByVal guidTable As Guid, ByVal strTableName As String, ByRef dsNewPrj As DataSet)
        ' Fills one income table with its ordinary rows. Each Receipts_RowInf row of that table
        ' whose RWSpecialRow is not 8 becomes one data row, in RWNo order, holding the literal
        ' values of its relations whose RTFormulaUse is 0.
        Dim rowNew As DataRow
        Dim rowRelation As DataRow
        Dim rowsRelation() As DataRow
        Dim rowRow As DataRow
        Dim rowsRow() As DataRow
        Dim nYear As Integer
        Dim nYearCount As Integer
        Dim strWhere As String
        Dim nNo As Integer
        Dim nLoop As Integer
        Dim obj As Object

        nYearCount = CInt(dsNewPrj.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))
        strWhere = String.Format("{0} = '{1}' And {2} <> {3}", "RSUID", guidTable, "RWSpecialRow", 8)
        rowsRow = dsNewPrj.Tables("Receipts_RowInf").Select(strWhere, "RWNo")
        nNo = 1
        For Each rowRow In rowsRow
            rowNew = dsNewPrj.Tables(strTableName).NewRow
            ' The data row reuses RWUID as its key, which matches it to its definition. RowNo is
            ' renumbered from 1 instead of copying RWNo.
            rowNew.Item("RowID") = rowRow.Item("RWUID")
            rowNew.Item("RowNo") = nNo
            ' Relations are read in RTCol order, and RTCol picks the target column.
            strWhere = String.Format("{0} = '{1}' And {2} = {3}", "RWUID", rowRow.Item("RWUID"), "RTFormulaUse", 0)
            rowsRelation = dsNewPrj.Tables("Receipts_RelationInf").Select(strWhere, "RTCol")

            For Each rowRelation In rowsRelation
                obj = rowRelation.Item("RTCol")
                Select Case obj
                    Case 2 'ctRECOL_Sign 
                        rowNew.Item("项目") = rowRelation.Item("RTFormula")
                    Case 3 'ctRECOL_EqualParam 
                        rowNew.Item("各年相等参数设置") = rowRelation.Item("RTFormula")
                    Case 4 'ctRECOL_Year
                        For nYear = 1 To nYearCount
                            ' An RTCol 4 value is converted through CDouble with 0.0 and written
                            ' into every year column, so all years start with the same amount.
                            rowNew.Item("第" & CStr(nYear) & "年") = CDouble(rowRelation.Item("RTFormula"), 0.0)
                        Next
                    Case 5 '以后年度
                        rowNew.Item("以后年度") = rowRelation.Item("RTFormula")

                    Case 6 '6:ctRECOL_LeftValue 
                        rowNew.Item("期末残余价值") = rowRelation.Item("RTFormula")
                    Case 7 'ctRECOL_ChangeValue
                        rowNew.Item("直接变现价值") = rowRelation.Item("RTFormula")
                End Select
            Next
            dsNewPrj.Tables(strTableName).Rows.Add(rowNew)
            nNo = nNo + 1
            'If the row allow to addChild Row
            If CInteger(rowRow.Item("RWIsAddChildRow"), 0) = -1 Then
                ' A row with RWIsAddChildRow -1 is followed by five placeholder child rows.
                ' Example: if the parent got RowNo 1, nNo is 2, the children get RowNo 2 to 6 with
                ' labels numbered 1 to 5, and nNo becomes 7 for the next definition row.
                For nLoop = nNo To nNo + 4
                    rowNew = dsNewPrj.Tables(strTableName).NewRow
                    rowNew.Item("RowID") = System.Guid.NewGuid()
                    rowNew.Item("RowNo") = nLoop
                    rowNew.Item("项目") = "新增子项目" & CStr(nLoop - nNo + 1)
                    ' Each child has a fresh GUID key. UpLevelRow holds the parent's RWUID, which
                    ' is also the parent data row's RowID.
                    rowNew.Item("UpLevelRow") = rowRow.Item("RWUID")
                    dsNewPrj.Tables(strTableName).Rows.Add(rowNew)
                Next
                nNo = nLoop
            End If

        Next

    End Sub

    '2.8.Add FixRow Data
    Public Sub AddReceiptFixRowData(ByRef dsNewPrj As DataSet)
        ' Fills Table_FixRow from every Receipts_RowInf row with RWSpecialRow 8, across all income
        ' tables, using the same RTCol mapping as AddReceiptData.
        Dim rowNew As DataRow
        Dim rowRelation As DataRow
        Dim rowsRelation() As DataRow
        Dim rowRow As DataRow
        Dim rowsRow() As DataRow
        Dim nYear As Integer
        Dim nYearCount As Integer
        Dim strWhere As String
        Dim obj As Object

        nYearCount = CInt(dsNewPrj.Tables("Receipts_CS").Rows(0).Item("CSForecastYearCount"))
        strWhere = String.Format("{0} = {1}", "RWSpecialRow", 8)
        rowsRow = dsNewPrj.Tables("Receipts_RowInf").Select(strWhere, "RWNo")
        For Each rowRow In rowsRow
            rowNew = dsNewPrj.Tables("Table_FixRow").NewRow
            rowNew.Item("RowID") = rowRow.Item("RWUID")
            ' Unlike AddReceiptData, RowNo keeps the definition's RWNo and RSUID records the
            ' owning table, because rows from several tables share this one table.
            rowNew.Item("RowNo") = rowRow.Item("RWNo")

            rowNew.Item("RSUID") = rowRow.Item("RSUID")
            strWhere = String.Format("{0} = '{1}' And {2} = {3}", "RWUID", rowRow.Item("RWUID"), "RTFormulaUse", 0)
            rowsRelation = dsNewPrj.Tables("Receipts_RelationInf").Select(strWhere, "RTCol")
            For Each rowRelation In rowsRelation
                obj = rowRelation.Item("RTCol")
                Select Case obj
                    Case 2     'ctRECOL_Sign = &H2 
                        rowNew.Item("项目") = rowRelation.Item("RTFormula")
                    Case 3     'ctRECOL_EqualParam = &H3 
                        rowNew.Item("各年相等参数设置") = rowRelation.Item("RTFormula")
                    Case 4     'ctRECOL_Year = &H4 
                        For nYear = 1 To nYearCount
                            rowNew.Item("第" & CStr(nYear) & "年") = CDouble(rowRelation.Item("RTFormula"), 0.0)
                        Next
                    Case 5     '以后年度
                        rowNew.Item("以后年度") = rowRelation.Item("RTFormula")
                    Case 6     'ctRECOL_LeftValue = &H6 
                        rowNew.Item("期末残余价值") = rowRelation.Item("RTFormula")
                    Case 7     'ctRECOL_ChangeValue= &H7 
                        rowNew.Item("直接变现价值") = rowRelation.Item("RTFormula")
                End Select
            Next
            dsNewPrj.Tables("Table_FixRow").Rows.Add(rowNew)
        Next


    End Sub
End Module
