Imports Xunit

' Sheet = その他: the other review items (insurance, years in business ...).
Public Class EtcTests

    <Fact>
    Public Sub AomoriFillsTheOtherItemsSheet()
        Dim w As New Workbench("その他", "青森県", "その他の審査項目")
        w.Items("koyoHoken", "有り", "kenkoHoken", "2", "koseNenkin", "適用除外")
        w.Run(AddressOf ObdeTia.ModEtc.FenvovexEtcExOutMain)
        Assert.Equal("1", w.Cell("その他の審査項目", "CJ12"))
        Assert.Equal("2", w.Cell("その他の審査項目", "CJ15"))
        Assert.Equal("3", w.Cell("その他の審査項目", "CJ18"))
    End Sub

End Class
