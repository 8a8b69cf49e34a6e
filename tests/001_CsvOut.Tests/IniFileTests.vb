Imports System.IO
Imports System.Text
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class IniFileTests

    ' A fresh application-data folder, as the host product's user has; returns its Mitumori temp folder.
    Friend Shared Function NewTempFolder() As String
        ' A random name under the system temp folder gives each call an empty home, so an ini left
        ' by an earlier test cannot be read by the next one.
        Dim szHome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' This sets the variable for the whole test process, not for a child process, and the ini
        ' helpers are expected to find their folder through it; that is why the assembly turns off
        ' parallel tests.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", szHome)
        ' The flag is shared static state, so each test resets it; the temp path built below is
        ' the one the tests expect when it is False.
        CsvOut.ModVariable.bgSuper = False
        Dim szTemp As String = Path.Combine(szHome, "AlmeVel", "Mitumori", "temp")
        Directory.CreateDirectory(szTemp)
        Return szTemp
    End Function

    Friend Shared Sub WriteIni(szFname As String, ParamArray lines() As String)
        ' Lines are joined with CRLF, a final CRLF is added, and the text is encoded as Shift_JIS,
        ' which is the form the ini readers are expected to parse.
        File.WriteAllText(szFname, String.Join(vbCrLf, lines) & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
    End Sub

    <Fact>
    Public Sub CategoryComesFromCsvOutIni()
        Dim szTemp As String = NewTempFolder()
        ' When no CsvOut.ini exists yet, the category is expected to be the empty string rather
        ' than an error.
        Assert.Equal("", CsvOut.ModIniFile.getCategoryFromIniFile())

        WriteIni(Path.Combine(szTemp, "CsvOut.ini"), "[Env]", "category = EMP")
        Assert.Equal("EMP", CsvOut.ModIniFile.getCategoryFromIniFile())
    End Sub

    <Fact>
    Public Sub BoolIsReadOnlyFromTrueOrFalse()
        Dim szIni As String = Path.Combine(NewTempFolder(), "b.ini")
        ' C=1 shows that only the words True or False count as a boolean; D is absent, so the
        ' default passed in must come back.
        WriteIni(szIni, "[Env]", "A=True", "B=False", "C=1")
        Assert.True(CsvOut.ModIniFile.GetPrivateProfileBool("Env", "A", False, szIni))
        Assert.False(CsvOut.ModIniFile.GetPrivateProfileBool("Env", "B", True, szIni))
        Assert.False(CsvOut.ModIniFile.GetPrivateProfileBool("Env", "C", False, szIni))
        Assert.True(CsvOut.ModIniFile.GetPrivateProfileBool("Env", "D", True, szIni))
    End Sub

End Class
