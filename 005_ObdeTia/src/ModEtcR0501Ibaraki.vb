Option Strict Off
Option Explicit On

Imports ObdeTia.ModDateCommon
Imports ObdeTia.ModEtc
Imports ObdeTia.ModExcel
Imports ObdeTia.ModGlobal
Imports ObdeTia.ModMain
Imports ObdeTia.ModString

Module ModEtcR0501Ibaraki
    ''' <summary>
    ''' This is a module field. Each call starts from this default, which is used if a selector or
    ''' prefecture matches no Case below.
    ''' </summary>
    Dim szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"

    ''' <summary>
    ''' Fills the other-review-items sheet for the current selector and prefecture. The values are
    ''' read item by item from tempSjis.txt in the temp folder.
    ''' </summary>
    Public Sub FenvovexEtcExOutR0501Ibaraki(ByRef objExcel As Object, ByVal bVisible As Boolean)

        ' If the selector is not 1, 2 or 3, the current sheet name is kept.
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
                        ' These prefectures use their own layouts. The work is handed off and this
                        ' routine ends, so the temp-file check below does not run for them.
                        Call FenvovexEtcExOutH27Hokkaido(objExcel, bVisible) '平成27年版で改正（追加）
                        Exit Sub

                    Case "栃木県"
                        Call FenvovexEtcExOutH28Tochigi(objExcel, bVisible)       '平成28年改正版
                        Exit Sub

                    Case "長野県"
                        Call FenvovexEtcExOutNagano(objExcel, bVisible)
                        Exit Sub


                    Case "徳島県"
                        Call FenvovexEtcExOutH28Tokushima(objExcel, bVisible)
                        Exit Sub

                    Case "富山県"
                        szgSheetNameOrg = "別紙三"

                    Case "福井県", "東京都", "神奈川県"
                        szgSheetNameOrg = "その他の審査項目（社会性等）"

                    Case "山形県", "愛知県", "山口県"
                        szgSheetNameOrg = "別紙三"

                    Case "福島県", "青森県", "岩手県", "新潟県", "石川県", "静岡県"
                        szgSheetNameOrg = "その他の審査項目"

                    Case "宮城県", "群馬県", "埼玉県", "千葉県", "秋田県", "茨城県", "山梨県", "岐阜県", "大阪府", "三重県", "岡山県", "愛媛県", "大分県", "滋賀県", "島根県", "高知県", "奈良県"
                        szgSheetNameOrg = "改正後"

                    Case "広島県"
                        szgSheetNameOrg = "2004"
                    Case "和歌山県"
                        szgSheetNameOrg = "別紙3_社会性等"
                    Case "鳥取県"
                        szgSheetNameOrg = "20004帳票"
                    Case "沖縄県"
                        szgSheetNameOrg = "その他審査項目"

                    Case "京都府"
                        szgSheetNameOrg = "（別紙三）その他審査項目 （R2.10.1～）"

                    Case "兵庫県"
                        szgSheetNameOrg = "その他の審査項目（別紙３）"

                    Case "福岡県"
                        szgSheetNameOrg = "その他の審査項目　別紙三"

                    Case "香川県"
                        szgSheetNameOrg = "（別紙3）その他の審査項目"

                    Case "宮崎県"
                        szgSheetNameOrg = "R5.1.1改正"

                    Case "佐賀県"
                        Call FenvovexEtcExOutSage(objExcel, bVisible)
                        Exit Sub

                    Case "長崎県"
                        ' Sheets are looked up by exact name, so the trailing space is part of
                        ' this name.
                        szgSheetNameOrg = "改正後 "

                    Case "鹿児島県"
                        szgSheetNameOrg = "その他審査項目（新様式）"

                End Select
        End Select

        ' The temp file must exist before Excel is touched. Without it the user is told and
        ' nothing is written.
        Dim szTempSjisPathfile As String
        szTempSjisPathfile = GetTmpFolder()
        AppendBackslash(szTempSjisPathfile)
        szTempSjisPathfile = szTempSjisPathfile & "tempSjis.txt"
        If Not System.IO.File.Exists(szTempSjisPathfile) Then
            MsgBox("ファイルがありません（" & szTempSjisPathfile & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim oSheet As Object = Nothing
        Dim szItemData As String = ""
        Dim szMonth As String = ""
        Dim szhoge As String = ""
        Dim ihoge As Long = 0
        ' This offset shifts every later row for the prefectures listed. For 静岡県 it stays 1 to the
        ' end, because only 茨城県, 愛知県 and 長崎県 reset it.
        Dim iAhoge As Integer = 0
        Select Case szgTodo
            Case "静岡県" : iAhoge = 1
        End Select

        ' Any failure below ends up in the same message. That includes a sheet name not present in
        ' the workbook and a missing item in the temp file. Cells written before the failure stay
        ' written.
        Try
            'ExcelのSheet選択
            oSheet = objExcel.sheets(szgSheetNameOrg)

            'すべてのオートシェイプを削除
            DeleteAddShape(oSheet)


            oSheet.select()

            Dim currentCulture As New System.Globalization.CultureInfo("ja-JP", True)
            currentCulture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            Dim dtNow As Date = Now()

            ' Only these layouts carry the applicant's name, each at a fixed cell. 静岡県 first
            ' merges the cell range so the name spans it.
            Select Case szgTodo

                Case "千葉県"
                    oSheet.Cells(111, "EZ") = szgCorp

                Case "静岡県"
                    oSheet.Range("EP7:GM7").MergeCells = True
                    oSheet.Cells(7, "EP") = szgCorp

                Case "三重県"
                    oSheet.Cells(4, "DZ") = "申請者 " & szgCorp

                Case "広島県"
                    oSheet.Cells(6, "EO") = szgCorp

            End Select

            '保険
            If bgKani Then
                szhoge = "P4_雇用保険"
            Else
                szhoge = "koyoHoken"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ' The insurance rows sit 3 apart, starting at 11. For 静岡県 they start at 12.
            ihoge = 11 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            If bgKani Then
                szhoge = "P4_健康保険"
            Else
                szhoge = "kenkoHoken"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 14 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            If bgKani Then
                szhoge = "P4_厚生年金"
            Else
                szhoge = "koseNenkin"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 17 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            If bgKani Then
                szhoge = "P4_退職金共済制度"
            Else
                szhoge = "kentaikyo"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 20 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            If bgKani Then
                szhoge = "P4_退職一時金制度"
            Else
                szhoge = "taishokuichiji"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 23 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            If bgKani Then
                szhoge = "P4_法定外労働災害補償制度"
            Else
                szhoge = "houteigai"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 26 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            Select Case szgTodo
                Case "茨城県"
                    ' For 茨城県 the youth-staff rows move up one, to 29 and 33.
                    iAhoge = -1
            End Select

            '若年技術職員の継続的な育成・確保
            ihoge = 30 + iAhoge
            If bgKani Then
                szhoge = "P4_若年技術職員継続的育成"
            Else
                szhoge = "jyakunenkeizoku"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            oSheet.Cells(ihoge, "BQ") = getJyakunenResult(szItemData)
            ' This clears any underline the template puts on these cells.
            oSheet.Range("BQ" & ihoge).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(ihoge, "BQ").font.size = 11

            Dim digit1 As Integer = 0
            Dim digit2 As Integer = 0
            Dim digit3 As Integer = 0

            If bgKani Then
                szhoge = "P4_技術職員数A"
            Else
                szhoge = "jyakunenA"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ' A non-numeric value leaves the count at 0. For A, that also stops the ratios below
            ' from being worked out.
            If IsNumeric(szItemData) Then digit1 = CInt(szItemData)
            ' Text format keeps Excel from turning the written string into a number or date.
            oSheet.Range("CV" & ihoge).NumberFormatLocal = "@"
            oSheet.Cells(ihoge, "CV") = szItemData
            oSheet.Range("CV" & ihoge).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szhoge = "P4_技術職員数B"
            Else
                szhoge = "jyakunenB"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            If IsNumeric(szItemData) Then digit2 = CInt(szItemData)
            oSheet.Range("EC" & ihoge).NumberFormatLocal = "@"
            oSheet.Cells(ihoge, "EC") = szItemData
            oSheet.Range("EC" & ihoge).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szhoge = "P4_JYAKUNENBA"
            Else
                szhoge = "jyakunenBA"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ' When the ratio field is empty and A is above zero, B/A is worked out as a percentage
            ' cut down to one decimal. For example, A=7 and B=2 gives 2/7*1000 = 285.7, which
            ' floors to 285, then /10 gives 28.5. The A > 0 test also keeps the division from
            ' running when A is 0 or was not numeric.
            If szItemData.Length = 0 And digit1 > 0 Then
                szItemData = Math.Floor(digit2 / digit1 * 1000) / 10
                szItemData = dispNumKeta(szItemData, 1)
            End If
            oSheet.Range("FJ" & ihoge).NumberFormatLocal = "@"
            oSheet.Cells(ihoge, "FJ") = szItemData
            oSheet.Range("FJ" & ihoge).Font.Underline = xlUnderlineStyleNone

            '（4）新規若年技術職員の育成
            ihoge = 34 + iAhoge
            If bgKani Then
                szhoge = "P4_新規若年技術職員育成"
            Else
                szhoge = "jyakunensinki"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            oSheet.Cells(ihoge, "BQ") = getJyakunenResult(szItemData)
            oSheet.Range("BQ" & ihoge).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(ihoge, "BQ").font.size = 11

            If bgKani Then
                szhoge = "P4_技術職員数C"
            Else
                szhoge = "jyakunenC"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            If IsNumeric(szItemData) Then digit3 = CInt(szItemData)
            oSheet.Range("EC" & ihoge).NumberFormatLocal = "@"
            oSheet.Cells(ihoge, "EC") = szItemData
            oSheet.Range("EC" & ihoge).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szhoge = "P4_JYAKUNENCA"
            Else
                szhoge = "jyakunenCA"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ' C is divided by A from the earlier block, not by B. For example, A=8 and C=3 gives
            ' 375/10 = 37.5. digit1 must therefore be read before this block.
            If szItemData.Length = 0 And digit1 > 0 Then
                szItemData = Math.Floor(digit3 / digit1 * 1000) / 10
                szItemData = dispNumKeta(szItemData, 1)
            End If
            oSheet.Range("FJ" & ihoge).NumberFormatLocal = "@"
            oSheet.Cells(ihoge, "FJ") = szItemData
            oSheet.Range("FJ" & ihoge).Font.Underline = xlUnderlineStyleNone

            ' CPD and skill figures are written only for these three prefectures, each at its own
            ' rows and columns. On every other sheet these rows are left as they are.
            Select Case szgTodo
                Case "茨城県"
                    iAhoge = 0
                    ihoge = 36 + iAhoge
                    szhoge = "CPDtani"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    ' Commas are removed and the value is padded to the cell count, so the last
                    ' digit always lands in the rightmost cell.
                    szItemData = szItemData.PadLeft(8, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", ihoge, 8)

                    szhoge = "CPDeng"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "EJ", ihoge, 6)

                    ihoge = 39 + iAhoge
                    szhoge = "CPDginokoujyo"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", ihoge, 6)

                    szhoge = "CPDginonum"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "DM", ihoge, 6)

                    szhoge = "CPDkojyo"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "FM", ihoge, 6)

                Case "愛知県"
                    iAhoge = 0
                    ihoge = 38 + iAhoge
                    szhoge = "CPDtani"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(8, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", ihoge, 8)

                    ihoge = 38 + iAhoge
                    szhoge = "CPDeng"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "EG", ihoge, 6)

                    ihoge = 42 + iAhoge
                    szhoge = "CPDginokoujyo"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", ihoge, 6)

                    szhoge = "CPDginonum"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "DO", ihoge, 6)

                    szhoge = "CPDkojyo"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "FK", ihoge, 6)

                Case "長崎県"
                    iAhoge = 0
                    ihoge = 38 + iAhoge
                    szhoge = "CPDtani"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(8, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", ihoge, 8)

                    ihoge = 38 + iAhoge
                    szhoge = "CPDeng"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "EM", ihoge, 6)

                    ihoge = 42 + iAhoge
                    szhoge = "CPDginokoujyo"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", ihoge, 6)

                    szhoge = "CPDginonum"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "DM", ihoge, 6)

                    szhoge = "CPDkojyo"
                    szItemData = getItemData(szTempSjisPathfile, szhoge)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "FN", ihoge, 6)
            End Select

            Select Case szgTodo
                ' For 茨城県 every row from here on moves up three. For example, woman goes to row 42
                ' and the ISO14001 entry to row 114.
                Case "茨城県" : iAhoge = -3
            End Select

            ihoge = 45 + iAhoge
            szhoge = "woman"
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ' Only the first character of the value is written.
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(ihoge, "BQ") = szItemData
            oSheet.Range("BQ" & ihoge).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(ihoge, "BQ").font.size = 11

            ihoge = 48 + iAhoge
            szhoge = "jisedai"
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(ihoge, "BQ") = szItemData
            oSheet.Range("BQ" & ihoge).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(ihoge, "BQ").font.size = 11

            ihoge = 51 + iAhoge
            szhoge = "seishonen"
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(ihoge, "BQ") = szItemData
            oSheet.Range("BQ" & ihoge).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(ihoge, "BQ").font.size = 11

            ihoge = 54 + iAhoge
            szhoge = "ccus"
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(ihoge, "BQ") = szItemData
            oSheet.Range("BQ" & ihoge).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(ihoge, "BQ").font.size = 11

            ihoge = 60 + iAhoge
            If bgKani Then
                szhoge = "P4_営業年数"
            Else
                szhoge = "eigyoNensu"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            szItemData = szItemData.Replace(",", "")
            ' Padded to 3 so that SetStrCol fills its cells from the right.
            szItemData = szItemData.PadLeft(3, " ")
            Call SetStrCol(oSheet, szItemData, "BQ", ihoge, 0, 3, 4)

            '許可年月日
            Dim bNumRow3 As Boolean = False
            Select Case szgTodo
                Case "千葉県", "新潟県", "静岡県", "沖縄県"
                    bNumRow3 = True
            End Select

            szItemData = getItemData(szTempSjisPathfile, "hatuKyoka")
            If isYukoDate(szItemData) = True Then
                szItemData = getWareki(szItemData, 1)
                ' The date must be longer than the two-character era prefix before that prefix is
                ' read.
                If szItemData.Length > 2 Then
                    Select Case szgTodo
                        ' 山形県 gets no strike lines and keeps the era prefix, so CT receives the
                        ' full text, for example 令和 followed by the date.
                        Case "山形県"
                        Case Else
                            Select Case szItemData.Substring(0, 2)
                                ' Each era label has three stacked positions: 0 for 昭和, 1 for 平成
                                ' and 2 for 令和. The two eras not in use are struck through, so
                                ' only the date's own era stays readable. The era text is then
                                ' removed, because the label already shows it.
                                Case "昭和" : Add二重線(oSheet, "CO" & ihoge, "CS" & ihoge, 1, bNumRow3) : Add二重線(oSheet, "CO" & ihoge, "CS" & ihoge, 2, bNumRow3) : szItemData = szItemData.Replace("昭和", "")
                                Case "平成" : Add二重線(oSheet, "CO" & ihoge, "CS" & ihoge, 0, bNumRow3) : Add二重線(oSheet, "CO" & ihoge, "CS" & ihoge, 2, bNumRow3) : szItemData = szItemData.Replace("平成", "")
                                Case "令和" : Add二重線(oSheet, "CO" & ihoge, "CS" & ihoge, 0, bNumRow3) : Add二重線(oSheet, "CO" & ihoge, "CS" & ihoge, 1, bNumRow3) : szItemData = szItemData.Replace("令和", "")
                            End Select
                    End Select
                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                    End Select
                    oSheet.Cells(ihoge, "CT") = szItemData
                End If
            End If

            'kyugyoNen kyugyoTuki
            szItemData = getItemData(szTempSjisPathfile, "kyugyoNen")
            szMonth = getItemData(szTempSjisPathfile, "kyugyoTuki")
            ' The text is written when either part is present. A missing year or month is left
            ' blank between the fixed labels.
            If szItemData.Length > 0 Or szMonth.Length > 0 Then
                Select Case szgTodo
                End Select
                ' The suspension period and its note share the business-years row.
                oSheet.Cells(ihoge, "DV") = szItemData & "　年　" & szMonth & "　か月"
            End If

            szItemData = getItemData(szTempSjisPathfile, "kyugyoBiko")
            If szItemData.Length > 0 Then oSheet.Cells(ihoge, "FC") = szItemData

            ihoge = 64 + iAhoge

            If bgKani Then
                szhoge = "P4_民事再生法"
            Else
                szhoge = "minjiSaisei"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            szItemData = getItemData(szTempSjisPathfile, "minjiSaisei1")
            szItemData = getWareki(szItemData, 1)
            If isYukoDate(szItemData) = True Then
                If szItemData.Length > 2 Then
                    ' Only 平成 and 令和 prefixes are removed here. Any other text is written as it
                    ' is.
                    Select Case szItemData.Substring(0, 2)
                        Case "平成" : szItemData = szItemData.Replace("平成", "")
                        Case "令和" : szItemData = szItemData.Replace("令和", "")
                    End Select
                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                    End Select
                    oSheet.Cells(ihoge, "CT") = szItemData
                End If
            End If

            szItemData = getItemData(szTempSjisPathfile, "minjiSaisei2")
            szItemData = getWareki(szItemData, 1)
            If isYukoDate(szItemData) = True Then
                If szItemData.Length > 2 Then
                    Select Case szItemData.Substring(0, 2)
                        Case "平成" : szItemData = szItemData.Replace("平成", "")
                        Case "令和" : szItemData = szItemData.Replace("令和", "")
                    End Select
                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                    End Select
                    oSheet.Cells(ihoge, "EA") = szItemData
                End If
            End If

            szItemData = getItemData(szTempSjisPathfile, "minjiSaisei3")
            szItemData = getWareki(szItemData, 1)
            If isYukoDate(szItemData) = True Then
                If szItemData.Length > 2 Then
                    Select Case szItemData.Substring(0, 2)
                        Case "平成" : szItemData = szItemData.Replace("平成", "")
                        Case "令和" : szItemData = szItemData.Replace("令和", "")
                    End Select

                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                    End Select

                    oSheet.Cells(ihoge, "FH") = szItemData
                End If
            End If

            If bgKani Then
                szhoge = "P4_防災協定有無"
            Else
                szhoge = "bosai"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 70 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            '営業停止
            If bgKani Then
                szhoge = "P4_営業停止"
            Else
                szhoge = "eigyoTeisi"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 76 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            '指示処分
            If bgKani Then
                szhoge = "P4_指示処分"
            Else
                szhoge = "sijiShobun"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 79 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            '監査受審状況
            If bgKani Then
                szhoge = "P4_監査受審状況"
            Else
                szhoge = "kansa"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            ihoge = 85 + iAhoge
            oSheet.Cells(ihoge, "BQ") = getKansaResult(szItemData)
            oSheet.Cells(ihoge, "BQ").font.size = 11

            '一級
            If bgKani Then
                szhoge = "P4_一級経理事務士"
            Else
                szhoge = "konin"
            End If
            ihoge = 88 + iAhoge
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            szItemData = szItemData.Replace(",", "")
            ' Padded to 4 for the per-digit headcount cells.
            szItemData = szItemData.PadLeft(4, " ")
            SetStrColNinzu(oSheet, szItemData, "BQ", ihoge)

            '二級
            If bgKani Then
                szhoge = "P4_二級経理事務士"
            Else
                szhoge = "nikyu"
            End If
            ihoge = 91 + iAhoge
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(4, " ")

            SetStrColNinzu(oSheet, szItemData, "BQ", ihoge)

            '研究開発費
            ihoge = 98 + iAhoge
            If bgKani Then
                szhoge = "P4_研究開発費"
            Else
                szhoge = "kenkyuHekin"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            szItemData = szItemData.Replace(",", "")
            ' Padded to 10, the fixed cell count of SetStrColKingaku.
            szItemData = szItemData.PadLeft(10, " ")
            Call SetStrColKingaku(oSheet, szItemData, "BQ", ihoge)

            If bgKani Then
                szhoge = "P4_研究開発費"
            Else
                szhoge = "kenkyuKijyun"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            Call SetStrCol(oSheet, szItemData, "DS", ihoge, 0, 10, 3)

            If bgKani Then
                szhoge = "P4_研究開発費"
            Else
                szhoge = "kenkyuPre"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            Call SetStrCol(oSheet, szItemData, "FG", ihoge, 0, 10, 3)

            ihoge = 105 + iAhoge
            If bgKani Then
                szhoge = "P4_建設機械台数"
            Else
                szhoge = "kikai"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(3, " ")
            Call SetStrCol(oSheet, szItemData, "BQ", ihoge, 0, 3, 4)

            ihoge = 111 + iAhoge
            szhoge = "eco21"
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(ihoge, "BQ") = szItemData
            oSheet.Cells(ihoge, "BQ").font.size = 11

            ihoge = 114 + iAhoge
            If bgKani Then
                szhoge = "P4_ISO9001"
            Else
                szhoge = "iso9001"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(ihoge, "BQ") = szItemData
            oSheet.Cells(ihoge, "BQ").font.size = 11

            ihoge = 117 + iAhoge
            If bgKani Then
                szhoge = "P4_ISO14001"
            Else
                szhoge = "iso14001"
            End If
            szItemData = getItemData(szTempSjisPathfile, szhoge)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(ihoge, "BQ") = szItemData
            oSheet.Cells(ihoge, "BQ").font.size = 11

            'シート選択
            If bVisible = True Then
                oSheet.activate()
                objExcel.visible = True ' エクセル表示
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Draws two horizontal lines about 4 points apart across the cells from szRange1 to szRange2.
    ''' iIndex picks the vertical position in steps of half the row height. For example, with
    ''' Top=100 and Height=20, index 0 draws at 108 and 112, index 1 at 118 and 122, and index 2 at
    ''' 128 and 132.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String, iIndex As Integer, Optional ByVal bNumRow3 As Boolean = False)

        ' All of these are Integer, so the point values from Excel and the halved heights are
        ' rounded when stored.
        Dim X1, Y1, X2, Y2, iwidth, ihight, iRow2, iRow3 As Integer

        X1 = sheet.Range(szRange1).Left
        Y1 = sheet.Range(szRange1).Top
        iwidth = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - X1
        ihight = sheet.Range(szRange1).Height

        '罫線上の２行とる
        If bNumRow3 = True Then
            ' 千葉県, 新潟県, 静岡県 and 沖縄県 set bNumRow3. Their era label covers one and a half rows, so
            ' the spacing between the three positions grows by the same factor.
            ihight = ihight * 1.5
        End If
        X2 = X1            '始点x座標
        iRow2 = X1 + iwidth     '終点x座標
        iRow3 = CInt(Y1 + ihight / 2 - 2)            '始点y座標
        Y2 = CInt(Y1 + ihight / 2 + 2)

        Select Case iIndex
            '区分中段
            Case 1
                ' Middle position: half a row height lower.
                iRow3 = CInt(iRow3 + ihight / 2)
                Y2 = CInt(Y2 + ihight / 2)
                '最下段
            Case 2
                ' Bottom position: a full row height lower.
                iRow3 = iRow3 + ihight
                Y2 = Y2 + ihight
        End Select

        Call drawLineExe(sheet, X2, iRow3, iRow2, iRow3)
        Call drawLineExe(sheet, X2, Y2, iRow2, Y2)

    End Sub

    'ドロー機能 罫線を描く
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' With bgPrintImage off, nothing is drawn and the shape counter is not advanced.
        If bgPrintImage = False Then Exit Sub
        With sheet.Shapes.AddLine(x1, y1, x2, y2)
            .Line.ForeColor.RGB = RGB(0, 0, 0)
            ' The global counter gives every drawn line a distinct KCSHAPE name across calls. The
            ' increment after this block must stay in step with each line added.
            .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            .Line.Visible = True
        End With
        igKousinShpNum = igKousinShpNum + 1
    End Sub


    ''' <summary>
    ''' Writes the first 10 characters, one per cell, starting at szCol. Cells are 4 columns apart,
    ''' and 5 apart after the 1st, 4th and 7th characters, where 9, 6 and 3 characters remain. That
    ''' gives offsets 0,5,9,13,18,22,26,31,35,39. An empty string writes nothing. Callers pad to 10
    ''' so that values line up on the right.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim i As Integer = 0
        Dim szOne As String = ""
        Dim szColNow As String = ""
        Dim iCol As Integer = 0

        If szStr.Length = 0 Then Exit Sub

        With sheet
            iCol = 0
            For i = 0 To 9
                If szStr.Length >= i Then
                    szOne = szStr.Substring(i, 1)
                Else
                    szOne = ""
                End If
                szColNow = GetSzCol(szCol, iCol)
                .cells(iRow, szColNow).Value = szOne
                .cells(iRow, szColNow).Font.Underline = xlUnderlineStyleNone
                With .Cells(iRow, szColNow)
                    .font.size = 11
                End With
                Select Case i
                    Case 0, 3, 6
                        iCol = iCol + 5
                    Case Else
                        iCol = iCol + 4
                End Select
            Next
        End With

    End Sub

    ''' <summary>
    ''' Writes iNum characters, one per cell. The gap grows from 4 to 5 columns whenever 3, 6 or 9
    ''' characters remain after the current one. For iNum=8 the offsets are 0,4,9,13,17,22,26,30,
    ''' and for iNum=6 they are 0,4,8,13,17,21.
    ''' </summary>
    Private Sub SetStrColNum(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long, iNum As Long)
        Dim i As Integer = 0
        Dim szOne As String = ""
        Dim szColNow As String = ""
        Dim iCol As Integer = 0

        If szStr.Length = 0 Then Exit Sub

        With sheet
            iCol = 0
            For i = 0 To iNum - 1
                If szStr.Length >= i Then
                    szOne = szStr.Substring(i, 1)
                Else
                    szOne = ""
                End If
                szColNow = GetSzCol(szCol, iCol)
                .cells(iRow, szColNow).Value = szOne
                .cells(iRow, szColNow).Font.Underline = xlUnderlineStyleNone
                With .Cells(iRow, szColNow)
                    .font.size = 11
                End With
                Select Case (iNum - (i + 1))
                    Case 3, 6, 9
                        iCol = iCol + 5
                    Case Else
                        iCol = iCol + 4
                End Select
            Next
        End With

    End Sub

End Module
