Partial Class frmRptGroup
    Inherits WELSALIA.FrmMdiChild

#Region " Windows 窗体设计器生成的代码 "

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        If Not (m_DataTableUsed Is Nothing) Then
            m_DataTableUsed = Nothing
        End If
        If Not (m_DataViewUsed Is Nothing) Then
            m_DataViewUsed = Nothing
        End If
        If Not (m_DataTableT2 Is Nothing) Then
            m_DataTableT2 = Nothing
        End If
        If Not (m_DataTableT5 Is Nothing) Then
            m_DataTableT5 = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents c1clGroupAnalysis1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents c1clGroupAnalysis2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1clGroupAnalysis3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1clGroupAnalysis4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdGroup01 As C1.Win.C1Command.C1Command
    Friend WithEvents c1cmdGroup02 As C1.Win.C1Command.C1Command
    Friend WithEvents c1cmdGroup03 As C1.Win.C1Command.C1Command
    Friend WithEvents c1cmdGroup04 As C1.Win.C1Command.C1Command


    ' 注意: 以下过程是 Windows 窗体设计器所必需的
    ' 可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRptGroup))
        Me.C1ZoomMenu = New C1.Win.C1Command.C1ContextMenu
        Me.c1clZoom200 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdZoom200 = New C1.Win.C1Command.C1Command
        Me.c1clZoom100 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdZoom100 = New C1.Win.C1Command.C1Command
        Me.c1clZoom75 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdZoom75 = New C1.Win.C1Command.C1Command
        Me.c1clZoom50 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdZoom50 = New C1.Win.C1Command.C1Command
        Me.c1clZoom25 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdZoom25 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1Split = New C1.Win.C1Command.C1Command
        Me.c1clFitWindow = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdFitWindow = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1Split1 = New C1.Win.C1Command.C1Command
        Me.c1clOnePage = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdOnePage = New C1.Win.C1Command.C1Command
        Me.c1clTwoPage = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdTwoPage = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1AnalysisTableMenu = New C1.Win.C1Command.C1ContextMenu
        Me.c1clGroupAnalysis1 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdGroup01 = New C1.Win.C1Command.C1Command
        Me.c1clGroupAnalysis2 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdGroup02 = New C1.Win.C1Command.C1Command
        Me.c1clGroupAnalysis3 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdGroup03 = New C1.Win.C1Command.C1Command
        Me.c1clGroupAnalysis4 = New C1.Win.C1Command.C1CommandLink
        Me.c1cmdGroup04 = New C1.Win.C1Command.C1Command
        Me.ppv = New System.Windows.Forms.PrintPreviewControl
        Me.c1rMainReport = New C1.Win.C1Report.C1Report
        Me.PanelToolEx = New System.Windows.Forms.Panel
        Me.chkT2Col4 = New System.Windows.Forms.CheckBox
        Me.chkT2Col3 = New System.Windows.Forms.CheckBox
        Me.chkT2Col2 = New System.Windows.Forms.CheckBox
        Me.chkT2Col1 = New System.Windows.Forms.CheckBox
        Me.cmbSubItem = New System.Windows.Forms.ComboBox
        Me.ubRefresh = New UserButton
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1rMainReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelToolEx.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHead
        '
        Me.panHead.DockPadding.Left = 5
        Me.panHead.Name = "panHead"
        Me.panHead.Size = New System.Drawing.Size(773, 20)
        '
        'PanelTool
        '
        Me.PanelTool.BackColor = System.Drawing.Color.White
        Me.PanelTool.DockPadding.Left = 4
        Me.PanelTool.DockPadding.Right = 4
        Me.PanelTool.Name = "PanelTool"
        Me.PanelTool.Size = New System.Drawing.Size(773, 20)
        '
        'C1ZoomMenu
        '
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom200)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom100)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom75)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom50)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clZoom25)
        Me.C1ZoomMenu.CommandLinks.Add(Me.C1CommandLink1)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clFitWindow)
        Me.C1ZoomMenu.CommandLinks.Add(Me.C1CommandLink2)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clOnePage)
        Me.C1ZoomMenu.CommandLinks.Add(Me.c1clTwoPage)
        Me.C1ZoomMenu.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1ZoomMenu.Name = "C1ZoomMenu"
        '
        'c1clZoom200
        '
        Me.c1clZoom200.Command = Me.c1cmdZoom200
        '
        'c1cmdZoom200
        '
        Me.c1cmdZoom200.Name = "c1cmdZoom200"
        Me.c1cmdZoom200.Text = "200%"
        '
        'c1clZoom100
        '
        Me.c1clZoom100.Command = Me.c1cmdZoom100
        '
        'c1cmdZoom100
        '
        Me.c1cmdZoom100.Name = "c1cmdZoom100"
        Me.c1cmdZoom100.Text = "100%"
        '
        'c1clZoom75
        '
        Me.c1clZoom75.Command = Me.c1cmdZoom75
        '
        'c1cmdZoom75
        '
        Me.c1cmdZoom75.Name = "c1cmdZoom75"
        Me.c1cmdZoom75.Text = "75%"
        '
        'c1clZoom50
        '
        Me.c1clZoom50.Command = Me.c1cmdZoom50
        '
        'c1cmdZoom50
        '
        Me.c1cmdZoom50.Name = "c1cmdZoom50"
        Me.c1cmdZoom50.Text = "50%"
        '
        'c1clZoom25
        '
        Me.c1clZoom25.Command = Me.c1cmdZoom25
        '
        'c1cmdZoom25
        '
        Me.c1cmdZoom25.Name = "c1cmdZoom25"
        Me.c1cmdZoom25.Text = "25%"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.C1Split
        '
        'C1Split
        '
        Me.C1Split.Name = "C1Split"
        Me.C1Split.Text = "-"
        '
        'c1clFitWindow
        '
        Me.c1clFitWindow.Command = Me.c1cmdFitWindow
        '
        'c1cmdFitWindow
        '
        Me.c1cmdFitWindow.Name = "c1cmdFitWindow"
        Me.c1cmdFitWindow.Text = "适合窗口"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.C1Split1
        '
        'C1Split1
        '
        Me.C1Split1.Name = "C1Split1"
        Me.C1Split1.Text = "-"
        '
        'c1clOnePage
        '
        Me.c1clOnePage.Command = Me.c1cmdOnePage
        '
        'c1cmdOnePage
        '
        Me.c1cmdOnePage.Name = "c1cmdOnePage"
        Me.c1cmdOnePage.Text = "显示一页"
        '
        'c1clTwoPage
        '
        Me.c1clTwoPage.Command = Me.c1cmdTwoPage
        '
        'c1cmdTwoPage
        '
        Me.c1cmdTwoPage.Name = "c1cmdTwoPage"
        Me.c1cmdTwoPage.Text = "显示两页"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ZoomMenu)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom200)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom100)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom75)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom50)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdZoom25)
        Me.C1CommandHolder1.Commands.Add(Me.C1Split)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdFitWindow)
        Me.C1CommandHolder1.Commands.Add(Me.C1Split1)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdOnePage)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdTwoPage)
        Me.C1CommandHolder1.Commands.Add(Me.C1AnalysisTableMenu)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdGroup01)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdGroup02)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdGroup03)
        Me.C1CommandHolder1.Commands.Add(Me.c1cmdGroup04)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1AnalysisTableMenu
        '
        Me.C1AnalysisTableMenu.CommandLinks.Add(Me.c1clGroupAnalysis1)
        Me.C1AnalysisTableMenu.CommandLinks.Add(Me.c1clGroupAnalysis2)
        Me.C1AnalysisTableMenu.CommandLinks.Add(Me.c1clGroupAnalysis3)
        Me.C1AnalysisTableMenu.CommandLinks.Add(Me.c1clGroupAnalysis4)
        Me.C1AnalysisTableMenu.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1AnalysisTableMenu.Name = "C1AnalysisTableMenu"
        '
        'c1clGroupAnalysis1
        '
        Me.c1clGroupAnalysis1.Command = Me.c1cmdGroup01
        Me.c1clGroupAnalysis1.Text = "1. 评估结果统计表"
        '
        'c1cmdGroup01
        '
        Me.c1cmdGroup01.Checked = True
        Me.c1cmdGroup01.Name = "c1cmdGroup01"
        '
        'c1clGroupAnalysis2
        '
        Me.c1clGroupAnalysis2.Command = Me.c1cmdGroup02
        Me.c1clGroupAnalysis2.Text = "2. 固定资产分析表"
        '
        'c1cmdGroup02
        '
        Me.c1cmdGroup02.Name = "c1cmdGroup02"
        '
        'c1clGroupAnalysis3
        '
        Me.c1clGroupAnalysis3.Command = Me.c1cmdGroup03
        Me.c1clGroupAnalysis3.Text = "3. 明细科目增值分析表"
        '
        'c1cmdGroup03
        '
        Me.c1cmdGroup03.Name = "c1cmdGroup03"
        '
        'c1clGroupAnalysis4
        '
        Me.c1clGroupAnalysis4.Command = Me.c1cmdGroup04
        Me.c1clGroupAnalysis4.Text = "4. 净资产折合分析表"
        '
        'c1cmdGroup04
        '
        Me.c1cmdGroup04.Name = "c1cmdGroup04"
        '
        'ppv
        '
        Me.ppv.AutoZoom = False
        Me.ppv.Location = New System.Drawing.Point(0, 44)
        Me.ppv.Name = "ppv"
        Me.ppv.Size = New System.Drawing.Size(614, 329)
        Me.ppv.TabIndex = 2
        Me.ppv.Zoom = 1
        '
        'c1rMainReport
        '
        Me.c1rMainReport.ReportName = "C1Report1"
        '
        'PanelToolEx
        '
        Me.PanelToolEx.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PanelToolEx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelToolEx.Controls.Add(Me.chkT2Col4)
        Me.PanelToolEx.Controls.Add(Me.chkT2Col3)
        Me.PanelToolEx.Controls.Add(Me.chkT2Col2)
        Me.PanelToolEx.Controls.Add(Me.chkT2Col1)
        Me.PanelToolEx.Controls.Add(Me.cmbSubItem)
        Me.PanelToolEx.Controls.Add(Me.ubRefresh)
        Me.PanelToolEx.DockPadding.Left = 4
        Me.PanelToolEx.DockPadding.Right = 9
        Me.PanelToolEx.Location = New System.Drawing.Point(0, 43)
        Me.PanelToolEx.Name = "PanelToolEx"
        Me.PanelToolEx.Size = New System.Drawing.Size(616, 29)
        Me.PanelToolEx.TabIndex = 3
        '
        'chkT2Col4
        '
        Me.chkT2Col4.Location = New System.Drawing.Point(440, 0)
        Me.chkT2Col4.Name = "chkT2Col4"
        Me.chkT2Col4.Size = New System.Drawing.Size(80, 20)
        Me.chkT2Col4.TabIndex = 9
        Me.chkT2Col4.Text = "增值率列"
        '
        'chkT2Col3
        '
        Me.chkT2Col3.Location = New System.Drawing.Point(384, 0)
        Me.chkT2Col3.Name = "chkT2Col3"
        Me.chkT2Col3.Size = New System.Drawing.Size(80, 20)
        Me.chkT2Col3.TabIndex = 8
        Me.chkT2Col3.Text = "增值额列"
        '
        'chkT2Col2
        '
        Me.chkT2Col2.Location = New System.Drawing.Point(320, 0)
        Me.chkT2Col2.Name = "chkT2Col2"
        Me.chkT2Col2.Size = New System.Drawing.Size(110, 20)
        Me.chkT2Col2.TabIndex = 7
        Me.chkT2Col2.Text = "调整后帐面值列"
        '
        'chkT2Col1
        '
        Me.chkT2Col1.Location = New System.Drawing.Point(264, 0)
        Me.chkT2Col1.Name = "chkT2Col1"
        Me.chkT2Col1.Size = New System.Drawing.Size(80, 20)
        Me.chkT2Col1.TabIndex = 6
        Me.chkT2Col1.Text = "调整值列"
        '
        'cmbSubItem
        '
        Me.cmbSubItem.Location = New System.Drawing.Point(8, 0)
        Me.cmbSubItem.Name = "cmbSubItem"
        Me.cmbSubItem.Size = New System.Drawing.Size(192, 20)
        Me.cmbSubItem.TabIndex = 5
        '
        'ubRefresh
        '
        Me.ubRefresh.Image = Nothing
        Me.ubRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ubRefresh.LabelText = "刷新"
        Me.ubRefresh.Location = New System.Drawing.Point(208, 0)
        Me.ubRefresh.Name = "ubRefresh"
        Me.ubRefresh.Size = New System.Drawing.Size(48, 20)
        Me.ubRefresh.TabIndex = 4
        '
        'frmRptGroup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(773, 330)
        Me.Controls.Add(Me.PanelToolEx)
        Me.Controls.Add(Me.ppv)
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRptGroup"
        Me.Controls.SetChildIndex(Me.panHead, 0)
        Me.Controls.SetChildIndex(Me.PanelTool, 0)
        Me.Controls.SetChildIndex(Me.ppv, 0)
        Me.Controls.SetChildIndex(Me.PanelToolEx, 0)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1rMainReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelToolEx.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents c1clZoom200 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom200 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clZoom100 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom100 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clZoom75 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom75 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clZoom50 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom50 As C1.Win.C1Command.C1Command
    Friend WithEvents c1clZoom25 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdZoom25 As C1.Win.C1Command.C1Command
    Friend WithEvents C1Split1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1Split As C1.Win.C1Command.C1Command
    Friend WithEvents c1clFitWindow As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdFitWindow As C1.Win.C1Command.C1Command
    Friend WithEvents c1clOnePage As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1cmdOnePage As C1.Win.C1Command.C1Command
    Friend WithEvents C1AnalysisTableMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents c1cmdTwoPage As C1.Win.C1Command.C1Command
    Friend WithEvents c1clTwoPage As C1.Win.C1Command.C1CommandLink
    Friend WithEvents c1rMainReport As C1.Win.C1Report.C1Report
    Friend WithEvents cmbSubItem As System.Windows.Forms.ComboBox
    Friend WithEvents chkT2Col1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkT2Col2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkT2Col3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkT2Col4 As System.Windows.Forms.CheckBox
    Friend WithEvents ppv As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents C1ZoomMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents ubRefresh As UserButton
    Friend WithEvents PanelToolEx As System.Windows.Forms.Panel
End Class
