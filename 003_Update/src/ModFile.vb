Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text

Module ModFile
    '
    ' ファイルの存在チェック
    '
    Public Function FileExist(ByVal szFname As String) As Boolean
        Dim szLocalFname As String

        szLocalFname = Dir(szFname, FileAttribute.Normal)
        If szLocalFname.Length > 0 Then
            FileExist = True
        Else
            FileExist = False
        End If
    End Function

    '
    ' update.infファイル作成
    '
    ' return : 正常終了:true 異常終了：false
    '
    Public Function SaveUpdateFile(ByVal szProductType As String) As Boolean
        Try
            Dim szFullPath As String
            szFullPath = GetUpdateFname(szProductType)
            Dim fs As New FileStream(szFullPath, FileMode.Create, FileAccess.Write)
            Dim sw As New StreamWriter(fs, System.Text.Encoding.GetEncoding("Shift-JIS"))

            sw.WriteLine("Update")
            sw.Close()
            fs.Close()

            SaveUpdateFile = True
        Catch ex As Exception
            MsgBox("SaveUpdateFile() Error")
            SaveUpdateFile = False
        End Try

    End Function
    '
    ' Update.infファイルの削除
    '
    Public Sub DeleteUpdateFile(ByVal szProductType As String)
        Try
            Dim szFullPath As String
            szFullPath = GetUpdateFname(szProductType)
            System.IO.File.Delete(szFullPath)
        Catch ex As Exception
            MsgBox("DeleteUpdateFile() Error")
        End Try
    End Sub
    '
    ' Update.infの存在をチェック
    '
    Public Function ExistUpdateFile(ByVal szProductType As String) As Boolean
        Dim szFullPath As String

        szFullPath = GetUpdateFname(szProductType)
        If FileExist(szFullPath) = True Then
            ExistUpdateFile = True
        Else
            ExistUpdateFile = False
        End If
    End Function
    '
    ' Update.infのフォルダー名取得
    '
    Private Function GetUpdateFname(ByVal szProductType As String) As String
        Dim szFullPath As String

        szFullPath = GetAppDataCorpFolder()
        AppendBackslash(szFullPath)
        szFullPath = szFullPath & GetFolderNameFromProductType(szProductType)
        AppendBackslash(szFullPath)
        szFullPath = szFullPath & "Update.inf"

        GetUpdateFname = szFullPath
    End Function

End Module
