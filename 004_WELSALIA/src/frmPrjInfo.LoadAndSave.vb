' Edits the project details and the asset-firm and WT fields held in a DataSet that the caller
' passes in. Load shows an optional template name from the global G_DataSet and sets defaults.
' FillData then copies row 0 of INF_ProjectInf and INF_AssetFirmInf into the controls, and
' SetEnable unlocks them. btnOk_Click checks the signing-evaluator list and six name fields for
' reserved characters, and only when every check passes does it write the controls back into the
' same two rows and set DialogResult to OK. Filling and saving both copy the currency units into
' G_RegInfo, and the m_bClose flag lets a failed check cancel the next Closing event.
Partial Public Class frmPrjInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps a reference to the caller's DataSet, so FillData reads its rows and btnOk_Click writes
    ''' them in place, and the caller sees the edits without any copy step.
    ''' </summary>
    Public Sub New(ByRef dsDataset As DataSet)
        MyBase.New()

        m_dsProjectInfo = dsDataset

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub frmPrjInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Any exception while reading the template name, such as a missing table, no rows or a
            ' value Trim cannot convert, falls to the Catch, which hides the box and Label26
            ' instead of failing the load.
            txtmoban_info.Text = Trim(G_DataSet.Tables("TemplateInf").Rows(0).Item("TEUName"))
            txtmoban_info.Visible = True
            Label26.Visible = True
        Catch ex As Exception
            txtmoban_info.Text = ""
            txtmoban_info.Visible = False
            Label26.Visible = False
        End Try

        ' Needs at least one item in the list; the choice is only a default, and FillData replaces
        ' it through SelectedIndex.
        Me.cbxPI_EvaluateMode.Text = cbxPI_EvaluateMode.Items(0)
        ' Sets today's date first, so the value handed to CString for PIBenchmark in FillData is
        ' today's date.
        Me.dtpPI_Benchmark.Value = Now.Date
        ' Starts as True so that closing the form is allowed until a failed OK check clears the
        ' flag.
        m_bClose = True

        ' FillData runs before SetEnable, so the controls are filled before they are unlocked; the
        ' subject number stays read-only because btnOk_Click never writes PISubjectNo back.
        FillData()
        SetEnable()

        Me.txtPI_SubjectNo.Enabled = False
    End Sub

    ''' <summary>
    ''' Reads row 0 of both tables, so each table needs at least one row or the indexer throws.
    ''' Blank currency units are replaced with defaults, and the results are pushed into G_RegInfo
    ''' at load time, before the user confirms or cancels.
    ''' </summary>
    Private Sub FillData()
        With m_dsProjectInfo.Tables("INF_ProjectInf").Rows(0)
            'Project Info

            Me.txtPI_SubjectNo.Text = Trim(CString(.Item("PISubjectNo"), ""))
            Me.txtPI_SubjectName.Text = Trim(CString(.Item("PISubjectName"), ""))
            Me.txtPI_AssetFirm.Text = Trim(CString(.Item("PIAssetFirm"), ""))
            Me.txtPI_Client.Text = Trim(CString(.Item("PIClient"), ""))
            Me.txtPI_Functionary.Text = Trim(CString(.Item("PIFunctionary"), ""))
            Me.txtPI_Evaluater.Text = Trim(CString(.Item("PIEvaluater"), ""))
            ' Set as a date: Mono's DateTimePicker parses Text only in its display format.
            Me.dtpPI_Benchmark.Value = CDate(CString(.Item("PIBenchmark"), Me.dtpPI_Benchmark.Value.ToString()))
            ' The stored value must be a valid index into cbxPI_EvaluateMode.Items, because an
            ' index past the list makes SelectedIndex throw; btnOk_Click saves SelectedIndex, so
            ' values saved by this form come back the same way.
            Me.cbxPI_EvaluateMode.SelectedIndex = CInteger(.Item("PIEvaluateMode"), 0)

            Me.txtAF_Frdaibiao.Text = Trim(CString(.Item("PIJuridicalPerson"), ""))
            Me.txtAF_PGjigou.Text = Trim(CString(.Item("PIInstitution"), ""))
            Me.txtCionType.Text = Trim(CString(.Item("PICoin"), ""))
            ' An empty stored unit shows 人民币元 (RMB yuan), the same default btnOk_Click saves when
            ' the box is left blank.
            If Trim(Me.txtCionType.Text) = "" Then
                Me.txtCionType.Text = "人民币元"
            End If

            Me.txtCionTypeW.Text = Trim(CString(.Item("PIWCoin"), ""))
            ' The larger unit defaults to 人民币万元 (RMB ten-thousand yuan), which also matches the
            ' default on save.
            If Trim(Me.txtCionTypeW.Text) = "" Then
                Me.txtCionTypeW.Text = "人民币万元"
            End If

            '全局币种信息
            G_RegInfo.strMoneyType = txtCionType.Text
            G_RegInfo.strMoneyTypeW = txtCionTypeW.Text
        End With

        ' The asset-firm (AF) fields and the WT fields both come from this one row, so a single
        ' row of INF_AssetFirmInf carries both parties.
        With m_dsProjectInfo.Tables("INF_AssetFirmInf").Rows(0)
            'AssetFirm Info
            Me.txtAF_Name.Text = Trim(CString(.Item("AFName"), ""))
            Me.txtAF_Address.Text = Trim(CString(.Item("AFAddress"), ""))
            Me.txtAF_ArtificialPerson.Text = Trim(CString(.Item("AFArtificialPerson"), ""))
            Me.txtAF_Phone.Text = Trim(CString(.Item("AFPhone"), ""))
            Me.txtAF_Functionary.Text = Trim(CString(.Item("AFFunctionary"), ""))
            Dim strValue As String
            strValue = Trim(CString(.Item("AFFirmKind"), ""))
            Me.cbxAF_FirmKind.Text = strValue
            strValue = Trim(CString(.Item("AFGuildKind"), ""))
            Me.cbxAF_GuildKind.Text = strValue
            Me.txtAF_UpLevel.Text = Trim(CString(.Item("AFUpLevel"), ""))
            Me.txtAF_ContractPerson.Text = Trim(CString(.Item("AFContractPerson"), ""))
            Me.txtAF_WorkScope.Text = Trim(CString(.Item("AFWorkScope"), ""))
            Me.txtAF_GuildBrief.Text = Trim(CString(.Item("AFGuildBrief"), ""))
            Me.txtAF_StatusBrief.Text = Trim(CString(.Item("AFStatusBrief"), ""))
            Me.txtAF_Special.Text = Trim(CString(.Item("AFSpecial"), ""))
            Me.txtAF_MainProblem.Text = Trim(CString(.Item("AFMainProblem"), ""))
            Me.txtAF_EvaluatePurpose.Text = Trim(CString(.Item("AFEvaluatePurpose"), ""))
            Me.txtAF_EvaluateScope.Text = Trim(CString(.Item("AFEvaluateScope"), ""))
            Me.txtAF_Remark.Text = Trim(CString(.Item("AFRemark"), ""))
            Me.txtAF_ZCZB.Text = Trim(CString(.Item("AFZczb"), ""))

            'WeiTuo Info 
            Me.txtWT_Name.Text = Trim(CString(.Item("WTName"), ""))
            Me.txtWT_Address.Text = Trim(CString(.Item("WTAddress"), ""))
            Me.txtWT_ArtificialPerson.Text = Trim(CString(.Item("WTArtificialPerson"), ""))
            Me.txtWT_Phone.Text = Trim(CString(.Item("WTPhone"), ""))
            Me.txtWT_Functionary.Text = Trim(CString(.Item("WTFunctionary"), ""))
            strValue = Trim(CString(.Item("WTFirmKind"), ""))
            Me.cbxWT_FirmKind.Text = strValue
            strValue = Trim(CString(.Item("WTGuildKind"), ""))
            Me.cbxWT_GuildKind.Text = strValue
            Me.txtWT_UpLevel.Text = Trim(CString(.Item("WTUpLevel"), ""))
            Me.txtWT_ContractPerson.Text = Trim(CString(.Item("WTContractPerson"), ""))
            Me.txtWT_WorkScope.Text = Trim(CString(.Item("WTWorkScope"), ""))
            Me.txtWT_GuildBrief.Text = Trim(CString(.Item("WTGuildBrief"), ""))
            Me.txtWT_StatusBrief.Text = Trim(CString(.Item("WTStatusBrief"), ""))
            Me.txtWT_Special.Text = Trim(CString(.Item("WTSpecial"), ""))
            Me.txtWT_MainProblem.Text = Trim(CString(.Item("WTMainProblem"), ""))
            Me.txtWT_EvaluatePurpose.Text = Trim(CString(.Item("WTEvaluatePurpose"), ""))
            Me.txtWT_EvaluateScope.Text = Trim(CString(.Item("WTEvaluateScope"), ""))
            Me.txtWT_Remark.Text = Trim(CString(.Item("WTRemark"), ""))
            Me.txtWT_ZCZB.Text = Trim(CString(.Item("WTZczb"), ""))
        End With
    End Sub

    ''' <summary>
    ''' Cancels the close whenever m_bClose is False and then sets it back to True. For example, OK
    ''' with only one evaluator sets the flag False, the close that follows is cancelled, and the
    ''' next close attempt goes through.
    ''' </summary>
    Private Sub frmPrjInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = Not m_bClose

        m_bClose = True
    End Sub

    ''' <summary>
    ''' Validates first and writes afterwards. The first failed check shows a message, focuses the
    ''' offending field, sets m_bClose False and returns with the dataset untouched, and later
    ''' checks do not run.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The separators are ASCII space, comma, period and slash, plus the full-width comma,
        ' ideographic full stop, ideographic space and enumeration comma.
        Dim strSeparators As String = " ,.，。/　、"
        Dim arrNames() As String
        Dim i As Long
        arrNames = Trim(Me.txtPI_Evaluater.Text).Split(strSeparators.ToCharArray)
        ' Split always returns at least one element, so a length below 2 means no separator
        ' appears at all. "A" gives 1 part and fails, while "A,B" gives 2.
        If arrNames.Length < 2 Then
            MsgBox("请至少输入 2名签字评估师，中间用' ,.，。/　、'号分隔！", MsgBoxStyle.Exclamation, Me.Text) : Me.txtPI_Evaluater.Select() : m_bClose = False
        Else
            ' Counts only the non-blank parts, because doubled or trailing separators create empty
            ' ones. "A,,B" splits into 3 parts with 2 non-blank and passes, while "A," splits into
            ' "A" and "" and fails with a count of 1.
            i = 0
            For Each strName As String In arrNames
                If Trim(strName) <> "" Then i = i + 1
            Next
            If i < 2 Then
                MsgBox("签字评估师名称不能为空！或 请确认删除多余的分隔符' ,.，。/　、'号！", MsgBoxStyle.Exclamation, Me.Text)
                Me.txtPI_Evaluater.Select() : m_bClose = False : Exit Sub
            End If
            ' Any of these ten characters in a checked field rejects the save; the same
            ' USW_PISNO_IS_NOT_VALID message covers every field.
            Dim chrName(9) As Char
            chrName(0) = "/"c
            chrName(1) = "\"c
            chrName(2) = "|"c
            chrName(3) = "*"c
            chrName(4) = ";"c
            chrName(5) = ":"c
            chrName(6) = "<"c
            chrName(7) = ">"c
            chrName(8) = "?"c
            chrName(9) = """"c
            Dim strValue As String
            ' Only trailing spaces are trimmed before the check; this does not affect the result,
            ' because the search looks only for the ten listed characters.
            strValue = RTrim(txtPI_SubjectName.Text)
            If strValue.IndexOfAny(chrName) <> -1 Then _
                MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text) : txtPI_SubjectName.SelectAll() : txtPI_SubjectName.Select() : m_bClose = False : Exit Sub

            strValue = RTrim(txtPI_AssetFirm.Text)
            If strValue.IndexOfAny(chrName) <> -1 Then _
                MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text) : txtPI_AssetFirm.SelectAll() : txtPI_AssetFirm.Select() : m_bClose = False : Exit Sub

            strValue = RTrim(txtPI_Functionary.Text)
            If strValue.IndexOfAny(chrName) <> -1 Then _
                MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text) : txtPI_Functionary.SelectAll() : txtPI_Functionary.Select() : m_bClose = False : Exit Sub

            strValue = RTrim(txtPI_Client.Text)
            If strValue.IndexOfAny(chrName) <> -1 Then _
                MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text) : txtPI_Client.SelectAll() : txtPI_Client.Select() : m_bClose = False : Exit Sub

            ' These two boxes sit on tbpPI_OTHER, so the tab is switched first to make the
            ' highlighted field visible to the user.
            strValue = RTrim(txtAF_Frdaibiao.Text)
            If strValue.IndexOfAny(chrName) <> -1 Then _
                MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text) : Me.tbcPrjInfo.SelectedTab = Me.tbpPI_OTHER : txtAF_Frdaibiao.SelectAll() : txtAF_Frdaibiao.Select() : m_bClose = False : Exit Sub
            strValue = RTrim(txtAF_PGjigou.Text)
            If strValue.IndexOfAny(chrName) <> -1 Then _
                MsgBox(USW_PISNO_IS_NOT_VALID, MsgBoxStyle.Exclamation, Me.Text) : Me.tbcPrjInfo.SelectedTab = Me.tbpPI_OTHER : txtAF_PGjigou.SelectAll() : txtAF_PGjigou.Select() : m_bClose = False : Exit Sub

            ' The write-back starts only after every check has passed, so a rejected OK never
            ' leaves a row half-updated.
            Dim dr As DataRow
            dr = m_dsProjectInfo.Tables("INF_ProjectInf").Rows(0)
            'Project Info
            dr.Item("PISubjectName") = Trim(Me.txtPI_SubjectName.Text) + ""
            dr("PIAssetFirm") = Trim(Me.txtPI_AssetFirm.Text) + ""
            dr("PIClient") = Trim(Me.txtPI_Client.Text) + ""
            dr("PIFunctionary") = Trim(Me.txtPI_Functionary.Text) + ""
            dr("PIEvaluater") = Trim(Me.txtPI_Evaluater.Text) + ""
            ' .Date stores midnight of the chosen day, dropping any time part.
            dr("PIBenchmark") = Me.dtpPI_Benchmark.Value.Date
            dr("PIEvaluateMode") = Me.cbxPI_EvaluateMode.SelectedIndex
            ' A blank legal-representative box falls back to the registered value in G_RegInfo
            ' instead of saving an empty string; PIInstitution below works the same way.
            If Trim(Me.txtAF_Frdaibiao.Text) <> "" Then
                dr("PIJuridicalPerson") = Trim(Me.txtAF_Frdaibiao.Text) + ""
            Else
                dr("PIJuridicalPerson") = RTrim(G_RegInfo.strPIJuridicalPerson)
            End If
            If Trim(Me.txtAF_PGjigou.Text) <> "" Then
                dr("PIInstitution") = Trim(Me.txtAF_PGjigou.Text) + ""
            Else
                dr("PIInstitution") = RTrim(G_RegInfo.strPIInstitution)
            End If

            ' Both currency units use the same defaults as FillData, so a blank box is saved as
            ' the default unit text.
            If Trim(Me.txtCionType.Text) <> "" Then
                dr("PICoin") = Trim(Me.txtCionType.Text)
            Else
                dr("PICoin") = "人民币元"
            End If

            If Trim(Me.txtCionTypeW.Text) <> "" Then
                dr("PIWCoin") = Trim(Me.txtCionTypeW.Text)
            Else
                dr("PIWCoin") = "人民币万元"
            End If
            '全局币种信息
            G_RegInfo.strMoneyType = dr("PICoin")
            G_RegInfo.strMoneyTypeW = dr("PIWCoin")
            dr = Nothing

            ' The same INF_AssetFirmInf row receives both the AF fields and the WT fields,
            ' matching how FillData read them.
            dr = m_dsProjectInfo.Tables("INF_AssetFirmInf").Rows(0)
            'AssetFirm Info
            dr("AFName") = Trim(Me.txtAF_Name.Text) + ""
            dr("AFAddress") = Trim(Me.txtAF_Address.Text) + ""
            dr("AFArtificialPerson") = Trim(Me.txtAF_ArtificialPerson.Text) + ""
            dr("AFPhone") = Trim(Me.txtAF_Phone.Text) + ""
            dr("AFFunctionary") = Trim(Me.txtAF_Functionary.Text) + ""
            dr("AFFirmKind") = Trim(Me.cbxAF_FirmKind.Text)
            dr("AFGuildKind") = Trim(Me.cbxAF_GuildKind.Text)
            dr("AFUpLevel") = Trim(Me.txtAF_UpLevel.Text) + ""
            dr("AFContractPerson") = Trim(Me.txtAF_ContractPerson.Text) + ""
            dr("AFWorkScope") = Trim(Me.txtAF_WorkScope.Text) + ""
            dr("AFGuildBrief") = Trim(Me.txtAF_GuildBrief.Text) + ""
            dr("AFStatusBrief") = Trim(Me.txtAF_StatusBrief.Text) + ""
            dr("AFSpecial") = Trim(Me.txtAF_Special.Text) + ""
            dr("AFMainProblem") = Trim(Me.txtAF_MainProblem.Text) + ""
            dr("AFEvaluatePurpose") = Trim(Me.txtAF_EvaluatePurpose.Text) + ""
            dr("AFEvaluateScope") = Trim(Me.txtAF_EvaluateScope.Text) + ""
            dr("AFRemark") = Trim(Me.txtAF_Remark.Text) + ""
            dr("AFZczb") = Trim(Me.txtAF_ZCZB.Text) + ""

            'WeiTuo Info
            dr("WTName") = Trim(Me.txtWT_Name.Text) + ""
            dr("WTAddress") = Trim(Me.txtWT_Address.Text) + ""
            dr("WTArtificialPerson") = Trim(Me.txtWT_ArtificialPerson.Text) + ""
            dr("WTPhone") = Trim(Me.txtWT_Phone.Text) + ""
            dr("WTFunctionary") = Trim(Me.txtWT_Functionary.Text) + ""
            dr("WTFirmKind") = Trim(Me.cbxWT_FirmKind.Text)
            dr("WTGuildKind") = Trim(Me.cbxWT_GuildKind.Text)
            dr("WTUpLevel") = Trim(Me.txtWT_UpLevel.Text) + ""
            dr("WTContractPerson") = Trim(Me.txtWT_ContractPerson.Text) + ""
            dr("WTWorkScope") = Trim(Me.txtWT_WorkScope.Text) + ""
            dr("WTGuildBrief") = Trim(Me.txtWT_GuildBrief.Text) + ""
            dr("WTStatusBrief") = Trim(Me.txtWT_StatusBrief.Text) + ""
            dr("WTSpecial") = Trim(Me.txtWT_Special.Text) + ""
            dr("WTMainProblem") = Trim(Me.txtWT_MainProblem.Text) + ""
            dr("WTEvaluatePurpose") = Trim(Me.txtWT_EvaluatePurpose.Text) + ""
            dr("WTEvaluateScope") = Trim(Me.txtWT_EvaluateScope.Text) + ""
            dr("WTRemark") = Trim(Me.txtWT_Remark.Text) + ""
            dr("WTZczb") = Trim(Me.txtWT_ZCZB.Text) + ""
            dr = Nothing
            ' This line is reached only when every check has passed, so the OK result means both
            ' rows now hold the form's values.
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Clears any False that an earlier failed OK left behind, so the Closing handler does not
        ' cancel this close.
        m_bClose = True
        ' Mono raises the close events before this handler; closing again now goes through.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Unlocks the project and asset-firm editors and the OK button. The WT fields, the currency
    ''' boxes, the two tbpPI_OTHER boxes, the ZCZB boxes and txtPI_SubjectNo are left as they are.
    ''' </summary>
    Private Sub SetEnable()
        Me.txtPI_SubjectName.Enabled = True
        Me.txtPI_AssetFirm.Enabled = True

        Me.txtPI_Client.Enabled = True
        Me.txtPI_Functionary.Enabled = True
        Me.txtPI_Evaluater.Enabled = True
        Me.dtpPI_Benchmark.Enabled = True
        Me.cbxPI_EvaluateMode.Enabled = True


        Me.txtAF_Name.Enabled = True
        Me.txtAF_Address.Enabled = True
        Me.txtAF_ArtificialPerson.Enabled = True
        Me.txtAF_Phone.Enabled = True
        Me.txtAF_Functionary.Enabled = True
        Me.cbxAF_FirmKind.Enabled = True
        Me.cbxAF_GuildKind.Enabled = True
        Me.txtAF_UpLevel.Enabled = True
        Me.txtAF_ContractPerson.Enabled = True
        Me.txtAF_WorkScope.Enabled = True
        Me.txtAF_GuildBrief.Enabled = True
        Me.txtAF_StatusBrief.Enabled = True
        Me.txtAF_Special.Enabled = True
        Me.txtAF_MainProblem.Enabled = True
        Me.txtAF_EvaluatePurpose.Enabled = True
        Me.txtAF_EvaluateScope.Enabled = True
        Me.txtAF_Remark.Enabled = True
        Me.btnOk.Enabled = True
    End Sub

    ''' <summary>
    ''' Locks the same set of controls that SetEnable unlocks, including btnOk, so nothing can be
    ''' saved while the controls are disabled.
    ''' </summary>
    Private Sub SetDisable()
        Me.txtPI_SubjectName.Enabled = False
        Me.txtPI_AssetFirm.Enabled = False
        Me.txtPI_Client.Enabled = False
        Me.txtPI_Functionary.Enabled = False
        Me.txtPI_Evaluater.Enabled = False
        Me.dtpPI_Benchmark.Enabled = False
        Me.cbxPI_EvaluateMode.Enabled = False

        Me.txtAF_Name.Enabled = False
        Me.txtAF_Address.Enabled = False
        Me.txtAF_ArtificialPerson.Enabled = False
        Me.txtAF_Phone.Enabled = False
        Me.txtAF_Functionary.Enabled = False
        Me.cbxAF_FirmKind.Enabled = False
        Me.cbxAF_GuildKind.Enabled = False
        Me.txtAF_UpLevel.Enabled = False
        Me.txtAF_ContractPerson.Enabled = False
        Me.txtAF_WorkScope.Enabled = False
        Me.txtAF_GuildBrief.Enabled = False
        Me.txtAF_StatusBrief.Enabled = False
        Me.txtAF_Special.Enabled = False
        Me.txtAF_MainProblem.Enabled = False
        Me.txtAF_EvaluatePurpose.Enabled = False
        Me.txtAF_EvaluateScope.Enabled = False
        Me.txtAF_Remark.Enabled = False
        Me.btnOk.Enabled = False
    End Sub
End Class
