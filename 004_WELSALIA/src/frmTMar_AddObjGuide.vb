' Adds an assessment object to the caller's object DataSet through a multi-panel wizard, and
' reuses the same form for three single-panel edit modes chosen by the constructor's table name
' and tag. In add mode btnNext_Click advances m_StepNo page by page. It stores the name, the
' species, the chosen elements and the reference names into DataSet rows as it goes. On the finish
' page AchieveSJ_AddObjGuide builds an "SJ_" calculation table from them and saves it. The edit
' modes load one panel in Load and apply their change in btnNext_Click: the object's elements, the
' reference columns of its SJ_ table, or a species' element list in the system DataSet.
' m_blnIsClose is the flag the Closing handler reads to decide whether to prompt, roll back with
' RejectChanges, or cancel the close.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic 'VB6中默认，VB.NET中不是默认项目(程序集未载入这个符号)

Public Class frmTMar_AddObjGuide
    '******************************************************************************************************
    Const DEF_FDSTR_MAXLEN255 As Integer = 255
    ''' <summary>
    ''' Values held by m_StepNo. In the add path Next moves from GUIDE_STEP_2 straight to
    ''' GUIDE_STEP_4, and Back moves from GUIDE_STEP_4 to GUIDE_STEP_2, because step 2 already takes
    ''' the element choice from the selected species.
    ''' </summary>
    Const GUIDE_STEP_1 As Integer = 1     '设置对象基本信息，名称、内容
    Const GUIDE_STEP_2 As Integer = 2     '关联特性
    Const GUIDE_STEP_3 As Integer = 3     '关联因素
    Const GUIDE_STEP_4 As Integer = 4     '参照物设置
    Const GUIDE_STEP_5 As Integer = 5     '完成
    '******************************************************************************************************
    Private m_guidMO As Guid '市价法评估对象的主键
    ''' <summary>
    ''' Filled by StoreObjRefersToDs in tree order; each entry becomes one Double column of the SJ_
    ''' table.
    ''' </summary>
    Private m_strReferNames() As String '参照物数组
    ''' <summary>
    ''' Name the object had when the user went Back from step 2. Step 1 skips the duplicate-name
    ''' lookup while the name still matches it, since the object's own row is already in
    ''' MAR_Objects.
    ''' </summary>
    Private m_strTxtpreObjName As String  '上步的评估对象名称
    ''' <summary>
    ''' Expected to equal the number of nodes in trvUseRefers. It starts at 3 in the dataset
    ''' constructor, and btnAddRef_Click and btnDelRef_Click adjust it with each add and removal.
    ''' </summary>
    Private m_intReferCnt As Integer  '参照物个数
    ''' <summary>
    ''' Suffix for default reference names. It only grows, so a number that collided once is not
    ''' tried again.
    ''' </summary>
    Private m_intCalCnt As Integer  '自定义参照物数字标记
    Private m_dsSJ_ObjTables As DataSet '市价法数据表
    Private m_dsSJ_SysTables As DataSet '市价法系统默认数据表-从ACCESS数据库中加载
    '************************************************************************************************************
    Private m_blnIsClose As Boolean '是否关闭向导
    Private m_StepNo As Integer
    ''' <summary>
    ''' Empty selects the add wizard. Otherwise it holds the object name whose table is "SJ_" plus
    ''' this value, or the species name in the species mode.
    ''' </summary>
    Private m_strSJCalDataTblName As String
    '*************************************************************************************************************
    Private m_intEditTag As Integer '标识是修改还是添加新对象的因素   EditTag = 11 表示修改   Enum
    ''' <summary>
    ''' Original column indices (node Tags) of references removed in the reference edit mode;
    ''' EditRefers_OkSave applies them.
    ''' </summary>
    Private m_arrDelRefs As ArrayList '临时存储删除的参照物名(序号)
    Const EDITELEMENTSTAG As Integer = 11
    Const EDITREFERS As Integer = 12
    '*************************************************************************************************************
    Private m_SpeciesGuid As Guid
    Const ADD_SPECIES_ELEMENTS_RELA As Integer = 13
    '*************************************************************************************************************
    Const SYS_INFO_OBJNAMEEXIST As String = "对象名称已经存在，请更换一个名称！"
    Const SYS_INFO_OBJSPECIESISEXIST As String = "对象需要一个特性，请选择所属特性！"
    Const SYS_INFO_SELATLEASTONEELEMENT As String = "请选择至少一个关联因素！"
    Const SYS_INFO_NEEDATLEASTONEREFER As String = "请添加至少一个参照物！"
    '*************************************************************************************************************
    Const SYS_INFO_CONFIRMTOEXITGUIDE As String = "新的评估项目尚未创建。" & vbCr & _
                                                  "您确定要退出向导吗？"
    Const SYS_INFO_INVALIDCHAR As String = "含有以下非法字符！" & vbCr & "  * . , ! # | ?"
    Const SYS_INFO_REFNAMEISNULL As String = "参照物名称不能为空！"
    Const SYS_INFO_REFNAMEISEXIST As String = "参照物名称已经存在！"
    '*************************************************************************************************************

#Region "Constructor"
    ''' <summary>
    ''' Leaves both DataSet fields unset; the other constructors supply what the load and save paths
    ''' read.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' An empty strSJCalDataTblName starts the wizard at step 1; otherwise intEditTag picks the
    ''' edit mode. The form keeps the caller's DataSet objects, so rows it adds, accepts or rejects
    ''' are seen by the caller.
    ''' </summary>
    Public Sub New(ByRef dsSJObjDataSet As DataSet, ByRef dsSJSysDataSet As DataSet, _
                    Optional ByVal strSJCalDataTblName As String = "", _
                    Optional ByVal intEditTag As Integer = 0)
        MyBase.New()

        InitializeComponent()
        m_dsSJ_ObjTables = dsSJObjDataSet
        m_dsSJ_SysTables = dsSJSysDataSet

        m_blnIsClose = False
        m_StepNo = 1
        m_intReferCnt = 3
        m_strSJCalDataTblName = strSJCalDataTblName
        m_intEditTag = intEditTag
    End Sub

    '添加、编辑特性与因素的关联
    Public Sub New(ByRef dsSJSysDataSet As DataSet, ByVal guidSpeciesGuid As Guid, ByVal strSpeciesName As String, ByVal intTag As Integer)
        MyBase.New()
        InitializeComponent()
        ' Only the system DataSet is set. The species mode's load and save read and write
        ' MAR_Species, MAR_Elements, MAR_SubElements and MAR_Species_Elements there.
        m_dsSJ_SysTables = dsSJSysDataSet
        m_SpeciesGuid = guidSpeciesGuid
        m_strSJCalDataTblName = strSpeciesName
        m_intEditTag = intTag
    End Sub
#End Region

    ''' <summary>
    ''' An empty table name shows step 1 with Back and Next disabled; txtObjName_TextChanged enables
    ''' Next once a name is typed. The edit modes end by setting m_blnIsClose True, so closing them
    ''' skips the Closing prompt.
    ''' </summary>
    Private Sub frmAddObjGuide_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_strSJCalDataTblName = "" Then      '添加市价法评估对象向导
            pnlStep1.Visible = True
            pnlStep2.Visible = False
            pnlStep3.Visible = False
            pnlStep4.Visible = False
            pnlStep5.Visible = False

            btnBack.Enabled = False
            btnNext.Enabled = False

            ShowCurPanel(pnlStep1, True)
            txtObjName.Select()
        Else
            If m_intEditTag = EDITELEMENTSTAG Then '编辑评估对象所使用的因素
                EditElements_Load()
            ElseIf m_intEditTag = EDITREFERS Then    '编辑参照物
                EditRefers_Load()
                ' Created here for btnDelRef_Click to record removed column indices and for
                ' EditRefers_OkSave to apply them.
                m_arrDelRefs = New ArrayList()
            ElseIf m_intEditTag = ADD_SPECIES_ELEMENTS_RELA Then    '特性添加时因素的关联选择
                SpeciesRelElements_Load()
            End If

            m_blnIsClose = True
        End If

    End Sub

    ''' <summary>
    ''' Each case hides the current panel and shows the previous one, then m_StepNo is decreased.
    ''' From step 4 it drops by two to step 2, mirroring Next, which goes from 2 to 4.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Select Case m_StepNo
            Case GUIDE_STEP_5
                ShowCurPanel(pnlStep4, True)
                ShowCurPanel(pnlStep5, False)
                btnNext.Text = "下一步(&N) >"
                ' Undoes the button caption and result that the finish page set.
                btnNext.DialogResult = DialogResult.None

            Case GUIDE_STEP_4
                ShowCurPanel(pnlStep2, True)
                ShowCurPanel(pnlStep4, False)
            Case GUIDE_STEP_3
                ShowCurPanel(pnlStep2, True)
                ShowCurPanel(pnlStep3, False)
            Case GUIDE_STEP_2
                ShowCurPanel(pnlStep1, True)
                m_strTxtpreObjName = Trim(txtObjName.Text)
                ShowCurPanel(pnlStep2, False)

                btnBack.Enabled = False
        End Select

        If m_StepNo > GUIDE_STEP_1 Then
            If m_StepNo = GUIDE_STEP_4 Then
                m_StepNo = m_StepNo - 2
            Else
                m_StepNo = m_StepNo - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' In add mode the Select handles the current page, and Exit Sub keeps the user on that page
    ''' when validation fails. Only a completed case reaches the step counter update below. Example:
    ''' from step 2 the species and elements are stored and m_StepNo goes from 2 to 4.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim intMsgBoxResult As Integer

        If m_strSJCalDataTblName = "" Then     '添加市价法评估对象向导
            Select Case m_StepNo
                Case GUIDE_STEP_1
                    ' Names are compared case-insensitively through UCase. The DataSet lookup runs
                    ' only when the name differs from the one recorded on going Back.
                    If Not UCase(m_strTxtpreObjName).Equals(UCase(Trim(txtObjName.Text))) Then
                        If IsMarObjectsNameExist(Trim(txtObjName.Text)) Then
                            MsgBox(SYS_INFO_OBJNAMEEXIST, MsgBoxStyle.Information, Me.Text)
                            txtObjName.Select()
                            Exit Sub
                        End If
                    End If
                    '将对象名和对象描述存入评估对象数据表
                    StoreObjNameToDs()
                    ShowCurPanel(pnlStep1, False)
                    btnBack.Enabled = True
                    ShowCurPanel(pnlStep2, True)
                    ' Rebuilt on every visit, so a species added through btnAddSpecies or a
                    ' previously saved choice is reflected.
                    LoadSpeciesToCombo()
                Case GUIDE_STEP_2
                    ' Or evaluates both sides. With no items SelectedItem is Nothing, so the one
                    ' message covers both an empty list and a missing selection.
                    If cbxSelSpecies.Items.Count < 1 Or cbxSelSpecies.SelectedItem Is Nothing Then
                        MsgBox(SYS_INFO_OBJSPECIESISEXIST, MsgBoxStyle.Information, Me.Text)
                        Exit Sub
                    End If
                    '将所属特性的唯一标识存入数据表
                    StoreObjSpeciesToDs()
                    ShowCurPanel(pnlStep2, False)
                    ShowCurPanel(pnlStep3, False)
                    ' m_SpeciesGuid was just set by StoreObjSpeciesToDs, so this fills
                    ' trvUseElements with the species' elements in MEPosition order.
                    ' StoreObjElementsToDs then writes them for m_guidMO without pnlStep3 being
                    ' shown.
                    SpeciesRelElements_Load()

                    '将所选择的因素的唯一标识存入评估对象-因素关系数据表
                    StoreObjElementsToDs()
                    ShowCurPanel(pnlStep3, False)
                    ShowCurPanel(pnlStep4, True)
                Case GUIDE_STEP_3
                    If trvUseElements.GetNodeCount(False) = 0 Then
                        MsgBox(SYS_INFO_SELATLEASTONEELEMENT, MsgBoxStyle.Information, Me.Text)
                        Exit Sub
                    End If
                    '将所选择的因素的唯一标识存入评估对象-因素关系数据表
                    StoreObjElementsToDs()
                    ShowCurPanel(pnlStep3, False)
                    ShowCurPanel(pnlStep4, True)
                Case GUIDE_STEP_4
                    ' Requires at least one reference node, so the table built on the finish page
                    ' has at least one reference column.
                    If trvUseRefers.GetNodeCount(False) = 0 Then
                        MsgBox(SYS_INFO_NEEDATLEASTONEREFER, MsgBoxStyle.Information, Me.Text)
                        Exit Sub
                    End If
                    '将所有参照物的名字（字段的名字）保存在一个字符串数组中
                    StoreObjRefersToDs()
                    ShowCurPanel(pnlStep4, False)
                    ShowCurPanel(pnlStep5, True)
                    ' Only the click on the finish page closes the form: the handler sets OK at its
                    ' end (Mono closes a dialog before the Click handler when the button carries one).
                    btnNext.Text = "完成(&O)"
                Case GUIDE_STEP_5
                    ' Status text and the wait cursor are painted before the synchronous build and
                    ' save, since no messages are processed while it runs.
                    basGlobalVar.G_MainForm.lblStatus2.Text = "正在保存评估对象设置，生成试算表，请稍候..."
                    basGlobalVar.G_MainForm.lblStatus2.Refresh()
                    Me.Cursor = Cursors.WaitCursor
                    Me.Invalidate()
                    Me.Update()
                    AchieveSJ_AddObjGuide()
                    Me.Cursor = Cursors.Default
                    m_blnIsClose = True
                    Me.DialogResult = DialogResult.OK
            End Select

            ' The counter moves only after the page's work is done: 2 jumps to 4, and 5 stays at
            ' 5.
            If m_StepNo < GUIDE_STEP_5 Then
                If m_StepNo = GUIDE_STEP_2 Then
                    m_StepNo = m_StepNo + 2
                Else
                    m_StepNo = m_StepNo + 1
                End If
            End If
        Else
            ' In edit modes Next closes the form with OK at its end; every path that must keep the
            ' form open sets m_blnIsClose False and leaves first.
            If m_intEditTag = EDITELEMENTSTAG Then
                intMsgBoxResult = MsgBox("由于评估对象关联因素的修改，将要重新计算该评估对象相关的数据，是否继续？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示：")
                If intMsgBoxResult = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    StoreObjElementsToDs()
                    Me.Cursor = Cursors.Default
                Else
                    m_blnIsClose = False
                    Exit Sub
                End If
            ElseIf m_intEditTag = EDITREFERS Then
                If trvUseRefers.GetNodeCount(False) = 0 Then
                    MsgBox(SYS_INFO_NEEDATLEASTONEREFER, MsgBoxStyle.Information, Me.Text)
                    m_blnIsClose = False
                    Exit Sub
                End If
                intMsgBoxResult = MsgBox("由于评估对象的参照物的修改，将要重新计算该评估对象相关的数据，是否继续？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示：")
                If intMsgBoxResult = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    EditRefers_OkSave()
                    Me.Cursor = Cursors.Default
                Else
                    m_blnIsClose = False
                    Exit Sub
                End If
            ElseIf m_intEditTag = ADD_SPECIES_ELEMENTS_RELA Then    '特性添加时因素的关联选择
                Me.Cursor = Cursors.WaitCursor
                ' The species mode saves without a confirmation prompt.
                StoreSpecies_ElementsToDs()
                Me.Cursor = Cursors.Default
            End If
            m_blnIsClose = True
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Hiding only toggles Visible. Showing also sets the header label by matching the panel's Name
    ''' string, so a panel with another name keeps the previous header text.
    ''' </summary>
    Private Sub ShowCurPanel(ByRef objActivePanel As System.Windows.Forms.Panel, ByVal blnIsShow As Boolean)
        If blnIsShow = True Then
            objActivePanel.Visible = True
            Select Case objActivePanel.Name
                Case "pnlStep1"
                    lblObjInfo.Text = "  步骤1、评估对象信息。（共4步）"    '设置对象名和对象描述信息
                Case "pnlStep2"
                    lblObjInfo.Text = "  步骤2、评估对象所属特性。（共4步）"      '加载特性：发电机组，并选择特性
                Case "pnlStep3"
                    lblObjInfo.Text = "  步骤3、评估对象使用因素。（共4步）"    '选择该对象所需要的因素
                Case "pnlStep4"
                    lblObjInfo.Text = "  步骤3、参照物设定。（共4步）"        '编辑参照物
                Case "pnlStep5"
                    lblObjInfo.Text = "  步骤4、祝贺您！（完成）"         '完成对话框
            End Select
        Else
            objActivePanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the flag read by Closing. In add mode the close is confirmed and may be refused; the
    ''' edit modes close without a prompt.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If m_strSJCalDataTblName = "" Then      '添加市价法评估对象向导
            m_blnIsClose = False
        Else
            m_blnIsClose = True
        End If
    End Sub

    ''' <summary>
    ''' In add mode with m_blnIsClose False the user is asked: Yes rolls back the uncommitted
    ''' changes in the object DataSet and lets the form close, No cancels the close. The flag is
    ''' reset to False afterwards, so the next close attempt is checked again. When the flag is
    ''' already True nothing runs and the close proceeds.
    ''' </summary>
    Private Sub frmTMar_AddObjGuide_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim intMsgBoxResult As Integer

        If m_blnIsClose = False Then
            If m_strSJCalDataTblName = "" Then
                intMsgBoxResult = MsgBox(SYS_INFO_CONFIRMTOEXITGUIDE, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text)
                If intMsgBoxResult = MsgBoxResult.Yes Then
                    '用RejectChanges方法放弃对数据集所作的更改，将用户输入还原为其在加载数据集时或上次调用 AcceptChanges 方法时所包含的最后一个值。
                    m_dsSJ_ObjTables.RejectChanges()
                    m_blnIsClose = True
                Else
                    m_blnIsClose = False
                End If
            End If

            ' Edit modes get no prompt and close.
            e.Cancel = Not m_blnIsClose AndAlso m_strSJCalDataTblName = ""
            m_blnIsClose = False
        End If
    End Sub

#Region "GuideStep1-对象名与对象描述设置"
    ''' <summary>
    ''' Keeps Next disabled for a blank or whitespace-only name.
    ''' </summary>
    Private Sub txtObjName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtObjName.TextChanged
        If Trim(txtObjName.Text) = "" Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' txtObjName.Tag records whether the object row exists. The first pass creates the row with a
    ''' new key and a zero M0RelaCount. Later passes after going Back only overwrite the name and
    ''' description on the row found by m_guidMO, so repeated visits never add a second row.
    ''' </summary>
    Private Sub StoreObjNameToDs()
        Dim objRow As DataRow

        If txtObjName.Tag Is Nothing Then     '初次添加评估对象
            objRow = m_dsSJ_ObjTables.Tables("MAR_Objects").NewRow

            m_guidMO = System.Guid.NewGuid()  '新建市价法评估对象项目的主键
            objRow("MOUID") = m_guidMO
            txtObjName.Tag = m_guidMO         '主键保存在了name节点的tag
            objRow("MOName") = Trim(txtObjName.Text)
            objRow("MODescribe") = Trim(txtObjDes.Text)
            objRow("M0RelaCount") = 0

            m_dsSJ_ObjTables.Tables("MAR_Objects").Rows.Add(objRow)
            objRow = Nothing
        Else                                  '回到了第一个steppanel之后再次覆盖
            ' Rows.Find needs a primary key on MAR_Objects; it is searched with the MOUID value.
            objRow = m_dsSJ_ObjTables.Tables("MAR_Objects").Rows.Find(m_guidMO)
            If Not objRow Is Nothing Then
                objRow("MOName") = Trim(txtObjName.Text)
                objRow("MODescribe") = Trim(txtObjDes.Text)
            End If
            objRow = Nothing
        End If
    End Sub

    '判断文本框中的对象名称在市价法评估对象数据表中是否已经存在
    Private Function IsMarObjectsNameExist(ByVal strObjectsName As String) As Boolean
        Dim dvObjects As DataView

        dvObjects = New DataView(m_dsSJ_ObjTables.Tables("MAR_Objects"))
        ' Single quotes are doubled so a name containing ' stays inside the filter literal. Any
        ' matching current row counts as taken, including rows added in this session.
        dvObjects.RowFilter = "MOName='" & Replace(strObjectsName, "'", "''") & "'"

        If dvObjects.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "GuideStep2-所属特性的加载与选择"
    ''' <summary>
    ''' Lists every species name. If this object's row already has an MSUID, that species is
    ''' selected again; when the key matches no row or more than one, nothing is selected.
    ''' </summary>
    Private Sub LoadSpeciesToCombo()
        Dim objRowView As DataRowView
        Dim objRow As DataRow
        Dim dvSpecies As DataView

        If cbxSelSpecies.Items.Count > 0 Then
            cbxSelSpecies.Items.Clear()
        End If

        dvSpecies = New DataView(m_dsSJ_SysTables.Tables("MAR_Species"))
        For Each objRowView In dvSpecies
            cbxSelSpecies.Items.Add(Trim(CString(objRowView.Row("MSName"), "")))
        Next
        objRowView = Nothing

        '将先前保存的所属特性加载到组合框中并选中相应的特性
        If cbxSelSpecies.Items.Count > 0 Then
            objRow = m_dsSJ_ObjTables.Tables("MAR_Objects").Rows.Find(m_guidMO)
            If Not objRow Is Nothing Then
                If IsDBNull(objRow("MSUID")) Then   '如果从定制工具栏中打开进入的可能所属特性为null
                Else
                    ' The same view is reused with a filter, so its Count reflects only rows for
                    ' the saved key.
                    dvSpecies.RowFilter = "MSUID='" & GetGuidString(CType(objRow("MSUID"), Guid)) & "'"
                    If dvSpecies.Count = 1 Then
                        For Each objRowView In dvSpecies
                            cbxSelSpecies.SelectedItem = Trim(CString(objRowView.Row("MSName"), ""))
                        Next
                    End If
                End If
            End If
        End If

        dvSpecies.Dispose()
        dvSpecies = Nothing
    End Sub

    ''' <summary>
    ''' Maps the chosen name back to a key by name lookup. The key is stored in the object row and
    ''' in m_SpeciesGuid only when exactly one species has that name; otherwise both keep their
    ''' previous values.
    ''' </summary>
    Private Sub StoreObjSpeciesToDs()
        Dim strSpecies_Buffer As String
        Dim objRow As DataRow
        Dim aryRows() As DataRow

        objRow = m_dsSJ_ObjTables.Tables("MAR_Objects").Rows.Find(m_guidMO)
        If Not objRow Is Nothing Then
            strSpecies_Buffer = Trim(CString(cbxSelSpecies.SelectedItem, ""))
            aryRows = m_dsSJ_SysTables.Tables("MAR_Species").Select("MSName='" & Replace(strSpecies_Buffer, "'", "''") & "'")
            If aryRows.Length = 1 Then
                objRow("MSUID") = aryRows(0)("MSUID")
                m_SpeciesGuid = CType(aryRows(0)("MSUID"), Guid)
            End If
            aryRows = Nothing
        End If
        objRow = Nothing
    End Sub
#End Region

#Region "GuideStep3-因素选择"
    '加载因素到trv
    Private Sub LoadElementsToTrv()
        ' Rebuilds trvSourceElements from every MAR_Elements row. Each top-level node's Tag holds
        ' the MEUID value, and its children hold MSEUID values of the sub-elements whose MEUID
        ' matches. StoreObjElementsToDs stores the top-level Tags as MEUID, and the edit loaders
        ' compare them with Guid.Equals.
        Dim dvElement As DataView
        Dim dvSubElements As DataView
        Dim objElementRowView As DataRowView
        Dim objSubElementRowView As DataRowView
        Dim nodeElement As TreeNode
        Dim nodeSubElement As TreeNode

        If trvSourceElements.GetNodeCount(True) > 0 Then
            trvSourceElements.Nodes.Clear()
        End If

        dvElement = New DataView(m_dsSJ_SysTables.Tables("MAR_Elements"))
        '加载因素到trv
        dvSubElements = New DataView(m_dsSJ_SysTables.Tables("MAR_SubElements"))
        For Each objElementRowView In dvElement
            nodeElement = New TreeNode(Trim(CString(objElementRowView.Row("MEName"), "")))
            nodeElement.Tag = objElementRowView.Row("MEUID")
            trvSourceElements.Nodes.Add(nodeElement)

            ' One DataView is refiltered for each element instead of building a view per node.
            dvSubElements.RowFilter = "MEUID='" & GetGuidString(CType(nodeElement.Tag, Guid)) & "'"
            If dvSubElements.Count > 0 Then
                For Each objSubElementRowView In dvSubElements
                    nodeSubElement = New TreeNode(Trim(CString(objSubElementRowView.Row("MSEName"), "")))
                    nodeSubElement.Tag = objSubElementRowView.Row("MSEUID")
                    nodeElement.Nodes.Add(nodeSubElement)
                    nodeSubElement = Nothing
                Next
                nodeElement = Nothing
            End If
        Next

        dvSubElements.Dispose()
        dvSubElements = Nothing
        dvElement.Dispose()
        dvElement = Nothing
    End Sub

    ''' <summary>
    ''' Only top-level element nodes can be moved, so selecting a sub-element disables the arrow.
    ''' Selecting in one tree disables the opposite arrow, so each button acts only on the tree it
    ''' belongs to.
    ''' </summary>
    Private Sub treeViewElements_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles trvSourceElements.AfterSelect, trvUseElements.AfterSelect
        Dim nodeTemp As TreeNode
        Dim blnEnable As Boolean

        nodeTemp = e.Node
        If Not nodeTemp Is Nothing Then
            If nodeTemp.Parent Is Nothing Then   '如果选择的节点是父节点
                blnEnable = True
            Else
                blnEnable = False
            End If

            Select Case CType(sender, System.Windows.Forms.TreeView).Name
                Case "trvSourceElements"
                    btnToRight.Enabled = blnEnable
                    btnToLeft.Enabled = False
                Case "trvUseElements"
                    btnToLeft.Enabled = blnEnable
                    btnToRight.Enabled = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Moves the whole node together with its sub-element children. The node is removed before
    ''' being added because a TreeNode can belong to only one tree at a time.
    ''' </summary>
    Private Sub btnMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToLeft.Click, btnToRight.Click
        Dim node As TreeNode

        Select Case CType(sender, System.Windows.Forms.Button).Name
            Case "btnToRight"
                node = trvSourceElements.SelectedNode
                If Not node Is Nothing Then
                    trvSourceElements.Nodes.Remove(node)
                    trvUseElements.Nodes.Add(node)
                End If

            Case "btnToLeft"
                node = trvUseElements.SelectedNode
                If Not node Is Nothing Then
                    trvUseElements.Nodes.Remove(node)
                    trvSourceElements.Nodes.Add(node)
                End If
        End Select
    End Sub
    '单击btnSetEle按钮将调用FormElementsSet窗体对定义的因素进行添加、删除、修改的操作
    Private Sub btnSetEle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetEle.Click
        Dim frmElementsSet As frmTMar_ElementsSet

        ' Element editing works on the same system DataSet, so after OK the chosen list is emptied
        ' and every element returns to a freshly built source tree.
        frmElementsSet = New frmTMar_ElementsSet(m_dsSJ_SysTables)

        If frmElementsSet.ShowDialog = Windows.Forms.DialogResult.OK Then
            trvUseElements.Nodes.Clear()      '在因素设定窗体中所作的更改在使用因素树中没有体现
            LoadElementsToTrv()
        End If
        frmElementsSet.Dispose()
        frmElementsSet = Nothing
    End Sub

    ''' <summary>
    ''' Replaces rather than appends. Rows for m_guidMO are deleted first, then one row is added per
    ''' top-level node of trvUseElements, so a repeat call after going Back leaves exactly the
    ''' current choice. Sub-elements are not stored; AchieveSJ_AddObjGuide reads them from
    ''' MAR_SubElements.
    ''' </summary>
    Private Sub StoreObjElementsToDs()
        Dim dvObjectsElements As DataView
        Dim ObjElementsRowView As DataRowView
        Dim objRow As DataRow
        Dim nodeElementNode As TreeNode

        '首先删除评估对象-因素数据表中与m_guidmo对应的记录
        dvObjectsElements = New DataView(m_dsSJ_ObjTables.Tables("MAR_Objects_Elements"))
        dvObjectsElements.RowFilter = "MOUID='" & GetGuidString(m_guidMO) & "'"
        If dvObjectsElements.Count > 0 Then
            For Each ObjElementsRowView In dvObjectsElements
                ' Delete removes a newly added row outright and marks an existing one Deleted;
                ' either way it leaves this view's current rows.
                ObjElementsRowView.Row.Delete()
            Next
        End If

        '将trvUseElements中的因素对应的标识存入评估对象-因素数据表中
        For Each nodeElementNode In trvUseElements.Nodes
            objRow = m_dsSJ_ObjTables.Tables("MAR_Objects_Elements").NewRow
            objRow("MOUID") = m_guidMO
            objRow("MEUID") = nodeElementNode.Tag
            m_dsSJ_ObjTables.Tables("MAR_Objects_Elements").Rows.Add(objRow)
            objRow = Nothing
        Next
    End Sub

#End Region

#Region "GuideStep4-参照物的设置"
    '单击添加按钮，添加一个自定义参照物
    Private Sub btnAddRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRef.Click
        ' Example: with 自定义参照物1 already present and m_intCalCnt at 0, a click tries 1, finds the
        ' duplicate, undoes the count increase and exits; the next click tries 2. A new node has
        ' no Tag, which EditRefers_OkSave reads as a column to append.
        Dim nodeNew As TreeNode
        Dim nodeRefer As TreeNode

        m_intReferCnt = m_intReferCnt + 1
        m_intCalCnt = m_intCalCnt + 1

        nodeNew = New TreeNode("自定义参照物" & m_intCalCnt)

        '防止添加重复的名称
        For Each nodeRefer In trvUseRefers.Nodes
            If Trim(nodeRefer.Text).Equals(nodeNew.Text) Then
                m_intReferCnt = m_intReferCnt - 1
                Exit Sub
            End If
        Next

        trvUseRefers.Nodes.Add(nodeNew)
        '使其处于编辑状态，可以输入自定义参照物名
        nodeNew.BeginEdit()
    End Sub

    '移除选中的参照物,简单的删除节点,因为节点中包含了序号
    Private Sub btnDelRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelRef.Click
        ' In the edit modes the node's Tag is the original column index and is recorded for
        ' EditRefers_OkSave; nodes added this session have no Tag and are simply dropped. The
        ' counter decrease keeps m_intReferCnt equal to the node count that StoreObjRefersToDs
        ' sizes its array by.
        Dim Node As TreeNode

        If Not trvUseRefers.SelectedNode Is Nothing Then
            Node = trvUseRefers.SelectedNode
            If Not m_strSJCalDataTblName = "" Then
                If Not Node.Tag Is Nothing Then
                    m_arrDelRefs.Add(Node.Tag)
                End If
            End If
            trvUseRefers.Nodes.Remove(Node)
            m_intReferCnt = m_intReferCnt - 1    '关键之所在
        End If
    End Sub

    '参照物名重复的判断在trvLabelEditEvent()这个事件中实现，而非btnAddRef_Click事件
    Private Sub trvUseRefers_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) _
    Handles trvUseRefers.AfterLabelEdit
        ' e.Label is Nothing when the edit was cancelled, so no check runs then. A name is
        ' accepted only if it is non-empty, contains none of the listed characters and matches no
        ' node's trimmed text. A rejected name cancels the change and reopens the editor, so the
        ' user must correct it before leaving. These names later become DataTable column names.
        Dim nextNode As TreeNode

        If Not e.Label Is Nothing Then
            If e.Label.Length > 0 Then
                ' The character set is the same one listed in SYS_INFO_INVALIDCHAR.
                If e.Label.IndexOfAny(New Char() {"*"c, "."c, ","c, "!"c, "#"c, "|"c, "?"c}) = -1 Then
                    'Stop editing without canceling the label change.
                    For Each nextNode In trvUseRefers.Nodes()
                        If Trim(e.Label).Equals(Trim(nextNode.Text)) Then '输入了重复的值，显示一个消息框并返回到已编辑状态。
                            System.Windows.Forms.MessageBox.Show(SYS_INFO_REFNAMEISEXIST, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            e.CancelEdit = True
                            e.Node.BeginEdit()
                            Exit Sub
                        End If
                    Next
                    e.Node.EndEdit(False)
                Else
                    'Cancel the label edit action, inform the user, and place the node in edit mode again.
                    e.CancelEdit = True

                    System.Windows.Forms.MessageBox.Show(SYS_INFO_INVALIDCHAR, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Node.BeginEdit()
                End If
            Else
                'Cancel the label edit action, inform the user, and place the node in edit mode again.
                e.CancelEdit = True

                System.Windows.Forms.MessageBox.Show(SYS_INFO_REFNAMEISNULL, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Node.BeginEdit() 'The Label property is an empty string.
            End If
        End If
    End Sub

    '将所有参照物的名字（字段的名字）保存在一个字符串数组中
    Private Sub StoreObjRefersToDs()
        ' Copies node texts in display order into an array of m_intReferCnt slots; that order
        ' becomes the column order after the label column. Example: three nodes fill slots 0 to 2
        ' and M0RelaCount becomes 3.
        Dim objRow As DataRow
        Dim nodeTemp As TreeNode
        Dim intIndex As Integer

        ReDim m_strReferNames(m_intReferCnt - 1)
        intIndex = 0
        For Each nodeTemp In trvUseRefers.Nodes
            m_strReferNames(intIndex) = Trim(nodeTemp.Text)
            intIndex = intIndex + 1
        Next


        objRow = m_dsSJ_ObjTables.Tables("MAR_Objects").Rows.Find(m_guidMO)
        If Not objRow Is Nothing Then
            objRow("M0RelaCount") = m_intReferCnt
        End If
        objRow = Nothing
    End Sub

#End Region

#Region "GuideStep5-Achieve原始数据计算表,AddColName"
    Private Sub AchieveSJ_AddObjGuide()
        ' Builds the table named "SJ_" plus the object name. Columns 0 to 3 hold the row key, row
        ' type, element key and row number. Column 4 is named after the object and holds each
        ' row's label. Columns 5 onward are one Double per reference from m_strReferNames.
        ' EditRefers_Load and the weight row rely on that offset of 5.
        Dim DtRow, SJDtRow, SJDtSubRow As DataRow
        Dim dvObjElements, dvSubElements As DataView
        Dim ObjElementsRowView, SubElementRowView As DataRowView
        Dim strElementName, strObjName As String
        Dim intInitCount As Integer
        Dim intColIndex, intRowIndex As Integer
        Dim objColumn As DataColumn
        Dim strReferName As String

        DtRow = m_dsSJ_ObjTables.Tables("MAR_Objects").Rows.Find(m_guidMO)
        If Not DtRow Is Nothing Then
            strObjName = Trim(CString(DtRow("MOName"), ""))
        End If

        '创建市价法评估计算数据表
        Dim SJDataTable As DataTable = m_dsSJ_ObjTables.Tables.Add("SJ_" & strObjName) '市价法数据表名
        With SJDataTable
            .Columns.Add("SJCal_RowUID", GetType(System.Guid))
            .Columns.Add("SJCal_RowType", GetType(Short))
            .Columns.Add("SJCal_MEUID", GetType(System.Guid))
            .Columns.Add("SJCal_RowNo", GetType(Short))

            objColumn = .Columns.Add(strObjName, GetType(String))
            objColumn.MaxLength = DEF_FDSTR_MAXLEN255

            'VS.NET中Add方法不能指定列的位置
            For Each strReferName In m_strReferNames
                .Columns.Add(strReferName, GetType(Double))
            Next
            .PrimaryKey = New DataColumn() {.Columns("SJCal_RowUID")}

        End With

        ' Rows 1 to 3 are fixed: one price row and two adjustment rows, told apart by their row
        ' type constants and labels.
        intRowIndex = 1
        '写入市价法评估计算表的第一行
        SJDtRow = m_dsSJ_ObjTables.Tables("SJ_" & strObjName).NewRow
        SJDtRow("SJCal_RowUID") = System.Guid.NewGuid()
        SJDtRow("SJCal_RowType") = DB_SJCALROWTYPE_FIXROWPRICE
        SJDtRow("SJCal_RowNo") = intRowIndex
        SJDtRow(strObjName) = "交易价格"
        m_dsSJ_ObjTables.Tables("SJ_" & strObjName).Rows.Add(SJDtRow)
        '写入修正系数
        intRowIndex = 2
        SJDtRow = m_dsSJ_ObjTables.Tables("SJ_" & strObjName).NewRow
        SJDtRow("SJCal_RowUID") = System.Guid.NewGuid()
        SJDtRow("SJCal_RowType") = DB_SJCALROWTYPE_FIXROWADJ
        SJDtRow("SJCal_RowNo") = intRowIndex
        SJDtRow(strObjName) = "交易情况修正"
        m_dsSJ_ObjTables.Tables("SJ_" & strObjName).Rows.Add(SJDtRow)

        '写入修正系数
        intRowIndex = 3
        SJDtRow = m_dsSJ_ObjTables.Tables("SJ_" & strObjName).NewRow
        SJDtRow("SJCal_RowUID") = System.Guid.NewGuid()
        SJDtRow("SJCal_RowType") = DB_SJCALROWTYPE_FIXROWADJ
        SJDtRow("SJCal_RowNo") = intRowIndex
        SJDtRow(strObjName) = "交易时间修正"
        m_dsSJ_ObjTables.Tables("SJ_" & strObjName).Rows.Add(SJDtRow)

        ' Element rows start at row number 4.
        intRowIndex = intRowIndex + 1

        '第二列～最终列(系数表特有)，写入对象相关因素名
        dvObjElements = New DataView(m_dsSJ_ObjTables.Tables("MAR_Objects_Elements"))
        dvObjElements.RowFilter = "MOUID='" & GetGuidString(m_guidMO) & "'"

        dvSubElements = New DataView(m_dsSJ_SysTables.Tables("MAR_SubElements"))
        ' For each element of the object, one row is written when its name is found, followed by
        ' one row per sub-element, all carrying the element's MEUID. Example: element A with two
        ' sub-elements and element B with none give rows 4 (A), 5 and 6 (A's sub-elements), 7 (B),
        ' and the weight row becomes 8.
        For Each ObjElementsRowView In dvObjElements
            DtRow = m_dsSJ_SysTables.Tables("MAR_Elements").Rows.Find(ObjElementsRowView.Row("MEUID"))
            strElementName = ""
            If Not DtRow Is Nothing Then
                strElementName = Trim(CString(DtRow("MEName"), ""))
            End If

            If strElementName <> "" Then
                SJDtRow = m_dsSJ_ObjTables.Tables("SJ_" & strObjName).NewRow
                SJDtRow("SJCal_RowUID") = System.Guid.NewGuid()
                SJDtRow("SJCal_RowType") = DB_SJCALROWTYPE_LOCKELEADJ
                SJDtRow("SJCal_MEUID") = ObjElementsRowView.Row("MEUID")
                SJDtRow("SJCal_RowNo") = intRowIndex
                SJDtRow(strObjName) = strElementName
                m_dsSJ_ObjTables.Tables("SJ_" & strObjName).Rows.Add(SJDtRow)
                intRowIndex = intRowIndex + 1
            End If

            ' Sub-element rows are written whether or not the element row above was written.
            dvSubElements.RowFilter = "MEUID='" & GetGuidString(CType(ObjElementsRowView.Row("MEUID"), Guid)) & "'"
            For Each SubElementRowView In dvSubElements
                SJDtSubRow = m_dsSJ_ObjTables.Tables("SJ_" & strObjName).NewRow
                SJDtSubRow("SJCal_RowUID") = System.Guid.NewGuid()
                SJDtSubRow("SJCal_RowType") = DB_SJCALROWTYPE_SUBELEADJ
                SJDtSubRow("SJCal_MEUID") = ObjElementsRowView.Row("MEUID")
                SJDtSubRow("SJCal_RowNo") = intRowIndex
                SJDtSubRow(strObjName) = Trim(CString(SubElementRowView.Row("MSEName"), ""))
                m_dsSJ_ObjTables.Tables("SJ_" & strObjName).Rows.Add(SJDtSubRow)
                intRowIndex = intRowIndex + 1
            Next
        Next

        '写入权重相关
        SJDtRow = m_dsSJ_ObjTables.Tables("SJ_" & strObjName).NewRow
        SJDtRow("SJCal_RowUID") = System.Guid.NewGuid()
        SJDtRow("SJCal_RowType") = DB_SJCALROWTYPE_BALANCE
        SJDtRow("SJCal_RowNo") = intRowIndex
        SJDtRow(strObjName) = "权重"
        ' Each reference column gets an equal weight of 1 divided by the number of columns from
        ' index 5 on. Example: three references give 8 columns, so indices 5 to 7 each receive
        ' 1/3.
        intColIndex = m_dsSJ_ObjTables.Tables("SJ_" & strObjName).Columns.Count
        Dim dblWeight As Double
        For intInitCount = 5 To intColIndex - 1
            dblWeight = 0.0#
            dblWeight = 1 / (intColIndex - 5)
            SJDtRow.Item(intInitCount) = dblWeight
        Next intInitCount
        m_dsSJ_ObjTables.Tables("SJ_" & strObjName).Rows.Add(SJDtRow)

        ' The new table's changes are accepted only when NewTable returns 0, and the whole DataSet
        ' only when SavePrj also returns 0; otherwise the rows stay pending in the DataSet.
        If NewTable(G_ProjectFileName, m_dsSJ_ObjTables.Tables("SJ_" & strObjName)) = 0 Then   '创建数据表
            m_dsSJ_ObjTables.Tables("SJ_" & strObjName).AcceptChanges()

            '保存数据集
            If SavePrj(G_ProjectFileName, m_dsSJ_ObjTables, Nothing) = 0 Then
                m_dsSJ_ObjTables.AcceptChanges()
            End If
        End If

        dvObjElements.Dispose()
        dvObjElements = Nothing
        dvSubElements.Dispose()
        dvSubElements = Nothing
    End Sub

#End Region

#Region "Edit Refers"
    ''' <summary>
    ''' Lists each column from index 5 to the last as a node whose Tag is that column index.
    ''' EditRefers_OkSave uses the Tags to tell existing columns from new ones and to find which
    ''' column to rename or remove.
    ''' </summary>
    Private Sub EditRefers_Load()
        Dim colRefer As DataColumn
        Dim i As Integer
        Dim tnRefer As TreeNode

        Me.Text = "修改评估对象"
        pnlStep4.Visible = True
        btnBack.Visible = False
        btnNext.Text = "确定(&O)"
        lblObjInfo.Text = "  修改评估对象参照物，可以添加、修改或删除。"

        trvUseRefers.Nodes.Clear()
        For i = 5 To m_dsSJ_ObjTables.Tables("SJ_" & m_strSJCalDataTblName).Columns.Count - 1
            colRefer = m_dsSJ_ObjTables.Tables("SJ_" & m_strSJCalDataTblName).Columns.Item(i)   '从第5列起，列出所有参照物
            tnRefer = New TreeNode
            tnRefer.Text = Trim(colRefer.ColumnName)
            tnRefer.Tag = i      '因列名不能唯一标识数据表中的列，（同一表中可以有重名的列名），所以才要列的索引作为tag
            trvUseRefers.Nodes.Add(tnRefer)
        Next
        tnRefer = Nothing
    End Sub

    ''' <summary>
    ''' Order matters. Removals run first, so a rename may take a removed reference's name, and each
    ''' rename shifts its original index down past the removed columns before it. Removals go
    ''' from the highest index down, so earlier removals do not shift the ones still to go: deleting
    ''' tags 5 and 7 removes 7 first, while removing 5 first would move old 7 to 6. New columns are
    ''' appended last.
    ''' </summary>
    Private Sub EditRefers_OkSave()
        Dim ObjectData_colOriginName As DataColumn
        Dim ObjectDataTableRows() As DataRow
        Dim i As Integer
        Dim intRefTag As Integer
        Dim RMTreeNode As TreeNode

        If m_arrDelRefs.Count > 0 Then
            ' The recorded indices arrive in click order; sorting puts them in ascending order so
            ' the reverse loop removes the highest first.
            m_arrDelRefs.Sort()
            For i = m_arrDelRefs.Count - 1 To 0 Step -1
                intRefTag = CInteger(m_arrDelRefs(i), 0)
                m_dsSJ_ObjTables.Tables("SJ_" & m_strSJCalDataTblName).Columns.RemoveAt(intRefTag)
            Next
        End If

        For Each RMTreeNode In trvUseRefers.Nodes
            If Not RMTreeNode.Tag Is Nothing Then 'trvUseRefers中那些tag非空的节点（原本存在的结点，tag保存了序号）
                intRefTag = CInteger(RMTreeNode.Tag, 0)
                ' Counts the removed indices below this node's Tag. Example: with 5 and 6 removed,
                ' a node tagged 8 now sits at index 6.
                For i = 0 To m_arrDelRefs.Count - 1
                    If CInteger(m_arrDelRefs(i), 0) < CInteger(RMTreeNode.Tag, 0) Then intRefTag = intRefTag - 1
                Next
                ObjectData_colOriginName = m_dsSJ_ObjTables.Tables("SJ_" & m_strSJCalDataTblName).Columns.Item(intRefTag)
                ObjectData_colOriginName.ColumnName = Trim(RMTreeNode.Text)
                ObjectData_colOriginName = Nothing
            End If
        Next

        ' Appended after the renames, so renamed columns keep their shifted positions and new ones
        ' follow them.
        For Each RMTreeNode In trvUseRefers.Nodes
            If RMTreeNode.Tag Is Nothing Then    'tag为空，表示新添加的参照物
                m_dsSJ_ObjTables.Tables("SJ_" & m_strSJCalDataTblName).Columns.Add(Trim(RMTreeNode.Text), GetType(Double))
            End If
        Next

        ' The object row is found by name, since m_guidMO is not set in this mode. M0RelaCount is
        ' updated only when exactly one row has that name.
        ObjectDataTableRows = m_dsSJ_ObjTables.Tables("MAR_Objects").Select("MOName='" & Replace(m_strSJCalDataTblName, "'", "''") & "'")
        If ObjectDataTableRows.Length = 1 Then
            '更新评估对象表MAR_Objects中的字段M0RelaCount：
            ObjectDataTableRows(0)("M0RelaCount") = trvUseRefers.GetNodeCount(False)
        End If
        ObjectDataTableRows = Nothing

        RMTreeNode = Nothing
        If Not m_arrDelRefs Is Nothing Then
            m_arrDelRefs.Clear()
            m_arrDelRefs = Nothing
        End If
    End Sub
#End Region

#Region "Edit Elements"
    ''' <summary>
    ''' Shows the element panel and fills the source tree with every element. It then finds the
    ''' object row by name and sets m_guidMO from it, so StoreObjElementsToDs writes to this object.
    ''' Each top-level node whose MEUID appears in the object's MAR_Objects_Elements rows is moved
    ''' to trvUseElements.
    ''' </summary>
    Private Sub EditElements_Load()
        Dim blnIsExist As Boolean = False
        Dim MOElementsDataViewIsExist As DataView
        Dim ObjElementsRowView As DataRowView
        Dim nodeCurObjElement As TreeNode
        Dim i As Integer
        Dim SelectedRow() As DataRow

        Me.Text = "修改评估对象"
        pnlStep3.Visible = True
        btnBack.Visible = False
        btnNext.Text = "确定(&O)"
        lblObjInfo.Text = "  修改评估对象使用的因素，可以添加，也可以删除。"

        '因为treeview要承受更多的内容，调整一下尺寸
        trvSourceElements.Height = 130
        trvUseElements.Height = 130
        trvSourceElements.BringToFront()
        trvUseElements.BringToFront()
        '首先将因素及子因素加载到因素树中
        LoadElementsToTrv()

        '将与当前编辑的对象有关的因素和子因素加载到该对象的使用因素中
        trvUseElements.Nodes.Clear()
        SelectedRow = m_dsSJ_ObjTables.Tables("MAR_Objects").Select("MOName='" & Replace(m_strSJCalDataTblName, "'", "''") & "'")
        If SelectedRow.Length = 1 Then
            MOElementsDataViewIsExist = New DataView(m_dsSJ_ObjTables.Tables("MAR_Objects_Elements"))
            m_guidMO = CType(SelectedRow(0)("MOUID"), Guid)
            MOElementsDataViewIsExist.RowFilter = "MOUID='" & GetGuidString(m_guidMO) & "'"

            ' Walks the source nodes from last to first so a removal does not shift the indices
            ' still to visit. As a result, matched nodes are appended to trvUseElements in reverse
            ' of their source order.
            For i = trvSourceElements.GetNodeCount(False) - 1 To 0 Step -1
                nodeCurObjElement = trvSourceElements.Nodes(i)
                For Each ObjElementsRowView In MOElementsDataViewIsExist
                    blnIsExist = False
                    ' The row value is cast to Guid and compared with the Guid held in the node
                    ' Tag; Equals matches only an equal Guid.
                    If CType(ObjElementsRowView.Row("MEUID"), Guid).Equals(nodeCurObjElement.Tag) Then
                        blnIsExist = True
                        Exit For
                    End If
                Next

                If blnIsExist = True Then
                    trvSourceElements.Nodes.Remove(nodeCurObjElement)
                    trvUseElements.Nodes.Add(nodeCurObjElement)
                End If
            Next
            nodeCurObjElement = Nothing
            MOElementsDataViewIsExist.Dispose()
            MOElementsDataViewIsExist = Nothing
        End If
        SelectedRow = Nothing
    End Sub
#End Region

#Region "Add Species Elements Relations"
    ''' <summary>
    ''' Serves both the species mode, which also sets up the panel and captions, and step 2 of the
    ''' add wizard, where m_intEditTag falls to Case Else and only the trees are filled. Elements
    ''' related to m_SpeciesGuid are visited in MEPosition order, and each matching top-level node
    ''' is moved to trvUseElements, so that tree follows MEPosition.
    ''' </summary>
    Private Sub SpeciesRelElements_Load()
        Dim blnIsExist As Boolean = False
        Dim SpeciesElementsDv As DataView
        Dim objRowView As DataRowView
        Dim nodeCurObjElement As TreeNode
        Dim i As Integer

        Select Case m_intEditTag
            Case ADD_SPECIES_ELEMENTS_RELA  '添加状态
                Me.Text = "选择关联因素"    '添加因素到特性
                pnlStep3.Visible = True
                btnBack.Visible = False
                btnNext.Text = "确定(&O)"
                lblObjInfo.Text = "  为特性——（" & m_strSJCalDataTblName & "）  选择需关联的因素"
                Me.trvSourceElements.BringToFront()
                Me.trvUseElements.BringToFront()
            Case Else   '编辑状态
        End Select

        LoadElementsToTrv()
        '将与当前编辑的特性有关的因素和子因素加载到该对象的使用因素中
        trvUseElements.Nodes.Clear()

        SpeciesElementsDv = New DataView(m_dsSJ_SysTables.Tables("MAR_Species_Elements"))
        SpeciesElementsDv.RowFilter = "MSUID='" & GetGuidString(m_SpeciesGuid) & "'"
        SpeciesElementsDv.Sort = "MEPosition"
        If SpeciesElementsDv.Count > 0 Then
            For Each objRowView In SpeciesElementsDv
                ' On a match, Exit For leaves nodeCurObjElement on the found node with blnIsExist
                ' True. Each pass without a match clears both before the next node is checked.
                For i = trvSourceElements.GetNodeCount(False) - 1 To 0 Step -1
                    nodeCurObjElement = trvSourceElements.Nodes(i)
                    blnIsExist = False
                    If CType(objRowView.Row("MEUID"), Guid).Equals(nodeCurObjElement.Tag) Then
                        blnIsExist = True
                        Exit For    '只要存在跳出循环,但因为在一个结点这进行判断会出现重复，所以制定了blnIsExist = False语句块
                    End If
                    nodeCurObjElement = Nothing
                    blnIsExist = False
                Next

                If blnIsExist = True Then
                    '如果特性-因素表中存在此因素标识，将该因素从"供选择的因素中移除，添加到使用因素的treeview中"
                    trvSourceElements.Nodes.Remove(nodeCurObjElement)
                    trvUseElements.Nodes.Add(nodeCurObjElement)
                End If
            Next
        End If
        SpeciesElementsDv.Dispose()
        SpeciesElementsDv = Nothing
    End Sub


    ''' <summary>
    ''' Replaces the species' MAR_Species_Elements rows with one row per top-level node of
    ''' trvUseElements, numbering MEPosition from 1 in tree order; SpeciesRelElements_Load sorts by
    ''' that on the next load. It also writes the node names joined by 、 into MSUseEleStr of the
    ''' species row.
    ''' </summary>
    Private Sub StoreSpecies_ElementsToDs()
        Dim objRowView As DataRowView
        Dim objDataView As DataView
        Dim objRow As DataRow
        Dim strElements_Buffer As String
        Dim nodeElementNode As TreeNode
        Dim intPosition As Integer

        objDataView = New DataView(m_dsSJ_SysTables.Tables("MAR_Species_Elements"))
        objDataView.RowFilter = "MSUID='" & GetGuidString(m_SpeciesGuid) & "'"
        '如果该Species_elements已在MAR_Species_Elements数据表中存在，则清空
        If objDataView.Count > 0 Then
            For Each objRowView In objDataView
                objRowView.Row.Delete()
            Next
        End If

        strElements_Buffer = ""
        intPosition = 1
        For Each nodeElementNode In trvUseElements.Nodes
            objRow = m_dsSJ_SysTables.Tables("MAR_Species_Elements").NewRow()
            objRow("MSUID") = m_SpeciesGuid
            objRow("MEUID") = nodeElementNode.Tag
            objRow("MEPosition") = intPosition
            m_dsSJ_SysTables.Tables("MAR_Species_Elements").Rows.Add(objRow)
            strElements_Buffer = strElements_Buffer & Trim(nodeElementNode.Text) & "、"
            objRow = Nothing
            intPosition = intPosition + 1
        Next

        '将因素字符串存入MAR_Species中MSUseEleStr字段
        objRow = m_dsSJ_SysTables.Tables("MAR_Species").Rows.Find(m_SpeciesGuid)
        If Not objRow Is Nothing Then
            ' Drops the trailing separator. Example: nodes A and B build "A、B、", which is stored
            ' as "A、B"; with no nodes an empty string is stored.
            If strElements_Buffer.Length > 0 Then
                objRow("MSUseEleStr") = strElements_Buffer.Substring(0, strElements_Buffer.Length - 1)
            Else
                objRow("MSUseEleStr") = ""
            End If
        End If

        objDataView.Dispose()
        objDataView = Nothing
    End Sub

    ''' <summary>
    ''' Species editing works on the same system DataSet, so after OK the combo is rebuilt and the
    ''' object's saved species is selected again if one was saved.
    ''' </summary>
    Private Sub btnAddSpecies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSpecies.Click
        Dim SpeciesSet As frmTMar_SpeciesSet

        SpeciesSet = New frmTMar_SpeciesSet(m_dsSJ_SysTables)

        If SpeciesSet.ShowDialog = Windows.Forms.DialogResult.OK Then
            LoadSpeciesToCombo()
        End If
        SpeciesSet.Dispose()
        SpeciesSet = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Starts a label edit on the selected node; trvUseRefers_AfterLabelEdit checks the new name.
    ''' </summary>
    Private Sub btnEditRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditRef.Click
        If Not trvUseRefers.SelectedNode Is Nothing Then
            Dim Node As TreeNode = trvUseRefers.SelectedNode
            Node.BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' Does the same as btnEditRef_Click when a node is double-clicked.
    ''' </summary>
    Private Sub trvUseRefers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvUseRefers.DoubleClick
        If Not trvUseRefers.SelectedNode Is Nothing Then
            Dim Node As TreeNode = trvUseRefers.SelectedNode
            Node.BeginEdit()
        End If
    End Sub
End Class
