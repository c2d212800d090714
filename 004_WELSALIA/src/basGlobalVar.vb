''' <summary>
''' Shared state for the current project: its file name, datasets, formula tables, version and
''' template, plus branch-company datasets and structures for each branch project's table and column
''' names, group setting items and single-table print entries. These are module-level fields, so
''' every form and routine reads and writes the same instances.
''' </summary>
Module basGlobalVar
    Public G_RegInfo As StructRegistryInfo
    Public G_MainForm As frmMain
    Public G_ProjectFileName As String
    Public G_DataSet As DataSet
    Public G_DataSetDg As DataSet   '固定资产别名：将打印部分数据存储在此数据集中，，自己添加（1.5.3）
    Public G_DataSet_Default As DataSet
    Public G_Formular As DataTable
    Public G_ReFormular As DataTable
    Public G_intVersion As Int32
    Public G_PrjUsedTemplate As String              '当前项目使用的模板

    Public G_PrintisLastDoc As Boolean = False  '是否刚打印完上一个文件，这个标志用于标识不用读命令行名称   |
    ''' <summary>
    ''' Bounds of 3 and 0 give a 4-by-1 array of Object slots, indexed 0 to 3 in the first dimension
    ''' and 0 in the second.
    ''' </summary>
    Public m_dZlTmp(3, 0) As Object         '当前帐表

    '分公司（非表一、表5）接口（1.4.9.0）

    Public G_DataSetGroup As DataSet
    Public G_DataSetFilialeT2 As DataSet  '科目代码直接对应
    Public G_DataSetFilialeT5 As DataSet  '科目代码直接对应
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until a ReDim sizes it.
    ''' </summary>
    Public G_FilialeProject() As StructFiliale  '各个分公司

    ''' <summary>
    ''' The column fields hold column letters, with defaults noted beside each, for the subject,
    ''' amount, adjustment and evaluation columns of a branch's table two and table five.
    ''' </summary>
    Public Structure StructFiliale
        Dim ProjectFileName As String
        Dim ProjectGuid As Guid
        Dim ProjectName As String
        Dim ProjectClient As String
        Dim ProjectEvaluateMode As String
        Dim ProjectT2Name As String     '表二名称
        Dim ProjectT2KMFldName As String    '表二科目字段名：默认B;返回列序
        Dim ProjectT2ZMFldName As String    '表二金额字段名：默认F
        Dim ProjectT2TZZMFldName As String  '表二调整字段名：默认H
        Dim ProjectT2PGFldName As String    '表二评估字段名：默认I
        Dim ProjectT5Name As String     '表5名称
        Dim ProjectT5KMFldName As String    '表5科目字段名：默认B
        Dim ProjectT5ZM1FldName As String   '表5金额一字段名：默认G（固定资产：M）
        Dim ProjectT5ZM2FldName As String   '表5金额二字段名：默认H（固定资产：N）
        Dim ProjectT5PG1FldName As String   '表5评估一名称：默认I（固定资产：N）
        Dim ProjectT5PG2FldName As String   '表5评估二名称：默认J }
        '分公司插入列，自动判断:    1: insert; 0;not   |
        Dim GroupAddFlag As Int32   '1:insert; 0;not   |
    End Structure
    '分公司设置的子项结构   |
    Public Structure StructGroupItem
        Dim RowGuid As Guid
        Dim ItemText As String
    End Structure
    '单独打印功能，在打印到一个表的时候需要的基本数据
    Public Structure StructPrintTable
        Dim TblUID As Guid              '表格对应的UID
        Dim objString As String         '对象描述
        Dim iIndex As Int32             '对应页码
    End Structure
End Module
