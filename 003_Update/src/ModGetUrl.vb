''' <summary>
''' Sends a request string to the update host over TCP and returns its reply. Each address the host
''' name resolves to is tried in turn on port 9000: the UTF-8 text is written, a single Read of at
''' most 101 bytes is decoded as the reply, and the first address that answers wins while the
''' Finally closes its client. Each failure keeps only its message; when no address answers, the
''' last message is shown and an empty string is returned.
''' </summary>
Module ModGetUrl

    Public Function GetUrl(ByVal strSend As String) As String

        Dim lastErr As String = ""
        Try

        Dim ip As System.Net.IPAddress
        For Each ip In System.Net.Dns.GetHostEntry("update1.evbenex.co.jp").AddressList '候補

            Dim tcp As System.Net.Sockets.TcpClient = Nothing
            Try
            'TcpClientオブジェクトを作成する
            tcp = New System.Net.Sockets.TcpClient(ip.ToString, 9000)

            Dim stm As System.Net.Sockets.NetworkStream = tcp.GetStream()
            'データを受信する
            Dim resBytes(100) As Byte
            Dim resMsg As String
            Dim resSize As Integer

            'サーバーに送るメッセージを作成する
            Dim sendBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(strSend)
            'データを送信する
            stm.Write(sendBytes, 0, sendBytes.Length)


            resSize = stm.Read(resBytes, 0, resBytes.Length)


            resMsg = System.Text.Encoding.UTF8.GetString(resBytes, 0, resSize)

            '閉じる
            tcp.Close()

            Return resMsg
            Catch exIp As Exception
                lastErr = exIp.Message
            Finally
                If tcp IsNot Nothing Then tcp.Close()
            End Try

        Next
        Catch ex As Exception
            lastErr = ex.Message
        End Try

ERR_ROUTIN:
        MsgBox(lastErr)
        Return ""

    End Function

End Module
