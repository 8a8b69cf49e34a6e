Imports System.IO
Imports System.Net
Imports System.Text
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class UpdateTests
    Implements IClassFixture(Of ServerRun)

    Private Const URLBASE As String = "http://update1.evbenex.co.jp/update95/MitumoriV125/"
    Private ReadOnly server As ServerRun
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own random home folder
    ''' even though the server fixture is shared.
    ''' </summary>
    Private ReadOnly szHome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New(fixture As ServerRun)
        server = fixture
        Directory.CreateDirectory(Path.Combine(szHome, "AlmeVel", "Mitumori", "temp"))
        ' The products.log file appears in tmp, because TMPDIR is pointed there.
        Directory.CreateDirectory(Path.Combine(szHome, "tmp"))
    End Sub

    ' The caller's Patch.ini.
    Private Sub WritePatchIni(szVersionFrom As String, bCheck As Boolean)
        ' VersionFrom is compared with the version the server advertises, and Check=True makes
        ' Update.exe only record whether a newer version exists.
        File.WriteAllText(Path.Combine(szHome, "AlmeVel", "Patch.ini"), "[Env]" & vbCrLf & "ProductType=Mitumori" & vbCrLf &
                          "MajorVersion=1" & vbCrLf & "VersionFrom=" & szVersionFrom & vbCrLf & "UserNo=23-123456" & vbCrLf &
                          "Check=" & bCheck.ToString & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
    End Sub

    ' Update.exe in this process as ModMain.Main sets it up: the caller's AppData, the server through the proxy.
    Private Sub UseThisProcess()
        ' These are process-wide settings that outlast the test: XDG_CONFIG_HOME and TMPDIR set
        ' the file locations, and DefaultWebProxy sends WebRequest calls for the update site to
        ' the fixture's local port.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", szHome)
        Environment.SetEnvironmentVariable("TMPDIR", Path.Combine(szHome, "tmp"))
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & server.Port)
        ModVariable.szgProductType = "Mitumori"
        ModVariable.bgAllUser = ModRegistry.ExistRegistryEntry()
    End Sub

    ' What the installer and product stand-ins started by the program recorded.
    Private Function ProductsLog() As String
        Dim szLog As String = Path.Combine(szHome, "tmp", "products.log")
        ' The programs start asynchronously, so this polls 150 times at 200 ms, about 30 seconds;
        ' if the log never appears, ReadAllText throws and the test fails.
        For i As Integer = 1 To 150
            If File.Exists(szLog) Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Return File.ReadAllText(szLog).Trim()
    End Function

    <Fact>
    Public Sub CheckOnlyWritesWhetherTheServerHasANewerVersion()
        Dim szCheck As String = Path.Combine(szHome, "AlmeVel", "UpdateCheck.ini")
        ' What else the caller keeps in the file stays.
        File.WriteAllText(szCheck, "[Other]" & vbCrLf & "名前=山田" & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
        ' In the two cases the server's 1.260 is newer than 1.200, giving True, and is equal to
        ' 1.260, giving False, so an equal version does not count as newer.
        For Each c In {New With {.From = "1.200", .Exist = "True"}, New With {.From = "1.260", .Exist = "False"}}
            WritePatchIni(c.From, True)
            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Update.exe") & """")
            psi.UseShellExecute = False
            psi.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            psi.EnvironmentVariables("HOME") = szHome
            psi.EnvironmentVariables("XDG_CONFIG_HOME") = szHome
            psi.EnvironmentVariables("MONO_IOMAP") = "all"
            ' A child process does not see this process's DefaultWebProxy, so it gets the proxy
            ' through http_proxy.
            psi.EnvironmentVariables("http_proxy") = "http://127.0.0.1:" & server.Port
            Using p As Process = Process.Start(psi)
                Assert.True(p.WaitForExit(60000), "Update.exe did not end")
            End Using
            ' The [Other] section stays first and [Env] is added after it. The same file serves
            ' both cases, so the second run must replace the value rather than add a second key.
            Assert.Equal(String.Join(Environment.NewLine, "[Other]", "名前=山田", "[Env]", "Exist UpdateFile=" & c.Exist, ""),
                         File.ReadAllText(szCheck, Encoding.GetEncoding("Shift_JIS")))
        Next
    End Sub

    <Fact>
    Public Sub NextDownloadsTheInstallerAndTheCabsAndStartsTheInstaller()
        UseThisProcess()
        Dim iNum As Integer = 0
        Dim szHeader As String = ""
        ' iNum and szHeader come back through the arguments: the server is expected to offer
        ' version 1.260, two cabs and header MitumoriCD.
        Assert.Equal("1.260", ModXml.GetUpdateFileVersionNum(URLBASE, iNum, szHeader))
        Assert.Equal(2, iNum)
        Assert.Equal("MitumoriCD", szHeader)

        ' The form takes the values returned above; with igNum 2 and header MitumoriCD, the cabs
        ' expected are MitumoriCD1.CAB and MitumoriCD2.CAB.
        Dim frm As New frmMain With {.szgProductType = "Mitumori", .szgUrl = URLBASE, .igNum = iNum, .szHeader = szHeader}
        frm.Show()
        frm.btnNext.PerformClick()

        Dim szTemp As String = Path.Combine(szHome, "AlmeVel", "Mitumori", "temp")
        ' Ordinal sorting gives a fixed order whatever the current culture is.
        Assert.Equal({"Mitumori.msi", "MitumoriCD1.CAB", "MitumoriCD2.CAB"}, Directory.GetFiles(szTemp).Select(AddressOf Path.GetFileName).OrderBy(Function(s) s, StringComparer.Ordinal))
        Assert.Equal(100, frm.pb1.Value)
        Assert.True(File.Exists(Path.Combine(szHome, "AlmeVel", "Mitumori", "Update.inf")))
        Assert.True(frm.IsDisposed)
        Assert.Equal("Mitumori.msi", ProductsLog())
    End Sub

    <Fact>
    Public Sub CancelDeletesUpdateInfAndCloses()
        UseThisProcess()
        Dim szInf As String = Path.Combine(szHome, "AlmeVel", "Mitumori", "Update.inf")
        File.WriteAllText(szInf, "Update")
        Dim frm As New frmMain With {.szgProductType = "Mitumori", .szgUrl = URLBASE}
        frm.Show()
        frm.btnCancel.PerformClick()
        Assert.False(File.Exists(szInf))
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub UpdateXmlRules()
        Dim iNum As Integer = 0
        Dim szHeader As String = ""
        ' With an empty base the call is expected to fall back to version 1.000 and zero cabs.
        Assert.Equal("1.000", ModXml.GetUpdateFileVersionNum("", iNum, szHeader))
        Assert.Equal(0, iNum)

        ' A version that is not a number ("new") still yields 1.000, while the cab count and
        ' header are read from the file; the base is a local folder with a trailing slash.
        File.WriteAllText(Path.Combine(szHome, "Update.xml"), "<Update><Product version=""new""><Cab num=""3""/><File header=""XCD""/></Product></Update>")
        Assert.Equal("1.000", ModXml.GetUpdateFileVersionNum(szHome & "/", iNum, szHeader))
        Assert.Equal(3, iNum)
        Assert.Equal("XCD", szHeader)
    End Sub

    <Fact>
    Public Sub ServerNotNewerPromptsAndOkStartsTheProductBesideUpdateExe()
        UseThisProcess()
        WritePatchIni("1.260", False)
        ' Answers the "nothing to update" prompt with OK.
        Dim answer As New Threading.Timer(
            Sub(state)
                For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                    If f.GetType().Name.Contains("MessageBox") Then f.BeginInvoke(Sub() f.DialogResult = Windows.Forms.DialogResult.OK)
                Next
            End Sub, Nothing, 200, 200)
        Try
            ModMain.Main(New String() {})
        Finally
            ' Disposing in Finally stops the timer even when Main throws.
            answer.Dispose()
        End Try
        ' When nothing is newer and the prompt gets OK, the product exe is expected to start
        ' instead of the installer.
        Assert.Equal("Mitumori.exe", ProductsLog())
    End Sub

End Class
