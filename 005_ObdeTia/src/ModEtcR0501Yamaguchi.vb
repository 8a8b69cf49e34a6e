''' <summary>
''' Fills one Excel worksheet with review-item answers read from a tempSjis.txt file in the temp
''' folder. The sheet is picked by name from the bureau and prefecture globals, and some prefectures
''' are handed off entirely to other output routines. Each item is read with getItemData, under
''' either P4_ keys or romanized keys depending on bgKani. It is then mapped through a result
''' converter or split one character per cell by the SetStrCol helpers. The era markers for dates
''' are drawn as pairs of lines by Add二重線 through drawLineExe, which numbers its shapes with the
''' shared counter igKousinShpNum. The sheet name must be settled before the file check, and
''' DeleteAddShape runs before any line is drawn.
''' </summary>
Module ModEtcR0501Yamaguchi
    ''' <summary>
    ''' This is module-level. Each call starts from this initial value, and a prefecture or region
    ''' with no matching Case keeps it.
    ''' </summary>
    Dim szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"
    Public Sub FenvovexEtcExOutR0501Yamaguchi(ByRef objExcel As Object, bVisible As Boolean)
        szgSheetNameOrg = "様式第二十五号の十一・別紙三"
        Select Case igSeibikyoku
            Case SEIBIKYOKU_KKS
                szgSheetNameOrg = "別紙三"
            Case SEIBIKYOKU_CHIHO
                Select Case szgTodo
                    Case "関東地方"
                        szgSheetNameOrg = "様式第二十五号の十一・別紙三"
                    Case "北海道地方", "近畿地方", "四国地方"
                        szgSheetNameOrg = "その他の審査項目"
                    Case "中部地方"
                        szgSheetNameOrg = "別紙三　その他の審査項目"
                    Case "中国地方"
                        szgSheetNameOrg = "改正後"
                    Case "九州地方"
                        szgSheetNameOrg = "別紙3"
                End Select
            Case SEIBIKYOKU_TODO
                Select Case szgTodo
                    Case "北海道"
                        ' Delegating prefectures return here, so they skip the temp-file check,
                        ' the sheet lookup and all cell writing below.
                        FenvovexEtcExOutH27Hokkaido(objExcel, bVisible)
                        Exit Sub
                    Case "福島県"
                        szgSheetNameOrg = "その他審査項目"
                    Case "栃木県"
                        FenvovexEtcExOutH28Tochigi(objExcel, bVisible)
                        Exit Sub
                    Case "長野県"
                        FenvovexEtcExOutNagano(objExcel, bVisible)
                        Exit Sub
                    Case "徳島県"
                        FenvovexEtcExOutH28Tokushima(objExcel, bVisible)
                        Exit Sub
                    Case "富山県"
                        szgSheetNameOrg = "別紙三"
                    Case "福井県", "東京都", "神奈川県"
                        szgSheetNameOrg = "その他の審査項目"
                    Case "山形県", "愛知県", "山口県"
                        szgSheetNameOrg = "別紙三"
                    Case "青森県", "岩手県", "石川県", "静岡県"
                        szgSheetNameOrg = "その他の審査項目"
                    Case "茨城県", "三重県", "愛媛県"
                        szgSheetNameOrg = "改正後"
                    Case "宮城県"
                        szgSheetNameOrg = "別紙３"
                    Case "群馬県", "千葉県", "埼玉県", "山梨県", "岐阜県", "大阪府", "滋賀県", "岡山県", "奈良県"
                        szgSheetNameOrg = "R5.1改正後（全改正）"
                    Case "新潟県"
                        szgSheetNameOrg = "その他の審査項目（R5.1～）"
                    Case "広島県"
                        szgSheetNameOrg = "2004"
                    Case "和歌山県"
                        szgSheetNameOrg = "別紙3_社会性等"
                    Case "鳥取県"
                        szgSheetNameOrg = "20004帳票"
                    Case "沖縄県"
                        szgSheetNameOrg = "その他審査項目"
                    Case "京都府"
                        szgSheetNameOrg = "（別紙三）その他審査項目 （R5.1.1～）"
                    Case "島根県"
                        ' The names are matched exactly by objExcel.sheets at the lookup below, so
                        ' trailing spaces such as the one here and in the 長崎県 entry must stay as
                        ' they are.
                        szgSheetNameOrg = "（別紙三）その他審査項目 "
                    Case "兵庫県"
                        szgSheetNameOrg = "その他の審査項目（別紙３）※R5.1改正後"
                    Case "秋田県", "高知県"
                        szgSheetNameOrg = "改正後（全改正）"
                    Case "福岡県"
                        szgSheetNameOrg = "その他の審査項目　別紙三"
                    Case "香川県"
                        szgSheetNameOrg = "（別紙3）その他の審査項目（社会性等）"
                    Case "宮崎県", "大分県"
                        szgSheetNameOrg = "R5.1.1改正"
                    Case "佐賀県"
                        FenvovexEtcExOutSage(objExcel, bVisible)
                        Exit Sub
                    Case "長崎県"
                        szgSheetNameOrg = "改正後 "
                    Case "鹿児島県"
                        szgSheetNameOrg = "その他審査項目（新様式）"
                End Select
        End Select

        ' The input path is the temp folder plus a backslash and tempSjis.txt; every getItemData
        ' call below reads from this same path.
        Dim tempTxt As String = GetTmpFolder()
        AppendBackslash(tempTxt)

        tempTxt = tempTxt & "tempSjis.txt"
        ' When the file is missing, only a message is shown and the workbook is left untouched.
        If System.IO.File.Exists(tempTxt) = False Then
            MsgBox("ファイルがありません（" & tempTxt & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szWareki As String = ""
        Dim szMonth As String = ""
        Dim szItem As String = ""
        Dim iRow As Long = 0
        Dim j As Integer = 0

        ' j shifts the rows of the insurance and young-technician blocks down by one for 静岡県, so
        ' its row 11 becomes 12; it is reset to 0 before the CPD block.
        Select Case szgTodo
            Case "静岡県"
                j = 1
        End Select

        Try
            ' If no sheet has this exact name, the exception is handled by the Catch at the end,
            ' which shows the generic message and writes nothing.
            sheet = objExcel.sheets(szgSheetNameOrg)

            DeleteAddShape(sheet)
            sheet.select()

            Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
            '和暦に設定
            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

            Dim dtNow As Date = Now
            Select Case szgTodo
                Case "静岡県"
                    sheet.Range("EP7:GM7").MergeCells = True
                    sheet.Cells(7, "EP") = szgCorp
                Case "三重県"
                    sheet.Cells(4, "DZ") = "申請者 " & szgCorp
                Case "広島県"
                    sheet.Cells(6, "EO") = szgCorp
            End Select

            ' Each item below follows the same steps: pick the key by bgKani, read the value,
            ' convert it, write it to column BS of the item's row, and set font size 11.
            If bgKani Then szItem = "P4_雇用保険" Else szItem = "koyoHoken"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 11 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_健康保険" Else szItem = "kenkoHoken"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 14 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_厚生年金" Else szItem = "koseNenkin"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 17 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_退職金共済制度" Else szItem = "kentaikyo"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 20 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_退職一時金制度" Else szItem = "taishokuichiji"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 23 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_法定外労働災害補償制度" Else szItem = "houteigai"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 26 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            ' Row 30+j holds the continuing-training result in BS, headcount A in CZ, headcount B
            ' in EG and the B/A ratio in FN.
            iRow = 30 + j
            If bgKani Then szItem = "P4_若年技術職員継続的育成" Else szItem = "jyakunenkeizoku"
            szWareki = getItemData(tempTxt, szItem)
            sheet.Cells(iRow, "BS") = getJyakunenResult(szWareki)
            sheet.Range("BS" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "BS").font.size = 11

            Dim iJyakunenA As Integer = 0
            Dim iJyakunenB As Integer = 0
            Dim iJyakunenC As Integer = 0
            If bgKani Then szItem = "P4_技術職員数A" Else szItem = "jyakunenA"
            szWareki = getItemData(tempTxt, szItem)
            ' A non-numeric value leaves iJyakunenA at 0, which also turns off the ratio computation
            ' below.
            If IsNumeric(szWareki) Then iJyakunenA = CInt(szWareki)
            ' The text format "@" stores the read string as entered, so Excel does not reinterpret
            ' it as a number.
            sheet.Range("CZ" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "CZ") = szWareki
            sheet.Range("CZ" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani Then szItem = "P4_技術職員数B" Else szItem = "jyakunenB"
            szWareki = getItemData(tempTxt, szItem)
            If IsNumeric(szWareki) Then iJyakunenB = CInt(szWareki)
            sheet.Range("EG" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "EG") = szWareki
            sheet.Range("EG" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani Then szItem = "P4_JYAKUNENBA" Else szItem = "jyakunenBA"
            szWareki = getItemData(tempTxt, szItem)
            ' A blank stored ratio is computed only when A is positive, which also avoids dividing
            ' by zero. The result is a percentage truncated to one decimal; for example, A=8 and
            ' B=3 give Floor(0.375*1000)/10 = 37.5, which is then passed to dispNumKeta with 1.
            If szWareki.Length = 0 And iJyakunenA > 0 Then
                szWareki = CStr(System.Math.Floor(iJyakunenB / iJyakunenA * 1000) / 10)
                szWareki = dispNumKeta(szWareki, 1)
            End If
            sheet.Range("FN" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "FN") = szWareki
            sheet.Range("FN" & iRow).Font.Underline = xlUnderlineStyleNone

            iRow = 34 + j
            If bgKani Then szItem = "P4_新規若年技術職員育成" Else szItem = "jyakunensinki"
            szWareki = getItemData(tempTxt, szItem)
            sheet.Cells(iRow, "BS") = getJyakunenResult(szWareki)
            sheet.Range("BS" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_技術職員数C" Else szItem = "jyakunenC"
            szWareki = getItemData(tempTxt, szItem)
            If IsNumeric(szWareki) Then iJyakunenC = CInt(szWareki)
            sheet.Range("EG" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "EG") = szWareki
            sheet.Range("EG" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani Then szItem = "P4_JYAKUNENCA" Else szItem = "jyakunenCA"
            szWareki = getItemData(tempTxt, szItem)
            ' The new-hire ratio reuses headcount A from row 30+j as its denominator; for example,
            ' C=2 and A=8 give Floor(250)/10 = 25.
            If szWareki.Length = 0 And iJyakunenA > 0 Then
                szWareki = CStr(System.Math.Floor(iJyakunenC / iJyakunenA * 1000) / 10)
                szWareki = dispNumKeta(szWareki, 1)
            End If
            sheet.Range("FN" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "FN") = szWareki
            sheet.Range("FN" & iRow).Font.Underline = xlUnderlineStyleNone

            ' From here on, rows are fixed for every prefecture, including 静岡県.
            j = 0
            iRow = 37 + j
            ' The CPD keys, like woman, jisedai, seishonen, ccus and eco21 later, are the same
            ' whether or not bgKani is set.
            szItem = "CPDtani"
            szWareki = getItemData(tempTxt, szItem)
            ' Removing commas and left-padding to the cell count right-aligns the digits; for
            ' example, "1,234" becomes "    1234" across the 8 cells starting at BS.
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(8, " "c)
            SetStrColNum(sheet, szWareki, "BS", iRow, 8)

            ' CPDeng shares row 37 with CPDtani and starts at EO, with 6 cells.
            iRow = 37 + j
            szItem = "CPDeng"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(6, " "c)
            SetStrColNum(sheet, szWareki, "EO", iRow, 6)

            iRow = 40 + j
            szItem = "CPDginokoujyo"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(6, " "c)
            SetStrColNum(sheet, szWareki, "BS", iRow, 6)

            szItem = "CPDginonum"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(6, " "c)
            SetStrColNum(sheet, szWareki, "DO", iRow, 6)

            szItem = "CPDkojyo"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(6, " "c)
            SetStrColNum(sheet, szWareki, "FQ", iRow, 6)

            iRow = 43 + j
            szItem = "woman"
            szWareki = getItemData(tempTxt, szItem)
            ' Only the first character of the answer is written, so a value such as "1:yes" shows
            ' as "1".
            If szWareki.Length > 1 Then szWareki = szWareki.Substring(0, 1)
            sheet.Cells(iRow, "BS") = szWareki
            sheet.Range("BS" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "BS").font.size = 11

            iRow = 46 + j
            ' This merge uses fixed addresses and does not follow iRow.
            sheet.Range("CJ46:CL47").MergeCells = True
            szItem = "jisedai"
            szWareki = getItemData(tempTxt, szItem)
            If szWareki.Length > 1 Then szWareki = szWareki.Substring(0, 1)
            sheet.Cells(iRow, "BS") = szWareki
            sheet.Range("BS" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "BS").font.size = 11

            iRow = 49 + j
            szItem = "seishonen"
            szWareki = getItemData(tempTxt, szItem)
            If szWareki.Length > 1 Then szWareki = szWareki.Substring(0, 1)
            sheet.Cells(iRow, "BS") = szWareki
            sheet.Range("BS" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "BS").font.size = 11

            iRow = 52 + j
            szItem = "ccus"
            szWareki = getItemData(tempTxt, szItem)
            If szWareki.Length > 1 Then szWareki = szWareki.Substring(0, 1)
            sheet.Cells(iRow, "BS") = szWareki
            sheet.Range("BS" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "BS").font.size = 11

            iRow = 58 + j
            If bgKani Then szItem = "P4_営業年数" Else szItem = "eigyoNensu"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(3, " "c)
            SetStrCol(sheet, szWareki, "BS", iRow, 0, 3, 4)

            ' FlgYear is never set to True here, so Add二重線 always uses the unscaled cell height
            ' for these lines.
            Dim FlgYear As Boolean = False
            szWareki = getItemData(tempTxt, "hatuKyoka")
            ' For 山形県 no lines are drawn and the era prefix is not stripped, so the full era date
            ' is written to CV.
            If isYukoDate(szWareki) Then
                szWareki = getWareki(szWareki, 1)
                If szWareki.Length > 2 Then
                    Select Case szgTodo
                        Case "山形県"
                        Case Else
                            ' The era decides which of the three stacked era positions is left
                            ' without lines: 昭和 marks positions 1 and 2 and leaves 0, 平成 leaves 1,
                            ' and 令和 leaves 2. The era word is then removed, so only the year and
                            ' date text reach CV.
                            Select Case szWareki.Substring(0, 2)
                                Case "昭和"
                                    Add二重線(sheet, "CQ" & iRow, "CT" & iRow, 1, FlgYear)
                                    Add二重線(sheet, "CQ" & iRow, "CT" & iRow, 2, FlgYear)
                                    szWareki = szWareki.Replace("昭和", "")
                                Case "平成"
                                    Add二重線(sheet, "CQ" & iRow, "CT" & iRow, 0, FlgYear)
                                    Add二重線(sheet, "CQ" & iRow, "CT" & iRow, 2, FlgYear)
                                    szWareki = szWareki.Replace("平成", "")
                                Case "令和"
                                    Add二重線(sheet, "CQ" & iRow, "CT" & iRow, 0, FlgYear)
                                    Add二重線(sheet, "CQ" & iRow, "CT" & iRow, 1, FlgYear)
                                    szWareki = szWareki.Replace("令和", "")
                            End Select

                    End Select

                    szWareki = Trim(szWareki)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "CV") = szWareki
                    End Select
                End If
            End If

            '年
            szWareki = getItemData(tempTxt, "kyugyoNen")
            szMonth = getItemData(tempTxt, "kyugyoTuki")
            If szWareki.Length > 0 Or szMonth.Length > 0 Then
                Select Case szgTodo
                    Case Else
                        sheet.Cells(iRow, "DX") = szWareki & "　年　" & szMonth & "　か月"
                End Select
            End If

            '休業期間
            szWareki = getItemData(tempTxt, "kyugyoBiko")
            If szWareki.Length > 0 Then
                sheet.Cells(iRow, "FE") = szWareki
            End If
            ' Row 62 holds the rehabilitation result in BS and up to three dates in CV, EC and FJ.
            iRow = 62 + j
            If bgKani Then szItem = "P4_民事再生法" Else szItem = "minjiSaisei"
            szWareki = getItemData(tempTxt, szItem)
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            ' Only 平成 and 令和 prefixes are stripped from these dates; a string starting with any
            ' other era keeps its prefix.
            szWareki = getItemData(tempTxt, "minjiSaisei1")
            szWareki = getWareki(szWareki, 1)
            If isYukoDate(szWareki) Then
                If szWareki.Length > 2 Then
                    Select Case szWareki.Substring(0, 2)
                        Case "平成"
                            szWareki = szWareki.Replace("平成", "")
                        Case "令和"
                            szWareki = szWareki.Replace("令和", "")
                    End Select
                    szWareki = Trim(szWareki)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "CV") = szWareki
                    End Select
                End If
            End If

            szWareki = getItemData(tempTxt, "minjiSaisei2")
            szWareki = getWareki(szWareki, 1)
            If isYukoDate(szWareki) Then
                If szWareki.Length > 2 Then
                    Select Case szWareki.Substring(0, 2)
                        Case "平成"
                            szWareki = szWareki.Replace("平成", "")
                        Case "令和"
                            szWareki = szWareki.Replace("令和", "")
                    End Select
                    szWareki = Trim(szWareki)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "EC") = szWareki
                    End Select
                End If
            End If

            szWareki = getItemData(tempTxt, "minjiSaisei3")
            szWareki = getWareki(szWareki, 1)
            If isYukoDate(szWareki) Then
                If szWareki.Length > 2 Then
                    Select Case szWareki.Substring(0, 2)
                        Case "平成"
                            szWareki = szWareki.Replace("平成", "")
                        Case "令和"
                            szWareki = szWareki.Replace("令和", "")
                    End Select
                    szWareki = Trim(szWareki)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "FJ") = szWareki
                    End Select
                End If
            End If

            ' Disaster agreement, business suspension and instruction disposal results go to BS of
            ' rows 68, 74 and 77, all through getHokenResult.
            If bgKani Then szItem = "P4_防災協定有無" Else szItem = "bosai"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 68 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_営業停止" Else szItem = "eigyoTeisi"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 74 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_指示処分" Else szItem = "sijiShobun"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 77 + j
            sheet.Cells(iRow, "BS") = getHokenResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_監査受審状況" Else szItem = "kansa"
            szWareki = getItemData(tempTxt, szItem)
            iRow = 83 + j
            ' Audit status uses getKansaResult, a different mapping from the insurance-style
            ' items.
            sheet.Cells(iRow, "BS") = getKansaResult(szWareki)
            sheet.Cells(iRow, "BS").font.size = 11

            If bgKani Then szItem = "P4_一級経理事務士" Else szItem = "konin"
            iRow = 86 + j
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(4, " "c)
            ' Headcounts are padded to 4 characters before SetStrColNinzu splits them into cells.
            SetStrColNinzu(sheet, szWareki, "BS", iRow)

            If bgKani Then szItem = "P4_二級経理事務士" Else szItem = "nikyu"
            iRow = 89 + j
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(4, " "c)
            SetStrColNinzu(sheet, szWareki, "BS", iRow)

            iRow = 96 + j
            ' With bgKani set, all three research cells in row 96 read the same key P4_研究開発費; in
            ' the other mode they read three different keys.
            If bgKani Then szItem = "P4_研究開発費" Else szItem = "kenkyuHekin"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(10, " "c)
            ' The 10-character amount goes through SetStrColKingaku, which leaves a wider gap
            ' before each group of three digits.
            SetStrColKingaku(sheet, szWareki, "BS", iRow)

            If bgKani Then szItem = "P4_研究開発費" Else szItem = "kenkyuKijyun"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(10, " "c)
            SetStrCol(sheet, szWareki, "DU", iRow, 0, 10, 3)

            If bgKani Then szItem = "P4_研究開発費" Else szItem = "kenkyuPre"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(10, " "c)
            SetStrCol(sheet, szWareki, "FI", iRow, 0, 10, 3)

            iRow = 103 + j
            If bgKani Then szItem = "P4_建設機械台数" Else szItem = "kikai"
            szWareki = getItemData(tempTxt, szItem)
            szWareki = szWareki.Replace(",", "")
            szWareki = szWareki.PadLeft(3, " "c)
            SetStrCol(sheet, szWareki, "BS", iRow, 0, 3, 4)

            ' The certification answers in rows 109, 112 and 115 are cut to their first character,
            ' as with the earlier yes/no items.
            iRow = 109 + j
            szItem = "eco21"
            szWareki = getItemData(tempTxt, szItem)
            If szWareki.Length > 1 Then szWareki = szWareki.Substring(0, 1)
            sheet.Cells(iRow, "BS") = szWareki
            sheet.Cells(iRow, "BS").font.size = 11

            iRow = 112 + j
            If bgKani Then szItem = "P4_ISO9001" Else szItem = "iso9001"
            szWareki = getItemData(tempTxt, szItem)
            If szWareki.Length > 1 Then szWareki = szWareki.Substring(0, 1)
            sheet.Cells(iRow, "BS") = szWareki
            sheet.Cells(iRow, "BS").font.size = 11

            iRow = 115 + j
            If bgKani Then szItem = "P4_ISO14001" Else szItem = "iso14001"
            szWareki = getItemData(tempTxt, szItem)
            If szWareki.Length > 1 Then szWareki = szWareki.Substring(0, 1)
            sheet.Cells(iRow, "BS") = szWareki
            sheet.Cells(iRow, "BS").font.size = 11

            ' The sheet is activated and Excel shown only when the caller asks for it; otherwise
            ' the workbook stays in its current visibility.
            If bVisible = True Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Any failure inside the Try, including a missing sheet name, ends up here with one
            ' generic message, and cells written before the failure keep their values.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub
    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String, iIndex As Integer, Optional bNumRow3 As Boolean = False)
        Dim lngLeft As Integer = 0
        Dim lngTop As Integer = 0
        Dim lngWidth As Integer = 0
        Dim lngheight As Integer = 0

        Dim x1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y1 As Integer = 0
        Dim y2 As Integer = 0

        ' Excel reports positions in points as Double, and assigning them to Integer rounds them
        ' to whole points.
        With sheet
            lngLeft = .Range(szRange1).Left
            lngTop = .Range(szRange1).Top
            lngWidth = .Range(szRange2).Left + .Range(szRange2).Width - lngLeft
            lngheight = .Range(szRange1).Height
        End With

        ' bNumRow3 stretches the height by 1.5, which widens the spacing between the three index
        ' positions.
        If bNumRow3 = True Then lngheight = lngheight * 1.5#

        x1 = lngLeft
        x2 = lngLeft + lngWidth
        y1 = lngTop + (lngheight / 2) - 2
        y2 = lngTop + (lngheight / 2) + 2
        Select Case iIndex
            Case 1
                y1 = y1 + (lngheight / 2)
                y2 = y2 + (lngheight / 2)
            Case 2
                y1 = y1 + lngheight
                y2 = y2 + lngheight
        End Select

        ' Each call passes the same y as start and end, so both lines are horizontal.
        drawLineExe(sheet, x1, y1, x2, y1)
        drawLineExe(sheet, x1, y2, x2, y2)
    End Sub
    ''' <summary>
    ''' Adds a black line shape only when bgPrintImage is True; otherwise nothing is drawn and the
    ''' counter is not advanced.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        If bgPrintImage = True Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str puts a leading space before positive numbers, which Trim removes; with
                ' igKousinShpNum at 4, the name is KCSHAPE5 and the counter becomes 5, so names
                ' stay unique across calls.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub
    ''' <summary>
    ''' Writes ten characters one per cell, starting at szCol and placing each with GetSzCol. After
    ''' positions 0, 3 and 6 the step is 5 columns, otherwise 4, which gives offsets 0, 5, 9, 13,
    ''' 18, 22, 26, 31, 35 and 39. The wider steps fall where a thousands separator would be in a
    ''' 10-digit amount.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim i As Integer = 0
        Dim c As String = ""
        Dim sc As String = ""
        Dim iCntCol As Integer = 0

        ' An empty string leaves the cells as they are; callers pad first, so they pass spaces
        ' instead of nothing.
        If szStr.Length = 0 Then Exit Sub

        With sheet
            iCntCol = 0
            For i = 0 To 9
                If szStr.Length >= i Then
                    c = szStr.Substring(i, 1)
                Else
                    c = ""
                End If
                sc = GetSzCol(szCol, iCntCol)
                .cells(iRow, sc).Value = c
                .cells(iRow, sc).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, sc).font.size = 11
                Select Case i
                    Case 0, 3, 6 '3,6,9
                        iCntCol = iCntCol + 5
                    Case Else
                        iCntCol = iCntCol + 4
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes iNum characters one per cell from szCol, grouping by thousands from the right.
    ''' </summary>
    Private Sub SetStrColNum(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long, iNum As Long)
        Dim i As Integer = 0
        Dim c As String = ""
        Dim sc As String = ""
        Dim iCntCol As Integer = 0

        If szStr.Length = 0 Then Exit Sub

        With sheet
            iCntCol = 0
            For i = 0 To iNum - 1
                If szStr.Length >= i Then
                    c = szStr.Substring(i, 1)
                Else
                    c = ""
                End If
                sc = GetSzCol(szCol, iCntCol)
                .cells(iRow, sc).Value = c
                .cells(iRow, sc).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, sc).font.size = 11
                ' The gap is chosen by how many characters remain after this one: 3, 6 or 9
                ' remaining gives a 5-column step. For iNum=6 the offsets are 0, 4, 8, 13, 17 and
                ' 21, and for iNum=8 they are 0, 4, 9, 13, 17, 22, 26 and 30.
                Select Case iNum - (i + 1)
                    Case 3, 6, 9
                        iCntCol = iCntCol + 5
                    Case Else
                        iCntCol = iCntCol + 4
                End Select
            Next
        End With
    End Sub
End Module
