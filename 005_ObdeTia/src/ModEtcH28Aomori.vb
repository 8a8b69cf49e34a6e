' Fills the その他の審査項目 sheet of an already open Excel workbook from the text file tempSjis.txt in
' the program's temporary folder. The public sub reads each item with ModExcel.getItemData,
' converts or pads it, and writes it to fixed rows and columns. The global szgTodo shifts rows and
' columns for 和歌山県 and 青森県, and the global bgKani chooses which set of item keys is read.
' Era-dated fields have their era removed from the text. For 初許可日, Add二重線 also strikes through the
' two eras that do not match by drawing pairs of line shapes through drawLineExe. SetStrColKingaku
' spreads a ten-character amount over separate cells, and all Excel access is late bound, so any
' error ends the output in one catch that shows a message.
Imports System.IO
Module ModEtcH28Aomori
    ''' <summary>
    ''' Name of the template sheet looked up in the workbook; if the workbook has no sheet by this
    ''' name, the lookup throws and the catch in FenvovexEtcExOutH28Aomori shows its generic
    ''' message.
    ''' </summary>
    Dim szgSheetNameOrg As String = "その他の審査項目" 'テンプレート羽シート名
    'エクセル出力 その他の審査項目
    Public Sub FenvovexEtcExOutH28Aomori(ByRef objExcel As Object, ByVal bVisible As Boolean)

        ' The caller owns objExcel and must already have the workbook with the template sheet
        ' open; bVisible only decides whether Excel is shown at the end. Nothing is returned:
        ' results go straight into sheet cells and line shapes.
        Dim szFullPath As String
        szFullPath = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szFullPath)
        ' The data file is always tempSjis.txt directly inside the temporary folder;
        ' AppendBackslash runs first so the file name is not glued onto the folder name.
        szFullPath = szFullPath & "tempSjis.txt"

        ' A missing file stops the output before Excel is touched, so the sheet is left as it was.
        If Not File.Exists(szFullPath) Then
            MsgBox("ファイルがありません（" & szFullPath & "）", MsgBoxStyle.Information, "エクセル出力")
            Return
        End If

        Dim objSheet As Object = Nothing
        Dim szCellData As String = ""
        Dim szgMonth As String = ""
        Dim szItemName As String = ""
        Dim nowTime As Date
        Dim lngRow As Long = 0
        Dim iOffset As Integer = 0
        Dim szCol As String = ""
        ' Everything from here is late-bound COM work. An exception anywhere, including one from
        ' CInt or from a missing sheet, skips the rest and ends in the catch, and cells already
        ' written stay in place.
        Try

            objSheet = objExcel.sheets(szgSheetNameOrg)
            ' Called before Add二重線 draws anything, so whatever it does to the sheet's shapes
            ' happens before this run adds its own lines.
            ModExcel.DeleteAddShape(objSheet)

            objSheet.select()

            Dim udate As New System.Globalization.CultureInfo("ja-JP", True)
            udate.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            nowTime = Now

            ' For 和歌山県 the first block of rows sits one row higher, so 雇用保険 goes to row 10 instead
            ' of 11. Every other value of szgTodo, 青森県 included, keeps offset 0 here.
            Select Case szgTodo
                Case "和歌山県"
                    iOffset = -1
                Case Else
                    iOffset = 0
            End Select

            '雇用保険
            If bgKani Then
                ' bgKani picks between two key sets for the same item: P4_ keys with Japanese
                ' names, or romanized keys. Most items below repeat this pattern. The keys
                ' hatuKyoka, kyugyoNen, kyugyoTuki, kyugyoBiko and minjiSaisei1 to 3 are read the
                ' same way in both modes.
                szItemName = "P4_雇用保険"
            Else
                szItemName = "koyoHoken"
            End If

            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            ' These items go to column BS at rows three apart, 11, 14, 17, 20, 23 and 26 before
            ' the offset; getHokenResult turns the raw value into the text written there.
            lngRow = 11 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            ' The font size is set to 11 after every write into BS, so each result shows at that
            ' size whatever the template cell's size is.
            objSheet.Cells(lngRow, "BS").font.size = 11

            '健康保険
            If bgKani Then
                szItemName = "P4_健康保険"
            Else
                szItemName = "kenkoHoken"
            End If

            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            lngRow = 14 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '厚生年金
            If bgKani Then
                szItemName = "P4_厚生年金"
            Else
                szItemName = "koseNenkin"
            End If

            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            lngRow = 17 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '退職金共済制度
            If bgKani Then
                szItemName = "P4_退職金共済制度"
            Else
                szItemName = "kentaikyo"
            End If

            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            lngRow = 20 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '退職一時金制度
            If bgKani Then
                szItemName = "P4_退職一時金制度"
            Else
                szItemName = "taishokuichiji"
            End If

            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            lngRow = 23 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '法定外労災制度
            If bgKani Then
                szItemName = "P4_法定外労働災害補償制度"
            Else
                szItemName = "houteigai"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            lngRow = 26 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '営業年数
            lngRow = 32 + iOffset
            If bgKani Then
                szItemName = "P4_営業年数"
            Else
                szItemName = "eigyoNensu"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            ' Thousands separators are stripped and the number is right-aligned in three
            ' characters before SetStrCol writes it from BS; for example "12" becomes " 12".
            ' PadLeft does not shorten a longer value.
            szCellData = szCellData.Replace(",", "")
            szCellData = szCellData.PadLeft(3, " "c)
            ModEtc.SetStrCol(objSheet, szCellData, "BS", lngRow, 0, 3, 4)

            '初許可日
            Select Case szgTodo
                ' Each 和歌山県 column in this section is four columns left of the one used otherwise:
                ' CL/CP, CQ/CU, DS/DW and EZ/FD.
                Case "和歌山県"
                    szCol = "CL"
                Case Else
                    szCol = "CP"
            End Select

            Dim bAomori As Boolean = False
            ' bAomori is passed to Add二重線 as bNumRow3, which spaces the struck lines using 1.5
            ' times the row height.
            If szgTodo = "青森県" Then
                bAomori = True
            End If
            szCellData = ModExcel.getItemData(szFullPath, "hatuKyoka")
            ' getWareki is asked for a Japanese-era date string; the code below expects the era
            ' name in its first two characters.
            szCellData = ModDateCommon.getWareki(szCellData, 1)
            ' An invalid date, or one of two characters or fewer, writes nothing and draws no
            ' lines.
            If ModExcel.isYukoDate(szCellData) Then
                If szCellData.Length > 2 Then
                    ' The template lists the three eras stacked in five columns from szCol; the two eras that do not
                    ' match get a double line (index 0 top, 1 middle, 2 bottom), and the era text
                    ' is removed from the value. Any other era text is left in the value.
                    Select Case szCellData.Substring(0, 2)
                        Case "昭和"
                            ' The lines are placed on szCol and the four columns after it.
                            Add二重線(objSheet, szCol & lngRow, ModExcel.GetSzCol(szCol, 4) & lngRow, 1, bAomori)
                            Add二重線(objSheet, szCol & lngRow, ModExcel.GetSzCol(szCol, 4) & lngRow, 2, bAomori)
                            ' Replace removes every occurrence, not only the leading one; Trim
                            ' below then drops spaces left where the era stood.
                            szCellData = szCellData.Replace("昭和", "")
                        Case "平成"
                            Add二重線(objSheet, szCol & lngRow, ModExcel.GetSzCol(szCol, 4) & lngRow, 0, bAomori)
                            Add二重線(objSheet, szCol & lngRow, ModExcel.GetSzCol(szCol, 4) & lngRow, 2, bAomori)
                            szCellData = szCellData.Replace("平成", "")
                        Case "令和"
                            Add二重線(objSheet, szCol & lngRow, ModExcel.GetSzCol(szCol, 4) & lngRow, 0, bAomori)
                            Add二重線(objSheet, szCol & lngRow, ModExcel.GetSzCol(szCol, 4) & lngRow, 1, bAomori)
                            szCellData = szCellData.Replace("令和", "")
                    End Select
                    szCellData = Trim(szCellData)
                    ' The remaining date text goes to CQ or CU on the same row as 営業年数.
                    Select Case szgTodo
                        Case "和歌山県"
                            objSheet.Cells(lngRow, "CQ") = szCellData
                        Case Else
                            objSheet.Cells(lngRow, "CU") = szCellData
                    End Select
                End If
            End If

            '休業年月
            Select Case szgTodo
                Case "和歌山県"
                    szCol = "DS"
                Case Else
                    szCol = "DW"
            End Select

            szCellData = ModExcel.getItemData(szFullPath, "kyugyoNen")
            szgMonth = ModExcel.getItemData(szFullPath, "kyugyoTuki")
            If szCellData.Length > 0 Or szgMonth.Length > 0 Then
                objSheet.Cells(lngRow, szCol) = szCellData & "　年　" & szgMonth & "　か月"
            End If

            '休業の備考
            Select Case szgTodo
                Case "和歌山県"
                    szCol = "EZ"
                Case Else
                    szCol = "FD"
            End Select

            ' The note is written only when it is non-empty, so otherwise the template cell keeps
            ' its own content.
            szCellData = ModExcel.getItemData(szFullPath, "kyugyoBiko")
            If szCellData.Length > 0 Then
                objSheet.Cells(lngRow, szCol) = szCellData
            End If


            ' iOffset is reassigned before the 民事再生法 flag: 青森県 gets 1 and 和歌山県 −2. That gives rows
            ' 37 and 34, and 36 for every other szgTodo, which still has 0 from above.
            If szgTodo = "青森県" Then
                iOffset = 1
            ElseIf szgTodo = "和歌山県" Then
                iOffset = -2
            End If

            lngRow = 36 + iOffset
            '民事再生法
            If bgKani Then
                szItemName = "P4_民事再生法"
            Else
                szItemName = "minjiSaisei"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            ' The three 民事再生法 dates use a second offset. For 和歌山県 they land on row 37, three rows
            ' below its flag at 34; 青森県 stays on 37 with its flag, and the others stay on 36.
            If szgTodo = "青森県" Then
                iOffset = 1
            ElseIf szgTodo = "和歌山県" Then
                iOffset = 1
            Else
                iOffset = 0
            End If

            lngRow = 36 + iOffset
            Select Case szgTodo
                Case "和歌山県"
                    szCol = "CQ"
                Case Else
                    szCol = "CU"
            End Select

            ' Unlike 初許可日, only 平成 and 令和 are removed here and no lines are drawn, so a 昭和 date
            ' keeps its era text.
            szCellData = ModExcel.getItemData(szFullPath, "minjiSaisei1")
            szCellData = ModDateCommon.getWareki(szCellData, 1)
            If ModExcel.isYukoDate(szCellData) Then
                If szCellData.Length > 2 Then
                    Select Case szCellData.Substring(0, 2)
                        Case "平成"
                            szCellData = szCellData.Replace("平成", "")
                        Case "令和"
                            szCellData = szCellData.Replace("令和", "")
                    End Select
                    szCellData = Trim(szCellData)
                    objSheet.Cells(lngRow, szCol) = szCellData
                End If
            End If

            Select Case szgTodo
                Case "和歌山県"
                    szCol = "DX"
                Case Else
                    szCol = "EB"
            End Select

            ' Same steps as the first date; only the target column differs, EB or DX.
            szCellData = ModExcel.getItemData(szFullPath, "minjiSaisei2")
            szCellData = ModDateCommon.getWareki(szCellData, 1)
            If ModExcel.isYukoDate(szCellData) Then
                If szCellData.Length > 2 Then
                    Select Case szCellData.Substring(0, 2)
                        Case "平成"
                            szCellData = szCellData.Replace("平成", "")
                        Case "令和"
                            szCellData = szCellData.Replace("令和", "")
                    End Select
                    szCellData = Trim(szCellData)
                    objSheet.Cells(lngRow, szCol) = szCellData
                End If
            End If

            Select Case szgTodo
                Case "和歌山県"
                    szCol = "FE"
                Case Else
                    szCol = "FI"
            End Select

            szCellData = ModExcel.getItemData(szFullPath, "minjiSaisei3")
            szCellData = ModDateCommon.getWareki(szCellData, 1)
            If ModExcel.isYukoDate(szCellData) Then
                If szCellData.Length > 2 Then
                    Select Case szCellData.Substring(0, 2)
                        Case "平成"
                            szCellData = szCellData.Replace("平成", "")
                        Case "令和"
                            szCellData = szCellData.Replace("令和", "")
                    End Select
                    szCellData = Trim(szCellData)
                    objSheet.Cells(lngRow, szCol) = szCellData
                End If
            End If


            ' From here 和歌山県 uses offset 1, the same value 青森県 still has from above, so 防災協定有無 is
            ' row 43 for both and 42 for the others.
            If szgTodo = "和歌山県" Then
                iOffset = 1
            End If


            '防災協定有無
            If bgKani Then
                szItemName = "P4_防災協定有無"
            Else
                szItemName = "bosai"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            lngRow = 42 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '営業停止処分
            If bgKani Then
                szItemName = "P4_営業停止"
            Else
                szItemName = "eigyoTeisi"
            End If

            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            ' Rows continue at 48, 51 and 57, plus the same offset.
            lngRow = 48 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '指示処分
            If bgKani Then
                szItemName = "P4_指示処分"
            Else
                szItemName = "sijiShobun"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            lngRow = 51 + iOffset
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '監査受審状況
            If bgKani Then
                szItemName = "P4_監査受審状況"
            Else
                szItemName = "kansa"
            End If

            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            lngRow = 57 + iOffset
            ' This item is converted by getKansaResult rather than getHokenResult.
            objSheet.Cells(lngRow, "BS") = ModEtc.getKansaResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '１級経理事務士
            If bgKani Then
                szItemName = "P4_一級経理事務士"
            Else
                szItemName = "konin"
            End If
            lngRow = 60 + iOffset
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            szCellData = szCellData.Replace(",", "")
            ' Person counts are padded to four characters, for example "5" to "   5", before
            ' SetStrColNinzu writes them from BS.
            szCellData = szCellData.PadLeft(4, " "c)
            ModEtc.SetStrColNinzu(objSheet, szCellData, "BS", lngRow)

            '２級経理事務士
            If bgKani Then
                szItemName = "P4_二級経理事務士"
            Else
                szItemName = "nikyu"
            End If
            lngRow = 63 + iOffset
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            szCellData = szCellData.Replace(",", "")
            szCellData = szCellData.PadLeft(4, " "c)
            ModEtc.SetStrColNinzu(objSheet, szCellData, "BS", lngRow)

            '新研究開発費等
            lngRow = 70 + iOffset
            If bgKani Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuHekin"
            End If

            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            szCellData = szCellData.Replace(",", "")
            ' The amount is padded to ten characters, one for each cell SetStrColKingaku fills.
            ' For 和歌山県 the row is fixed at 70 rather than lngRow, which is 71 there.
            szCellData = szCellData.PadLeft(10, " "c)
            Select Case szgTodo
                Case "和歌山県"
                    SetStrColKingaku(objSheet, szCellData, "BS", 70)
                Case Else
                    SetStrColKingaku(objSheet, szCellData, "BS", lngRow)
            End Select

            If bgKani Then
                ' With bgKani the same P4_研究開発費 key is read for all three amounts, so one figure
                ' fills all three places; without it, kenkyuHekin, kenkyuKijyun and kenkyuPre are
                ' read separately.
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuKijyun"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            szCellData = szCellData.Replace(",", "")
            szCellData = szCellData.PadLeft(10, " "c)
            Select Case szgTodo
                Case "和歌山県"
                    ' For 和歌山県 the second and third amounts go to fixed row 75 at BT and DH,
                    ' instead of lngRow at DU and FI.
                    ModEtc.SetStrCol(objSheet, szCellData, "BT", 75, 0, 10, 3)
                Case Else
                    ModEtc.SetStrCol(objSheet, szCellData, "DU", lngRow, 0, 10, 3)
            End Select

            If bgKani Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuPre"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            szCellData = szCellData.Replace(",", "")
            szCellData = szCellData.PadLeft(10, " "c)
            Select Case szgTodo
                Case "和歌山県"
                    ModEtc.SetStrCol(objSheet, szCellData, "DH", 75, 0, 10, 3)
                Case Else
                    ModEtc.SetStrCol(objSheet, szCellData, "FI", lngRow, 0, 10, 3)
            End Select


            ' 和歌山県 now moves to offset 5, so 建設機械台数 lands on row 82, against 78 for 青森県 and 77 for
            ' the others.
            If szgTodo = "和歌山県" Then
                iOffset = 5
            End If


            '建設機械台数
            lngRow = 77 + iOffset
            If bgKani Then
                szItemName = "P4_建設機械台数"
            Else
                szItemName = "kikai"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            szCellData = szCellData.Replace(",", "")
            ' Same three-character right-aligned form as 営業年数.
            szCellData = szCellData.PadLeft(3, " "c)
            ModEtc.SetStrCol(objSheet, szCellData, "BS", lngRow, 0, 3, 4)

            'ISO9001
            lngRow = 83 + iOffset
            If bgKani Then
                szItemName = "P4_ISO9001"
            Else
                szItemName = "iso9001"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            'ISO14001
            lngRow = 86 + iOffset
            If bgKani Then
                szItemName = "P4_ISO14001"
            Else
                szItemName = "iso14001"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            objSheet.Cells(lngRow, "BS") = ModEtc.getHokenResult(szCellData)
            objSheet.Cells(lngRow, "BS").font.size = 11

            '若年技術職員継続的育成
            lngRow = 92 + iOffset
            If bgKani Then
                szItemName = "P4_若年技術職員継続的育成"
            Else
                szItemName = "jyakunenkeizoku"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            ' getJyakunenResult converts this flag; the staff counts and ratios below share this
            ' row.
            objSheet.Cells(lngRow, "BS") = ModEtc.getJyakunenResult(szCellData)
            ' This clears any underline the template cell carries.
            objSheet.Range("BS" & lngRow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(lngRow, "BS").font.size = 11

            ' iJyakunenA is the denominator for both ratios below. Non-numeric input leaves them at 0.
            Dim iJyakunenA As Integer = 0
            Dim iJyakunenB As Integer = 0
            Dim iJyakunenC As Integer = 0
            If bgKani Then
                szItemName = "P4_技術職員数A"
            Else
                szItemName = "jyakunenA"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            ' Only a numeric string is converted, and anything else leaves the count at 0. CInt
            ' rounds a fractional value, and a number outside the Integer range makes it throw,
            ' which ends the output in the catch.
            If IsNumeric(szCellData) Then
                iJyakunenA = CInt(szCellData)
            End If

            ' Text format is set before writing, so Excel keeps the string as written, unit
            ' included, instead of parsing it. The raw file value is shown, not iJyakunenA.
            objSheet.Range("CZ" & lngRow).NumberFormatLocal = "@"
            objSheet.Cells(lngRow, "CZ") = szCellData & "　(人)"
            objSheet.Range("CZ" & lngRow).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szItemName = "P4_技術職員数B"
            Else
                szItemName = "jyakunenB"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            If IsNumeric(szCellData) Then
                iJyakunenB = CInt(szCellData)
            End If

            ' 和歌山県 writes the bare value to DY without the unit; the others write it with "(人)" to
            ' EG.
            Select Case szgTodo
                Case "和歌山県"
                    objSheet.Range("DY" & lngRow).NumberFormatLocal = "@"
                    objSheet.Cells(lngRow, "DY") = szCellData
                    objSheet.Range("DY" & lngRow).Font.Underline = xlUnderlineStyleNone
                Case Else
                    objSheet.Range("EG" & lngRow).NumberFormatLocal = "@"
                    objSheet.Cells(lngRow, "EG") = szCellData & "　(人)"
                    objSheet.Range("EG" & lngRow).Font.Underline = xlUnderlineStyleNone
            End Select

            If bgKani Then
                szItemName = "P4_JYAKUNENBA"
            Else
                szItemName = "jyakunenBA"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            ' The ratio is computed only when the file gives none and A is positive, which also
            ' keeps the divisor nonzero. It is B per A as a percentage, truncated to one decimal:
            ' B 3 and A 7 give 3/7×1000 = 428.57, floored to 428, then 42.8. A value present in
            ' the file is written as given.
            If szCellData.Length = 0 And iJyakunenA > 0 Then
                szCellData = CStr(Math.Floor(iJyakunenB / iJyakunenA * 1000) / 10)
                szCellData = ModString.dispNumKeta(szCellData, 1)
            End If

            Select Case szgTodo
                Case "和歌山県"
                    ' With no file value and an A of 0 or non-numeric, the cell gets an empty
                    ' string, or just the unit outside 和歌山県.
                    objSheet.Range("FB" & lngRow).NumberFormatLocal = "@"
                    objSheet.Cells(lngRow, "FB") = szCellData
                    objSheet.Range("FB" & lngRow).Font.Underline = xlUnderlineStyleNone
                Case Else
                    objSheet.Range("FN" & lngRow).NumberFormatLocal = "@"
                    objSheet.Cells(lngRow, "FN") = szCellData & "　(％)"
                    objSheet.Range("FN" & lngRow).Font.Underline = xlUnderlineStyleNone
            End Select

            '新規若年技術職員育成
            lngRow = 96 + iOffset
            If bgKani Then
                szItemName = "P4_新規若年技術職員育成"
            Else
                szItemName = "jyakunensinki"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            objSheet.Cells(lngRow, "BS") = ModEtc.getJyakunenResult(szCellData)
            objSheet.Range("BS" & lngRow).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(lngRow, "BS").font.size = 11

            ' C is compared with the same A that was read in the row-92 block, so that block must
            ' run first.
            If bgKani Then
                szItemName = "P4_技術職員数C"
            Else
                szItemName = "jyakunenC"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            If IsNumeric(szCellData) Then
                iJyakunenC = CInt(szCellData)
            End If


            Select Case szgTodo
                Case "和歌山県"
                    objSheet.Range("DY" & lngRow).NumberFormatLocal = "@"
                    objSheet.Cells(lngRow, "DY") = szCellData
                    objSheet.Range("DY" & lngRow).Font.Underline = xlUnderlineStyleNone
                Case Else
                    objSheet.Range("EG" & lngRow).NumberFormatLocal = "@"
                    objSheet.Cells(lngRow, "EG") = szCellData & "　(人)"
                    objSheet.Range("EG" & lngRow).Font.Underline = xlUnderlineStyleNone
            End Select

            If bgKani Then
                szItemName = "P4_JYAKUNENCA"
            Else
                szItemName = "jyakunenCA"
            End If
            szCellData = ModExcel.getItemData(szFullPath, szItemName)
            If szCellData.Length = 0 And iJyakunenA > 0 Then
                ' Same formula with C in place of B: C 2 and A 7 give 285.71, floored to 285,
                ' shown as 28.5.
                szCellData = CStr(Math.Floor(iJyakunenC / iJyakunenA * 1000) / 10)
                szCellData = ModString.dispNumKeta(szCellData, 1)
            End If

            Select Case szgTodo
                Case "和歌山県"
                    objSheet.Range("FB" & lngRow).NumberFormatLocal = "@"
                    objSheet.Cells(lngRow, "FB") = szCellData
                    objSheet.Range("FB" & lngRow).Font.Underline = xlUnderlineStyleNone
                Case Else
                    objSheet.Range("FN" & lngRow).NumberFormatLocal = "@"
                    objSheet.Cells(lngRow, "FN") = szCellData & "　(％)"
                    objSheet.Range("FN" & lngRow).Font.Underline = xlUnderlineStyleNone
            End Select


            ' When bVisible is False the sheet is not activated and Excel's visibility is left as
            ' the caller set it.
            If bVisible = True Then
                objSheet.activate()
                objExcel.visible = True
            End If
        Catch oExcept As Exception
            ' Every failure produces this one message; the exception detail is not shown.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try

    End Sub

    '新研究開発費用用の値を設定する
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        ' Writes the first ten characters of szStr one per cell along row iRow, starting at szCol.
        ' The column gap is 5 after character indexes 0, 3 and 6 and 4 otherwise. The characters
        ' therefore land at offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39 from szCol, which
        ' splits a ten-digit amount into groups of 1, 3, 3 and 3. Each cell is set to size 11 with
        ' no underline.
        Dim i As Integer = 0
        Dim szMoji As String = ""   '１文字ずつ入れる為の変数
        Dim szColNew As String = ""  '１文字ずつ入れる為の変数  OHシートのセルの列名

        Dim iOffset As Integer = 0  'オフセット（一文字ごとのセルの間の個数）
        ' An empty string writes nothing; the caller in this module pads to ten characters, so it
        ' always passes at least ten.
        If szStr.Length = 0 Then Exit Sub
        Dim objSheet As Object
        objSheet = sheet

        iOffset = 0
        i = 0

        '10文字決め打ち
        Do
            ' With at least ten characters this test is always true. Only the first ten characters
            ' are written, so an 11-digit value shows its first ten digits.
            If szStr.Length >= i Then
                szMoji = szStr.Substring(i, 1)  '1文字を取り出す
            Else
                szMoji = ""
            End If
            ' GetSzCol turns the base column and the running offset into the target column
            ' letters.
            szColNew = ModExcel.GetSzCol(szCol, iOffset)
            objSheet.cells(iRow, szColNew).Value = szMoji
            objSheet.cells(iRow, szColNew).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(iRow, szColNew).font.size = 11
            Select Case i
                Case 0, 3, 6
                    iOffset += 5
                Case Else
                    iOffset += 4
            End Select
            i += 1

        Loop While i <= 9

        objSheet = Nothing

    End Sub

    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String, ByVal iIndex As Integer, Optional ByVal bNumRow3 As Boolean = False)
        Dim offset As Integer
        Dim x1 As Integer
        Dim y1 As Integer
        Dim height As Integer
        Dim x1Start As Integer, x1Goal As Integer, y1Start As Integer, y1Goal As Integer

        offset = sheet.Range(szRange1).Left
        y1 = sheet.Range(szRange1).Top
        ' x1 is the width from the left edge of szRange1 to the right edge of szRange2, so x1Goal
        ' below is that right edge.
        x1 = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - offset
        height = sheet.Range(szRange1).Height

        If bNumRow3 = True Then
            ' height is an Integer, so the scaled height and the halves added below are rounded to
            ' whole points.
            height = height * 1.5
        End If

        x1Start = offset
        x1Goal = offset + x1
        y1Start = CInt(y1 + height / 2 - 2)
        y1Goal = CInt(y1 + height / 2 + 2)

        ' Any index other than 1 or 2 keeps the index-0 position.
        Select Case iIndex
            Case 1
                y1Start += (height / 2)
                y1Goal += (height / 2)
            Case 2
                y1Start += height
                y1Goal += height
        End Select

        ' Both lines run the full width at a constant y; drawLineExe draws them only when
        ' bgPrintImage is set.
        drawLineExe(sheet, x1Start, y1Start, x1Goal, y1Start)
        drawLineExe(sheet, x1Start, y1Goal, x1Goal, y1Goal)
    End Sub

    '線（罫線を含む）を描画する
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim oshp As Object
        Dim newShape As Object
        ' Without bgPrintImage nothing is added and the shape counter does not change, so Add二重線
        ' leaves no trace on the sheet.
        If bgPrintImage Then
            oshp = sheet.Shapes
            newShape = oshp.AddLine(x1, y1, x2, y2)
            newShape.Line.ForeColor.RGB = RGB(0, 0, 0)
            ' Each shape is named KCSHAPE plus the next value of the global counter
            ' igKousinShpNum. Str puts a leading space before a positive number, which Trim
            ' removes, so counter 4 gives KCSHAPE5 and the counter then becomes 5.
            newShape.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            newShape.Line.Visible = True
            newShape = Nothing
            igKousinShpNum += 1
        End If
    End Sub

End Module
