Partial Public Class FrmReceiptData
	Inherits WELSALIA.FrmMdiChild

    Friend WithEvents txtFillPerson As System.Windows.Forms.TextBox
    Friend WithEvents lblFillDate As System.Windows.Forms.Label
    Friend WithEvents lblEvaPerson As System.Windows.Forms.Label
    Friend WithEvents lblFillPerson As System.Windows.Forms.Label
    Friend WithEvents PanelAnalysis As System.Windows.Forms.Panel
    Friend WithEvents PanelAnalysisTool As System.Windows.Forms.Panel
    Friend WithEvents PanelManulAdjust As System.Windows.Forms.Panel
    Friend WithEvents cfgDataTotal As WELSALIA.ExtFlexGrid
    Friend WithEvents cfgTableData As WELSALIA.ExtFlexGrid
    Friend WithEvents cmdReCalcCol As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1cmdDelChildRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1cmdAddChildRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowToolHead As C1.Win.C1Command.C1Command

End Class
