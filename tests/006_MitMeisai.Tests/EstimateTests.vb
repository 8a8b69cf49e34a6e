Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Xunit
Imports MitMeisai
Imports MitMeisai.ModVariable

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class EstimateTests

    ' A new user folder and estimate store, MitMeisai.ini with these [Env] keys and one company,
    ' as the product leaves them before it starts MitMeisai.exe.
    Private Shared Function NewStore(ParamArray keys() As String) As String
        Dim szHome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("HOME", szHome)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(szHome, ".config"))
        Environment.SetEnvironmentVariable("SQLCLIENT_STORE_DIR", Path.Combine(szHome, "store"))
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        bgSuper = False
        Dim szTemp As String = Path.Combine(szHome, ".config", "AlmeVel", "Mitumori", "temp")
        Directory.CreateDirectory(szTemp)
        File.WriteAllText(Path.Combine(szTemp, "MitMeisai.ini"),
                          "[Env]" & vbCrLf & "All User=False" & vbCrLf & "CorpID=1" & vbCrLf & String.Join(vbCrLf, keys) & vbCrLf,
                          Encoding.GetEncoding("Shift_JIS"))
        ModTable.UpdateRecord("INSERT INTO t_Corp (CompName, Eigyosho, Adr) VALUES ('山田建設株式会社', '本社', '東京都')", True)
        Return szTemp
    End Function

    Private Shared Function Rows(szSql As String) As String()
        Dim r As New List(Of String)
        For Each dr As DataRow In ModTable.GetData(szSql, True).Rows
            r.Add(String.Join("|", dr.ItemArray.Select(Function(o) o.ToString())))
        Next
        Return r.ToArray()
    End Function

    <Fact>
    Public Sub WizardMakesTheEstimateAndItsRowsFromTheTree()
        Dim szTemp As String = NewStore("Mode=1", "MitID=0")
        InitGlobalVar()
        Dim frm As frmLayer1 = MitMeisai.My.MyProject.Forms.frmLayer1
        frm.Show()
        With frm.tv1
            .Nodes.Clear()
            .Nodes.Add("改修工事")
            .Nodes(0).Nodes.Add("内装")
            .Nodes(0).Nodes(0).Nodes.Add("床")
            .Nodes(0).Nodes.Add("塗装")
        End With

        ModMitumori.MakeMitumoriData(2)
        frm.Close()

        Assert.Equal({"1|改修工事|山田建設株式会社|本社|東京都"}, Rows("SELECT ID, Kenmei, Corp, Eigyosho, Address FROM t_Mitumori"))
        Assert.Contains("MitID=1", File.ReadAllText(Path.Combine(szTemp, "MakeLayer.ini")))
        ' Category|Meisho|LayNo|NoInLay|MitNum, in No order.
        Assert.Equal({"2|改修工事|1|1|1", "2|内装|2|1|1", "2|床|3|1|1", "1||4|1|", "1||4|2|", "4|床　合計|4|3|",
                      "4|内装　合計|3|2|", "2|塗装|2|2|1", "1||3|1|", "1||3|2|", "4|塗装　合計|3|3|", "4|改修工事　合計|2|3|",
                      "5|税抜合計金額|1|2|", "6|消費税|1|3|", "7|税込合計金額|1|4|"},
                     Rows("SELECT Category, Meisho, LayNo, NoInLay, CAST(MitNum AS int) FROM t_MitMeisai WHERE MitID = 1 ORDER BY No"))
        Assert.Empty(Rows("SELECT ID FROM t_MitMeisai WHERE MeishoFont = '' OR TekiyoFont = ''"))
        Assert.Empty(Rows("SELECT ID FROM tblMeisaiTmp"))
    End Sub

End Class
