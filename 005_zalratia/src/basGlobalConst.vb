''' <summary>
''' Holds the table and column names, database file paths and status codes shared by the other
''' modules, which compare clsAccessDB and helper results against RET_SUCCESS.
''' </summary>
Module basGlobalConst

    Public Const strIndustryTblNm As String = "行业表"
    Public Const strCategoryTblNm As String = "分类表"
    Public Const strDeviceInfoTblNm As String = "设备价格信息"
    Public Const strNational As String = "国标库"

    Public Const strIndtryID As String = "行业ID"
    Public Const strCtgryID As String = "分类代码"
    Public Const strPrductNm As String = "产品名称"
    Public Const strSpecType As String = "规格型号"
    Public Const strPrmt As String = "主要参数"
    Public Const strPrice As String = "参考价格"
    Public Const strRemark As String = "备注"

    Public Const strFactory As String = "生产厂家"
    Public Const strAddress As String = "通讯地址"
    Public Const strPostNo As String = "邮编"
    Public Const strTel As String = "联系电话"
    Public Const strFax As String = "传真"
    Public Const strContactor As String = "联系人"

    Public Const strData As String = "入库时间"

    Public Const strNo As String = "编号"
    Public Const strIndstyNm As String = "行业名"
    Public Const strCtgoyNm As String = "分类名"

    ''' <summary>
    ''' Same text as strDeviceInfoTblNm.
    ''' </summary>
    Public Const TABLE_NAME As String = "设备价格信息"


    ''' <summary>
    ''' Success is 0 and the two failure codes differ in sign, so callers test with &lt;&gt;
    ''' RET_SUCCESS to catch both.
    ''' </summary>
    Public Const RET_SUCCESS As Integer = 0 '操作成功
    Public Const RET_FAILED As Integer = 1 '操作失败
    Public Const RET_ERROR As Integer = -1 '发生异常错误

    ''' <summary>
    ''' These paths are fixed from the current directory when the module's fields are initialized,
    ''' so a later directory change does not move them; strDeviceInfo and strDeviceInfoDB name the
    ''' same file.
    ''' </summary>
    Public strDeviceInfo As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, strDeviceInfoTblNm & ".mdb")
    Public strGBInfo As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, strNational & ".mdb")

    Public strDeviceInfoDB As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, strDeviceInfoTblNm & ".mdb")


End Module
