Option Strict Off
Option Explicit On

Imports ObdeTia.ModDateCommon
Imports ObdeTia.ModEtc
Imports ObdeTia.ModExcel
Imports ObdeTia.ModGlobal
Imports ObdeTia.ModMain
Imports ObdeTia.ModString

''' <summary>
''' The chosen sheet name is the only field declared here; bgKani, bgPrintImage, szgTodo, szgCorp
''' and igKousinShpNum are not declared in this module and are read or updated by it.
''' </summary>
Module ModEtcR0501Ibaraki
    ''' <summary>
    ''' This is a module field. Each call starts from this default, which is used if a selector or
    ''' prefecture matches no Case below.
    ''' </summary>
    Dim szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"

    ''' <summary>
    ''' objExcel must expose a sheets collection holding a sheet with the chosen name; otherwise the
    ''' lookup throws and the catch shows the generic message. bVisible decides whether that sheet
    ''' is activated and Excel made visible once every item is written.
    ''' </summary>
    Public Sub FenvovexEtcExOutR0501Ibaraki(ByRef objExcel As Object, ByVal bVisible As Boolean)

        ' The reset is needed because the field keeps the name from the previous call; without it
        ' a selector or region with no matching Case would reuse the last sheet.
        szgSheetNameOrg = "様式第二十五号の十一・別紙三"
        ' Selector values other than the three listed keep the default name.
        Select Case igSeibikyoku
            Case SEIBIKYOKU_KKS
                szgSheetNameOrg = "別紙三"
            Case SEIBIKYOKU_CHIHO
                ' Regions not listed here keep the default name.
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
                ' Four prefectures are passed, with the same arguments, to their own output
                ' routines. Exit Sub skips everything below for them, so neither the temp-file
                ' check nor the generic writes run.
                Select Case szgTodo
                    Case "北海道"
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
                        ' The trailing space is part of the name passed to the sheets lookup, so
                        ' it must match the tab name exactly.
                        szgSheetNameOrg = "改正後 "

                    Case "鹿児島県"
                        szgSheetNameOrg = "その他審査項目（新様式）"

                End Select
        End Select

        ' The input path is built by applying AppendBackslash to the GetTmpFolder path before the
        ' file name is appended.
        Dim szTempSjisPathfile As String
        szTempSjisPathfile = GetTmpFolder()
        AppendBackslash(szTempSjisPathfile)
        szTempSjisPathfile = szTempSjisPathfile & "tempSjis.txt"
        ' A missing file stops the sub with an information box before Excel is touched, so the
        ' sheet stays unchanged.
        If Not System.IO.File.Exists(szTempSjisPathfile) Then
            MsgBox("ファイルがありません（" & szTempSjisPathfile & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim oSheet As Object = Nothing
        Dim szItemData As String = ""
        Dim szMonth As String = ""
        Dim szItemName As String = ""
        Dim iRow As Long = 0
        ' iRowOffset is added to every fixed row below. 静岡県 gets 1, so the first insurance item
        ' goes to row 12 instead of 11, and because nothing resets the offset for that prefecture
        ' the shift applies down to the ISO rows.
        Dim iRowOffset As Integer = 0
        Select Case szgTodo
            Case "静岡県" : iRowOffset = 1
        End Select

        ' Everything from the sheet lookup onward sits in one Try. Any exception, including a
        ' sheet name the workbook lacks, ends the writes at that point, and cells already written
        ' stay as they are.
        Try
            'ExcelのSheet選択
            oSheet = objExcel.sheets(szgSheetNameOrg)

            'すべてのオートシェイプを削除
            DeleteAddShape(oSheet)


            oSheet.select()

            Dim currentCulture As New System.Globalization.CultureInfo("ja-JP", True)
            currentCulture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            Dim dtNow As Date = Now()

            ' Only these four prefectures get the company name szgCorp, each at its own cell. For
            ' 静岡県 the range EP7:GM7 is merged first, so the name spans that range.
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
                ' Throughout the sub, bgKani chooses between the P4_-prefixed key and the short
                ' key for the same item. Here each value read by getItemData is passed through
                ' getHokenResult and written to BQ in size 11.
                szItemName = "P4_雇用保険"
            Else
                szItemName = "koyoHoken"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            ' The six items from here to the one at base row 26 sit three rows apart, each at its
            ' base row plus iRowOffset.
            iRow = 11 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            If bgKani Then
                szItemName = "P4_健康保険"
            Else
                szItemName = "kenkoHoken"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            iRow = 14 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            If bgKani Then
                szItemName = "P4_厚生年金"
            Else
                szItemName = "koseNenkin"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            iRow = 17 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            If bgKani Then
                szItemName = "P4_退職金共済制度"
            Else
                szItemName = "kentaikyo"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            iRow = 20 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            If bgKani Then
                szItemName = "P4_退職一時金制度"
            Else
                szItemName = "taishokuichiji"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            iRow = 23 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            If bgKani Then
                szItemName = "P4_法定外労働災害補償制度"
            Else
                szItemName = "houteigai"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            iRow = 26 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            ' 茨城県 switches to an offset of -1 for the next block, so the rows at base 30 and 34
            ' become 29 and 33.
            Select Case szgTodo
                Case "茨城県"
                    iRowOffset = -1
            End Select

            '若年技術職員の継続的な育成・確保
            iRow = 30 + iRowOffset
            If bgKani Then
                szItemName = "P4_若年技術職員継続的育成"
            Else
                szItemName = "jyakunenkeizoku"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            ' getJyakunenResult is used here instead of getHokenResult. The underline clearing
            ' that follows is repeated on most cells written as plain values.
            oSheet.Cells(iRow, "BQ") = getJyakunenResult(szItemData)
            ' This clears any underline the template puts on these cells.
            oSheet.Range("BQ" & iRow).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(iRow, "BQ").font.size = 11

            ' digit1, digit2 and digit3 stay 0 unless the matching value is numeric. digit1 is the
            ' divisor for both ratios below, so a missing or non-numeric first count means no
            ' ratio is computed.
            Dim digit1 As Integer = 0
            Dim digit2 As Integer = 0
            Dim digit3 As Integer = 0

            If bgKani Then
                szItemName = "P4_技術職員数A"
            Else
                szItemName = "jyakunenA"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            If IsNumeric(szItemData) Then digit1 = CInt(szItemData)
            ' The cell is set to text format before writing, so Excel keeps the string exactly as
            ' read instead of converting it to a number.
            oSheet.Range("CV" & iRow).NumberFormatLocal = "@"
            oSheet.Cells(iRow, "CV") = szItemData
            oSheet.Range("CV" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szItemName = "P4_技術職員数B"
            Else
                szItemName = "jyakunenB"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            If IsNumeric(szItemData) Then digit2 = CInt(szItemData)
            oSheet.Range("EC" & iRow).NumberFormatLocal = "@"
            oSheet.Cells(iRow, "EC") = szItemData
            oSheet.Range("EC" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szItemName = "P4_JYAKUNENBA"
            Else
                szItemName = "jyakunenBA"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            ' When the file has no ratio and digit1 is positive, the ratio is computed as a
            ' percentage truncated to one decimal. Example: digit2 = 7 and digit1 = 40 give 7 / 40
            ' * 1000 = 175, which floors to 175 and divides to 17.5. digit2 = 1 and digit1 = 3
            ' give 333.33, which floors to 333 and becomes 33.3, so the value is cut off rather
            ' than rounded. Option Strict Off lets the Double go into the string before
            ' dispNumKeta receives it.
            If szItemData.Length = 0 And digit1 > 0 Then
                szItemData = Math.Floor(digit2 / digit1 * 1000) / 10
                szItemData = dispNumKeta(szItemData, 1)
            End If
            oSheet.Range("FJ" & iRow).NumberFormatLocal = "@"
            oSheet.Cells(iRow, "FJ") = szItemData
            oSheet.Range("FJ" & iRow).Font.Underline = xlUnderlineStyleNone

            '（4）新規若年技術職員の育成
            iRow = 34 + iRowOffset
            If bgKani Then
                szItemName = "P4_新規若年技術職員育成"
            Else
                szItemName = "jyakunensinki"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            oSheet.Cells(iRow, "BQ") = getJyakunenResult(szItemData)
            oSheet.Range("BQ" & iRow).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(iRow, "BQ").font.size = 11

            If bgKani Then
                szItemName = "P4_技術職員数C"
            Else
                szItemName = "jyakunenC"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            If IsNumeric(szItemData) Then digit3 = CInt(szItemData)
            oSheet.Range("EC" & iRow).NumberFormatLocal = "@"
            oSheet.Cells(iRow, "EC") = szItemData
            oSheet.Range("EC" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                szItemName = "P4_JYAKUNENCA"
            Else
                szItemName = "jyakunenCA"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            ' This is the same calculation for the second count, with digit3 over the divisor
            ' digit1 read in the earlier block. If that earlier read were moved below this point,
            ' digit1 would still be 0 here and no ratio would be computed.
            If szItemData.Length = 0 And digit1 > 0 Then
                szItemData = Math.Floor(digit3 / digit1 * 1000) / 10
                szItemData = dispNumKeta(szItemData, 1)
            End If
            oSheet.Range("FJ" & iRow).NumberFormatLocal = "@"
            oSheet.Cells(iRow, "FJ") = szItemData
            oSheet.Range("FJ" & iRow).Font.Underline = xlUnderlineStyleNone

            ' Only these three prefectures get these five figures. Each value loses its commas and
            ' is padded on the left to the cell count so its last digit lands in the last cell;
            ' for example "1,234" becomes "    1234" in an eight-cell field. The offset is set to
            ' 0 first, so for 茨城県 the rows are 36 and 39 rather than shifted by -1.
            Select Case szgTodo
                Case "茨城県"
                    iRowOffset = 0
                    iRow = 36 + iRowOffset
                    szItemName = "CPDtani"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(8, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", iRow, 8)

                    szItemName = "CPDeng"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "EJ", iRow, 6)

                    iRow = 39 + iRowOffset
                    szItemName = "CPDginokoujyo"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", iRow, 6)

                    szItemName = "CPDginonum"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "DM", iRow, 6)

                    szItemName = "CPDkojyo"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "FM", iRow, 6)

                Case "愛知県"
                    iRowOffset = 0
                    iRow = 38 + iRowOffset
                    szItemName = "CPDtani"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(8, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", iRow, 8)

                    ' This field shares row 38 with the previous one; only its start column
                    ' differs.
                    iRow = 38 + iRowOffset
                    szItemName = "CPDeng"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "EG", iRow, 6)

                    iRow = 42 + iRowOffset
                    szItemName = "CPDginokoujyo"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", iRow, 6)

                    szItemName = "CPDginonum"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "DO", iRow, 6)

                    szItemName = "CPDkojyo"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "FK", iRow, 6)

                Case "長崎県"
                    iRowOffset = 0
                    iRow = 38 + iRowOffset
                    szItemName = "CPDtani"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(8, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", iRow, 8)

                    iRow = 38 + iRowOffset
                    szItemName = "CPDeng"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "EM", iRow, 6)

                    iRow = 42 + iRowOffset
                    szItemName = "CPDginokoujyo"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "BQ", iRow, 6)

                    szItemName = "CPDginonum"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "DM", iRow, 6)

                    szItemName = "CPDkojyo"
                    szItemData = getItemData(szTempSjisPathfile, szItemName)
                    szItemData = szItemData.Replace(",", "")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColNum(oSheet, szItemData, "FN", iRow, 6)
            End Select

            ' From here 茨城県 uses an offset of -3, so row 45 becomes 42 and row 117 becomes 114.
            ' Other prefectures keep the offset they already had.
            Select Case szgTodo
                Case "茨城県" : iRowOffset = -3
            End Select

            iRow = 45 + iRowOffset
            szItemName = "woman"
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            ' These four items keep only their first character; an empty value writes an empty
            ' cell.
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(iRow, "BQ") = szItemData
            oSheet.Range("BQ" & iRow).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(iRow, "BQ").font.size = 11

            iRow = 48 + iRowOffset
            szItemName = "jisedai"
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(iRow, "BQ") = szItemData
            oSheet.Range("BQ" & iRow).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(iRow, "BQ").font.size = 11

            iRow = 51 + iRowOffset
            szItemName = "seishonen"
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(iRow, "BQ") = szItemData
            oSheet.Range("BQ" & iRow).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(iRow, "BQ").font.size = 11

            iRow = 54 + iRowOffset
            szItemName = "ccus"
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(iRow, "BQ") = szItemData
            oSheet.Range("BQ" & iRow).Font.Underline = xlUnderlineStyleNone
            oSheet.Cells(iRow, "BQ").font.size = 11

            iRow = 60 + iRowOffset
            If bgKani Then
                szItemName = "P4_営業年数"
            Else
                szItemName = "eigyoNensu"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            ' Commas are removed and the value is padded to three characters before SetStrCol
            ' spreads it from BQ.
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(3, " ")
            Call SetStrCol(oSheet, szItemData, "BQ", iRow, 0, 3, 4)

            '許可年月日
            Dim bNumRow3 As Boolean = False
            ' These four prefectures pass bNumRow3, so Add二重線 treats the era box as 1.5 times the
            ' cell height.
            Select Case szgTodo
                Case "千葉県", "新潟県", "静岡県", "沖縄県"
                    bNumRow3 = True
            End Select

            ' The license date is written to the same row as the years in business, at CT, with
            ' its era marks drawn over CO:CS.
            szItemData = getItemData(szTempSjisPathfile, "hatuKyoka")
            ' Only a date accepted by isYukoDate is written. The converted era string must be
            ' longer than two characters so that its first two characters can be read as the era
            ' name.
            If isYukoDate(szItemData) = True Then
                szItemData = getWareki(szItemData, 1)
                If szItemData.Length > 2 Then
                    Select Case szgTodo
                        Case "山形県"
                        Case Else
                            ' For the matching era, double lines are drawn through the two bands
                            ' of CO:CS that are not its own. Band 0 is left undrawn for 昭和, band 1
                            ' for 平成 and band 2 for 令和, and the era name is removed from the text.
                            ' Any other first two characters draw nothing and keep the text. For
                            ' 山形県 no lines are drawn and the era name stays in the written value.
                            Select Case szItemData.Substring(0, 2)
                                Case "昭和" : Add二重線(oSheet, "CO" & iRow, "CS" & iRow, 1, bNumRow3) : Add二重線(oSheet, "CO" & iRow, "CS" & iRow, 2, bNumRow3) : szItemData = szItemData.Replace("昭和", "")
                                Case "平成" : Add二重線(oSheet, "CO" & iRow, "CS" & iRow, 0, bNumRow3) : Add二重線(oSheet, "CO" & iRow, "CS" & iRow, 2, bNumRow3) : szItemData = szItemData.Replace("平成", "")
                                Case "令和" : Add二重線(oSheet, "CO" & iRow, "CS" & iRow, 0, bNumRow3) : Add二重線(oSheet, "CO" & iRow, "CS" & iRow, 1, bNumRow3) : szItemData = szItemData.Replace("令和", "")
                            End Select
                    End Select
                    szItemData = Trim(szItemData)
                    Select Case szgTodo
                    End Select
                    oSheet.Cells(iRow, "CT") = szItemData
                End If
            End If

            'kyugyoNen kyugyoTuki
            szItemData = getItemData(szTempSjisPathfile, "kyugyoNen")
            szMonth = getItemData(szTempSjisPathfile, "kyugyoTuki")
            If szItemData.Length > 0 Or szMonth.Length > 0 Then
                Select Case szgTodo
                End Select
                oSheet.Cells(iRow, "DV") = szItemData & "　年　" & szMonth & "　か月"
            End If

            szItemData = getItemData(szTempSjisPathfile, "kyugyoBiko")
            If szItemData.Length > 0 Then oSheet.Cells(iRow, "FC") = szItemData

            ' The next four writes share this row: a result in BQ and three dates in CT, EA and
            ' FH.
            iRow = 64 + iRowOffset

            If bgKani Then
                szItemName = "P4_民事再生法"
            Else
                szItemName = "minjiSaisei"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            ' Here getWareki runs before isYukoDate checks the value. Only the 平成 and 令和 prefixes
            ' are removed and no lines are drawn, so any other era name stays in the text.
            szItemData = getItemData(szTempSjisPathfile, "minjiSaisei1")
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
                    oSheet.Cells(iRow, "CT") = szItemData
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
                    oSheet.Cells(iRow, "EA") = szItemData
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

                    oSheet.Cells(iRow, "FH") = szItemData
                End If
            End If

            If bgKani Then
                szItemName = "P4_防災協定有無"
            Else
                szItemName = "bosai"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            ' Rows 70, 76 and 79 plus offset take their values through getHokenResult. The row at
            ' 85 uses getKansaResult instead.
            iRow = 70 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            '営業停止
            If bgKani Then
                szItemName = "P4_営業停止"
            Else
                szItemName = "eigyoTeisi"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            iRow = 76 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            '指示処分
            If bgKani Then
                szItemName = "P4_指示処分"
            Else
                szItemName = "sijiShobun"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            iRow = 79 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getHokenResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            '監査受審状況
            If bgKani Then
                szItemName = "P4_監査受審状況"
            Else
                szItemName = "kansa"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            iRow = 85 + iRowOffset
            oSheet.Cells(iRow, "BQ") = getKansaResult(szItemData)
            oSheet.Cells(iRow, "BQ").font.size = 11

            '一級
            If bgKani Then
                szItemName = "P4_一級経理事務士"
            Else
                szItemName = "konin"
            End If
            iRow = 88 + iRowOffset
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(4, " ")
            ' The count is padded to four characters and written from BQ by SetStrColNinzu; the
            ' row at 91 below does the same for the second count.
            SetStrColNinzu(oSheet, szItemData, "BQ", iRow)

            '二級
            If bgKani Then
                szItemName = "P4_二級経理事務士"
            Else
                szItemName = "nikyu"
            End If
            iRow = 91 + iRowOffset
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(4, " ")

            SetStrColNinzu(oSheet, szItemData, "BQ", iRow)

            '研究開発費
            iRow = 98 + iRowOffset
            ' The first figure goes one digit per cell through SetStrColKingaku from BQ, and the
            ' other two go through SetStrCol from DS and FG. With bgKani set, all three read the
            ' same key, so the same figure fills all three fields.
            If bgKani Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuHekin"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            Call SetStrColKingaku(oSheet, szItemData, "BQ", iRow)

            If bgKani Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuKijyun"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            Call SetStrCol(oSheet, szItemData, "DS", iRow, 0, 10, 3)

            If bgKani Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuPre"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            Call SetStrCol(oSheet, szItemData, "FG", iRow, 0, 10, 3)

            ' The count is padded to three characters like the years in business and written from
            ' BQ.
            iRow = 105 + iRowOffset
            If bgKani Then
                szItemName = "P4_建設機械台数"
            Else
                szItemName = "kikai"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(3, " ")
            Call SetStrCol(oSheet, szItemData, "BQ", iRow, 0, 3, 4)

            iRow = 111 + iRowOffset
            szItemName = "eco21"
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            ' These three items keep only their first character, like the flags above, but their
            ' underline is not cleared.
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(iRow, "BQ") = szItemData
            oSheet.Cells(iRow, "BQ").font.size = 11

            iRow = 114 + iRowOffset
            If bgKani Then
                szItemName = "P4_ISO9001"
            Else
                szItemName = "iso9001"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(iRow, "BQ") = szItemData
            oSheet.Cells(iRow, "BQ").font.size = 11

            iRow = 117 + iRowOffset
            If bgKani Then
                szItemName = "P4_ISO14001"
            Else
                szItemName = "iso14001"
            End If
            szItemData = getItemData(szTempSjisPathfile, szItemName)
            If szItemData.Length > 1 Then szItemData = szItemData.Substring(0, 1)
            oSheet.Cells(iRow, "BQ") = szItemData
            oSheet.Cells(iRow, "BQ").font.size = 11

            'シート選択
            If bVisible = True Then
                ' The sheet is activated and Excel made visible only when the caller asks for it.
                oSheet.activate()
                objExcel.visible = True ' エクセル表示
            End If

        Catch ex As Exception
            ' One message is shown for every exception, whatever its cause.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String, iIndex As Integer, Optional ByVal bNumRow3 As Boolean = False)

        ' All eight locals are Integer, so the point values read from Excel and the 1.5 scaling
        ' are rounded to whole points when assigned.
        Dim X1, Y1, X2, Y2, iwidth, ihight, iEndX, iLineY1 As Integer

        X1 = sheet.Range(szRange1).Left
        Y1 = sheet.Range(szRange1).Top
        iwidth = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - X1
        ihight = sheet.Range(szRange1).Height

        '罫線上の２行とる
        If bNumRow3 = True Then
            ihight = ihight * 1.5
        End If
        X2 = X1            '始点x座標
        iEndX = X1 + iwidth     '終点x座標
        iLineY1 = CInt(Y1 + ihight / 2 - 2)            '始点y座標
        Y2 = CInt(Y1 + ihight / 2 + 2)

        Select Case iIndex
            '区分中段
            Case 1
                iLineY1 = CInt(iLineY1 + ihight / 2)
                Y2 = CInt(Y2 + ihight / 2)
                '最下段
            Case 2
                iLineY1 = iLineY1 + ihight
                Y2 = Y2 + ihight
        End Select

        ' Both lines start at the left edge X1 (copied into X2) and end at iEndX.
        Call drawLineExe(sheet, X2, iLineY1, iEndX, iLineY1)
        Call drawLineExe(sheet, X2, Y2, iEndX, Y2)

    End Sub

    'ドロー機能 罫線を描く
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' Returns without drawing when bgPrintImage is False, so no era lines appear then. Each
        ' line is black and named from igKousinShpNum + 1. The shared counter is advanced after
        ' the shape is added, so consecutive lines get consecutive names.
        If bgPrintImage = False Then Exit Sub
        With sheet.Shapes.AddLine(x1, y1, x2, y2)
            .Line.ForeColor.RGB = RGB(0, 0, 0)
            ' Str puts a leading space before a non-negative number, and Trim removes it so the
            ' name has no gap, for example "KCSHAPE12".
            .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            .Line.Visible = True
        End With
        igKousinShpNum = igKousinShpNum + 1
    End Sub


    ''' <summary>
    ''' Writes a ten-character string one character per cell along row iRow. GetSzCol is given the
    ''' start column szCol and a running offset for each character. The offset grows by 4 per
    ''' character, or by 5 after the first, fourth and seventh characters, where nine, six and three
    ''' digits remain. That gives offsets 0, 5, 9, 13, 18, 22, 26, 31, 35, 39. An empty string
    ''' writes nothing, which is why callers pad to ten characters first.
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
                ' Each cell gets one character, with its underline cleared and font size 11.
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
    ''' Uses the same layout as SetStrColKingaku for any width iNum. The wider step comes before
    ''' each group of three characters counted from the right, chosen by how many characters remain
    ''' after the current one. For iNum = 6 the remaining counts run 5, 4, 3, 2, 1, 0, giving
    ''' offsets 0, 4, 8, 13, 17, 21. For iNum = 8 the offsets are 0, 4, 9, 13, 17, 22, 26, 30.
    ''' </summary>
    Private Sub SetStrColNum(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long, iNum As Long)
        Dim i As Integer = 0
        Dim szOne As String = ""
        Dim szColNow As String = ""
        Dim iCol As Integer = 0

        ' An empty string leaves the cells untouched, so whatever the template holds there stays.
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
