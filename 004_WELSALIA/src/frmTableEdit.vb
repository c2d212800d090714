' Shows the project's table list in an MDI child form and lets the user open a table in the
' structure designer, restore a table's default structure, or rename its description. Load picks
' the grid view from m_intFormStyle, which the style constructor sets. Load then registers menu
' buttons whose ids come back through MyBase.Button_Click. SizeChange lays out the two user
' controls below PanelTool and runs again on resize and on visibility changes. Every action reads
' and writes the shared G_DataSet, G_DataSet_Default and G_ProjectFileName, and saves through
' SavePrj.
Option Strict Off
Option Explicit On

Imports WELSALIA.basGlobalVar
Public Class frmTableEdit
    Inherits WELSALIA.FrmMdiChild

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
    End Sub

    Private WithEvents m_ProcessTBDSN As Process

    ''' <summary>
    ''' Pixel margin kept between the controls and the form edges. DEFAULT_SHOT_WIDTH is the fixed
    ''' width UserCtlshotData gets when UserCtrlDatacbf is also visible.
    ''' </summary>
    Public UNIT_MAGIN As Integer = 10
    Public DEFAULT_SHOT_WIDTH As Integer = 220

    Const QUICK_SBBZB = 1
    Const QUICK_SBBDR = 2
    Const QUICK_DATAOUT = 3
    Const QUICK_DATAIN = 4
    Const QUICK_SJF = 5
    Const QUICK_PRJ_MERGE = 6
    Const QUICK_GROUP = 7
    Const QUICK_ADJUST = 8


    Const QUICK_STR_SBBZB = "申报表导出"
    Const QUICK_STR_SBBDR = "申报表导入"
    Const QUICK_STR_DATAOUT = "数据导出"
    Const QUICK_STR_DATAIN = "数据导入"
    Const QUICK_STR_SJF = "市价法"
    Const QUICK_STR_PRJ_MERGE = "项目合并"
    Const QUICK_STR_GROUP = "集团公司"
    Const QUICK_STR_ADJUST = "清查调整汇总"

    Const SELECT_ALL_BUTTON As String = "全选"
    Const SELECT_CANCEL_BUTTON As String = "取消选择"
    Const OPEN_SELECT_TABLES_BUTTON As String = "编辑所选表"
    Const DEFAULT_TABLES_BUTTON As String = "恢复默认结构"
    Const TABLES_NAME_BUTTON As String = "表名修改"

    ''' <summary>
    ''' Ids returned by MyBase.Button_Click. Load registers only ids 3 to 5 with AddMenuBtn.
    ''' </summary>
    Const SELECT_ALL_TABLE = 1
    Const SELECT_CANCEL = 2
    Const OPEN_SELECT_TABLES = 3
    Const DEFAULT_TABLES = 4
    Const TABLES_NAME = 5

    Private Const MSGTITLE_ZCPG As String = "资产评估系统"

    Private Sub frmTableEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Filling the parent makes Me.Width and Me.Height the client area, so SizeChange can size
        ' the children from them.
        Me.Dock = DockStyle.Fill

        SizeChange()

        If Not G_DataSet Is Nothing Then
            ' The table-edit style lists TableInf and the receipt style lists Receipts_Inf. With
            ' no dataset loaded the grid is left as designed, but the menu buttons are still
            ' added.
            If Me.m_intFormStyle = FORM_TABLE_EDIT Then
                Me.UserCtrlDatacbf.ShowTableView(G_DataSet.Tables("TableInf"), False)
            ElseIf Me.m_intFormStyle = FORM_RECEIPT Then
                Me.UserCtrlDatacbf.LblHeadName.Text = "收益法"
                Me.UserCtrlDatacbf.ShowReceiptTBView(G_DataSet.Tables("Receipts_Inf"))
            End If
        End If

        AddMenuBtn(OPEN_SELECT_TABLES_BUTTON, False, OPEN_SELECT_TABLES)
        AddMenuBtn(DEFAULT_TABLES_BUTTON, False, DEFAULT_TABLES)
        AddMenuBtn(TABLES_NAME_BUTTON, False, TABLES_NAME)

    End Sub


    'Constructor
    Public Sub New(ByVal style As Integer)
        ' Me.New() runs InitializeComponent first. The style must be stored before Load, because
        ' Load and every button handler branch on it.
        Me.New()
        Me.m_intFormStyle = style
    End Sub

    ''' <summary>
    ''' Places UserCtlshotData on the left and UserCtrlDatacbf beside it, each filling the height
    ''' under PanelTool less two margins. With a form 1000 wide and both controls visible: shot
    ''' Left=10 and Width=220; cbf Left=10+220+10=240 and Width=1000-240-10=750. If only one control
    ''' is visible, it gets Width-20. The cmdShowshot and cmdShowCBF check states are set from
    ''' visibility so the menu matches the layout.
    ''' </summary>
    Public Sub SizeChange()

        If Me.UserCtlshotData.Visible = True Then
            Me.UserCtlshotData.Left = UNIT_MAGIN
            Me.UserCtlshotData.Top = Me.PanelTool.Height + Me.PanelTool.Top + UNIT_MAGIN
            If Me.UserCtrlDatacbf.Visible = False Then
                Me.UserCtlshotData.Width = Me.Width - UNIT_MAGIN * 2
            Else
                Me.UserCtlshotData.Width = DEFAULT_SHOT_WIDTH
            End If

            Me.UserCtlshotData.Height = Me.Height - Me.PanelTool.Height - Me.PanelTool.Top - UNIT_MAGIN * 2
            Me.cmdShowshot.Checked = True
        Else
            Me.cmdShowshot.Checked = False
        End If
        If Me.UserCtrlDatacbf.Visible = True Then
            Me.UserCtrlDatacbf.Top = Me.PanelTool.Height + Me.PanelTool.Top + UNIT_MAGIN
            If Me.UserCtlshotData.Visible = True Then
                Me.UserCtrlDatacbf.Left = Me.UserCtlshotData.Left + Me.UserCtlshotData.Width + UNIT_MAGIN
                Me.UserCtrlDatacbf.Width = Me.Width - Me.UserCtrlDatacbf.Left - UNIT_MAGIN
            Else
                Me.UserCtrlDatacbf.Left = UNIT_MAGIN
                Me.UserCtrlDatacbf.Width = Me.Width - UNIT_MAGIN * 2
            End If

            Me.UserCtrlDatacbf.Height = Me.Height - Me.PanelTool.Height - Me.PanelTool.Top - UNIT_MAGIN * 2
            Me.cmdShowCBF.Checked = True
        Else
            Me.cmdShowCBF.Checked = False
        End If

        ' Invalidate followed by Update forces an immediate repaint instead of waiting for the
        ' message queue.
        UserCtrlDatacbf.Invalidate()
        Me.Invalidate()
        Me.Update()

    End Sub

    ''' <summary>
    ''' This is wired to UserCtrlDatacbf's VisibleChanged, so hiding or showing the table list from
    ''' cmdShowCBF reflows UserCtlshotData to full width or back to 220.
    ''' </summary>
    Private Sub UserCtlshotData_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserCtrlDatacbf.VisibleChanged
        SizeChange()
    End Sub

    Private Sub frmTableEdit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim nPoint As Point
        nPoint.X = e.X
        nPoint.Y = e.Y
        ' Only right clicks on the form's own surface reach this handler. The menu opens at the
        ' click point, in form coordinates.
        If e.Button = MouseButtons.Right Then
            C1ContextMenu.ShowContextMenu(Me, nPoint)
        End If


    End Sub


    Private Sub cmdShowCBF_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowCBF.Click
        ' Hide and Show raise VisibleChanged, which reruns SizeChange, and that updates
        ' cmdShowCBF.Checked.
        If UserCtrlDatacbf.Visible Then
            UserCtrlDatacbf.Hide()
        Else
            UserCtrlDatacbf.Show()
        End If
    End Sub



    Private Sub frmTableEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        SizeChange()
    End Sub



    ''' <summary>
    ''' The clicked item is highlighted first. Only QUICK_GROUP opens anything, a child form of kind
    ''' 20. The SBBZB and SBBDR cases and the final line clear the main form's status label, so
    ''' every click ends with it cleared.
    ''' </summary>
    Private Sub UserCtlshotData_Button_Click(ByVal intClick As Integer) Handles UserCtlshotData.Button_Click
        Dim ParentMdiChid As frmMain = MdiParent
        UserCtlshotData.SetActiveLab(intClick)

        Select Case intClick

            Case QUICK_SBBZB
                ParentMdiChid.lblStatus2.ResetText()

            Case QUICK_SBBDR
                ParentMdiChid.lblStatus2.ResetText()

            Case QUICK_DATAOUT

            Case QUICK_DATAIN

            Case QUICK_SJF

            Case QUICK_PRJ_MERGE

            Case QUICK_GROUP
                ParentMdiChid.CreateChildForm(20, Nothing, 0, 0, 0, False, False, True)
            Case QUICK_ADJUST


        End Select
        G_MainForm.lblStatus2.ResetText()

    End Sub

    Private Sub frmTableEdit_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Any activation returns the child to Normal, so it never stays minimized or maximized
        ' while focused.
        Me.WindowState = FormWindowState.Normal
    End Sub


    ''' <summary>
    ''' Only repaints. The grid is not rebuilt from G_DataSet here.
    ''' </summary>
    Public Sub RefreshTableList()
        Me.Invalidate()
        Me.Update()
    End Sub

    ''' <summary>
    ''' Tag carries the TBUID, but the table code is read from column 2 of the grid's current row,
    ''' so the selected grid row must match the clicked node. TableInf rows with TBType 0 are
    ''' rejected with a message. Otherwise the designer starts, and only in table-edit style. The
    ''' wait cursor is reset on both paths.
    ''' </summary>
    Private Sub UserCtrlDatacbf_TreeNodeSelect(ByVal Tag As Object) Handles UserCtrlDatacbf.TreeNodeSelect
        Dim drSearch As DataRow
        Dim strTBUID As String = Tag.ToString
        Dim drSerchTmp() As DataRow
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim ParentMdiChid As frmMain = Me.ParentForm

        Dim intRowSel As Integer = UserCtrlDatacbf.c1FlexData.Row
        Dim strTableCode As String = UserCtrlDatacbf.c1FlexData(intRowSel, 2).ToString.Trim

        ' The filter matches on the exact TBUID text, and the first match is used.
        drSerchTmp = G_DataSet.Tables("TableInf").Select("TBUID='" + strTBUID.ToString + "'  ", "TBUID")
        If drSerchTmp.Length > 0 Then
            drSearch = drSerchTmp(0)
        End If

        If drSearch.Item("TBType") = 0 Then
            MsgBox("汇总表无法修改结构。", MsgBoxStyle.Information)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If Me.m_intFormStyle = FORM_TABLE_EDIT Then
            ParentMdiChid.StartProcTblDesignEX(strTBUID, strTableCode)
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub frmTableEdit_Button_Click(ByVal intClick As Integer) Handles MyBase.Button_Click
        Dim intI As Integer = 0

        Select Case intClick
            Case SELECT_ALL_TABLE
                ' Sets or clears the check column given by G_RegInfo.intChkDagouflg on every grid
                ' row, row 0 included.
                For intI = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                    Me.UserCtrlDatacbf.c1FlexData.Cols(G_RegInfo.intChkDagouflg)(intI) = True
                Next

            Case SELECT_CANCEL
                For intI = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
                    Me.UserCtrlDatacbf.c1FlexData.Cols(G_RegInfo.intChkDagouflg)(intI) = False
                Next

            ' Works on the grid's current row only, not the checked rows. Column 1 holds the TBUID
            ' and column 2 the table code, and it follows the same TBType check and designer
            ' launch as TreeNodeSelect.
            Case OPEN_SELECT_TABLES

                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                Dim ParentMdiChid As frmMain = Me.ParentForm

                Dim intRowSel As Integer = Me.UserCtrlDatacbf.c1FlexData.Row
                Dim strTBUID As String = Me.UserCtrlDatacbf.c1FlexData(intRowSel, 1).ToString
                Dim strTableCode As String = Me.UserCtrlDatacbf.c1FlexData(intRowSel, 2).ToString.Trim

                Dim drSerchTmp() As DataRow
                Dim drSearch As DataRow
                drSerchTmp = G_DataSet.Tables("TableInf").Select("TBUID='" + strTBUID.ToString + "'  ", "TBUID")
                If drSerchTmp.Length > 0 Then
                    drSearch = drSerchTmp(0)
                End If
                If drSearch.Item("TBType") = 0 Then
                    MsgBox("汇总表无法修改结构。", MsgBoxStyle.Information)
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End If

                If Me.m_intFormStyle = FORM_TABLE_EDIT Then
                    ParentMdiChid.StartProcTblDesignEX(strTBUID, strTableCode)
                End If

                Me.Cursor = System.Windows.Forms.Cursors.Default
            ' Restores one table to its default schema, keeping as much of its data as column
            ' names allow. If the FieldInf rows for the TBUID equal the default rows, it reports
            ' that nothing changed and stops before asking.
            Case DEFAULT_TABLES
                Dim blnCheaked As Boolean = False
                Dim drDefault() As DataRow
                Dim drSearch() As DataRow
                Dim drTmp As DataRow
                Dim strTitle As String

                Dim intRowSel As Integer = Me.UserCtrlDatacbf.c1FlexData.Row
                Dim strTBUID As String = Me.UserCtrlDatacbf.c1FlexData(intRowSel, 1).ToString

                drSearch = G_DataSet.Tables("FieldInf").Select("TBUID='" + strTBUID.ToString + "'  ", "TBUID")
                drDefault = G_DataSet_Default.Tables("FieldInf").Select("TBUID='" + strTBUID.ToString + "'  ", "TBUID")

                blnCheaked = CheakTableEdit(drSearch, drDefault)
                If Not blnCheaked Then
                    MsgBox("该表结构没有被更改过。", MsgBoxStyle.Information)
                    Exit Sub
                End If

                ' Only Yes proceeds. No and Cancel leave everything untouched.
                Select Case MsgBox("恢复默认结构后，被更改过字段名的数据可能会丢失，是否要继续？" + Chr(13) + "如果要保留数据请先将数据以EXCEL的方式导出，恢复完成以后再进行导入。", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Information)
                    Case MsgBoxResult.Yes

                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                        Dim ParentMdiChid As frmMain = Me.ParentForm
                        Dim drTmp2 As DataRow
                        Dim intI2 As Integer
                        Dim intI3 As Integer
                        Dim strSearch As String
                        Dim dbSaveTmp As DataTable

                        intRowSel = Me.UserCtrlDatacbf.c1FlexData.Row
                        strTBUID = Me.UserCtrlDatacbf.c1FlexData(intRowSel, 1).ToString

                        Dim drSearch2() As DataRow
                        Dim drDeletRows() As DataRow

                        ' Delete only marks the rows. They leave FieldInf when AcceptChanges runs
                        ' after the first full save.
                        drSearch = G_DataSet.Tables("FieldInf").Select("TBUID='" + strTBUID.ToString + "'  ", "TBUID")
                        For Each drTmp In drSearch
                            drTmp.Delete()
                        Next

                        drDefault = G_DataSet_Default.Tables("FieldInf").Select("TBUID='" + strTBUID.ToString + "'  ", "TBUID")
                        For Each drTmp In drDefault
                            drTmp2 = G_DataSet.Tables("FieldInf").NewRow
                            ' Values are copied by column index, so both datasets' FieldInf tables
                            ' must have the same column order.
                            For intI = 0 To G_DataSet.Tables("FieldInf").Columns.Count - 1
                                drTmp2(intI) = drTmp(intI)
                            Next
                            G_DataSet.Tables("FieldInf").Rows.Add(drTmp2)
                        Next

                        Dim DataBase As New clsAccessDB

                        ' The TableInf row's TBUName names the per-table DataTable in both
                        ' datasets. Exactly one match is required to set strTitleTmp.
                        drSearch = G_DataSet.Tables("TableInf").Select("TBUID='" + strTBUID.ToString + "'  ")
                        Dim strTitleTmp As String
                        If drSearch.Length = 1 Then
                            drTmp = drSearch(0)
                            strTitleTmp = drTmp.Item("TBUName")
                            strTitleTmp = strTitleTmp.Trim
                        End If

                        ' The current rows are snapshotted before the table is removed, so
                        ' DataCopy can put them back into the new schema.
                        dbSaveTmp = G_DataSet.Tables(strTitleTmp).Copy

                        G_DataSet.Tables.Remove(strTitleTmp)

                        Dim dbSaveDefault = G_DataSet_Default.Tables(strTitleTmp).Copy

                        ' The copy brings both the default columns and any rows the default table
                        ' holds. The old rows are appended to these.
                        G_DataSet.Tables.Add(dbSaveDefault)

                        ' The CREATE command is built from the default table's schema, and
                        ' SteTableDefault applies it to the project file. A nonzero result throws,
                        ' and nothing here catches it, so the steps that follow are skipped.
                        Dim strsql = DataBase.GetSqlCrateCmd(G_DataSet_Default.Tables(strTitleTmp))
                        If SteTableDefault(G_ProjectFileName, G_DataSet.Tables(strTitleTmp), strsql, strTitleTmp, False) <> 0 Then
                            Throw New System.Exception
                        End If

                        ' Saving the whole dataset and then calling AcceptChanges commits the
                        ' FieldInf deletes and inserts before RelationInf is touched.
                        If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                            Throw New System.Exception
                        End If
                        G_DataSet.AcceptChanges()

                        ' RelationInf rows for the table are swapped for the default ones in the
                        ' same way as FieldInf, copied by column index.
                        drSearch = G_DataSet.Tables("RelationInf").Select("TBUID='" + strTBUID.ToString + "'  ")
                        For Each drTmp In drSearch
                            drTmp.Delete()
                        Next

                        drSearch2 = G_DataSet_Default.Tables("RelationInf").Select("TBUID='" + strTBUID.ToString + "'  ")

                        For Each drTmp In drSearch2
                            drTmp2 = G_DataSet.Tables("RelationInf").NewRow

                            For intI = 0 To G_DataSet.Tables("RelationInf").Columns.Count - 1
                                drTmp2(intI) = drTmp(intI)
                            Next
                            G_DataSet.Tables("RelationInf").Rows.Add(drTmp2)

                        Next

                        If SavePrj(G_ProjectFileName, G_DataSet.Tables("RelationInf")) <> 0 Then
                            Throw New System.Exception
                        End If
                        G_DataSet.AcceptChanges()

                        ' Rows are copied back by column name. A renamed field has no match, so
                        ' its data is lost, as the warning message says. The table is saved only
                        ' when the copy succeeds.
                        If DataCopy(dbSaveTmp, G_DataSet, strTitleTmp) Then
                            If SavePrj(G_ProjectFileName, G_DataSet.Tables(strTitleTmp)) <> 0 Then
                                Throw New System.Exception
                            End If

                        End If

                        ' Totals are recalculated against the new structure, then everything is
                        ' saved. Reopening the project makes the other forms reload from the file.
                        CaculateAllTable(CACULATE_MENTHOD_SB, "")

                        If SavePrj(G_ProjectFileName, G_DataSet, Nothing) <> 0 Then
                            Throw New System.Exception
                        End If
                        G_DataSet.AcceptChanges()

                        ParentMdiChid.OpenProjectNewEx(G_ProjectFileName)

                        Me.Cursor = System.Windows.Forms.Cursors.Default

                        MsgBox("恢复成功！", MsgBoxStyle.Information)

                        Exit Sub
                    Case MsgBoxResult.No

                    Case MsgBoxResult.Cancel

                End Select


            ' Changes only TBDescribe, the text shown in grid column 3, not the table's TBUName.
            ' TBType 0 tables are refused. A cancelled dialog or an empty name changes nothing.
            ' Otherwise the grid cell and TableInf are updated and TableInf is saved.
            Case TABLES_NAME

                Dim ParentMdiChid As frmMain = Me.ParentForm
                Dim intRowSel As Integer = Me.UserCtrlDatacbf.c1FlexData().Row

                Dim strTBUID As String = Me.UserCtrlDatacbf.c1FlexData(intRowSel, 1).ToString
                Dim strTblName As String = Me.UserCtrlDatacbf.c1FlexData(intRowSel, 2).ToString.Trim

                Dim strDropDownTxt = Me.UserCtrlDatacbf.c1FlexData(intRowSel, 3).ToString.Trim

                Dim drSerchTmp() As DataRow
                Dim drSearch As DataRow
                drSerchTmp = G_DataSet.Tables("TableInf").Select("TBUID='" + strTBUID.ToString + "'  ")
                If drSerchTmp.Length > 0 Then
                    drSearch = drSerchTmp(0)
                End If

                If drSearch.Item("TBType") = 0 Then
                    MsgBox("汇总表无法更改表名。", MsgBoxStyle.Information, Me.Text)
                    Exit Sub
                End If

                Dim strNewName As String
                ' Using disposes the dialog on every exit path, including the exception thrown on
                ' a failed save.
                Using dlgTitle As New frmTitleEdit(strDropDownTxt, Nothing, strTblName)
                With dlgTitle
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        strNewName = .TitleName
                        If strNewName <> "" Then
                            drSearch.Item("TBDescribe") = strNewName
                            Me.UserCtrlDatacbf.c1FlexData(intRowSel, 3) = strNewName
                            If SavePrj(G_ProjectFileName, G_DataSet.Tables("TableInf")) <> 0 Then
                                Throw New System.Exception
                            End If
                            G_DataSet.AcceptChanges()

                            MsgBox("表名已更改，汇总表中的相关项目请手动进行调整。", MsgBoxStyle.Information, Me.Text)
                        End If
                    End If
                End With
                End Using
        End Select
    End Sub

    ''' <summary>
    ''' Appends every row of srcDt to the dataset table strName, matching columns by name. A target
    ''' column with no same-named source column keeps its default value, as does a target column
    ''' whose type cannot hold the source value. A source column missing from the target is
    ''' dropped. An empty source returns True at once, and any other exception returns False.
    ''' </summary>
    Private Function DataCopy(ByVal srcDt As DataTable, ByRef dataDs As DataSet, ByVal strName As String) As Boolean
        ' Example: with source columns A, B, C and target columns A, B, D, A and B are copied, D
        ' keeps its default and C is dropped. Each row is added only after all its columns are
        ' set. A constraint failure on Add jumps to the outer Catch, and the rows already added
        ' stay in the table.
        Dim drTmp As DataRow
        Dim intI1 As Integer
        Dim intI2 As Integer
        Dim intI3 As Integer
        Try
            If srcDt.Rows.Count < 1 Then
                Return True
            End If

            For intI1 = 0 To srcDt.Rows.Count - 1
                drTmp = dataDs.Tables(strName).NewRow

                For intI2 = 0 To dataDs.Tables(strName).Columns.Count - 1
                    For intI3 = 0 To srcDt.Columns.Count - 1
                        If dataDs.Tables(strName).Columns(intI2).ColumnName = srcDt.Columns(intI3).ColumnName Then
                            Try
                                drTmp(intI2) = srcDt.Rows(intI1)(intI3)
                            Catch exType As ArgumentException
                                ' The value does not fit the column type, so the column keeps its default value.
                            End Try
                        End If
                    Next
                Next

                dataDs.Tables(strName).Rows.Add(drTmp)

            Next
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the row counts differ or any cell's text differs at the same position and
    ''' column index. Otherwise the function ends without a Return and yields False. Example: 5
    ''' current rows against 6 default rows returns True at once. Rows are compared pairwise in
    ''' array order, and the column count is taken from G_DataSet's FieldInf for both arrays.
    ''' </summary>
    Private Function CheakTableEdit(ByVal drSearch() As DataRow, ByVal drDefault() As DataRow) As Boolean

        Dim intI As Integer
        Dim intI2 As Integer

        If drSearch.Length = drDefault.Length Then
            For intI = 0 To drSearch.Length - 1
                For intI2 = 0 To G_DataSet.Tables("FieldInf").Columns.Count - 1
                    If Not drSearch(intI)(intI2).ToString = drDefault(intI)(intI2).ToString Then
                        Return True
                    End If
                Next
            Next
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Collects column 1 of every checked grid row and opens one data form per table. The form kind
    ''' follows the style: table data for table edit, receipt data for receipts. Returns False and
    ''' shows a message when nothing is checked.
    ''' </summary>
    Private Function OpenSelTables() As Boolean
        Dim blnSuccess As Boolean = True

        Dim coSelTables As New ArrayList


        Dim intI As Integer
        Dim intI1 As Integer
        For intI = 0 To Me.UserCtrlDatacbf.c1FlexData.Rows.Count - 1
            If Me.UserCtrlDatacbf.c1FlexData.Cols(G_RegInfo.intChkDagouflg).Item(intI) = True Then
                coSelTables.Add(Me.UserCtrlDatacbf.c1FlexData(intI, 1))
            End If
        Next

        If coSelTables.Count > 0 Then
            intI1 = 1
            ' The progress bar is claimed for the loop and released to PGBRAISER_NONE afterwards,
            ' on both branches.
            G_MainForm.m_ProgressBarRaiser = PGBRAISER_OPENCOSTABLE
            For Each stTmp As Object In coSelTables
                Dim ParentMdiChid As frmMain = Me.MdiParent
                If Me.m_intFormStyle = FORM_TABLE_EDIT Then
                    ParentMdiChid.CreateChildForm(FORM_TABLE_DATA, stTmp, 0, 0, 0, False, False, True)
                ElseIf Me.m_intFormStyle = FORM_RECEIPT Then
                    ParentMdiChid.CreateChildForm(FORM_RECEIPT_DATA, stTmp, 0, 0, 0, False, False, True)
                End If

                ' The counter starts at 1, so with 3 tables selected the calls report 1 of 3, 2 of
                ' 3 and 3 of 3.
                G_MainForm.AddWithProgress(coSelTables.Count, intI1, "")
                intI1 = intI1 + 1

            Next

        Else
            MsgBox("您没有选择任何表！", MsgBoxStyle.Information, Me.Text)
            blnSuccess = False
        End If

        G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
        coSelTables.Clear()
        coSelTables = Nothing

        Return blnSuccess
    End Function

End Class
