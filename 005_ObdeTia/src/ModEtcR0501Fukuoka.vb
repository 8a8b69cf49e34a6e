' Fills the "other review items" sheet of an open Excel workbook from a temporary text file. The
' public Sub first picks the sheet name from igSeibikyoku and szgTodo, or hands off to a
' prefecture-specific routine and returns. It then reads each item from tempSjis.txt in the temp
' folder through getItemData, choosing P4_-prefixed keys when bgKani is set, and writes the
' converted text into fixed rows of the form, mostly in column CJ. Multi-digit counts and amounts
' are spread one character per cell by SetStrColNum and SetStrColKingaku, which step across
' columns through GetSzCol. Era choices on the first-permit date are marked by Add二重線, which draws
' line pairs through drawLineExe and advances the shared igKousinShpNum counter.
Imports System.IO

Module ModEtcR0501Fukuoka
    ''' <summary>
    ''' Module-level; each call starts from this name, and a region or prefecture not matched below
    ''' keeps it.
    ''' </summary>
    Private szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"
    ''' <summary>
    ''' 【経審】（１項目）その他の審査項目をエクセル出力　（R4.4.1～)
    ''' </summary>
    Public Sub FenvovexEtcExOutR0501Fukuoka(ByRef objExcel As Object, bVisible As Boolean)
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
                    Case "北海道" ' ｻﾝﾌﾟﾙあり
                        FenvovexEtcExOutH27Hokkaido(objExcel, bVisible)
                        Exit Sub
                    Case "福島県"
                        szgSheetNameOrg = "その他審査項目"   'ｻﾝﾌﾟﾙなし
                    Case "栃木県"
                        FenvovexEtcExOutH28Tochigi(objExcel, bVisible)
                        Exit Sub
                    Case "長野県"
                        FenvovexEtcExOutNagano(objExcel, bVisible)
                        Exit Sub
                    Case "徳島県" ' ｻﾝﾌﾟﾙあり
                        FenvovexEtcExOutH28Tokushima(objExcel, bVisible)
                        Exit Sub
                    Case "富山県"
                        szgSheetNameOrg = "別紙三"
                    Case "福井県", "東京都", "神奈川県"
                        szgSheetNameOrg = "その他の審査項目"   'ｻﾝﾌﾟﾙなし
                    Case "山形県", "愛知県", "山口県"
                        szgSheetNameOrg = "別紙三"
                    Case "青森県", "岩手県", "石川県", "静岡県"
                        szgSheetNameOrg = "その他の審査項目"   'ｻﾝﾌﾟﾙなし
                    Case "秋田県", "茨城県", "大阪府", "三重県", "愛媛県", "滋賀県", "島根県"
                        szgSheetNameOrg = "改正後"          'ｻﾝﾌﾟﾙなし
                    Case "宮城県"
                        szgSheetNameOrg = "別紙３"
                    Case "群馬県", "千葉県", "埼玉県", "山梨県", "岐阜県", "岡山県", "奈良県"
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
                        szgSheetNameOrg = "（別紙三）その他審査項目 （R2.10.1～）"
                    Case "兵庫県"
                        szgSheetNameOrg = "その他の審査項目（別紙３）※R5.1改正後"
                    Case "高知県"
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
                        ' The trailing space is part of the name passed to the sheet lookup below,
                        ' so it must match the workbook's tab exactly.
                        szgSheetNameOrg = "改正後 "
                    Case "鹿児島県"
                        szgSheetNameOrg = "その他審査項目（新様式）"
                End Select
        End Select
        ' This file check sits outside the Try, so a missing file gets its own message and no
        ' sheet is touched.
        Dim szFilePath As String = GetTmpFolder()
        AppendBackslash(szFilePath)
        szFilePath = szFilePath & "tempSjis.txt"
        If File.Exists(szFilePath) = False Then
            MsgBox("ファイルがありません（" & szFilePath & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        Dim sheet As Object = Nothing
        Dim szdata As String = ""
        Dim szKagetsu As String = ""
        Dim szItemName As String = ""
        Dim iRow As Long = 0
        Dim iRowOffset As Integer = 0
        ' iRowOffset shifts only the insurance and young-engineer rows by one for 静岡県; it is reset to 0
        ' before the CPD block.
        If szgTodo = "静岡県" Then
            iRowOffset = 1
        End If
        ' Any exception raised from here on ends in the single generic message in the Catch,
        ' leaving the sheet filled only up to the failing step.
        Try
            ' Looks the sheet up by the name chosen above; the regions and prefectures not listed
            ' there use the default name.
            sheet = objExcel.sheets(szgSheetNameOrg)
            DeleteAddShape(sheet)
            sheet.select()
            Dim MyCI As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", True)
            Dim JpCalendar As System.Globalization.JapaneseCalendar = New System.Globalization.JapaneseCalendar()
            MyCI.DateTimeFormat.Calendar = JpCalendar
            Dim jToday As DateTime = DateAndTime.Now
            ' Only these three prefectures get extra corporation-name cells; every other
            ' prefecture writes nothing here.
            Select Case szgTodo
                Case "静岡県"
                    ' 県の場合、法人名が２箇所あるので、1頁目をセットする。
                    sheet.Range("EP7:GM7").MergeCells = True
                    sheet.Cells(7, "EP") = szgCorp
                Case "三重県"
                    ' 三重県の場合 フリガナの左にも法人名をセットする
                    sheet.Cells(4, "DZ") = "申請者 " & szgCorp
                Case "広島県"
                    ' 広島県の場合 フリガナも法人名をセットする
                    sheet.Cells(6, "EO") = szgCorp
            End Select

            ' 雇用保険 加入の有無
            If bgKani = True Then
                szItemName = "P4_雇用保険"
            Else
                szItemName = "koyoHoken"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 16 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11
            ' 健康保険加入の有無
            If bgKani = True Then
                szItemName = "P4_健康保険"
            Else
                szItemName = "kenkoHoken"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 19 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11
            ' 厚生年金加入の有無
            If bgKani = True Then
                szItemName = "P4_厚生年金"
            Else
                szItemName = "koseNenkin"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 22 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11
            ' 退職金共済加入の有無
            If bgKani = True Then
                szItemName = "P4_退職金共済制度"
            Else
                szItemName = "kentaikyo"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 25 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11
            ' 退職一時金制度採用の有無
            If bgKani = True Then
                szItemName = "P4_退職一時金制度"
            Else
                szItemName = "taishokuichiji"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 28 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11

            ' 法定外労働災害補償制度加入の有無
            If bgKani = True Then
                szItemName = "P4_法定外労働災害補償制度"
            Else
                szItemName = "houteigai"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 31 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11

            ' Row 34 holds four values: the CJ result, the A count in DR, the B count in EY and
            ' the B/A ratio in GF.
            iRow = 34 + iRowOffset
            ' 若年技術職員の存在(継続的育成)
            If bgKani = True Then
                szItemName = "P4_若年技術職員継続的育成"
            Else
                szItemName = "jyakunenkeizoku"
            End If
            szdata = getItemData(szFilePath, szItemName)
            sheet.Cells(iRow, "CJ") = getJyakunenResult(szdata)
            ' The written value shows without underline, whatever the cell's format.
            sheet.Range("CJ" & iRow).Font.Underline = xlUnderlineStyleNone
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11
            'A 
            Dim iJyaku As Integer = 0
            Dim iJyakuB As Integer = 0
            Dim iJyakuC As Integer = 0
            If bgKani = True Then
                szItemName = "P4_技術職員数A"
            Else
                szItemName = "jyakunenA"
            End If
            szdata = getItemData(szFilePath, szItemName)
            If IsNumeric(szdata) = True Then
                ' CInt rounds a decimal string to the nearest integer, with halves going to the
                ' even integer, so "2.5" gives 2.
                iJyaku = CInt(szdata)
            End If
            ' The text format is set before the write, so Excel keeps the string as given instead
            ' of turning it into a number.
            sheet.Range("DR" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "DR") = szdata
            sheet.Range("DR" & iRow).Font.Underline = xlUnderlineStyleNone
            'B
            If bgKani = True Then
                szItemName = "P4_技術職員数B"
            Else
                szItemName = "jyakunenB"
            End If
            szdata = getItemData(szFilePath, szItemName)
            If IsNumeric(szdata) = True Then
                iJyakuB = CInt(szdata)
            End If

            sheet.Range("EY" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "EY") = szdata
            sheet.Range("EY" & iRow).Font.Underline = xlUnderlineStyleNone
            If bgKani = True Then
                szItemName = "P4_JYAKUNENBA"
            Else
                szItemName = "jyakunenBA"
            End If
            szdata = getItemData(szFilePath, szItemName)
            ' Only when no stored ratio exists and A is positive is B/A computed as a percentage
            ' truncated to one decimal. For example, A=7 and B=2 gives 2/7*1000 = 285.71, which
            ' floors to 285 and becomes 28.5. The A > 0 test also keeps the division from running
            ' on a zero count.
            If szdata.Length = 0 And iJyaku > 0 Then
                szdata = Math.Floor(iJyakuB / iJyaku * 1000) / 10
                szdata = dispNumKeta(szdata, 1)
            End If
            sheet.Range("GF" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "GF") = szdata
            sheet.Range("GF" & iRow).Font.Underline = xlUnderlineStyleNone
            ' 若年技術職員の存在(新規若年技術職員育成)
            iRow = 38 + iRowOffset
            If bgKani = True Then
                szItemName = "P4_新規若年技術職員育成"
            Else
                szItemName = "jyakunensinki"
            End If
            szdata = getItemData(szFilePath, szItemName)
            sheet.Cells(iRow, "CJ") = getJyakunenResult(szdata)
            '---------------------
            sheet.Range("CJ" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11
            'B2021080907301
            If bgKani = True Then
                szItemName = "P4_技術職員数C"
            Else
                szItemName = "jyakunenC"
            End If
            szdata = getItemData(szFilePath, szItemName)
            If IsNumeric(szdata) = True Then
                iJyakuC = CInt(szdata)
            End If

            sheet.Range("EY" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "EY") = szdata
            sheet.Range("EY" & iRow).Font.Underline = xlUnderlineStyleNone
            If bgKani = True Then
                szItemName = "P4_JYAKUNENCA"
            Else
                szItemName = "jyakunenCA"
            End If
            szdata = getItemData(szFilePath, szItemName)
            ' The denominator is still the A count. For example, C=1 and A=3 gives 333.33, which
            ' floors to 333 and becomes 33.3.
            If szdata.Length = 0 And iJyaku > 0 Then
                szdata = Math.Floor(iJyakuC / iJyaku * 1000) / 10
                szdata = dispNumKeta(szdata, 1)
            End If
            sheet.Range("GF" & iRow).NumberFormatLocal = "@"
            sheet.Cells(iRow, "GF") = szdata
            sheet.Range("GF" & iRow).Font.Underline = xlUnderlineStyleNone

            iRowOffset = 0
            '---------------------
            iRow = 41 + iRowOffset
            'ＣＰＤ点数
            szItemName = "CPDtani"
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            ' Commas are removed and the value is left-padded to the cell count, so the digits end
            ' in the rightmost cell. For example, "1,234" becomes "    1234", and the four leading
            ' cells receive spaces.
            szdata = szdata.PadLeft(8, " ")
            SetStrColNum(sheet, szdata, "CJ", iRow, 8)

            '外国語型
            szItemName = "CPDeng"
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(6, " ")
            SetStrColNum(sheet, szdata, "FF", iRow, 6)

            iRow = 44 + iRowOffset
            '技術職員数S38.4.1
            szItemName = "CPDginokoujyo"
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(6, " ")
            SetStrColNum(sheet, szdata, "CJ", iRow, 6)
            '技術職員数H20.10.1
            szItemName = "CPDginonum"
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(6, " ")
            SetStrColNum(sheet, szdata, "EE", iRow, 6)
            '技術職員数控除額
            szItemName = "CPDkojyo"
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(6, " ")
            SetStrColNum(sheet, szdata, "GH", iRow, 6)

            '女性の技能労働者
            iRow = 47 + iRowOffset
            ' Like the other items in this section, woman is read by one key whatever bgKani is.
            szItemName = "woman"
            szdata = getItemData(szFilePath, szItemName)
            ' A longer stored value is cut to its first character. Empty and one-character values
            ' pass through unchanged.
            If szdata.Length > 1 Then
                szdata = szdata.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = szdata
            '--------------------
            sheet.Range("CJ" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11

            iRow = 50 + iRowOffset
            ' The literal address matches iRow only because iRowOffset is 0 at this point.
            sheet.Range("CJ50:CL51").MergeCells = True
            ' 次世代認定 plan
            szItemName = "jisedai"
            szdata = getItemData(szFilePath, szItemName)
            If szdata.Length > 1 Then
                szdata = szdata.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = szdata

            '----------------------------------------
            sheet.Range("CJ" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11

            iRow = 53 + iRowOffset
            ' 青年者（29歳以下の社員）雇用の有無
            szItemName = "seishonen"
            szdata = getItemData(szFilePath, szItemName)
            If szdata.Length > 1 Then
                szdata = szdata.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = szdata

            sheet.Range("CJ" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11

            iRow = 56 + iRowOffset
            ' ccus
            szItemName = "ccus"
            szdata = getItemData(szFilePath, szItemName)
            If szdata.Length > 1 Then
                szdata = szdata.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = szdata

            sheet.Range("CJ" & iRow).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11

            ' Row 62 is shared by the business years in CJ, the first-permit date in DV, the
            ' suspension period in EX and its note in GE.
            iRow = 62 + iRowOffset
            ' 営業年数
            If bgKani = True Then
                szItemName = "P4_営業年数"
            Else
                szItemName = "eigyoNensu"
            End If
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(3, " ")
            SetStrCol(sheet, szdata, "CJ", iRow, 0, 3, 4)

            'G208
            ' 初回年月
            Dim bTateClear As Boolean = False
            szdata = getItemData(szFilePath, "hatuKyoka")
            ' Validity is tested on the raw stored value before getWareki converts it. The 民事再生
            ' dates below test the converted text instead.
            If isYukoDate(szdata) = True Then
                szdata = getWareki(szdata, 1)
                If szdata.Length > 2 Then
                    ' For 山形県 no lines are drawn and the era prefix is not removed, so the era
                    ' name stays in the DV text.
                    Select Case szgTodo
                        Case "山形県"
                            ' 山形県は、制度設計全体で不具合のため、二重線しない
                        Case Else
                            ' The two bands that do not belong to the date's era get double lines:
                            ' 昭和 keeps band 0, 平成 keeps band 1 and 令和 keeps band 2. Any other era
                            ' prefix gets no lines and keeps its name.
                            Select Case szdata.Substring(0, 2)
                                Case "昭和"
                                    ' 昭和 年月
                                    Add二重線(sheet, "DQ" & iRow, "DT" & iRow, 1, bTateClear)
                                    Add二重線(sheet, "DQ" & iRow, "DT" & iRow, 2, bTateClear)
                                    szdata = szdata.Replace("昭和", "")
                                Case "平成"
                                    ' 平成 年月
                                    Add二重線(sheet, "DQ" & iRow, "DT" & iRow, 0, bTateClear)
                                    Add二重線(sheet, "DQ" & iRow, "DT" & iRow, 2, bTateClear)
                                    szdata = szdata.Replace("平成", "")
                                Case "令和"
                                    ' 令和 年月
                                    Add二重線(sheet, "DQ" & iRow, "DT" & iRow, 0, bTateClear)
                                    Add二重線(sheet, "DQ" & iRow, "DT" & iRow, 1, bTateClear)
                                    szdata = szdata.Replace("令和", "")
                            End Select
                    End Select

                    ' Trim drops the spaces left where the era name was removed.
                    szdata = Trim(szdata)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "DV") = szdata
                    End Select
                End If
            End If


            ' 休業期間
            'G209
            szdata = getItemData(szFilePath, "kyugyoNen")
            szKagetsu = getItemData(szFilePath, "kyugyoTuki")
            If szdata.Length > 0 Or szKagetsu.Length > 0 Then
                Select Case szgTodo
                    Case Else
                        sheet.Cells(iRow, "EX") = szdata & "　年　" & szKagetsu & "　か月"
                End Select
            End If

            'G210
            szdata = getItemData(szFilePath, "kyugyoBiko")
            ' The cell is written only when a note exists, so an empty note leaves the template
            ' cell as it was.
            If szdata.Length > 0 Then
                sheet.Cells(iRow, "GE") = szdata
            End If

            ' The 民事再生 result goes to CJ, and its three dates go to DV, FC and GJ on the same row.
            iRow = 66 + iRowOffset
            ' 民事再生法 plan
            If bgKani = True Then
                szItemName = "P4_民事再生法"
            Else
                szItemName = "minjiSaisei"
            End If
            szdata = getItemData(szFilePath, szItemName)
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '----------------------------------------
            '【山口県】　和暦の場合は、「平成」を削除する。
            sheet.Cells(iRow, "CJ").font.size = 11
            ' Here getWareki runs before isYukoDate. Only the 平成 and 令和 prefixes are removed, so
            ' any other era name stays in the cell.
            szdata = getItemData(szFilePath, "minjiSaisei1")
            szdata = getWareki(szdata, 1)
            If isYukoDate(szdata) = True Then
                If szdata.Length > 2 Then
                    Select Case szdata.Substring(0, 2)
                        Case "平成"
                            szdata = szdata.Replace("平成", "")
                        Case "令和"
                            szdata = szdata.Replace("令和", "")
                    End Select
                    szdata = Trim(szdata)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "DV") = szdata
                    End Select
                End If
            End If

            ' Same conversion and prefix removal as the first date, written to FC.
            szdata = getItemData(szFilePath, "minjiSaisei2")
            szdata = getWareki(szdata, 1)
            If isYukoDate(szdata) = True Then
                If szdata.Length > 2 Then
                    Select Case szdata.Substring(0, 2)
                        Case "平成"
                            szdata = szdata.Replace("平成", "")
                        Case "令和"
                            szdata = szdata.Replace("令和", "")
                    End Select
                    szdata = Trim(szdata)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "FC") = szdata
                    End Select
                End If
            End If

            ' Same again for the third date, written to GJ.
            szdata = getItemData(szFilePath, "minjiSaisei3")
            szdata = getWareki(szdata, 1)
            If isYukoDate(szdata) = True Then
                If szdata.Length > 2 Then
                    Select Case szdata.Substring(0, 2)
                        Case "平成"
                            szdata = szdata.Replace("平成", "")
                        Case "令和"
                            szdata = szdata.Replace("令和", "")
                    End Select
                    szdata = Trim(szdata)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "GJ") = szdata
                    End Select
                End If
            End If

            ' 防災協定有無
            If bgKani = True Then
                szItemName = "P4_防災協定有無"
            Else
                szItemName = "bosai"
            End If
            szdata = getItemData(szFilePath, szItemName)
            ' These result rows are spaced irregularly (72, 78, 81, 87) to follow the form's
            ' layout; they are not on a fixed step.
            iRow = 72 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '-------------------
            sheet.Cells(iRow, "CJ").font.size = 11

            ' 営業停止　処分の有無
            If bgKani = True Then
                szItemName = "P4_営業停止"
            Else
                szItemName = "eigyoTeisi"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 78 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            ' ------------------------------------------------------------------
            sheet.Cells(iRow, "CJ").font.size = 11
            ' 指示処分
            If bgKani = True Then
                szItemName = "P4_指示処分"
            Else
                szItemName = "sijiShobun"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 81 + iRowOffset
            sheet.Cells(iRow, "CJ") = getHokenResult(szdata)
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11

            '監査の受審状況
            If bgKani = True Then
                szItemName = "P4_監査受審状況"
            Else
                szItemName = "kansa"
            End If
            szdata = getItemData(szFilePath, szItemName)
            iRow = 87 + iRowOffset
            ' Audit status goes through getKansaResult instead of getHokenResult.
            sheet.Cells(iRow, "CJ") = getKansaResult(szdata)
            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11


            '一級経理事務士の保有人数
            If bgKani = True Then
                szItemName = "P4_一級経理事務士"
            Else
                szItemName = "konin"
            End If
            iRow = 90 + iRowOffset
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            ' Padding to four characters lets SetStrColNinzu receive a right-aligned head count.
            szdata = szdata.PadLeft(4, " ")
            SetStrColNinzu(sheet, szdata, "CJ", iRow)

            '二級経理事務士の保有人数
            If bgKani = True Then
                szItemName = "P4_二級経理事務士"
            Else
                szItemName = "nikyu"
            End If
            iRow = 93 + iRowOffset
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(4, " ")
            SetStrColNinzu(sheet, szdata, "CJ", iRow)

            '研究開発費
            iRow = 100 + iRowOffset
            If bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuHekin"
            End If
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(10, " ")
            SetStrColKingaku(sheet, szdata, "CJ", iRow)

            ' In bgKani mode, all three research-cost cells read the same item P4_研究開発費.
            If bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuKijyun"
            End If
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(10, " ")
            ' The value is padded to ten characters before SetStrCol writes it from EL.
            SetStrCol(sheet, szdata, "EL", iRow, 0, 10, 3)

            If bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuPre"
            End If
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(10, " ")
            SetStrCol(sheet, szdata, "FZ", iRow, 0, 10, 3)

            '建設機械台数
            iRow = 107 + iRowOffset
            If bgKani = True Then
                szItemName = "P4_建設機械台数"
            Else
                szItemName = "kikai"
            End If
            szdata = getItemData(szFilePath, szItemName)
            szdata = szdata.Replace(",", "")
            szdata = szdata.PadLeft(3, " ")
            SetStrCol(sheet, szdata, "CJ", iRow, 0, 3, 4)

            '建設業STEP2
            iRow = 113 + iRowOffset
            ' eco21 has no P4_ key and is read the same way whatever bgKani is.
            szItemName = "eco21"
            szdata = getItemData(szFilePath, szItemName)
            If szdata.Length > 1 Then
                szdata = szdata.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = szdata

            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11

            'ISO9001
            iRow = 116 + iRowOffset
            If bgKani = True Then
                szItemName = "P4_ISO9001"
            Else
                szItemName = "iso9001"
            End If
            szdata = getItemData(szFilePath, szItemName)
            If szdata.Length > 1 Then
                szdata = szdata.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = szdata

            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11
            'ISO140001
            iRow = 119 + iRowOffset
            If bgKani = True Then
                szItemName = "P4_ISO14001"
            Else
                szItemName = "iso14001"
            End If
            szdata = getItemData(szFilePath, szItemName)
            If szdata.Length > 1 Then
                szdata = szdata.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = szdata

            '--------------------
            sheet.Cells(iRow, "CJ").font.size = 11

            ' When bVisible is False, the sheet is filled but Excel is left hidden and the sheet
            ' is not activated.
            If bVisible = True Then
                sheet.activate()
                objExcel.visible = True
            End If
        Catch oExcept As Exception
            ' The exception details are discarded; the user sees only this generic message.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Draws two horizontal double lines over the span from the left edge of szRange1 to the right
    ''' edge of szRange2. iIndex picks one of three stacked bands within that span's height.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String, iIndex As Integer, _
                          Optional bNumRow3 As Boolean = False)
        Dim X1 As Integer = 0
        Dim Y1 As Integer = 0
        Dim X2 As Integer = 0
        Dim Y2 As Integer = 0

        Dim iX1 As Integer = 0
        Dim iY1 As Integer = 0
        Dim iX2 As Integer = 0
        Dim iY2 As Integer = 0

        ' 印刷時の位置に影響されないよう、Shape位置計算を修正
        ' 【上記、旧影響例】 セルの高さによって、山形県のコメントの位置がかわる。
        X1 = sheet.Range(szRange1).Left
        Y1 = sheet.Range(szRange1).Top
        ' X2 is a width, not a right edge: it is measured from the left of szRange1 to the right
        ' of szRange2.
        X2 = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - X1
        Y2 = sheet.Range(szRange1).Height

        If bNumRow3 = True Then
            ' With bNumRow3 set, the band height is 1.5 times szRange1's height, and CInt rounds
            ' the result.
            Y2 = CInt(Y2 * (1 + (1 / 2)))
        End If


        iX1 = X1
        iX2 = X1 + X2

        ' 複数行にわたっているとき用?
        iY1 = Y1 + Y2 / 2 - 2
        iY2 = Y1 + Y2 / 2 + 2
        ' Each band is half a height lower than the one before. For example, with Top 500 and
        ' Height 12, band 0 draws at 504/508, band 1 at 510/514 and band 2 at 516/520.
        Select Case iIndex
            Case 0
                '一段目は変更なし
            Case 1
                ' 真ん中
                iY1 = iY1 + Y2 / 2
                iY2 = iY2 + Y2 / 2
            Case 2
                ' 2段目
                iY1 = iY1 + Y2
                iY2 = iY2 + Y2
        End Select

        ' Each call draws two flat lines (same start and end y), so every Add二重線 call adds two
        ' shapes.
        drawLineExe(sheet, iX1, iY1, iX2, iY1)
        drawLineExe(sheet, iX1, iY2, iX2, iY2)

    End Sub

    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' Shapes are drawn only when bgPrintImage is set. Otherwise nothing is added and the
        ' counter is left unchanged.
        If bgPrintImage = True Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str puts a leading space before a positive number, and Trim removes it. For
                ' example, a counter of 4 names the shape "KCSHAPE5".
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

    ''' <summary>
    ''' Writes a ten-character amount one character per cell, starting at szCol and moving right by
    ''' column offsets from GetSzCol.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim j As Integer = 0
        Dim szDan As String = ""
        Dim szSetCol As String = ""

        ' Callers in this module pad to ten characters first, so a string from them is never empty
        ' here.
        If szStr.Length = 0 Then Exit Sub

        With sheet
            Dim kurai As Integer = 0
            ' Only the first ten characters are used, and a value longer than ten has its
            ' rightmost digits dropped.
            For j = 0 To 9
                If szStr.Length >= j Then
                    szDan = szStr.Substring(j, 1)
                Else
                    szDan = ""
                End If
                szSetCol = GetSzCol(szCol, kurai)
                .cells(iRow, szSetCol).Value = szDan
                .cells(iRow, szSetCol).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szSetCol).font.size = 11

                ' After positions 0, 3 and 6, the next cell is 5 columns away instead of 4, so the
                ' offsets run 0, 5, 9, 13, 18, 22, 26, 31, 35, 39.
                Select Case j
                    Case 0, 3, 6
                        kurai = kurai + 5
                    Case Else
                        kurai = kurai + 4
                End Select
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes iNum characters one per cell from szCol, with the same column grouping as
    ''' SetStrColKingaku but for any width.
    ''' </summary>
    Private Sub SetStrColNum(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long, iNum As Long)
        Dim j As Integer = 0
        Dim szDan As String = ""
        Dim szSetCol As String = ""

        If szStr.Length = 0 Then Exit Sub

        With sheet
            Dim kurai As Integer = 0
            ' Only the first iNum characters are written, so a value longer than iNum has its
            ' rightmost digits dropped.
            For j = 0 To iNum - 1
                If szStr.Length >= j Then
                    szDan = szStr.Substring(j, 1)
                Else
                    szDan = ""
                End If
                szSetCol = GetSzCol(szCol, kurai)
                .cells(iRow, szSetCol).Value = szDan
                .cells(iRow, szSetCol).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szSetCol).font.size = 11

                ' The wider step of 5 comes after a character that has 3, 6 or 9 characters to its
                ' right. For iNum=8 the offsets are 0, 4, 9, 13, 17, 22, 26, 30.
                Select Case iNum - (j + 1)
                    Case 3, 6, 9
                        kurai = kurai + 5
                    Case Else
                        kurai = kurai + 4
                End Select
            Next
        End With
    End Sub
End Module
