Imports Xunit

' Sheet = 建設機械 / ISO / 工事経歴書
Public Class KikaiIsoKojiTests

    <Fact>
    Public Sub MachinesOfAomori()
        Const S As String = "建設機械の保有状況表"
        Dim w As New Workbench("建設機械", "青森県", S)
        ' Item keys give the machine index and a column: here machine 0 fills row 6 (c1 in B, c8
        ' in C) and machine 1 fills row 8, two rows per machine.
        w.Items("k0c1", "油圧ショベル", "k0c8", "CAT", "k1c1", "ブルドーザ")
        w.Run(AddressOf ObdeTia.ModKikai.FenvovexKikaiExOutMain)
        Assert.Equal("油圧ショベル", w.Cell(S, "B6"))
        Assert.Equal("CAT", w.Cell(S, "C6"))
        Assert.Equal("ブルドーザ", w.Cell(S, "B8"))
    End Sub

    ' Sixteen machines take two pages; the sixteenth heads the copied sheet.
    <Fact>
    Public Sub MachinesOfTohokuBureauBeyondFifteen()
        Dim w As New Workbench("建設機械", "東北地方整備局", "別表2")
        Dim items As New List(Of String)
        ' Sixteen machines, i from 0 to 15; the asserts place the fifteenth at K42 on the first
        ' sheet and the sixteenth at K14 on the copied sheet.
        For i As Integer = 0 To 15
            items.AddRange({"k" & i & "c1", "機械" & (i + 1)})
        Next
        w.Items(items.ToArray())
        w.Run(AddressOf ObdeTia.ModKikai.FenvovexKikaiExOutMain)
        Assert.Equal("機械15", w.Cell("別表2", "K42"))
        Assert.Equal("機械16", w.Cell("別表2 (2)", "K14"))
    End Sub

    <Fact>
    Public Sub IsoOfTohokuBureau()
        Dim w As New Workbench("ISO", "東北地方整備局", "別表2")
        w.Items("Kimatubi", "2023/03/31", "k0c3", "クレーン", "k0c4", "R-1")
        w.Run(AddressOf ObdeTia.ModISO.FenvovexISOExOutMain)
        ' The review date is expected to appear with the era, and the month and day as two digits.
        Assert.Equal("審査基準日　：　令和05年03月31日", w.Cell("別表2", "D5"))
        Assert.Equal("クレーン", w.Cell("別表2", "W67"))
        Assert.Equal("R-1", w.Cell("別表2", "BS67"))
    End Sub

    ' Works flagged -1 in c4 take their row (12 + item); others leave theirs blank.
    Private Shared Sub Works(w As Workbench)
        ' In these works, r2c5 contains <br>, which the asserts expect as a line feed in the cell.
        w.Items("KojiShurui", "土木一式", "tax", "nuki", "r0c4", "-1", "r0c5", "駅前改修", "r1c4", "0", "r1c5", "載せない",
                "r2c4", "-1", "r2c5", "橋梁<br>補修")
    End Sub

    <Fact>
    Public Sub WorkHistory()
        Const S As String = "様式第２号"
        Dim w As New Workbench("工事経歴書", "国交省", S)
        Works(w)
        w.Run(AddressOf ObdeTia.ModKojiKeireki.工事経歴書ExOutMain)
        Assert.Equal("土木一式", w.Cell(S, "C4"))
        Assert.Equal("駅前改修", w.Cell(S, "A12"))
        ' A work whose c4 is 0 leaves row 13 blank; the next work is not moved up.
        Assert.Equal("", w.Cell(S, "A13"))
        Assert.Equal("橋梁" & vbLf & "補修", w.Cell(S, "A14"))
        ' Output is expected to add at least one shape whose name starts with KCSHAPE.
        Assert.Contains(w.ShapeNames(S), Function(n) n.StartsWith("KCSHAPE"))
    End Sub

    <Fact>
    Public Sub WorkHistoryOfKyotoStopsAfterItsOwnRoutine()
        Const S As String = "様式第2号"
        Dim w As New Workbench("工事経歴書", "京都府", S)
        Works(w)
        w.Run(AddressOf ObdeTia.ModKojiKeireki.工事経歴書ExOutMain)
        ' For this prefecture no messages are expected, and A5 holds the label asserted below.
        Assert.Empty(w.Messages)
        Assert.Equal("駅前改修", w.Cell(S, "A12"))
        Assert.Equal("（建設工事の種類）", w.Cell(S, "A5"))
    End Sub

End Class
