' Constants for Excel import and export: column positions of the "OriFormulaBak" formula backup
' sheet, hidden and data row numbers for worksheets, the cover sheet layout and marker strings,
' row flag codes, and a row range template.
Partial Module basExcelIO

    ''' <summary>
    ''' Backup sheet columns, in order: sequence number, sheet name, row position, column position
    ''' and formula text.
    ''' </summary>
    Private Const FORMULABAK_COL1_NUM As Short = 1
    Private Const FORMULABAK_COL2_SHEETNAME As Short = 2
    Private Const FORMULABAK_COL3_SHEETROWPOS As Short = 3
    Private Const FORMULABAK_COL4_SHEETCOLPOS As Short = 4
    Private Const FORMULABAK_COL5_FORMULATEXT As Short = 5

    Public Const FORMULABAK_SHEET_NAME As String = "OriFormulaBak"

    ''' <summary>
    ''' Row 3 has no HIDEROW constant; 3 is the value of SPECIAL_ROW_FlAG_YXH_HZ.
    ''' </summary>
    Private Const XLS_WORKSHEET_HIDEROW1 As Short = 1
    Private Const XLS_WORKSHEET_HIDEROW2 As Short = 2
    Private Const XLS_WORKSHEET_HIDEROW4 As Short = 4
    Private Const XLS_WORKSHEET_HIDEROW5 As Short = 5
    Private Const XLS_WORKSHEET_HIDEROW6 As Short = 6
    Private Const XLS_WORKSHEET_HIDEROW7 As Short = 7

    ''' <summary>
    ''' Data begins on row 7, the same row as XLS_WORKSHEET_HIDEROW7.
    ''' </summary>
    Private Const BEGINDATAROW_INEXCEL As Integer = 7

    Private Const SPECIAL_ROW_FlAG_YXH_HZ As Integer = 3

    '封面sheet用到的常量
    Private Const XLS_COVER_TTTLECOL As Short = 1
    Private Const XLS_COVER_PRJINFCOL As Short = 2
    Private Const XLS_COVER_RPTTYPECOL As Short = 3

    Private Const XLS_COVER_NAME As String = "报表封面"

    Private Const XLS_COVER_HIDEROW0 As Short = 1
    Private Const XLS_COVER_HIDEROW1 As Short = 2
    Private Const XLS_COVER_TITLEROW As Short = 3

    ''' <summary>
    ''' Cover information rows run from 7 to 22, three rows apart.
    ''' </summary>
    Private Const XLS_COVER_PRJNAMEROW As Short = 7

    Private Const XLS_COVER_PRJCLIENTROW As Short = 10

    Private Const XLS_COVER_PRJASSETFIRMROW As Short = 13

    Private Const XLS_COVER_PRJBENCHMARKMROW As Short = 16

    Private Const XLS_COVER_PRJINSTITUTIONROW As Short = 19

    Private Const XLS_COVER_FILLDATEROW As Short = 22

    Private Const XLS_COVER_INFO_DENOTE_SBB As String = "VelsaniaZCPG_SBB"
    Private Const XLS_COVER_INFO_DENOTE_MXB As String = "VelsaniaZCPG_MXB"
    ''' <summary>
    ''' Evaluates to "VelsaniaZCPG_MXB_Income", which starts with the MXB marker.
    ''' </summary>
    Private Const XLS_COVER_INFO_DENOTE_MXB_INCOME As String = XLS_COVER_INFO_DENOTE_MXB + "_Income"

    '隐藏的字符行用到的常量
    Private Const ROWHEIGHT_COLHEAD As Double = 25

    ''' <summary>
    ''' NOTDATA and NOTDATA_SAVECOL share the value 255, so the flag value alone cannot tell them
    ''' apart.
    ''' </summary>
    Private Const XLS_ROWFLAG_NOTDATA As Short = 255
    Private Const XLS_ROWFLAG_FIXROW As Short = 254
    Private Const XLS_ROWFLAG_NOTDATA_SAVECOL As Short = 255

    ''' <summary>
    ''' The placeholders take row numbers, and the range spans column A to IV, which is column 256.
    ''' </summary>
    Private Const XLS_ARRAYRANGE_CONST As String = "A{0}:IV{1   }"

End Module
