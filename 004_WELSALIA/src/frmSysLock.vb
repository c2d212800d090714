''' <summary>
''' Locks or unlocks project content through the first row of the global INF_ProjectInf table.
''' PISubjectLock holds 0 for unlocked, 1 for a subject lock (rbzm) and 2 for a full lock (rball).
''' Load enables the lock button only when PIPassword is non-empty, then sets the caption and radio
''' states from PISubjectLock. The button handler toggles that value after a frmPassword dialog
''' returns OK. While locked, the radio buttons stay disabled so the lock level cannot change until
''' unlocked.
''' </summary>
Public Class frmSysLock

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Const STR_LOCK As String = "加锁"
    Private Const STR_UNLOCK As String = "解锁"

    ''' <summary>
    ''' The branch follows the stored lock value, not the button caption. When unlocked, the checked
    ''' radio decides the value written. When locked, the trimmed stored password goes to
    ''' frmPassword with 2 as the first argument.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLock.Click
        '*****************************************************************
        '加锁/解锁按钮事件
        '*****************************************************************
        Dim frm As frmPassword
        Dim sPassword As String '保护密码

        ' Stop before touching the data set if no protection level is chosen.
        If rbzm.Checked = False And rball.Checked = False Then
            MsgBox("请选择需要保护的内容！")
            Exit Sub
        Else
            '如果没有设置过密码
            If basCommon.CInteger(basGlobalVar.G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectLock"), 0) = 0 Then
                '弹出输入密码窗口
                frm = New frmPassword(1, sPassword)
                '如果按下窗体上的OK按钮
                If frm.ShowDialog() = DialogResult.OK Then
                    '将加锁状态置为上锁，锁定全部的项目
                    If rbzm.Checked = True Then
                        ' The earlier check guarantees rball is checked whenever rbzm is not, so
                        ' the else branch always means level 2.
                        basGlobalVar.G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectLock") = 1 '科目上锁
                    Else
                        basGlobalVar.G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectLock") = 2 '全部上锁
                    End If
                    '修改“加锁”按钮的Caption属性为“解锁”
                    btnLock.Text = STR_UNLOCK
                    rbzm.Enabled = False
                    rball.Enabled = False
                Else
                    '要求不输入密码，解锁请输入密码
                End If
            Else
                sPassword = Trim(basCommon.CString(basGlobalVar.G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIPassword"), ""))
                '弹出输入密码窗口
                frm = New frmPassword(2, sPassword)
                '如果按下OK按钮
                If frm.ShowDialog() = DialogResult.OK Then
                    '将加锁状态置为解锁，解锁全部的项目
                    basGlobalVar.G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectLock") = 0
                    '修改“解锁”按钮的Caption属性为“加锁”
                    btnLock.Text = STR_LOCK
                    rbzm.Enabled = True
                    rball.Enabled = True
                End If
            End If
            ' The form closes after every attempt, cancelled or not, so a reopened form rebuilds
            ' its controls from PISubjectLock in Load.
            frm.Dispose()
            Me.Close()
        End If
    End Sub

    Private Sub frmSysLock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '某一结构文件装载成功
        If basGlobalVar.G_ProjectFileName <> "" Then
            '设置“加锁/解锁”按钮的可用属性
            '只有当项目设置过密码时才可以使用该特性
            If Trim(basCommon.CString(basGlobalVar.G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIPassword"), "")) <> "" Then
                btnLock.Enabled = True
                ' Values other than 0, 1 or 2 match no case and leave the controls in their
                ' designer state.
                Select Case basCommon.CInteger(basGlobalVar.G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PISubjectLock"), 0)
                    Case 0
                        rbzm.Enabled = True
                        rball.Enabled = True
                        btnLock.Text = STR_LOCK
                    Case 1
                        rbzm.Checked = True
                        rball.Checked = False
                        '修改“加锁”按钮的caption属性为“解锁”
                        btnLock.Text = STR_UNLOCK
                        rbzm.Enabled = False
                        rball.Enabled = False
                    Case 2
                        rbzm.Checked = False
                        rball.Checked = True
                        rbzm.Enabled = False
                        rball.Enabled = False
                        btnLock.Text = STR_UNLOCK
                End Select
            Else
                '否则只有创建项目时才可以设置密码
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes without changing any project data.
    ''' </summary>
    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        Me.Close()
    End Sub

End Class
