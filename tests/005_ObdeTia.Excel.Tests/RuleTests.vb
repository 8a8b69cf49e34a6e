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
    End Sub

    <Fact>
    Public Sub IsYukoDateRejectsOnlyAnUnfilledMonth()
        Assert.False(ObdeTia.ModExcel.isYukoDate("令和5年_月"))
        Assert.True(ObdeTia.ModExcel.isYukoDate("令和5年4月"))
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
