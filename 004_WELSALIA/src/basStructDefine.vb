''' <summary>
''' Declares plain data structures that the rest of the program fills and passes around: project
''' file details, saved settings and window layout, subtotal rows tied to a grid, undo records for
''' cell edits, colour data for pending entries, formula backups from worksheets, and income row
''' lists. The module holds no methods, so the structures share no state and need no call order.
''' Being Structures, they are copied field by field on assignment. Their array, Object and grid-row
''' fields copy only the reference, so two copies still point to the same underlying array or
''' object.
''' </summary>
Module basStructDefine
#Region "结构体定义"
    ''' <summary>
    ''' A value type whose string fields are Nothing until assigned. A freshly declared instance
    ''' therefore has no file name, password or template until code sets them.
    ''' </summary>
    Public Structure StructProjectInfo
        '工程信息结构体
        Public strPrjFileName As String            '工程信息文件名
        Public strPrjSubjectNo As String           '科目编号
        Public strPrjSubjectName As String         '科目名称
        Public strPrjAssetFirm As String           '资管公司
        Public strPrjFunctionary As String         '制表人
        Public intPrjVersion As Integer            '版本号
        Public strPrjPassword As String            '密码
        Public strPrjUsedTemplate As String        '所用模板
        Public guidTEUID As Guid                   '管理人ID
        Public strPIInstitution As String          '主管单位
        ''' <summary>
        ''' This version is held as text, while intPrjVersion is an Integer, so the two cannot be
        ''' compared without a conversion.
        ''' </summary>
        Public strTeversion As String              '所用版本(不是工程版本，而是标准表版本号)
        Public guidPIUID As Guid                   '资产管理公司的ID(也就是子公司的四级编码)
    End Structure

    ''' <summary>
    ''' Groups every persisted user setting into one value, so passing it by value hands over a
    ''' snapshot of the scalar settings. The intCustomColors array is still shared with the
    ''' original, because only its reference is copied.
    ''' </summary>
    Public Structure StructRegistryInfo
        '注册表信息结构体
        Public strVersion As String                '软件版本信息
        Public strWindowShowMode As String         '窗口是否按比例显示
        Public intWindowLeft As Integer            '窗口缩放比例
        Public intWindowTop As Integer             '窗口缩放比例
        Public intWindowHeight As Integer          '窗口缩放比例
        Public intWindowWidth As Integer           '窗口缩放比例

        ''' <summary>
        ''' The recent-file history is four separate fields rather than an array, so lengthening the
        ''' list means adding fields and updating every place that reads them.
        ''' </summary>
        Public strRecentFileList1 As String        '最近使用的文件信息
        Public strRecentFileList2 As String        '最近使用的文件信息
        Public strRecentFileList3 As String        '最近使用的文件信息
        Public strRecentFileList4 As String        '最近使用的文件信息
        Public strSysPassword As String            '软件密码
        Public strSysRunPath As String             '运行目录
        Public strSysDataPath As String            '数据存储目录

        Public intSysRemarkLine As Integer         '备注栏行数

        ''' <summary>
        ''' These five colours and the five DG colours below are stored as Integer values rather
        ''' than Color objects, so any drawing code has to convert them.
        ''' </summary>
        Public intSysGroundColor1 As Integer       '基础数据颜色
        Public intSysGroundColor2 As Integer       '人工录入颜色
        Public intSysGroundColor3 As Integer       '经公式调整颜色
        Public intSysGroundColor4 As Integer       '经人工调整颜色
        Public intSysGroundColor5 As Integer       '经锁定颜色

        Public intSysGroundDGColorA As Integer     '待定数据颜色
        Public intSysGroundDGColorB As Integer     '人工数据颜色
        Public intSysGroundDGColorC As Integer     '未定主体颜色
        Public intSysGroundDGColorD As Integer     '缺字数据颜色
        Public intSysGroundDGColorE As Integer     '新行颜色

        Public intDGDateColor As Integer           '待定时间更新时为绿色
        Public intSysWordColor As Integer          '文字颜色，系统只设一种：黑色

        Public intSysDataGroup As Integer          '数据对齐时，保留小数点
        Public intSysValuePrecision As Integer     '显示数据小数点，默认为2
        Public intSysCapitalColor As Integer       '大小写
        Public intSysDataExistColor As Integer     '对数据的存在性验证是否按颜色来验证的标志

        Public intSysBackupMode As Integer         '系统备份方式
        Public intSysBackupRecords As Integer      '每次备份记录数
        Public strSysBackupPath As String          '备份路径
        Public intSysBackupTimeinterval As Integer '备份时间间隔
        Public intSysIsDuebackup As Integer        '是否到期备份
        Public intSysIsAutoBackup As Integer       ' 自动转存

        Public intSysAutoReduce As Integer         '公式自动简化
        Public intSysSubtotal As Integer           '自动小计维护
        Public intSysExegesis As Integer           '注释不计算
        Public intSysDotZero As Integer            '零值不显示
        Public intSysZero As Integer               '不显示零

        Public intSysPageFormat As Integer         '页面格式
        Public intSysPageRange As Integer          '页面范围
        Public intSysGraph As String               '图示
        Public strSysGraphPath As String           '图片路径
        Public intSysGraphPositionX As Integer     '图片位置
        Public intSysGraphPositionY As Integer     '图片位置
        Public intSysGraphHeight As Integer        '图片大小
        Public intSysGraphWidth As Integer         '图片大小
        Public intLock As Integer                  '锁定

        Public intSysReArrangeType As Integer      '新行增加小计后重排流计方式


        Public strPIJuridicalPerson As String      '法人ID
        Public strPIInstitution As String          '法人单位

        '标准表文件生成后的默认存放目录
        Public strDocumentPath As String
        '标准表基础数据文件的目录(当标准表数据发生改变时的提示用)
        Public strTemplatePath As String
        '公式调节框中自定义颜色设置
        Public intCustomColors As Integer()

#Region "临时注册表项"
        ''' <summary>
        ''' These path fields sit in the same structure as the persisted settings, so a copy of the
        ''' structure carries them along too.
        ''' </summary>
        Public strIESysRunPath As String           '数据存储目录
        Public strGZDGDataPath As String           '数据存储目录
        Public strGZDGRunPath As String            '运行目录
        Public strHelpPath As String
#End Region

#Region "多选框全选等选择的保存"
        Public intChkDagouflg As Integer           '多选框全选项(待定主体是否复选框打勾;追遗漏项)
        Public intChkDgflg As Integer              '多选框全选项(待定主体追遗漏项)
        Public intChkAutoRunFrmData As Integer     '多选框全选项(自动使用历史数据)
        Public intChkSelectAllPr As Integer        '多选框全选项(全选报表)
#End Region

#Region "工具栏中的selectedcombo和刚才的多选保持一致的变量"
        Public intchkZhushiColor As Integer        '多选框全选项(是否按照注释形状显示)
        Public intchkPrintEachObj As Integer       '多选框全选项(打印)
#End Region

#Region "联合开发、备份软件功能"
        Public intIsUnionPrj As Integer           '是否从联合开发模式启动软件
        Public intIsDoBkDoc As Integer            '是否使用压缩包 0--未使用  1--从调用
#End Region

        Public strMoneyType As String             '金额单位 万元、亿元
        Public strMoneyTypeW As String            '金额单位 w元、y元

    End Structure


    ''' <summary>
    ''' Links a subtotal value to a grid row. Because C1Row is a reference to a live C1FlexGrid row,
    ''' every copy of this structure refers to the same row. RowGuid is an Object, so comparing it
    ''' with a Guid needs an explicit type check or conversion.
    ''' </summary>
    Public Structure StructSubTotal
        Public intSubTotal As Integer
        '原为Guid，为了能兼容合并表GSXX主表对象，所以设置为Object
        Public RowGuid As Object
        Public C1Row As C1.Win.C1FlexGrid.Row
    End Structure

    ''' <summary>
    ''' Describes one edit as a rectangle running from (intRow, intCol) to (intRowSel, intColSel),
    ''' together with the text before and after. For a single cell, the start and end coordinates
    ''' are equal.
    ''' </summary>
    Public Structure StructUndoCell
        Public intRow As Integer          '改动单元开始行坐标
        Public intCol As Integer          '改动单元开始列坐标
        Public intRowSel As Integer       '改动单元结束行坐标
        Public intColSel As Integer       '改动单元结束列坐标
        Public strTextBef As String       '改动前的文本信息
        Public strTextAft As String       '改动后的文本信息
        Public intIndex As Integer        '改动类别索引
        Public intInfection As Integer
        ''' <summary>
        ''' These two Object fields hold references, so storing the record keeps the referenced
        ''' objects alive and shares them, rather than holding independent copies.
        ''' </summary>
        Public objInfection1 As Object
        Public objInfection2 As Object
        Public strRowGuid As String       '恢复行
        Public iRowState As Integer       '恢复行状态
    End Structure


    ''' <summary>
    ''' iDGBackCol is Nothing until it is allocated with ReDim or assigned an array. Copies of this
    ''' structure share that array, so changing a colour through one copy is visible through the
    ''' others.
    ''' </summary>
    Public Structure StructdgDateInfo
        Public iCount As Integer
        Public guidID As Guid
        Public strDGName As String
        Public strDGType As String
        Public iDGBackCol() As Integer
    End Structure

    ''' <summary>
    ''' A worksheet cell is identified only by the sheet name and the row and column together. The
    ''' same coordinates on another sheet name describe a different formula.
    ''' </summary>
    Public Structure StructFormulaBak_Xls
        Public intSerialNo As Integer                        '序号
        Public strSheetName As String                        '工作表名
        Public intSheetRowPos As Integer                     '行坐标
        Public intSheetColPos As Integer                     '列坐标
        Public strFormulaText As String                      '公式
    End Structure

    ''' <summary>
    ''' Row IDs and row numbers are held in two separate arrays, each Nothing until allocated. Any
    ''' pairing by index between them has to be maintained by the code that fills them, since the
    ''' structure itself does not enforce equal lengths.
    ''' </summary>
    Structure StructIncomeGDH
        Public guidRowID() As Guid                                       '行ID,Local ID
        Public intRowNo() As Integer                                     '行号,收入待定行数据
    End Structure
#End Region

End Module
