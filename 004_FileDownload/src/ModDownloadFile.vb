Imports System.Net

Module ModDownloadFile
    ''' <summary>
    ''' Enables TLS 1.0 to 1.2 for the whole process, then synchronously saves szUrl to szFname. On
    ''' failure it shows the exception message and returns False. The WebClient is disposed either
    ''' way.
    ''' </summary>
    Public Function DownloadFile(ByVal szUrl As String, ByVal szFname As String) As Boolean
        '   ver3.7.4
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

        Dim wc As New WebClient()

        Try
            ' ダウンロード実行
            wc.DownloadFile(szUrl, szFname)

            Return (True)

        Catch ex As Exception
            MsgBox(ex.Message)
            Return (False)
        Finally
            wc.Dispose()
        End Try
    End Function
End Module
