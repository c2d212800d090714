Partial Class frmSystemSetting
    ''' <summary>
    ''' The form's designer layout is not in the source. This builds every control the code uses,
    ''' one after another in a scrolling panel under the tab control, so the settings can be read and
    ''' changed; it does not restore the original arrangement.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tbcSysSetting = New System.Windows.Forms.TabControl
        Me.tbpSetPrjPath = New System.Windows.Forms.TabPage
        Me.tbpSetView = New System.Windows.Forms.TabPage
        Me.btnHelp = New System.Windows.Forms.Button
        Me.gbxPrjPath = New System.Windows.Forms.GroupBox
        Me.txtPrjPath = New System.Windows.Forms.TextBox
        Me.gbxSetColor = New System.Windows.Forms.GroupBox
        Me.btnDefault = New System.Windows.Forms.Button
        Me.lblsjtz = New System.Windows.Forms.Label
        Me.lblxmhb = New System.Windows.Forms.Label
        Me.lblColor2 = New System.Windows.Forms.Label
        Me.lblColor3 = New System.Windows.Forms.Label
        Me.tbpSetPrintRep = New System.Windows.Forms.TabPage
        Me.chkSubtotal = New System.Windows.Forms.CheckBox
        Me.chkDotZero = New System.Windows.Forms.CheckBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.gpbPrint = New System.Windows.Forms.GroupBox
        Me.gpbPage = New System.Windows.Forms.GroupBox
        Me.chkExegesis = New System.Windows.Forms.CheckBox
        Me.rbtPageFormat2 = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.rbtPageFormat1 = New System.Windows.Forms.RadioButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkAutoReduce = New System.Windows.Forms.CheckBox
        Me.nudRowsPerPage = New System.Windows.Forms.NumericUpDown
        Me.lblRows = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtTop = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtLeft = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkPrint = New System.Windows.Forms.CheckBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.pcbGraph = New System.Windows.Forms.PictureBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.rbtFen = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.rbtYuan = New System.Windows.Forms.RadioButton
        Me.Label19 = New System.Windows.Forms.Label
        Me.rbthundredYuan = New System.Windows.Forms.RadioButton
        Me.btnSet = New System.Windows.Forms.Button
        Me.chkDataGroup = New System.Windows.Forms.CheckBox
        Me.lblDataExistColor = New System.Windows.Forms.Label
        Me.lblCapitalColor = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnExplore_tp1 = New System.Windows.Forms.Button
        Me.btnExplore_tp3 = New System.Windows.Forms.Button
        Me.txtBakPath = New System.Windows.Forms.TextBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdbBakRec_10 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rdbBakRec_5 = New System.Windows.Forms.RadioButton
        Me.rdbBakRec_20 = New System.Windows.Forms.RadioButton
        Me.chbIsAutoBk = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.chbIsDuBk = New System.Windows.Forms.CheckBox
        Me.lblDuBkInterval = New System.Windows.Forms.Label
        Me.txtTimeInterval = New System.Windows.Forms.TextBox
        Me.labColor5 = New System.Windows.Forms.Label
        Me.tbpOther = New System.Windows.Forms.TabPage
        Me.RadioButtonRight = New System.Windows.Forms.RadioButton
        Me.RadioButtonLeft = New System.Windows.Forms.RadioButton
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.chkAutoRunFrmData = New System.Windows.Forms.CheckBox
        Me.chkZero = New System.Windows.Forms.CheckBox
        Me.chkSelectAllPr = New System.Windows.Forms.CheckBox
        Me.txtPGjigou = New System.Windows.Forms.TextBox
        Me.txtFrdaibiao = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkZhushiColor = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.lblColorWord = New System.Windows.Forms.Label
        Me.lblDGColorA = New System.Windows.Forms.Label
        Me.lblDGColorC = New System.Windows.Forms.Label
        Me.lblDGColorB = New System.Windows.Forms.Label
        Me.chkDGisColor = New System.Windows.Forms.CheckBox
        Me.LabelC = New System.Windows.Forms.Label
        Me.LabelB = New System.Windows.Forms.Label
        Me.LabelA = New System.Windows.Forms.Label
        Me.LabelE = New System.Windows.Forms.Label
        Me.LabelD = New System.Windows.Forms.Label
        Me.lblDGColorE = New System.Windows.Forms.Label
        Me.lblDGColorD = New System.Windows.Forms.Label
        Me.GroupBoxdg = New System.Windows.Forms.GroupBox
        Me.RadioPGflg = New System.Windows.Forms.RadioButton
        Me.RadioDGflg = New System.Windows.Forms.RadioButton
        Me.chkPrintEachObj = New System.Windows.Forms.CheckBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.chkIsUnionPrj = New System.Windows.Forms.CheckBox
        Me.chbIsDoBkDoc = New System.Windows.Forms.CheckBox
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Dim panel As New System.Windows.Forms.FlowLayoutPanel
        panel.Dock = System.Windows.Forms.DockStyle.Fill
        panel.AutoScroll = True
        Me.tbcSysSetting.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbcSysSetting.Height = 24
        Me.tbcSysSetting.Controls.Add(Me.tbpSetPrjPath)
        Me.tbcSysSetting.Controls.Add(Me.tbpSetView)
        Me.tbcSysSetting.Controls.Add(Me.tbpSetPrintRep)
        Me.tbcSysSetting.Controls.Add(Me.tbpOther)
        panel.Controls.Add(Me.GroupBox4)
        panel.Controls.Add(Me.GroupBox3)
        panel.Controls.Add(Me.btnOk)
        panel.Controls.Add(Me.btnCancel)
        panel.Controls.Add(Me.btnHelp)
        panel.Controls.Add(Me.gbxPrjPath)
        panel.Controls.Add(Me.txtPrjPath)
        panel.Controls.Add(Me.gbxSetColor)
        panel.Controls.Add(Me.btnDefault)
        Me.lblsjtz.AutoSize = True
        panel.Controls.Add(Me.lblsjtz)
        Me.lblxmhb.AutoSize = True
        panel.Controls.Add(Me.lblxmhb)
        Me.lblColor2.AutoSize = True
        panel.Controls.Add(Me.lblColor2)
        Me.lblColor3.AutoSize = True
        panel.Controls.Add(Me.lblColor3)
        panel.Controls.Add(Me.chkSubtotal)
        panel.Controls.Add(Me.chkDotZero)
        panel.Controls.Add(Me.btnBrowse)
        panel.Controls.Add(Me.gpbPrint)
        panel.Controls.Add(Me.gpbPage)
        panel.Controls.Add(Me.chkExegesis)
        panel.Controls.Add(Me.rbtPageFormat2)
        Me.Label8.AutoSize = True
        panel.Controls.Add(Me.Label8)
        panel.Controls.Add(Me.rbtPageFormat1)
        Me.Label7.AutoSize = True
        panel.Controls.Add(Me.Label7)
        panel.Controls.Add(Me.chkAutoReduce)
        panel.Controls.Add(Me.nudRowsPerPage)
        Me.lblRows.AutoSize = True
        panel.Controls.Add(Me.lblRows)
        Me.Label9.AutoSize = True
        panel.Controls.Add(Me.Label9)
        panel.Controls.Add(Me.txtTop)
        Me.Label12.AutoSize = True
        panel.Controls.Add(Me.Label12)
        panel.Controls.Add(Me.txtLeft)
        Me.Label13.AutoSize = True
        panel.Controls.Add(Me.Label13)
        panel.Controls.Add(Me.txtWidth)
        Me.Label14.AutoSize = True
        panel.Controls.Add(Me.Label14)
        panel.Controls.Add(Me.txtHeight)
        Me.Label15.AutoSize = True
        panel.Controls.Add(Me.Label15)
        Me.Label1.AutoSize = True
        panel.Controls.Add(Me.Label1)
        panel.Controls.Add(Me.chkPrint)
        Me.Label16.AutoSize = True
        panel.Controls.Add(Me.Label16)
        Me.Label3.AutoSize = True
        panel.Controls.Add(Me.Label3)
        panel.Controls.Add(Me.pcbGraph)
        Me.Label17.AutoSize = True
        panel.Controls.Add(Me.Label17)
        panel.Controls.Add(Me.rbtFen)
        Me.Label2.AutoSize = True
        panel.Controls.Add(Me.Label2)
        panel.Controls.Add(Me.rbtYuan)
        Me.Label19.AutoSize = True
        panel.Controls.Add(Me.Label19)
        panel.Controls.Add(Me.rbthundredYuan)
        panel.Controls.Add(Me.btnSet)
        panel.Controls.Add(Me.chkDataGroup)
        Me.lblDataExistColor.AutoSize = True
        panel.Controls.Add(Me.lblDataExistColor)
        Me.lblCapitalColor.AutoSize = True
        panel.Controls.Add(Me.lblCapitalColor)
        Me.Label10.AutoSize = True
        panel.Controls.Add(Me.Label10)
        panel.Controls.Add(Me.GroupBox5)
        Me.Label11.AutoSize = True
        panel.Controls.Add(Me.Label11)
        panel.Controls.Add(Me.btnExplore_tp1)
        panel.Controls.Add(Me.btnExplore_tp3)
        panel.Controls.Add(Me.txtBakPath)
        panel.Controls.Add(Me.GroupBox6)
        panel.Controls.Add(Me.GroupBox7)
        panel.Controls.Add(Me.GroupBox1)
        panel.Controls.Add(Me.rdbBakRec_10)
        panel.Controls.Add(Me.GroupBox2)
        panel.Controls.Add(Me.rdbBakRec_5)
        panel.Controls.Add(Me.rdbBakRec_20)
        panel.Controls.Add(Me.chbIsAutoBk)
        Me.Label6.AutoSize = True
        panel.Controls.Add(Me.Label6)
        panel.Controls.Add(Me.chbIsDuBk)
        Me.lblDuBkInterval.AutoSize = True
        panel.Controls.Add(Me.lblDuBkInterval)
        panel.Controls.Add(Me.txtTimeInterval)
        Me.labColor5.AutoSize = True
        panel.Controls.Add(Me.labColor5)
        panel.Controls.Add(Me.RadioButtonRight)
        panel.Controls.Add(Me.RadioButtonLeft)
        panel.Controls.Add(Me.GroupBox8)
        panel.Controls.Add(Me.chkAutoRunFrmData)
        panel.Controls.Add(Me.chkZero)
        panel.Controls.Add(Me.chkSelectAllPr)
        panel.Controls.Add(Me.txtPGjigou)
        panel.Controls.Add(Me.txtFrdaibiao)
        Me.Label4.AutoSize = True
        panel.Controls.Add(Me.Label4)
        panel.Controls.Add(Me.chkZhushiColor)
        Me.Label5.AutoSize = True
        panel.Controls.Add(Me.Label5)
        panel.Controls.Add(Me.GroupBox9)
        Me.lblColorWord.AutoSize = True
        panel.Controls.Add(Me.lblColorWord)
        Me.lblDGColorA.AutoSize = True
        panel.Controls.Add(Me.lblDGColorA)
        Me.lblDGColorC.AutoSize = True
        panel.Controls.Add(Me.lblDGColorC)
        Me.lblDGColorB.AutoSize = True
        panel.Controls.Add(Me.lblDGColorB)
        panel.Controls.Add(Me.chkDGisColor)
        Me.LabelC.AutoSize = True
        panel.Controls.Add(Me.LabelC)
        Me.LabelB.AutoSize = True
        panel.Controls.Add(Me.LabelB)
        Me.LabelA.AutoSize = True
        panel.Controls.Add(Me.LabelA)
        Me.LabelE.AutoSize = True
        panel.Controls.Add(Me.LabelE)
        Me.LabelD.AutoSize = True
        panel.Controls.Add(Me.LabelD)
        Me.lblDGColorE.AutoSize = True
        panel.Controls.Add(Me.lblDGColorE)
        Me.lblDGColorD.AutoSize = True
        panel.Controls.Add(Me.lblDGColorD)
        panel.Controls.Add(Me.GroupBoxdg)
        panel.Controls.Add(Me.RadioPGflg)
        panel.Controls.Add(Me.RadioDGflg)
        panel.Controls.Add(Me.chkPrintEachObj)
        panel.Controls.Add(Me.GroupBox10)
        panel.Controls.Add(Me.chkIsUnionPrj)
        panel.Controls.Add(Me.chbIsDoBkDoc)
        panel.Controls.Add(Me.GroupBox11)
        ' OK closes with DialogResult.OK (frmMain saves then; Closing keeps the form open after a
        ' rejected backup interval), Cancel with DialogResult.Cancel. The captions are not in the
        ' source: every other control shows its name, and the colour labels keep a size to be
        ' double-clicked. Each control is named after its field, as btnExplore_Click reads Name.
        For Each p As System.Reflection.PropertyInfo In Me.GetType().GetProperties(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.DeclaredOnly)
            If GetType(System.Windows.Forms.Control).IsAssignableFrom(p.PropertyType) AndAlso p.GetIndexParameters().Length = 0 Then
                Dim ctl As System.Windows.Forms.Control = CType(p.GetValue(Me, Nothing), System.Windows.Forms.Control)
                If ctl IsNot Nothing Then ctl.Name = p.Name
            End If
        Next
        ' Radio buttons that choose one setting share a box of their own, so that choosing one
        ' setting leaves the others.
        For Each group As System.Windows.Forms.RadioButton() In New System.Windows.Forms.RadioButton()() { _
                New System.Windows.Forms.RadioButton() {Me.rbtPageFormat1, Me.rbtPageFormat2}, _
                New System.Windows.Forms.RadioButton() {Me.rbtFen, Me.rbtYuan, Me.rbthundredYuan}, _
                New System.Windows.Forms.RadioButton() {Me.rdbBakRec_5, Me.rdbBakRec_10, Me.rdbBakRec_20}, _
                New System.Windows.Forms.RadioButton() {Me.RadioButtonLeft, Me.RadioButtonRight}, _
                New System.Windows.Forms.RadioButton() {Me.RadioPGflg, Me.RadioDGflg}}
            Dim box As New System.Windows.Forms.FlowLayoutPanel
            box.AutoSize = True
            box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            panel.Controls.Add(box)
            panel.Controls.SetChildIndex(box, panel.Controls.GetChildIndex(group(0)))
            box.Controls.AddRange(group)
        Next
        Me.btnOk.Text = "确定"
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCancel.Text = "取消"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        For Each c As System.Windows.Forms.Control In panel.Controls
            If c.Text = "" AndAlso Not TypeOf c Is System.Windows.Forms.TextBoxBase AndAlso Not TypeOf c Is System.Windows.Forms.NumericUpDown Then c.Text = c.Name
        Next
        Me.Controls.Add(panel)
        Me.Controls.Add(Me.tbcSysSetting)
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Name = "frmSystemSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub
End Class
