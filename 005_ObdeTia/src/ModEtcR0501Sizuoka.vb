''' <summary>
''' Fills the "その他の審査項目" worksheet of an Excel workbook that is already open, using values read from
''' a temporary text file. The public Sub finds that file in the temp folder and then reads one item
''' at a time through ModExcel.getItemData. When bgKani is set it uses the P4_ style keys, otherwise
''' the short keys, and it writes each value to a fixed template row and column. Multi-digit counts
''' and amounts are spread one character per cell by SetStrColNum and SetStrColKingaku. Japanese-era
''' dates are marked by Add二重線, which calls drawLineExe for each line; drawLineExe names every shape
''' from the shared counter igKousinShpNum and draws nothing unless bgPrintImage is set. Before the
''' call, the workbook must already contain the target sheet and the temp file must exist.
''' </summary>
Module ModEtcR0501Sizuoka
    '2015/10/07 電子申請対応
    '   *.CSVファイルのSJISTxt -> 固定長テキスト
    '   固定長テキスト・JSONファイルの一部 -> Excel

    Private szgSheetNameOrg As String = "その他の審査項目"

    ''' <summary>
    ''' objExcel is late bound (As Object), so every sheet, cell and shape call below is resolved at
    ''' run time, and a missing member only fails inside the Try. bVisible controls only whether the
    ''' sheet is activated and Excel is shown at the end.
    ''' </summary>
    Public Sub FenvovexEtcExOutR0501Sizuoka(ByRef objExcel As Object, ByVal bVisible As Boolean)

        Dim szFilePath As String
        ' The source file is always "tempSjis.txt" in the temp folder. AppendBackslash runs first
        ' so that the folder and the file name are joined with a separator.
        szFilePath = ModFolder.GetTmpFolder

        ModFolder.AppendBackslash(szFilePath)

        szFilePath = szFilePath & "tempSjis.txt"

        ' The file is checked before Excel is touched, so a missing file ends the call with a
        ' message and leaves the workbook unchanged.
        If Not System.IO.File.Exists(szFilePath) Then
            MsgBox("ファイルがありません（" & szFilePath & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet As Object = Nothing    'エクセルオブジェクト
        Dim szStr1 As String = ""       '2015/10/06 SJISテキスト一時格納用
        Dim szMoji As String = ""       '2015/10/06 SJISテキスト一時格納用
        Dim szItem As String = ""       '2015/10/06 SJISテキスト一時格納用
        Dim irow As Long = 0            '2015/10/06 SJISテキスト一時格納用
        Dim iURow As Integer = 0        '2015/10/06 SJISテキスト一時格納用

        ' Any failure in this block, including a workbook that has no sheet with this name, goes
        ' to the single Catch. Cells written before the failure keep their values.
        Try
            'シート名を指定
            objSheet = objExcel.sheets(szgSheetNameOrg)
            ModExcel.DeleteAddShape(objSheet)
            objSheet.select()

            '暦の設定
            Dim jpCalendar As New Globalization.CultureInfo("ja-JP", True)     '2016/01/18 日付関数が現在の和暦になっていない問題
            jpCalendar.DateTimeFormat.Calendar = New Globalization.JapaneseCalendar
            Dim dtNow As Date = Now

            ' The company name goes to a different cell for each prefecture listed. For any other
            ' value of szgTodo nothing is written here.
            Select Case szgTodo
                Case "千葉県"
                    objSheet.Cells(111, "EZ") = szgCorp
                    ' ===================================================================================================
                Case "静岡県"
                    ' For this prefecture, EU7:GS7 is merged before the name is written, so the
                    ' text lands in the top-left cell of the merged area.
                    objSheet.Range("EU7:GS7").MergeCells = True
                    objSheet.Cells(7, "EU") = szgCorp

                    ' ===================================================================================================
                Case "三重県"
                    objSheet.Cells(4, "DZ") = "申請者 " & szgCorp
                    ' ===================================================================================================
                Case "広島県"
                    objSheet.Cells(6, "EO") = szgCorp

            End Select
            'P4.雇用保険
            If bgKani Then
                szItem = "P4_雇用保険"
            Else
                szItem = "koyoHoken"
            End If
            ' Each item below follows the same pattern: bgKani picks the key, the value is read
            ' from the temp file, and it is written to a fixed template row. iURow stays 0, so
            ' irow is simply the literal row number, 12 in this case.
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 12 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 10

            'P4.健康保険
            If bgKani Then
                szItem = "P4_健康保険"
            Else
                szItem = "kenkoHoken"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 15 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 10

            'P4.厚生年金
            If bgKani Then
                szItem = "P4_厚生年金"
            Else
                szItem = "koseNenkin"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 18 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11



            'P4.退職金共済制度
            If bgKani Then
                szItem = "P4_退職金共済制度"
            Else
                szItem = "kentaikyo"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 21 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11

            'P4.退職一時金制度
            If bgKani Then
                szItem = "P4_退職一時金制度"
            Else
                szItem = "taishokuichiji"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 24 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11


            'P4.法定外労働災害補償制度
            If bgKani Then
                szItem = "P4_法定外労働災害補償制度"
            Else
                szItem = "houteigai"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 27 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11

            'P4.若年技術職員継続的育成
            irow = 30 + iURow

            '2015/10/08 SJISから固定長への出力バグ改修
            If bgKani Then
                szItem = "P4_若年技術職員継続的育成"
            Else
                szItem = "jyakunenkeizoku"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            ' This row and the new-hire row at 34 are converted with getJyakunenResult, not
            ' getHokenResult, which the insurance-style yes/no items use.
            objSheet.Cells(irow, "BQ") = getJyakunenResult(szStr1)
            ' This clears any underline the template cell carries.
            objSheet.Range("BQ" & irow).Font.Underline = xlUnderlineStyleNone

            objSheet.Cells(irow, "BQ").font.size = 11

            '技術職員数--ここから
            Dim iJyakunenA As Integer = 0
            Dim iJyakunenB As Integer = 0
            Dim iJyakunenC As Integer = 0
            '現在若年技術者を’育成中の’技術労働者数
            If bgKani Then
                szItem = "P4_技術職員数A"
            Else
                szItem = "jyakunenA"
            End If

            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            ' Only a numeric value updates the count, so a blank or non-numeric A leaves
            ' iJyakunenA at 0. That 0 later disables the ratio calculation.
            If IsNumeric(szStr1) Then
                iJyakunenA = CInt(szStr1)
            End If
            ' The cell format is set to text before the value is written, so Excel keeps the
            ' string exactly as read instead of converting it to a number.
            objSheet.Range("CW" & irow).NumberFormatLocal = "@"
            objSheet.Cells(irow, "CW") = szStr1
            objSheet.Range("CW" & irow).Font.Underline = xlUnderlineStyleNone

            '"　このうち資格者がいる数を具体的に記入してください"
            If bgKani Then
                szItem = "P4_技術職員数B"
            Else
                szItem = "jyakunenB"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            If IsNumeric(szStr1) Then
                iJyakunenB = CInt(szStr1)
            End If
            objSheet.Range("EE" & irow).NumberFormatLocal = "@"
            objSheet.Cells(irow, "EE") = szStr1
            objSheet.Range("EE" & irow).Font.Underline = xlUnderlineStyleNone


            ' 上が空白なら計算した数をセット
            If bgKani Then
                szItem = "P4_JYAKUNENBA"
            Else
                szItem = "jyakunenBA"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            ' The ratio is calculated only when the file gives no value and A is positive, which
            ' also prevents a division by zero. If A is 0, the blank value is written unchanged.
            If szStr1.Length = 0 And iJyakunenA > 0 Then
                ' This is the B/A ratio as a percentage, truncated to one decimal place rather
                ' than rounded. For example, B=3 and A=7 gives 3/7*1000 = 428.57, Floor gives 428,
                ' and dividing by 10 gives 42.8, which is then passed to dispNumKeta.
                szStr1 = Math.Floor(iJyakunenB / iJyakunenA * 1000) / 10
                szStr1 = dispNumKeta(szStr1, 1)
            End If
            objSheet.Range("FL" & irow).NumberFormatLocal = "@"
            objSheet.Cells(irow, "FL") = szStr1
            objSheet.Range("FL" & irow).Font.Underline = xlUnderlineStyleNone

            '行を一行にした　2014-05-31

            'P4.新規若年技術職員育成
            irow = 34 + iURow

            '2015/10/08 SJISから固定長への出力バグ改修
            If bgKani Then
                szItem = "P4_新規若年技術職員育成"
            Else
                szItem = "jyakunensinki"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            objSheet.Cells(irow, "BQ") = getJyakunenResult(szStr1)
            objSheet.Range("BQ" & irow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(irow, "BQ").font.size = 11

            '技術職員数 -- ここから

            If bgKani Then
                szItem = "P4_技術職員数C"
            Else
                szItem = "jyakunenC"
            End If

            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            If IsNumeric(szStr1) Then
                iJyakunenC = CInt(szStr1)
            End If
            objSheet.Range("EE" & irow).NumberFormatLocal = "@"
            objSheet.Cells(irow, "EE") = szStr1
            objSheet.Range("EE" & irow).Font.Underline = xlUnderlineStyleNone


            ' 上が空白なら計算した数をセット
            If bgKani Then
                szItem = "P4_JYAKUNENCA"
            Else
                szItem = "jyakunenCA"
            End If

            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            ' This is the same rule as the B/A ratio, using C over the same A. For example, C=2
            ' and A=3 gives 666.67, which is floored to 666 and becomes 66.6.
            If szStr1.Length = 0 And iJyakunenA > 0 Then
                szStr1 = Math.Floor(iJyakunenC / iJyakunenA * 1000) / 10
                szStr1 = dispNumKeta(szStr1, 1)
            End If
            ' Merges this row with the next one and centers the result. The value is then written
            ' into the top-left cell of the merge.
            objSheet.Range("FL" & irow & ":GK" & irow + 1).MergeCells = True
            objSheet.Cells(irow, "FL").HorizontalAlignment = xlCenter

            objSheet.Range("FL" & irow).NumberFormatLocal = "@"
            objSheet.Cells(irow, "FL") = szStr1
            objSheet.Range("FL" & irow).Font.Underline = xlUnderlineStyleNone

            '1.CPD認定状況
            iURow = 0
            irow = 37 + iURow

            ' 工事担当者
            szItem = "CPDtani"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            ' Left-padding right-aligns the number within eight character positions, so "1234"
            ' becomes four spaces followed by 1234. A blank value becomes eight spaces, which
            ' clears every digit cell.
            szStr1 = szStr1.PadLeft(8, " "c)
            ' All values passed to SetStrColNum in this Sub have already been padded, so its
            ' empty-string exit never applies to them.
            SetStrColNum(objSheet, szStr1, "BQ", irow, 8)

            ' 営業所長
            szItem = "CPDeng"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(6, " "c)
            SetStrColNum(objSheet, szStr1, "EK", irow, 6)

            'CPD技術者数（小）
            irow = 40 + iURow

            szItem = "CPDginokoujyo"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(6, " "c)
            SetStrColNum(objSheet, szStr1, "BQ", irow, 6)

            szItem = "CPDginonum"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(6, " "c)
            SetStrColNum(objSheet, szStr1, "DM", irow, 6)

            'CPD口座ポイント
            szItem = "CPDkojyo"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(6, " "c)
            SetStrColNum(objSheet, szStr1, "FN", irow, 6)

            'CPD女ぱわ - 工事担当者
            irow = 43 + iURow

            szItem = "woman"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            ' Only the first character of the stored value is written to the cell, and the same
            ' truncation is used for the other single-mark items below.
            If szStr1.Length > 1 Then
                szStr1 = szStr1.Substring(0, 1)
            End If
            objSheet.Cells(irow, "BQ") = szStr1
            objSheet.Range("BQ" & irow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(irow, "BQ").font.size = 11

            'CPD次世代 - 工事担当者
            irow = 46 + iURow

            szItem = "jisedai"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            If szStr1.Length > 1 Then
                szStr1 = szStr1.Substring(0, 1)
            End If
            objSheet.Cells(irow, "BQ") = szStr1
            objSheet.Range("BQ" & irow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(irow, "BQ").font.size = 11

            'CPD青少年 - 工事担当者
            irow = 49 + iURow

            szItem = "seishonen"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            If szStr1.Length > 1 Then
                szStr1 = szStr1.Substring(0, 1)
            End If
            objSheet.Cells(irow, "BQ") = szStr1
            objSheet.Range("BQ" & irow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(irow, "BQ").font.size = 11

            'CPD CCUS - 工事担当者
            irow = 52 + iURow

            szItem = "ccus"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            If szStr1.Length > 1 Then
                szStr1 = szStr1.Substring(0, 1)
            End If
            objSheet.Cells(irow, "BQ") = szStr1
            objSheet.Range("BQ" & irow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(irow, "BQ").font.size = 11

            '営業年数
            irow = 58 + iURow

            If bgKani Then
                szItem = "P4_営業年数"
            Else
                szItem = "eigyoNensu"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(3, " "c)
            ' The years in business are padded to three characters before SetStrCol places them.
            SetStrCol(objSheet, szStr1, "BQ", irow, 0, 3, 4)

            '初回許可
            Dim bWaku As Boolean = False
            ' This date is checked with isYukoDate before it is converted to the Japanese era. The
            ' converted text is then expected to start with the two-character era name.
            szStr1 = ModExcel.getItemData(szFilePath, "hatuKyoka")       '和暦
            If ModExcel.isYukoDate(szStr1) Then
                szStr1 = ModDateCommon.getWareki(szStr1, 1)
                ' The length check protects the Substring(0, 2) below. Shorter or unconverted text
                ' is not written at all.
                If szStr1.Length > 2 Then
                    Select Case szgTodo
                        ' For 山形県 no lines are drawn and the era name is not removed, so the full
                        ' converted text goes to CT.
                        Case "山形県"
                        Case Else
                            ' The two Add二重線 calls cover the two era positions that do not match
                            ' the date. Index 0 is left unmarked for 昭和, index 1 for 平成 and index
                            ' 2 for 令和. Only the matching era name is then removed from the text.
                            Select Case szStr1.Substring(0, 2)
                                Case "昭和"
                                    Add二重線(objSheet, "CO" & irow, "CS" & irow, 1, bWaku)
                                    Add二重線(objSheet, "CO" & irow, "CS" & irow, 2, bWaku)
                                    szStr1 = szStr1.Replace("昭和", "")
                                Case "平成"
                                    Add二重線(objSheet, "CO" & irow, "CS" & irow, 0, bWaku)
                                    Add二重線(objSheet, "CO" & irow, "CS" & irow, 2, bWaku)
                                    szStr1 = szStr1.Replace("平成", "")
                                Case "令和"
                                    Add二重線(objSheet, "CO" & irow, "CS" & irow, 0, bWaku)
                                    Add二重線(objSheet, "CO" & irow, "CS" & irow, 1, bWaku)
                                    szStr1 = szStr1.Replace("令和", "")
                            End Select
                    End Select
                    ' Trim removes any spaces left around the remaining year and date once the era
                    ' name has been taken out.
                    szStr1 = Trim(szStr1)
                    Select Case szgTodo
                        Case Else
                            objSheet.Cells(irow, "CT") = szStr1
                    End Select
                End If
            End If

            szStr1 = ModExcel.getItemData(szFilePath, "kyugyoNen")
            szMoji = ModExcel.getItemData(szFilePath, "kyugyoTuki")

            If szStr1.Length > 0 Or szMoji.Length > 0 Then
                Select Case szgTodo
                    Case Else
                        objSheet.Cells(irow, "DV") = szStr1 & "　年　" & szMoji & "　か月"
                End Select
            End If
            szStr1 = ModExcel.getItemData(szFilePath, "kyugyoBiko")
            If szStr1.Length > 0 Then
                objSheet.Cells(irow, "FC") = szStr1
            End If

            'P4.民事再生法
            irow = 62 + iURow

            If bgKani Then
                szItem = "P4_民事再生法"
            Else
                szItem = "minjiSaisei"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11

            'P4.民事再生法 再生手続開始申立て
            szStr1 = ModExcel.getItemData(szFilePath, "minjiSaisei1")
            ' Here the text is converted to the era form before isYukoDate is checked. Only 平成 and
            ' 令和 prefixes are removed, so text with any other prefix keeps it in the cell.
            szStr1 = ModDateCommon.getWareki(szStr1, 1)
            If ModExcel.isYukoDate(szStr1) Then
                If szStr1.Length > 2 Then
                    Select Case szStr1.Substring(0, 2)
                        Case "平成"
                            szStr1 = szStr1.Replace("平成", "")
                        Case "令和"
                            szStr1 = szStr1.Replace("令和", "")
                    End Select
                    szStr1 = Trim(szStr1)
                    Select Case szgTodo
                        Case Else
                            objSheet.Cells(irow, "CT") = szStr1
                    End Select
                End If
            End If

            'P4.民事再生法 更正開始決定日
            szStr1 = ModExcel.getItemData(szFilePath, "minjiSaisei2")
            szStr1 = ModDateCommon.getWareki(szStr1, 1)
            If ModExcel.isYukoDate(szStr1) Then
                If szStr1.Length > 2 Then
                    Select Case szStr1.Substring(0, 2)
                        Case "平成"
                            szStr1 = szStr1.Replace("平成", "")
                        Case "令和"
                            szStr1 = szStr1.Replace("令和", "")
                    End Select
                    szStr1 = Trim(szStr1)
                    Select Case szgTodo
                        Case Else
                            objSheet.Cells(irow, "EA") = szStr1
                    End Select
                End If
            End If

            'P4.民事再生法 再生計画書認可決定日
            szStr1 = ModExcel.getItemData(szFilePath, "minjiSaisei3")
            szStr1 = ModDateCommon.getWareki(szStr1, 1)
            If ModExcel.isYukoDate(szStr1) Then
                If szStr1.Length > 2 Then
                    Select Case szStr1.Substring(0, 2)
                        Case "平成"
                            szStr1 = szStr1.Replace("平成", "")
                        Case "令和"
                            szStr1 = szStr1.Replace("令和", "")
                    End Select
                    szStr1 = Trim(szStr1)
                    Select Case szgTodo
                        Case Else
                            objSheet.Cells(irow, "FH") = szStr1
                    End Select
                End If
            End If

            '防災協定有無
            If bgKani Then
                szItem = "P4_防災協定有無"
            Else
                szItem = "bosai"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 68 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11

            '営業停止
            If bgKani Then
                szItem = "P4_営業停止"
            Else
                szItem = "eigyoTeisi"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 74 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11

            '指示処分
            If bgKani Then
                szItem = "P4_指示処分"
            Else
                szItem = "sijiShobun"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 77 + iURow

            objSheet.Cells(irow, "BQ") = getHokenResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11

            '監査受審状況
            If bgKani Then
                szItem = "P4_監査受審状況"
            Else
                szItem = "kansa"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            irow = 83 + iURow

            objSheet.Cells(irow, "BQ") = getKansaResult(szStr1)
            objSheet.Cells(irow, "BQ").font.size = 11

            'P4.一級経理事務士
            If bgKani Then
                szItem = "P4_一級経理事務士"
            Else
                szItem = "konin"
            End If
            irow = 86 + iURow

            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(4, " "c)
            ' The qualified-person count is padded to four characters before SetStrColNinzu places
            ' it.
            SetStrColNinzu(objSheet, szStr1, "BQ", irow)

            'P4.二級経理事務士
            If bgKani Then
                szItem = "P4_二級経理事務士"
            Else
                szItem = "nikyu"
            End If
            irow = 89 + iURow
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(4, " "c)
            SetStrColNinzu(objSheet, szStr1, "BQ", irow)

            'P5.研究開発費
            irow = 96 + iURow
            If bgKani Then
                szItem = "P4_研究開発費"
            Else
                szItem = "kenkyuHekin"
            End If

            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            ' The amount is padded to exactly ten characters, which is the fixed width that
            ' SetStrColKingaku always reads.
            szStr1 = szStr1.PadLeft(10, " "c)
            SetStrColKingaku(objSheet, szStr1, "BQ", irow)

            If bgKani Then
                szItem = "P4_研究開発費"
            Else
                szItem = "kenkyuKijyun"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(10, " "c)
            SetStrCol(objSheet, szStr1, "DS", irow, 0, 10, 3)

            If bgKani Then
                szItem = "P4_研究開発費"
            Else
                szItem = "kenkyuPre"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(10, " "c)
            SetStrCol(objSheet, szStr1, "FG", irow, 0, 10, 3)

            '建設機械台数
            irow = 103 + iURow
            If bgKani Then
                szItem = "P4_建設機械台数"
            Else
                szItem = "kikai"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            szStr1 = szStr1.Replace(",", "")        ' 2016/02/22 カンマ削除（,が入っていると桁数に数えられてしまう）
            szStr1 = szStr1.PadLeft(3, " "c)
            SetStrCol(objSheet, szStr1, "BQ", irow, 0, 3, 4)

            irow = 109 + iURow
            szItem = "eco21"
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            ' As with the items above, only the first character of the value is written.
            If szStr1.Length > 1 Then
                szStr1 = szStr1.Substring(0, 1)
            End If
            objSheet.Cells(irow, "BQ") = szStr1
            objSheet.Cells(irow, "BQ").font.size = 11

            'ISO 9001
            irow = 112 + iURow
            If bgKani Then
                szItem = "P4_ISO9001"
            Else
                szItem = "iso9001"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            If szStr1.Length > 1 Then
                szStr1 = szStr1.Substring(0, 1)
            End If
            objSheet.Cells(irow, "BQ") = szStr1
            objSheet.Cells(irow, "BQ").font.size = 11

            'ISO 14001
            irow = 115 + iURow
            If bgKani Then
                szItem = "P4_ISO14001"
            Else
                szItem = "iso14001"
            End If
            szStr1 = ModExcel.getItemData(szFilePath, szItem)
            If szStr1.Length > 1 Then
                szStr1 = szStr1.Substring(0, 1)
            End If
            objSheet.Cells(irow, "BQ") = szStr1
            objSheet.Cells(irow, "BQ").font.size = 11

            ' When bVisible is false, neither the active sheet nor Excel's visibility is changed.
            If bVisible Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' The same message is shown for every exception, and the exception details are not
            ' shown.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub


    ''' <summary>
    ''' Draws two horizontal lines across the span from the left edge of szRange1 to the right edge
    ''' of szRange2. iIndex selects one of three vertical positions inside the row. bNumRow3 makes
    ''' the assumed row height 1.5 times the actual height.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String, ByVal iIndex As Integer, Optional ByVal bNumRow3 As Boolean = False)

        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim h2 As Integer = 0
        Dim sx As Integer = 0
        Dim iEndX As Integer = 0
        Dim dy As Integer = 0
        Dim dy2 As Integer = 0

        ' x2 is a width, not a right-hand coordinate: it is the right edge of szRange2 minus the
        ' left edge of szRange1, and the line ends at x1 + x2.
        x1 = sheet.Range(szRange1).Left
        y1 = sheet.Range(szRange1).Top
        x2 = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - x1
        h2 = sheet.Range(szRange1).Height

        If bNumRow3 Then
            ' All the coordinates are Integer variables, so each Double result is rounded when it
            ' is assigned.
            h2 = h2 * 1.5
        End If

        sx = x1
        iEndX = x1 + x2
        ' The two lines sit 4 points apart, centred on the middle of the row. For example, y1=100
        ' and h2=12 give lines at 104 and 108.
        dy = y1 + h2 / 2 - 2
        dy2 = y1 + h2 / 2 + 2

        ' Index 1 moves both lines down by half a row and index 2 by a full row. With the numbers
        ' above, index 1 gives 110 and 114, and index 2 gives 116 and 120.
        Select Case iIndex
            Case 1
                dy = dy + h2 / 2
                dy2 = dy2 + h2 / 2
            Case 2
                dy = dy + h2
                dy2 = dy2 + h2
        End Select

        ' The start and end y-coordinates are the same for each call, so both lines are
        ' horizontal.
        Call drawLineExe(sheet, sx, dy, iEndX, dy)
        Call drawLineExe(sheet, sx, dy2, iEndX, dy2)
    End Sub


    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)

        ' When bgPrintImage is false, no shape is added and the counter does not change.
        If Not bgPrintImage Then
            Exit Sub
        End If
        With sheet.Shapes

            With .AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str puts a leading space before non-negative numbers and Trim removes it. For
                ' example, a counter of 4 gives the shape name "KCSHAPE5".
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
        End With
        ' The shared counter goes up by one for each line drawn, so shapes added in the same run
        ' get distinct names.
        igKousinShpNum = igKousinShpNum + 1
    End Sub

    ''' <summary>
    ''' Writes a ten-character amount one character per cell, starting at szCol, with underline
    ''' turned off and font size 11. Only the first ten characters of szStr are used.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)

        Dim iStr As Integer
        Dim szStr1 As String = ""
        Dim szCol1 As String = ""
        Dim iColOffset As Integer = 0

        ' This exit applies only to an empty string, so a string of spaces still writes spaces
        ' into all ten cells.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        iColOffset = 0

        For iStr = 0 To 9   'フィールド桁数ループ

            If szStr.Length >= iStr Then
                szStr1 = szStr.Substring(iStr, 1)
            Else
                szStr1 = ""
            End If

            ' GetSzCol works out the target column from the start column and the running offset.
            szCol1 = GetSzCol(szCol, iColOffset)

            sheet.cells(iRow, szCol1).Value = szStr1
            sheet.cells(iRow, szCol1).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, szCol1).font.size = 11

            ' After characters 0, 3 and 6 the next column is one step further away, which
            ' separates the digits into groups of three. The offsets used are 0, 5, 9, 13, 18, 22,
            ' 26, 31, 35 and 39.
            Select Case iStr
                Case 0, 3, 6          'スペースを読み飛ばす
                    iColOffset = iColOffset + 5
                Case Else
                    iColOffset = iColOffset + 4
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Same per-cell layout as SetStrColKingaku, but the width is given by iNum. The extra gap is
    ''' counted from the right, so the digit groups line up with the end of the number.
    ''' </summary>
    Private Sub SetStrColNum(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long, ByVal iNum As Long)

        Dim iStr As Integer
        Dim szStr1 As String = ""
        Dim szCol1 As String = ""
        Dim iColOffset As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        iColOffset = 0


        For iStr = 0 To iNum - 1   'フィールド桁数ループ

            If szStr.Length >= iStr Then
                szStr1 = szStr.Substring(iStr, 1)
            Else
                szStr1 = ""
            End If

            szCol1 = GetSzCol(szCol, iColOffset)
            sheet.cells(iRow, szCol1).Value = szStr1
            sheet.cells(iRow, szCol1).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iRow, szCol1).font.size = 11

            ' The gap depends on how many characters remain after the current one. For example,
            ' with iNum=8 the gap comes after the characters that have 6 and 3 remaining, giving
            ' offsets 0, 4, 9, 13, 17, 22, 26 and 30.
            Select Case iNum - (iStr + 1)
                Case 3, 6, 9         'スペースを読み飛ばす
                    iColOffset = iColOffset + 5
                Case Else
                    iColOffset = iColOffset + 4
            End Select
        Next

    End Sub

End Module
