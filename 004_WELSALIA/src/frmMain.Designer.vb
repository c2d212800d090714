Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1Command
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows 窗体设计器生成的代码 "
	Friend WithEvents mnuSave1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuSaveAll1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuClosePrj1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuRstAutoBkData1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuPrjBackUp1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuPrjRestore1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuInfoPrj1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuRecFileList1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuRecFirstFile11 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuRecSecondFile22 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuRecThirdFile33 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuRecFourthFile44 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuExit1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuDenote_ToolBar1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuDenote_ToolBarText1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuDenote_StatusBar1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuDenote_BrowseMnu1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuNewOpen As System.Windows.Forms.MenuItem
	Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
	Friend WithEvents mnuSaveAll As System.Windows.Forms.MenuItem
	Friend WithEvents mnuClosePrj As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRstAutoBkData As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPrjBackUp As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPrjRestore As System.Windows.Forms.MenuItem
	Friend WithEvents mnuInfoPrj As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRecFileList As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRecFirstFile As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRecSecondFile As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRecThirdFile As System.Windows.Forms.MenuItem
	Friend WithEvents mnuRecFourthFile As System.Windows.Forms.MenuItem
	Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
	Friend WithEvents mnuDenote As System.Windows.Forms.MenuItem
	Friend WithEvents mnuDenote_ToolBar As System.Windows.Forms.MenuItem
	Friend WithEvents mnuDenote_ToolBarText As System.Windows.Forms.MenuItem
	Friend WithEvents mnuDenote_StatusBar As System.Windows.Forms.MenuItem
	Friend WithEvents mnuDenote_BrowseMnu As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEvaluateCOS1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuEvaluateMAR1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuEvaluatePFT1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuEvaMethod As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEvaluateCOS As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEvaluateMAR As System.Windows.Forms.MenuItem
	Friend WithEvents mnuEvaluatePFT As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPreDataOut1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuPreDataIn1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuCosOut1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuCosIn1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuFinanceDataIn1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuUnitePrj1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuCorpGroup1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuChkAdj1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuDataCenter As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPreDataOut As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPreDataIn As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCosOut As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCosIn As System.Windows.Forms.MenuItem
	Friend WithEvents mnuFinanceDataIn As System.Windows.Forms.MenuItem
	Friend WithEvents mnuUnitePrj As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCorpGroup As System.Windows.Forms.MenuItem
	Friend WithEvents mnuChkAdj As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPrintBlank1 As C1.Win.C1Command.C1CommandLink
	Friend WithEvents mnuPrintBlank_Cos1 As C1.Win.C1Command.C1CommandLink
#End Region
End Class
