''' <summary>
''' Fills the 改正後別紙三 worksheet of an Excel workbook that is already open and reached late-bound
''' through Object. The data comes from key/value items that ModExcel.getItemData reads out of
''' tempSjis.txt in the temp folder. FenvovexEtcExOutR0501Mie is the entry point: for each item it
''' picks a key from one of two key sets by the global bgKani, reads the value, sometimes converts,
''' trims or pads it, and writes it to a fixed row and column. Amounts and counts are spread one
''' character per cell by SetStrColKingaku, SetStrColNum and SetStrColNumCpdMie, which step across
''' columns through GetSzCol and leave wider gaps at digit-group boundaries. Era marks on the first
''' permit date are drawn by Add二重線 through drawLineExe, which adds shapes only when the global
''' bgPrintImage is true and numbers them with the shared counter igKousinShpNum.
''' </summary>
Module ModEtcR0501Mie
    '【 2019年5月以降 三重県用 】
    Private szgSheetNameOrg As String = "改正後別紙三"
    Private szgCol As String = "CS"

    '経審・社審用エクセルデータ出力
    Public Sub FenvovexEtcExOutR0501Mie(ByRef objExcel As Object, bVisible As Boolean)
        Dim sTmpFolder As String = ModFolder.GetTmpFolder()
        Dim szTmpFile As String
        Dim objSheet As Object = Nothing

        Dim szItem As String = ""

        Dim szW1 As String = ""

        Dim szKey As String = ""

        Dim iRow As Long = 0
        Dim iRowPlus As Integer = 0


        ' The folder path gets a trailing backslash before the file name is appended, so the two
        ' are not run together.
        AppendBackslash(sTmpFolder)
        szTmpFile = sTmpFolder & "tempSjis.txt"
        ' A missing data file stops the export here, before the workbook is touched at all.
        If Not System.IO.File.Exists(szTmpFile) Then
            MsgBox("ファイルがありません（" & szTmpFile & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        ' Any exception from here on, including a missing sheet or a failed cell write, ends the
        ' whole export in the single Catch. Cells already written stay filled.
        Try

            objSheet = objExcel.sheets(szgSheetNameOrg)
            ' Called on the sheet before this routine draws any line shapes with Add二重線.
            DeleteAddShape(objSheet)
            objSheet.select()

            'タイトル･指令依頼者
            Dim objCulture As New System.Globalization.CultureInfo("ja-JP", True)
            objCulture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            Dim dtNow As Date = Now
            ' Only for 三重県 is the applicant label and the company name written to cell FD4. Other
            ' prefectures leave that cell as it is.
            Select Case szgTodo
                Case "三重県"
                    objSheet.Cells(4, "FD") = "申請者 " & szgCorp
            End Select

            '雇用保険
            If bgKani Then
                szKey = "P4_雇用保険"
            Else
                szKey = "koyoHoken"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            ' iRowPlus is 0 throughout this routine, so each row number is exactly the base number
            ' written in the code.
            iRow = 11 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)

            '健康保険
            If bgKani Then
                szKey = "P4_健康保険"
            Else
                szKey = "kenkoHoken"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 14 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)

            '厚生年金
            If bgKani Then
                szKey = "P4_厚生年金"
            Else
                szKey = "koseNenkin"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 17 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)

            '建設業退職金共済制度
            If bgKani Then
                szKey = "P4_退職金共済制度"
            Else
                szKey = "kentaikyo"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 20 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)

            '退職一時金制度
            If bgKani Then
                szKey = "P4_退職一時金制度"
            Else
                szKey = "taishokuichiji"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 23 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)

            '法定外労働災害補償制度
            If bgKani Then
                szKey = "P4_法定外労働災害補償制度"
            Else
                szKey = "houteigai"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 26 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)

            '若年技術職員継続的育成
            iRow = 29 + iRowPlus
            If bgKani Then
                szKey = "P4_若年技術職員継続的育成"
            Else
                szKey = "jyakunenkeizoku"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            ' Items about young technical staff go through getJyakunenResult, while the
            ' insurance-style yes/no items go through getHokenResult.
            objSheet.Cells(iRow, "CS") = ModEtc.getJyakunenResult(szItem)
            ' This clears any underline the template cell carries.
            objSheet.Range("CS" & iRow).Font.Underline = xlUnderlineStyleNone

            Dim iJyakunenNumA As Integer = 0
            Dim iJyakunenNumB As Integer = 0
            Dim iJyakunenNumC As Integer = 0

            '技術職員数等（A）
            '技術職員数(A)
            If bgKani Then
                szKey = "P4_技術職員数A"
            Else
                szKey = "jyakunenA"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            ' Only a numeric value is kept as a count for the ratio fallback. A non-numeric value
            ' leaves the count at 0, but its raw text is still written to the sheet.
            If IsNumeric(szItem) Then
                iJyakunenNumA = szItem
            End If
            ' Setting the text format "@" before writing makes Excel keep the string as given
            ' rather than converting it to a number.
            objSheet.Range("DY" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "DY") = szItem
            objSheet.Range("DY" & iRow).Font.Underline = xlUnderlineStyleNone

            '技術職員数(B)
            If bgKani Then
                szKey = "P4_技術職員数B"
            Else
                szKey = "jyakunenB"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            If IsNumeric(szItem) Then
                iJyakunenNumB = szItem
            End If
            objSheet.Range("FF" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "FF") = szItem
            objSheet.Range("FF" & iRow).Font.Underline = xlUnderlineStyleNone

            '若年技術職員の割合(B/A)
            If bgKani Then
                szKey = "P4_JYAKUNENBA"
            Else
                szKey = "jyakunenBA"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            ' When the file gives no ratio and A is positive, the ratio is B/A as a percentage cut
            ' down to one decimal. Example: A=7, B=2 gives 2/7*1000=285.71, floored to 285, then
            ' /10 = 28.5. With A at 0 the text stays empty, so there is no division by zero.
            If szItem.Length = 0 And iJyakunenNumA > 0 Then
                szItem = Math.Floor(iJyakunenNumB / iJyakunenNumA * 1000) / 10
                szItem = ModString.dispNumKeta(szItem, 1)
            End If

            objSheet.Range("GM" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "GM") = szItem
            objSheet.Range("GM" & iRow).Font.Underline = xlUnderlineStyleNone

            '新規且つ若年技術員を育成する
            iRow = 32 + iRowPlus
            If bgKani Then
                szKey = "P4_新規若年技術職員育成"
            Else
                szKey = "jyakunensinki"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            objSheet.Cells(iRow, "CS") = ModEtc.getJyakunenResult(szItem)
            objSheet.Range("CS" & iRow).Font.Underline = xlUnderlineStyleNone

            '技術職員数等（C）
            iRow = 33 + iRowPlus
            '技術職員数(C)
            If bgKani Then
                szKey = "P4_技術職員数C"
            Else
                szKey = "jyakunenC"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            If IsNumeric(szItem) Then
                iJyakunenNumC = szItem
            End If
            objSheet.Range("FF" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "FF") = szItem
            objSheet.Range("FF" & iRow).Font.Underline = xlUnderlineStyleNone

            '新規若年技術職員の割合(C/A)
            If bgKani Then
                szKey = "P4_JYAKUNENCA"
            Else
                szKey = "jyakunenCA"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            ' Same fallback as the B/A ratio, with the count C. Example: A=8, C=1 gives
            ' 1/8*1000=125, then /10 = 12.5.
            If szItem.Length = 0 And iJyakunenNumA > 0 Then
                szItem = Math.Floor(iJyakunenNumC / iJyakunenNumA * 1000) / 10
                szItem = ModString.dispNumKeta(szItem, 1)
            End If

            objSheet.Range("GM" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "GM") = szItem
            objSheet.Range("GM" & iRow).Font.Underline = xlUnderlineStyleNone

            'CPD
            Select Case szgTodo
                Case "愛知県"
                Case Else
                    If szgTodo = "三重県" Then
                        iRowPlus = 0

                        iRow = 36 + iRowPlus
                        'CPD単位取得数
                        szKey = "CPDtani"
                        szItem = ModExcel.getItemData(szTmpFile, szKey)
                        szItem = szItem.Replace(",", "")
                        ' Left padding right-aligns the digits in eight character cells. PadLeft
                        ' never shortens, so a longer value has only its first eight characters
                        ' written.
                        szItem = szItem.PadLeft(8, " ")
                        ' With 8 characters, the Mie variant adds a 5-column step only after the
                        ' second character, where 6 characters remain. Otherwise the step is 4
                        ' columns, so the offsets are 0, 4, 9, 13, 17, 21, 25, 29.
                        SetStrColNumCpdMie(objSheet, szItem, "CS", iRow, 8)

                        '技術者数
                        szKey = "CPDeng"
                        szItem = ModExcel.getItemData(szTmpFile, szKey)
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(6, " ")
                        ' With 6 characters, SetStrColNum adds a 5-column step after the third
                        ' character, where 3 remain. This gives offsets 0, 4, 8, 13, 17, 21.
                        SetStrColNum(objSheet, szItem, "FJ", iRow, 6)

                        '技能レベル向上者数
                        iRow = 39 + iRowPlus
                        szKey = "CPDginokoujyo"
                        szItem = ModExcel.getItemData(szTmpFile, szKey)
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(6, " ")
                        SetStrColNum(objSheet, szItem, "CS", iRow, 6)
                        '技能者数
                        szKey = "CPDginonum"
                        szItem = ModExcel.getItemData(szTmpFile, szKey)
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(6, " ")
                        SetStrColNum(objSheet, szItem, "EL", iRow, 6)

                        szKey = "CPDkojyo"
                        szItem = ModExcel.getItemData(szTmpFile, szKey)
                        szItem = szItem.Replace(",", "")
                        szItem = szItem.PadLeft(6, " ")
                        SetStrColNum(objSheet, szItem, "GO", iRow, 6)

                    End If
            End Select
            '女性の職業生活における活躍の推進に関する法律に基づく認定
            iRow = 42 + iRowPlus
            szKey = "woman"
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            ' Only the first character of the value is written.
            If szItem.Length > 1 Then szItem = szItem.Substring(0, 1)
            objSheet.Cells(iRow, "CS") = szItem
            objSheet.Range("CS" & iRow).Font.Underline = xlUnderlineStyleNone


            '次世代育成支援対策推進法に基づく認定
            iRow = 45 + iRowPlus
            szKey = "jisedai"
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            If szItem.Length > 1 Then szItem = szItem.Substring(0, 1)
            objSheet.Cells(iRow, "CS") = szItem
            objSheet.Range("CS" & iRow).Font.Underline = xlUnderlineStyleNone


            '青少年の雇用の促進等に関する法律
            iRow = 48 + iRowPlus
            szKey = "seishonen"
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            If szItem.Length > 1 Then szItem = szItem.Substring(0, 1)
            objSheet.Cells(iRow, "CS") = szItem
            objSheet.Range("CS" & iRow).Font.Underline = xlUnderlineStyleNone


            '建設キャリアアップシステム
            iRow = 51 + iRowPlus
            szKey = "ccus"
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            If szItem.Length > 1 Then szItem = szItem.Substring(0, 1)
            objSheet.Cells(iRow, "CS") = szItem
            objSheet.Range("CS" & iRow).Font.Underline = xlUnderlineStyleNone

            '営業年数
            iRow = 57 + iRowPlus
            If bgKani Then
                szKey = "P4_営業年数"
            Else
                szKey = "eigyoNensu"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            szItem = szItem.Replace(",", "")
            szItem = szItem.PadLeft(3, " ")
            ModEtc.SetStrCol(objSheet, szItem, "CS", iRow, 0, 3, 4)

            ' For the listed prefectures the era lines are placed using 1.5 times the cell height,
            ' through the bNumRow3 argument of Add二重線.
            Dim bUnderDoubleLine As Boolean = False

            '二重線の位置を1.5行分の高さで計算する都道府県
            Select Case szgTodo
                Case "千葉県", "新潟県", "静岡県", "三重県", "沖縄県"
                    bUnderDoubleLine = True
            End Select

            '初回許可日
            szItem = ModExcel.getItemData(szTmpFile, "hatuKyoka")
            ' The raw date is checked for validity first and then converted to a Japanese-era
            ' string. The first two characters of that string are used as the era name.
            If ModExcel.isYukoDate(szItem) Then
                szItem = ModDateCommon.getWareki(szItem, 1)
                If szItem.Length > 2 Then
                    ' For 山形県 no lines are drawn and the era name is not removed, so the full era
                    ' string goes to DZ.
                    Select Case szgTodo
                        Case "山形県"
                        Case Else
                            ' Lines are drawn over the two era positions that do not match the
                            ' date's era, and the era name is removed before writing. Any other
                            ' era prefix gets no lines and keeps its name.
                            Select Case szItem.Substring(0, 2)
                                Case "昭和"
                                    Add二重線(objSheet, "DU" & iRow, "DY" & iRow, 1, bUnderDoubleLine)
                                    Add二重線(objSheet, "DU" & iRow, "DY" & iRow, 2, bUnderDoubleLine)
                                    szItem = szItem.Replace("昭和", "")
                                Case "平成"
                                    Add二重線(objSheet, "DU" & iRow, "DY" & iRow, 0, bUnderDoubleLine)
                                    Add二重線(objSheet, "DU" & iRow, "DY" & iRow, 2, bUnderDoubleLine)
                                    szItem = szItem.Replace("平成", "")
                                Case "令和"
                                    Add二重線(objSheet, "DU" & iRow, "DY" & iRow, 0, bUnderDoubleLine)
                                    Add二重線(objSheet, "DU" & iRow, "DY" & iRow, 1, bUnderDoubleLine)
                                    szItem = szItem.Replace("令和", "")
                            End Select
                    End Select
                    szItem = Trim(szItem)
                    Select Case szgTodo
                        Case Else
                            objSheet.Cells(iRow, "DZ") = szItem
                    End Select
                End If
            End If
            '休業期間 年
            szItem = ModExcel.getItemData(szTmpFile, "kyugyoNen")
            '休業期間 か月
            szW1 = ModExcel.getItemData(szTmpFile, "kyugyoTuki")

            ' The year and month text is written when either part is present. A missing part
            ' simply leaves its number blank between the labels.
            If szItem.Length > 0 Or szW1.Length > 0 Then
                Select Case szgTodo
                    Case Else
                        objSheet.Cells(iRow, "FB") = szItem & "　年　" & szW1 & "　か月"
                End Select
            End If
            '備考
            szItem = ModExcel.getItemData(szTmpFile, "kyugyoBiko")
            If szItem.Length > 0 Then
                Select Case szgTodo
                    Case Else
                        objSheet.Cells(iRow, "GI") = szItem
                End Select
            End If

            '民事再生法
            iRow = 62 + iRowPlus
            If bgKani Then
                szKey = "P4_民事再生法"
            Else
                szKey = "minjiSaisei"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)

            '民事再生法申請日
            szItem = ModExcel.getItemData(szTmpFile, "minjiSaisei1")
            ' Here the value is converted to the era form first, and isYukoDate then judges the
            ' converted string. Only 平成 and 令和 prefixes are removed.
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
                    Select Case szgTodo
                        Case Else
                            objSheet.Cells(iRow, "DZ") = szItem
                    End Select
                End If
            End If
            '民事再生法認可決定日
            szItem = ModExcel.getItemData(szTmpFile, "minjiSaisei2")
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
                    Select Case szgTodo
                        Case Else
                            objSheet.Cells(iRow, "GN") = szItem
                    End Select
                End If
            End If
            '民事再生法再生計画認可日
            szItem = ModExcel.getItemData(szTmpFile, "minjiSaisei3")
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
                    Select Case szgTodo
                        Case Else
                            objSheet.Cells(iRow, "FG") = szItem
                    End Select
                End If
            End If

            '防災協定
            If bgKani Then
                szKey = "P4_防災協定有無"
            Else
                szKey = "bosai"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 68 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)

            '営業停止処分等
            If bgKani Then
                szKey = "P4_営業停止"
            Else
                szKey = "eigyoTeisi"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 74 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)
            ' The font size is set after the value is written, on the same cell.
            objSheet.Cells(iRow, "CS").font.size = 11

            '指示処分
            If bgKani Then
                szKey = "P4_指示処分"
            Else
                szKey = "sijiShobun"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 77 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getHokenResult(szItem)
            objSheet.Cells(iRow, "CS").font.size = 11

            '監査の受審状況
            If bgKani Then
                szKey = "P4_監査受審状況"
            Else
                szKey = "kansa"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            iRow = 83 + iRowPlus
            objSheet.Cells(iRow, "CS") = ModEtc.getKansaResult(szItem)
            objSheet.Cells(iRow, "CS").font.size = 11

            '一級建設業経理事務士
            If bgKani Then
                szKey = "P4_一級経理事務士"
            Else
                szKey = "konin"
            End If
            iRow = 86 + iRowPlus
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            szItem = szItem.Replace(",", "")
            szItem = szItem.PadLeft(4, " ")
            ' The count is padded to four characters and handed to SetStrColNinzu to lay out in
            ' the cells starting at CS.
            SetStrColNinzu(objSheet, szItem, "CS", iRow)
            '二級建設業経理事務士
            If bgKani Then
                szKey = "P4_二級経理事務士"
            Else
                szKey = "nikyu"
            End If
            iRow = 89 + iRowPlus
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            szItem = szItem.Replace(",", "")
            szItem = szItem.PadLeft(4, " ")
            SetStrColNinzu(objSheet, szItem, "CS", iRow)

            '研究開発費等
            iRow = 96 + iRowPlus
            '金額
            If bgKani Then
                szKey = "P4_研究開発費"
            Else
                szKey = "kenkyuHekin"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            szItem = szItem.Replace(",", "")
            szItem = szItem.PadLeft(10, " ")
            ' Ten characters are laid out right-aligned with the digit-group gaps of
            ' SetStrColKingaku.
            SetStrColKingaku(objSheet, szItem, "CS", iRow)

            '対比
            If bgKani Then
                szKey = "P4_研究開発費"
            Else
                szKey = "kenkyuKijyun"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            szItem = szItem.Replace(",", "")
            szItem = szItem.PadLeft(10, " ")
            ' The comparison and the ratio use ModEtc.SetStrCol with a width of 10 and the
            ' arguments 0 and 3, starting at EU and GI respectively.
            ModEtc.SetStrCol(objSheet, szItem, "EU", iRow, 0, 10, 3)

            '比率
            If bgKani Then
                szKey = "P4_研究開発費"
            Else
                szKey = "kenkyuPre"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            szItem = szItem.Replace(",", "")
            szItem = szItem.PadLeft(10, " ")
            ModEtc.SetStrCol(objSheet, szItem, "GI", iRow, 0, 10, 3)

            '建設機械台数
            iRow = 103 + iRowPlus
            If bgKani Then
                szKey = "P4_建設機械台数"
            Else
                szKey = "kikai"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            szItem = szItem.Replace(",", "")
            szItem = szItem.PadLeft(3, " ")
            ModEtc.SetStrCol(objSheet, szItem, "CS", iRow, 0, 3, 4)

            'エコアクション21
            iRow = 109 + iRowPlus
            szKey = "eco21"
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            If szItem.Length > 1 Then szItem = szItem.Substring(0, 1)
            objSheet.Cells(iRow, "CS") = szItem

            'ISO9001
            iRow = 112 + iRowPlus
            If bgKani Then
                szKey = "P4_ISO9001"
            Else
                szKey = "iso9001"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            If szItem.Length > 1 Then szItem = szItem.Substring(0, 1)
            objSheet.Cells(iRow, "CS") = szItem

            'ISO14001
            iRow = 115 + iRowPlus
            If bgKani Then
                szKey = "P4_ISO14001"
            Else
                szKey = "iso14001"
            End If
            szItem = ModExcel.getItemData(szTmpFile, szKey)
            If szItem.Length > 1 Then szItem = szItem.Substring(0, 1)
            objSheet.Cells(iRow, "CS") = szItem

            ' The sheet is activated and Excel made visible only on request; otherwise the
            ' workbook stays as the caller left it.
            If bVisible Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Any failure inside the Try, not only a missing Excel install, lands here. The error
            ' is shown as this one generic message and is not passed on to the caller.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try
    End Sub

    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String, iIndex As Integer, Optional bNumRow3 As Boolean = False)

        Dim iLeftFrom As Integer = 0
        Dim iTopFrom As Integer = 0
        Dim iRowWidth As Integer = 0
        Dim iRowHeight As Integer = 0

        Dim iLeftTo As Integer = 0
        Dim iRightTo As Integer = 0
        Dim iTopTo As Integer = 0
        Dim iTopTo2 As Integer = 0

        With sheet
            ' Left, Top, Width and Height come from Excel as fractional points and are rounded
            ' into Integer on assignment, so the lines can be up to half a point away from the
            ' cell edges.
            iLeftFrom = .Range(szRange1).Left
            iTopFrom = .Range(szRange1).Top
            iRowWidth = .Range(szRange2).Left + .Range(szRange2).Width - iLeftFrom
            iRowHeight = .Range(szRange1).Height
        End With
        If bNumRow3 Then
            ' The 1.5 factor also widens the spacing between the three index positions, because
            ' they are all derived from iRowHeight.
            iRowHeight = iRowHeight * 1.5
        End If
        iLeftTo = iLeftFrom
        iRightTo = iLeftFrom + iRowWidth
        ' Example: a cell with Top 100 and Height 14 gives the lines at 105 and 109 for index 0,
        ' at 112 and 116 for index 1, and at 119 and 123 for index 2.
        iTopTo = iTopFrom + iRowHeight / 2 - 2
        iTopTo2 = iTopFrom + iRowHeight / 2 + 2

        Select Case iIndex
            Case 1
                iTopTo = iTopTo + iRowHeight / 2
                iTopTo2 = iTopTo2 + iRowHeight / 2
            Case 2
                iTopTo = iTopTo + iRowHeight
                iTopTo2 = iTopTo2 + iRowHeight
        End Select

        drawLineExe(sheet, iLeftTo, iTopTo, iRightTo, iTopTo)
        drawLineExe(sheet, iLeftTo, iTopTo2, iRightTo, iTopTo2)

    End Sub

#Region "郵送用 線"
    ''' <summary>
    ''' Adds a black straight line shape only when bgPrintImage is True; otherwise the call draws
    ''' nothing and the counter is left unchanged.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        If bgPrintImage = True Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str puts a leading space before a positive number, and Trim removes it, so the
                ' names come out as KCSHAPE1, KCSHAPE2 and so on from the shared counter.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If

    End Sub
#End Region

#Region "ｴｸｾﾙ書式設定　金額"

    '金額（プラス）
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        ' Writes a 10-character amount, one character per cell, starting at szCol on row iRow.
        ' Each written cell also gets no underline and font size 11.
        Dim i As Integer = 0
        Dim szOneStr As String = ""
        Dim szSetCol As String = ""
        Dim iColPlus As Integer = 0
        ' An empty string writes nothing. The callers here always pass a padded string, so they
        ' reach the loop even for blank data and then write spaces into the cells.
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iColPlus = 0
            For i = 0 To 9
                ' The loop always reads ten characters, so the caller must pass at least ten; the
                ' padding by the callers keeps to that.
                If szStr.Length >= i Then
                    szOneStr = szStr.Substring(i, 1)
                Else
                    szOneStr = ""
                End If
                szSetCol = GetSzCol(szCol, iColPlus)
                .cells(iRow, szSetCol).Value = szOneStr
                .cells(iRow, szSetCol).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szSetCol).font.size = 11

                ' After the characters at indices 0, 3 and 6 the step is 5 columns instead of 4,
                ' matching digit groups of 1-3-3-3. The offsets are 0, 5, 9, 13, 18, 22, 26, 31,
                ' 35, 39.
                Select Case i
                    Case 0, 3, 6
                        iColPlus = iColPlus + 5
                    Case Else
                        iColPlus = iColPlus + 4
                End Select
            Next i
        End With
    End Sub
#End Region

#Region "ｴｸｾﾙ書式設定　数値（プラス）"
    '数値（プラス）
    Private Sub SetStrColNum(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long, iNum As Long)
        ' Writes iNum characters one per cell from szCol, with the same cell formatting as the
        ' amount layout. A wider 5-column step comes where 3, 6 or 9 characters remain.
        Dim i As Integer = 0
        Dim szOneStr As String = ""
        Dim szSetCol As String = ""
        Dim iColPlus As Integer = 0
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iColPlus = 0
            For i = 0 To iNum - 1
                ' Every index read is below iNum, so the string must have at least iNum
                ' characters; the callers pad to exactly that width.
                If szStr.Length >= i Then
                    szOneStr = szStr.Substring(i, 1)
                Else
                    szOneStr = ""
                End If
                szSetCol = GetSzCol(szCol, iColPlus)
                .cells(iRow, szSetCol).Value = szOneStr

                .cells(iRow, szSetCol).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szSetCol).font.size = 11

                ' The gap is counted from the right end, so the grouping stays aligned to the last
                ' digit whatever iNum is.
                Select Case iNum - (i + 1)
                    Case 3, 6, 9
                        iColPlus = iColPlus + 5
                    Case Else
                        iColPlus = iColPlus + 4
                End Select
            Next i
        End With
    End Sub

    '数値（プラス）
    Private Sub SetStrColNumCpdMie(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long, iNum As Long)
        ' Same layout as SetStrColNum, except that no wider step comes where three characters
        ' remain.
        Dim i As Integer = 0
        Dim szOneStr As String = ""
        Dim szSetCol As String = ""
        Dim iColPlus As Integer = 0
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iColPlus = 0
            For i = 0 To iNum - 1
                If szStr.Length >= i Then
                    szOneStr = szStr.Substring(i, 1)
                Else
                    szOneStr = ""
                End If
                szSetCol = GetSzCol(szCol, iColPlus)
                .cells(iRow, szSetCol).Value = szOneStr

                .cells(iRow, szSetCol).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szSetCol).font.size = 11

                ' For the 8-wide CPD value this leaves a single wider gap, after the second
                ' character, instead of the two gaps SetStrColNum would place.
                Select Case iNum - (i + 1)
                    Case 6, 9
                        iColPlus = iColPlus + 5
                    Case Else
                        iColPlus = iColPlus + 4
                End Select
            Next i
        End With
    End Sub

#End Region
End Module
