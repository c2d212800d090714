''' <summary>
''' A dialog that collects page-number printing options: whether to print numbers, the starting
''' number, the position (bottom left, middle or right), and a check-format flag. Load resets the
''' controls to defaults and reads m_ColPrintBtnEnable and m_intType, so the caller must set
''' ColPrintBtnEnable and choose the constructor before the form loads. btnOk_Click copies the
''' control values into private fields, which the caller reads through the read-only properties.
''' Cancel closes the form and leaves those fields unchanged.
''' </summary>
Public Class frmPrintPageSet
    Inherits System.Windows.Forms.Form

#Region "局部常量定义"

    Private Const PAGENUM_POSITION_DOWNLEFT As Integer = 1                  '页码编号位置左下

    Private Const PAGENUM_POSTITON_DOWNMIDDLE As Integer = 2                '页码编号位置中下

    Private Const PGAGENUM_POSTION_DOWNRIGHT As Integer = 3                 '页码编号位置右下

    Private Const PGAGENUM_POSTION_NONE As Integer = 0                      '不打印页码编号

#End Region

#Region "局部变量定义"

    Private m_intPageStart As Integer                                       '页码起始值

    Private m_intPagePosition As Integer                                    '页码编号位置

    Private m_blnFlgColPring As Boolean                                     '清查格式设置
    Private m_ColPrintBtnEnable As Boolean                                  '清查格式按钮Enable
    Private m_intType As Integer                                            '打印的类型 3是返回变动表

#End Region

#Region "窗体事件"

    Public Sub New()
        MyBase.New()

        ' 该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The stored type is read in Load, where the value 3 disables the check-format box.
    ''' </summary>
    Public Sub New(ByVal intType As Integer)
        MyBase.New()

        ' 该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        m_intType = intType
    End Sub

    ''' <summary>
    ''' Only Checked and Unchecked are handled, so an indeterminate state leaves the enablement
    ''' unchanged.
    ''' </summary>
    Private Sub ckbPrintPageNum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbPrintPageNum.CheckedChanged
        If Me.ckbPrintPageNum.CheckState = CheckState.Checked Then
            Call AbiblitySetting(True)
        ElseIf Me.ckbPrintPageNum.CheckState = CheckState.Unchecked Then
            Call AbiblitySetting(False)
        End If
    End Sub

    Private Sub frmPrintPageSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '默认不打印页码
        ckbPrintPageNum.CheckState = CheckState.Unchecked

        '2006-7-11
        '默认不能设置参数
        Call AbiblitySetting(False)

        btnOk.Visible = True
        btnCance.Visible = True

        '下居中 从1开始
        Me.rbtDownMid.Checked = True
        Me.txtSetPageNum.Text = 1

        ' If ColPrintBtnEnable was never set, the field keeps the Boolean default False and the
        ' box stays disabled.
        Me.ckbColPrint.Enabled = m_ColPrintBtnEnable
        Me.ckbColPrint.Checked = False


        ' This runs after the assignment above, so type 3 overrides the enable setting the caller
        ' passed in.
        If m_intType = 3 Then
            Me.ckbColPrint.Enabled = False
        End If
    End Sub

    ''2006-7-11
    ''设置参数能够灰色
    Private Sub AbiblitySetting(ByVal blnEnable As Boolean)
        txtSetPageNum.Enabled = blnEnable                               '页码起始值
        rbtDownLeft.Enabled = blnEnable                              '左下
        rbtDownMid.Enabled = blnEnable                              '中下
        rbtDownRight.Enabled = blnEnable                              '右下
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' When unchecked, the position becomes 0 (no numbers), but m_intPageStart keeps its
        ' earlier value, which is 0 unless an earlier OK set it.
        If Me.ckbPrintPageNum.CheckState = CheckState.Unchecked Then
            Me.txtSetPageNum.Text = ""
            m_intPagePosition = PGAGENUM_POSTION_NONE
        ElseIf Me.ckbPrintPageNum.CheckState = CheckState.Checked Then

            ' Non-numeric text, such as "abc", leaves m_intPageStart at its previous value.
            If IsNumeric(txtSetPageNum.Text) Then
                m_intPageStart = CInteger(txtSetPageNum.Text, 0)
            End If

            '-- 打印的位置
            If Me.rbtDownMid.Checked Then
                m_intPagePosition = PAGENUM_POSTITON_DOWNMIDDLE
            ElseIf Me.rbtDownLeft.Checked Then
                m_intPagePosition = PAGENUM_POSITION_DOWNLEFT
            ElseIf Me.rbtDownRight.Checked Then
                m_intPagePosition = PGAGENUM_POSTION_DOWNRIGHT
            End If

        End If

        ' The check-format flag is stored whether or not page numbers are printed.
        m_blnFlgColPring = Me.ckbColPrint.Checked
    End Sub

    '-- 页码起始值
    Public ReadOnly Property StartPageNum()
        Get
            Return m_intPageStart
        End Get
    End Property

    '打印页码位置
    Public ReadOnly Property Pageposition()
        Get
            Return m_intPagePosition
        End Get
    End Property

    '-- 清查格式设置
    Public ReadOnly Property ColPrintSetting()
        Get
            Return m_blnFlgColPring
        End Get
    End Property

#End Region


    ''' <summary>
    ''' The fields are not updated here, so the properties keep returning the values from the last
    ''' OK or their defaults.
    ''' </summary>
    Private Sub btnCance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCance.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 清查格式按钮是否可用
    ''' </summary>
    Public WriteOnly Property ColPrintBtnEnable() As Object
        Set(ByVal Value As Object)
            ' The Object value is implicitly converted to Boolean when it is assigned.
            m_ColPrintBtnEnable = Value
        End Set
    End Property

End Class
