' Fills one worksheet of an already open Excel workbook with review-item answers for a
' construction-business application, reading each value by item name from a temporary text file
' through getItemData. The main routine picks the target sheet name from modMain.igSeibikyoku and
' modMain.szgTodo, or hands the whole job to another module's routine for some prefectures. It
' then writes values into fixed template rows and columns, spreading multi-digit numbers across
' one cell per digit through SetStrColNum and SetStrColKingaku. For dates it strikes out the
' unused era choices with pairs of line shapes drawn by Add二重線 and drawLineExe. The global flags
' bgKani and bgPrintImage, the shape counter igKousinShpNum and the module-level sheet name all
' carry state into this code from outside.
Imports System.IO
Module ModEtcR0501Okinawa
    ''' <summary>
    ''' Module-level, so it keeps its value between calls: when no case below matches, the sheet
    ''' looked up is whatever name the previous call (or this initializer) left here.
    ''' </summary>
    Private szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"
    '
    ' ソフト更新・・・令和０２年度より対応（エクセル）
    '
    Public Sub FenvovexEtcExOutR0501Okinawa(ByRef objExcel As Object _
                              , ByVal bVisible As Boolean)

        ' Chooses the worksheet name to write into. When igSeibikyoku is 2, szgTodo is matched
        ' against regional names; when it is 3, against prefecture names. The sheet is later
        ' fetched by this exact string, so spaces such as the leading one in " (新)" or the
        ' trailing one in "改正後 " must match the workbook exactly.
        Select Case modMain.igSeibikyoku
            Case 1
                szgSheetNameOrg = "別紙三"
            Case 2
                Select Case modMain.szgTodo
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
            Case 3
                Select Case modMain.szgTodo
                    Case "北海道"
                        ' These prefectures are filled entirely by a separate routine with the
                        ' same arguments, so this method returns at once and nothing below runs
                        ' for them.
                        Call ModEtcH27Hokkaido.FenvovexEtcExOutH27Hokkaido(objExcel, bVisible)
                        Exit Sub

                    Case "栃木県"
                        Call ModEtcH28Tochigi.FenvovexEtcExOutH28Tochigi(objExcel, bVisible)
                        Exit Sub


                    Case "長野県"
                        Call ModEtcNagano.FenvovexEtcExOutNagano(objExcel, bVisible)
                        Exit Sub


                    Case "徳島県"
                        Call ModEtcH28Tokushima.FenvovexEtcExOutH28Tokushima(objExcel, bVisible)
                        Exit Sub

                    Case "富山県"
                        szgSheetNameOrg = "別紙三"
                    Case "東京都", "神奈川県", "福井県"
                        szgSheetNameOrg = "その他の審査項目（社会性等）"
                    Case "山形県", "愛知県", "山口県"
                        szgSheetNameOrg = "別紙三"
                    Case "福島県", "青森県", "岩手県", "新潟県", "石川県", "静岡県"
                        szgSheetNameOrg = "その他の審査項目"
                    Case "宮城県", "群馬県", "埼玉県", "千葉県", "茨城県", "山梨県", "岐阜県",
                         "大阪府", "三重県", "岡山県", "愛媛県", "大分県", "秋田県", "滋賀県",
                         "島根県", "高知県",
                         "奈良県"
                        szgSheetNameOrg = "改正後"
                    Case "広島県"
                        szgSheetNameOrg = "2004"
                    Case "和歌山県"
                        szgSheetNameOrg = "別紙3_社会性等"
                    Case "鳥取県"
                        szgSheetNameOrg = "20004帳票"
                    Case "沖縄県"
                        szgSheetNameOrg = " (新)"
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
                        Call ModEtcSaga.FenvovexEtcExOutSage(objExcel, bVisible)
                        Exit Sub

                    Case "長崎県", "鹿児島県"
                        szgSheetNameOrg = "改正後 "
                End Select
        End Select

        ' The input file must already exist in the temp folder; without it the user is told and no
        ' sheet is touched.
        Dim csvPath As String = GetTmpFolder()
        Call AppendBackslash(csvPath)
        csvPath = csvPath + "tempSjis.txt"
        If Not File.Exists(csvPath) Then
            MsgBox("ファイルがありません（" + csvPath + "）", vbInformation, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing

        Dim szItemVal As String = ""    '対象項目の値
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim _itemName As String = ""
        Dim iPosY As Long = 0   '対象行

        ' Row offset added to the template rows; 静岡県 is one row lower, for example employment
        ' insurance goes to row 9 instead of row 8.
        Dim adder As Integer = 0
        If modMain.szgTodo = "静岡県" Then
            adder = 1
        End If
        Try

            ' Fails inside the Try if no sheet has this name, so a wrong name ends in the generic
            ' error message below.
            sheet = objExcel.sheets(szgSheetNameOrg)
            Call DeleteAddShape(sheet)

            sheet.select()


            Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", True)
            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            Dim dtMyDate As DateTime = DateAndTime.Now


            ' The company name goes into a prefecture-specific cell; for 静岡県 the target range is
            ' merged first so the name fits across EP to GM.
            Select Case modMain.szgTodo
                Case "千葉県"
                    sheet.Cells(111, "EZ") = szgCorp
                Case "静岡県"
                    sheet.Range("EP7:GM7").MergeCells = True
                    sheet.Cells(7, "EP") = szgCorp
                Case "三重県"
                    sheet.Cells(4, "DZ") = "申請者 " + szgCorp
                Case "広島県"
                    sheet.Cells(6, "EO") = szgCorp
            End Select


            ' 健康保険等の加入状況  雇用保険
            szItemVal = ""
            ' bgKani switches every item below between the "P4_" key set and the romanized key
            ' set; the row positions are the same either way.
            If bgKani Then
                _itemName = "P4_雇用保険"
            Else
                _itemName = "koyoHoken"
            End If
            szItemVal = getItemData(csvPath, _itemName)

            iPosY = 8 + adder
            ' getHokenResult turns the stored code into the text shown in column BQ; the same
            ' pattern repeats every three rows from 8 to 23.
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11

            ' 健康保険等の加入状況  健康保険
            szItemVal = ""
            If bgKani Then
                _itemName = "P4_健康保険"
            Else
                _itemName = "kenkoHoken"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 11 + adder
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11

            ' 健康保険等の加入状況  厚生年金
            szItemVal = ""
            If bgKani Then
                _itemName = "P4_厚生年金"
            Else
                _itemName = "koseNenkin"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 14 + adder
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 健康保険等の加入状況  退職金共済制度
            szItemVal = ""
            If bgKani Then
                _itemName = "P4_退職金共済制度"
            Else
                _itemName = "kentaikyo"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 17 + adder
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 健康保険等の加入状況  退職一時金制度
            szItemVal = ""
            If bgKani Then
                _itemName = "P4_退職一時金制度"
            Else
                _itemName = "taishokuichiji"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 20 + adder
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 健康保険等の加入状況  法定外労働災害補償制度
            szItemVal = ""
            If bgKani Then
                _itemName = "P4_法定外労働災害補償制度"
            Else
                _itemName = "houteigai"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 23 + adder
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 若年技術職員の継続的育成
            If modMain.szgTodo = "茨城県" Then
                adder = -1
            End If
            iPosY = 26 + adder
            If bgKani Then
                _itemName = "P4_若年技術職員継続的育成"
            Else
                _itemName = "jyakunenkeizoku"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            sheet.Cells(iPosY, "BQ") = getJyakunenResult(szItemVal)
            ' Any underline from the template is removed.
            sheet.Range("BQ" & iPosY).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' Staff counts A, B and C stay 0 when the stored text is not numeric; a count A of 0
            ' blocks the ratio calculations below.
            Dim cntA As Integer = 0
            Dim cntB As Integer = 0
            Dim cntC As Integer = 0

            If bgKani Then
                _itemName = "P4_技術職員数A"
            Else
                _itemName = "jyakunenA"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            If IsNumeric(szItemVal) Then
                cntA = CInt(szItemVal)
            End If
            ' Text format keeps the value exactly as read instead of letting Excel reinterpret it
            ' as a number.
            sheet.Range("CX" & iPosY).NumberFormatLocal = "@"
            sheet.Cells(iPosY, "CX") = szItemVal
            sheet.Range("CX" & iPosY).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                _itemName = "P4_技術職員数B"
            Else
                _itemName = "jyakunenB"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            If IsNumeric(szItemVal) Then
                cntB = CInt(szItemVal)
            End If
            sheet.Range("EE" & iPosY).NumberFormatLocal = "@"
            sheet.Cells(iPosY, "EE") = szItemVal
            sheet.Range("EE" & iPosY).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                _itemName = "P4_JYAKUNENBA"
            Else
                _itemName = "jyakunenBA"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            ' The ratio is computed only when the file gives none and A is positive. Example: A=7,
            ' B=3 gives 3/7*1000 = 428.57, floor 428, /10 = 42.8, which is passed to dispNumKeta
            ' with 1.
            If (szItemVal.Length = 0) And (cntA > 0) Then
                szItemVal = Math.Floor((cntB / cntA) * 1000) / 10
                szItemVal = dispNumKeta(szItemVal, 1)
            End If
            sheet.Range("FL" & iPosY).NumberFormatLocal = "@"
            sheet.Cells(iPosY, "FL") = szItemVal
            sheet.Range("FL" & iPosY).Font.Underline = xlUnderlineStyleNone

            ' 新規若年技術職員の継続的育成
            iPosY = 30 + adder
            If bgKani Then
                _itemName = "P4_新規若年技術職員育成"
            Else
                _itemName = "jyakunensinki"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            sheet.Cells(iPosY, "BQ") = getJyakunenResult(szItemVal)
            sheet.Range("BQ" & iPosY).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iPosY, "BQ").font.size = 11

            If bgKani Then
                _itemName = "P4_技術職員数C"
            Else
                _itemName = "jyakunenC"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            If IsNumeric(szItemVal) Then
                cntC = CInt(szItemVal)
            End If
            sheet.Range("EE" & iPosY).NumberFormatLocal = "@"
            sheet.Cells(iPosY, "EE") = szItemVal
            sheet.Range("EE" & iPosY).Font.Underline = xlUnderlineStyleNone

            If bgKani Then
                _itemName = "P4_JYAKUNENCA"
            Else
                _itemName = "jyakunenCA"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            ' Same calculation as the B ratio, using count C over count A; it stays empty if A is
            ' 0 and the file has no value.
            If (szItemVal.Length = 0) And (cntA > 0) Then
                szItemVal = Math.Floor((cntC / cntA) * 1000) / 10
                szItemVal = dispNumKeta(szItemVal, 1)
            End If
            sheet.Range("FL" & iPosY).NumberFormatLocal = "@"
            sheet.Cells(iPosY, "FL") = szItemVal
            sheet.Range("FL" & iPosY).Font.Underline = xlUnderlineStyleNone

            ' 監理技術者資格者証交付者
            adder = 0
            iPosY = 34 + adder

            _itemName = "CPDtani"
            szItemVal = getItemData(csvPath, _itemName)
            ' Commas are stripped and the text is right-aligned to the field width so the last
            ' digit always lands in the last cell. Example: "1,234" becomes "    1234" across 8
            ' cells.
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(8)
            ' Writes one character per cell starting at BQ; the width passed must equal the
            ' padding width above.
            SetStrColNum(sheet, szItemVal, "BQ", iPosY, 8)

            _itemName = "CPDeng"
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(6)
            SetStrColNum(sheet, szItemVal, "EM", iPosY, 6)

            ' 主任技術者資格者証交付者
            iPosY = 37 + adder

            _itemName = "CPDginokoujyo"
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(6)
            SetStrColNum(sheet, szItemVal, "BQ", iPosY, 6)

            _itemName = "CPDginonum"
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(6)
            SetStrColNum(sheet, szItemVal, "DM", iPosY, 6)

            _itemName = "CPDkojyo"
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(6)
            SetStrColNum(sheet, szItemVal, "FN", iPosY, 6)


            ' 女性の雇用状況
            iPosY = 40 + adder
            _itemName = "woman"
            szItemVal = getItemData(csvPath, _itemName)
            ' Only the first character of the answer is written, so a longer stored value such as
            ' a code followed by a label is cut down to its code.
            If szItemVal.Length > 1 Then
                szItemVal = szItemVal.Substring(0, 1)
            End If
            sheet.Cells(iPosY, "BQ") = szItemVal
            sheet.Range("BQ" & iPosY).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 次世代認定
            iPosY = 43 + adder
            _itemName = "jisedai"
            szItemVal = getItemData(csvPath, _itemName)
            If szItemVal.Length > 1 Then
                szItemVal = szItemVal.Substring(0, 1)
            End If
            sheet.Cells(iPosY, "BQ") = szItemVal
            sheet.Range("BQ" & iPosY).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 青少年の雇用の促進等に関する法律
            iPosY = 46 + adder
            _itemName = "seishonen"
            szItemVal = getItemData(csvPath, _itemName)
            If szItemVal.Length > 1 Then
                szItemVal = szItemVal.Substring(0, 1)
            End If
            sheet.Cells(iPosY, "BQ") = szItemVal
            sheet.Range("BQ" & iPosY).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' ＣＣＵＳの導入
            iPosY = 49 + adder
            _itemName = "ccus"
            szItemVal = getItemData(csvPath, _itemName)
            If szItemVal.Length > 1 Then
                szItemVal = szItemVal.Substring(0, 1)
            End If
            sheet.Cells(iPosY, "BQ") = szItemVal
            sheet.Range("BQ" & iPosY).Font.Underline = xlUnderlineStyleNone
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 営業年数
            iPosY = 55 + adder
            If bgKani Then
                _itemName = "P4_営業年数"
            Else
                _itemName = "eigyoNensu"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(3)
            ' The business years are padded to 3 characters before SetStrCol spreads them from BQ.
            Call SetStrCol(sheet, szItemVal, "BQ", iPosY, 0, 3, 4)


            ' 経営管理（許可更新時の経験）－経営業務の管理責任者等の常勤の確認
            Dim add複数行 As Boolean = False
            If modMain.szgTodo = "千葉県" Or
                modMain.szgTodo = "新潟県" Or
                modMain.szgTodo = "静岡県" Then
                add複数行 = True
            End If
            szItemVal = getItemData(csvPath, "hatuKyoka")
            ' The start-of-permit date is used only if IsYukoDate accepts it. getWareki then gives
            ' text beginning with the era name, and the two-character era prefix decides which era
            ' choices get struck out.
            If IsYukoDate(szItemVal) = True Then
                szItemVal = getWareki(szItemVal, 1)
                If szItemVal.Length > 2 Then
                    Select Case modMain.szgTodo
                        Case "山形県"
                        Case Else
                            ' Each era leaves one band unstruck: 昭和 keeps the top, 平成 the middle,
                            ' 令和 the bottom. For 山形県 nothing is struck and the era name is not
                            ' removed, so CT receives the full era-dated text.
                            Select Case szItemVal.Substring(0, 2)
                                Case "昭和"
                                    Call Add二重線(sheet, "CO" & iPosY, "CS" & iPosY, 1, add複数行)
                                    Call Add二重線(sheet, "CO" & iPosY, "CS" & iPosY, 2, add複数行)
                                    szItemVal = szItemVal.Replace("昭和", "")
                                Case "平成"
                                    Call Add二重線(sheet, "CO" & iPosY, "CS" & iPosY, 0, add複数行)
                                    Call Add二重線(sheet, "CO" & iPosY, "CS" & iPosY, 2, add複数行)
                                    szItemVal = szItemVal.Replace("平成", "")
                                Case "令和"
                                    Call Add二重線(sheet, "CO" & iPosY, "CS" & iPosY, 0, add複数行)
                                    Call Add二重線(sheet, "CO" & iPosY, "CS" & iPosY, 1, add複数行)
                                    szItemVal = szItemVal.Replace("令和", "")
                            End Select
                    End Select
                    ' Only the part after the era name goes into CT, since the era is shown by the
                    ' struck lines.
                    szItemVal = Trim(szItemVal)
                    Select Case modMain.szgTodo
                        Case Else
                            sheet.Cells(iPosY, "CT") = szItemVal
                    End Select
                End If
            End If
            szYear = getItemData(csvPath, "kyugyoNen") '休業等の年数(年)
            szMonth = getItemData(csvPath, "kyugyoTuki") '休業等の年数(か月)
            If szYear.Length > 0 Or szMonth.Length > 0 Then
                Select Case modMain.szgTodo
                    Case Else
                        sheet.Cells(iPosY, "DV") = szYear + "　年　" + szMonth + "　か月"
                End Select
            End If
            szItemVal = getItemData(csvPath, "kyugyoBiko")    '休業（備考）
            If szItemVal.Length > 0 Then
                sheet.Cells(iPosY, "FC") = szItemVal
            End If

            ' 民事再生法による再生手続開始の決定及び申立て
            iPosY = 59 + adder
            If bgKani Then
                _itemName = "P4_民事再生法"
            Else
                _itemName = "minjiSaisei"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11

            ' 民事再生法による再生手続開始の決定及び申立て H20.4.1
            szItemVal = getItemData(csvPath, "minjiSaisei1")
            ' Unlike the permit date above, the conversion here happens before the validity check,
            ' so IsYukoDate sees the converted text.
            szItemVal = getWareki(szItemVal, 1)
            If IsYukoDate(szItemVal) = True Then
                If szItemVal.Length > 2 Then
                    Select Case szItemVal.Substring(0, 2)
                        Case "平成"
                            szItemVal = szItemVal.Replace("平成", "")
                        Case "令和"
                            szItemVal = szItemVal.Replace("令和", "")
                    End Select
                    szItemVal = Trim(szItemVal)
                    Select Case modMain.szgTodo
                        Case Else
                            sheet.Cells(iPosY, "CT") = szItemVal
                    End Select
                End If
            End If
            ' 民事再生法による再生手続開始の決定及び申立て H20.10.1
            szItemVal = getItemData(csvPath, "minjiSaisei2")
            szItemVal = getWareki(szItemVal, 1)
            If IsYukoDate(szItemVal) = True Then
                If szItemVal.Length > 2 Then
                    Select Case szItemVal.Substring(0, 2)
                        Case "平成"
                            szItemVal = szItemVal.Replace("平成", "")
                        Case "令和"
                            szItemVal = szItemVal.Replace("令和", "")
                    End Select
                    szItemVal = Trim(szItemVal)
                    Select Case modMain.szgTodo
                        Case Else
                            sheet.Cells(iPosY, "EA") = szItemVal
                    End Select
                End If
            End If
            ' 民事再生法による再生手続開始の決定及び申立て H21.10.1
            szItemVal = getItemData(csvPath, "minjiSaisei3")
            szItemVal = getWareki(szItemVal, 1)
            If IsYukoDate(szItemVal) = True Then
                If szItemVal.Length > 2 Then
                    Select Case szItemVal.Substring(0, 2)
                        Case "平成"
                            szItemVal = szItemVal.Replace("平成", "")
                        Case "令和"
                            szItemVal = szItemVal.Replace("令和", "")
                    End Select
                    szItemVal = Trim(szItemVal)
                    Select Case modMain.szgTodo
                        Case Else
                            sheet.Cells(iPosY, "FH") = szItemVal
                    End Select
                End If
            End If


            ' 防災協定有無
            If bgKani Then
                _itemName = "P4_防災協定有無"
            Else
                _itemName = "bosai"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 65 + adder
            ' Disaster agreement, business suspension and instruction-disposal answers all go
            ' through getHokenResult into column BQ.
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11

            ' 営業停止（平成６年度より３年間以降）
            If bgKani Then
                _itemName = "P4_営業停止"
            Else
                _itemName = "eigyoTeisi"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 71 + adder
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 指示処分（平成６年度より３年間以降）
            If bgKani Then
                _itemName = "P4_指示処分"
            Else
                _itemName = "sijiShobun"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 74 + adder
            sheet.Cells(iPosY, "BQ") = getHokenResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 監査受審状況
            If bgKani Then
                _itemName = "P4_監査受審状況"
            Else
                _itemName = "kansa"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            iPosY = 80 + adder
            ' The audit answer uses its own converter, getKansaResult, instead of getHokenResult.
            sheet.Cells(iPosY, "BQ") = getKansaResult(szItemVal)
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' 一級施工管理技士
            If bgKani Then
                _itemName = "P4_一級経理事務士"
            Else
                _itemName = "konin"
            End If
            iPosY = 83 + adder
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            ' Head counts are padded to 4 characters and placed by SetStrColNinzu starting at BQ.
            szItemVal = szItemVal.PadLeft(4)
            Call SetStrColNinzu(sheet, szItemVal, "BQ", iPosY)

            ' 二級施工管理技士
            If bgKani Then
                _itemName = "P4_二級経理事務士"
            Else
                _itemName = "nikyu"
            End If
            iPosY = 86 + adder
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(4)
            Call SetStrColNinzu(sheet, szItemVal, "BQ", iPosY)

            ' 研究開発費
            iPosY = 93 + adder
            If bgKani Then
                _itemName = "P4_研究開発費"
            Else
                _itemName = "kenkyuHekin"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            ' The research cost average is padded to 10 characters, matching the ten cells that
            ' SetStrColKingaku fills.
            szItemVal = szItemVal.PadLeft(10)
            Call SetStrColKingaku(sheet, szItemVal, "BQ", iPosY)

            ' 研究開発費 平成２４年基準売上高
            If bgKani Then
                _itemName = "P4_研究開発費"
            Else
                _itemName = "kenkyuKijyun"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(10)
            ' The base and repeat amounts reuse the same 10-character width, but they are spread
            ' by SetStrCol from DS and FG.
            Call SetStrCol(sheet, szItemVal, "DS", iPosY, 0, 10, 3)

            ' 研究開発費 繰返し
            If bgKani Then
                _itemName = "P4_研究開発費"
            Else
                _itemName = "kenkyuPre"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(10)
            Call SetStrCol(sheet, szItemVal, "FG", iPosY, 0, 10, 3)


            ' エコドライブ１０５の認定状況
            iPosY = 100 + adder
            If bgKani Then
                _itemName = "P4_建設機械台数"
            Else
                _itemName = "kikai"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            szItemVal = szItemVal.Replace(",", "")
            szItemVal = szItemVal.PadLeft(3)
            Call SetStrCol(sheet, szItemVal, "BQ", iPosY, 0, 3, 4)

            iPosY = 105 + adder
            _itemName = "eco21"
            szItemVal = getItemData(csvPath, _itemName)
            ' As with the other yes/no style items, only the first character is kept.
            If szItemVal.Length > 1 Then
                szItemVal = szItemVal.Substring(0, 1)
            End If
            sheet.Cells(iPosY, "BQ") = szItemVal
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' ＩＳＯ9001取得登録
            iPosY = 108 + adder
            If bgKani Then
                _itemName = "P4_ISO9001"
            Else
                _itemName = "iso9001"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            If szItemVal.Length > 1 Then
                szItemVal = szItemVal.Substring(0, 1)
            End If
            sheet.Cells(iPosY, "BQ") = szItemVal
            sheet.Cells(iPosY, "BQ").font.size = 11


            ' ＩＳＯ14001取得登録
            iPosY = 111 + adder
            If bgKani Then
                _itemName = "P4_ISO14001"
            Else
                _itemName = "iso14001"
            End If
            szItemVal = getItemData(csvPath, _itemName)
            If szItemVal.Length > 1 Then
                szItemVal = szItemVal.Substring(0, 1)
            End If
            sheet.Cells(iPosY, "BQ") = szItemVal
            sheet.Cells(iPosY, "BQ").font.size = 11

            ' When bVisible is false, Excel stays hidden and the sheet is filled without being
            ' brought to the front.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    '
    ' 指定のセルに二重線を引く
    '【引数】sheet  :対象のシート
    '　　　　szRange1  :対象セル位置
    '　　　　szRange2  :対象セル位置
    '　　　　iIndex    :表示タイプ（0:セル上部、1:セル中央、2:セル下部）
    Private Sub Add二重線(ByRef sheet As Object,
                           ByVal szRange1 As String,
                           ByVal szRange2 As String,
                           ByVal iIndex As Integer,
                           Optional ByVal bNumRow3 As Boolean = False)

        Dim left As Integer = 0
        Dim top As Integer = 0
        Dim width As Integer = 0
        Dim height As Integer = 0

        Dim startx As Integer = 0
        Dim endx As Integer = 0
        Dim starty As Integer = 0
        Dim endy As Integer = 0

        left = sheet.Range(szRange1).Left
        top = sheet.Range(szRange1).Top
        ' Width runs from the left of the first cell to the right edge of the second, so the lines
        ' cover the whole range CO to CS.
        width = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - left
        height = sheet.Range(szRange1).Height

        ' Stretching the height also increases the step between bands, because the offsets below
        ' are derived from height.
        If bNumRow3 = True Then
            height = height * 1.5
        End If

        startx = left
        endx = left + width
        ' Example: top=100, height=20 gives lines at y=108 and y=112 for iIndex 0; iIndex 1 moves
        ' them by 10 to 118 and 122; iIndex 2 moves them by 20 to 128 and 132. The Integer
        ' assignment rounds the half-height values.
        starty = top + height / 2 - 2
        endy = top + height / 2 + 2

        Select Case iIndex
            Case 0
            Case 1
                starty = starty + (height / 2)
                endy = endy + (height / 2)
            Case 2
                starty = starty + height
                endy = endy + height
        End Select

        '2重線を引く
        drawLineExe(sheet, startx, starty, endx, starty)
        drawLineExe(sheet, startx, endy, endx, endy)
    End Sub

    '
    ' 指定セルに罫線を引く
    '
    Private Sub drawLineExe(ByRef sheet As Object,
                             x1 As Integer,
                             y1 As Integer,
                             x2 As Integer,
                             y2 As Integer)
        ' Lines are added only when bgPrintImage is set; otherwise nothing is drawn and the
        ' counter is not advanced.
        If bgPrintImage Then
            ' shapeオブジェクトを変数に代入
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                ' 表示・非表示 True:表示、False:非表示
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Each shape is named "KCSHAPE" plus the next value of the shared counter
                ' igKousinShpNum, so the names follow one another in drawing order.
                .Name = "KCSHAPE" + Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1

        End If
    End Sub

    '
    ' 指定箇所にデータを全角表示する（数値）
    '【引数】str : 書き込む文字列
    '　　　　col : 開始位置のカラム
    '　　　　startRow : 開始位置の行
    '
    Private Sub SetStrColKingaku(ByRef sheet As Object,
                            ByVal szStr As String,
                            ByVal szCol As String,
                            ByVal iRow As Long)
        Dim cnt As Integer = 0    '文頭からカウント
        Dim szItemLetter As String = ""    '読み込み文字列
        Dim szTargetColLetter As String = ""    '書き込み対象行アルファベット
        Dim cntTargetCol As Integer = 0   '書き込み対象行数カウント

        ' Places up to ten characters of szStr, one per cell, starting at szCol; an empty string
        ' writes nothing at all.
        If szStr.Length = 0 Then Exit Sub
        With sheet
            cntTargetCol = 0
            ' The loop always runs ten times, so the caller pads the value to exactly ten
            ' characters.
            For cnt = 0 To 9 Step 1
                If szStr.Length >= cnt Then
                    szItemLetter = szStr.Substring(cnt, 1)     '対象文字列を一文字づつ文頭から読み込む
                Else
                    szItemLetter = ""
                End If
                szTargetColLetter = GetSzCol(szCol, cntTargetCol)  '書き込み対象行のアルファベットを取得する
                .cells(iRow, szTargetColLetter).Value = szItemLetter
                .cells(iRow, szTargetColLetter).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szTargetColLetter).font.size = 11
                ' After positions 0, 3 and 6 the next cell is 5 columns away instead of 4. This
                ' opens a gap before each group of three digits, giving column offsets
                ' 0,5,9,13,18,22,26,31,35,39.
                Select Case cnt
                    Case 0, 3, 6
                        cntTargetCol = cntTargetCol + 5
                    Case Else
                        cntTargetCol = cntTargetCol + 4
                End Select
            Next cnt
        End With

    End Sub

    '
    ' 指定箇所にデータを数表示する
    '【引数】str : 書き込む文字列
    '　　　　col : 開始位置のカラム
    '　　　　startRow : 開始位置の行
    '
    Private Sub SetStrColNum(ByRef sheet As Object,
                            ByVal szStr As String,
                            ByVal szCol As String,
                            ByVal iRow As Long,
                            ByVal iNum As Long)
        Dim cnt As Integer = 0    '文頭からカウント
        Dim szItemLetter As String = ""    '読み込み文字列
        Dim szTargetColLetter As String = ""    '書き込み対象行アルファベット
        Dim cntTargetCol As Integer = 0   '書き込み対象行数カウント

        ' The general form of the digit spreader: iNum cells, one character each, with the value
        ' right-aligned by the caller's padding.
        If szStr.Length = 0 Then Exit Sub
        With sheet
            cntTargetCol = 0
            ' The loop runs iNum times, so szStr is padded to iNum characters before the call.
            For cnt = 0 To iNum - 1 Step 1
                If szStr.Length >= cnt Then
                    szItemLetter = szStr.Substring(cnt, 1)     '対象文字列を一文字づつ文頭から読み込む
                Else
                    szItemLetter = ""
                End If
                szTargetColLetter = GetSzCol(szCol, cntTargetCol)  '書き込み対象行のアルファベットを取得する
                .cells(iRow, szTargetColLetter).Value = szItemLetter
                .cells(iRow, szTargetColLetter).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szTargetColLetter).font.size = 11
                ' The gap is keyed on the number of digits still to come, so the wider step always
                ' falls before a group of three from the right. Example for iNum=8: offsets
                ' 0,4,9,13,17,22,26,30; for iNum=6: 0,4,8,13,17,21.
                Select Case (iNum - (cnt + 1))
                    Case 3, 6, 9
                        cntTargetCol = cntTargetCol + 5
                    Case Else
                        cntTargetCol = cntTargetCol + 4
                End Select
            Next cnt
        End With

    End Sub
End Module
