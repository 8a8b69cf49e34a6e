Imports Xunit

' Sheet = 職員名簿 / 職員名簿新規 / 職員名簿変更: the staff rosters, thirty people a sheet.
Public Class EngMeiboTests

    ' n people, r{i}c1 their names, r{i}c4 the era of their birth date
    Private Shared Function People(n As Integer) As String()
        Dim items As New List(Of String)
        For i As Integer = 0 To n - 1
            items.AddRange({"r" & i & "c1", "技術 " & (i + 1), "r" & i & "c4", "昭和"})
        Next
        Return items.ToArray()
    End Function

    <Fact>
    Public Sub H28RosterOfAomoriCopiesASheetPerThirty()
        Const S As String = "技術職員名簿"
        Dim w As New Workbench("職員名簿", "青森県", S)
        ' r60 stands after a gap: the count stops at the first missing r{n}c1, so no third sheet.
        w.Items(People(31).Concat({"r60c1", "数えない"}).ToArray())
        w.Run(AddressOf ObdeTia.ModEngMeiboH28.FenvovexEngMeiboExOutMainH28)
        Assert.Equal(2, w.Result().NumberOfSheets)
        Assert.Equal("技術 1", w.Cell(S, "N16"))
        Assert.Equal("昭和", w.Cell(S, "R16"))
        Assert.Equal("技術 30", w.Cell(S, "N74"))
        Assert.Equal("技術 31", w.Cell(S & " (2)", "N16"))
        Assert.Equal("2", w.Cell(S & " (2)", "DN8"))
    End Sub

    ' CPD roster: a row with an empty facility name still takes its place, so row 20 opens sheet 2.
    <Fact>
    Public Sub CpdRosterCountsRowsWithAnEmptyName()
        Dim w As New Workbench("CPDEngMeibo", "", "Sheet1")
        Dim items As New List(Of String) From {"date", "2024/05/01"}
        For i As Integer = 0 To 20
            items.AddRange({"r" & i & "c0", If(i = 3, "", "施設" & i)})
        Next
        w.Items(items.ToArray())
        w.Run(AddressOf ObdeTia.ModCpdEngMeibo.FenvovexCpdEngMeiboExOutMain)
        Assert.Equal("施設20", w.Cell("Sheet1 (2)", "B8"))
    End Sub

    <Fact>
    Public Sub H27RosterOfHokkaido()
        Const S As String = "技術職員名簿"
        Dim w As New Workbench("職員名簿", "北海道", S)
        w.Items(People(2))
        w.Run(AddressOf ObdeTia.ModEngMeibo.FenvovexEngMeiboExOutMain)
        Assert.Equal("技術 2", w.Cell(S, "N18"))
        Assert.Equal("昭和", w.Cell(S, "R18"))
    End Sub

    ' 石川県 has no sheet name of its own: it uses 技術職員名簿 even after an export for 兵庫県.
    <Fact>
    Public Sub H27RosterOfIshikawaAfterHyogo()
        Dim w As New Workbench("職員名簿", "兵庫県", "技術職員名簿（別紙２）")
        w.Items(People(1))
        w.Run(AddressOf ObdeTia.ModEngMeibo.FenvovexEngMeiboExOutMain)
        w = New Workbench("職員名簿", "石川県", "技術職員名簿")
        w.Items(People(1))
        w.Run(AddressOf ObdeTia.ModEngMeibo.FenvovexEngMeiboExOutMain)
        Assert.Equal("技術 1", w.Cell("技術職員名簿", "N16"))
    End Sub

    <Fact>
    Public Sub NewRosterListsOnlyTheMarkedRows()
        Dim w As New Workbench("職員名簿新規", "国交省", "Sheet1")
        w.Items("sinCorp", "青森建設株式会社", "r0c1", "", "r0c5", "飛ばす", "r1c1", "○", "r1c4", "A12", "r1c5", "土木概論")
        w.Run(AddressOf ObdeTia.ModEngMeiboNew.FenvovexEngMeiboExOutMainNew)
        Assert.Equal("青森建設株式会社", w.Cell("Sheet1", "AY4"))
        Assert.Equal("2", w.Cell("Sheet1", "F11"))
        Assert.Equal("土木概論", w.Cell("Sheet1", "V11"))
    End Sub

    <Fact>
    Public Sub ChangeRosterWritesTheKindOfEachEntry()
        Dim w As New Workbench("職員名簿変更", "国交省", "Sheet1")
        w.Items("sinCorp", "青森建設株式会社", "r0c15", "変更", "r0c2", "7", "r1c15", "なし", "r2c15", "追加")
        w.Run(AddressOf ObdeTia.ModEngMeiboChg.FenvovexEngMeiboExOutMainChg)
        Assert.Equal("青森建設株式会社", w.Cell("Sheet1", "BC4"))
        Assert.Equal("変更", w.Cell("Sheet1", "J11"))
        Assert.Equal("7", w.Cell("Sheet1", "P11"))
        Assert.Equal("追加", w.Cell("Sheet1", "J13"))
        Assert.Equal("3", w.Cell("Sheet1", "F13"))
    End Sub

End Class
