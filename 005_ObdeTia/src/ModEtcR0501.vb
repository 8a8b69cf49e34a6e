''' <summary>
''' Fills one sheet of an open Excel workbook with items read from a temporary text file.
''' FenvovexEtcExOutR0501 first picks the sheet by igSeibikyoku and szgTodo and stores its name in
''' szgSheetNameOrg; for four szgTodo values it instead hands the whole job to another module. It
''' then reads each item with ModExcel.getItemData, using one key set or the other depending on
''' bgKani, and writes it to fixed rows and columns. SetStrColNum and SetStrColKingaku spread a
''' padded number one character per cell. Add二重線 and drawLineExe draw paired horizontal lines over
''' the era cells, numbering the shapes through the shared counter igKousinShpNum.
''' </summary>
Module ModEtcR0501
    ''' <summary>
    ''' Module-level; each call starts from this default, and a combination of igSeibikyoku and
    ''' szgTodo that matches no case below keeps it.
    ''' </summary>
    Private szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"

    ''' <summary>
    ''' Fills the sheet for the current igSeibikyoku and szgTodo. Any error after the temp-file
    ''' check is caught once at the end, so a failure partway through leaves the cells written so
    ''' far in place.
    ''' </summary>
    Public Sub FenvovexEtcExOutR0501(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' Reset on every call so that a sheet name chosen by an earlier call never leaks into this
        ' one when the cases below match nothing.
        szgSheetNameOrg = "様式第二十五号の十一・別紙三"
        ' Only Honbu, Kantou and Kensetsu change the name, and the same szgTodo value can map to
        ' different sheets under different igSeibikyoku values.
        Select Case igSeibikyoku
            Case SEIBIKYOKU.Honbu
                szgSheetNameOrg = "別紙三"
            Case SEIBIKYOKU.Kantou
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
            Case SEIBIKYOKU.Kensetsu
                Select Case szgTodo
                    Case "北海道"
                        szgSheetNameOrg = "その他審査項目（社会性）"
                    Case "福島県"
                        szgSheetNameOrg = "その他審査項目"
                    Case "栃木県"
                        ' These hand-offs return before the temp-file check, so for 栃木県, 長野県, 徳島県
                        ' and 佐賀県 nothing below runs and szgSheetNameOrg is not used.
                        ModEtcH28Tochigi.FenvovexEtcExOutH28Tochigi(objExcel, bVisible)
                        Exit Sub
                    Case "長野県"
                        ModEtcNagano.FenvovexEtcExOutNagano(objExcel, bVisible)
                        Exit Sub
                    Case "徳島県"
                        ModEtcH28Tokushima.FenvovexEtcExOutH28Tokushima(objExcel, bVisible)
                        Exit Sub
                    Case "福井県", "神奈川県"
                        szgSheetNameOrg = "その他の審査項目"
                    Case "山形県", "富山県", "愛知県", "山口県"
                        szgSheetNameOrg = "別紙三"
                    Case "青森県", "岩手県", "石川県", "静岡県"
                        szgSheetNameOrg = "その他の審査項目"
                    Case "茨城県", "三重県", "愛媛県"
                        szgSheetNameOrg = "改正後"
                    Case "宮城県"
                        szgSheetNameOrg = "別紙３"
                    Case "群馬県", "千葉県", "東京都", "埼玉県", "山梨県", "岐阜県", "大阪府", "滋賀県", "岡山県", "奈良県"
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
                        szgSheetNameOrg = "（別紙三）その他審査項目 （R5.1.1～）"
                    Case "島根県"
                        ' The trailing space is part of the name, because the sheet is looked up
                        ' by this exact string; the same applies to "改正後 " further down.
                        szgSheetNameOrg = "（別紙三）その他審査項目 "
                    Case "兵庫県"
                        szgSheetNameOrg = "その他の審査項目（別紙３）※R5.1改正後"
                    Case "秋田県", "高知県"
                        szgSheetNameOrg = "改正後（全改正）"
                    Case "福岡県"
                        szgSheetNameOrg = "その他の審査項目　別紙三"
                    Case "香川県"
                        szgSheetNameOrg = "（別紙3）その他の審査項目（社会性等）"
                    Case "宮崎県", "大分県"
                        szgSheetNameOrg = "R5.1.1改正"
                    Case "佐賀県"
                        ModEtcSaga.FenvovexEtcExOutSage(objExcel, bVisible)
                        Exit Sub
                    Case "長崎県"
                        szgSheetNameOrg = "改正後 "
                    Case "鹿児島県"
                        szgSheetNameOrg = "その他審査項目（新様式）"
                End Select
        End Select
        ' The input is the file tempSjis.txt in the folder returned by ModFolder.GetTmpFolder;
        ' every item below is read from it by key.
        Dim szPath As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szPath)
        szPath += "tempSjis.txt"
        ' When the file is missing, only an information box is shown and the workbook is left
        ' untouched.
        If Not System.IO.File.Exists(szPath) Then
            MsgBox("ファイルがありません（" & szPath & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        Dim objSheet As Object = Nothing
        Dim szText As String = ""
        Dim szKeizoku As String = ""
        Dim sKey As String = ""
        Dim iRow As Long = 0
        Dim iTitleOffset As Integer = 0
        ' Shifts the rows of the first block (the items up to row 34 plus the offset). For
        ' example, the first item lands on row 11 for 北海道, row 13 for 静岡県 and row 12 otherwise.
        ' The shift depends only on szgTodo, not on igSeibikyoku.
        Select Case szgTodo
            Case "北海道"
                iTitleOffset = -1
            Case "静岡県"
                iTitleOffset = 1
        End Select
        Try
            ' A name that matches no sheet makes this late-bound call throw, which ends in the
            ' generic message in the Catch block.
            objSheet = objExcel.sheets(szgSheetNameOrg)

            DeleteAddShape(objSheet)

            Dim sheet As Object
            sheet = objSheet
            sheet.select()

            Dim objCulture As System.Globalization.CultureInfo
            objCulture = New System.Globalization.CultureInfo("ja-JP", True)
            objCulture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

            Dim tt As DateTime = Now

            ' Only these three szgTodo values get the szgCorp text, each at its own cell. 静岡県
            ' merges the target range first so that the text spans it.
            Select Case szgTodo
                Case "静岡県"
                    sheet.Range("EP7:GM7").MergeCells = True
                    sheet.Cells(7, "EP") = szgCorp
                Case "三重県"
                    sheet.Cells(4, "DZ") = "申請者 " & szgCorp
                Case "広島県"
                    sheet.Cells(6, "EO") = szgCorp
            End Select

            Dim sResult As String
            Dim k As Integer
            Dim j As Integer
            Dim l As Integer
            ' Every item that has two keys uses the "P4_" key when bgKani is True and the other
            ' key otherwise. Some items further down, such as CPD, woman and eco21, have only one
            ' key.
            If bgKani = True Then
                sKey = "P4_雇用保険"
            Else
                sKey = "koyoHoken"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 12 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11

            If bgKani = True Then
                sKey = "P4_健康保険"
            Else
                sKey = "kenkoHoken"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 15 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11

            If bgKani = True Then
                sKey = "P4_厚生年金"
            Else
                sKey = "koseNenkin"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 18 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11

            If bgKani = True Then
                sKey = "P4_退職金共済制度"
            Else
                sKey = "kentaikyo"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 21 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11

            If bgKani = True Then
                sKey = "P4_退職一時金制度"
            Else
                sKey = "taishokuichiji"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 24 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11

            If bgKani = True Then
                sKey = "P4_法定外労働災害補償制度"
            Else
                sKey = "houteigai"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 27 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11

            iRow = 30 + iTitleOffset
            If bgKani = True Then
                sKey = "P4_若年技術職員継続的育成"
            Else
                sKey = "jyakunenkeizoku"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            sheet.Cells(iRow, "CJ") = ModEtc.getJyakunenResult(sResult)
            sheet.Range("CJ" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11
            ' Reset here so that a count that is missing or not numeric counts as zero in the
            ' ratios below.
            k = 0
            j = 0
            l = 0
            If bgKani = True Then
                sKey = "P4_技術職員数A"
            Else
                sKey = "jyakunenA"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            ' The count is converted only when it is numeric, and CType rounds fractional text to
            ' the nearest integer. The cell still gets the raw text either way.
            If IsNumeric(sResult) Then
                k = CType(sResult, Integer)
            End If
            ' The cell is set to text format before writing, so Excel stores the string as it is
            ' instead of converting it to a number.
            sheet.Range("DR" & CStr(iRow)).NumberFormatLocal = "@"
            sheet.Cells(iRow, "DR") = sResult
            sheet.Range("DR" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            If bgKani = True Then
                sKey = "P4_技術職員数B"
            Else
                sKey = "jyakunenB"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            If IsNumeric(sResult) Then
                j = CType(sResult, Integer)
            End If
            sheet.Range("EY" & CStr(iRow)).NumberFormatLocal = "@"
            sheet.Cells(iRow, "EY") = sResult
            sheet.Range("EY" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            If bgKani = True Then
                sKey = "P4_JYAKUNENBA"
            Else
                sKey = "jyakunenBA"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            ' The ratio is computed only when the file gives none and the denominator is positive,
            ' which avoids dividing by zero. For example, j=3 and k=7 give 3/7*1000 = 428.57,
            ' floored to 428, divided by 10 = 42.8, a percentage cut to one decimal. The result is
            ' then formatted by ModString.dispNumKeta.
            If sResult.Length = 0 And k > 0 Then
                sResult = Math.Floor(CDbl(j) / CDbl(k) * 1000) / 10
                sResult = ModString.dispNumKeta(sResult, 1)
            End If
            sheet.Range("GF" & CStr(iRow)).NumberFormatLocal = "@"
            sheet.Cells(iRow, "GF") = sResult
            sheet.Range("GF" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

            iRow = 34 + iTitleOffset
            If bgKani = True Then
                sKey = "P4_新規若年技術職員育成"
            Else
                sKey = "jyakunensinki"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            sheet.Cells(iRow, "CJ") = ModEtc.getJyakunenResult(sResult)
            sheet.Range("CJ" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11
            If bgKani = True Then
                sKey = "P4_技術職員数C"
            Else
                sKey = "jyakunenC"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            If IsNumeric(sResult) Then
                l = CType(sResult, Integer)
            End If
            sheet.Range("EY" & CStr(iRow)).NumberFormatLocal = "@"
            sheet.Cells(iRow, "EY") = sResult
            sheet.Range("EY" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            If bgKani = True Then
                sKey = "P4_JYAKUNENCA"
            Else
                sKey = "jyakunenCA"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            ' Same rule as the B ratio, with C's count l over the same denominator k taken from A.
            If sResult.Length = 0 And k > 0 Then
                sResult = Math.Floor(CDbl(l) / CDbl(k) * 1000) / 10
                sResult = ModString.dispNumKeta(sResult, 1)
            End If
            sheet.Range("GF" & CStr(iRow)).NumberFormatLocal = "@"
            sheet.Cells(iRow, "GF") = sResult
            sheet.Range("GF" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone

            ' From here on the rows are fixed, whatever the szgTodo value, because the offset is
            ' set back to zero.
            iTitleOffset = 0
            iRow = 37 + iTitleOffset
            sKey = "CPDtani"
            sResult = ModExcel.getItemData(szPath, sKey)
            ' Commas are stripped and the value is left-padded to the digit count that
            ' SetStrColNum expects, so that the digits line up on the right. Text longer than the
            ' width is not cut here, so only its leftmost characters are written.
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(8, " ")
            SetStrColNum(objSheet, sResult, "CJ", iRow, 8)
            iRow = 37 + iTitleOffset
            sKey = "CPDeng"
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(6, " ")
            SetStrColNum(objSheet, sResult, "FF", iRow, 6)
            iRow = 40 + iTitleOffset
            sKey = "CPDginokoujyo"
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(6, " ")
            SetStrColNum(objSheet, sResult, "CJ", iRow, 6)
            sKey = "CPDginonum"
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(6, " ")
            SetStrColNum(objSheet, sResult, "EE", iRow, 6)
            sKey = "CPDkojyo"
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(6, " ")
            SetStrColNum(objSheet, sResult, "GH", iRow, 6)
            iRow = 43 + iTitleOffset
            sKey = "woman"
            sResult = ModExcel.getItemData(szPath, sKey)
            ' These flag items keep only their first character.
            If sResult.Length > 1 Then
                sResult = sResult.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = sResult
            sheet.Range("CJ" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11
            iRow = 46 + iTitleOffset
            ' This merge uses a literal range that is not built from iRow.
            sheet.Range("CJ46:CL47").MergeCells = True
            sKey = "jisedai"
            sResult = ModExcel.getItemData(szPath, sKey)
            If sResult.Length > 1 Then
                sResult = sResult.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = sResult
            sheet.Range("CJ" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11
            iRow = 49 + iTitleOffset
            sKey = "seishonen"
            sResult = ModExcel.getItemData(szPath, sKey)
            If sResult.Length > 1 Then
                sResult = sResult.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = sResult
            sheet.Range("CJ" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11
            iRow = 52 + iTitleOffset
            sKey = "ccus"
            sResult = ModExcel.getItemData(szPath, sKey)
            If sResult.Length > 1 Then
                sResult = sResult.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = sResult
            sheet.Range("CJ" & CStr(iRow)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
            sheet.Cells(iRow, "CJ").font.size = 11
            iRow = 58 + iTitleOffset
            If bgKani = True Then
                sKey = "P4_営業年数"
            Else
                sKey = "eigyoNensu"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(3, " ")
            ' The years in business, padded to three characters, are written by ModEtc.SetStrCol
            ' with the same column arguments as the machine count below.
            ModEtc.SetStrCol(objSheet, sResult, "CJ", iRow, 0, 3, 4)
            Dim bBusyo As Boolean = False
            ' The validity check runs on the raw value before the era conversion.
            sResult = ModExcel.getItemData(szPath, "hatuKyoka")
            If ModExcel.isYukoDate(sResult) Then
                sResult = ModDateCommon.getWareki(sResult, 1)
                If sResult.Length > 2 Then
                    ' For 山形県 no lines are drawn and the era prefix stays in the text. For every
                    ' other value, the era picks which two of the three line positions (0, 1 and
                    ' 2) get lines: 昭和 leaves 0 free, 平成 leaves 1 free and 令和 leaves 2 free. The
                    ' prefix is then removed.
                    Select Case szgTodo
                        Case "山形県"
                        Case Else
                            Select Case sResult.Substring(0, 2)
                                Case "昭和"
                                    ' bBusyo is never changed from False in this method, so Add二重線
                                    ' never scales the row height from here.
                                    Add二重線(objSheet, "DQ" & CStr(iRow), "DT" & CStr(iRow), 1, bBusyo)
                                    Add二重線(objSheet, "DQ" & CStr(iRow), "DT" & CStr(iRow), 2, bBusyo)
                                    sResult = sResult.Replace("昭和", "")
                                Case "平成"
                                    Add二重線(objSheet, "DQ" & CStr(iRow), "DT" & CStr(iRow), 0, bBusyo)
                                    Add二重線(objSheet, "DQ" & CStr(iRow), "DT" & CStr(iRow), 2, bBusyo)
                                    sResult = sResult.Replace("平成", "")
                                Case "令和"
                                    Add二重線(objSheet, "DQ" & CStr(iRow), "DT" & CStr(iRow), 0, bBusyo)
                                    Add二重線(objSheet, "DQ" & CStr(iRow), "DT" & CStr(iRow), 1, bBusyo)
                                    sResult = sResult.Replace("令和", "")
                            End Select
                    End Select
                    sResult = Trim(sResult)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "DV") = sResult
                    End Select
                End If
            End If

            sResult = ModExcel.getItemData(szPath, "kyugyoNen")
            szText = ModExcel.getItemData(szPath, "kyugyoTuki")
            ' Written when either part is present. A missing part simply leaves a gap before its
            ' unit text.
            If sResult.Length > 0 Or szText.Length > 0 Then
                Select Case szgTodo
                    Case Else
                        sheet.Cells(iRow, "EX") = sResult & "　年　" & szText & "　か月"
                End Select
            End If
            sResult = ModExcel.getItemData(szPath, "kyugyoBiko")
            If sResult.Length > 0 Then
                sheet.Cells(iRow, "GE") = sResult
            End If
            iRow = 62 + iTitleOffset
            If bgKani = True Then
                sKey = "P4_民事再生法"
            Else
                sKey = "minjiSaisei"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11
            ' Here the era conversion runs first and the validity check is applied to the
            ' converted string. Each of the three dates writes to its own column (DV, FC or GJ) on
            ' row 62. The era prefix is stripped without drawing any lines.
            sResult = ModExcel.getItemData(szPath, "minjiSaisei1")
            sResult = ModDateCommon.getWareki(sResult, 1)
            If ModExcel.isYukoDate(sResult) Then
                If sResult.Length > 2 Then
                    Select Case sResult.Substring(0, 2)
                        Case "平成"
                            sResult = sResult.Replace("平成", "")
                        Case "令和"
                            sResult = sResult.Replace("令和", "")
                    End Select
                    sResult = Trim(sResult)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "DV") = sResult
                    End Select
                End If
            End If
            sResult = ModExcel.getItemData(szPath, "minjiSaisei2")
            sResult = ModDateCommon.getWareki(sResult, 1)
            If ModExcel.isYukoDate(sResult) Then
                If sResult.Length > 2 Then
                    Select Case sResult.Substring(0, 2)
                        Case "平成"
                            sResult = sResult.Replace("平成", "")
                        Case "令和"
                            sResult = sResult.Replace("令和", "")
                    End Select
                    sResult = Trim(sResult)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "FC") = sResult
                    End Select
                End If
            End If
            sResult = ModExcel.getItemData(szPath, "minjiSaisei3")
            sResult = ModDateCommon.getWareki(sResult, 1)
            If ModExcel.isYukoDate(sResult) Then
                If sResult.Length > 2 Then
                    Select Case sResult.Substring(0, 2)
                        Case "平成"
                            sResult = sResult.Replace("平成", "")
                        Case "令和"
                            sResult = sResult.Replace("令和", "")
                    End Select
                    sResult = Trim(sResult)
                    Select Case szgTodo
                        Case Else
                            sheet.Cells(iRow, "GJ") = sResult
                    End Select
                End If
            End If
            If bgKani = True Then
                sKey = "P4_防災協定有無"
            Else
                sKey = "bosai"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 68 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11
            If bgKani = True Then
                sKey = "P4_営業停止"
            Else
                sKey = "eigyoTeisi"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 74 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11
            If bgKani = True Then
                sKey = "P4_指示処分"
            Else
                sKey = "sijiShobun"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 77 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getHokenResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11
            If bgKani = True Then
                sKey = "P4_監査受審状況"
            Else
                sKey = "kansa"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            iRow = 83 + iTitleOffset
            sheet.Cells(iRow, "CJ") = ModEtc.getKansaResult(sResult)
            sheet.Cells(iRow, "CJ").font.size = 11
            If bgKani = True Then
                sKey = "P4_一級経理事務士"
            Else
                sKey = "konin"
            End If
            iRow = 86 + iTitleOffset
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(4, " ")
            ' The count is padded to four characters and placed by ModEtc.SetStrColNinzu.
            ModEtc.SetStrColNinzu(objSheet, sResult, "CJ", iRow)
            If bgKani = True Then
                sKey = "P4_二級経理事務士"
            Else
                sKey = "nikyu"
            End If
            iRow = 89 + iTitleOffset
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(4, " ")
            ModEtc.SetStrColNinzu(objSheet, sResult, "CJ", iRow)
            iRow = 96 + iTitleOffset
            If bgKani = True Then
                sKey = "P4_研究開発費"
            Else
                sKey = "kenkyuHekin"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(10, " ")
            ' The first research amount goes through the local ten-digit writer, while the other
            ' two amounts go through ModEtc.SetStrCol.
            SetStrColKingaku(objSheet, sResult, "CJ", iRow)
            If bgKani = True Then
                sKey = "P4_研究開発費"
            Else
                sKey = "kenkyuKijyun"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(10, " ")
            ModEtc.SetStrCol(objSheet, sResult, "EL", iRow, 0, 10, 3)
            If bgKani = True Then
                sKey = "P4_研究開発費"
            Else
                sKey = "kenkyuPre"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(10, " ")
            ModEtc.SetStrCol(objSheet, sResult, "FZ", iRow, 0, 10, 3)
            iRow = 103 + iTitleOffset
            If bgKani = True Then
                sKey = "P4_建設機械台数"
            Else
                sKey = "kikai"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            sResult = sResult.Replace(",", "")
            sResult = sResult.PadLeft(3, " ")
            ModEtc.SetStrCol(objSheet, sResult, "CJ", iRow, 0, 3, 4)
            iRow = 109 + iTitleOffset
            sKey = "eco21"
            sResult = ModExcel.getItemData(szPath, sKey)
            If sResult.Length > 1 Then
                sResult = sResult.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = sResult
            sheet.Cells(iRow, "CJ").font.size = 11
            iRow = 112 + iTitleOffset
            If bgKani = True Then
                sKey = "P4_ISO9001"
            Else
                sKey = "iso9001"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            If sResult.Length > 1 Then
                sResult = sResult.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = sResult
            sheet.Cells(iRow, "CJ").font.size = 11
            iRow = 115 + iTitleOffset
            If bgKani = True Then
                sKey = "P4_ISO14001"
            Else
                sKey = "iso14001"
            End If
            sResult = ModExcel.getItemData(szPath, sKey)
            If sResult.Length > 1 Then
                sResult = sResult.Substring(0, 1)
            End If
            sheet.Cells(iRow, "CJ") = sResult
            sheet.Cells(iRow, "CJ").font.size = 11

            ' The sheet is activated and Excel shown only when the caller asks for it. Otherwise
            ' the workbook stays as the caller left it.
            sheet = Nothing
            If bVisible Then
                objSheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String, ByVal iIndex As Integer, Optional ByVal bNumRow3 As Boolean = False)
        Dim iX1 As Integer = 0
        Dim iY1 As Integer = 0
        Dim iX2 As Integer = 0
        Dim iY2 As Integer = 0
        Dim iLeft As Integer = 0
        Dim iTop As Integer = 0
        Dim iRight As Integer = 0
        Dim iBottom As Integer = 0
        With sheet
            iLeft = .Range(szRange1).Left
            iTop = .Range(szRange1).Top
            ' Despite its name, iRight holds the width of the span, and it is added back to the
            ' left edge below.
            iRight = .Range(szRange2).Left + .Range(szRange2).Width - iLeft
            iBottom = .Range(szRange1).Height
        End With

        ' With bNumRow3 the half-row step grows by half, so the three positions cover one and a
        ' half rows of the first cell's height.
        If bNumRow3 Then
            iBottom *= 1.5
        End If

        iX1 = iLeft
        iX2 = iLeft + iRight
        ' The halves are Double, so assigning them to these Integer variables rounds each position
        ' to a whole point.
        iY1 = iTop + (iBottom / 2) - 2
        iY2 = iTop + (iBottom / 2) + 2
        Select Case iIndex
            Case 1
                iY1 += (iBottom / 2)
                iY2 += (iBottom / 2)
            Case 2
                iY1 += iBottom
                iY2 += iBottom
        End Select
        drawLineExe(sheet, iX1, iY1, iX2, iY1)
        drawLineExe(sheet, iX1, iY2, iX2, iY2)
    End Sub

    ''' <summary>
    ''' Adds a black line shape only when bgPrintImage is set; otherwise it does nothing and the
    ''' counter stays the same. Callers pass the same y twice, so the lines are horizontal.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        If bgPrintImage Then
            Dim objShape As Object
            objShape = sheet.Shapes.AddLine(x1, y1, x2, y2)
            objShape.Line.ForeColor.RGB = RGB(0, 0, 0)
            ' Str puts a leading space before a positive number, and Trim removes it. With a
            ' counter of 4, the shape is named KCSHAPE5 and the counter then becomes 5.
            objShape.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            objShape.Line.Visible = True
            objShape = Nothing
            igKousinShpNum += 1
        End If
    End Sub

    ''' <summary>
    ''' Writes a ten-character string one character per cell, starting at szCol, with column offsets
    ''' from ModExcel.GetSzCol. The offsets are 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39: a wider gap
    ''' follows the first, fourth and seventh characters, so the last nine digits form groups of
    ''' three.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szColRow As String = ""
        Dim iColIndex As Integer = 0
        ' Nothing is written for an empty string. The loop reads every position from 0 to 9, so
        ' the string must have at least ten characters, which the caller's PadLeft(10) ensures.
        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            'Reを埋める
            iColIndex = 0
            For i = 0 To 9
                If szStr.Length >= i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                szColRow = ModExcel.GetSzCol(szCol, iColIndex)
                .cells(iRow, szColRow).Value = szChar
                .cells(iRow, szColRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
                .Cells(iRow, szColRow).font.size = 11
                Select Case i
                    Case 0, 3, 6
                        iColIndex += 5
                    Case Else
                        iColIndex += 4
                End Select
            Next i
        End With
    End Sub

    ''' <summary>
    ''' The general form of the writer above: it writes the first iNum characters, one per cell. The
    ''' step after each character depends on how many characters are still to come. It is 5 when 3,
    ''' 6 or 9 remain and 4 otherwise, so the groups of three line up from the right.
    ''' </summary>
    Private Sub SetStrColNum(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long, ByVal iNum As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szColRow As String = ""
        Dim iColIndex As Integer = 0
        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            'Reを埋める
            iColIndex = 0
            ' The string must have at least iNum characters; the callers pad it to exactly that
            ' width first.
            For i = 0 To iNum - 1
                If szStr.Length >= i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                szColRow = ModExcel.GetSzCol(szCol, iColIndex)
                .cells(iRow, szColRow).Value = szChar
                .cells(iRow, szColRow).Font.Underline = XlUnderlineStyle.xlUnderlineStyleNone
                .Cells(iRow, szColRow).font.size = 11
                ' For iNum=8, the characters still to come run 7, 6, 5, 4, 3, 2, 1, 0, giving
                ' offsets 0, 4, 9, 13, 17, 22, 26 and 30. For iNum=6 the offsets are 0, 4, 8, 13,
                ' 17 and 21.
                Select Case iNum - (i + 1)
                    Case 3, 6, 9
                        iColIndex += 5
                    Case Else
                        iColIndex += 4
                End Select
            Next i
        End With
    End Sub
End Module
