' Supplies helpers for industry and category records. GetIndustryID loads either the industry
' table or the category table through basDBInOut.GetTableData, filters it by name with a DataView,
' and returns the ID or code from the first matching row. AddBasicTables adds the empty equipment
' price table schema to a caller's DataSet, with string length limits from the DEF_FDSTR_MAXLEN
' constants and a Guid primary key.
Option Explicit On 

Imports ADODB

Module basGetIndustryID

    ''' <summary>
    ''' Maximum lengths applied as DataColumn.MaxLength to the text columns built in AddBasicTables.
    ''' </summary>
    Private Const DEF_FDSTR_MAXLEN4 As Integer = 4
    Private Const DEF_FDSTR_MAXLEN6 As Integer = 6
    Private Const DEF_FDSTR_MAXLEN8 As Integer = 8
    Private Const DEF_FDSTR_MAXLEN16 As Integer = 16
    Private Const DEF_FDSTR_MAXLEN32 As Integer = 32
    Private Const DEF_FDSTR_MAXLEN64 As Integer = 64
    Private Const DEF_FDSTR_MAXLEN128 As Integer = 128
    Private Const DEF_FDSTR_MAXLEN255 As Integer = 255
    Private Const DEF_FDSTR_MAXLEN1024 As Integer = 1024
    Private Const DEF_FDSTR_MAXLEN40 As Integer = 40


    ''' <summary>
    ''' Industry chooses the source: True reads 行业表 and returns 行业ID, while False reads 分类表 and
    ''' returns 分类代码.
    ''' </summary>
    Public Function GetIndustryID(ByVal strIndustryNm As String, ByVal Industry As Boolean) As String

        Dim objDataSet As New DataSet
        Dim alTableNames As ArrayList
        Dim strIndustryID As String
        alTableNames = New ArrayList()
        Dim objdataview As DataView = New DataView


        Try
            '行业信息表
            If Industry = True Then
                alTableNames.Add("行业表")
            Else
                alTableNames.Add("分类表")
            End If
            ' Only RET_SUCCESS binds the view to the loaded table.
            If (basDBInOut.GetTableData(basGlobalConst.strGBInfo, objDataSet, alTableNames) = RET_SUCCESS) Then
                With objdataview
                    If Industry = True Then
                        .Table = objDataSet.Tables("行业表")
                        ' Single quotes in the name are doubled so they stay inside the quoted
                        ' literal of the filter expression.
                        .RowFilter = "行业名='" & Replace(strIndustryNm, "'", "''") & " '"
                    Else
                        .Table = objDataSet.Tables("分类表")
                        .RowFilter = "分类名 ='" & Replace(strIndustryNm, "'", "''") & " '"
                    End If
                    .AllowDelete = True
                    .AllowEdit = True
                    .AllowNew = True
                End With

            End If
            ' When the view is unbound or the filter matches nothing, indexing row 0 throws; the
            ' Catch below ignores it, and the function returns Nothing.
            If Industry = True Then
                GetIndustryID = CType(objdataview(0)("行业ID"), String)

            Else
                ' An empty category name returns an empty string without indexing the view.
                If strIndustryNm <> "" Then
                    GetIndustryID = CType(objdataview(0)("分类代码"), String)

                Else
                    GetIndustryID = ""
                End If

            End If

        Catch ex As Exception

        Finally
            ' Both the DataSet and the view are disposed on every path, including after a caught
            ' exception.
            objDataSet.Dispose()
            objdataview.Dispose()
            objdataview = Nothing
            objDataSet = Nothing
        End Try
    End Function

    Public Sub AddBasicTables(ByRef dsNew As DataSet)
        ' Double 类型不支持最大长度设置；
        ' DateTime，根本不支持“设置最大长度”功能；
        ' Guid，根本不支持“设置最大长度”功能；
        Dim objDataTable As DataTable
        Dim objdataColumn As DataColumn

        ' Tables.Add throws if dsNew already holds a table with this name, so calling this twice
        ' on the same DataSet fails.
        objDataTable = dsNew.Tables.Add("设备价格信息")
        objdataColumn = objDataTable.Columns.Add("行业ID", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN8
        objdataColumn = objDataTable.Columns.Add("分类代码", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN8
        objdataColumn = objDataTable.Columns.Add("产品名称", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN128
        objdataColumn = objDataTable.Columns.Add("规格型号", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN64
        objdataColumn = objDataTable.Columns.Add("主要参数", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN255
        objdataColumn = objDataTable.Columns.Add("参考价格", GetType(Double))
        objdataColumn = objDataTable.Columns.Add("备注", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN255
        objdataColumn = objDataTable.Columns.Add("生产厂家", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN128
        objdataColumn = objDataTable.Columns.Add("通讯地址", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN128
        objdataColumn = objDataTable.Columns.Add("邮编", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN6
        objdataColumn = objDataTable.Columns.Add("联系电话", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN32
        objdataColumn = objDataTable.Columns.Add("传真", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN32
        objdataColumn = objDataTable.Columns.Add("联系人", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN16
        objdataColumn = objDataTable.Columns.Add("入库时间", GetType(String))
        objdataColumn.MaxLength = DEF_FDSTR_MAXLEN4
        objdataColumn = objDataTable.Columns.Add("编号", GetType(Guid))
        ' With 编号 as the primary key, each row needs a unique, non-null Guid in that column.
        objDataTable.PrimaryKey = New DataColumn() {objDataTable.Columns("编号")}
    End Sub


End Module
