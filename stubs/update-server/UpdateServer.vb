' Stand-in for the vendor's update web server (update1...co.jp), which Update.exe reads through the
' setting http_proxy=http://127.0.0.1:PORT. It serves the files of a folder tree (default: www beside
' this exe) by the request's path, proxy-style requests included: Update.xml, the .msi and the .CAB
' files of update95/<Product>V.../. A folder answers with the names it holds.
' Usage: mono UpdateServer.exe PORT [folder]
Imports System.IO
Imports System.Net
Imports System.Text

Module UpdateServer

    Sub Main(ByVal args() As String)
        Dim szRoot As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "www")
        If args.Length > 1 Then szRoot = Path.GetFullPath(args(1))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("serving " & szRoot & " on port " & args(0))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim szPath As String = Path.Combine(szRoot, Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath).TrimStart("/"c))
            Dim data() As Byte = Nothing
            If File.Exists(szPath) Then
                data = File.ReadAllBytes(szPath)
            ElseIf Directory.Exists(szPath) Then
                data = Encoding.UTF8.GetBytes(String.Join(vbLf, Directory.GetFileSystemEntries(szPath).Select(AddressOf Path.GetFileName)) & vbLf)
            Else
                ctx.Response.StatusCode = 404
            End If
            Console.WriteLine(ctx.Response.StatusCode & " " & ctx.Request.Url.ToString())
            If data IsNot Nothing Then ctx.Response.OutputStream.Write(data, 0, data.Length)
            ctx.Response.Close()
        Loop
    End Sub

End Module
