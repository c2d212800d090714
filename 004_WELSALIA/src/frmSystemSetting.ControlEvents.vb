' Handles control events of the system settings form: it checks the size text boxes, enables or
' disables the backup settings group, and sets flags the form keeps. The size boxes clear any
' entry that is not a non-negative number. GroupBox6 stays enabled while either backup checkbox is
' checked and is disabled only when both are cleared, so the two checkbox handlers must apply the
' same rule. The closing, data-group and alignment handlers read, reset or set form-level flags.
Option Strict Off
Option Explicit On 
Partial Public Class frmSystemSetting
	Inherits System.Windows.Forms.Form
	'是否允许关闭该窗体标志   2005.4.6
	'更改需要提示标签标志   '2006.2.16

	Private Sub txtHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHeight.TextChanged
		' An empty box is accepted, so the Clear calls below, which raise this event again with
		' empty text, end without a second message.
		If txtHeight.Text <> "" Then
			If IsNumeric(txtHeight.Text) Then
				' Only negative values are rejected; zero and any positive value pass.
				If CDbl(txtHeight.Text) < 0 Then
					MsgBox("输入的数字超出范围！", MsgBoxStyle.OKOnly, "提示！")
					txtHeight.Clear()
				End If
			Else
				MsgBox("请输入数字！", MsgBoxStyle.OKOnly, "提示！")
				txtHeight.Clear()
			End If
		End If
	End Sub
	
	Private Sub txtWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWidth.TextChanged
		If txtWidth.Text <> "" Then
			If IsNumeric(txtWidth.Text) Then
				If CDbl(txtWidth.Text) < 0 Then
					MsgBox("输入的数字超出范围！", MsgBoxStyle.OKOnly, "提示！")
					txtWidth.Clear()
				End If
			Else
				MsgBox("请输入数字！", MsgBoxStyle.OKOnly, "提示！")
				txtWidth.Clear()
			End If
		End If
	End Sub
	
	'---------------------------------------
	' 返回两个参数的差值
	Private Function DiffBKRecords(ByVal Pre_SysBackupRecords As Integer, ByVal Now_SysBackupRecords As Integer) As Integer
		Dim iCut As Integer
		' Example: previous 10 and now 7 give -3, which is returned as 3; any increase or no
		' change returns 0.
		iCut = Now_SysBackupRecords - Pre_SysBackupRecords
		If iCut >= 0 Then
			DiffBKRecords = 0
		Else
			DiffBKRecords = -iCut
		End If
	End Function
	'关闭询问？
	Private Sub frmSystemSetting_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' The flag cancels only one close attempt, because it is reset right after being read.
		e.Cancel = m_blnClose
		m_blnClose = False
	End Sub
	Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbIsDuBk.CheckedChanged
		If chbIsDuBk.CheckState = System.Windows.Forms.CheckState.Checked Then
			txtTimeInterval.Enabled = True
			' Checking the box resets the interval to 10 each time; the integer becomes text
			' because Option Strict is off.
			txtTimeInterval.Text = 10
			If Not GroupBox6.Enabled Then GroupBox6.Enabled = True
		ElseIf chbIsDuBk.CheckState = System.Windows.Forms.CheckState.Unchecked Then 
			txtTimeInterval.Enabled = False
			If Not chbIsAutoBk.Checked Then GroupBox6.Enabled = False
		End If
	End Sub
	'数据分组方式 - 20080306
	Private Sub chkDataGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataGroup.CheckedChanged
		If G_ProjectFileName <> "" Then
			' The notice appears only while a project is open, and once shown it is not repeated
			' until the flag is set again.
			If m_blnPromptDataGroupChged Then
				MsgBox("更改数据分组方式设置后，已打开的数据窗体需要重新打开才能使显示生效！", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "提示！")
				m_blnPromptDataGroupChged = False
			End If
		End If
	End Sub
	'控件单排版时，靠左必报告打勾是否覆盖标志  20090312
	Private Sub RadioButtonLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLeft.CheckedChanged
		' Switching between the two options raises this event on both buttons, so the flag is set
		' either way.
		m_blnDagouflgChged = True
	End Sub
	'控件单排版时，靠左必报告打勾是否覆盖标志  20090312
	Private Sub RadioButtonRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonRight.CheckedChanged
		m_blnDagouflgChged = True
	End Sub
	
	'是否自动备份历史数据,自动备份历史数据联动中调后设置所在的GroupBox6
	Private Sub chbIsAutoBk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbIsAutoBk.CheckedChanged
		If chbIsAutoBk.CheckState = System.Windows.Forms.CheckState.Checked Then
			If Not GroupBox6.Enabled Then GroupBox6.Enabled = True
		ElseIf chbIsAutoBk.CheckState = System.Windows.Forms.CheckState.Unchecked Then 
			' Mirrors the check in the chbIsDuBk handler, so GroupBox6 is disabled only when both
			' backup options are off.
			If Not chbIsDuBk.Checked Then GroupBox6.Enabled = False
		End If
	End Sub
	
	Private Sub txtTimeInterval_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTimeInterval.TextChanged
	End Sub
	Private Sub rdbBakRec_5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbBakRec_5.CheckedChanged
	End Sub
	
	Private Sub GroupBox6_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox6.Enter
		
	End Sub
	
	Private Sub GroupBox11_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox11.Enter
		
	End Sub
	
	Private Sub GroupBox7_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox7.Enter
	End Sub
End Class
