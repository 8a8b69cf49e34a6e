''' <summary>
''' Fills the "other review items" sheet of an Excel workbook, driven through late-bound COM
''' objects, from the key/value text file tempSjis.txt in the program's temporary folder. The public
''' routine reads each item with ModExcel.getItemData and writes it into fixed template rows and
''' columns. For most items it picks a P4_ key when the global flag bgKani is set and a different
''' key otherwise. Numeric values are padded to a fixed width and spread one character per cell by
''' the layout helpers, which leave a wider gap at digit-group boundaries. Era labels that do not
''' match the permit date are crossed out with pairs of line shapes from Add二重線 and drawLineExe.
''' Shapes are drawn only while bgPrintImage is set, and each one is named from the shared counter
''' igKousinShpNum, which it advances.
''' </summary>
Module ModEtcSaga
    'Version.10.64 ADD
    Dim szgSheetNameOrg As String = "その他審査項目（別紙三）"
    'End Version.10.64 ADD
    Public Sub FenvovexEtcExOutSage(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' All input comes from this one fixed file in the temp folder. If the file is absent, the
        ' routine shows a message and leaves the workbook untouched.
        Dim szTemp As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szTemp)
        szTemp = szTemp & "tempSjis.txt"
        If System.IO.File.Exists(szTemp) = False Then
            MsgBox("ファイルがありません（" & szTemp & "）", MsgBoxStyle.Information, "エクセル出力")
        Else
            Dim objSheet As Object = Nothing
            Dim szgInputData As String = ""     '取得したデータ
            Dim szDate2 As String = ""          '休業月数取得用
            Dim szItem As String = ""
            Dim iRow As Long = 0
            Dim iRowShift As Integer = 0
            Try
                ' The sheet is looked up by the module-level name. If the workbook has no sheet of
                ' that name, the late-bound call throws and the Catch below shows its generic
                ' message, so no cell is filled.
                objSheet = objExcel.sheets(szgSheetNameOrg)
                '追加した図形を削除する
                DeleteAddShape(objSheet)
                ' Each item below reads its value under a P4_ key when bgKani is set, and under
                ' the other key name when it is not. All row numbers are fixed template rows plus
                ' iRowShift, which stays 0.
                objSheet.select()
                Dim jpCalendar As New Globalization.JapaneseCalendar()
                Dim newCultureInfo As New System.Globalization.CultureInfo("ja-JP", True)
                newCultureInfo.DateTimeFormat.Calendar = jpCalendar

                Dim today As DateTime = Now

                '-----------------------------------------------
                '1.(7)加入している保険
                '-----------------------------------------------
                '(a)雇用保険
                If bgKani Then
                    szItem = "P4_雇用保険"
                Else
                    szItem = "koyoHoken"
                End If

                ' getItemData looks the item up by key in the text file. The answers for these
                ' yes/no style items pass through getHokenResult before going to column BP, and
                ' each such cell is then set to font size 11.
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 11 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                '(b)健康保険
                If bgKani Then
                    szItem = "P4_健康保険"
                Else
                    szItem = "kenkoHoken"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 14 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                '(c)厚生年金保険
                If bgKani Then
                    szItem = "P4_厚生年金"
                Else
                    szItem = "koseNenkin"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 17 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11

                '(d)退職金共済制度
                If bgKani Then
                    szItem = "P4_退職金共済制度"
                Else
                    szItem = "kentaikyo"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 20 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11

                '(e)退職一時金制度
                If bgKani Then
                    szItem = "P4_退職一時金制度"
                Else
                    szItem = "taishokuichiji"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 23 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11

                '(f)法定外労働災害補償制度
                If bgKani Then
                    szItem = "P4_法定外労働災害補償制度"
                Else
                    szItem = "houteigai"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 26 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                '2.(8)営業年数
                iRow = 32 + iRowShift
                If bgKani Then
                    szItem = "P4_営業年数"
                Else
                    szItem = "eigyoNensu"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                ' Commas are stripped and the value is right-aligned to three characters, so
                ' SetStrCol always gets a fixed-width string. For example, "12" becomes " 12".
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(3, " "c)
                SetStrCol(objSheet, szgInputData, "BP", iRow, 0, 3, 4)

                '3.(9)建設業許可の状況
                '(a) 許可年月日の取得
                iRow = 32 + iRowShift
                Dim bKyoka1Gengo As Boolean = False
                ' The permit date, the suspension period and its reason use one key each, whatever
                ' bgKani is.
                szgInputData = ModExcel.getItemData(szTemp, "hatuKyoka")
                ' Validity is checked on the raw value, and only then is it converted to a
                ' Japanese-era string with getWareki(..., 1). The first two characters of the
                ' result are taken as the era name.
                If ModExcel.isYukoDate(szgInputData) Then
                    '和暦に変換
                    szgInputData = ModDateCommon.getWareki(szgInputData, 1)
                    ' The template has three era positions, 0 to 2, beside CN:CR. The two that do
                    ' not match get double lines: Showa leaves position 0 clear, Heisei position 1
                    ' and Reiwa position 2. Any other era draws nothing and keeps its name in the
                    ' written text.
                    If szgInputData.Length > 2 Then
                        '該当しない元号に二重線を引き、元号を除く
                        Select Case szgInputData.Substring(0, 2)
                            Case "昭和"
                                '昭和の時

                                Add二重線(objSheet, "CN" & iRow, "CR" & iRow, 1, bKyoka1Gengo)
                                Add二重線(objSheet, "CN" & iRow, "CR" & iRow, 2, bKyoka1Gengo)
                                szgInputData = szgInputData.Replace("昭和", "")
                            Case "平成"
                                '平成の時
                                Add二重線(objSheet, "CN" & iRow, "CR" & iRow, 0, bKyoka1Gengo)
                                Add二重線(objSheet, "CN" & iRow, "CR" & iRow, 2, bKyoka1Gengo)
                                szgInputData = szgInputData.Replace("平成", "")
                            Case "令和"
                                '令和の時
                                Add二重線(objSheet, "CN" & iRow, "CR" & iRow, 0, bKyoka1Gengo)
                                Add二重線(objSheet, "CN" & iRow, "CR" & iRow, 1, bKyoka1Gengo)
                                szgInputData = szgInputData.Replace("令和", "")
                        End Select
                        '余計なスペースをトリムする
                        szgInputData = Trim(szgInputData)
                        ' Only the year/month/day part goes to CS, because the era is shown by the
                        ' label that was left uncrossed.
                        objSheet.Cells(iRow, "CS") = szgInputData
                    End If
                End If

                '(b) 休業期間（年数と月数）の取得
                szgInputData = ModExcel.getItemData(szTemp, "kyugyoNen")
                szDate2 = ModExcel.getItemData(szTemp, "kyugyoTuki")
                'どちらかに値があれば出力
                If szgInputData.Length > 0 Or szDate2.Length > 0 Then
                    objSheet.Cells(iRow, "DU") = szgInputData & "　年　" & szDate2 & "　か月"
                End If
                '(c)休業理由
                szgInputData = ModExcel.getItemData(szTemp, "kyugyoBiko")
                ' The reason is written only when present, so an empty value leaves the template
                ' cell as it was.
                If szgInputData.Length > 0 Then
                    objSheet.Cells(iRow, "FB") = szgInputData
                End If

                '4.(10)経営に関わる重要な事項等
                '(a)民事再生法等の適用の有無

                iRow = 36 + iRowShift
                If bgKani Then
                    szItem = "P4_民事再生法"
                Else
                    szItem = "minjiSaisei"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                '(a-ii)当該処分をうけた年月
                szgInputData = ModExcel.getItemData(szTemp, "minjiSaisei1")
                ' Here the date is converted before isYukoDate runs, so the check applies to the
                ' converted text. Only Heisei and Reiwa prefixes are stripped; any other era stays
                ' in the written value.
                szgInputData = ModDateCommon.getWareki(szgInputData, 1)
                If ModExcel.isYukoDate(szgInputData) Then
                    If szgInputData.Length > 2 Then
                        Select Case szgInputData.Substring(0, 2)
                            Case "平成"
                                szgInputData = szgInputData.Replace("平成", "")
                            Case "令和"
                                szgInputData = szgInputData.Replace("令和", "")
                        End Select
                        szgInputData = Trim(szgInputData)
                        objSheet.Cells(iRow, "CS") = szgInputData
                    End If
                End If
                '(a-ii)当該処分をうけた年月
                szgInputData = ModExcel.getItemData(szTemp, "minjiSaisei2")
                ' The second and third dates of the same block go to DZ and FG. All three sit on
                ' row 36, next to the (a) answer in BP.
                szgInputData = ModDateCommon.getWareki(szgInputData, 1)
                If ModExcel.isYukoDate(szgInputData) Then
                    If szgInputData.Length > 2 Then
                        Select Case szgInputData.Substring(0, 2)
                            Case "平成"
                                szgInputData = szgInputData.Replace("平成", "")
                            Case "令和"
                                szgInputData = szgInputData.Replace("令和", "")
                        End Select
                        szgInputData = Trim(szgInputData)
                        objSheet.Cells(iRow, "DZ") = szgInputData
                    End If
                End If
                '(a-ii)当該処分をうけた年月
                szgInputData = ModExcel.getItemData(szTemp, "minjiSaisei3")
                szgInputData = ModDateCommon.getWareki(szgInputData, 1)
                If ModExcel.isYukoDate(szgInputData) Then
                    If szgInputData.Length > 2 Then
                        Select Case szgInputData.Substring(0, 2)
                            Case "平成"
                                szgInputData = szgInputData.Replace("平成", "")
                            Case "令和"
                                szgInputData = szgInputData.Replace("令和", "")
                        End Select
                        szgInputData = Trim(szgInputData)
                        objSheet.Cells(iRow, "FG") = szgInputData
                    End If
                End If
                '(b)防災協定の有無

                If bgKani Then
                    szItem = "P4_防災協定有無"
                Else
                    szItem = "bosai"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 42 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                '(c)営業停止
                If bgKani Then
                    szItem = "P4_営業停止"
                Else
                    szItem = "eigyoTeisi"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 48 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                '(d)指示処分
                If bgKani Then
                    szItem = "P4_指示処分"
                Else
                    szItem = "sijiShobun"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 51 + iRowShift
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                'Version.10.57 ADD
                '(e)監査受審状況
                If bgKani Then
                    szItem = "P4_監査受審状況"
                Else
                    szItem = "kansa"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                iRow = 57 + iRowShift
                ' The audit item is translated with getKansaResult instead of getHokenResult, but
                ' it is written to the same BP column.
                objSheet.Cells(iRow, "BP") = getKansaResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                'End Version.10.57 ADD

                '5.(11)経理の状況
                '一級経理事務士
                If bgKani Then
                    szItem = "P4_一級経理事務士"
                Else
                    szItem = "konin"
                End If
                iRow = 60 + iRowShift
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                ' Head counts are padded to four characters for SetStrColNinzu. An empty value
                ' therefore becomes four spaces and still overwrites the cells.
                szgInputData = szgInputData.PadLeft(4, " "c)
                SetStrColNinzu(objSheet, szgInputData, "BP", iRow)

                '二級経理事務士
                If bgKani Then
                    szItem = "P4_二級経理事務士"
                Else
                    szItem = "nikyu"
                End If
                iRow = 63 + iRowShift
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(4, " "c)
                SetStrColNinzu(objSheet, szgInputData, "BP", iRow)
                '6.(12)研究開発費
                iRow = 70 + iRowShift
                If bgKani Then
                    szItem = "P4_研究開発費"
                Else
                    szItem = "kenkyuHekin"
                End If
                ' The research figure is written to three places on row 70 (BP, DR, FF) from three
                ' keys. With bgKani set, all three read the same P4_研究開発費 key and so show the same
                ' value. Each is padded to ten characters for the per-digit layout.
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(10, " "c)
                SetStrColKingaku(objSheet, szgInputData, "BP", iRow)

                If bgKani Then
                    szItem = "P4_研究開発費"
                Else
                    szItem = "kenkyuKijyun"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(10, " "c)
                SetStrCol(objSheet, szgInputData, "DR", iRow, 0, 10, 3)

                If bgKani Then
                    szItem = "P4_研究開発費"
                Else
                    szItem = "kenkyuPre"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(10, " "c)
                SetStrCol(objSheet, szgInputData, "FF", iRow, 0, 10, 3)
                '7.(13)建設機械
                iRow = 77 + iRowShift


                If bgKani Then
                    szItem = "P4_建設機械台数"
                Else
                    szItem = "kikai"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(3, " "c)
                SetStrCol(objSheet, szgInputData, "BP", iRow, 0, 3, 4)

                '8.(14)国際標準化機構(ISO)による登録・認証の状況
                iRow = 83 + iRowShift

                If bgKani Then
                    szItem = "P4_ISO9001"
                Else
                    szItem = "iso9001"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11

                iRow = 86 + iRowShift

                If bgKani Then
                    szItem = "P4_ISO14001"
                Else
                    szItem = "iso14001"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                objSheet.Cells(iRow, "BP") = getHokenResult(szgInputData)
                objSheet.Cells(iRow, "BP").font.size = 11
                '9.(17)若年技術職員の継続的な育成及び確保
                iRow = 92 + iRowShift

                If bgKani Then
                    szItem = "P4_若年技術職員継続的育成"
                Else
                    szItem = "jyakunenkeizoku"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                ' The underline is cleared after each write on rows 92 and 96. The CW, ED and FK
                ' cells below get the same treatment.
                objSheet.Cells(iRow, "BP") = getJyakunenResult(szgInputData)
                ' Any underline from the template is removed.
                objSheet.Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone
                objSheet.Cells(iRow, "BP").font.size = 11
                'Version.10.53 直近年度
                Dim iJyakunenA As Integer = 0
                Dim iJyakunenB As Integer = 0
                Dim iJyakunenC As Integer = 0

                If bgKani Then
                    szItem = "P4_技術職員数A"
                Else
                    szItem = "jyakunenA"
                End If

                ' The raw text is always written, but it is kept as an integer only when IsNumeric
                ' accepts it. Otherwise the count stays 0 for the ratio calculations below.
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                If IsNumeric(szgInputData) = True Then
                    iJyakunenA = CInt(szgInputData)
                End If
                ' Setting the format to text ("@") before writing makes Excel store the value
                ' exactly as read, instead of parsing it as a number.
                objSheet.Range("CW" & iRow).NumberFormatLocal = "@"
                objSheet.Cells(iRow, "CW") = szgInputData
                objSheet.Range("CW" & iRow).Font.Underline = xlUnderlineStyleNone

                If bgKani Then
                    szItem = "P4_技術職員数B"
                Else
                    szItem = "jyakunenB"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                If IsNumeric(szgInputData) = True Then
                    iJyakunenB = CInt(szgInputData)
                End If
                objSheet.Range("ED" & iRow).NumberFormatLocal = "@"
                objSheet.Cells(iRow, "ED") = szgInputData
                objSheet.Range("ED" & iRow).Font.Underline = xlUnderlineStyleNone

                If bgKani Then
                    szItem = "P4_JYAKUNENBA"
                Else
                    szItem = "jyakunenBA"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                ' A ratio read from the file takes precedence. Only when it is empty and A is
                ' above 0 is B/A computed as a percentage truncated to one decimal, then formatted
                ' by dispNumKeta. For example, B=3 and A=7 give 3/7*1000 = 428.57, Floor gives
                ' 428, and /10 gives 42.8. When A is 0 or not numeric, an empty value is written.
                If szgInputData.Length = 0 And iJyakunenA > 0 Then
                    szgInputData = System.Math.Floor(iJyakunenB / iJyakunenA * 1000) / 10
                    szgInputData = ModString.dispNumKeta(szgInputData, 1)
                End If

                objSheet.Range("FK" & iRow).NumberFormatLocal = "@"
                objSheet.Cells(iRow, "FK") = szgInputData
                objSheet.Range("FK" & iRow).Font.Underline = xlUnderlineStyleNone
                'End Version.10.53 直近年度
                '9.(17)新規若年技術職員の育成及び確保　先々年度
                iRow = 96 + iRowShift
                If bgKani Then
                    szItem = "P4_新規若年技術職員育成"
                Else
                    szItem = "jyakunensinki"
                End If

                szgInputData = ModExcel.getItemData(szTemp, szItem)
                ' Row 96 has no CW value; only the answer in BP, count C in ED and its ratio in FK
                ' are written.
                objSheet.Cells(iRow, "BP") = getJyakunenResult(szgInputData)
                objSheet.Range("BP" & iRow).Font.Underline = xlUnderlineStyleNone
                objSheet.Cells(iRow, "BP").font.size = 11
                'Version.10.53 先々年度
                If bgKani Then
                    szItem = "P4_技術職員数C"
                Else
                    szItem = "jyakunenC"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                If IsNumeric(szgInputData) = True Then
                    iJyakunenC = CInt(szgInputData)
                End If
                objSheet.Range("ED" & iRow).NumberFormatLocal = "@"
                objSheet.Cells(iRow, "ED") = szgInputData
                objSheet.Range("ED" & iRow).Font.Underline = xlUnderlineStyleNone

                If bgKani Then
                    szItem = "P4_JYAKUNENCA"
                Else
                    szItem = "jyakunenCA"
                End If
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                ' This ratio also divides by A, the count read for row 92, so an empty ratio is
                ' filled in only when A is above 0. Count C is the numerator.
                If szgInputData.Length = 0 And iJyakunenA > 0 Then
                    szgInputData = System.Math.Floor(iJyakunenC / iJyakunenA * 1000) / 10
                    szgInputData = ModString.dispNumKeta(szgInputData, 1)
                End If

                objSheet.Range("FK" & iRow).NumberFormatLocal = "@"
                objSheet.Cells(iRow, "FK") = szgInputData
                objSheet.Range("FK" & iRow).Font.Underline = xlUnderlineStyleNone
                'End Version.10.53 先々年度

                iRowShift = 0

                iRow = 102 + iRowShift
                '10.その他
                szItem = "CPDtani"
                ' The CPD and skill items have no P4_ variant. Each is padded to the width its
                ' field expects (8 for the first, 6 for the rest) and spread over the cells by
                ' SetStrColNum.
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(8, " "c)
                SetStrColNum(objSheet, szgInputData, "AK", iRow, 8)

                iRow = 102 + iRowShift
                szItem = "CPDeng"
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(6, " "c)
                SetStrColNum(objSheet, szgInputData, "DG", iRow, 6)

                iRow = 106 + iRowShift
                szItem = "CPDginokoujyo"
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(6, " "c)
                SetStrColNum(objSheet, szgInputData, "AK", iRow, 6)

                iRow = 106 + iRowShift
                szItem = "CPDginonum"
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(6, " "c)
                SetStrColNum(objSheet, szgInputData, "CX", iRow, 6)

                iRow = 106 + iRowShift
                szItem = "CPDkojyo"
                szgInputData = ModExcel.getItemData(szTemp, szItem)
                szgInputData = szgInputData.Replace(",", "")
                szgInputData = szgInputData.PadLeft(6, " "c)
                SetStrColNum(objSheet, szgInputData, "FK", iRow, 6)

                ' When bVisible is False, the Excel window's visibility and the active sheet are
                ' left as they were.
                If bVisible = True Then
                    objSheet.activate()

                    objExcel.visible = True
                End If
            Catch ex As Exception
                ' Any failure ends here with one generic message. Cells and shapes written before
                ' the failure stay in place, and nothing is rethrown to the caller.
                MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            End Try
        End If

    End Sub
    'Version.10.0 ADD 

    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String, iIndex As Integer, Optional bNumRow3 As Boolean = False)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        Dim iLineX1 As Integer = 0
        Dim iLineX2 As Integer = 0
        Dim iLineY1 As Integer = 0
        Dim iLineY2 As Integer = 0

        With sheet
            x1 = .Range(szRange1).Left
            y1 = .Range(szRange1).Top

            iWidth = .Range(szRange2).Left + .Range(szRange2).Width - x1
            iHeight = .Range(szRange1).Height
        End With

        ' bNumRow3 makes the height used for spacing 1.5 times larger, which also moves every tier
        ' further down. The only call sites in this module pass False.
        If bNumRow3 = True Then
            iHeight = iHeight * 1.5
        End If
        iLineX1 = x1
        iLineX2 = x1 + iWidth
        ' Positions are stored in Integer variables, so the point values from Excel and the halved
        ' heights are rounded to whole points.
        iLineY1 = y1 + iHeight / 2 - 2
        iLineY2 = y1 + iHeight / 2 + 2

        Select Case iIndex
            Case 0

                '上段
            Case 1
                '2段
                iLineY1 = iLineY1 + iHeight / 2
                iLineY2 = iLineY2 + iHeight / 2
            Case 2
                '3段
                iLineY1 = iLineY1 + iHeight
                iLineY2 = iLineY2 + iHeight
        End Select
        ' Each call passes the same y for both ends, so every line is horizontal.
        Call drawLineExe(sheet, iLineX1, iLineY1, iLineX2, iLineY1)
        Call drawLineExe(sheet, iLineX1, iLineY2, iLineX2, iLineY2)
    End Sub
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim shape As Object
        ' Nothing is drawn, and the counter does not move, unless bgPrintImage is True.
        If bgPrintImage = True Then
            '線を書く
            shape = sheet.Shapes.AddLine(x1, y1, x2, y2)
            'Version.10.66 AllDel後の描画の手直し
            shape.Line.ForeColor.RGB = RGB(0, 0, 0)
            ' The name uses the next counter value. Trim removes the leading space that Str puts
            ' before a non-negative number, so with the counter at 0 the shape is named KCSHAPE1.
            shape.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            shape.Line.Visible = True
            shape = Nothing
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

    ''' <summary>
    ''' Lays out a padded amount one character per cell, starting at szCol and stepping right by
    ''' column offsets from GetSzCol. The step is 5 after characters 0, 3 and 6 and 4 otherwise,
    ''' giving a 1-3-3-3 digit grouping. The resulting offsets are 0, 5, 9, 13, 18, 22, 26, 31, 35
    ''' and 39.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szOutCol As String = ""
        Dim iColAdd As Integer = 0
        If szStr.Length <> 0 Then

            With sheet

                iColAdd = 0
                ' Exactly ten characters are written. The caller pads to ten, so an empty value
                ' arrives as ten spaces and blanks the cells, and characters past the tenth are
                ' not written.
                For i = 0 To 9
                    If szStr.Length >= i Then
                        szChar = szStr.Substring(i, 1)
                    Else
                        szChar = ""
                    End If
                    szOutCol = GetSzCol(szCol, iColAdd)
                    .cells(iRow, szOutCol).Value = szChar
                    .cells(iRow, szOutCol).Font.Underline = xlUnderlineStyleNone
                    .Cells(iRow, szOutCol).font.size = 11
                    '桁の区切りでは次の列を広めに取る
                    Select Case i
                        Case 0, 3, 6
                            ' Both inner branches add 5, so the net rule is +5 after indices 0, 3
                            ' and 6.
                            Select Case i
                                Case 0, 3
                                    '十億百万
                                    iColAdd = iColAdd + 5
                                Case 6
                                    '千
                                    iColAdd = iColAdd + 5
                            End Select
                        Case Else
                            iColAdd = iColAdd + 4
                    End Select
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Works like SetStrColKingaku but for a width of iNum. The wider +5 step comes after a
    ''' character that has 3, 6 or 9 characters to its right, so the groups form from the right. For
    ''' iNum 8 the offsets are 0, 4, 9, 13, 17, 22, 26, 30 (a 2-3-3 grouping); for iNum 6 they are
    ''' 0, 4, 8, 13, 17, 21 (3-3).
    ''' </summary>
    Private Sub SetStrColNum(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long, iNum As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szOutCol As String = ""
        Dim iColAdd As Integer = 0
        If szStr.Length <> 0 Then

            With sheet

                iColAdd = 0
                ' Only the first iNum characters are placed. Callers pad to exactly iNum, so a
                ' value already longer than that loses its tail.
                For i = 0 To iNum - 1
                    If szStr.Length >= i Then
                        szChar = szStr.Substring(i, 1)
                    Else
                        szChar = ""
                    End If
                    szOutCol = GetSzCol(szCol, iColAdd)
                    .cells(iRow, szOutCol).Value = szChar
                    .cells(iRow, szOutCol).Font.Underline = xlUnderlineStyleNone
                    .Cells(iRow, szOutCol).font.size = 11
                    '桁の区切りでは次の列を広めに取る
                    Select Case iNum - (i + 1)
                        Case 3, 6, 9
                            iColAdd = iColAdd + 5
                        Case Else
                            iColAdd = iColAdd + 4
                    End Select
                Next
            End With
        End If
    End Sub

End Module
