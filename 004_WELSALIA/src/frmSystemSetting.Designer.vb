Partial Class frmSystemSetting
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents chkIsUnionPrj As System.Windows.Forms.CheckBox
    Friend WithEvents chbIsDoBkDoc As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox

End Class
