Imports System.Reflection
Imports Xunit

' The rules the workbook jobs rest on: column letters, date check, sheet count, 実行's dispatch.
Public Class RuleTests

    <Fact>
    Public Sub GetSzColShiftsOneAndTwoLetterColumns()
        Assert.Equal("B", ObdeTia.ModExcel.GetSzCol("B", 0))
        Assert.Equal("AB", ObdeTia.ModExcel.GetSzCol("Y", 3))
        Assert.Equal("BA", ObdeTia.ModExcel.GetSzCol("Z", 27))
        Assert.Equal("BA", ObdeTia.ModExcel.GetSzCol("AZ", 1))
        Assert.Equal("FC", ObdeTia.ModExcel.GetSzCol("AU", 112))
    End Sub

    <Fact>
    Public Sub IsYukoDateRejectsOnlyAnUnfilledMonth()
        Assert.False(ObdeTia.ModExcel.isYukoDate("令和5年_月"))
        Assert.True(ObdeTia.ModExcel.isYukoDate("令和5年4月"))
        Assert.True(ObdeTia.ModExcel.isYukoDate(""))
    End Sub

    <Fact>
    Public Sub ThirtyPeopleNeedNoCopyOfTheRoster()
        Const S As String = "技術職員名簿"
        Dim w As New Workbench("職員名簿", "青森県", S)
        Dim items As New List(Of String)
        For i As Integer = 0 To 29
            items.AddRange({"r" & i & "c1", "技術 " & (i + 1)})
        Next
        ' r31 stands after a gap: the count stops at the first missing r{n}c1.
        items.AddRange({"r31c1", "数えない"})
        w.Items(items.ToArray())
        w.Run(AddressOf ObdeTia.ModEngMeiboH28.FenvovexEngMeiboExOutMainH28)
        Assert.Equal("技術 30", w.Cell(S, "N74"))
        Assert.Equal(1, w.Result().NumberOfSheets)
    End Sub

    ' 実行 as the form runs it, with the globals the ini set
    Private Shared Sub Execute()
        Dim f As New ObdeTia.frmMain()
        f.GetType().GetMethod("btnExe_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub ExecuteChoosesTheRosterByTodoUnlessTheBureauIsSet()
        ' 京都府 takes the H28 roster, on its own sheet
        Dim w As New Workbench("職員名簿", "京都府", "（別紙二）技術職員名簿 （R2.10.1～）")
        w.Items("r0c1", "技術 1")
        w.Run(AddressOf Execute)
        Assert.Equal("技術 1", w.Cell("（別紙二）技術職員名簿 （R2.10.1～）", "N16"))
        ' iSeibikyoku = 1 takes the older routine whatever the Todo, with the older sheet
        w = New Workbench("職員名簿", "京都府", "（別紙二）技術職員名簿")
        ObdeTia.ModMain.igSeibikyoku = 1
        w.Items("r0c1", "技術 1")
        w.Run(AddressOf Execute)
        Assert.Equal("技術 1", w.Cell("（別紙二）技術職員名簿", "N16"))
    End Sub

End Class
