Imports C1.Win.C1FlexGrid

''' <summary>Market method (市价法, frmTrial_Market) with its guide and settings dialogs.</summary>
Public Class MarketMethodTests
    Inherits ProjectFixture

    ''' <summary>
    ''' The menu click creates the market child window, and DoEvents lets it show before the lookup.
    ''' Single fails if no such window is open, or if more than one is.
    ''' </summary>
    Private Function OpenMarket() As frmTrial_Market
        Main.mnuEvaluateMAR.PerformClick()
        Application.DoEvents()
        Return Main.MdiChildren.OfType(Of frmTrial_Market)().Single()
    End Function

    ''' <summary>添加评估对象: the guide names the object, takes the species and two own references.</summary>
    Private Sub AddObject(ByVal frm As frmTrial_Market, ByVal strName As String)
        ' The answers must be queued before the button is pressed, because the guide opens modally
        ' and is filled from the fixture's timer while PressButton waits.
        WhenShown(Of frmTMar_AddObjGuide)(Sub(dlg)
                                              dlg.txtObjName.Text = strName
                                              dlg.btnNext.PerformClick()
                                              dlg.cbxSelSpecies.SelectedIndex = 0
                                              dlg.btnNext.PerformClick()
                                              ' Each press adds one own reference, so two presses
                                              ' give the columns 自定义参照物1 and 自定义参照物2 that the
                                              ' first test expects.
                                              dlg.btnAddRef.PerformClick()
                                              dlg.btnAddRef.PerformClick()
                                              dlg.btnNext.PerformClick()
                                              dlg.btnNext.PerformClick()
                                          End Sub)
        ' Toolbar tag 3 opens the add-object guide filled in above.
        PressButton(frm, 3)
    End Sub

    ''' <summary>
    ''' This reads the form's private field by reflection, which gives the project data held in
    ''' memory; ReadTable reads the file afresh instead.
    ''' </summary>
    Private Shared Function ProjectData(ByVal frm As frmTrial_Market) As DataSet
        Return CType(Member(frm, "m_dsSJ_PrjInf"), DataSet)
    End Function

    <Fact>
    Public Sub AddedObjectGetsACalculationTableInTheProject()
        Dim frm As frmTrial_Market = OpenMarket()
        AddObject(frm, "商铺A")

        Assert.Equal("商铺A", CStr(frm.cfgSJ_ObjectsList(1, 2)))
        Dim sj As DataTable = ReadTable("SJ_商铺A")
        ' Skip(5) passes over the table's leading columns, so what remains are the reference
        ' columns: three 参照物 and the two own ones.
        Assert.Equal({"参照物1", "参照物2", "参照物3", "自定义参照物1", "自定义参照物2"}, sj.Columns.Cast(Of DataColumn)().Skip(5).Select(Function(c) c.ColumnName).ToArray())
        Assert.Single(ReadTable("MAR_Objects").Rows)
    End Sub

    ''' <summary>
    ''' 评估计算: unit price = Σ price × adjustments/100 × 100/factor totals × weight; the five
    ''' references weigh 0.2 each, so 5000 at 105% and 5200 give 1050 + 1040.
    ''' </summary>
    <Fact>
    Public Sub CalculationWeighsTheAdjustedReferencePricesAndSavesFromBehindTheCheck()
        Dim frm As frmTrial_Market = OpenMarket()
        AddObject(frm, "商铺A")
        ' The object must be selected in the list before button 6 opens its calculation.
        frm.cfgSJ_ObjectsList.Row = 1
        PressButton(frm, 6)  ' 评估计算
        Dim g As C1FlexGrid = frm.cfgSJ_CalcData
        ' Row 1 holds the prices. Grid column 5 maps to 参照物1, as the saved value of 5000 in row
        ' SJCal_RowNo=1 shows below.
        Type(g, 1, 5, "5000")
        Type(g, 1, 6, "5200")
        ' Row 2 is an adjustment row, and 105 raises 参照物1 to 105%.
        Type(g, 2, 5, "105")
        frm.txtSJ_EvaCount.Text = "10"
        ' Leaving the count box is what recalculates the form, so the count of 10 turns the unit
        ' price of 2090 into a total of 20900.
        CallPrivate(frm.txtSJ_EvaCount, "OnLeave", EventArgs.Empty)

        ' Format uses the same culture as the form, so the group and decimal separators match.
        Assert.Equal(Format(2090, "#,##0.00"), frm.txtSJ_EvaUnitPrice.Text)
        Assert.Equal(Format(20900, "#,##0.00"), frm.txtSJ_EvaTotPrice.Text)

        BoxAnswer = DialogResult.Yes
        frm.SaveData()
        ' Without a licence key, SaveData shows only the demo-version message and leaves
        ' MOUnitPrice as DBNull in the file.
        Assert.Equal({MSG_DEMO_VERSION}, Boxes.ToArray())
        Assert.Equal(DBNull.Value, ReadTable("MAR_Objects").Rows(0)("MOUnitPrice"))
        ' What SaveData does once the licence check passes.
        Assert.Equal(0, SavePrj(G_ProjectFileName, ProjectData(frm), Nothing))
        ' After the direct save, the unit price is stored as 2090 to within two decimals.
        Assert.Equal(2090.0, CDbl(ReadTable("MAR_Objects").Rows(0)("MOUnitPrice")), 2)
        Assert.Equal(5000.0, CDbl(ReadTable("SJ_商铺A").Select("SJCal_RowNo=1")(0)("参照物1")))
    End Sub

    <Fact>
    Public Sub WeightsAboveOneInARowAreRefused()
        Dim frm As frmTrial_Market = OpenMarket()
        AddObject(frm, "商铺A")
        frm.cfgSJ_ObjectsList.Row = 1
        PressButton(frm, 6)
        Dim g As C1FlexGrid = frm.cfgSJ_CalcData
        ' The last grid row holds the weights.
        Dim weightRow As Integer = g.Rows.Count - 1
        Type(g, 1, 5, "5000")
        Type(g, 1, 6, "5200")

        ' The other four weights stay at 0.2, so 0.8 + 0.9 = 1.7, which is above 1.
        Type(g, weightRow, 5, "0.9")

        Assert.Equal({"各参照物的权重之和已超过 1，请重新设定该权重！"}, Boxes.ToArray())
        ' The refused cell is reset to 0 rather than left at 0.9.
        Assert.Equal(0.0, CDbl(g(weightRow, 5)))
        ' The refused weight is stored as the 0 the grid shows, not as the row's sum of 1.7: only
        ' 5200 × 0.2 is left in the unit price.
        Assert.Equal(0.0, CDbl(ProjectData(frm).Tables("SJ_商铺A").Select("SJCal_RowType=5")(0)("参照物1")))
        Assert.Equal(Format(1040, "#,##0.00"), frm.txtSJ_EvaUnitPrice.Text)
    End Sub

    <Fact>
    Public Sub ReturnToSettingsAndDeleteTheObject()
        Dim frm As frmTrial_Market = OpenMarket()
        AddObject(frm, "商铺A")
        frm.cfgSJ_ObjectsList.Row = 1
        ' Button 6 shows the data panel, and button 7 returns to the settings panel.
        PressButton(frm, 6)
        Assert.True(frm.pnlSJ_Data.Visible)
        PressButton(frm, 7)  ' 返回设置
        Assert.True(frm.pnlSJ_Setting.Visible)

        ' Yes confirms the deletion question.
        BoxAnswer = DialogResult.Yes
        frm.cfgSJ_ObjectsList.Row = 1
        PressButton(frm, 5)  ' 删除评估对象
        ' Only row 0 is left once the one object is gone.
        Assert.Equal(1, frm.cfgSJ_ObjectsList.Rows.Count)
        Assert.Equal(0, GetTableData(G_ProjectFileName, New DataSet, New ArrayList({"MAR_Objects"})))
        ' MAR_Objects still reads from the file, but the object's SJ_ table can no longer be read,
        ' so deleting the object drops its table.
        Assert.NotEqual(0, GetTableData(G_ProjectFileName, New DataSet, New ArrayList({"SJ_商铺A"})))
    End Sub

    <Fact>
    Public Sub NewFactorIsSavedToTheSystemData()
        Dim frm As frmTrial_Market = OpenMarket()
        ' ClickThenClose runs btnOk_Click before the DialogResult closes the dialog, so the new
        ' root factor 因素1 is stored.
        WhenShown(Of frmTMar_ElementsSet)(Sub(dlg)
                                              dlg.btnAddRoot.PerformClick()
                                              ClickThenClose(dlg, dlg.btnOk)
                                          End Sub)
        PressButton(frm, 8)  ' 因素设定

        ' SysCommon.dat here is the test's own copy in the working directory.
        Assert.Contains("因素1", ReadTable("MAR_Elements", "SysCommon.dat").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("MEName"))))
    End Sub

    <Fact>
    Public Sub RenamedCharacteristicIsSavedToTheSystemData()
        Dim frm As frmTrial_Market = OpenMarket()
        WhenShown(Of frmTMar_SpeciesSet)(Sub(dlg)
                                             ' The species name is typed into cell (1, 2) of the
                                             ' dialog's list.
                                             Type(dlg.cfgSJ_SpeciesList, 1, 2, "商业地产")
                                             ClickThenClose(dlg, dlg.btnOk)
                                         End Sub)
        PressButton(frm, 13)  ' 特性设定

        Assert.Equal({"商业地产"}, ReadTable("MAR_Species", "SysCommon.dat").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("MSName")).Trim()).ToArray())
        ' The form's own species list shows the new name too; both values are compared trimmed.
        Assert.Equal("商业地产", CStr(frm.cfgSJ_SpeciesList(2, 1)).Trim())
    End Sub

    ''' <summary>编辑参照物: a reference removed, another given its name, one added; the table follows.</summary>
    <Fact>
    Public Sub EditedReferencesTakeARemovedNameAndANewNumberColumn()
        Dim frm As frmTrial_Market = OpenMarket()
        AddObject(frm, "商铺A")
        frm.cfgSJ_ObjectsList.Row = 1
        WhenShown(Of frmTMar_AddObjGuide)(Sub(dlg)
                                              ' The first node is deleted, and the node that moves
                                              ' into its place takes the removed name 参照物1.
                                              dlg.trvUseRefers.SelectedNode = dlg.trvUseRefers.Nodes(0)
                                              dlg.btnDelRef.PerformClick()
                                              dlg.trvUseRefers.Nodes(0).Text = "参照物1"
                                              ' The numbering starts again at 1, so the first two names are taken.
                                              For i As Integer = 1 To 3
                                                  dlg.btnAddRef.PerformClick()
                                              Next
                                              dlg.btnNext.PerformClick()
                                          End Sub)
        ' Yes answers the question raised when the reference edits change the object's table.
        BoxAnswer = DialogResult.Yes
        PressButton(frm, 12)  ' 编辑参照物

        Dim sj As DataTable = ProjectData(frm).Tables("SJ_商铺A")
        ' The old 参照物2 column now carries the name 参照物1, 参照物3 is kept, and the added references
        ' end with a single new column 自定义参照物3.
        Assert.Equal({"参照物1", "参照物3", "自定义参照物1", "自定义参照物2", "自定义参照物3"}, sj.Columns.Cast(Of DataColumn)().Skip(5).Select(Function(c) c.ColumnName).ToArray())
        ' The new column is numeric, like the other reference columns.
        Assert.Equal(GetType(Double), sj.Columns("自定义参照物3").DataType)
    End Sub
End Class
