Imports Xunit

' Sheet = 種類別完工高: completed work by kind, four kinds a sheet.
Public Class KankoTests

    <Fact>
    Public Sub FiveKindsFillTwoSheets()
        Const S As String = "工事種類別（元請）完成工事高"
        Dim w As New Workbench("種類別完工高", "国交省", S)
        w.Items("k0c0", "土木", "k0c1", "010", "k0c2", "12,345", "k1c0", "建築", "k2c0", "大工",
                "k3c0", "左官", "k4c0", "とび土工", "k4c1", "050", "k4c2", "678", "k5c0", "合計", "k5c2", "13,023")
        w.Run(AddressOf ObdeTia.ModKanko.FenvovexKankoExOutMain)
        Assert.Equal("土木　工事", w.Cell(S, "B37"))
        ' The fifth kind goes to the first slot of the copy Excel names "... (2)".
        Assert.Equal("とび・土工・ｺﾝｸﾘｰﾄ工事", w.Cell(S & " (2)", "B37"))
        Assert.Equal("5", w.Cell(S & " (2)", "O30"))
    End Sub

    ' In simple mode the code comes from the mapped kind's name, one digit a cell in K, O and S.
    <Fact>
    Public Sub SimpleModeCodesTheMappedKinds()
        Const S As String = "工事種類別（元請）完成工事高"
        Dim w As New Workbench("種類別完工高", "国交省", S)
        ObdeTia.ModMain.bgKani = True
        w.Items("k0c2", "（鋼橋上）", "k1c2", "タイル", "k2c2", "合計")
        w.Run(AddressOf ObdeTia.ModKanko.FenvovexKankoExOutMain)
        Assert.Equal("111", w.Cell(S, "K30") & w.Cell(S, "O30") & w.Cell(S, "S30"))
        Assert.Equal("100", w.Cell(S, "K40") & w.Cell(S, "O40") & w.Cell(S, "S40"))
    End Sub

End Class
