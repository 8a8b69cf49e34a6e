Imports System.IO
Imports Microsoft.Win32
Imports Xunit

Public Class PreProcTests

    ' Runs preProc.exe as the host product does and returns AllUser.ini's text.
    Private Function RunPreProc(szProduct As String, szProductFolder As String) As String
        ' HOME and XDG_CONFIG_HOME both point under this random folder, so each run writes
        ' AllUser.ini into a temp folder made fresh for that call.
        Dim szHome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim szTemp As String = Path.Combine(szHome, ".config", "AlmeVel", szProductFolder, "temp")
        Directory.CreateDirectory(szTemp)
        Dim szExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "preProc.exe")
        ' preProc.exe runs under mono with its path quoted, so a base directory that contains
        ' spaces still works; the product name is the only argument.
        Dim psi As New ProcessStartInfo("mono", """" & szExe & """ " & szProduct)
        psi.UseShellExecute = False
        psi.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        psi.EnvironmentVariables("HOME") = szHome
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(szHome, ".config")
        ' MONO_IOMAP=all lets Mono resolve Windows-style paths, matching backslashes and case.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            ' The one-minute limit stops a hung child from blocking the run; AllUser.ini is read
            ' only after the process has ended.
            Assert.True(p.WaitForExit(60000), "preProc.exe did not end")
        End Using
        Return File.ReadAllText(Path.Combine(szTemp, "AllUser.ini"))
    End Function

    <Fact>
    Public Sub AllUserFollowsTheProductsRegistryKey()
        Dim szKey As String = "SOFTWARE\evbenex\MitumoriSuper\Settings"
        ' Deleting the key first (False: no error when it is absent) gives the per-user case. The
        ' second run creates Settings to expect All User=True, and Finally removes the key again
        ' so the next run starts the same way.
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\evbenex\MitumoriSuper", False)
        Dim szIni As String = RunPreProc("MitumoriS", "MitumoriSuper")
        Assert.Contains("All User=False", szIni)
        Assert.Contains("SID=", szIni)
        Assert.Contains("DotNet46Install=", szIni)

        Registry.LocalMachine.CreateSubKey(szKey).Close()
        Try
            Assert.Contains("All User=True", RunPreProc("MitumoriS", "MitumoriSuper"))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\evbenex\MitumoriSuper", False)
        End Try
    End Sub

End Class
