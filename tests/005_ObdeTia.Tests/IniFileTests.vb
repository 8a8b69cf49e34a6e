Imports System.IO
Imports System.Text
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class IniFileTests

    ' A fresh application-data folder, as the host product's user has; returns its temp folder
    ' for the product (FenvovexPM: FenvovexPremium), with a trailing separator.
    Friend Shared Function NewTempFolder() As String
        Dim szHome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", szHome)
        ObdeTia.ModMain.szgProductType = "FenvovexPM"
        Dim szTemp As String = Path.Combine(szHome, "AlmeVel", "FenvovexPremium", "temp")
        Directory.CreateDirectory(szTemp)
        Return szTemp & Path.DirectorySeparatorChar
    End Function

    Friend Shared Sub WriteSjis(szFname As String, ParamArray lines() As String)
        File.WriteAllText(szFname, String.Join(vbCrLf, lines) & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
    End Sub

    <Fact>
    Public Sub ProfileStringReadsOnlyItsOwnSection()
        Dim szIni As String = NewTempFolder() & "a.ini"
        WriteSjis(szIni, "[Other]", "Sheet=x", "[Env]", "Sheet=会社", "Todo=", "[Next]", "Corp=y")
        Dim szRet As String = "def"
        ObdeTia.ModIniFile.GetPrivateProfileString("Env", "Sheet", szRet, szIni)
        Assert.Equal("会社", szRet)
        szRet = "def"
        ObdeTia.ModIniFile.GetPrivateProfileString("Env", "Todo", szRet, szIni)
        Assert.Equal("", szRet)
        ' "[" ends the section: a key of the next section is not found.
        szRet = "def"
        ObdeTia.ModIniFile.GetPrivateProfileString("Env", "Corp", szRet, szIni)
        Assert.Equal("def", szRet)
        ' A "[" inside a value does not end the section.
        WriteSjis(szIni, "[Env]", "Sheet=x", "ExcelFolder=D:\[共有]", "Corp=山田建設")
        ObdeTia.ModIniFile.GetPrivateProfileString("Env", "Corp", szRet, szIni)
        Assert.Equal("山田建設", szRet)
    End Sub

    <Fact>
    Public Sub IniFileIsReadFromTheProductsTempFolder()
        Dim szTemp As String = NewTempFolder()
        Assert.False(ObdeTia.ModIniFile.ReadFenvovexExOut2007IniFile())
        WriteSjis(szTemp & "FenvovexExOut2007.ini", "[Env]", "All User=false", "Kani=True",
                  "Sheet=makeXmlFile", "XmlFolder=C:\x", "iSeibikyoku=a", "szExcelSrcFname=D:\t\a.xls")
        ObdeTia.ModMain.bgAllUser = False
        Assert.True(ObdeTia.ModIniFile.ReadFenvovexExOut2007IniFile())
        ' Only "True" / "False" count: "false" keeps the default True.
        Assert.True(ObdeTia.ModMain.bgAllUser)
        Assert.True(ObdeTia.ModMain.bgKani)
        Assert.Equal("makeXmlFile", ObdeTia.ModMain.szgSheet)
        Assert.Equal("C:\x\", ObdeTia.ModMain.szgXmlFolder)
        Assert.Equal(3, ObdeTia.ModMain.igSeibikyoku)
        Assert.Equal(".xls", ObdeTia.ModMain.szgExt)
    End Sub

    <Fact>
    Public Sub ItemDataIsTheQuotedValueAfterTheFirstComma()
        Dim szFname As String = NewTempFolder() & "tempSjis.txt"
        Assert.False(ObdeTia.ModExcel.existItemData(szFname, "a"))
        Assert.Equal("", ObdeTia.ModExcel.getItemData(szFname, "a"))
        WriteSjis(szFname, """商号"",""山田建設""", """住所"",""東京都,港区""", """空"",""""", """商号"",""二番目""")
        Assert.Equal("山田建設", ObdeTia.ModExcel.getItemData(szFname, "商号"))
        Assert.Equal("東京都,港区", ObdeTia.ModExcel.getItemData(szFname, "住所"))
        Assert.True(ObdeTia.ModExcel.existItemData(szFname, "空"))
        Assert.Equal("", ObdeTia.ModExcel.getItemData(szFname, "空"))
        Assert.False(ObdeTia.ModExcel.existItemData(szFname, "代表者"))
    End Sub

End Class
