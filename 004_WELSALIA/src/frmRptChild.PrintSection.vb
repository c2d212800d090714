' Formats each section of the C1 report as it prints, and sets up and manages the preview window
' around it. PrintSection runs once for every section instance. For type-3 reports it reshapes
' detail fields for merged rows, and it shrinks fonts so field text fits. For type-1 reports it
' colours detail rows by subtotal and comment state, and it writes page numbers, totals and
' zero-blanking into header and footer fields. All of this depends on form state that must be set
' before printing: InitializeReportData fills m_TBName, m_TBType and m_DataSetUsed, and the page
' counters and m_intSelectPrintPage come from that same state. InitializeReportForm adds the
' toolbar buttons once and lays out the preview control on each call.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class frmRptChild
    Inherits WELSALIA.FrmMdiChild
	'**数据表信息相关的全局变量***************************
	'**数据表信息相关的全局变量***************************

	'**数据源相关的全局变量********************************
	'**数据源相关的全局变量********************************

	'**表的布局相关的全局变量********************************
	'**表的布局相关的全局变量********************************

    Private Sub c1rMainReport_PrintSection(ByVal sender As Object, ByVal e As C1.Win.C1Report.ReportEventArgs) Handles c1rMainReport.PrintSection
        '**********************************************************************
        '*Procedure  : c1rMainReport_PrintSection
        '*Description: 打印分区过程,控制每一个分区的：背景色\栏高\内容
        '**********************************************************************
		Dim lStrP2 As String
		If m_ReportType = 3 Then
			If e.Section = SectionTypeEnum.Detail Then
				If m_TBType <> 1 Then
					Dim lFld As Field = c1rMainReport.Sections.Detail.Fields(0)
					' Fields(0) holds a 1-based row number, so subtracting 1 gives the index into
					' m_DataViewUsed, and that row's RowID is the key searched in Receipts_RowInf.
					' If Find returns Nothing, every field keeps whatever the previous row left on
					' it.
					Dim lRowInf As DataRow = G_DataSet.Tables("Receipts_RowInf").Rows.Find(m_DataViewUsed(CInt(lFld.Value - 1))("RowID"))
					Dim icount As Integer = 0
					If Not lRowInf Is Nothing Then
						' RWAfterPoint gives this row's decimal places. The format is applied only
						' to fields whose Tag reads as 1; CInteger falls back to 0, so a missing
						' or non-numeric tag leaves the format unchanged.
						Dim lStrValueFormat As String = FormatField(CInt(lRowInf("RWAfterPoint")))
						For Each lFld In c1rMainReport.Sections.Detail.Fields
							icount = icount + 1
							If CInteger(lFld.Tag, 0) = 1 Then lFld.Format = lStrValueFormat
							' Special row type 7 merges the row. The third field is widened to
							' cover the other fields, so with 6 fields it becomes 4 widths of the
							' second field wide. Every field after it is blanked and drawn without a
							' border. The fields are shared by all rows, so other rows get the one
							' width and the borders back.
							If lRowInf("RWSpecialRow") = 7 Then
								If icount = 3 Then
									' The third field's width assumes that every field from the
									' second on shares the width of Fields(1).
									lFld.Width = c1rMainReport.Sections.Detail.Fields(1).Width * (c1rMainReport.Sections.Detail.Fields.Count - 2)
								ElseIf icount > 3 Then
									lFld.BorderStyle = C1.Win.C1Report.BorderStyleEnum.Transparent
									lFld.Format = ""
									lFld.Value = ""
								End If
							ElseIf icount >= 3 Then
								lFld.Width = c1rMainReport.Sections.Detail.Fields(1).Width
								lFld.BorderStyle = C1.Win.C1Report.BorderStyleEnum.Solid
							End If
						Next
					End If
				End If
			End If
		End If

		'**是否自动缩小字符---------------------------------------------------------

		If G_RegInfo.intSysAutoReduce = 0 Then
			' Auto-shrink runs only when intSysAutoReduce is 0. The same shrink loop is repeated
			' below for the page footer and the page header.
			If e.Section = SectionTypeEnum.Detail Then
				Dim lGrf As Graphics
				Dim lFld As Field
				Dim lSize As Double
				Dim lFont As System.Drawing.Font
				Dim lSF As Drawing.SizeF
				Dim lStr As String

				Dim lCount As Integer
				' The text is measured with the form's screen Graphics, so DpiX is the screen
				' resolution. Field width is in twips, so Width * DpiX / CONST_INCH_TWIPS converts
				' it to pixels; a field two inches wide becomes 2 * DpiX pixels.
				lGrf = Me.CreateGraphics
				lFont = New Font(PPC_REPORT_FONTNAME, 8)
				Try
					For Each lFld In c1rMainReport.Sections.Detail.Fields

						If Not lFld.Value Is Nothing Then

							lCount = 0 '**防止死循环

							'**开始判断宽度问题**************************************
							lFld.Font.Size = 8
							' Each field is reset to 8 points first, because detail fields are
							' reused from row to row and a size shrunk for a long value would
							' otherwise stay on later rows.
							lFont = New Font(PPC_REPORT_FONTNAME, 8)

							If lFld.Format IsNot Nothing And lFld.Format <> "" Then
								' The formatted string is measured rather than the raw value, so
								' the measured width matches the text that actually prints.
								lStr = CString(Format(lFld.Value, lFld.Format), "")
							Else
								lStr = lFld.Value.ToString
							End If

							lSF = lGrf.MeasureString(lStr, lFont)
							lSize = 8
							' The size drops by PPC_REPORT_FONTSIZE_MINUS_STEP until the text fits
							' or the size is no longer above PPC_REPORT_SMALL_FONTSIZE. Text that
							' is still too wide at the floor simply prints at the smallest size.
							Do While (lSF.Width >= (lFld.Width * lGrf.DpiX / CONST_INCH_TWIPS)) And (lSize > PPC_REPORT_SMALL_FONTSIZE)
								lSize = lSize - PPC_REPORT_FONTSIZE_MINUS_STEP
								lFont = New Font(PPC_REPORT_FONTNAME, lSize)
								lSF = lGrf.MeasureString(lStr, lFont)
							Loop
							lFld.Font.Size = lSize
							'**判断宽度问题结束**************************************
						End If

					Next
				Catch ex As Exception

				Finally
					' Any exception in the loop is swallowed, so the section still prints with the
					' sizes set so far. The last Font and the Graphics are released either way.
					lFont.Dispose()
					lGrf.Dispose()
				End Try
			End If

			If e.Section = SectionTypeEnum.PageFooter Then
				Dim lGrf As Graphics
				Dim lFld As Field
				Dim lSize As Double
				Dim lFont As System.Drawing.Font
				Dim lSF As Drawing.SizeF
				Dim lStr As String

				Dim lCount As Integer
				lGrf = Me.CreateGraphics
				lFont = New Font(PPC_REPORT_FONTNAME, 8)
				Try
					For Each lFld In c1rMainReport.Sections.PageFooter.Fields

						' For type-3 reports with m_TBType 1, fields whose name contains FixRow
						' are hidden on every page before m_intPageAll. On the last page every
						' footer field is made visible again.
						If m_ReportType = 3 AndAlso m_TBType = 1 Then
							If m_PageNo < m_intPageAll Then
								If lFld.Name.IndexOf("FixRow") >= 0 Then lFld.Visible = False
							Else
								lFld.Visible = True
							End If
						End If

						If Not lFld.Value Is Nothing Then

							lCount = 0 '**防止死循环

							'**开始判断宽度问题**************************************
							lFld.Font.Size = 8
							lFont = New Font(PPC_REPORT_FONTNAME, 8)

							If IsNumeric(lFld.Value) Then

								' Footer values whose magnitude is below NEARLY_ZERO are blanked
								' when intSysZero is 0. Other numbers go to NoZeroAfterDot when
								' the format is IS_INT, and to ZeroAfterDot otherwise.
								If Math.Abs(lFld.Value) < NEARLY_ZERO Then

									If G_RegInfo.intSysZero = 0 Then lFld.Text = ""

								Else

									If lFld.Format = IS_INT Then
										NoZeroAfterDot(lFld)
									Else
										ZeroAfterDot(lFld)
									End If
								End If

							End If

							If lFld.Format IsNot Nothing And lFld.Format <> "" Then
								lStr = CString(Format(lFld.Value, lFld.Format), "")
							Else
								lStr = lFld.Value.ToString
							End If

							lSF = lGrf.MeasureString(lStr, lFont)
							lSize = 8
							Do While (lSF.Width >= (lFld.Width * lGrf.DpiX / CONST_INCH_TWIPS)) And (lSize > PPC_REPORT_SMALL_FONTSIZE)
								lSize = lSize - PPC_REPORT_FONTSIZE_MINUS_STEP
								lFont = New Font(PPC_REPORT_FONTNAME, lSize)
								lSF = lGrf.MeasureString(lStr, lFont)
							Loop
							lFld.Font.Size = lSize

						End If
					Next
				Catch ex As Exception

				Finally
					lFont.Dispose()
					lGrf.Dispose()
				End Try
			End If

			If e.Section = SectionTypeEnum.PageHeader Then
				Dim lGrf As Graphics
				Dim lFld As Field
				Dim lSize As Double
				Dim lFont As System.Drawing.Font
				Dim lSF As Drawing.SizeF
				Dim lStr As String

				Dim lCount As Integer
				lGrf = Me.CreateGraphics
				lFont = New Font(PPC_REPORT_FONTNAME, 8)
				Try
					For Each lFld In c1rMainReport.Sections.PageHeader.Fields

						If Not lFld.Value Is Nothing Then
							' FldHdr1 is skipped, so it always prints at its design font size.
							If lFld.Name <> "FldHdr1" Then
								lCount = 0 '**防止死循环

								'**开始判断宽度问题**************************************
								lFld.Font.Size = 8
								lFont = New Font(PPC_REPORT_FONTNAME, 8)

								If lFld.Format IsNot Nothing And lFld.Format <> "" Then
									lStr = CString(Format(lFld.Value, lFld.Format), "")
								Else
									lStr = lFld.Value.ToString
								End If

								lSF = lGrf.MeasureString(lStr, lFont)
								lSize = 8
								Do While (lSF.Width >= (lFld.Width * lGrf.DpiX / CONST_INCH_TWIPS)) And (lSize > PPC_REPORT_SMALL_FONTSIZE)
									lSize = lSize - PPC_REPORT_FONTSIZE_MINUS_STEP
									lFont = New Font(PPC_REPORT_FONTNAME, lSize)
									lSF = lGrf.MeasureString(lStr, lFont)
								Loop
								lFld.Font.Size = lSize

								'**判断宽度问题结束**************************************
							End If
						End If
					Next
				Catch ex As Exception
				Finally
					lFont.Dispose()
					lGrf.Dispose()
				End Try
			End If
		End If

		'-----------------------------------------------------------------------------
		If m_ReportType = 1 Then
			If G_RegInfo.intSysSubtotal = 0 Then

				If e.Section = SectionTypeEnum.Detail Then    '分段内容设置
					Dim lblnSubtotalSource As Boolean = False
					' InsertRowColorSet returns row-marker values. The detail field whose text is
					' the ROW_FIELD_INDEX column reference carries the marker added in
					' InitializeReportData, and it is compared as a string. BackColor belongs to
					' the whole Detail section, so it is set on every row; otherwise one coloured
					' row would tint all the rows after it.
					Dim lIntResultGroup() As Integer = InsertRowColorSet()
					If lIntResultGroup IsNot Nothing Then
						Dim lFld As Field
						For Each lFld In c1rMainReport.Sections.Detail.Fields
							If lFld.Text = "[" & ROW_FIELD_INDEX & "]" Then
								For lIndex As Integer = 0 To lIntResultGroup.Length - 1
									If lFld.Value = CString(lIntResultGroup(lIndex), "") Then
										lblnSubtotalSource = True
										Exit For
									End If
								Next
								With c1rMainReport.Sections.Detail
									If lblnSubtotalSource = True Then
										.BackColor = SUBTOTALSOURCE_ROW_BACKCOLOR
									Else
										.BackColor = DEFAULT_ROW_BACKCOLOR
									End If
								End With
								' A row marked 小计 overrides both colours set just above, because
								' this check runs after them.
								If lFld.Value = "小计" Then
									c1rMainReport.Sections.Detail.BackColor = SUBTOTAL_ROW_BACKCOLOR
								End If
							End If
						Next
					End If
				End If
			End If

			'**注释显示--------------------------------------------------------------
			If G_RegInfo.intSysExegesis = 0 Then
				' This block runs after the subtotal block and sets Detail.BackColor again for
				' every row. When comment rows exist, it replaces the subtotal colouring with the
				' default or source colour.
				Dim lblnCommentSource As Boolean = False
				Dim lIntCommentGroup() As Integer = CHKCommentRow()                           '判断是否存在注释行
				If Not lIntCommentGroup Is Nothing Then
					If e.Section = SectionTypeEnum.Detail Then
						Dim lFld As Field
						For Each lFld In c1rMainReport.Sections.Detail.Fields
							If lFld.Text = "[" & ROW_FIELD_INDEX & "]" Then
								Dim lIncomment As Integer
								For lIncomment = 0 To lIntCommentGroup.Length - 1
									If lFld.Value = CString(lIntCommentGroup(lIncomment), "") Then
										lblnCommentSource = True
										Exit For
									End If
								Next
								With c1rMainReport.Sections.Detail
									If lblnCommentSource = True Then
										' When intchkZhushiColor is 0, comment rows keep the
										' default colour; any other value gives them the
										' subtotal-source colour.
										If G_RegInfo.intchkZhushiColor = 0 Then
											.BackColor = DEFAULT_ROW_BACKCOLOR
										Else
											.BackColor = SUBTOTALSOURCE_ROW_BACKCOLOR
										End If
									Else
										.BackColor = DEFAULT_ROW_BACKCOLOR
									End If
								End With
							End If
						Next
					End If
				End If

			End If

			If e.Section = SectionTypeEnum.PageFooter Then
				' The field list is filtered to declaring fields in column-print mode, or to
				' fields with FDPrintFlag of at least 1 otherwise. If nothing matches, Exit Sub
				' also skips the page-header text and footer totals further down.
				Dim lDataViewFieldInf As New DataView(G_DataSet.Tables("FieldInf"))
				If m_blnIsColPrint Then		'**第几栏，横排，栏头顺序
					lDataViewFieldInf.RowFilter = "TBUID='" & m_TBUID.ToString & "' AND FDForDeclare=" & CStr(1)
				Else
					lDataViewFieldInf.RowFilter = "TBUID='" & m_TBUID.ToString & "' AND FDPrintFlag>=" & CStr(1)
				End If
				lDataViewFieldInf.Sort = "FDDisplayNo"
				If lDataViewFieldInf.Count <= 0 Then
					Exit Sub
				End If
				'*****页码设置*****************
				For Each lFld As Field In c1rMainReport.Sections.PageFooter.Fields
					' The page number is offset by the starting page: with m_intPageStart 5,
					' preview page 3 prints 7. A start of 0 leaves FldFtr4 untouched, and "###0"
					' prints a plain integer.
					If Not m_blnIsPrintEmptyTbl AndAlso m_intPageStart <> 0 Then
						If (lFld.Name.Equals("FldFtr4")) Then
							If m_ReportType = 1 AndAlso m_TBType <> 0 AndAlso Not m_blnPrintTask Then
								lFld.Value = m_PageNo + m_intPageStart - 1
							End If
							lFld.Format = "###0"
						End If
					End If
				Next
				'********************************************
			End If

		'**折页表不涉密处理
		ElseIf m_ReportType = 3 Then

			'**单位注解显示----------------------------------------------------------
			If m_TBType = 1 Then
				If G_RegInfo.intSysSubtotal = 0 Then
					If e.Section = SectionTypeEnum.Detail Then    '分段内容设置
						Dim lblnSubtotalSource As Boolean = False
						Dim lIntResultGroup() As Integer = InsertRowColorSet()
						If lIntResultGroup IsNot Nothing Then
							Dim lFld As Field
							For Each lFld In c1rMainReport.Sections.Detail.Fields
								If lFld.Text = "[" & ROW_FIELD_INDEX & "]" Then
									For lIndex As Integer = 0 To lIntResultGroup.Length - 1
										If lFld.Value = CString(lIntResultGroup(lIndex), "") Then
											lblnSubtotalSource = True
											Exit For
										End If
									Next
									With c1rMainReport.Sections.Detail
										If lblnSubtotalSource = True Then
											.BackColor = SUBTOTALSOURCE_ROW_BACKCOLOR
										Else
											.BackColor = DEFAULT_ROW_BACKCOLOR
										End If
									End With
									If lFld.Value = "小计" Then
										c1rMainReport.Sections.Detail.BackColor = SUBTOTAL_ROW_BACKCOLOR
									End If
								End If
							Next
						End If
					End If
				End If
			End If
			'**设置值********
			'**分页号(起始页码为0，则清除页码内容)设置-----------------------------
			For Each lFld As Field In c1rMainReport.Sections.PageFooter.Fields
				'**将分页号的内容清除
				If Not m_blnIsPrintEmptyTbl Then

					'**组结合设置时，对数值型数据零值的处理
					If IsNumeric(lFld.Value) Then
						' Unlike the detail-footer path, type-3 footers always use ZeroAfterDot
						' for non-zero numbers and do not check IS_INT.
						If Math.Abs(lFld.Value) < NEARLY_ZERO Then
							If G_RegInfo.intSysZero = 0 Then lFld.Text = ""
						Else
							ZeroAfterDot(lFld)
						End If
					End If

					If m_intPageStart <> 0 Then
						If (lFld.Name.Equals("FldFtr4")) Then
							If m_ReportType = 3 AndAlso m_TBType = 1 AndAlso Not m_blnPrintTask Then
								' This uses the same offset as type 1, for example start 10 and
								' page 2 print 11, but it only applies to folding tables with
								' m_TBType 1.
								lFld.Value = m_PageNo + m_intPageStart - 1
							End If
							lFld.Format = "###0"
						End If
					End If
				End If
			Next
		End If

		' Page text and totals are written only when m_blnPrintTask is False, and any error in
		' this block is ignored.
		If m_blnPrintTask = False Then
			Try
				'***放入没有保密的类型处理***********
				If e.Section = SectionTypeEnum.PageHeader Then
					For Each lFld As Field In c1rMainReport.Sections.PageHeader.Fields
						' For an empty table, FldHdr5 shows the page wording with spaces in place
						' of numbers. With a custom page list, m_intSelectPrintPage(m_PageNo - 1)
						' maps the preview page to the selected page number. For a custom list
						' with a format other than 1 or 2, or for non-custom reports other than
						' type 1, lStrP2 stays Nothing and the field keeps its value.
						If (lFld.Name.Equals("FldHdr5")) Then
							If m_blnIsPrintEmptyTbl Then
								If G_RegInfo.intSysPageFormat = 1 Then
									lStrP2 = "第   页"
								Else
									lStrP2 = "共   页第   页"
								End If
							Else
								If m_blnCustomKMPageNum Then
									If G_RegInfo.intSysPageFormat = 1 Then
										lStrP2 = "第 " & m_intSelectPrintPage(m_PageNo - 1) & " 页"
									ElseIf G_RegInfo.intSysPageFormat = 2 Then
										lStrP2 = "共 " & m_intPageAll & " 页" & "第 " & m_intSelectPrintPage(m_PageNo - 1) & " 页"
									End If
								ElseIf Not m_blnCustomKMPageNum Then
									If m_ReportType = 1 Then
										If G_RegInfo.intSysPageFormat = 1 Then
											lStrP2 = "第 " & CStr(m_PageNo) & " 页"
										Else
											lStrP2 = "共 " & CStr(m_intCurTblPageAll) & " 页" & "第 " & CStr(m_PageNo) & " 页"
										End If
									End If
								End If
							End If
							If lStrP2 IsNot Nothing Then lFld.Value = lStrP2
						End If
					Next
				End If

				If m_ReportType = 1 AndAlso m_TBType = 2 Then
					If Not m_blnIsPrintEmptyTbl Then
						If e.Section = SectionTypeEnum.PageFooter Then
							For Each lFld As Field In c1rMainReport.Sections.PageFooter.Fields
								If lFld.Name.StartsWith("FldTotal") Then
									' Grand totals are shown only on the page whose selected page
									' number equals m_intCurTblPageAll, the table's last page, and
									' they are hidden on every other page.
									If m_intSelectPrintPage(m_PageNo - 1) = m_intCurTblPageAll Then
										lFld.Visible = True
										If IsNumeric(lFld.Value) Then
											If Math.Abs(lFld.Value) < NEARLY_ZERO Then
												If G_RegInfo.intSysZero = 0 Then
													lFld.Text = ""
													lFld.Format = ""
												End If
											End If
										Else
											lFld.Format = ""
										End If
									Else
										lFld.Visible = False
									End If
								End If

								' The field named by m_strZZLRptFldName takes a per-page value
								' from m_dblZZLRptFldValue, indexed by the preview page minus one.
								If lFld.Name.Equals(m_strZZLRptFldName) Then lFld.Value = m_dblZZLRptFldValue(m_PageNo - 1)

								' Page totals get the same zero blanking as grand totals but stay
								' visible on every page. A non-numeric value has its format
								' cleared so the text prints as-is.
								If lFld.Name.StartsWith("FldPageTotal") Then
									If IsNumeric(lFld.Value) Then
										If Math.Abs(lFld.Value) < NEARLY_ZERO Then
											If G_RegInfo.intSysZero = 0 Then
												lFld.Text = ""
												lFld.Format = ""
											End If
										End If
									Else
										lFld.Format = ""
									End If
								End If
							Next
						End If
					End If
				End If
			Catch ex As Exception

			End Try
		End If
    End Sub

    Private Sub frmRptChild_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        '******************************************************************
        '*Procedure  : frmRptChild_Closing
        '*Description: 中止预览前（关闭子窗体前），将m_CllPrintTblsInfo赋空值
        '******************************************************************
        If Not m_CllPrintTblsInfo Is Nothing Then m_CllPrintTblsInfo = Nothing
    End Sub
    '————————————————————————————————————————————————————————————————
    Private Sub ppv_StartPageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ppv.StartPageChanged
    End Sub
    '—————————————————————————————————————————————————————-
    Private Sub frmRptChild_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Leaving the form detaches the progress bar from it and clears the second status label.
        G_MainForm.m_ProgressBarRaiser = PGBRAISER_NONE
        G_MainForm.lblStatus2.ResetText()
    End Sub
    '—————————————————————————————————————————————————————-
    Private Sub ppv_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ppv.MouseDown
        Select Case e.Button
            ' A left click zooms in and a right click zooms out by PPV_ZOOM_SCOPE, and only while
            ' the zoom is inside the max or min limit.
            Case Windows.Forms.MouseButtons.Left : If ppv.Zoom < PPV_ZOOM_MAX Then ppv.Zoom = ppv.Zoom + PPV_ZOOM_SCOPE
            Case Windows.Forms.MouseButtons.Right : If ppv.Zoom > PPV_ZOOM_MIN Then ppv.Zoom = ppv.Zoom - PPV_ZOOM_SCOPE
        End Select
    End Sub
    '*****************************************************************************
    Private Sub SetFormLayout()
        ' The preview control is placed below panHead and PanelTool with a 10-unit margin on each
        ' side, sized from the form's current size.
        ppv.Left = Me.Left + 10
        ppv.Top = Me.Top + panHead.Height + PanelTool.Height + 10
        ppv.Width = Me.Width - 20
        ppv.Height = Me.Height - panHead.Height - PanelTool.Height - 20
        Me.Text = "打印预览"
        Me.Invalidate() : Me.Update()
    End Sub

    '*****************************************************************************
    Private Sub InitializeReportForm()
        '**********************************************************************
        '*Procedure  : InitializeReportForm()
        '*Description: 打印的表单布局设置（打印预览控件、打开报表等）
        '**********************************************************************

        Dim lStrIniFile As String

        ' blnInitialize makes the toolbar buttons get added only on the first call; the layout is
        ' recomputed on every call. Only single-record (type 1) reports get the two column-width
        ' buttons.
        If blnInitialize = True Then
            AddMenuBtn("缩放▼", True, BAR1_BTN_ZOOM)
            AddMenuBtn("放大", True, 2)
            AddMenuBtn("缩小", True, 3)
            AddMenuBtn("前一页", True, BAR1_BTN_PREVIOUS_PAGE)
            AddMenuBtn("后一页", True, BAR1_BTN_NEXT_PAGE)
            AddMenuBtn("刷新", True, BAR1_BTN_REFERLSH)
            AddMenuBtn("打印", False, BAR2_BTN_PRINT)
            AddMenuBtn("页面设置", False, BAR2_BTN_SETTING)

            If m_ReportType = 1 Then             '单记录表
                AddMenuBtn("列宽调整", False, BAR2_BTN_ROW)
                AddMenuBtn("默认列宽", False, BAR2_BTN_ROWDEFAULT)
            End If

            blnInitialize = False
        End If

        SetFormLayout()
    End Sub


    Private Sub InitializeReportData()
        '**********************************************************************
        '*Procedure  : InitializeReportData()
        '*Description: 打印数据初始化，包括数据视图的建立，插入隐含字段等
        '**********************************************************************

        '**初始化表的相关信息，如名称、类型、密级等------------------------------
        If m_ReportType = 1 Then			'单记录表类型--------
            ' Find on m_TBUID runs three times, and each needs a matching TableInf row. Each value
            ' is right-trimmed before it is stored.
            m_TBName = RTrim(G_DataSet.Tables("TableInf").Rows.Find(m_TBUID)("TBUName"))
            m_TBType = RTrim(G_DataSet.Tables("TableInf").Rows.Find(m_TBUID)("TBType"))
            m_TBLevel = RTrim(G_DataSet.Tables("TableInf").Rows.Find(m_TBUID)("TBLevel"))

            m_TBList.Clear()
            m_TBList.Add(m_TBName)

            m_DataSetUsed.Tables.Clear()
            ' The copy lets the ROW_FIELD_INDEX column be added without changing the table in
            ' G_DataSet.
            Dim mydatatable As DataTable = G_DataSet.Tables(m_TBName).Copy
            m_DataSetUsed.Tables.Add(mydatatable)

            '**创建虚拟的行标记字段Index，用于后面序号的标记，以便重复利用第一个数据视图dataview1-
            m_DataSetUsed.Tables(m_TBName).Columns.Add(ROW_FIELD_INDEX, GetType(System.String))
            ' The marker column is text of at most 8 characters, which is why PrintSection
            ' compares it against index values converted to strings.
            m_DataSetUsed.Tables(m_TBName).Columns(ROW_FIELD_INDEX).MaxLength = 8

        ElseIf m_ReportType = 2 Then			'单位表类型----------
            ' Type 2 loads its data from files instead of G_DataSet and keeps the current
            ' m_TBName. A non-zero result from either load exits early, which also skips
            ' CustomKMPageNumFlag.
            Dim dtSpeciesFlH As New DataTable

            m_TBList.Clear()
            m_TBList.Add(m_TBName)
            m_TBList.Add("MAR_Objects")

            m_DataSetUsed.Tables.Clear()

            If GetOneTableData(Directory.GetCurrentDirectory & "\SysCommon.dat", dtSpeciesFlH, "MAR_Species") <> 0 Then Exit Sub

            If GetTableData(G_ProjectFileName, m_DataSetUsed, m_TBList) <> 0 Then Exit Sub

            m_DataSetUsed.Tables.Add(dtSpeciesFlH)
        ElseIf m_ReportType = 3 Then		'收录哪个表类型--------
            ' Folding tables take their name and type from Receipts_Inf; m_TBType here drives the
            ' merge and page-number branches in PrintSection.
            m_TBName = RTrim(G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID)("RSName"))
            m_TBType = RTrim(G_DataSet.Tables("Receipts_Inf").Rows.Find(m_TBUID)("RSType"))
            m_TBList.Clear()
            m_TBList.Add(m_TBName)

            m_DataSetUsed.Tables.Clear()
            Dim mydatatable As DataTable = G_DataSet.Tables(m_TBName).Copy
            m_DataSetUsed.Tables.Add(mydatatable)

            '**创建虚拟的行标记字段Index，用于后面序号的标记，以便重复利用第一个数据视图dataview1-
            m_DataSetUsed.Tables(m_TBName).Columns.Add(ROW_FIELD_INDEX, GetType(System.String))
            m_DataSetUsed.Tables(m_TBName).Columns(ROW_FIELD_INDEX).MaxLength = 8

        ElseIf m_ReportType = 4 Then
            ' Type 4 points m_DataSetUsed at the DataSet that owns dtCur rather than at a copy, so
            ' later changes reach that DataSet.
            m_DataSetUsed = dtCur.DataSet
            m_TBName = m_DataSetUsed.Tables(m_TBName).TableName
        ElseIf m_ReportType = 5 Then
            m_DataSetUsedReplace = dtCur
            m_TBName = dtCur.TableName
        End If
        ' Every type reaches this call unless the type-2 loads fail.
        CustomKMPageNumFlag()
    End Sub

End Class
