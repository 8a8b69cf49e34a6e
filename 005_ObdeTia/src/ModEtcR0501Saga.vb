''' <summary>
''' Fills the worksheet named by szgSheetNameOrg, reached through objExcel, from a temporary text
''' file of keyed items. The main routine builds the file path and stops with a message if the file
''' is absent. Otherwise, for each item it picks a key (P4_ Japanese keys when ModMain.bgKani is
''' set, short romanized keys otherwise), reads the value with ModExcel.getItemData, converts or
''' pads it, and writes it to fixed rows and columns. Counts and amounts are spread one character
''' per cell by the SetStrCol helpers. Era dates lose their era name, while Add二重線 and drawLineExe
''' strike out the unused era labels with pairs of line shapes numbered from the shared
''' ModMain.igKousinShpNum counter.
''' </summary>
Module ModEtcR0501Saga
    ''' <summary>
    ''' Sheet looked up by name in FenvovexEtcExOutR0501Saga; if the workbook has no sheet with
    ''' exactly this name the lookup raises an error, which ends in the Catch message.
    ''' </summary>
    Private szgSheetNameOrg As String = "その他審査項目（別紙三）"

    'その他出力（R0501佐賀県）
    Public Sub FenvovexEtcExOutR0501Saga(ByRef objExcel As Object, bVisible As Boolean)
        'SJISテキストファイルパス
        Dim szFilePath As String = ModFolder.GetTmpFolder
        ' The folder path is joined to the fixed name tempSjis.txt, and every getItemData call
        ' below reads from this one file by key.
        ModFolder.AppendBackslash(szFilePath)
        szFilePath = szFilePath & "tempSjis.txt"
        'SJISテキストファイル存在チェック
        If Not System.IO.File.Exists(szFilePath) Then
            ' A missing file returns here before Excel is touched, so the sheet keeps whatever it
            ' held before.
            MsgBox("ファイルがありません（" & szFilePath & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szItem As String = ""   'テキストファイルから取得した項目
        Dim szDate2 As String = ""  'テキストファイルから取得した日付（月）
        Dim szKey As String = ""    'キー文字列
        Dim iRow As Long = 0    'エクセル行
        ' Every row below is a fixed base plus this offset; it starts at 0, and its only other
        ' assignment, in the 佐賀県 branch, also sets 0, so rows land on the base values as written.
        Dim iRowOffset As Integer = 0     '一時的な可視フラグ 0:既存ファイル 1:選択２表示 日決調等
        Dim idt As Date

        ' Any error raised while writing, such as a missing sheet, is caught once at the end, and
        ' cells already written before the error stay filled.
        Try
            'エクセルシート識別
            sheet = objExcel.sheets(szgSheetNameOrg)

            '既存の作図シェイプを削除
            ModExcel.DeleteAddShape(sheet)

            ' Inside this block cells are addressed as (row, column letter), and Range strings
            ' join the column letter to the row number, e.g. "BP" & 11 gives BP11.
            With sheet
                '指定したシートを選択状態にする
                .select()


                Dim objci As New System.Globalization.CultureInfo("ja-JP", True)
                objci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                idt = Now


                '損害保険（雇用保険）
                If ModMain.bgKani Then
                    szKey = "P4_雇用保険"
                Else
                    szKey = "koyoHoken"
                End If
                ' Same pattern for each insurance item: choose the key by bgKani, fetch the text,
                ' map it with getHokenResult and write it to column BP; the rows step by three
                ' (11, 14, 17, 20, 23, 26).
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 11 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                '損害保険（健康保険）
                If ModMain.bgKani Then
                    szKey = "P4_健康保険"
                Else
                    szKey = "kenkoHoken"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 14 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                '損害保険（厚生年金）
                If ModMain.bgKani Then
                    szKey = "P4_厚生年金"
                Else
                    szKey = "koseNenkin"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 17 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                '退職金共済制度
                If ModMain.bgKani Then
                    szKey = "P4_退職金共済制度"
                Else
                    szKey = "kentaikyo"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 20 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                '退職一時金制度
                If ModMain.bgKani Then
                    szKey = "P4_退職一時金制度"
                Else
                    szKey = "taishokuichiji"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 23 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                '法定外労働災害補償制度
                If ModMain.bgKani Then
                    szKey = "P4_法定外労働災害補償制度"
                Else
                    szKey = "houteigai"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 26 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                '若年技術職員継続的育成
                iRow = 29 + iRowOffset
                If ModMain.bgKani Then
                    szKey = "P4_若年技術職員継続的育成"
                Else
                    szKey = "jyakunenkeizoku"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                ' The two young-staff items use getJyakunenResult instead of getHokenResult for
                ' their column BP answer.
                .Cells(iRow, "BP") = ModEtc.getJyakunenResult(szItem)
                ' The underline is cleared after each value is written.
                .Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone
                ' Counts A, B and C are kept as integers only for the ratio fallbacks below; each
                ' stays 0 when its text is empty or not numeric.
                Dim iJyakunenA As Integer = 0
                Dim iJyakunenB As Integer = 0
                Dim iJyakunenC As Integer = 0
                If ModMain.bgKani Then
                    szKey = "P4_技術職員数A"
                Else
                    szKey = "jyakunenA"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                ' Only numeric text updates the integer, but the raw text is written to the cell
                ' either way, so a non-numeric entry still appears on the sheet.
                If IsNumeric(szItem) Then iJyakunenA = CInt(szItem)
                ' Text format "@" is set before writing so Excel keeps the value as the file gave
                ' it instead of converting it to a number.
                .Range("CW" & iRow).NumberFormatLocal = "@"
                .Cells(iRow, "CW") = szItem
                .Range("CW" & iRow).Font.Underline = xlUnderlineStyleNone
                If ModMain.bgKani Then
                    szKey = "P4_技術職員数B"
                Else
                    szKey = "jyakunenB"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                If IsNumeric(szItem) Then iJyakunenB = CInt(szItem)
                .Range("ED" & iRow).NumberFormatLocal = "@"
                .Cells(iRow, "ED") = szItem
                .Range("ED" & iRow).Font.Underline = xlUnderlineStyleNone
                If ModMain.bgKani Then
                    szKey = "P4_JYAKUNENBA"
                Else
                    szKey = "jyakunenBA"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                ' The ratio is computed only when the file gives no ratio and A is above zero,
                ' which also keeps A from being a divisor of 0. Example: B = 3, A = 7 gives
                ' 3/7*1000 = 428.57, Floor 428, /10 = 42.8, which is then passed to dispNumKeta
                ' with 1.
                If szItem.Length = 0 And iJyakunenA > 0 Then
                    szItem = Math.Floor(iJyakunenB / iJyakunenA * 1000) / 10
                    szItem = ModString.dispNumKeta(szItem, 1)
                End If
                .Range("FK" & iRow).NumberFormatLocal = "@"
                .Cells(iRow, "FK") = szItem
                .Range("FK" & iRow).Font.Underline = xlUnderlineStyleNone
                ' The new young-staff line sits on row 33, and its count C goes to column ED like
                ' B above.
                iRow = 33 + iRowOffset
                '新規若年技術職員育成
                If ModMain.bgKani Then
                    szKey = "P4_新規若年技術職員育成"
                Else
                    szKey = "jyakunensinki"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                .Cells(iRow, "BP") = ModEtc.getJyakunenResult(szItem)
                .Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone
                If ModMain.bgKani Then
                    szKey = "P4_技術職員数C"
                Else
                    szKey = "jyakunenC"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                If IsNumeric(szItem) Then iJyakunenC = CInt(szItem)
                .Range("ED" & iRow).NumberFormatLocal = "@"
                .Cells(iRow, "ED") = szItem
                .Range("ED" & iRow).Font.Underline = xlUnderlineStyleNone
                If ModMain.bgKani Then
                    szKey = "P4_JYAKUNENCA"
                Else
                    szKey = "jyakunenCA"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                ' Same fallback as for B, but C over A; it relies on iJyakunenA already having
                ' been read above, so that block must run first.
                If szItem.Length = 0 And iJyakunenA > 0 Then
                    szItem = Math.Floor(iJyakunenC / iJyakunenA * 1000) / 10
                    szItem = ModString.dispNumKeta(szItem, 1)
                End If
                .Range("FK" & iRow).NumberFormatLocal = "@"
                .Cells(iRow, "FK") = szItem
                .Range("FK" & iRow).Font.Underline = xlUnderlineStyleNone

                'ＣＰＤ単位取得数・技能レベル向上者数
                Dim bNumRow3 As Boolean
                ' Only 佐賀県 writes the CPD and skill rows; 愛知県 has an empty branch and any other
                ' prefecture matches no case, so rows 36 and 39 stay untouched for them.
                Select Case ModMain.szgTodo
                    Case "愛知県"
                    Case "佐賀県"
                        iRowOffset = 0
                        iRow = 36 + iRowOffset
                        szKey = "CPDtani"
                        szItem = ModExcel.getItemData(szFilePath, szKey)
                        ' Commas are removed and the text is left-padded to the cell count so
                        ' digits right-align, e.g. "1,234" becomes "1234" and then "    1234" for
                        ' the eight cells at BP.
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(8, " "c)
                        ' SetStrColNum puts one character per cell starting at BP; leading pad
                        ' spaces fill the leftmost cells.
                        SetStrColNum(sheet, szItem, "BP", iRow, 8)
                        szKey = "CPDeng"
                        szItem = ModExcel.getItemData(szFilePath, szKey)
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(6, " "c)
                        SetStrColNum(sheet, szItem, "EN", iRow, 6)
                        iRow = 39 + iRowOffset
                        szKey = "CPDginokoujyo"
                        szItem = ModExcel.getItemData(szFilePath, szKey)
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(6, " "c)
                        SetStrColNum(sheet, szItem, "BP", iRow, 6)
                        szKey = "CPDginonum"
                        szItem = ModExcel.getItemData(szFilePath, szKey)
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(6, " "c)
                        SetStrColNum(sheet, szItem, "DL", iRow, 6)
                        szKey = "CPDkojyo"
                        szItem = ModExcel.getItemData(szFilePath, szKey)
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(6, " "c)
                        SetStrColNum(sheet, szItem, "FK", iRow, 6)
                End Select

                '女性活躍推進
                iRow = 42 + iRowOffset
                szKey = "woman"
                szItem = ModExcel.getItemData(szFilePath, szKey)
                ' Only the first character of the answer is kept for these single-cell flags, e.g.
                ' a longer value like "1 有" is reduced to "1".
                If szItem.Length > 1 Then
                    szItem = szItem.Substring(0, 1)
                End If
                .Cells(iRow, "BP") = szItem
                .Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone
                '次世代育成支援
                iRow = 45 + iRowOffset
                szKey = "jisedai"
                szItem = ModExcel.getItemData(szFilePath, szKey)
                If szItem.Length > 1 Then
                    szItem = szItem.Substring(0, 1)
                End If
                .Cells(iRow, "BP") = szItem
                .Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone

                '青少年雇用促進
                iRow = 48 + iRowOffset
                szKey = "seishonen"
                szItem = ModExcel.getItemData(szFilePath, szKey)
                If szItem.Length > 1 Then
                    szItem = szItem.Substring(0, 1)
                End If
                .Cells(iRow, "BP") = szItem
                .Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone

                '建設キャリアアップシステム
                iRow = 51 + iRowOffset
                szKey = "ccus"
                szItem = ModExcel.getItemData(szFilePath, szKey)
                If szItem.Length > 1 Then
                    szItem = szItem.Substring(0, 1)
                End If
                .Cells(iRow, "BP") = szItem
                .Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone

                ' Row 56 holds the business years, the first licence date and the suspension
                ' period.
                iRow = 56 + iRowOffset
                '建設業の営業年数
                If ModMain.bgKani Then
                    szKey = "P4_営業年数"
                Else
                    szKey = "eigyoNensu"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                szItem = szItem.Replace(",", "")
                szItem = szItem.PadLeft(3, " "c)
                ' Years are padded to three characters before SetStrCol spreads them from BP.
                ModEtc.SetStrCol(sheet, szItem, "BP", iRow, 0, 3, 4)

                '秋田県　建設業の営業年数、目標基準A・B、自己実績金額、売上高に占める割合の最後に年月を追加
                bNumRow3 = False
                Select Case ModMain.szgTodo
                    Case "千葉県", "新潟県", "静岡県", "沖縄県"
                        bNumRow3 = True
                End Select
                ' For this date, validity is checked on the raw text before converting to Japanese
                ' era form with getWareki.
                szItem = ModExcel.getItemData(szFilePath, "hatuKyoka")
                If ModExcel.isYukoDate(szItem) Then
                    szItem = ModDateCommon.getWareki(szItem, 1)
                    ' The length check makes the two-character era prefix read by Substring(0, 2)
                    ' below always available.
                    If szItem.Length > 2 Then
                        ' For 山形県 the branch is empty: no lines are drawn and the era name is not
                        ' removed, so the full era text goes to CS.
                        Select Case ModMain.szgTodo
                            Case "山形県"
                            Case Else
                                ' Lines strike the two era labels that do not apply, e.g. 平成
                                ' strikes positions 0 and 2 and leaves 1 unstruck; 昭和 leaves 0 and
                                ' 令和 leaves 2. The era name is then removed from the text.
                                Select Case szItem.Substring(0, 2)
                                    Case "昭和"
                                        ' bNumRow3 is True only for the four prefectures listed
                                        ' above, and it scales the line spacing.
                                        Add二重線(sheet, "CN" & iRow, "CQ" & iRow, 1, bNumRow3)
                                        Add二重線(sheet, "CN" & iRow, "CQ" & iRow, 2, bNumRow3)
                                        szItem = szItem.Replace("昭和", "")
                                    Case "平成"
                                        Add二重線(sheet, "CN" & iRow, "CQ" & iRow, 0, bNumRow3)
                                        Add二重線(sheet, "CN" & iRow, "CQ" & iRow, 2, bNumRow3)
                                        szItem = szItem.Replace("平成", "")
                                    Case "令和"
                                        Add二重線(sheet, "CN" & iRow, "CQ" & iRow, 0, bNumRow3)
                                        Add二重線(sheet, "CN" & iRow, "CQ" & iRow, 1, bNumRow3)
                                        szItem = szItem.Replace("令和", "")
                                End Select
                        End Select
                        ' Trim drops the spaces left after the era name is removed, and the
                        ' remaining year and date text goes to column CS.
                        szItem = Trim(szItem)
                        Select Case ModMain.szgTodo
                            Case Else
                                .Cells(iRow, "CS") = szItem
                        End Select
                    End If
                End If

                '休業期間等
                szItem = ModExcel.getItemData(szFilePath, "kyugyoNen")
                szDate2 = ModExcel.getItemData(szFilePath, "kyugyoTuki")
                If szItem.Length > 0 Or szDate2.Length > 0 Then
                    Select Case ModMain.szgTodo
                        Case Else
                            .Cells(iRow, "DU") = szItem & "　年　" & szDate2 & "　か月"
                    End Select
                End If
                szItem = ModExcel.getItemData(szFilePath, "kyugyoBiko")
                If szItem.Length > 0 Then
                    .Cells(iRow, "FB") = szItem
                End If

                '民事再生法又は会社更生法の適用の有無
                iRow = 60 + iRowOffset
                If ModMain.bgKani Then
                    szKey = "P4_民事再生法"
                Else
                    szKey = "minjiSaisei"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                '民事再生法　日付１
                szItem = ModExcel.getItemData(szFilePath, "minjiSaisei1")
                ' Unlike the licence date, these dates are converted first and isYukoDate then
                ' tests the converted text; only 平成 and 令和 are stripped, other eras stay in the
                ' text, and no strike lines are drawn.
                szItem = ModDateCommon.getWareki(szItem, 1)
                If ModExcel.isYukoDate(szItem) Then
                    If szItem.Length > 2 Then
                        Select Case szItem.Substring(0, 2)
                            Case "平成"
                                szItem = szItem.Replace("平成", "")
                            Case "令和"
                                szItem = szItem.Replace("令和", "")
                        End Select
                        szItem = Trim(szItem)
                        Select Case ModMain.szgTodo
                            Case Else
                                .Cells(iRow, "CS") = szItem
                        End Select
                    End If
                End If
                '日付２
                szItem = ModExcel.getItemData(szFilePath, "minjiSaisei2")
                ' Second date uses the same conversion and stripping and goes to column DZ on the
                ' same row.
                szItem = ModDateCommon.getWareki(szItem, 1)
                If ModExcel.isYukoDate(szItem) Then
                    If szItem.Length > 2 Then
                        Select Case szItem.Substring(0, 2)
                            Case "平成"
                                szItem = szItem.Replace("平成", "")
                            Case "令和"
                                szItem = szItem.Replace("令和", "")
                        End Select
                        szItem = Trim(szItem)
                        Select Case ModMain.szgTodo
                            Case Else
                                .Cells(iRow, "DZ") = szItem
                        End Select
                    End If
                End If
                '日付３
                szItem = ModExcel.getItemData(szFilePath, "minjiSaisei3")
                ' Third date follows the same steps and goes to column FG.
                szItem = ModDateCommon.getWareki(szItem, 1)
                If ModExcel.isYukoDate(szItem) Then
                    If szItem.Length > 2 Then
                        Select Case szItem.Substring(0, 2)
                            Case "平成"
                                szItem = szItem.Replace("平成", "")
                            Case "令和"
                                szItem = szItem.Replace("令和", "")
                        End Select
                        szItem = Trim(szItem)
                        Select Case ModMain.szgTodo
                            Case Else
                                .Cells(iRow, "FG") = szItem
                        End Select
                    End If
                End If

                '防災協定の有無
                If ModMain.bgKani Then
                    szKey = "P4_防災協定有無"
                Else
                    szKey = "bosai"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 66 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                '営業停止処分
                If ModMain.bgKani Then
                    szKey = "P4_営業停止"
                Else
                    szKey = "eigyoTeisi"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 72 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                ' Font size 11 is set on the cell after the answer is written, for this and the
                ' next two answers.
                .Cells(iRow, "BP").font.size = 11

                '指示処分
                If ModMain.bgKani Then
                    szKey = "P4_指示処分"
                Else
                    szKey = "sijiShobun"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 75 + iRowOffset
                .Cells(iRow, "BP") = ModEtc.getHokenResult(szItem)
                .Cells(iRow, "BP").font.size = 11
                '監査の受審状況
                If ModMain.bgKani Then
                    szKey = "P4_監査受審状況"
                Else
                    szKey = "kansa"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                iRow = 81 + iRowOffset
                ' The audit answer is mapped with getKansaResult rather than getHokenResult.
                .Cells(iRow, "BP") = ModEtc.getKansaResult(szItem)
                .Cells(iRow, "BP").font.size = 11

                '公認会計士等数
                If ModMain.bgKani Then
                    szKey = "P4_一級経理事務士"
                Else
                    szKey = "konin"
                End If
                iRow = 84 + iRowOffset
                szItem = ModExcel.getItemData(szFilePath, szKey)
                szItem = szItem.Replace(",", "")
                ' Headcounts are padded to four characters before SetStrColNinzu spreads them from
                ' BP.
                szItem = szItem.PadLeft(4, " "c)
                ModEtc.SetStrColNinzu(sheet, szItem, "BP", iRow)
                '二級登録経理試験合格者数
                If ModMain.bgKani Then
                    szKey = "P4_二級経理事務士"
                Else
                    szKey = "nikyu"
                End If
                iRow = 87 + iRowOffset
                szItem = ModExcel.getItemData(szFilePath, szKey)
                szItem = szItem.Replace(",", "")
                szItem = szItem.PadLeft(4, " "c)
                ModEtc.SetStrColNinzu(sheet, szItem, "BP", iRow)

                '研究開発費
                iRow = 94 + iRowOffset
                If ModMain.bgKani Then
                    szKey = "P4_研究開発費"
                Else
                    szKey = "kenkyuHekin"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                szItem = szItem.Replace(",", "")
                szItem = szItem.PadLeft(10, " "c)
                ' SetStrColKingaku always writes ten positions, so the amount is padded to exactly
                ' ten characters first.
                SetStrColKingaku(sheet, szItem, "BP", iRow)
                ' In bgKani mode all three research amounts use the same key P4_研究開発費, so the same
                ' value is written to BP, DR and FF.
                If ModMain.bgKani Then
                    szKey = "P4_研究開発費"
                Else
                    szKey = "kenkyuKijyun"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                szItem = szItem.Replace(",", "")
                szItem = szItem.PadLeft(10, " "c)
                ModEtc.SetStrCol(sheet, szItem, "DR", iRow, 0, 10, 3)
                If ModMain.bgKani Then
                    szKey = "P4_研究開発費"
                Else
                    szKey = "kenkyuPre"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                szItem = szItem.Replace(",", "")
                szItem = szItem.PadLeft(10, " "c)
                ModEtc.SetStrCol(sheet, szItem, "FF", iRow, 0, 10, 3)
                '建設機械台数
                iRow = 101 + iRowOffset
                If ModMain.bgKani Then
                    szKey = "P4_建設機械台数"
                Else
                    szKey = "kikai"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                szItem = szItem.Replace(",", "")
                szItem = szItem.PadLeft(3, " "c)
                ' Machine count is padded to three characters, like the business years, and spread
                ' with the same SetStrCol arguments.
                ModEtc.SetStrCol(sheet, szItem, "BP", iRow, 0, 3, 4)
                'エコアクション21実施の有無
                iRow = 107 + iRowOffset
                szKey = "eco21"
                szItem = ModExcel.getItemData(szFilePath, szKey)
                If szItem.Length > 1 Then
                    szItem = szItem.Substring(0, 1)
                End If
                .Cells(iRow, "BP") = szItem
                'ISO9001有無
                iRow = 110 + iRowOffset
                If ModMain.bgKani Then
                    szKey = "P4_ISO9001"
                Else
                    szKey = "iso9001"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                If szItem.Length > 1 Then
                    szItem = szItem.Substring(0, 1)
                End If
                .Cells(iRow, "BP") = szItem
                'ISO14001有無
                iRow = 113 + iRowOffset
                If ModMain.bgKani Then
                    szKey = "P4_ISO14001"
                Else
                    szKey = "iso14001"
                End If
                szItem = ModExcel.getItemData(szFilePath, szKey)
                If szItem.Length > 1 Then
                    szItem = szItem.Substring(0, 1)
                End If
                .Cells(iRow, "BP") = szItem
            End With

            ' The sheet is activated and Excel made visible only when the caller asks; otherwise
            ' the filled sheet stays hidden for further processing.
            If bVisible Then
                'シートを表示
                sheet.activate()
                'エクセルの可視化
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' One message is shown for every exception type, and the exception itself is not
            ' rethrown.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub


    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String, iIndex As Integer, Optional bNumRow3 As Boolean = False)
        Dim ix1 As Integer = 0
        Dim iy1 As Integer = 0
        Dim ix2 As Integer = 0
        Dim iHenkei As Integer = 0
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0

        With sheet
            ' Excel positions are in points; assigning them to Integer rounds them to whole
            ' points.
            ix1 = .Range(szRange1).Left
            iy1 = .Range(szRange1).Top
            ' ix2 is the span width, measured from the left of the first range to the right edge
            ' of the second.
            ix2 = .Range(szRange2).Left + .Range(szRange2).Width - ix1
            '文字列１の高さ
            iHenkei = .Range(szRange1).Height
        End With

        If bNumRow3 Then
            ' The 1.5 factor spreads the three slots over a taller area for the prefectures that
            ' set bNumRow3.
            iHenkei = iHenkei * 1.5
        End If

        x1 = ix1
        x2 = ix1 + ix2
        y1 = iy1 + (iHenkei / 2) - 2
        y2 = iy1 + (iHenkei / 2) + 2
        Select Case iIndex
            Case 1
                y1 = y1 + iHenkei / 2
                y2 = y2 + iHenkei / 2
            Case 2
                y1 = y1 + iHenkei
                y2 = y2 + iHenkei
        End Select
        ' Each call produces two lines at y1 and y2, so a struck label shows a double line.
        drawLineExe(sheet, x1, y1, x2, y1)
        drawLineExe(sheet, x1, y2, x2, y2)
    End Sub


    '線を描画する
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' Lines are added only while ModMain.bgPrintImage is set; otherwise nothing is drawn and
        ' the counter stays unchanged.
        If ModMain.bgPrintImage Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Names come from the shared counter plus one, and Trim drops the leading space
                ' Str adds to positive numbers, so successive lines are named KCSHAPE1, KCSHAPE2
                ' and so on across all calls.
                .Name = "KCSHAPE" & Trim(Str(ModMain.igKousinShpNum + 1))
                .Line.Visible = True
            End With
            ModMain.igKousinShpNum = ModMain.igKousinShpNum + 1
        End If
    End Sub


    '文字入力
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim i As Integer = 0
        Dim szWk As String = ""
        Dim szCol2 As String = ""
        Dim iCol As Integer = 0

        ' An empty string writes nothing, so earlier cell contents remain.
        If szStr.Length = 0 Then Exit Sub

        With sheet
            iCol = 0
            i = 0
            ' Ten positions, i = 0 to 9, each write one character. The column offset grows by 5
            ' after positions 0, 3 and 6 (the last nine, six and three digits follow), otherwise
            ' by 4. Offsets are therefore 0, 5, 9, 13, 18, 22, 26, 31, 35, 39.
            Do
                If szStr.Length >= i Then
                    szWk = szStr.Substring(i, 1)
                Else
                    szWk = ""
                End If
                ' GetSzCol turns the start column and the current offset into the target column
                ' letter.
                szCol2 = ModExcel.GetSzCol(szCol, iCol)
                .cells(iRow, szCol2).Value = szWk
                .cells(iRow, szCol2).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szCol2).font.size = 11
                Select Case i
                    Case 0, 3, 6
                        iCol = iCol + 5
                    Case Else
                        iCol = iCol + 4
                End Select
                i = i + 1
            Loop Until i > 9
        End With
    End Sub


    '文字入力
    Private Sub SetStrColNum(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long, iNum As Long)
        Dim i As Integer = 0
        Dim szWk As String = ""
        Dim szCol2 As String = ""
        Dim iCol As Integer = 0

        If szStr.Length = 0 Then Exit Sub

        With sheet
            iCol = 0
            ' Writes iNum characters, one per cell, clearing underline and setting size 11 on
            ' each.
            For i = 0 To iNum - 1
                If szStr.Length >= i Then
                    szWk = szStr.Substring(i, 1)
                Else
                    szWk = ""
                End If
                szCol2 = ModExcel.GetSzCol(szCol, iCol)
                .cells(iRow, szCol2).Value = szWk
                .cells(iRow, szCol2).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szCol2).font.size = 11
                ' The step depends on how many characters remain after this one: 5 when 3, 6 or 9
                ' remain, else 4. With iNum = 8 the offsets are 0, 4, 9, 13, 17, 22, 26, 30,
                ' matching the grouping SetStrColKingaku uses for ten digits.
                Select Case iNum - (i + 1)
                    Case 3, 6, 9
                        iCol = iCol + 5
                    Case Else
                        iCol = iCol + 4
                End Select
            Next
        End With
    End Sub

End Module
