' Reads labelled items from a tempSjis.txt file in the temp folder and writes them into fixed
' cells of one sheet in an already open Excel workbook. The public routine first picks the sheet
' name from the global bureau and prefecture values, handing a few prefectures to separate
' routines, then fetches each item by key through getItemData and places it row by row.
' Multi-digit numbers are padded and spread one character per cell by SetStrColNum and
' SetStrColKingaku. Era choices are shown by striking out the unused era labels with line pairs
' from Add二重線, which draws through drawLineExe. Shared globals such as igSeibikyoku, szgTodo,
' bgKani, bgPrintImage and the shape counter igKousinShpNum steer the output.
Imports System.IO

Module ModEtcR0501Hirosima

    ''' <summary>
    ''' This name is module-level. Each call starts from this initial name, and a region or
    ''' prefecture with no matching Case keeps it.
    ''' </summary>
    Dim szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"
    '*******************************************************************************
    '*  機能   : Excel出力
    '*******************************************************************************
    Public Sub FenvovexEtcExOutR0501Hirosima(ByRef objExcel As Object, ByVal bVisible As Boolean)

        ' Reset at the start of every call because the field still holds whatever name the
        ' previous call chose.
        szgSheetNameOrg = "様式第二十五号の十一・別紙三"
        ' The name depends first on the bureau kind, then on the region or prefecture text. The
        ' Tochigi, Nagano, Tokushima and Saga cases call their own routines and return at once, so
        ' none of the temp-file reading below runs for them.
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
                        szgSheetNameOrg = "その他審査項目（社会性）"
                    Case "栃木県"
                        Call FenvovexEtcExOutH28Tochigi(objExcel, bVisible)
                        Exit Sub
                    Case "長野県"
                        Call FenvovexEtcExOutNagano(objExcel, bVisible)
                        Exit Sub
                    Case "徳島県"
                        Call FenvovexEtcExOutH28Tokushima(objExcel, bVisible)
                        Exit Sub
                    Case "富山県"
                        szgSheetNameOrg = "別紙三"
                    Case "東京都", "福井県", "神奈川県"
                        szgSheetNameOrg = "その他の審査項目（社会性等）"
                    Case "山形県", "山口県", "愛知県"
                        szgSheetNameOrg = "別紙三"
                    Case "新潟県", "青森県", "福島県", "岩手県", "石川県", "静岡県"
                        szgSheetNameOrg = "その他の審査項目"
                    Case "秋田県", "宮城県", "群馬県", "茨城県", "埼玉県", "千葉県", "大阪府", "山梨県", "岐阜県", "三重県", "岡山県", "愛媛県", "大分県", "滋賀県", "島根県", "高知県", "奈良県"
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
                        szgSheetNameOrg = "（別紙3）その他の審査項目" '27の場合25号様式の
                    Case "宮崎県"
                        szgSheetNameOrg = "R5.1.1改正"
                    Case "佐賀県"
                        Call FenvovexEtcExOutSage(objExcel, bVisible)
                        Exit Sub
                    Case "長崎県"
                        ' The trailing space is part of the name that the sheets lookup uses.
                        szgSheetNameOrg = "改正後 "
                    Case "鹿児島県"
                        szgSheetNameOrg = "その他審査項目（新様式）"

                End Select
        End Select

        ' Every item written below is read from this one file by key, so the path is built once
        ' and passed to each getItemData call.
        Dim szTmpFolder As String
        szTmpFolder = GetTmpFolder()
        AppendBackslash(szTmpFolder)
        szTmpFolder &= "tempSjis.txt"

        ' When the file is missing, only a message is shown and the workbook is left untouched.
        If File.Exists(szTmpFolder) = False Then
            MsgBox("ファイルがありません（" & szTmpFolder & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szVal As String = ""
        Dim szValK As String = ""
        Dim szValH1 As String = ""
        Dim liRow As Long = 0
        ' Row offset for the first block of items: -1 for Hokkaido, +1 for Shizuoka, 0 otherwise.
        ' For example, the employment insurance row 12 becomes 11 for Hokkaido and 13 for
        ' Shizuoka.
        Dim intPlus As Integer = 0

        If szgTodo = "北海道" Then
            intPlus = -1
        ElseIf szgTodo = "静岡県" Then
            intPlus = 1
        End If

        ' Any exception from here on lands in the Catch, including a sheet name that the workbook
        ' does not contain. Cells already written before the failure keep their new values.
        Try

            sheet = objExcel.sheets(szgSheetNameOrg)

            Call DeleteAddShape(sheet)

            sheet.select()

            Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            Dim dtNow As Date
            dtNow = Now

            ' Only these four prefectures get the company name, each in its own cell. Shizuoka
            ' first merges a range so the name spans it.
            If szgTodo = "千葉県" Then
                sheet.Cells(111, "EZ") = szgCorp
            ElseIf szgTodo = "静岡県" Then
                sheet.Range("EP7:GM7").MergeCells = True
                sheet.Cells(7, "EP") = szgCorp
            ElseIf szgTodo = "三重県" Then
                sheet.Cells(4, "DZ") = "申請者 " & szgCorp
            ElseIf szgTodo = "広島県" Then
                sheet.Cells(6, "EO") = szgCorp
            End If


            ' bgKani selects between the "P4_" key set and the plain key set. The target cell is
            ' the same either way.
            If bgKani Then
                szValH1 = "P4_雇用保険"
            Else
                szValH1 = "koyoHoken"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            ' Row comes from a fixed base plus intPlus, e.g. 12 + (-1) = 11 for Hokkaido.
            liRow = 12 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 10

            If bgKani Then
                szValH1 = "P4_健康保険"
            Else
                szValH1 = "kenkoHoken"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 15 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 10

            If bgKani Then
                szValH1 = "P4_厚生年金"
            Else
                szValH1 = "koseNenkin"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 18 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11

            If bgKani Then
                szValH1 = "P4_退職金共済制度"
            Else
                szValH1 = "kentaikyo"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 21 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11

            If bgKani Then
                szValH1 = "P4_退職一時金制度"
            Else
                szValH1 = "taishokuichiji"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 24 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11

            If bgKani Then
                szValH1 = "P4_法定外労働災害補償制度"
            Else
                szValH1 = "houteigai"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 27 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11

            ' Here the row is set before the key is chosen. The ratio cells for section B further
            ' down reuse this row.
            liRow = 30 + intPlus
            If bgKani Then
                szValH1 = "P4_若年技術職員継続的育成"
            Else
                szValH1 = "jyakunenkeizoku"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            sheet.Cells(liRow, "BQ") = getJyakunenResult(szVal)
            sheet.Range("BQ" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(liRow, "BQ").font.size = 11

            Dim iJyakunenA As Integer
            Dim iJyakunenB As Integer
            Dim iJyakunenC As Integer

            'A
            iJyakunenA = 0
            iJyakunenB = 0
            iJyakunenC = 0

            If bgKani Then
                szValH1 = "P4_技術職員数A"
            Else
                szValH1 = "jyakunenA"
            End If
            szVal = getItemData(szTmpFolder, szValH1)

            ' iJyakunenA stays 0 for non-numeric input, so no ratio is computed. A numeric value too
            ' large for Integer makes CInt throw and ends in the Catch.
            If IsNumeric(szVal) Then iJyakunenA = CInt(szVal)

            ' The "@" format makes the cell text, so Excel keeps the value exactly as read instead
            ' of converting it to a number.
            sheet.Range("CX" & liRow).NumberFormatLocal = "@"
            sheet.Cells(liRow, "CX") = szVal
            sheet.Range("CX" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

            If bgKani Then
                szValH1 = "P4_技術職員数B"
            Else
                szValH1 = "jyakunenB"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            ' Like A, B stays 0 when its text is not numeric. A computed ratio is then 0.
            If IsNumeric(szVal) Then iJyakunenB = CInt(szVal)

            sheet.Range("EE" & liRow).NumberFormatLocal = "@"
            sheet.Cells(liRow, "EE") = szVal
            sheet.Range("EE" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

            If bgKani Then
                szValH1 = "P4_JYAKUNENBA"
            Else
                szValH1 = "jyakunenBA"
            End If
            szVal = getItemData(szTmpFolder, szValH1)

            ' A ratio found in the file is written as is. The ratio is computed only when that
            ' text is empty and A is positive, which also avoids dividing by zero.
            If szVal.Length = 0 And iJyakunenA > 0 Then
                ' Percentage truncated to one decimal: B=3, A=7 gives 0.42857 × 1000 = 428.57,
                ' floor 428, then 42.8. Truncation, not rounding, so 2/3 gives 66.6. The Double is
                ' stored into the String variable by implicit conversion.
                szVal = Math.Floor(iJyakunenB / iJyakunenA * 1000) / 10 '⇒データなしの場合は計算
                szVal = dispNumKeta(szVal, 1)
            End If
            sheet.Range("FL" & liRow).NumberFormatLocal = "@"
            sheet.Cells(liRow, "FL") = szVal
            sheet.Range("FL" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

            'C 
            liRow = 34 + intPlus
            ' Section C uses base row 34, still shifted by intPlus.
            If bgKani Then
                szValH1 = "P4_新規若年技術職員育成"
            Else
                szValH1 = "jyakunensinki"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            sheet.Cells(liRow, "BQ") = getJyakunenResult(szVal)
            sheet.Range("BQ" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(liRow, "BQ").font.size = 11

            'C　実績が無く、Ｂのみの入力が可能なため、ここでは99.9にならなくても良し

            If bgKani Then
                szValH1 = "P4_技術職員数C"
            Else
                szValH1 = "jyakunenC"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            ' C is parsed the same way. Its ratio below still divides by A, not by B.
            If IsNumeric(szVal) Then iJyakunenC = CInt(szVal)


            sheet.Range("EE" & liRow).NumberFormatLocal = "@"
            sheet.Cells(liRow, "EE") = szVal
            sheet.Range("EE" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

            If bgKani Then
                szValH1 = "P4_JYAKUNENCA"
            Else
                szValH1 = "jyakunenCA"
            End If
            szVal = getItemData(szTmpFolder, szValH1)


            ' Same formula with C over A, e.g. C=1, A=4 gives 250 / 10 = 25.
            If szVal.Length = 0 And iJyakunenA > 0 Then
                szVal = Math.Floor(iJyakunenC / iJyakunenA * 1000) / 10 '⇒データなしの場合は計算
                szVal = dispNumKeta(szVal, 1)
            End If

            sheet.Range("FL" & liRow).NumberFormatLocal = "@"
            sheet.Cells(liRow, "FL") = szVal
            sheet.Range("FL" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

            ' From here on the rows are the same for every prefecture; only the rows above were
            ' shifted.
            intPlus = 0

            liRow = 38 + intPlus
            ' The CPD keys have no bgKani variant.
            szValH1 = "CPDtani"
            szVal = getItemData(szTmpFolder, szValH1)
            ' Commas are removed and the text is left-padded so the digits right-align into the
            ' fixed cell count. For example, "1,234" becomes "    1234", filling the last four of
            ' eight cells. PadLeft does not shorten longer text, and only the first eight
            ' characters are written.
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(8, " ")
            Call SetStrColNum(sheet, szVal, "BQ", liRow, 8)

            szValH1 = "CPDeng"
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(6, " ")
            Call SetStrColNum(sheet, szVal, "EM", liRow, 6)

            liRow = 42 + intPlus
            szValH1 = "CPDginokoujyo"
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(6, " ")
            Call SetStrColNum(sheet, szVal, "BQ", liRow, 6)

            szValH1 = "CPDginonum"
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(6, " ")
            Call SetStrColNum(sheet, szVal, "DL", liRow, 6)

            szValH1 = "CPDkojyo"
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(6, " ")
            Call SetStrColNum(sheet, szVal, "FJ", liRow, 6)

            liRow = 46 + intPlus
            szValH1 = "woman"
            szVal = getItemData(szTmpFolder, szValH1)
            ' Only the first character is kept, e.g. "12" is written as "1".
            If szVal.Length > 1 Then
                szVal = szVal.Substring(0, 1) '他県でデータが２桁の場合
            End If
            sheet.Cells(liRow, "BQ") = szVal
            sheet.Range("BQ" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(liRow, "BQ").font.size = 11

            liRow = 49 + intPlus
            szValH1 = "jisedai"
            szVal = getItemData(szTmpFolder, szValH1)
            If szVal.Length > 1 Then
                szVal = szVal.Substring(0, 1) '他県でデータが２桁の場合
            End If
            sheet.Cells(liRow, "BQ") = szVal
            sheet.Range("BQ" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(liRow, "BQ").font.size = 11

            liRow = 52 + intPlus
            szValH1 = "seishonen"
            szVal = getItemData(szTmpFolder, szValH1)
            If szVal.Length > 1 Then
                szVal = szVal.Substring(0, 1) '他県でデータが２桁の場合
            End If
            sheet.Cells(liRow, "BQ") = szVal
            sheet.Range("BQ" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(liRow, "BQ").font.size = 11

            liRow = 55 + intPlus
            szValH1 = "ccus"
            szVal = getItemData(szTmpFolder, szValH1)
            If szVal.Length > 1 Then
                szVal = szVal.Substring(0, 1) '他県でデータが２桁の場合
            End If
            sheet.Cells(liRow, "BQ") = szVal
            sheet.Range("BQ" & liRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(liRow, "BQ").font.size = 11

            ' The business-years row 62 is written before the row-61 items below. The order of
            ' these writes does not matter.
            liRow = 62 + intPlus
            If bgKani Then
                szValH1 = "P4_営業年数"
            Else
                szValH1 = "eigyoNensu"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(3, " ")
            Call SetStrCol(sheet, szVal, "BQ", liRow, 0, 3, 4)

            Dim bNumRow3 As Boolean

            ' For these prefectures the era labels take three text lines, so Add二重線 stretches the
            ' line spacing by 1.5.
            bNumRow3 = False
            If szgTodo = "千葉県" OrElse szgTodo = "新潟県" OrElse szgTodo = "静岡県" OrElse szgTodo = "広島県" OrElse szgTodo = "沖縄県" Then
                bNumRow3 = True
            End If


            liRow = 61 + intPlus
            szVal = getItemData(szTmpFolder, "hatuKyoka")
            ' The raw value is validated before conversion. The length test makes the
            ' two-character prefix check below safe.
            If isYukoDate(szVal) Then
                szVal = getWareki(szVal, 1)
                If szVal.Length > 2 Then
                    ' For Yamagata no lines are drawn and the era name is not removed, so the full
                    ' converted text goes into CT.
                    If szgTodo = "山形県" Then '26年様式（令和のみの場合）
                    ElseIf szVal.Substring(0, 2) = "昭和" Then
                        ' Each era keeps its own label and strikes out the other two: Showa keeps
                        ' index 0, Heisei keeps 1, Reiwa keeps 2. Index 0 is the top line pair in
                        ' Add二重線.
                        Call Add二重線(sheet, "CO" & liRow, "CS" & liRow, 1, bNumRow3)
                        Call Add二重線(sheet, "CO" & liRow, "CS" & liRow, 2, bNumRow3)
                        szVal = szVal.Replace("昭和", "")
                    ElseIf szVal.Substring(0, 2) = "平成" Then
                        Call Add二重線(sheet, "CO" & liRow, "CS" & liRow, 0, bNumRow3)
                        Call Add二重線(sheet, "CO" & liRow, "CS" & liRow, 2, bNumRow3)
                        szVal = szVal.Replace("平成", "")
                    ElseIf szVal.Substring(0, 2) = "令和" Then
                        Call Add二重線(sheet, "CO" & liRow, "CS" & liRow, 0, bNumRow3)
                        Call Add二重線(sheet, "CO" & liRow, "CS" & liRow, 1, bNumRow3)
                        szVal = szVal.Replace("令和", "")
                    End If
                    szVal = Trim(szVal)
                    ' Both branches write the same cell with the same value.
                    If szgTodo = "山形県" Then
                        '26年様式（令和のみの場合） 二重線を入れず、黒字で出力
                        sheet.Cells(liRow, "CT") = szVal
                    Else
                        sheet.Cells(liRow, "CT") = szVal
                    End If
                End If
            End If

            szVal = getItemData(szTmpFolder, "kyugyoNen")
            szValK = getItemData(szTmpFolder, "kyugyoTuki")
            If szVal.Length > 0 Or szValK.Length > 0 Then
                sheet.Cells(liRow, "DV") = szVal & "　年　" & szValK & "　か月"
            End If
            szVal = getItemData(szTmpFolder, "kyugyoBiko")
            If szVal.Length > 0 Then
                sheet.Cells(liRow, "FC") = szVal
            End If

            liRow = 66 + intPlus
            If bgKani Then
                szValH1 = "P4_民事再生法"
            Else
                szValH1 = "minjiSaisei"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11
            ' Unlike the permit date, this value is converted first and isYukoDate then checks the
            ' converted text. Only the Heisei and Reiwa prefixes are removed; other eras stay in
            ' the text.
            szVal = getItemData(szTmpFolder, "minjiSaisei1")
            szVal = getWareki(szVal, 1)
            If isYukoDate(szVal) AndAlso szVal.Length > 2 Then
                If szVal.Substring(0, 2) = "平成" Then
                    szVal = szVal.Replace("平成", "")
                ElseIf szVal.Substring(0, 2) = "令和" Then
                    szVal = szVal.Replace("令和", "")
                End If
                szVal = Trim(szVal)
                sheet.Cells(liRow, "CT") = szVal
            End If

            ' Same steps for the second and third dates, which go to EA and FH on the same row as
            ' the first date's CT.
            szVal = getItemData(szTmpFolder, "minjiSaisei2")
            szVal = getWareki(szVal, 1)
            If isYukoDate(szVal) AndAlso szVal.Length > 2 Then
                If szVal.Substring(0, 2) = "平成" Then
                    szVal = szVal.Replace("平成", "")
                ElseIf szVal.Substring(0, 2) = "令和" Then
                    szVal = szVal.Replace("令和", "")
                End If
                szVal = Trim(szVal)
                sheet.Cells(liRow, "EA") = szVal
            End If
            szVal = getItemData(szTmpFolder, "minjiSaisei3")
            szVal = getWareki(szVal, 1)
            If isYukoDate(szVal) AndAlso szVal.Length > 2 Then
                If szVal.Substring(0, 2) = "平成" Then
                    szVal = szVal.Replace("平成", "")
                ElseIf szVal.Substring(0, 2) = "令和" Then
                    szVal = szVal.Replace("令和", "")
                End If
                szVal = Trim(szVal)
                sheet.Cells(liRow, "FH") = szVal
            End If

            If bgKani Then
                szValH1 = "P4_防災協定有無"
            Else
                szValH1 = "bosai"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 72 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11

            If bgKani Then
                szValH1 = "P4_営業停止"
            Else
                szValH1 = "eigyoTeisi"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 78 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11

            If bgKani Then
                szValH1 = "P4_指示処分"
            Else
                szValH1 = "sijiShobun"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 81 + intPlus
            sheet.Cells(liRow, "BQ") = getHokenResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11

            If bgKani Then
                szValH1 = "P4_監査受審状況"
            Else
                szValH1 = "kansa"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            liRow = 87 + intPlus
            ' The audit item is mapped with getKansaResult instead of getHokenResult.
            sheet.Cells(liRow, "BQ") = getKansaResult(szVal)
            sheet.Cells(liRow, "BQ").font.size = 11

            If bgKani Then
                szValH1 = "P4_一級経理事務士"
            Else
                szValH1 = "konin"
            End If
            ' The row is set after the key here, unlike most items above.
            liRow = 90 + intPlus

            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(4, " ")
            ' Padded to four characters before SetStrColNinzu places it.
            Call SetStrColNinzu(sheet, szVal, "BQ", liRow)

            If bgKani Then
                szValH1 = "P4_二級経理事務士"
            Else
                szValH1 = "nikyu"
            End If
            liRow = 93 + intPlus

            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(4, " ")
            Call SetStrColNinzu(sheet, szVal, "BQ", liRow)

            liRow = 100 + intPlus
            If bgKani Then
                szValH1 = "P4_研究開発費"
            Else
                szValH1 = "kenkyuHekin"
            End If
            ' Padded to ten characters because SetStrColKingaku always writes exactly ten cells.
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(10, " ")
            Call SetStrColKingaku(sheet, szVal, "BQ", liRow)

            ' In bgKani mode the same key feeds all three research-cost cells on this row.
            If bgKani Then
                szValH1 = "P4_研究開発費"
            Else
                szValH1 = "kenkyuKijyun"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(10, " ")
            Call SetStrCol(sheet, szVal, "DS", liRow, 0, 10, 3)

            If bgKani Then
                szValH1 = "P4_研究開発費"
            Else
                szValH1 = "kenkyuPre"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(10, " ")
            Call SetStrCol(sheet, szVal, "FG", liRow, 0, 10, 3)

            liRow = 107 + intPlus
            If bgKani Then
                szValH1 = "P4_建設機械台数"
            Else
                szValH1 = "kikai"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            szVal = szVal.Replace(",", "")
            szVal = szVal.PadLeft(3, " ")
            Call SetStrCol(sheet, szVal, "BQ", liRow, 0, 3, 4)

            liRow = 113 + intPlus
            ' eco21 has no bgKani variant and is cut to one character like the other single-digit
            ' items.
            szValH1 = "eco21"
            szVal = getItemData(szTmpFolder, szValH1)
            If szVal.Length > 1 Then
                szVal = szVal.Substring(0, 1) '他県でデータが２桁の場合
            End If
            sheet.Cells(liRow, "BQ") = szVal
            sheet.Cells(liRow, "BQ").font.size = 11

            liRow = 116 + intPlus
            If bgKani Then
                szValH1 = "P4_ISO9001"
            Else
                szValH1 = "iso9001"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            If szVal.Length > 1 Then
                szVal = szVal.Substring(0, 1) '他県でデータが２桁の場合
            End If
            sheet.Cells(liRow, "BQ") = szVal
            sheet.Cells(liRow, "BQ").font.size = 11

            liRow = 119 + intPlus
            If bgKani Then
                szValH1 = "P4_ISO14001"
            Else
                szValH1 = "iso14001"
            End If
            szVal = getItemData(szTmpFolder, szValH1)
            If szVal.Length > 1 Then
                szVal = szVal.Substring(0, 1) '他県でデータが２桁の場合
            End If
            sheet.Cells(liRow, "BQ") = szVal
            sheet.Cells(liRow, "BQ").font.size = 11

            ' The sheet is activated and Excel shown only on request; otherwise the application's
            ' visibility is left unchanged.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch oExcept As System.Exception

            ' Every exception gets this same message, and the routine returns without rethrowing.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub

        End Try

    End Sub

    '******************************************************************************
    '** 機能 二重線を入る
    '** 入力 szRange1 　（左上）
    '**    : szRange2   （右下）
    '******************************************************************************
    Private Sub Add二重線(ByRef sheet As Object, _
                           ByVal szRange1 As String, _
                           ByVal szRange2 As String, ByVal iIndex As Integer, _
                           Optional bNumRow3 As Boolean = False)

        'bNumRow3 ⇒　文字が3行記載の場合の二重線

        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0

        Dim x1HT As Integer = 0
        Dim x2HT As Integer = 0
        Dim y1HT As Integer = 0
        Dim y2HT As Integer = 0

        ' Positions are in sheet points taken from the ranges. Assigning them to Integer rounds
        ' them.
        x1 = sheet.Range(szRange1).Left
        y1 = sheet.Range(szRange1).Top
        ' Width from the left edge of the first range to the right edge of the second, so the
        ' lines span both ranges.
        x2 = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - x1
        ' Only the first range's height is used as the text line height.
        y2 = sheet.Range(szRange1).Height

        If bNumRow3 Then
            ' Stretches the spacing for three-line labels. Integer assignment rounds the result,
            ' e.g. 13 × 1.5 = 19.5 becomes 20.
            y2 = y2 * 1.5
        End If

        ' The pair of lines sits 4 points apart, centred half a line height below the top of the
        ' range.
        x1HT = x1
        x2HT = x1 + x2
        y1HT = y1 + y2 / 2 - 2
        y2HT = y1 + y2 / 2 + 2

        ' Each index moves the pair down by half a line height. With top 100 and height 12, index
        ' 0 gives lines at 104 and 108, index 1 at 110 and 114, and index 2 at 116 and 120.
        Select Case iIndex
            Case 1
                y1HT = y1HT + y2 / 2
                y2HT = y2HT + y2 / 2
            Case 2
                y1HT = y1HT + y2
                y2HT = y2HT + y2
        End Select

        Call drawLineExe(sheet, x1HT, y1HT, x2HT, y1HT)
        Call drawLineExe(sheet, x1HT, y2HT, x2HT, y2HT)
    End Sub


    '********************************************************************
    '** 処理名   : 線　実処理⇒印刷対象フラグがある場合に実施表示する
    '** 機能     : 線をエクセルシートへ書き込む
    '** 引数     : sheet   　  エクセルシート
    '**             x1 , y1     始点位置
    '**             x2 , y2     終点位置
    '********************************************************************
    Private Sub drawLineExe(ByRef sheet As Object, _
                             ByVal x1 As Integer, _
                             ByVal y1 As Integer, _
                             ByVal x2 As Integer, _
                             ByVal y2 As Integer)

        ' Without bgPrintImage nothing is drawn and the shape counter is not advanced.
        If bgPrintImage Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' The name uses the counter plus one. Trim removes the leading space Str adds to
                ' positive numbers, so counter 4 gives "KCSHAPE5".
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))

                .Line.Visible = True
            End With

            ' Advanced after naming, so each drawn line gets the next number in the shared
            ' counter.
            igKousinShpNum = igKousinShpNum + 1

        End If

    End Sub

    '*******************************************************************************
    '*  機能   : 文字列設定処理
    '*  引数   : Sheet    対象シート
    '          szStr    設定する文字列
    '          szCol    出力先頭列
    '          lirow    出力行
    '*******************************************************************************
    Private Sub SetStrColKingaku(ByRef sheet As Object, _
                        ByVal szStr As String, _
                         ByVal szCol As String, _
                         ByVal iRow As Long)
        '千、百、十、一、⇒感じ 
        '千、百、十、億、千、百、十、百万、十万、万、千、百、十、一、⇒金額
        Dim i As Integer = 0
        Dim szC As String = ""
        Dim szCellNAme As String = ""
        Dim j As Integer = 0

        ' Empty text writes nothing, so the target cells keep their previous contents.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            j = 0
            ' Always ten cells, which is why callers pad to ten characters. Longer text is cut to
            ' its first ten characters.
            For i = 0 To 9
                If szStr.Length >= i Then
                    szC = szStr.Substring(i, 1)
                Else
                    szC = ""
                End If
                ' The cell column comes from GetSzCol, given the start column and the running
                ' offset j.
                szCellNAme = GetSzCol(szCol, j)
                .cells(iRow, szCellNAme).Value = szC
                .cells(iRow, szCellNAme).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

                .Cells(iRow, szCellNAme).font.size = 11

                ' Offsets come out as 0, 5, 9, 13, 18, 22, 26, 31, 35, 39. The wider step follows
                ' the 1st, 4th and 7th characters, which adds space before each three-digit group
                ' counted from the right.
                If i = 0 OrElse i = 3 OrElse i = 6 Then
                    j = j + 5
                Else
                    j = j + 4
                End If
            Next
        End With

    End Sub

    '*******************************************************************************
    '*  機能   : 文字列設定処理
    '*  引数   : Sheet    対象シート
    '          szStr    設定する文字列
    '          szCol    出力先頭列
    '          lirow    出力行
    '*******************************************************************************
    Private Sub SetStrColNum(ByRef sheet As Object, _
                            ByVal szStr As String, _
                             ByVal szCol As String, _
                             ByVal iRow As Long, _
                             ByVal iNum As Long)
        Dim i As Integer = 0
        Dim szC As String = ""
        Dim szCellNAme As String = ""
        Dim j As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If


        With sheet
            j = 0
            ' Writes exactly iNum cells. Callers pad the text to this width so digits right-align.
            For i = 0 To iNum - 1
                If szStr.Length >= i Then
                    szC = szStr.Substring(i, 1)
                Else
                    szC = ""
                End If
                szCellNAme = GetSzCol(szCol, j)
                .cells(iRow, szCellNAme).Value = szC
                .cells(iRow, szCellNAme).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
                .Cells(iRow, szCellNAme).font.size = 11

                ' The wider step follows the character that is 3, 6 or 9 places from the right
                ' end. For iNum 8 the offsets are 0, 4, 9, 13, 17, 22, 26, 30; for iNum 6 they are
                ' 0, 4, 8, 13, 17, 21.
                If iNum - i - 1 = 3 OrElse iNum - i - 1 = 6 OrElse iNum - i - 1 = 9 Then
                    j = j + 5
                Else
                    j = j + 4
                End If

            Next
        End With

    End Sub

End Module
