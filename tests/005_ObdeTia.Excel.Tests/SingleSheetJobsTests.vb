Imports Xunit

' The single-sheet jobs of 実行 (Sheet = CPDEngMeibo ... 委任状): each fills a template the test makes
' from tempSjis.txt and the ini's values, through the routine 実行 dispatches to.
Public Class SingleSheetJobsTests

    ' "r0c0","v0" ... "r{n-1}c0","v{n-1}" followed by the given pairs.
    Private Shared Function Rows(szPrefix As String, iCount As Integer, ParamArray pairs() As String) As String()
        Dim list As New List(Of String)
        For i As Integer = 0 To iCount - 1
            ' The "r" rosters take the name from column 0 and the "k" rosters from column 1, so
            ' Rows("k", 2) yields "k0c1","名0","k1c1","名1".
            list.Add(szPrefix & i & "c" & If(szPrefix = "r", "0", "1"))
            list.Add("名" & i)
        Next
        ' The pairs come after the generated rows, so a test can add more columns of a row, such
        ' as "k0c0".
        list.AddRange(pairs)
        Return list.ToArray()
    End Function

    <Fact>
    Public Sub CpdEngMeiboFillsTwentyRowsASheetAndTotalsTheLast()
        Dim w As New Workbench("CPDEngMeibo", "", "Sheet1")
        ' With 21 rows, 名20 is the first row of the second sheet, which puts twenty rows on each
        ' sheet.
        w.Items(Rows("r", 21, "date", "2024/05/01", "r0c1", "土木部", "r0c3", "山田太郎", "r20c3", "鈴木一郎",
                     "Gokei1", "21", "Gokei2", "3", "Gokei3", "1"))
        w.Run(AddressOf ObdeTia.ModCpdEngMeibo.FenvovexCpdEngMeiboExOutMain)
        ' The ISO date "2024/05/01" is written in the Japanese era as 令和6年5月1日.
        Assert.Equal("令和6年5月1日", w.Cell("Sheet1", "E3"))
        Assert.Equal("名0", w.Cell("Sheet1", "B8"))
        Assert.Equal("土木部", w.Cell("Sheet1", "C8"))
        Assert.Equal("山田太郎", w.Cell("Sheet1", "E8"))
        Assert.Equal("名20", w.Cell("Sheet1 (2)", "B8"))
        Assert.Equal("鈴木一郎", w.Cell("Sheet1 (2)", "E8"))
        ' The totals stand only on the last sheet: E28 of the first copy stays empty, while the
        ' second holds Gokei1.
        Assert.Equal("", w.Cell("Sheet1", "E28"))
        Assert.Equal("21", w.Cell("Sheet1 (2)", "E28"))
        Assert.Equal("1", w.Cell("Sheet1 (2)", "E30"))
    End Sub

    <Fact>
    Public Sub GinouMeiboFillsRowsAndPersonTotals()
        Dim w As New Workbench("GinouMeibo", "神奈川県", "Sheet1")
        w.Items("date", "2024/05/01", "r0c0", "1", "r0c1", "とび", "r0c2", "1級", "r0c3", "山田太郎", "r0c4", "有", "r0c5", "無",
                "Gokei1", "5", "Gokei2", "2", "Gokei3", "1")
        w.Run(AddressOf ObdeTia.ModGinouMeibo.FenvovexGinouMeiboExOutMain)
        Assert.Equal("令和6年5月1日", w.Cell("Sheet1", "G3"))
        Assert.Equal("とび", w.Cell("Sheet1", "C8"))
        Assert.Equal("山田太郎", w.Cell("Sheet1", "E8"))
        Assert.Equal("無", w.Cell("Sheet1", "G8"))
        ' Each total gets the suffix "（人）", so Gokei1 "5" becomes "5（人）".
        Assert.Equal("5（人）", w.Cell("Sheet1", "C26"))
        Assert.Equal("1（人）", w.Cell("Sheet1", "G26"))
    End Sub

    ' The Todo picks the sheet and whether the quantity column is filled; the authority not
    ' chosen is struck out with two lines.
    <Fact>
    Public Sub KeizokuKoyoFollowsTheTodo()
        Dim w As New Workbench("継続雇用", "東京都", "様式３（継続雇用）")
        w.Items("date", "令和6年5月1日", "sinKubun", "地方整備局長", "sinSei", "関東", "sinCorp", "テスト建設",
                "r0c1", "新規", "r0c2", "令和6年4月", "r0c3", "2")
        w.Run(AddressOf ObdeTia.ModKeizokuKoyo.FenvovexKeizokuKoyoExOutMain)
        Assert.Equal("令和6年5月1日", w.Cell("様式３（継続雇用）", "AS11"))
        Assert.Equal("関東", w.Cell("様式３（継続雇用）", "E11"))
        Assert.Equal("テスト建設", w.Cell("様式３（継続雇用）", "AR14"))
        Assert.Equal("新規", w.Cell("様式３（継続雇用）", "E19"))
        Assert.Equal("令和6年4月", w.Cell("様式３（継続雇用）", "L19"))
        ' For 東京都 the quantity r0c3 is not written; 富山県 below writes it at AM19.
        Assert.Equal("", w.Cell("様式３（継続雇用）", "AM19"))
        ' Four named shapes stay on the sheet; they are the lines that strike out the authority
        ' not chosen.
        Assert.Equal({"KCSHAPE1", "KCSHAPE2", "KCSHAPE3", "KCSHAPE4"}, w.ShapeNames("様式３（継続雇用）"))

        w = New Workbench("継続雇用", "富山県", "様式第3号（継続雇用）")
        w.Items("r0c1", "新規", "r0c3", "2")
        w.Run(AddressOf ObdeTia.ModKeizokuKoyo.FenvovexKeizokuKoyoExOutMain)
        Assert.Equal("新規", w.Cell("様式第3号（継続雇用）", "E19"))
        Assert.Equal("2", w.Cell("様式第3号（継続雇用）", "AM19"))

        ' A later run in the same session for another prefecture takes the default sheet again.
        w = New Workbench("継続雇用", "東京都", "様式３（継続雇用）")
        w.Items("r0c1", "新規")
        w.Run(AddressOf ObdeTia.ModKeizokuKoyo.FenvovexKeizokuKoyoExOutMain)
        Assert.Equal("新規", w.Cell("様式３（継続雇用）", "E19"))
    End Sub

    <Fact>
    Public Sub TokyoBetutojiWritesTheTradeName()
        Dim w As New Workbench("東京都別とじ用表紙", "東京都", "都知事")
        ' The trade name comes from the global szgCorp, not from tempSjis.txt, so no Items call is
        ' needed.
        ObdeTia.ModMain.szgCorp = "株式会社テスト建設"
        w.Run(AddressOf ObdeTia.ModTokyoBetutoji.TokyoBetutojiExOutMain)
        Assert.Equal("株式会社テスト建設", w.Cell("都知事", "C6"))
    End Sub

    ' The message box is answered Cancel: the old workbook stays. A missing template writes nothing.
    <Fact>
    Public Sub TokyoBetutojiKeepsAnExistingWorkbookOnCancelAndNeedsItsTemplate()
        Dim w As New Workbench("東京都別とじ用表紙", "東京都", "都知事")
        ' The existing destination file makes the routine ask before it overwrites.
        IO.File.WriteAllText(ObdeTia.ModMain.szgDstFullPath, "old")
        w.Run(AddressOf ObdeTia.ModTokyoBetutoji.TokyoBetutojiExOutMain)
        Assert.Equal({"すでにファイルがあります。上書きしていいですか？"}, w.Messages)
        Assert.Equal("old", IO.File.ReadAllText(ObdeTia.ModMain.szgDstFullPath))

        w = New Workbench("東京都別とじ用表紙", "東京都")
        ' Run saves the template before it calls the job, so the template has to be deleted inside
        ' the job for the routine to find no source file.
        w.Run(Sub()
                  IO.File.Delete(ObdeTia.ModMain.szgSrcFullPath)
                  ObdeTia.ModTokyoBetutoji.TokyoBetutojiExOutMain()
              End Sub)
        Assert.Equal({"元になるエクセルファイルがありませんでした"}, w.Messages)
        Assert.False(IO.File.Exists(ObdeTia.ModMain.szgDstFullPath))
    End Sub

    <Fact>
    Public Sub SaitamaGiryakuFillsNineWorksASheet()
        Dim w As New Workbench("埼玉県技術職員略歴書", "埼玉県", "Sheet1")
        Dim items As New List(Of String) From {"name", "山田太郎", "birthday", "1980/04/05", "hiduke", "2024/05/01",
            "k0c0", "令和", "k0c1", "5", "k0c2", "4", "k0c3", "1", "k0c8", "県道工事", "k0c10", "1200", "k9c8", "橋梁工事"}
        ' Gives each of the ten works k0 to k9 a c1 value; k0c1 is written twice with the same
        ' "5", and k9 is the work that goes to the second sheet.
        For i As Integer = 0 To 9
            items.AddRange({"k" & i & "c1", "5"})
        Next
        w.Items(items.ToArray())
        w.Run(AddressOf ObdeTia.ModSaitamaGiryaku.SaitamaGiryakuExOutMain)
        Assert.Equal("山田太郎", w.Cell("Sheet1", "AH25"))
        ' A birthday of 1980 is written as the era 昭和 plus its year 55, with two full-width spaces
        ' between them.
        Assert.Equal("昭和　　55", w.Cell("Sheet1", "DH26"))
        Assert.Equal("04", w.Cell("Sheet1", "EE26"))
        Assert.Equal("06", w.Cell("Sheet1", "AF117"))
        Assert.Equal("令和 5 年 4 月 1 日", w.Cell("Sheet1", "V46"))
        Assert.Equal("県道工事", w.Cell("Sheet1", "AX46"))
        Assert.Equal("1200", w.Cell("Sheet1", "CX46"))
        Assert.Equal("橋梁工事", w.Cell("Sheet1 (2)", "AX46"))
    End Sub

    <Fact>
    Public Sub YamanashiHokenKakuninWritesTheFirmFromTheIni()
        Dim w As New Workbench("山梨県健康保険厚生年金保険適用確認願", "山梨県", "Sheet1")
        ObdeTia.ModMain.szgAdr = "甲府市1-1"
        ObdeTia.ModMain.szgCorp = "テスト建設"
        ObdeTia.ModMain.szgDaiName = "山田太郎"
        w.Run(AddressOf ObdeTia.ModYamanashiHokenKakunin.YamanashiHokenKakuninExOutMain)
        Assert.StartsWith("令和 ", w.Cell("Sheet1", "C8"))
        Assert.Equal("甲府市1-1", w.Cell("Sheet1", "E13"))
        Assert.Equal("テスト建設", w.Cell("Sheet1", "E14"))
        Assert.Equal("山田太郎", w.Cell("Sheet1", "E15"))
    End Sub

    ' Thirty staff a sheet, counted by the k keys the sheet is filled from.
    <Fact>
    Public Sub HyogoEngMeiboFuhyoNumbersItsPages()
        Const SHEET As String = "技術職員名簿付表（様式第２号）"
        Dim w As New Workbench("兵庫県技術職員名簿付表", "兵庫県", SHEET)
        ' Each person takes two rows, F13 then F15, and k30 is the first person on the second
        ' sheet.
        w.Items(Rows("k", 31, "sinsei", "令和6年5月1日", "k0c0", "123", "k0c6", "R6. 3.31", "k30c0", "456"))
        w.Run(AddressOf ObdeTia.ModEngMeiboFuhyo.FenvovexEngMeiboFuhyoExOutMain)
        Assert.Equal("令和6年5月1日", w.Cell(SHEET, "W5"))
        Assert.Equal("123", w.Cell(SHEET, "C13"))
        Assert.Equal("名0", w.Cell(SHEET, "F13"))
        ' "R6. 3.31" loses its inner space and gains "まで ", trailing space included.
        Assert.Equal("R6.3.31まで ", w.Cell(SHEET, "W13"))
        Assert.Equal("名1", w.Cell(SHEET, "F15"))
        ' The page number is zero-padded to three digits and spread one digit a cell over M5, O5
        ' and Q5.
        Assert.Equal("001", w.Cell(SHEET, "M5") & w.Cell(SHEET, "O5") & w.Cell(SHEET, "Q5"))
        Assert.Equal("002", w.Cell(SHEET & " (2)", "M5") & w.Cell(SHEET & " (2)", "O5") & w.Cell(SHEET & " (2)", "Q5"))
        Assert.Equal("456", w.Cell(SHEET & " (2)", "C13"))
    End Sub

    <Fact>
    Public Sub KinkiEngMeibo200SpreadsDigitsOverCells()
        Const SHEET As String = "技術職員データ(200名以上) "
        Dim w As New Workbench("近畿技術職員名簿200", "近畿地方", SHEET)
        ObdeTia.ModMain.szgCorp = "テスト建設"
        w.Items(Rows("k", 61, "kimatubi", "2024/03/31", "k0c5", "12", "k0c6", "345", "k0c7", "甲乙", "k60c3", "最後"))
        w.Run(AddressOf ObdeTia.ModKinkiEngMeibo200ExOut.KinkiEngMeibo200ExOutMain)
        Assert.Equal("テスト建設", w.Cell(SHEET, "V3"))
        ' The closing date is written with two-digit era year, month and day: 2024/03/31 becomes
        ' 令和06年03月31日.
        Assert.Equal("審査基準日　令和06年03月31日", w.Cell(SHEET, "U4"))
        Assert.Equal("名0", w.Cell(SHEET, "C9"))
        ' k0c5 "12" and k0c6 "345" run together over G9 to K9, one digit a cell.
        Assert.Equal("12345", w.Cell(SHEET, "G9") & w.Cell(SHEET, "H9") & w.Cell(SHEET, "I9") & w.Cell(SHEET, "J9") & w.Cell(SHEET, "K9"))
        ' Only the first character of k0c7 "甲乙" is checked, at L9.
        Assert.Equal("甲", w.Cell(SHEET, "L9"))
        ' Row k60 lands on the third copy, at E9.
        Assert.Equal("最後", w.Cell(SHEET & " (3)", "E9"))
    End Sub

    <Fact>
    Public Sub Kinki1kyuKanriJyukoFillsTheRoster()
        Dim w As New Workbench("近畿１級監理受講者名簿", "近畿地方", "1級監理受講者")
        ObdeTia.ModMain.szgCorp = "テスト建設"
        w.Items(Rows("k", 2, "kimatubi", "2024/03/31", "k0c3", "A1", "k0c5", "98", "k1c13", "R6.5.1"))
        w.Run(AddressOf ObdeTia.ModKinki1kyuKanriJyuko.Kinki1kyuKanriJyukoExOutMain)
        Assert.Equal("テスト建設", w.Cell("1級監理受講者", "T3"))
        Assert.Equal("令和06年03月31日", w.Cell("1級監理受講者", "T4"))
        Assert.Equal("名0", w.Cell("1級監理受講者", "C9"))
        Assert.Equal("A1", w.Cell("1級監理受講者", "E9"))
        ' k0c5 "98" is split over G9 and H9, one digit a cell.
        Assert.Equal("98", w.Cell("1級監理受講者", "G9") & w.Cell("1級監理受講者", "H9"))
        ' The second person's c13 goes one row below the first person's, to row 10.
        Assert.Equal("R6.5.1", w.Cell("1級監理受講者", "U10"))
    End Sub

    <Fact>
    Public Sub KinkiKeirisiMeiboFillsFifteenRowsASheet()
        Dim w As New Workbench("近畿建設業経理士等名簿", "近畿地方", "経理士等名簿")
        w.Items(Rows("k", 16, "k0c0", "1", "k0c2", "1級", "k15c0", "16"))
        w.Run(AddressOf ObdeTia.ModKinkiKeirisiMeibo.KinkiKeirisiMeiboExOutMain)
        Assert.Equal("1", w.Cell("経理士等名簿", "B7"))
        Assert.Equal("名0", w.Cell("経理士等名簿", "C7"))
        Assert.Equal("1級", w.Cell("経理士等名簿", "D7"))
        ' Fifteen rows fill a sheet, 名0 at row 7 to 名14 at row 21, so k15 opens the copy.
        Assert.Equal("名14", w.Cell("経理士等名簿", "C21"))
        Assert.Equal("16", w.Cell("経理士等名簿 (2)", "B7"))
    End Sub

    ' The agent's values come from the ini; a date still holding "_月" is left out.
    <Fact>
    Public Sub IninjyoWritesTheIniAndOnlyAWholeDate()
        For Each szDate In {"令和6年5月1日", "令和6年_月_日"}
            Dim w As New Workbench("委任状", "", "Sheet1")
            ' The template's A35 holds the blank date form, and it must survive when the ini's
            ' date is incomplete.
            w.Sheet("Sheet1").CreateRow(34).CreateCell(0).SetCellValue("令和　年　月　日")
            ' The ini is written into the product's temp folder in Shift_JIS, as the host writes
            ' it.
            IO.File.WriteAllText(w.Temp & "FenvovexExOut2007.ini",
                "[Env]" & vbCrLf & "Jimusho=テスト事務所" & vbCrLf & "Name=行政太郎" & vbCrLf & "Date=" & szDate & vbCrLf &
                "IninName=テスト建設" & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
            w.Run(AddressOf ObdeTia.ModIninjyo.IninjyoExOutMain)
            Assert.Equal("テスト事務所", w.Cell("Sheet1", "B6"))
            Assert.Equal("行政太郎", w.Cell("Sheet1", "C14"))
            Assert.Equal("テスト建設", w.Cell("Sheet1", "B41"))
            ' A date with "_月" leaves A35 as the template had it; a whole date replaces it.
            Assert.Equal(If(szDate.Contains("_月"), "令和　年　月　日", szDate), w.Cell("Sheet1", "A35"))
        Next
    End Sub

End Class
