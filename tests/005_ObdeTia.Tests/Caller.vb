Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Plays the host product: writes FenvovexExOut2007.ini (and the data files) into a fresh user's
''' temp folder and starts ObdeTia.exe with "userNo todo product", as README's start line does.
''' </summary>
Friend Class Caller
    Friend ReadOnly Home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Friend ReadOnly Temp As String = Path.Combine(Home, "AlmeVel", "FenvovexPremium", "temp") & "/"
    Friend ReadOnly Work As String = Path.Combine(Home, "AlmeVel", "FenvovexPremium", "work") & "/"

    Friend Sub New()
        Directory.CreateDirectory(Temp)
        Directory.CreateDirectory(Work)
    End Sub

    Friend Sub WriteSjis(szName As String, ParamArray lines() As String)
        File.WriteAllText(Temp & szName, String.Join(vbCrLf, lines) & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
    End Sub

    ''' <summary>Writes the ini's [Env] keys and runs the exe until it ends; returns its error output.</summary>
    Friend Function Run(ParamArray keys() As String) As String
        WriteSjis("FenvovexExOut2007.ini", New String() {"[Env]"}.Concat(keys).ToArray())
        Dim szDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(szDir, "ObdeTia.exe") & """ 1 x FenvovexPM")
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        psi.WorkingDirectory = szDir
        psi.EnvironmentVariables("HOME") = Home
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Home
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            Dim szErr As String = p.StandardError.ReadToEnd()
            If Not p.WaitForExit(60000) Then p.Kill()
            Assert.True(p.HasExited, "ObdeTia.exe did not end")
            Return szErr
        End Using
    End Function

    ''' <summary>
    ''' For a job run in this process: points the program's folders at this user and closes the
    ''' message boxes it shows, returning their texts.
    ''' </summary>
    Friend Function RunHere(job As Action) As List(Of String)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Home)
        ObdeTia.ModMain.szgProductType = "FenvovexPM"
        Dim messages As New List(Of String)
        Dim closer As New Threading.Timer(
            Sub(state)
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.GetType().Name.Contains("MessageBox") Then
                        SyncLock messages
                            messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                        End SyncLock
                        f.BeginInvoke(New Action(AddressOf f.Close))
                    End If
                Next
            End Sub, Nothing, 200, 200)
        Try
            job()
        Finally
            closer.Dispose()
        End Try
        Return messages
    End Function
End Class
