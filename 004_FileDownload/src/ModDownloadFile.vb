Imports System.Net

Module ModDownloadFile
    Public Function DownloadFile(ByVal szUrl As String, ByVal szFname As String) As Boolean
        '   ver3.7.4
        System.Net.ServicePointManager.SecurityProtocol = CType((System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12), System.Net.SecurityProtocolType)

        Dim wc As New WebClient()
        Dim szTemp As String = szUrl

        Try
            ' ダウンロード実行
            wc.DownloadFile(szTemp, szFname)

            Return (True)

        Catch ex As Exception
            MsgBox(ex.Message)
            Return (False)
        Finally
            wc.Dispose()
        End Try
    End Function
End Module
