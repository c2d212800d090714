Partial Class frmPrjInfo
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtWT_Address As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_Remark As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_EvaluateScope As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_EvaluatePurpose As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_MainProblem As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_WorkScope As System.Windows.Forms.TextBox
    Friend WithEvents txtWT_ContractPerson As System.Windows.Forms.TextBox
    Friend WithEvents txtAF_ZCZB As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents txtCionTypeW As System.Windows.Forms.TextBox
    Friend WithEvents txtCionType As System.Windows.Forms.TextBox
End Class
