' Moves focus with the Enter key across the project and firm information inputs, and fills two
' fields with defaults. One KeyDown handler serves every listed text box and combo box. btnDef
' copies the legal representative and institution from the global G_RegInfo.
#Region " Imports "

Imports ADODB
Imports System.Object
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports ZCPGClass.basCommon
Imports ZCPGClass.basGlobalVar
Imports ZCPGClass.basGlobalMath


#End Region

Partial Public Class frmPrjInfo
    Inherits System.Windows.Forms.Form


#Region " Windows 窗体设计器生成的代码 "


    '申报部门
    '企业法人代表

#End Region


    Private Sub txtAF_Address_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPI_SubjectNo.KeyDown, txtPI_SubjectName.KeyDown, txtPI_AssetFirm.KeyDown, txtPI_Client.KeyDown, txtPI_Functionary.KeyDown, txtPI_Evaluater.KeyDown, txtAF_Name.KeyDown, txtAF_Address.KeyDown, txtAF_ArtificialPerson.KeyDown, txtAF_Functionary.KeyDown, txtAF_WorkScope.KeyDown, txtAF_ContractPerson.KeyDown, txtAF_UpLevel.KeyDown, txtAF_Phone.KeyDown, cbxAF_FirmKind.KeyDown, cbxAF_GuildKind.KeyDown, txtAF_GuildBrief.KeyDown, txtAF_StatusBrief.KeyDown, txtAF_Special.KeyDown, txtAF_MainProblem.KeyDown, txtAF_EvaluatePurpose.KeyDown, txtAF_EvaluateScope.KeyDown, txtAF_Remark.KeyDown
        ' The arguments move forward through tab-stop controls, including nested ones, and wrap
        ' from the last control back to the first.
        If e.KeyCode = Keys.Return Then Me.SelectNextControl(sender, True, True, True, True)

    End Sub


    Private Sub btnDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDef.Click
        ' Trim strips surrounding spaces before the registration values are shown.
        Me.txtAF_Frdaibiao.Text = Trim(G_RegInfo.strPIJuridicalPerson)
        Me.txtAF_PGjigou.Text = Trim(G_RegInfo.strPIInstitution)
    End Sub
End Class
