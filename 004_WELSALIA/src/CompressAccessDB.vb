' Compacts a Jet/Access .mdb file in place through the JRO engine: the engine writes a compacted
' copy to the same path plus .bak.mdb, that copy overwrites the original and is then deleted. The
' outcome is reported as an integer code rather than an exception.
#Region "导入命名空间"
Imports JRO
Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Windows.Forms
#End Region
Module CompressAccessDB

    Private Const CNN_FORMAT_OLEDB As String = _
        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}"
    Private Const CNN_FORMAT_OLEDB_OLD As String = _
        "Provider=Microsoft.Jet.OLEDB.3.51;Data Source={0}"


    Public Function CompactDatabase(ByVal strDBFileName As String, Optional ByVal intAccessDBVersion As Integer = 1) As Integer
        '输入：数据文件，数据库版本
        '输出：成功，返回0；数据文件不存在，返回1；失败，返回-1

        Dim jeEngine As JetEngineClass
        Try
            If Not File.Exists(strDBFileName) Then
                Return 1
            End If
            jeEngine = New JRO.JetEngineClass()

            Dim strConnect As String = ""

            '以Access 2000以前版本的格式生成数据库
            If intAccessDBVersion = 0 Then
                strConnect = String.Format(CNN_FORMAT_OLEDB_OLD, strDBFileName)
                If strConnect <> "" Then
                    ' The destination is the source connection string with .bak.mdb appended;
                    ' since Data Source is its last part, the compacted copy lands at the file
                    ' path plus .bak.mdb, the name the copy step below expects.
                    jeEngine.CompactDatabase(strConnect, strConnect & ".bak.mdb")
                End If
            ElseIf intAccessDBVersion = 1 Then
                '以Access 2000或更高版本的格式生成数据库
                strConnect = String.Format(CNN_FORMAT_OLEDB, strDBFileName)
                If strConnect <> "" Then
                    jeEngine.CompactDatabase(strConnect, strConnect & ".bak.mdb")
                End If
            End If

            '用生成的数据文件覆盖原数据文件，并删除生成的数据文件
            File.Copy(strDBFileName & ".bak.mdb", strDBFileName, True)
            File.Delete(strDBFileName & ".bak.mdb")
            Return 0
        Catch euex As Exception
            Return -1
        Finally
            ' Dropping the COM reference and forcing a collection with finalizers lets the runtime
            ' release the engine object even when compaction failed.
            jeEngine = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Function

End Module
