Partial Class frmTMar_AddObjGuide
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblObjInfo As System.Windows.Forms.Label
    Friend WithEvents pnlStep5 As System.Windows.Forms.Panel
    Friend WithEvents lblFinish As System.Windows.Forms.Label
    Friend WithEvents pnlStep4 As System.Windows.Forms.Panel
    Friend WithEvents btnDelRef As System.Windows.Forms.Button
    Friend WithEvents btnAddRef As System.Windows.Forms.Button
    Friend WithEvents trvUseRefers As System.Windows.Forms.TreeView
    Friend WithEvents pnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents btnSetEle As System.Windows.Forms.Button
    Friend WithEvents lblUseElements As System.Windows.Forms.Label
    Friend WithEvents lblSourceElements As System.Windows.Forms.Label
    Friend WithEvents btnToLeft As System.Windows.Forms.Button
    Friend WithEvents btnToRight As System.Windows.Forms.Button
    Friend WithEvents trvUseElements As System.Windows.Forms.TreeView
    Friend WithEvents trvSourceElements As System.Windows.Forms.TreeView
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents btnAddSpecies As System.Windows.Forms.Button
    Friend WithEvents lblObjSpeSel As System.Windows.Forms.Label
    Friend WithEvents cbxSelSpecies As System.Windows.Forms.ComboBox
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents txtObjDes As System.Windows.Forms.TextBox
    Friend WithEvents lblObjDes As System.Windows.Forms.Label
    Friend WithEvents lblObjName As System.Windows.Forms.Label
    Friend WithEvents txtObjName As System.Windows.Forms.TextBox
    Friend WithEvents pnlContainer As System.Windows.Forms.Panel
    Friend WithEvents lblSpeciesDes As System.Windows.Forms.Label
    Friend WithEvents lblRefer As System.Windows.Forms.Label
    Friend WithEvents lblObjBasInfo As System.Windows.Forms.Label
    Friend WithEvents lblReferDes As System.Windows.Forms.Label
    Friend WithEvents lblUsrElementInf As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnEditRef As System.Windows.Forms.Button
#Region "Windows 窗体设计器生成的代码 "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTMar_AddObjGuide))
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblObjInfo = New System.Windows.Forms.Label
        Me.pnlStep5 = New System.Windows.Forms.Panel
        Me.lblFinish = New System.Windows.Forms.Label
        Me.pnlStep4 = New System.Windows.Forms.Panel
        Me.btnEditRef = New System.Windows.Forms.Button
        Me.lblReferDes = New System.Windows.Forms.Label
        Me.lblRefer = New System.Windows.Forms.Label
        Me.btnDelRef = New System.Windows.Forms.Button
        Me.btnAddRef = New System.Windows.Forms.Button
        Me.trvUseRefers = New System.Windows.Forms.TreeView
        Me.pnlStep3 = New System.Windows.Forms.Panel
        Me.lblUsrElementInf = New System.Windows.Forms.Label
        Me.btnSetEle = New System.Windows.Forms.Button
        Me.lblUseElements = New System.Windows.Forms.Label
        Me.lblSourceElements = New System.Windows.Forms.Label
        Me.btnToLeft = New System.Windows.Forms.Button
        Me.btnToRight = New System.Windows.Forms.Button
        Me.trvUseElements = New System.Windows.Forms.TreeView
        Me.trvSourceElements = New System.Windows.Forms.TreeView
        Me.pnlStep2 = New System.Windows.Forms.Panel
        Me.lblSpeciesDes = New System.Windows.Forms.Label
        Me.btnAddSpecies = New System.Windows.Forms.Button
        Me.lblObjSpeSel = New System.Windows.Forms.Label
        Me.cbxSelSpecies = New System.Windows.Forms.ComboBox
        Me.pnlStep1 = New System.Windows.Forms.Panel
        Me.lblObjBasInfo = New System.Windows.Forms.Label
        Me.txtObjDes = New System.Windows.Forms.TextBox
        Me.lblObjDes = New System.Windows.Forms.Label
        Me.lblObjName = New System.Windows.Forms.Label
        Me.txtObjName = New System.Windows.Forms.TextBox
        Me.pnlContainer = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlStep5.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(99, 199)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(87, 22)
        Me.btnBack.TabIndex = 5
        Me.btnBack.Text = "< 上一步(&B)"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(196, 199)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(87, 22)
        Me.btnNext.TabIndex = 6
        Me.btnNext.Text = "下一步(&N) >"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(293, 199)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 22)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取消(&C)"
        '
        'lblObjInfo
        '
        Me.lblObjInfo.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblObjInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblObjInfo.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblObjInfo.Image = CType(resources.GetObject("lblObjInfo.Image"), System.Drawing.Image)
        Me.lblObjInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblObjInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblObjInfo.Name = "lblObjInfo"
        Me.lblObjInfo.Size = New System.Drawing.Size(389, 48)
        Me.lblObjInfo.TabIndex = 8
        Me.lblObjInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlStep5
        '
        Me.pnlStep5.Controls.Add(Me.lblFinish)
        Me.pnlStep5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep5.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep5.Name = "pnlStep5"
        Me.pnlStep5.Size = New System.Drawing.Size(389, 142)
        Me.pnlStep5.TabIndex = 4
        Me.pnlStep5.Visible = False
        '
        'lblFinish
        '
        Me.lblFinish.Location = New System.Drawing.Point(20, 15)
        Me.lblFinish.Name = "lblFinish"
        Me.lblFinish.Size = New System.Drawing.Size(304, 48)
        Me.lblFinish.TabIndex = 0
        Me.lblFinish.Text = "您已成功地输入了设置评估对象所需的所有信息。       同时将生成新的市价法评估预测计算表" & _
        "。                     请单击""完成""来保存这些设置。                     "
        '
        'pnlStep4
        '
        Me.pnlStep4.Controls.Add(Me.btnEditRef)
        Me.pnlStep4.Controls.Add(Me.lblReferDes)
        Me.pnlStep4.Controls.Add(Me.lblRefer)
        Me.pnlStep4.Controls.Add(Me.btnDelRef)
        Me.pnlStep4.Controls.Add(Me.btnAddRef)
        Me.pnlStep4.Controls.Add(Me.trvUseRefers)
        Me.pnlStep4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep4.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep4.Name = "pnlStep4"
        Me.pnlStep4.Size = New System.Drawing.Size(389, 142)
        Me.pnlStep4.TabIndex = 3
        Me.pnlStep4.Visible = False
        '
        'btnEditRef
        '
        Me.btnEditRef.Location = New System.Drawing.Point(290, 73)
        Me.btnEditRef.Name = "btnEditRef"
        Me.btnEditRef.Size = New System.Drawing.Size(56, 22)
        Me.btnEditRef.TabIndex = 11
        Me.btnEditRef.Text = "编辑"
        '
        'lblReferDes
        '
        Me.lblReferDes.Location = New System.Drawing.Point(20, 15)
        Me.lblReferDes.Name = "lblReferDes"
        Me.lblReferDes.Size = New System.Drawing.Size(360, 16)
        Me.lblReferDes.TabIndex = 10
        Me.lblReferDes.Text = "根据需要设定多个有参考价值的参照物来与评估对象作比较。"
        '
        'lblRefer
        '
        Me.lblRefer.AutoSize = True
        Me.lblRefer.Location = New System.Drawing.Point(20, 40)
        Me.lblRefer.Name = "lblRefer"
        Me.lblRefer.Size = New System.Drawing.Size(66, 17)
        Me.lblRefer.TabIndex = 9
        Me.lblRefer.Text = "参照物设置"
        '
        'btnDelRef
        '
        Me.btnDelRef.Location = New System.Drawing.Point(290, 104)
        Me.btnDelRef.Name = "btnDelRef"
        Me.btnDelRef.Size = New System.Drawing.Size(56, 22)
        Me.btnDelRef.TabIndex = 8
        Me.btnDelRef.Text = "移除"
        '
        'btnAddRef
        '
        Me.btnAddRef.Location = New System.Drawing.Point(290, 42)
        Me.btnAddRef.Name = "btnAddRef"
        Me.btnAddRef.Size = New System.Drawing.Size(56, 22)
        Me.btnAddRef.TabIndex = 7
        Me.btnAddRef.Text = "添加"
        '
        'trvUseRefers
        '
        Me.trvUseRefers.HideSelection = False
        Me.trvUseRefers.ImageIndex = -1
        Me.trvUseRefers.LabelEdit = True
        Me.trvUseRefers.Location = New System.Drawing.Point(110, 40)
        Me.trvUseRefers.Name = "trvUseRefers"
        Me.trvUseRefers.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("参照物1"), New System.Windows.Forms.TreeNode("参照物2"), New System.Windows.Forms.TreeNode("参照物3")})
        Me.trvUseRefers.SelectedImageIndex = -1
        Me.trvUseRefers.ShowLines = False
        Me.trvUseRefers.ShowPlusMinus = False
        Me.trvUseRefers.ShowRootLines = False
        Me.trvUseRefers.Size = New System.Drawing.Size(168, 90)
        Me.trvUseRefers.TabIndex = 0
        '
        'pnlStep3
        '
        Me.pnlStep3.Controls.Add(Me.lblUsrElementInf)
        Me.pnlStep3.Controls.Add(Me.btnSetEle)
        Me.pnlStep3.Controls.Add(Me.lblUseElements)
        Me.pnlStep3.Controls.Add(Me.lblSourceElements)
        Me.pnlStep3.Controls.Add(Me.btnToLeft)
        Me.pnlStep3.Controls.Add(Me.btnToRight)
        Me.pnlStep3.Controls.Add(Me.trvUseElements)
        Me.pnlStep3.Controls.Add(Me.trvSourceElements)
        Me.pnlStep3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep3.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(389, 142)
        Me.pnlStep3.TabIndex = 2
        Me.pnlStep3.Visible = False
        '
        'lblUsrElementInf
        '
        Me.lblUsrElementInf.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblUsrElementInf.Location = New System.Drawing.Point(32, 142)
        Me.lblUsrElementInf.Name = "lblUsrElementInf"
        Me.lblUsrElementInf.Size = New System.Drawing.Size(344, 25)
        Me.lblUsrElementInf.TabIndex = 8
        '
        'btnSetEle
        '
        Me.btnSetEle.Location = New System.Drawing.Point(165, 110)
        Me.btnSetEle.Name = "btnSetEle"
        Me.btnSetEle.Size = New System.Drawing.Size(64, 22)
        Me.btnSetEle.TabIndex = 7
        Me.btnSetEle.Text = "因素设定"
        Me.btnSetEle.Visible = False
        '
        'lblUseElements
        '
        Me.lblUseElements.AutoSize = True
        Me.lblUseElements.Location = New System.Drawing.Point(237, 14)
        Me.lblUseElements.Name = "lblUseElements"
        Me.lblUseElements.Size = New System.Drawing.Size(54, 17)
        Me.lblUseElements.TabIndex = 6
        Me.lblUseElements.Text = "使用因素"
        '
        'lblSourceElements
        '
        Me.lblSourceElements.AutoSize = True
        Me.lblSourceElements.Location = New System.Drawing.Point(16, 14)
        Me.lblSourceElements.Name = "lblSourceElements"
        Me.lblSourceElements.Size = New System.Drawing.Size(79, 17)
        Me.lblSourceElements.TabIndex = 5
        Me.lblSourceElements.Text = "供选择的因素"
        '
        'btnToLeft
        '
        Me.btnToLeft.Enabled = False
        Me.btnToLeft.Location = New System.Drawing.Point(172, 73)
        Me.btnToLeft.Name = "btnToLeft"
        Me.btnToLeft.Size = New System.Drawing.Size(48, 22)
        Me.btnToLeft.TabIndex = 4
        Me.btnToLeft.Text = "<<"
        '
        'btnToRight
        '
        Me.btnToRight.Enabled = False
        Me.btnToRight.Location = New System.Drawing.Point(172, 36)
        Me.btnToRight.Name = "btnToRight"
        Me.btnToRight.Size = New System.Drawing.Size(48, 22)
        Me.btnToRight.TabIndex = 3
        Me.btnToRight.Text = ">>"
        '
        'trvUseElements
        '
        Me.trvUseElements.ImageIndex = -1
        Me.trvUseElements.Location = New System.Drawing.Point(237, 32)
        Me.trvUseElements.Name = "trvUseElements"
        Me.trvUseElements.SelectedImageIndex = -1
        Me.trvUseElements.Size = New System.Drawing.Size(139, 100)
        Me.trvUseElements.TabIndex = 2
        '
        'trvSourceElements
        '
        Me.trvSourceElements.HideSelection = False
        Me.trvSourceElements.ImageIndex = -1
        Me.trvSourceElements.Location = New System.Drawing.Point(16, 32)
        Me.trvSourceElements.Name = "trvSourceElements"
        Me.trvSourceElements.SelectedImageIndex = -1
        Me.trvSourceElements.Size = New System.Drawing.Size(139, 100)
        Me.trvSourceElements.TabIndex = 1
        Me.trvSourceElements.Tag = ""
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.lblSpeciesDes)
        Me.pnlStep2.Controls.Add(Me.btnAddSpecies)
        Me.pnlStep2.Controls.Add(Me.lblObjSpeSel)
        Me.pnlStep2.Controls.Add(Me.cbxSelSpecies)
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(389, 142)
        Me.pnlStep2.TabIndex = 1
        Me.pnlStep2.Visible = False
        '
        'lblSpeciesDes
        '
        Me.lblSpeciesDes.Location = New System.Drawing.Point(20, 15)
        Me.lblSpeciesDes.Name = "lblSpeciesDes"
        Me.lblSpeciesDes.Size = New System.Drawing.Size(276, 32)
        Me.lblSpeciesDes.TabIndex = 4
        Me.lblSpeciesDes.Text = "为评估对象选择所属特性。                   根据该特性，您能够快速找到相应的评估对象。"
        '
        'btnAddSpecies
        '
        Me.btnAddSpecies.Location = New System.Drawing.Point(272, 55)
        Me.btnAddSpecies.Name = "btnAddSpecies"
        Me.btnAddSpecies.Size = New System.Drawing.Size(65, 22)
        Me.btnAddSpecies.TabIndex = 1
        Me.btnAddSpecies.Text = "添加特性"
        Me.btnAddSpecies.Visible = False
        '
        'lblObjSpeSel
        '
        Me.lblObjSpeSel.AutoSize = True
        Me.lblObjSpeSel.Location = New System.Drawing.Point(20, 60)
        Me.lblObjSpeSel.Name = "lblObjSpeSel"
        Me.lblObjSpeSel.Size = New System.Drawing.Size(54, 17)
        Me.lblObjSpeSel.TabIndex = 2
        Me.lblObjSpeSel.Text = "特性选择"
        Me.lblObjSpeSel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxSelSpecies
        '
        Me.cbxSelSpecies.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSelSpecies.DropDownWidth = 105
        Me.cbxSelSpecies.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cbxSelSpecies.Location = New System.Drawing.Point(95, 57)
        Me.cbxSelSpecies.Name = "cbxSelSpecies"
        Me.cbxSelSpecies.Size = New System.Drawing.Size(160, 20)
        Me.cbxSelSpecies.TabIndex = 0
        '
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.lblObjBasInfo)
        Me.pnlStep1.Controls.Add(Me.txtObjDes)
        Me.pnlStep1.Controls.Add(Me.lblObjDes)
        Me.pnlStep1.Controls.Add(Me.lblObjName)
        Me.pnlStep1.Controls.Add(Me.txtObjName)
        Me.pnlStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(389, 142)
        Me.pnlStep1.TabIndex = 0
        Me.pnlStep1.Visible = False
        '
        'lblObjBasInfo
        '
        Me.lblObjBasInfo.Location = New System.Drawing.Point(20, 15)
        Me.lblObjBasInfo.Name = "lblObjBasInfo"
        Me.lblObjBasInfo.Size = New System.Drawing.Size(246, 32)
        Me.lblObjBasInfo.TabIndex = 4
        Me.lblObjBasInfo.Text = "评估对象名用来标识唯一的评估对象。                您可以在这里设置它的基本信息。"
        Me.lblObjBasInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtObjDes
        '
        Me.txtObjDes.Location = New System.Drawing.Point(120, 83)
        Me.txtObjDes.Multiline = True
        Me.txtObjDes.Name = "txtObjDes"
        Me.txtObjDes.Size = New System.Drawing.Size(224, 42)
        Me.txtObjDes.TabIndex = 1
        Me.txtObjDes.Text = ""
        '
        'lblObjDes
        '
        Me.lblObjDes.Location = New System.Drawing.Point(20, 83)
        Me.lblObjDes.Name = "lblObjDes"
        Me.lblObjDes.Size = New System.Drawing.Size(79, 21)
        Me.lblObjDes.TabIndex = 3
        Me.lblObjDes.Text = "评估对象内容"
        Me.lblObjDes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblObjName
        '
        Me.lblObjName.Location = New System.Drawing.Point(20, 52)
        Me.lblObjName.Name = "lblObjName"
        Me.lblObjName.Size = New System.Drawing.Size(79, 21)
        Me.lblObjName.TabIndex = 2
        Me.lblObjName.Text = "评估对象名称"
        Me.lblObjName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtObjName
        '
        Me.txtObjName.Location = New System.Drawing.Point(120, 52)
        Me.txtObjName.Name = "txtObjName"
        Me.txtObjName.Size = New System.Drawing.Size(120, 21)
        Me.txtObjName.TabIndex = 0
        Me.txtObjName.Text = ""
        '
        'pnlContainer
        '
        Me.pnlContainer.Controls.Add(Me.pnlStep1)
        Me.pnlContainer.Controls.Add(Me.pnlStep5)
        Me.pnlContainer.Controls.Add(Me.pnlStep3)
        Me.pnlContainer.Controls.Add(Me.pnlStep2)
        Me.pnlContainer.Controls.Add(Me.pnlStep4)
        Me.pnlContainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlContainer.Location = New System.Drawing.Point(0, 48)
        Me.pnlContainer.Name = "pnlContainer"
        Me.pnlContainer.Size = New System.Drawing.Size(389, 142)
        Me.pnlContainer.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 190)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(389, 2)
        Me.Label2.TabIndex = 16
        '
        'frmTMar_AddObjGuide
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(389, 230)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pnlContainer)
        Me.Controls.Add(Me.lblObjInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTMar_AddObjGuide"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "添加评估对象向导"
        Me.pnlStep5.ResumeLayout(False)
        Me.pnlStep4.ResumeLayout(False)
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
