Option Strict Off
Option Explicit On
Imports System.Net

Module ModDownloadFile
    '
    ' 指定されたurlから、ファイルをダウンロード
    '   szUrl     : ダウンロード元のURL
    '   szFolder  : 保存先のフォルダ名
    '   szFname   : ファイル名
    '
    Function DownloadFile(ByVal szUrl As String, ByVal szFolder As String, ByVal szFname As String) As Boolean
        Dim Client As New WebClient()
        Dim szUrlFname As String
        Dim szLocalFname As String

        szUrlFname = szUrl & szFname
        szLocalFname = szFolder & szFname

        Try
            Client.DownloadFile(szUrlFname, szLocalFname)
            DownloadFile = True
        Catch ex As Exception
            MsgBox(ex.Message)
            DownloadFile = False
        Finally
            Client.Dispose()
        End Try
    End Function
End Module
