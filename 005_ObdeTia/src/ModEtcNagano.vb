''' <summary>
''' Fills the "その他の審査項目" worksheet of an open Excel workbook from key/value items read out of
''' tempSjis.txt in the temp folder. The public routine looks up each item with getItemData and
''' writes it to fixed cells: either as one converted result cell, or digit by digit through the
''' column-spreading helpers. Some dates are converted to a Japanese era string, and the era prefix
''' is then replaced by a drawn double line. SetStrColKingaku lays a ten-character amount across
''' grouped cells. Add二重線 turns two cell addresses into coordinates for drawLineExe, which adds
''' numbered black line shapes through the shared igKousinShpNum counter.
''' </summary>
Module ModEtcNagano
    ' 依存：Module ModString
    ' 依存：Module ModExcel    依存：Module ModFolder
    Private szgSheetNameOrg As String = "その他の審査項目"
    ''' <summary>
    ''' Fills the "その他の審査項目" sheet from key/value items in tempSjis.txt under the temp folder.
    ''' bgKani picks the key set: "P4_" keys when True, short keys otherwise. iRowOffset stays 0
    ''' throughout, so every lRow below is a fixed sheet row. Any exception, including a missing
    ''' sheet, ends in one generic message, and cells already written stay written.
    ''' </summary>
    Public Sub FenvovexEtcExOutNagano(ByRef objExcel As Object, bVisible As Boolean)
        Dim szIniFile As String
        Dim szData As String, szData2 As String
        Dim szItemName As String
        Dim lRow As Long, iRowOffset As Integer
        Dim objWorkSheet As Object
        ' 一時保存ファイル名 ＝ 「一時ディレクトリ取得」＋”tempSjis.txt"
        szIniFile = ModFolder.GetTmpFolder()
        Call ModFolder.AppendBackslash(szIniFile)
        szIniFile = szIniFile + "tempSjis.txt"
        ' ファイルの存在チェック
        If System.IO.File.Exists(szIniFile) = False Then
            MsgBox("ファイルがありません（" & szIniFile & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        objWorkSheet = Nothing
        szData = ""
        szData2 = ""
        szItemName = ""
        lRow = 0
        iRowOffset = 0
        ' Everything from the sheet lookup to the final activation shares one Try. A failure at
        ' any item, such as the sheet name not being found, skips all later items.
        Try
            ' エクセルシートの取り込み
            objWorkSheet = objExcel.sheets(szgSheetNameOrg)
            ' 追加した図形の削除
            Call ModExcel.DeleteAddShape(objWorkSheet)
            With objWorkSheet
                Dim cultureJpJp As New System.Globalization.CultureInfo("ja-JP", True)
                ' 西暦→和暦に表示
                cultureJpJp.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                Dim szNow As Date
                szNow = Now()
                '----------------------------------------------------------------------------------------------------
                ' 雇用保険に加入していること
                If bgKani = True Then
                    szItemName = "P4_雇用保険"
                Else
                    szItemName = "koyoHoken"
                End If
                ' Each block follows the same order: choose the key for the bgKani mode, read its
                ' value, then write it at a fixed row. The result of getHokenResult goes into
                ' column BR, and the font is forced to 11 points.
                szData = getItemData(szIniFile, szItemName)
                lRow = 11 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 社会保険に加入していること
                If bgKani = True Then
                    szItemName = "P4_健康保険"
                Else
                    szItemName = "kenkoHoken"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 14 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                If bgKani = True Then
                    szItemName = "P4_厚生年金"
                Else
                    szItemName = "koseNenkin"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 17 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 退職金共済制度へ加入していること
                If bgKani = True Then
                    szItemName = "P4_退職金共済制度"
                Else
                    szItemName = "kentaikyo"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 20 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 退職一時金について
                ' 退職一時金制度
                If bgKani = True Then
                    szItemName = "P4_退職一時金制度"
                Else
                    szItemName = "taishokuichiji"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 23 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 法定外労働災害補償制度
                If bgKani = True Then
                    szItemName = "P4_法定外労働災害補償制度"
                Else
                    szItemName = "houteigai"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 26 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 営業年数
                lRow = 32 + iRowOffset
                If bgKani = True Then
                    szItemName = "P4_営業年数"
                Else
                    szItemName = "eigyoNensu"
                End If
                szData = getItemData(szIniFile, szItemName)
                ' Commas are removed first, so a value such as "1,2" does not reach the digit
                ' cells. PadLeft(3) turns "12" into " 12", which right-aligns it in a
                ' three-character field. A value already longer than three characters is left
                ' unpadded.
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(3, " "c)
                Call SetStrCol(objWorkSheet, szData, "BR", lRow, 0, 3, 4)
                ' 貴社の建設業の許可は何年何月ですか。
                szData = getItemData(szIniFile, "hatuKyoka")
                ' The date is only written when isYukoDate accepts it. It is then turned into an
                ' era string whose first two characters are the era name.
                If isYukoDate(szData) = True Then
                    szData = getWareki(szData, 1)
                    If szData.Length > 2 Then
                        ' The matched era name selects which cells get the double line, and is
                        ' then stripped so that only the remainder lands in CV. For this item, 平成
                        ' and 令和 mark the same cells, row 32. An era not listed keeps its prefix
                        ' in the written text. A result of two characters or fewer writes nothing.
                        Select Case szData.Substring(0, 2)
                            Case "昭和"
                                Call Add二重線(objWorkSheet, "CR33", "CU33")
                                szData = szData.Replace("昭和", "")
                            Case "平成"
                                Call Add二重線(objWorkSheet, "CR32", "CU32")
                                szData = szData.Replace("平成", "")
                            Case "令和"
                                Call Add二重線(objWorkSheet, "CR32", "CU32")
                                szData = szData.Replace("令和", "")
                        End Select
                        szData = Trim(szData)
                        .Cells(lRow, "CV") = szData
                    End If
                End If
                ' 休業・廃業の経験
                szData = getItemData(szIniFile, "kyugyoNen")
                szData2 = getItemData(szIniFile, "kyugyoTuki")
                If (szData.Length > 0) Or (szData2.Length > 0) Then
                    .Cells(lRow, "DT") = szData + "　年　" & szData2 + "　か月"
                End If
                szData = getItemData(szIniFile, "kyugyoBiko")
                If (szData.Length > 0) Then
                    .Cells(lRow, "EV") = szData
                End If
                '----------------------------------------------------------------------------------------------------
                ' (再生・更生手続中の経緯　等)
                ' 民事再生法等の規定に基づき徳区を提出したこと、又は会社更正法等に規定に基づき更生手続開始を申立てたこと
                ' Or 弁産法等の規定に基づき清算手続開始の申立てを行ったこと
                ' 無
                lRow = 36 + iRowOffset
                If bgKani = True Then
                    szItemName = "P4_民事再生法"
                Else
                    szItemName = "minjiSaisei"
                End If
                szData = getItemData(szIniFile, szItemName)
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                ' 申立の日　年月日
                ' 提出年月日  （平成　　年　　月　　日）
                szData = getItemData(szIniFile, "minjiSaisei1")
                ' Unlike the other date items, getWareki runs here before isYukoDate, so the
                ' validity check receives the converted text.
                szData = getWareki(szData, 1)
                If isYukoDate(szData) = True Then
                    If szData.Length > 2 Then
                        Select Case szData.Substring(0, 2)
                            Case "平成"
                                ' In this row group, 平成 marks row 37 and 令和 marks row 36. The same
                                ' split applies to the two following dates in their own columns.
                                Call Add二重線(objWorkSheet, "CR37", "CU37")
                                szData = szData.Replace("平成", "")
                            Case "令和"
                                Call Add二重線(objWorkSheet, "CR36", "CU36")
                                szData = szData.Replace("令和", "")
                        End Select
                        szData = Trim(szData)
                        .Cells(lRow, "CV") = szData
                    End If
                End If
                ' 再生手続開始決定の日、年月日
                ' 手続開始決定年月日（平成　　年　　月　　日）
                szData = getItemData(szIniFile, "minjiSaisei2")
                If isYukoDate(szData) = True Then
                    szData = getWareki(szData, 1)
                    If szData.Length > 2 Then
                        Select Case szData.Substring(0, 2)
                            Case "平成"
                                Call Add二重線(objWorkSheet, "DT37", "DW37")
                                szData = szData.Replace("平成", "")
                            Case "令和"
                                Call Add二重線(objWorkSheet, "DT36", "DW36")
                                szData = szData.Replace("令和", "")
                        End Select
                        szData = Trim(szData)
                        .Cells(lRow, "DX") = szData
                    End If
                End If
                ' 「うち、確定年月日」
                ' 確定年月日
                ' （平成　　年　　月　　日）
                szData = getItemData(szIniFile, "minjiSaisei3")
                If isYukoDate(szData) = True Then
                    szData = getWareki(szData, 1)
                    If szData.Length > 2 Then
                        Select Case szData.Substring(0, 2)
                            Case "平成"
                                Call Add二重線(objWorkSheet, "EV37", "EY37")
                                szData = szData.Replace("平成", "")
                            Case "令和"
                                Call Add二重線(objWorkSheet, "EV36", "EY36")
                                szData = szData.Replace("令和", "")
                        End Select
                        szData = Trim(szData)
                        .Cells(lRow, "EZ") = szData
                    End If
                End If
                '----------------------------------------------------------------------------------------------------
                ' 防災協定　有無
                If bgKani = True Then
                    szItemName = "P4_防災協定有無"
                Else
                    szItemName = "bosai"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 42 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 営業停止　有無　（日数）
                If bgKani = True Then
                    szItemName = "P4_営業停止"
                Else
                    szItemName = "eigyoTeisi"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 48 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 処分の内容
                ' 指示処分
                If bgKani = True Then
                    szItemName = "P4_指示処分"
                Else
                    szItemName = "sijiShobun"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 51 + iRowOffset
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 監査の受審状況
                If bgKani = True Then
                    szItemName = "P4_監査受審状況"
                Else
                    szItemName = "kansa"
                End If
                szData = getItemData(szIniFile, szItemName)
                lRow = 57 + iRowOffset
                ' This item goes through getKansaResult instead of getHokenResult, while the cell
                ' and font handling stay the same.
                .Cells(lRow, "BR") = getKansaResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' 公認会計士等の数
                ' 本社社員のうち
                If bgKani = True Then
                    szItemName = "P4_一級経理事務士"
                Else
                    szItemName = "konin"
                End If
                lRow = 60 + iRowOffset
                szData = getItemData(szIniFile, szItemName)
                szData = szData.Replace(",", "")
                ' The count is padded to four characters before SetStrColNinzu, so "5" becomes "
                ' 5".
                szData = szData.PadLeft(4, " "c)
                Call SetStrColNinzu(objWorkSheet, szData, "BR", lRow)
                ' ２級経理事務士等の数
                If bgKani = True Then
                    szItemName = "P4_二級経理事務士"
                Else
                    szItemName = "nikyu"
                End If
                lRow = 63 + iRowOffset
                szData = getItemData(szIniFile, szItemName)
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(4, " "c)
                Call SetStrColNinzu(objWorkSheet, szData, "BR", lRow)
                '----------------------------------------------------------------------------------------------------
                ' 研究開発費
                lRow = 69 + iRowOffset
                If bgKani = True Then
                    szItemName = "P4_研究開発費"
                Else
                    szItemName = "kenkyuHekin"
                End If
                szData = getItemData(szIniFile, szItemName)
                szData = szData.Replace(",", "")
                ' Padding to ten characters matches the ten cells that SetStrColKingaku fills. For
                ' example, "123456" becomes four spaces followed by the digits, so the digits land
                ' in the rightmost six cells.
                szData = szData.PadLeft(10, " "c)
                Call SetStrColKingaku(objWorkSheet, szData, "BR", lRow)
                If bgKani = True Then
                    szItemName = "P4_研究開発費"
                Else
                    szItemName = "kenkyuKijyun"
                End If
                szData = getItemData(szIniFile, szItemName)
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " "c)
                ' The DU and EX columns receive the same ten-character padded form through
                ' SetStrCol with a width of 10.
                Call SetStrCol(objWorkSheet, szData, "DU", lRow, 0, 10, 2)
                If bgKani = True Then
                    szItemName = "P4_研究開発費"
                Else
                    szItemName = "kenkyuPre"
                End If
                szData = getItemData(szIniFile, szItemName)
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " "c)
                Call SetStrCol(objWorkSheet, szData, "EX", lRow, 0, 10, 2)
                '----------------------------------------------------------------------------------------------------
                ' 建設機械　保有台数  台
                lRow = 76 + iRowOffset
                If bgKani = True Then
                    szItemName = "P4_建設機械台数"
                Else
                    szItemName = "kikai"
                End If
                szData = getItemData(szIniFile, szItemName)
                szData = szData.Replace(",", "")
                ' The machine count is handled like the years figure above, stripped of commas and
                ' padded to three characters.
                szData = szData.PadLeft(3, " "c)
                Call SetStrCol(objWorkSheet, szData, "BR", lRow, 0, 3, 4)
                '----------------------------------------------------------------------------------------------------
                ' ISO9001
                lRow = 82 + iRowOffset
                If bgKani = True Then
                    szItemName = "P4_ISO9001"
                Else
                    szItemName = "iso9001"
                End If
                szData = getItemData(szIniFile, szItemName)
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                '----------------------------------------------------------------------------------------------------
                ' ISO14001
                lRow = 85 + iRowOffset
                If bgKani = True Then
                    szItemName = "P4_ISO14001"
                Else
                    szItemName = "iso14001"
                End If
                szData = getItemData(szIniFile, szItemName)
                .Cells(lRow, "BR") = getHokenResult(szData)
                .Cells(lRow, "BR").font.size = 11
                ' 若年技術職員数の継続的な育成（若手職員の割合が年々増加する傾向にある場合）
                lRow = 91 + iRowOffset
                If bgKani = True Then
                    szItemName = "P4_若年技術職員継続的育成"
                Else
                    szItemName = "jyakunenkeizoku"
                End If
                szData = getItemData(szIniFile, szItemName)
                ' The young-staff flags are converted by getJyakunenResult, and underlining is
                ' cleared on the cell.
                .Cells(lRow, "BR") = getJyakunenResult(szData)
                .Range("BR" & lRow).Font.Underline = xlUnderlineStyleNone    ' 下線なし
                .Cells(lRow, "BR").font.size = 11
                ' The three counts start at 0 and only change when the item text is numeric. They
                ' feed the two ratio calculations below.
                Dim iJyakunenA As Integer
                Dim iJyakunenB As Integer
                Dim iJyakunenC As Integer
                iJyakunenA = 0
                iJyakunenB = 0
                iJyakunenC = 0
                If bgKani = True Then
                    szItemName = "P4_技術職員数A"
                Else
                    szItemName = "jyakunenA"
                End If
                szData = getItemData(szIniFile, szItemName)
                ' A blank or non-numeric value leaves the count at 0, but the raw text is still
                ' written to the sheet. Assigning the string to an Integer converts it by the
                ' language's rules, and a number too large for Integer throws into the Catch.
                If IsNumeric(szData) = True Then
                    iJyakunenA = szData
                End If
                ' The "@" format makes Excel keep the value as text, so a string such as "05" is
                ' shown as typed.
                .Range("CZ" & lRow).NumberFormatLocal = "@"
                .Cells(lRow, "CZ") = szData
                .Range("CZ" & lRow).Font.Underline = xlUnderlineStyleNone    ' 下線なし
                If bgKani = True Then
                    szItemName = "P4_技術職員数B"
                Else
                    szItemName = "jyakunenB"
                End If
                szData = getItemData(szIniFile, szItemName)
                If IsNumeric(szData) = True Then
                    iJyakunenB = szData
                End If
                .Range("DZ" & lRow).NumberFormatLocal = "@"
                .Cells(lRow, "DZ") = szData
                .Range("DZ" & lRow).Font.Underline = xlUnderlineStyleNone    ' 下線なし
                If bgKani = True Then
                    szItemName = "P4_JYAKUNENBA"
                Else
                    szItemName = "jyakunenBA"
                End If
                szData = getItemData(szIniFile, szItemName)
                ' A ratio is computed only when the file gives no value and A is positive;
                ' otherwise the file's value, or an empty string, is written as is. For A=7 and
                ' B=2: 2/7×1000 = 285.71, floored to 285, divided by 10 = 28.5. That number then
                ' goes to dispNumKeta with one decimal place.
                If (szData.Length = 0) And (iJyakunenA > 0) Then
                    szData = Math.Floor((iJyakunenB / iJyakunenA) * 1000) / 10
                    szData = dispNumKeta(szData, 1)
                End If
                .Range("EZ" & lRow).NumberFormatLocal = "@"
                .Cells(lRow, "EZ") = szData
                .Range("EZ" & lRow).Font.Underline = xlUnderlineStyleNone    ' 下線なし
                ' 新規に若年技術職員を育成
                lRow = 95 + iRowOffset
                If bgKani = True Then
                    szItemName = "P4_新規若年技術職員育成"
                Else
                    szItemName = "jyakunensinki"
                End If
                szData = getItemData(szIniFile, szItemName)
                .Cells(lRow, "BR") = getJyakunenResult(szData)
                .Range("BR" & lRow).Font.Underline = xlUnderlineStyleNone    ' 下線なし
                .Cells(lRow, "BR").font.size = 11
                If bgKani = True Then
                    szItemName = "P4_技術職員数C"
                Else
                    szItemName = "jyakunenC"
                End If
                szData = getItemData(szIniFile, szItemName)
                If IsNumeric(szData) = True Then
                    iJyakunenC = szData
                End If
                .Range("DZ" & lRow).NumberFormatLocal = "@"
                .Cells(lRow, "DZ") = szData
                .Range("DZ" & lRow).Font.Underline = xlUnderlineStyleNone    ' 下線なし
                If bgKani = True Then
                    szItemName = "P4_JYAKUNENCA"
                Else
                    szItemName = "jyakunenCA"
                End If
                szData = getItemData(szIniFile, szItemName)
                ' This ratio is C over the same A, worked the same way. For A=4 and C=1, the value
                ' is 25.
                If (szData.Length = 0) And (iJyakunenA > 0) Then
                    szData = Math.Floor((iJyakunenC / iJyakunenA) * 1000) / 10
                    szData = dispNumKeta(szData, 1)
                End If
                .Range("EZ" & lRow).NumberFormatLocal = "@"
                .Cells(lRow, "EZ") = szData
                .Range("EZ" & lRow).Font.Underline = xlUnderlineStyleNone    ' 下線なし
                ' ************** データ印字 ***************
            End With
            '-------------
            If bVisible = True Then
                objWorkSheet.activate()
                objExcel.visible = True
            End If
        Catch oExcept As Exception
            ' Every exception ends here with one general message. Cells and shapes written before
            ' the failure remain on the sheet.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。", , )
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Writes the first ten characters of szStr into ten separate cells on row iRow, starting at
    ''' column szCol. An empty string returns without writing or clearing anything. Callers pad the
    ''' value to ten characters, so every index from 0 to 9 can be read.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, ByVal iRow As Long)
        Dim iStrCount As Integer
        Dim szString As String
        Dim szColumn As String
        Dim iWork As Integer
        iStrCount = 0
        szString = ""
        szColumn = ""

        '  データの存在チェック
        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            ' iWork is the column offset from szCol that is handed to GetSzCol. After characters
            ' 0, 3 and 6 it grows by 5, and otherwise by 4. This gives offsets 0, 5, 9, 13, 18,
            ' 22, 26, 31, 35 and 39, leaving wider gaps after the first, fourth and seventh
            ' characters.
            iWork = 0
            For iStrCount = 0 To 9
                If szStr.Length >= iStrCount Then
                    szString = szStr.Substring(iStrCount, 1)
                Else
                    szString = ""
                End If
                szColumn = GetSzCol(szCol, iWork)
                ' Each character is written as its own value with underline removed and an
                ' 11-point font. A leading pad space is written too, so it overwrites whatever the
                ' cell held before.
                .cells(iRow, szColumn).Value = szString
                .cells(iRow, szColumn).Font.Underline = xlUnderlineStyleNone    ' 下線なし
                .Cells(iRow, szColumn).font.size = 11
                Select Case iStrCount
                    Case 0, 3, 6
                        iWork = iWork + 5
                    Case Else
                        iWork = iWork + 4
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Draws two horizontal lines across one row. They run from the left edge of szRange1 to the
    ''' right edge of szRange2, and their vertical position comes from szRange1 alone.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String)
        Dim i1 As Integer, i2 As Integer
        Dim x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer
        Dim wx As Integer, wy As Integer
        With sheet
            ' Excel returns position values in points. Storing them in Integer variables turns
            ' them into whole numbers.
            i1 = .Range(szRange1).Left
            i2 = .Range(szRange1).Top
            wx = .Range(szRange2).Left + .Range(szRange2).Width - i1
            wy = .Range(szRange1).Height
        End With
        x1 = i1
        x2 = i1 + wx
        ' ２重線
        y1 = CInt(i2 + wy / 2 - 2)
        y2 = CInt(i2 + wy / 2 + 2)
        Call drawLineExe(sheet, x1, y1, x2, y1)
        Call drawLineExe(sheet, x1, y2, x2, y2)
    End Sub
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim objShape As Object
        ' When bgPrintImage is False, no shape is added and the counter stays unchanged, so Add二重線
        ' draws nothing.
        If bgPrintImage = False Then Exit Sub
        objShape = sheet.Shapes.AddLine(x1, y1, x2, y2)
        ' 線色　黒
        objShape.Line.ForeColor.RGB = RGB(0, 0, 0)
        ' 実体名
        objShape.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
        ' 実体表示のセット
        objShape.Line.Visible = True
        objShape = Nothing
        igKousinShpNum = igKousinShpNum + 1
    End Sub
End Module
