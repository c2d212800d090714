' Collects the details for a commitment letter, stores them in the first row of the project table
' TabCNHInf and writes a Word document from a template. btnOk_Click saves the form values, copies
' the template chosen by the form caption to the user's file and hands it to AddValue. AddValue
' opens the copy through OpenWordFile, fills its merge fields in WriteDataToDocument, saves and
' closes it. The file is then opened with the program the shell has registered for it. One Word
' instance is kept in the form's fields between runs and is shut down by QuitWordApp when the form
' closes.
Option Strict Off
Option Explicit On

Imports VBIDE
Public Class frmCNHSetting
    Inherits System.Windows.Forms.Form
    Private m_DataStr(5) As String 'array for save the value
    '*********************************************************************************
    '宏在模板声明为注释行：变量
    Private Const CNH_MECRO_PGJG As String = "T0_PGJG"
    Private Const CNH_MECRO_PGBM As String = "T0_FRDB"
    Private Const CNH_MECRO_WTF As String = "T0_WTF"
    Private Const CNH_MECRO_PGMD As String = "T0_PGMD"
    Private Const CNH_MECRO_DATE As String = "T0_PGJZR"

    '承诺函类型
    Public Const TRUST_FORMAT_01 As Integer = 1
    Public Const TRUST_FORMAT_02 As Integer = 2
    Public Const TRUST_FORMAT_03 As Integer = 3
    Public Const TRUST_FORMAT_04 As Integer = 4

    Dim m_strCnh_bm As String
    Dim m_strCnh_wtf As String
    Dim m_strCnh_pgmd As String
    Dim m_Cnh_date As Date
    ''' <summary>
    ''' Shared by OpenWordFile, WriteDataToDocument and QuitWordApp; the instance stays alive across
    ''' several generations until the form closes.
    ''' </summary>
    Dim m_ObjWordApp As Word.Application
    Dim m_ObjWordDocument As Word.Document
    ''' <summary>
    ''' Runs the whole generation: save the form values to the project, copy the template, fill the
    ''' copy, then open it for the user. Cancelling the dialog does nothing.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim ofileDialog As New SaveFileDialog

        ' Set the filter string.
        ofileDialog.Filter = "doc files (*.doc)|*.doc"
        ' Set filter index to the first item.
        ofileDialog.FilterIndex = 1
        ' Restore the directory.
        ofileDialog.RestoreDirectory = True
        ' The wait cursor is set on both this form and the main form, and each is repainted so it
        ' shows before the slow Word work starts.
        If ofileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            Me.Invalidate()
            Me.Update()
            G_MainForm.Cursor = Cursors.WaitCursor
            G_MainForm.Invalidate()
            G_MainForm.Update()
            Try
                '存储在工程中
                Dim RowFixedPart As DataRow
                Dim strCnhModelFile, strCnhUserFile As String
                Dim strTableArray() As String

                ' TabCNHInf must already contain a row. Without one, the Catch below shows the
                ' error and nothing is generated.
                RowFixedPart = G_DataSet.Tables("TabCNHInf").Rows(0)
                ' Row 0 is updated before any check, so a later early exit still leaves the edited
                ' values in the dataset.
                RowFixedPart.Item("CNHPGBM") = Trim(txtCNH_BM.Text) & "" '评估确认部门
                RowFixedPart.Item("CNHWTF") = Trim(txtCNH_WTF.Text) & "" '委托方
                RowFixedPart.Item("CNHPGMD") = Trim(txtCNH_PGMD.Text) & "" '评估目的
                RowFixedPart.Item("CNHDate") = dtpPI_cnh.Value
                ' The template depends on the form caption alone; any other caption leaves without
                ' saving anything, and Finally still restores the cursors.
                If Me.Text = "资产评估委托方承诺函" Then
                    strCnhModelFile = System.IO.Path.Combine(G_RegInfo.strTemplatePath, "资产评估委托方承诺函.doc") '找到委托方承诺函模板
                ElseIf Me.Text = "资产评估机构及注册资产评估师承诺函" Then
                    strCnhModelFile = System.IO.Path.Combine(G_RegInfo.strTemplatePath, "资产评估机构及注册资产评估师承诺函.doc") '找到评估机构及评估师承诺函模板
                Else
                    Exit Sub
                End If
                '在同一目录下不能存盘的问题
                If strCnhModelFile = ofileDialog.FileName Then
                    MsgBox("警告：不能保存与模板文件同名，同目录下", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "注意")
                    Exit Sub
                End If
                '**************************************
                If (Not (G_DataSet.Tables("TabCNHInf").GetChanges()) Is Nothing) Then
                    ReDim strTableArray(0)
                    strTableArray(0) = "TabCNHInf"
                End If
                ' On a failed project save the row goes back to its old values, but the letter is
                ' still generated from the text boxes.
                If strTableArray.Length > 0 Then '存储返回0，就AcceptChanges，否则RejectChanges
                    If (SavePrj(G_ProjectFileName, G_DataSet, strTableArray) = 0) Then
                        G_DataSet.Tables("TabCNHInf").AcceptChanges()
                    Else
                        G_DataSet.Tables("TabCNHInf").RejectChanges()
                    End If
                End If
                ' Overwrites an existing file of the chosen name, so the letter is always built
                ' from a fresh template copy.
                System.IO.File.Copy(strCnhModelFile, ofileDialog.FileName, True)
                If AddValue(ofileDialog.FileName) <> 0 Then
                    MsgBox("承诺函生成失败", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "注意")
                    Exit Sub
                End If
                '*******************
                Dim myProcess As System.Diagnostics.Process
                Dim myProcessStartInfo As System.Diagnostics.ProcessStartInfo

                myProcessStartInfo = New System.Diagnostics.ProcessStartInfo
                myProcessStartInfo.FileName = ofileDialog.FileName
                ' The returned process is not used; the call only opens the saved document.
                myProcess = System.Diagnostics.Process.Start(myProcessStartInfo)

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "注意")
            Finally
                ' Runs on every exit path, including the Exit Sub statements above.
                Me.Cursor = Cursors.Default
                G_MainForm.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the form from the project data; the institution name comes from INF_ProjectInf and the
    ''' rest from TabCNHInf.
    ''' </summary>
    Private Sub frmCNHSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*****************************************************
        txtCNH_JG.Text = Trim(G_DataSet.Tables("INF_ProjectInf").Rows(0).Item("PIInstitution")) '机构全称

        Try '其他各项
            Dim row As DataRow
            row = G_DataSet.Tables("TabCNHInf").Rows(0)
            txtCNH_BM.Text = Trim(CString(row.Item("CNHPGBM"), ""))
            txtCNH_WTF.Text = Trim(CString(row.Item("CNHWTF"), ""))
            txtCNH_PGMD.Text = Trim(CString(row.Item("CNHPGMD"), ""))

            ' A stored date is shown as is; an empty date starts from today.
            If row.Item("CNHDate") Is System.DBNull.Value Then
                dtpPI_cnh.Value = Today() '预设为当天日期
            Else
                m_Cnh_date = row.Item("CNHDate")
                dtpPI_cnh.Value = m_Cnh_date
            End If
        Catch ex As Exception
            txtCNH_BM.Text = ""
            txtCNH_WTF.Text = ""
            txtCNH_PGMD.Text = ""
            dtpPI_cnh.Value = Today() '预设为当天日期
        End Try

    End Sub
    ''' <summary>
    ''' Returns 0 when the file was filled and saved, 1 on any exception; the document is not saved
    ''' when filling fails.
    ''' </summary>
    Private Function AddValue(ByVal strTemName As String) As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            '—表示行
            ' ﹣表示段
            OpenWordFile(strTemName)
            WriteDataToDocument()
            m_ObjWordDocument.SaveAs(strTemName)


            ' The document reference is closed but not cleared, so the next call reaches the
            ' already-open branch of OpenWordFile.
            m_ObjWordDocument.Close()

            AddValue = 0
        Catch E As Exception
            AddValue = 1

            Exit Function
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Makes m_ObjWordDocument refer to strFileName, reusing the running Word instance and the open
    ''' document when possible. Returns 0 on success and 1 when an exception escapes.
    ''' </summary>
    Private Function OpenWordFile(ByVal strFileName As String) As Integer
        Try
            OpenWordFile = 1
            ' If reading Path or Name of the held document fails, for example after it was closed,
            ' the Catch restarts Word and opens the file directly.
            If m_ObjWordDocument IsNot Nothing Then '已打开,就不动
                Try
                    If System.IO.Path.Combine(m_ObjWordDocument.Path, m_ObjWordDocument.Name) = strFileName Then
                        '是同一个文件不动
                        OpenWordFile = 0
                    Else
                        m_ObjWordDocument.Close()
                        m_ObjWordDocument = Nothing
                    End If
                Catch ex As Exception
                    QuitWordApp()
                    m_ObjWordApp = Nothing
                    m_ObjWordApp = New Word.Application
                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                End Try
            End If
            ' Reached when nothing was open or the held document was a different file and was just
            ' closed.
            If m_ObjWordDocument Is Nothing Then
                Try
                    If m_ObjWordApp Is Nothing Then
                        m_ObjWordApp = New Word.Application
                    End If

                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                Catch e As System.Runtime.InteropServices.COMException '正在被另一个程序使用
                    QuitWordApp()
                    m_ObjWordApp = Nothing
                    m_ObjWordApp = New Word.Application
                    m_ObjWordDocument = m_ObjWordApp.Documents.Open(strFileName)
                End Try
                OpenWordFile = 0
            End If

            Exit Function
        Catch E As Exception
            OpenWordFile = 1

            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Replaces every merge field whose name is known with the matching form value, leaving all
    ''' other fields untouched.
    ''' </summary>
    Private Sub WriteDataToDocument()
        '***************************************************************************************
        '从模板中读取内容，通过域代码填入具体数据，生成WORD文档
        '主要改写三处地方：读值的地方；域的标记；域标记的写入值；
        '改写时请注意大小写，另外最好用自动完成功能
        '有关地方请参考通用模块文件CommonDefineFile.vb
        Dim ActiveReportNo As Integer
        Dim ActiveReportType As Integer
        Dim DeleteFlag As Boolean
        ActiveReportNo = 0
        DeleteFlag = False
        ' Any failure stops filling the remaining fields and is passed on to AddValue, which
        ' then does not save the document and reports failure.
        Try

            '***************************************************************
            '
            '首先解决多个域的问题
            '采用反序的方法加以解决，不必考虑域多余内容的问题
            '
            '***************************************************************
            Dim ofield As Word.Field
            Dim sFieldValue As String
            Dim sFieldName As String
            Dim oSelect As Word.Selection
            Dim i As Integer

            ' Setting the selection text removes the field from the collection, so walking from
            ' the last index down keeps the lower indexes valid.
            For i = m_ObjWordDocument.Fields.Count To 1 Step -1
                ofield = m_ObjWordDocument.Fields.Item(i)

                If (ofield.Type = Word.WdFieldType.wdFieldMergeField) Then
                    DeleteFlag = False
                    '这是一个域，
                    sFieldName = GetFiledName(ofield.Code.Text)


                    ' Selecting the field and writing Selection.Text replaces the whole field with
                    ' plain text.
                    ofield.Select()
                    oSelect = m_ObjWordApp.Selection
                    Select Case sFieldName
                        Case CNH_MECRO_PGJG
                            oSelect.Text = txtCNH_JG.Text
                        Case CNH_MECRO_PGBM
                            oSelect.Text = txtCNH_BM.Text
                        Case CNH_MECRO_WTF
                            oSelect.Text = txtCNH_WTF.Text
                        Case CNH_MECRO_PGMD
                            oSelect.Text = txtCNH_PGMD.Text
                        Case CNH_MECRO_DATE
                            ' Option Strict Off turns the Date into text using the current
                            ' culture's format.
                            oSelect.Text = dtpPI_cnh.Value
                    End Select
                End If

            Next
        Catch ex As System.Exception
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Keeps the field code without its first 12 and last 16 characters; a code shorter than 28
    ''' characters throws, which makes AddValue fail.
    ''' </summary>
    Private Function GetFiledName(ByVal strFieldCode As String) As String
        Dim sTmpField As String
        sTmpField = strFieldCode.Substring(12)
        GetFiledName = sTmpField.Substring(0, sTmpField.Length - 16)
    End Function
    ''' <summary>
    ''' Quit(False) closes Word without saving open documents; errors are ignored and both
    ''' references are cleared, so the next OpenWordFile starts a new instance.
    ''' </summary>
    Private Sub QuitWordApp()
        If m_ObjWordApp Is Nothing Then Return
        Try
            m_ObjWordApp.Quit(False)
        Catch ex As Exception
        End Try
        m_ObjWordApp = Nothing
        m_ObjWordDocument = Nothing
    End Sub
    ''' <summary>
    ''' Ensures the Word instance held by this form does not outlive it.
    ''' </summary>
    Private Sub frmCNHSetting_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        QuitWordApp()
    End Sub
End Class
