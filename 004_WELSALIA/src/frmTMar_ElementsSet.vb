' Edits a two-level list of root factors and sub-factors held in the MAR_Elements and
' MAR_SubElements tables of a DataSet supplied by the caller, and shows it as a tree. Load builds
' the tree with each node's Tag holding its row's GUID, and the add, delete and rename handlers
' use that Tag with Rows.Find to reach the matching row. Renaming goes through txtEleName:
' selecting a node copies its text in, typing writes straight back to the node, Enter records the
' node and its old name, and Leave pushes a changed name into the row. OK saves both tables
' through SavePrj and accepts the changes, and Cancel rejects every pending change in both tables.
Option Strict Off
Option Explicit On 
Public Class frmTMar_ElementsSet

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' The form keeps a reference to the caller's DataSet, so every edit, AcceptChanges and
    ''' RejectChanges acts on the caller's data. The root counter starts at 1, so the first default
    ''' root name ends in 1.
    ''' </summary>
    Public Sub New(ByRef dsDataset As DataSet)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        m_dsSJ_Elements = dsDataset
        m_intRootCnt = 1
        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

#End Region

#Region " 私有变量定义区域 "

    Private m_intRootCnt As Integer                             '用于统计根因素的个数
    ''' <summary>
    ''' The next number for a default sub-factor name. It is reset to 1 whenever a sub-factor is
    ''' added while a root node is selected.
    ''' </summary>
    Private m_intSubCnt As Integer                              '用于统计子因素的个数
    ''' <summary>
    ''' The node and its trimmed text are captured on Enter. Leave compares them to detect a rename,
    ''' and a duplicate root name restores the old text.
    ''' </summary>
    Private m_CurTextRelaTn As TreeNode                         '文本框正在编辑的树上的结点
    Private m_dsSJ_Elements As DataSet                          '用于存放数据库中层次分析因素设定表中的记录
    Private m_CurTextName As String                             '存储刚开始编辑时的文字
    Private Const USW_USERINFO_ELEMENTSSETTING_MESSAGE As String = _
        "因素设定已更改，但不会改变用户已经建立的评估对象的计算，" & _
    "如果用户需要考虑新的因素，需要重新建立评估对象。"

#End Region

#Region " 窗体相关事件处理函数 "

    Private Sub frmElementsSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim drv_Element As DataRowView
        Dim drv_SubElement As DataRowView
        Dim dtv_Element As DataView
        Dim dtv_SubElement As DataView
        Dim tn_RootNode As TreeNode
        Dim tn_SubNode As TreeNode

        dtv_Element = New DataView(m_dsSJ_Elements.Tables("MAR_Elements"))
        dtv_SubElement = New DataView(m_dsSJ_Elements.Tables("MAR_SubElements"))
        For Each drv_Element In dtv_Element
            tn_RootNode = New TreeNode(Trim(CString(drv_Element.Row("MEName"), "")))
            tn_RootNode.Tag = drv_Element.Row("MEUID")
            trvElementsList.Nodes.Add(tn_RootNode)
            ' Narrows the sub-factor view to the children of the current root, matched on MEUID,
            ' before its rows are added under the root node.
            dtv_SubElement.RowFilter = "MEUID='" & GetGuidString(tn_RootNode.Tag) & "'"
            If dtv_SubElement.Count > 0 Then
                For Each drv_SubElement In dtv_SubElement
                    tn_SubNode = New TreeNode(Trim(CString(drv_SubElement.Row("MSEName"), "")))
                    tn_SubNode.Tag = drv_SubElement.Row("MSEUID")
                    tn_RootNode.Nodes.Add(tn_SubNode)
                    tn_SubNode = Nothing
                Next
                tn_RootNode = Nothing
            End If
        Next
        dtv_SubElement.Dispose()
        dtv_SubElement = Nothing
        dtv_Element.Dispose()
        dtv_Element = Nothing
    End Sub

    '添加根因素
    Private Sub btnAddRoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRoot.Click
        Dim dr_Element As DataRow
        Dim tn_RootNode As TreeNode
        Dim guidTheElementID As Guid

        ' When the default name is already taken, only the counter advances and no node is added.
        ' For example, if 因素1 exists, the first click moves the counter to 2 and the next click
        ' adds 因素2.
        If IsMarElementExist("因素" & m_intRootCnt) Then
            m_intRootCnt = m_intRootCnt + 1
        Else
            tn_RootNode = trvElementsList.Nodes.Add("因素" & m_intRootCnt)
            ' Selecting the new node raises AfterSelect, which copies its name into txtEleName.
            trvElementsList.SelectedNode = tn_RootNode
            m_intRootCnt = m_intRootCnt + 1
            dr_Element = m_dsSJ_Elements.Tables("MAR_Elements").NewRow()
            guidTheElementID = Guid.NewGuid()
            dr_Element("MEUID") = guidTheElementID
            dr_Element("MEName") = Trim(tn_RootNode.Text)
            dr_Element("MEDescribe") = ""
            ' A new root starts with no sub-factors, so its child count is 0.
            dr_Element("MSECount") = 0
            m_dsSJ_Elements.Tables("MAR_Elements").Rows.Add(dr_Element)
            dr_Element = Nothing
            tn_RootNode.Tag = guidTheElementID
        End If
    End Sub

    '添加子因素
    Private Sub btnAddSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSub.Click
        Dim dr_Element As DataRow
        Dim dr_SubElement As DataRow
        Dim tn_SelNode As TreeNode
        Dim tn_SubNode As TreeNode
        Dim guidTheElementID As Guid
        Dim guidTheSubElementID As Guid

        If Not (trvElementsList.SelectedNode Is Nothing) Then
            tn_SelNode = trvElementsList.SelectedNode()
            ' With a root selected, numbering restarts and the child goes under that root. With a
            ' sub-factor selected, a sibling is added under the same parent and numbering
            ' continues. For example, adding under a root gives 子因素1, then adding with 子因素1
            ' selected gives 子因素2.
            If tn_SelNode.Parent Is Nothing Then
                m_intSubCnt = 1
                guidTheElementID = CType(tn_SelNode.Tag, Guid)
                tn_SubNode = tn_SelNode.Nodes.Add("子因素" & m_intSubCnt)
            Else
                ' The counter is still 0 when no sub-factor has yet been added under a selected
                ' root on this form.
                If m_intSubCnt = 0 Then
                    m_intSubCnt = 1
                End If
                guidTheElementID = CType(tn_SelNode.Parent.Tag, Guid)
                tn_SubNode = tn_SelNode.Parent.Nodes.Add("子因素" & m_intSubCnt)
            End If
            trvElementsList.SelectedNode = tn_SubNode
            m_intSubCnt = m_intSubCnt + 1
            dr_SubElement = m_dsSJ_Elements.Tables("MAR_SubElements").NewRow()
            guidTheSubElementID = Guid.NewGuid()
            dr_SubElement("MSEUID") = guidTheSubElementID
            dr_SubElement("MEUID") = guidTheElementID
            dr_SubElement("MSEName") = Trim(tn_SubNode.Text)
            dr_SubElement("MSEDescribe") = ""
            m_dsSJ_Elements.Tables("MAR_SubElements").Rows.Add(dr_SubElement)
            dr_SubElement = Nothing
            dr_Element = m_dsSJ_Elements.Tables("MAR_Elements").Rows.Find(guidTheElementID)
            ' Keeps the parent's MSECount in step with its children. The value is read through
            ' CInteger with 0 as the fallback argument.
            If Not dr_Element Is Nothing Then dr_Element("MSECount") = CInteger(dr_Element("MSECount"), 0) + 1
            tn_SubNode.Tag = guidTheSubElementID
        Else
            MsgBox("在添加子因素前，请先添加根因素！", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
        End If
    End Sub

    '删除因素
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim dr_DelRow As DataRow
        Dim dr_Element As DataRow
        Dim tn_DelNode As TreeNode
        Dim guidTheElementID As Guid

        tn_DelNode = trvElementsList.SelectedNode()
        If Not (tn_DelNode Is Nothing) Then
            ' A root row is found in MAR_Elements. A sub-factor row is found in MAR_SubElements,
            ' and its parent's MSECount is decremented to match.
            If tn_DelNode.Parent Is Nothing Then
                dr_DelRow = m_dsSJ_Elements.Tables("MAR_Elements").Rows.Find(tn_DelNode.Tag)
            Else
                dr_DelRow = m_dsSJ_Elements.Tables("MAR_SubElements").Rows.Find(tn_DelNode.Tag)
                guidTheElementID = CType(tn_DelNode.Parent.Tag, Guid)
                dr_Element = m_dsSJ_Elements.Tables("MAR_Elements").Rows.Find(guidTheElementID)
                If Not dr_Element Is Nothing Then dr_Element("MSECount") = CInteger(dr_Element("MSECount"), 0) - 1
            End If
            ' DataRow.Delete marks an existing row as Deleted so it can be saved or rejected
            ' later, while a row added since the last AcceptChanges is removed outright.
            If Not dr_DelRow Is Nothing Then dr_DelRow.Delete()
            trvElementsList.Nodes.Remove(tn_DelNode)
        Else
            txtEleName.Text = ""
        End If
        ' GetNodeCount(False) counts only the root nodes, so the name box is cleared once the tree
        ' is empty.
        If trvElementsList.GetNodeCount(False) = 0 Then
            txtEleName.Text = ""
        End If
    End Sub

    Private Sub trvElementsList_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvElementsList.AfterSelect
        txtEleName.Text = e.Node.Text()
    End Sub

    Private Sub txtEleName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEleName.TextChanged
        ' The node text follows every keystroke, but the row is updated only on Leave through
        ' StoreToDataSet.
        If Not (trvElementsList.SelectedNode Is Nothing) Then trvElementsList.SelectedNode.Text = txtEleName.Text()
    End Sub

    Private Sub txtEleName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEleName.Enter
        If Not (trvElementsList.SelectedNode Is Nothing) Then
            m_CurTextRelaTn = trvElementsList.SelectedNode()
            m_CurTextName = Trim(trvElementsList.SelectedNode.Text)
        End If
    End Sub

    Private Sub txtEleName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEleName.Leave
        Try
            If trvElementsList.GetNodeCount(False) > 0 Then
                If Trim(txtEleName.Text) <> "" Then
                    ' Rows are touched only when the node's trimmed text differs from the text
                    ' captured on Enter.
                    If Not (m_CurTextName.Equals(Trim(m_CurTextRelaTn.Text))) Then
                        StoreToDataSet(m_CurTextRelaTn) '存储到数据库
                    End If
                Else
                    MsgBox("因素名称不能为空！", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
                    txtEleName.Select()
                End If
            End If
        Catch exp As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub txtEleName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEleName.KeyPress
        ' Moving focus to OK raises Leave on the text box, so a rename is stored before OK is
        ' pressed.
        If e.KeyChar = Chr(Keys.Enter) Then btnOk.Select()
    End Sub

#End Region

#Region " 私有函数定义区域 "

    '存储因素设置项到数据库中的对应表中
    Private Sub StoreToDataSet(ByRef tnSelTreeNode As TreeNode)
        Dim dr_theElement As DataRow
        If Not (tnSelTreeNode Is Nothing) Then
            If tnSelTreeNode.Parent Is Nothing Then
                ' The new root name is checked against the MEName values still stored in the
                ' table. On a match, setting txtEleName back to the old name also restores the
                ' node text through TextChanged, and the row stays unchanged. Sub-factor names are
                ' written without a duplicate check.
                If IsMarElementExist(Trim(tnSelTreeNode.Text)) Then
                    MsgBox("该根因素名称已经存在！", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
                    txtEleName.Select()
                    trvElementsList.SelectedNode = tnSelTreeNode
                    txtEleName.Text = m_CurTextName
                Else
                    dr_theElement = m_dsSJ_Elements.Tables("MAR_Elements").Rows.Find(tnSelTreeNode.Tag)
                    dr_theElement("MEName") = Trim(tnSelTreeNode.Text)
                End If
            Else
                dr_theElement = m_dsSJ_Elements.Tables("MAR_SubElements").Rows.Find(tnSelTreeNode.Tag)
                dr_theElement("MSEName") = Trim(tnSelTreeNode.Text)
            End If
            dr_theElement = Nothing
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim strTableName(1) As String

        strTableName(0) = "MAR_Elements"
        strTableName(1) = "MAR_SubElements"
        ' Saves only when at least one of the two tables has pending changes.
        If Not (m_dsSJ_Elements.Tables("MAR_Elements").GetChanges Is Nothing) Or _
        Not (m_dsSJ_Elements.Tables("MAR_SubElements").GetChanges Is Nothing) Then
            ' The file sits in the current working directory. Only a result of 0 accepts the
            ' changes and shows the notice, so on any other result the changes stay pending and
            ' can still be rejected by Cancel.
            If SavePrj(System.Environment.CurrentDirectory() & "\SysCommon.dat", m_dsSJ_Elements, strTableName) = 0 Then
                m_dsSJ_Elements.Tables("MAR_Elements").AcceptChanges()
                m_dsSJ_Elements.Tables("MAR_SubElements").AcceptChanges()
                MsgBox(USW_USERINFO_ELEMENTSSETTING_MESSAGE, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Undoes every change made to both tables since the last AcceptChanges. The tree itself is
        ' not rebuilt here.
        m_dsSJ_Elements.Tables("MAR_SubElements").RejectChanges()
        m_dsSJ_Elements.Tables("MAR_Elements").RejectChanges()
    End Sub

    '是否存在同名的根因素
    Private Function IsMarElementExist(ByVal strElementName As String) As Boolean
        Dim dtView_Element As DataView

        dtView_Element = New DataView(m_dsSJ_Elements.Tables("MAR_Elements"))
        ' Single quotes are doubled so the name forms a valid RowFilter literal, so a name A'B
        ' becomes 'A''B'. The view's default row-state filter leaves deleted rows out of the
        ' count.
        dtView_Element.RowFilter = "MEName='" & Replace(strElementName, "'", "''") & "'"
        If (dtView_Element.Count > 0) Then
            IsMarElementExist = True
        Else
            IsMarElementExist = False
        End If
    End Function

#End Region

End Class
