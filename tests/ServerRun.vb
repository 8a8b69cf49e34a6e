' The update-server stand-in (stubs/update-server) on a free loopback port, serving its own www/
' (003's tests share one as their class fixture) or a given folder (004's tests), stopped on Dispose.
Public Class ServerRun
    Implements IDisposable

    Public ReadOnly Port As Integer
    Private ReadOnly server As Process

    Public Sub New()
        Me.New("")
    End Sub

    Friend Sub New(szFolder As String)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim szExe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UpdateServer.exe")
        server = Process.Start(New ProcessStartInfo("mono", """" & szExe & """ " & Port & If(szFolder = "", "", " """ & szFolder & """")) With {.UseShellExecute = False})
        For i As Integer = 1 To 100
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.Dispose()
    End Sub
End Class
