''' <summary>
''' Fills the "経審申請書★" sheet of an already open Excel workbook from key/value data in tempSjis.txt,
''' which sits in the temp folder. The public entry method reads each item with getItemData and
''' writes it into cells one character per cell (through the SetStrCol family) or as whole strings.
''' It marks unchosen options by drawing double strike lines with Add二重線 and drawLineExe. The global
''' szgTodo switches cell positions, shapes and row offsets per prefecture, and bgKani switches item
''' keys and skips the second rating row. Line shapes are numbered through the shared counter
''' igKousinShpNum and are drawn only when bgPrintImage is set.
''' </summary>
Module ModKiboR0105Miyagi
    ''' <summary>
    ''' objExcel must expose Sheets and Visible, since the sheet is taken by name and shown at the
    ''' end. bVisible only controls whether the sheet is activated and Excel made visible after a
    ''' successful fill. The order of the steps inside the With block matters in one place: ksub is
    ''' set once for the financial rows and then reused, and possibly overwritten, for the
    ''' notification section further down.
    ''' </summary>
    Public Sub FenvovexKeieiKiboR0105MiyagiExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFname As String
        Dim szFnameSjis As String
        Dim shtFenvovex As Object
        Dim szItemdata As String
        Dim k As Integer
        Dim i As Integer
        Dim j As Integer
        Dim szItemName As String

        ' The source path is the temp folder plus a backslash plus tempSjis.txt. If that file does
        ' not exist, a message is shown and nothing on the sheet is touched.
        szFname = GetTmpFolder()
        AppendBackslash(szFname)
        szFnameSjis = szFname & "tempSjis.txt"
        If Not System.IO.File.Exists(szFnameSjis) Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        shtFenvovex = Nothing

        szItemdata = ""
        k = 0
        i = 0
        szItemName = ""

        j = 0
        Dim szSheetname As String
        szSheetname = "経審申請書★"
        Try
            ' Takes the sheet by its fixed name, so a workbook without that sheet lands in the
            ' Catch below. DeleteAddShape runs before any line is drawn.
            shtFenvovex = objExcel.sheets(szSheetname)
            DeleteAddShape(shtFenvovex)
            With shtFenvovex
                Dim culture As New System.Globalization.CultureInfo("ja-JP", True)
                culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

                Dim x As DateTime = Now

                ' For Kanagawa, the template's own strike-line connectors are removed by name
                ' before any new double lines are added.
                Select Case szgTodo
                    Case "神奈川県" : Delete打消線神奈川(shtFenvovex)
                End Select
                '**********（全部局共通）
                '提出日
                szItemdata = getItemData(szFnameSjis, "date")
                ' Miyagi writes the era date into A9. Other prefectures first set B9 to the text
                ' format "@", so that Excel keeps the converted era string as typed instead of
                ' reinterpreting it. A value that IsDate rejects leaves the cell untouched.
                Select Case szgTodo
                    Case "宮城県"
                        If IsDate(szItemdata) Then .Cells(9, "A") = getWareki(szItemdata, 1)
                    Case Else
                        If IsDate(szItemdata) Then
                            .Range("B9").NumberFormatLocal = "@"
                            .Cells(9, "B") = getWareki(szItemdata, 1)
                        End If
                End Select

                '申請区分
                szItemdata = getItemData(szFnameSjis, "sinseiKubun")
                ' Only the first character of sinseiKubun decides which option rows get struck
                ' through. For example, "2" draws four double lines, over BQ6:DT6, BQ7:DT7,
                ' A12:CQ12 and A13:CQ13. An empty value or a first character outside 1 to 5 draws
                ' nothing.
                If szItemdata.Length > 0 Then
                    Select Case szItemdata.Substring(0, 1)
                        Case "1" '　新規の場合
                            Add二重線(shtFenvovex, "BQ6", "DT6")
                            Add二重線(shtFenvovex, "A12", "CQ12")
                        Case "2" '　更新の場合
                            Add二重線(shtFenvovex, "BQ6", "DT6")
                            Add二重線(shtFenvovex, "BQ7", "DT7")
                            Add二重線(shtFenvovex, "A12", "CQ12")
                            Add二重線(shtFenvovex, "A13", "CQ13")
                        Case "3" '　変更の場合
                            Add二重線(shtFenvovex, "BQ5", "DT5")
                            Add二重線(shtFenvovex, "BQ6", "DT6")
                            Add二重線(shtFenvovex, "A11", "CQ10")
                            Add二重線(shtFenvovex, "A12", "CQ12")
                        Case "4" '　異動の場合
                            Add二重線(shtFenvovex, "BQ5", "DT5")
                            Add二重線(shtFenvovex, "A11", "CQ10")
                        Case "5" '　訂正の場合
                            Add二重線(shtFenvovex, "BQ5", "DT5")
                            Add二重線(shtFenvovex, "BQ7", "DT7")
                            Add二重線(shtFenvovex, "A11", "CQ10")
                            Add二重線(shtFenvovex, "A13", "CQ13")
                    End Select
                End If

                '審査権者
                szItemdata = getItemData(szFnameSjis, "sinKubun")
                ' Of the three authority rows 20 to 22 spanning P to AI, the two that do not match
                ' the chosen authority are struck through. An unmatched value strikes none, and
                ' Kagoshima skips this step entirely.
                Select Case szgTodo
                    Case "鹿児島県"            '　鹿児島県はなし
                    Case Else
                        Select Case szItemdata
                            Case "地方整備局長"
                                Add二重線(shtFenvovex, "P21", "AI21")
                                Add二重線(shtFenvovex, "P22", "AI22")
                            Case "北海道開発局長"
                                Add二重線(shtFenvovex, "P20", "AI20")
                                Add二重線(shtFenvovex, "P22", "AI22")
                            Case "知事"
                                Add二重線(shtFenvovex, "P20", "AI20")
                                Add二重線(shtFenvovex, "P21", "AI21")
                        End Select
                End Select

                '申請者
                szItemdata = getItemData(szFnameSjis, "sinSei")
                ' The same suffix string is appended for every prefecture, and only the target
                ' cell changes: A21 for Miyagi, B21 for Aichi, T20 for Shizuoka, and B20 for all
                ' others.
                Select Case szgTodo
                    Case "宮城県"
                        .Cells(21, "A") = szItemdata & "地方整備局長"
                    Case "愛知県"
                        .Cells(21, "B") = szItemdata & "地方整備局長"
                    Case "静岡県"
                        .Cells(20, "T") = szItemdata & "地方整備局長"

                    Case Else
                        .Cells(20, "B") = szItemdata & "地方整備局長"
                End Select

                szItemdata = getItemData(szFnameSjis, "sinTiji")
                ' Shizuoka gets no governor cell at all. Miyagi uses column A and the rest use
                ' column B, row 22 in both cases.
                Select Case szgTodo
                    Case "宮城県"
                        .Cells(22, "A") = szItemdata & "　知事"
                    Case "静岡県"
                    Case Else
                        .Cells(22, "B") = szItemdata & "　知事"
                End Select

                ' Shiga writes no agent address or name. Mie shifts both items one row up and one
                ' column right (DG16 and DG17) compared with the default DF17 and DF18.
                Select Case szgTodo
                    Case "滋賀県"

                    Case "三重県"
                        szItemdata = getItemData(szFnameSjis, "dairiAdr")
                        .Cells(16, "DG") = szItemdata
                        szItemdata = getItemData(szFnameSjis, "dairiName")
                        .Cells(17, "DG") = szItemdata
                        .Cells(17, "DG").HorizontalAlignment = xlLeft

                    Case Else
                        szItemdata = getItemData(szFnameSjis, "dairiAdr")
                        .Cells(17, "DF") = szItemdata
                        szItemdata = getItemData(szFnameSjis, "dairiName")
                        .Cells(18, "DF") = szItemdata
                End Select

                ' Niigata places the applicant address, company and representative at DI16, DI19
                ' and DI21. Miyagi uses DF20 to DF22 and appends a seal mark to the
                ' representative's name. All other prefectures use DG20 to DG22.
                Select Case szgTodo
                    Case "新潟県"
                        szItemdata = getItemData(szFnameSjis, "sinAdr")
                        .Cells(16, "DI") = szItemdata
                        szItemdata = getItemData(szFnameSjis, "sinCorp")
                        .Cells(19, "DI") = szItemdata

                        szItemdata = getItemData(szFnameSjis, "sinDaiName")
                        .Cells(21, "DI") = szItemdata
                        .Cells(21, "DI").HorizontalAlignment = xlLeft

                    Case "宮城県"
                        szItemdata = getItemData(szFnameSjis, "sinAdr")
                        .Cells(20, "DF") = szItemdata
                        szItemdata = getItemData(szFnameSjis, "sinCorp")
                        .Cells(21, "DF") = szItemdata

                        szItemdata = getItemData(szFnameSjis, "sinDaiName")
                        .Cells(22, "DF") = szItemdata & "　　　印"
                        .Cells(22, "DF").HorizontalAlignment = xlLeft
                    Case Else
                        szItemdata = getItemData(szFnameSjis, "sinAdr")
                        .Cells(20, "DG") = szItemdata
                        szItemdata = getItemData(szFnameSjis, "sinCorp")
                        .Cells(21, "DG") = szItemdata

                        szItemdata = getItemData(szFnameSjis, "sinDaiName")
                        .Cells(22, "DG") = szItemdata
                        .Cells(22, "DG").HorizontalAlignment = xlLeft
                End Select
                '経審区分部門
                szItemdata = getItemData(szFnameSjis, "KNOcode0")
                ' Zero-padding to two characters makes a one-digit code fill both digit cells. For
                ' example, "5" is written as "0" in BH32 and "5" in BL32 (SetStrCol with a column
                ' step of 4).
                szItemdata = szItemdata.PadLeft(2, "0")
                SetStrCol(shtFenvovex, szItemdata, "BH", 32, 0, 2, 4)
                szItemdata = getItemData(szFnameSjis, "KNOkubun0")
                ' Only the first two characters are compared. A value starting with "国土" strikes
                ' the governor row 32, one starting with "知事" strikes the minister row 33, and any
                ' other value strikes neither.
                Select Case szgTodo
                    Case "鹿児島県"

                    Case Else
                        Select Case getStrLeft(szItemdata, 2)
                            Case "国土"
                                Add二重線(shtFenvovex, "BQ33", "CF33")
                            Case "知事"
                                Add二重線(shtFenvovex, "BQ32", "CF32")

                        End Select
                End Select

                ' Miyagi writes the governor label at BQ33 and all other prefectures at BR33. The
                ' suffix is written even when the item is empty.
                szItemdata = getItemData(szFnameSjis, "KNOtiji0")
                Select Case szgTodo
                    Case "宮城県"
                        .Cells(33, "BQ") = szItemdata & "知事"
                    Case Else
                        .Cells(33, "BR") = szItemdata & "知事"
                End Select
                ' An exact "般" strikes the special row 32 and an exact "特" strikes the general row
                ' 33, both over CP to CR. Kagoshima skips this step.
                szItemdata = getItemData(szFnameSjis, "KNOtoku0")
                Select Case szgTodo
                    Case "鹿児島県"

                    Case Else

                        Select Case szItemdata
                            Case "般"
                                Add二重線(shtFenvovex, "CP33", "CR33")
                            Case "特"
                                Add二重線(shtFenvovex, "CP32", "CR32")
                            Case Else
                        End Select
                End Select
                '経審部門
                szItemdata = getItemData(szFnameSjis, "KNOsen0")
                ' After zero-padding, the two Substring calls always have at least two characters
                ' to read, and a longer value contributes only its first two. The digits go into
                ' cells for Aichi, into the named text boxes for Niigata, and into the "Rectangle"
                ' shapes for everyone else. A template missing the named shape raises an error and
                ' ends in the Catch.
                szItemdata = szItemdata.PadLeft(2, "0")
                Select Case szgTodo
                    Case "愛知県"
                        .range("CV32") = szItemdata.Substring(0, 1)
                        .range("CZ32") = szItemdata.Substring(1, 1)
                    Case "新潟県"
                        .Shapes("テキスト ボックス 1").TextFrame.Characters.Text = szItemdata.Substring(0, 1)
                        .Shapes("テキスト ボックス 6").TextFrame.Characters.Text = szItemdata.Substring(1, 1)
                    Case Else
                        .Shapes("Rectangle 1").TextFrame.Characters.Text = szItemdata.Substring(0, 1)
                        .Shapes("Rectangle 2").TextFrame.Characters.Text = szItemdata.Substring(1, 1)
                End Select

                szItemdata = getItemData(szFnameSjis, "KNOno0")
                ' Padding on the left with spaces right-aligns the number in the six cells from
                ' DH32. For example, "123" fills the first three cells with blanks and the last
                ' three with 1, 2 and 3.
                szItemdata = szItemdata.PadLeft(6, " ")
                SetStrCol(shtFenvovex, szItemdata, "DH", 32, 0, 6, 4)
                szItemdata = getItemData(szFnameSjis, "KNOdate0")
                ' SetStrColDate writes the era into EK32 and the two-digit year, month and day
                ' into ER, FC and FN of row 32.
                SetStrColDate(shtFenvovex, szItemdata, 32)

                ' The second rating entry on rows 36 and 37 is written only outside bgKani mode.
                ' It mirrors the first entry with these differences: no per-prefecture cell for
                ' the governor label, no Kagoshima exception, and the code and division digits are
                ' skipped when those items are empty.
                If Not bgKani Then
                    szItemdata = getItemData(szFnameSjis, "KNOcode1")
                    If szItemdata.Length > 0 Then
                        szItemdata = szItemdata.PadLeft(2, "0")
                        SetStrCol(shtFenvovex, szItemdata, "BH", 36, 0, 2, 4)
                    End If
                    szItemdata = getItemData(szFnameSjis, "KNOkubun1")
                    Select Case getStrLeft(szItemdata, 2)
                        Case "国土"
                            Add二重線(shtFenvovex, "BQ37", "CF37")
                        Case "知事"
                            Add二重線(shtFenvovex, "BQ36", "CF36")

                    End Select
                    szItemdata = getItemData(szFnameSjis, "KNOtiji1")
                    .Cells(37, "BQ") = szItemdata & "知事"
                    szItemdata = getItemData(szFnameSjis, "KNOtoku1")
                    Select Case szItemdata
                        Case "般"
                            Add二重線(shtFenvovex, "CP37", "CR37")
                        Case "特"
                            Add二重線(shtFenvovex, "CP36", "CR36")
                        Case Else
                    End Select
                    szItemdata = getItemData(szFnameSjis, "KNOsen1")

                    If szItemdata.Length > 0 Then
                        szItemdata = szItemdata.PadLeft(2, "0")
                        Select Case szgTodo
                            Case "愛知県"
                                .range("CV36") = szItemdata.Substring(0, 1)
                                .range("CZ36") = szItemdata.Substring(1, 1)
                            Case "新潟県"
                                .Shapes("テキスト ボックス 7").TextFrame.Characters.Text = szItemdata.Substring(0, 1)
                                .Shapes("テキスト ボックス 8").TextFrame.Characters.Text = szItemdata.Substring(1, 1)
                            Case Else
                                .Shapes("Rectangle 3").TextFrame.Characters.Text = szItemdata.Substring(0, 1)
                                .Shapes("Rectangle 4").TextFrame.Characters.Text = szItemdata.Substring(1, 1)
                        End Select
                    End If
                    szItemdata = getItemData(szFnameSjis, "KNOno1")
                    szItemdata = szItemdata.PadLeft(6, " ")
                    SetStrCol(shtFenvovex, szItemdata, "DH", 36, 0, 6, 4)
                    szItemdata = getItemData(szFnameSjis, "KNOdate1")
                    SetStrColDate(shtFenvovex, szItemdata, 36)


                End If
                '審査基準日
                szItemdata = getItemData(szFnameSjis, "sinDate")

                ' The base-date variant writes the era into AT39 and the year, month and day into
                ' BA, BL and BW of row 39.
                SetStrColDate審査基準日(shtFenvovex, szItemdata, 39)

                '審査基準
                szItemdata = getItemData(szFnameSjis, "sinseiKubun")
                ' Takes the first character of the same sinseiKubun key used for 申請区分. An empty
                ' value leaves the cell blank.
                .Cells(42, "AT") = Left(szItemdata, 1)

                '処理区分
                szItemdata = getItemData(szFnameSjis, "shoriKubun1")
                ' Each classification item fills two cells, four columns apart, starting at AT45
                ' and BD45 respectively. Characters beyond the second are dropped.
                SetStrCol(shtFenvovex, szItemdata, "AT", 45, 0, 2, 4)

                szItemdata = getItemData(szFnameSjis, "shoriKubun2")
                SetStrCol(shtFenvovex, szItemdata, "BD", 45, 0, 2, 4)


                '4 - 5 建設業を営む法人
                szItemdata = getItemData(szFnameSjis, "hojin")
                .Cells(48, "AT") = Left(szItemdata, 1)

                '①資本金額（法人のみ）
                szItemdata = getItemData(szFnameSjis, "sihonkin")
                ' Commas are removed and the value is right-aligned to 10 characters, so the last
                ' digit always lands in the last money cell. For example, "1,000" becomes six
                ' blanks followed by 1, 0, 0, 0.
                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                SetStrColKingaku(shtFenvovex, szItemdata, "BP", 48)

                '②法人番号（法人のみ）
                szItemdata = getItemData(szFnameSjis, "hojinNo")
                ' Thirteen characters fill the cells from DV48, four columns apart. A shorter
                ' value leaves the trailing cells blank.
                SetStrCol(shtFenvovex, szItemdata, "DV", 48, 0, 13, 4)


                '4 - 6	フリガナ
                k = 51
                i = 54
                szItemdata = getItemData(szFnameSjis, "corpKana")
                ' In bgKani mode the kana is reduced by 商号フリガナを法人種別を取って取得 and the company name by
                ' 商号を略称で取得, both before they are split into cells.
                If bgKani Then
                    szItemdata = 商号フリガナを法人種別を取って取得(szItemdata)
                End If
                ' Twenty cells, seven columns apart, are filled on row k. Characters 21 to 40
                ' continue on row i, and anything beyond 40 characters is dropped.
                SetStrCol(shtFenvovex, szItemdata, "AT", k, i, 20, 7)


                '4 - 8	商号及び名称
                k = 57
                i = 60
                szItemdata = getItemData(szFnameSjis, "corpName")
                If bgKani Then
                    szItemdata = 商号を略称で取得(szItemdata)
                End If
                SetStrCol(shtFenvovex, szItemdata, "AT", k, i, 20, 7)


                '4 - 10 代表者フリガナ
                k = 63
                i = 0
                szItemdata = getItemData(szFnameSjis, "daiKana")
                SetStrCol(shtFenvovex, szItemdata, "AT", k, i, 20, 7)

                '4 - 10	代表者の役職及び氏名
                k = 66
                i = 0
                szItemdata = getItemData(szFnameSjis, "daiName")
                ' With i set to 0, only ten cells on row 66 are written. Any character after the
                ' tenth is not shown.
                SetStrCol(shtFenvovex, szItemdata, "AT", k, i, 10, 7)


                '4 - 11-1 市区町村の郵便番号
                k = 69
                i = 0
                szItemdata = getItemData(szFnameSjis, "sikucode")
                ' Five cells, four columns apart, from AT69. A longer code is cut to its first
                ' five characters.
                SetStrCol(shtFenvovex, szItemdata, "AT", k, i, 5, 4)


                '4 - 11	主たる営業所又は常時建設工事を請け負う営業所の所在地
                k = 72
                i = 75
                szItemdata = getItemData(szFnameSjis, "adr")
                SetStrCol(shtFenvovex, szItemdata, "AT", k, i, 20, 7)


                ''４. - 11(1) 郵便番号
                k = 78
                i = 0
                szItemdata = getItemData(szFnameSjis, "yubin")
                SetStrCol(shtFenvovex, szItemdata, "AT", k, i, 3, 4)
                ' Assumes a separator at index 3: "123-4567" puts "123" under AT and "4567" under
                ' BH. A value shorter than 4 characters leaves the BH cells blank.
                If szItemdata.Length >= 4 Then
                    szItemdata = szItemdata.Substring(4)
                Else
                    szItemdata = ""
                End If
                SetStrCol(shtFenvovex, szItemdata, "BH", k, i, 4, 4)

                k = 78
                i = 0
                szItemdata = getItemData(szFnameSjis, "tel")
                ' The phone number goes into thirteen cells from DE78, on the same row as the
                ' postal code.
                SetStrCol(shtFenvovex, szItemdata, "DE", k, i, 13, 4)


                建設業ExOut(shtFenvovex, szFnameSjis, 0, 83)
                建設業ExOut(shtFenvovex, szFnameSjis, 1, 86)

                Dim ksub As Integer
                ksub = 0
                ' ksub shifts every financial row written below. Aomori moves them up one row and
                ' Hiroshima down eleven rows. Hiroshima and Mie also get the global company name
                ' written into a fixed cell.
                Select Case szgTodo
                    Case "青森県"
                        ksub = -1
                    Case "広島県"
                        .cells(102, "DG").Value = szgCorp
                        ksub = 11
                    Case "三重県"
                        .cells(93, "DH").Value = szgCorp
                End Select

                If bgKani Then
                    szItemName = "P3_自己資本額"
                Else
                    szItemName = "jikosihon"
                End If
                ' The item key depends on bgKani ("P3_..." and "P1_..." keys versus the plain
                ' keys). The value is normalised the same way either way: commas removed, then
                ' left-padded to 10 characters.
                szItemdata = getItemData(szFnameSjis, szItemName)

                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                SetStrColKingaku(shtFenvovex, szItemdata, "AT", 98 + ksub)

                '   当期
                szItemdata = getItemData(szFnameSjis, "jikosihonHeikin")
                ' Only the first character of the average item is written, into CV. An empty value
                ' leaves the cell as it was.
                If szItemdata.Length > 0 Then
                    .cells(98 + ksub, "CV").Value = szItemdata.Substring(0, 1)
                End If
                If bgKani Then
                    szItemName = "P1_自己資本当期"
                Else
                    szItemName = "jikosihonKijyun"
                End If
                szItemdata = getItemData(szFnameSjis, szItemName)

                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                ' These period amounts use SetStrCol with an even step of 3 columns, unlike the
                ' grouped spacing of SetStrColKingaku. Ten characters fill row 98+ksub from ER.
                SetStrCol(shtFenvovex, szItemdata, "ER", 98 + ksub, 0, 10, 3)

                '   前期
                If bgKani Then
                    szItemName = "P1_自己資本前期"
                Else
                    szItemName = "jikosihonPre"
                End If
                szItemdata = getItemData(szFnameSjis, szItemName)

                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                SetStrCol(shtFenvovex, szItemdata, "ER", 102 + ksub, 0, 10, 3)

                '利益額
                If bgKani Then
                    szItemName = "P3_利益額"
                Else
                    szItemName = "rieki"
                End If
                szItemdata = getItemData(szFnameSjis, szItemName)

                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                SetStrColKingaku(shtFenvovex, szItemdata, "AT", 108 + ksub)

                '4 - 15 営業利益(千円単位) (1) 当期
                szItemdata = getItemData(szFnameSjis, "eigyoRiekiToki")
                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                SetStrCol(shtFenvovex, szItemdata, "CQ", 115 + ksub, 0, 10, 3)

                '4 - 15 営業利益(千円単位) (2)　前期
                szItemdata = getItemData(szFnameSjis, "eigyoRiekiPre")
                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                SetStrCol(shtFenvovex, szItemdata, "ER", 115 + ksub, 0, 10, 3)

                '4 - 16 減価償却実施額（千円単位）(1) 当期
                szItemdata = getItemData(szFnameSjis, "genkaToki")
                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                SetStrCol(shtFenvovex, szItemdata, "CQ", 119 + ksub, 0, 10, 3)

                szItemdata = getItemData(szFnameSjis, "genkaPre")
                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(10, " ")
                SetStrCol(shtFenvovex, szItemdata, "ER", 119 + ksub, 0, 10, 3)

                szItemdata = getItemData(szFnameSjis, "shokuin")
                szItemdata = szItemdata.Replace(",", "")
                szItemdata = szItemdata.PadLeft(6, " ")
                ' The staff count is right-aligned to 6 characters and then laid out by
                ' SetStrColNinzu, which leaves a wider gap after the third character.
                SetStrColNinzu(shtFenvovex, szItemdata, "AT", 126 + ksub)

                szItemdata = getItemData(szFnameSjis, "bunsekiNo")
                szItemdata = szItemdata.Replace(",", "")
                ' The number is padded with zeros rather than spaces, so "42" prints as 0, 0, 0,
                ' 0, 4, 2 in six cells.
                szItemdata = szItemdata.PadLeft(6, "0")
                SetStrCol(shtFenvovex, szItemdata, "AT", 132 + ksub, 0, 6, 4)

                szItemdata = getItemData(szFnameSjis, "bunsekiName")
                ' Aichi and Niigata write the name at CD133 and Nara at CD132, without merging or
                ' the ksub shift. Other prefectures first merge CF:GA over two rows at 132+ksub
                ' and then write the name into the merged cell.
                Select Case szgTodo
                    Case "愛知県", "新潟県"
                        .cells(133, "CD").Value = szItemdata

                    Case "奈良県"
                        .cells(132, "CD").Value = szItemdata

                    Case Else

                        .range("CF" & 132 + ksub & ":GA" & 133 + ksub).Merge()
                        .cells(132 + ksub, "CF").Value = szItemdata
                End Select

                '7.-11
                j = 151
                '(1) 届出年月日１及び届出番号１
                szItemdata = getItemData(szFnameSjis, "tuchiNo")
                ' For Kyoto, ksub is replaced by -1 for the rest of the method. Every other
                ' prefecture keeps the value chosen above, so Hiroshima's notification rows also
                ' move down 11 and Aomori's move up 1.
                Select Case szgTodo
                    Case "京都府"
                        ksub = -1
                End Select
                If szItemdata.Length > 0 Then
                    .cells(j + ksub, "A").Value = "第　" & szItemdata & "　号"
                End If
                szItemdata = getItemData(szFnameSjis, "tuchiDate")
                If IsDate(szItemdata) Then
                    .cells(j + ksub, "CP").Value = getWareki(szItemdata, 1)
                End If

                '(2) 再申請の事由
                '4 - 26
                szItemdata = getItemData(szFnameSjis, "saisin")
                ' The five rows are merged first so the multi-line text fits in one cell. Each
                ' "<br>" in the stored item becomes a CR/LF line break.
                .range("A" & 153 + ksub & ":CO" & 157 + ksub).Merge()
                .cells(153 + ksub, "A").Value = szItemdata.Replace("<br>", vbCrLf)
                .range("A" & 153 + ksub).HorizontalAlignment = xlCenter

                '4 - 27
                szItemdata = getItemData(szFnameSjis, "saisinRiyu")
                .range("CP" & 153 + ksub & ":GD" & 157 + ksub).Merge()
                .cells(153 + ksub, "CP").Value = szItemdata.Replace("<br>", vbCrLf)
                .range("CP" & 153 + ksub).HorizontalAlignment = xlCenter

                '担当者
                Select Case szgTodo
                    Case "新潟県"
                        szItemdata = getItemData(szFnameSjis, "tantoBusho")
                        .cells(169, "M").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoName")
                        .cells(169, "BW").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoTel")
                        .cells(169, "EN").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoFax")
                        .cells(171, "W").Value = szItemdata
                    Case "愛知県"
                        szItemdata = getItemData(szFnameSjis, "tantoBusho")
                        .cells(170, "L").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoName")
                        .cells(170, "BV").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoTel")
                        .cells(170, "EL").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoFax")
                        .cells(172, "W").Value = szItemdata
                    Case "京都府"
                        '(4) 連絡担当者連絡先
                        szItemdata = getItemData(szFnameSjis, "tantoBusho")
                        ' Kyoto uses the same merged ranges as the default below, but one row
                        ' lower (169 and 171 instead of 168 and 170).
                        .range("O169:BF169").Merge()
                        .cells(169, "O").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoName")
                        .range("CC169:DQ169").Merge()
                        .cells(169, "CC").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoTel")
                        .range("EN169:GC169").Merge()
                        .cells(169, "EN").Value = szItemdata

                        szItemdata = getItemData(szFnameSjis, "tantoFax")
                        .range("Y171:BF171").Merge()
                        .cells(171, "Y").Value = szItemdata
                    Case Else
                        ' Each contact field is merged across its span before writing, so the
                        ' value shows as one block. Niigata and Aichi above write into single
                        ' cells without merging.
                        szItemdata = getItemData(szFnameSjis, "tantoBusho")
                        .range("O168:BF168").Merge()
                        .cells(168, "O").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoName")
                        .range("CC168:DQ168").Merge()
                        .cells(168, "CC").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoTel")
                        .range("EN168:GC168").Merge()
                        .cells(168, "EN").Value = szItemdata
                        szItemdata = getItemData(szFnameSjis, "tantoFax")
                        .range("Y170:BF170").Merge()
                        .cells(170, "Y").Value = szItemdata
                End Select

            End With
            ' This is reached only when everything above ran without an exception.
            If bVisible Then
                shtFenvovex.activate()
                objExcel.visible = True ' エクセルのシートを表示する
            End If

        Catch ex As Exception
            ' Any exception inside the block (a missing sheet or shape, a bad cell reference, an
            ' out-of-range Substring) ends the fill at that point with this one message. Cells
            ' already written stay written and Excel is not made visible.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try

    End Sub


    ''' <summary>
    ''' Deletes the four pre-drawn "Line" shapes with the listed names. The GoTo only jumps to the
    ''' end of the loop body, so each shape is checked against the names once.
    ''' </summary>
    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim shapeName As String
        '千葉県特殊処理
        For Each shape In sheet.Shapes
            shapeName = shape.Name
            Select Case shapeName
                Case "Line 7", "Line 8", "Line 9", "Line 10"
                    shape.Delete() : GoTo NEXT_COMP
            End Select
NEXT_COMP:
        Next

    End Sub

    ''' <summary>
    ''' Deletes the listed "直線コネクタ" connectors by name. Both Case branches do the same thing.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        Dim shapeName As String
        '神奈川県特殊処理
        For Each shape In sheet.Shapes
            shapeName = shape.Name
            Select Case shapeName
                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 10", "直線コネクタ 20", "直線コネクタ 11", "直線コネクタ 21", "直線コネクタ 14"
                    shape.Delete() : GoTo NEXT_COMP
                Case "直線コネクタ 17", "直線コネクタ 16"
                    shape.Delete() : GoTo NEXT_COMP
            End Select
NEXT_COMP:
        Next

    End Sub

    ''' <summary>
    ''' Deletes the five "直線コネクタ" connectors with the listed names and leaves every other shape in
    ''' place.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim shapeName As String
        For Each shape In sheet.Shapes
            shapeName = shape.Name
            Select Case shapeName
                Case "直線コネクタ 5", "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 9"
                    shape.Delete() : GoTo NEXT_COMP
            End Select
NEXT_COMP:
        Next

    End Sub


    ''' <summary>
    ''' Writes up to 29 single-character items on sheet row exRow. The keys are built as "r" + row +
    ''' "c" + k, for example "r1c0" to "r1c28". Item k goes four columns right per step from AT
    ''' (offset k*4, so k=28 is offset 112). Empty items leave their cell unchanged.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, ByVal szFnameSjis As String, row As Integer, exRow As Integer)

        Dim k As Integer
        Dim szItemdata As String
        Dim szItemname As String
        Dim col As String
        Dim szCol As String
        szCol = "AT"
        With sheet
            k = 0
            Do
                ' Trim on an Integer converts it to its text form, so this gives keys such as
                ' "r0c5".
                szItemname = "r" & Trim(row) & "c" & Trim(k)
                szItemdata = getItemData(szFnameSjis, szItemname)
                col = GetSzCol(szCol, k * 4)
                If szItemdata.Length > 0 Then
                    .cells(exRow, col).Value = szItemdata.Substring(0, 1)
                End If
                k = k + 1
            Loop Until k > 28
        End With

    End Sub


    ''' <summary>
    ''' Writes six characters on row iRow. Column offsets from szCol are 0, 4, 8, 13, 17 and 21: the
    ''' step after the third character is 5 instead of 4. Callers pad to six characters, so each
    ''' Substring has a character to read. An empty string writes nothing.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim k, iLen, sub4 As Integer
        Dim moji, retu As String

        iLen = szStr.Length
        If iLen = 0 Then Exit Sub

        With sheet

            sub4 = 0
            For k = 0 To 5
                If szStr.Length >= k Then
                    moji = szStr.Substring(k, 1)
                Else
                    moji = ""
                End If

                retu = GetSzCol(szCol, sub4)
                .cells(iRow, retu).Value = moji

                ' The extra column after index 2 separates the first three characters from the
                ' last three.
                If k = 2 Then
                    sub4 = sub4 + 5
                Else
                    sub4 = sub4 + 4
                End If
            Next k
        End With
    End Sub


    ''' <summary>
    ''' Writes a 10-character amount on row iRow at column offsets 0, 5, 9, 13, 18, 22, 26, 31, 35
    ''' and 39 from szCol. The wider step follows the 1st, 4th and 7th characters, splitting the
    ''' value into 1+3+3+3. Callers pad to 10 characters first, and an empty string writes nothing.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim k, iLen, sub4 As Integer
        Dim moji, retu As String

        iLen = szStr.Length
        If iLen = 0 Then Exit Sub

        With sheet

            sub4 = 0
            For k = 0 To 9
                If szStr.Length >= k Then
                    moji = szStr.Substring(k, 1)
                Else
                    moji = ""
                End If

                retu = GetSzCol(szCol, sub4)
                .cells(iRow, retu).Value = moji

                ' k=0 gives 0→5, k=3 gives 13→18 and k=6 gives 26→31. Every other step adds 4.
                Select Case k
                    Case 0, 3, 6
                        sub4 = sub4 + 5
                    Case Else
                        sub4 = sub4 + 4
                End Select

            Next k
        End With
    End Sub

    ''' <summary>
    ''' Like SetStrColDate, but it writes the era into AT and the parts into BA, BL and BW. It
    ''' removes only the "平成" and "令和" prefixes before splitting.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, szStr As String, iRow As Long)

        Dim k As Integer
        Dim szYear As String
        Dim szMonth As String
        Dim szDay As String

        k = 0
        szYear = ""
        szMonth = ""
        szDay = ""

        ' A value rejected by isYukoDate leaves the row untouched. A value that IsDate accepts is
        ' first rewritten as an era string without spaces. Any other value is parsed as it stands.
        If Not isYukoDate(szStr) Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        ' The era cell needs two characters, so shorter strings are skipped before the Substring
        ' below.
        If szStr.Length < 2 Then
            Exit Sub '1文字の場合、処理を抜ける。
        End If

        With sheet

            ' The first two characters are taken as the era name before the prefixes are removed.
            .Range("AT" & Trim(iRow)).Value = szStr.Substring(0, 2)
            szStr = Trim(szStr)
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            ' InStr is 1-based, so Substring(0, k - 1) takes everything before "年" and
            ' Substring(k) continues just after it. For example, "5年4月1日" yields year "05", and
            ' the same steps then give month "04" and day "01". A missing marker leaves that part
            ' empty and its two cells blank.
            k = InStr(szStr, "年")
            If k > 0 Then
                szYear = szStr.Substring(0, k - 1)
                szYear = Trim(szYear)
                szYear = szYear.PadLeft(2, "0")
                szStr = szStr.Substring(k)
            End If

            k = InStr(szStr, "月")
            If k > 0 Then
                szMonth = szStr.Substring(0, k - 1)
                szMonth = Trim(szMonth)
                szMonth = szMonth.PadLeft(2, "0")
                szStr = szStr.Substring(k)
            End If

            k = InStr(szStr, "日")
            If k > 0 Then
                szDay = szStr.Substring(0, k - 1)
                szDay = Trim(szDay)
                szDay = szDay.PadLeft(2, "0")
                szStr = szStr.Substring(k)
            End If

            SetStrCol(sheet, szYear, "BA", iRow, 0, 2, 4)
            SetStrCol(sheet, szMonth, "BL", iRow, 0, 2, 4)
            SetStrCol(sheet, szDay, "BW", iRow, 0, 2, 4)
        End With

    End Sub


    ''' <summary>
    ''' Writes a date on row iRow: the era in EK, and the two-digit year, month and day in ER, FC
    ''' and FN. The input either passes isYukoDate and IsDate and is converted to an era string, or
    ''' is parsed as given.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, szStr As String, iRow As Long)

        Dim k As Integer
        Dim szYear As String
        Dim szMonth As String
        Dim szDay As String

        k = 0
        szYear = ""
        szMonth = ""
        szDay = ""

        If Not isYukoDate(szStr) Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        If szStr.Length < 2 Then
            Exit Sub '1文字の場合、処理を抜ける。
        End If

        With sheet
            ' The first two characters become the era cell, so the input must already begin with a
            ' two-character era name.
            .Range("EK" & Trim(iRow)).Value = szStr.Substring(0, 2)
            szStr = Trim(szStr)
            ' Four era prefixes are removed here, so the string starts at the year number before
            ' "年" is searched for.
            szStr = szStr.Replace("明治", "")
            szStr = szStr.Replace("昭和", "")
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            k = InStr(szStr, "年")
            If k > 0 Then
                szYear = szStr.Substring(0, k - 1)
                szYear = Trim(szYear)
                szYear = szYear.PadLeft(2, "0")
                szStr = szStr.Substring(k)
            End If

            k = InStr(szStr, "月")
            If k > 0 Then
                szMonth = szStr.Substring(0, k - 1)
                szMonth = Trim(szMonth)
                szMonth = szMonth.PadLeft(2, "0")
                szStr = szStr.Substring(k)
            End If

            k = InStr(szStr, "日")
            If k > 0 Then
                szDay = szStr.Substring(0, k - 1)
                szDay = Trim(szDay)
                szDay = szDay.PadLeft(2, "0")
                szStr = szStr.Substring(k)
            End If

            SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
            SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
            SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
        End With

    End Sub


    ''' <summary>
    ''' Splits szStr into single characters, one per cell. Character i goes to column offset
    ''' (i-1)*iColStep from szCol on row iRow1, for i = 1 to iColNum; positions past the end of the
    ''' string are blanked. When iRow2 is non-zero, characters iColNum+1 to 2*iColNum continue on
    ''' iRow2 in the same columns. bMsg shows each target address for checking.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long, Optional bMsg As Boolean = False)

        Dim i As Long
        Dim moji, retu As String

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    moji = Mid(szStr, i, 1)
                Else
                    moji = ""
                End If

                ' GetSzCol takes the column offset, and the row number is appended to form an
                ' address such as "BH32".
                retu = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                If bMsg Then
                    MsgBox("SetStrCol() szRange=" & retu)
                End If
                .Range(retu).Value = moji
            Next i

            ' A zero second row means single-row output, so characters beyond iColNum are never
            ' written.
            If iRow2 = 0 Then Exit Sub

            For i = 1 To iColNum
                ' Mid is 1-based and returns nothing past the end of the string. The Len check
                ' blanks the cell explicitly so that old contents are overwritten.
                If Len(szStr) >= i + iColNum Then
                    moji = Mid(szStr, i + iColNum, 1)
                Else
                    moji = ""
                End If

                retu = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                If bMsg Then
                    MsgBox("SetStrCol() szRange=" & retu)
                End If
                .Range(retu).Value = moji
            Next i
        End With
    End Sub
    '----
    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String)
        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer
        Dim iHeight As Integer
        Dim iWidth As Integer

        Dim i As Integer
        Dim j As Integer

        ' The span runs from the left edge of szRange1 to the right edge of szRange2. The height
        ' is taken from szRange1 alone, so both lines sit on szRange1's row.
        With sheet
            x1 = .Range(szRange1).Left
            y1 = .Range(szRange1).Top

            iWidth = .Range(szRange2).Left + .Range(szRange2).Width - x1

            iHeight = .Range(szRange1).Height
        End With

        i = x1
        x2 = x1 + iWidth
        ' Two horizontal lines are drawn 2 points above and below the vertical middle of the row.
        ' For example, top 100 and height 20 give lines at y=108 and y=112. The values are
        ' converted to Integer, so fractional positions are rounded.
        j = y1 + iHeight / 2 - 2
        y2 = y1 + iHeight / 2 + 2

        drawLineExe(sheet, i, j, x2, j)
        drawLineExe(sheet, i, y2, x2, y2)
    End Sub

    ''' <summary>
    ''' Nothing is drawn unless bgPrintImage is set, which is why all strike-throughs are absent in
    ''' that case. Each line is drawn black and visible.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        If bgPrintImage Then
            Dim objShape As Object
            objShape = sheet.Shapes.AddLine(x1, y1, x2, y2)
            objShape.Line.ForeColor.RGB = RGB(0, 0, 0)
            ' Each shape gets a name "KCSHAPE" plus the next counter value, and the shared counter
            ' igKousinShpNum is then incremented. This keeps the names distinct across calls, for
            ' example 0 gives "KCSHAPE1".
            objShape.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            objShape.Line.Visible = True
            objShape = Nothing
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

End Module
