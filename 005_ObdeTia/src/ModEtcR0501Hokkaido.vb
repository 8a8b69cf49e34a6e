''' <summary>
''' Fills the "その他審査項目（社会性）" worksheet of an open Excel workbook from named items stored in
''' tempSjis.txt in the temporary folder. The public entry reads each item through
''' ModExcel.getItemData, picking P4_-prefixed item names when ModMain.bgKani is True and plain
''' names otherwise. It writes each value into fixed rows of the sheet in one of three ways: as a
''' converted result, as a single character, or spread one character per cell. The private helpers
''' spread padded digit strings across spaced cells and draw pairs of horizontal lines as named
''' shapes, counting those shapes in the shared ModMain.igKousinShpNum. Any exception while writing
''' ends the run with a single message box.
''' </summary>
Module ModEtcR0501Hokkaido
    ''' <summary>
    ''' Sheet name looked up in objExcel.sheets at the start of the export; if the workbook has no
    ''' sheet of this name the lookup throws and the Catch block reports it.
    ''' </summary>
    Dim szgSheetNameOrg As String = "その他審査項目（社会性）"

    ''' <summary>
    ''' Writes every item onto the sheet in a fixed top-to-bottom order of rows, from 11 down to
    ''' 117. It expects objExcel to be a workbook or application object that already contains the
    ''' target sheet. It shows the window only when bVisible is True, and only after all writes have
    ''' finished.
    ''' </summary>
    Public Sub FenvovexEtcExOutR0501Hokkaido(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim data As String = ModFolder.GetTmpFolder
        Call ModFolder.AppendBackslash(data)
        data = data & "tempSjis.txt"

        ' A missing data file ends the export before Excel is touched, so the sheet is left
        ' exactly as it was.
        If System.IO.File.Exists(data) = False Then
            MsgBox("ファイルがありません（" & data & "）", vbInformation, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet As Object = Nothing
        Dim szItemData As String = ""
        Dim szItemData2 As String = ""
        Dim szItemName As String = ""
        Dim iIndex0 As Long = 0
        Dim iOffsetRow As Integer = 0

        Try
            objSheet = objExcel.sheets(szgSheetNameOrg)
            ' Called before any line shape is added here, so the shapes drawn later by drawLineExe
            ' are added after this step has run on the sheet.
            Call ModExcel.DeleteAddShape(objSheet)
            objSheet.select()

            Dim culture As New System.Globalization.CultureInfo("ja-JP", True)
            culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            Dim dtNow = Now

            ' Each block below follows the same pattern: choose the item name by bgKani, read the
            ' value, then write it to column BQ of a fixed row. iOffsetRow stays 0, so the row
            ' numbers are the literal values shown.
            If ModMain.bgKani = True Then
                szItemName = "P4_雇用保険"
            Else
                szItemName = "koyoHoken"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 11 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            ' The first two result cells are set to font size 10 and the later ones to 11.
            objSheet.Cells(iIndex0, "BQ").font.size = 10

            If ModMain.bgKani = True Then
                szItemName = "P4_健康保険"
            Else
                szItemName = "kenkoHoken"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 14 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 10

            If ModMain.bgKani = True Then
                szItemName = "P4_厚生年金"
            Else
                szItemName = "koseNenkin"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 17 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            If ModMain.bgKani = True Then
                szItemName = "P4_退職金共済制度"
            Else
                szItemName = "kentaikyo"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 20 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            If ModMain.bgKani = True Then
                szItemName = "P4_退職一時金制度"
            Else
                szItemName = "taishokuichiji"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 23 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            If ModMain.bgKani = True Then
                szItemName = "P4_法定外労働災害補償制度"
            Else
                szItemName = "houteigai"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 26 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            ' Row 30 holds the result in BQ plus three text cells on the same row: CX, EE and FL.
            iIndex0 = 30 + iOffsetRow
            If ModMain.bgKani = True Then
                szItemName = "P4_若年技術職員継続的育成"
            Else
                szItemName = "jyakunenkeizoku"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getJyakunenResult(szItemData)
            ' This clears any underline on the template cell.
            objSheet.Range("BQ" & iIndex0).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            ' iBA1, iBA2 and iBA3 keep the numeric counts A, B and C so that the ratios below can
            ' be computed when the file has no stored ratio. A value that is not numeric leaves
            ' its count at 0.
            Dim iBA1 As Integer = 0
            Dim iBA2 As Integer = 0
            Dim iBA3 As Integer = 0
            If ModMain.bgKani = True Then
                szItemName = "P4_技術職員数A"
            Else
                szItemName = "jyakunenA"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            If IsNumeric(szItemData) = True Then
                iBA1 = CInt(szItemData)
            End If
            ' The text format "@" is set before writing, so Excel keeps the value exactly as read
            ' instead of converting it to a number.
            objSheet.Range("CX" & iIndex0).NumberFormatLocal = "@"
            objSheet.Cells(iIndex0, "CX") = szItemData
            objSheet.Range("CX" & iIndex0).Font.Underline = xlUnderlineStyleNone

            If ModMain.bgKani = True Then
                szItemName = "P4_技術職員数B"
            Else
                szItemName = "jyakunenB"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            If IsNumeric(szItemData) = True Then
                iBA2 = CInt(szItemData)
            End If
            objSheet.Range("EE" & iIndex0).NumberFormatLocal = "@"
            objSheet.Cells(iIndex0, "EE") = szItemData
            objSheet.Range("EE" & iIndex0).Font.Underline = xlUnderlineStyleNone

            If ModMain.bgKani = True Then
                szItemName = "P4_JYAKUNENBA"
            Else
                szItemName = "jyakunenBA"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            ' The ratio is computed only when the stored value is empty and A is positive, so A =
            ' 0 never reaches the division. It is B/A as a percentage truncated to one decimal
            ' place. For example, A=7 and B=3 gives 3/7*1000 = 428.57, floored to 428, divided by
            ' 10 gives 42.8, which is then passed to dispNumKeta with 1.
            If szItemData.Length = 0 And iBA1 > 0 Then
                szItemData = Math.Floor(iBA2 / iBA1 * 1000) / 10
                szItemData = ModString.dispNumKeta(szItemData, 1)
            End If
            objSheet.Range("FL" & iIndex0).NumberFormatLocal = "@"
            objSheet.Cells(iIndex0, "FL") = szItemData
            objSheet.Range("FL" & iIndex0).Font.Underline = xlUnderlineStyleNone

            iIndex0 = 34 + iOffsetRow
            If ModMain.bgKani = True Then
                szItemName = "P4_新規若年技術職員育成"
            Else
                szItemName = "jyakunensinki"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getJyakunenResult(szItemData)
            objSheet.Range("BQ" & iIndex0).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            If ModMain.bgKani = True Then
                szItemName = "P4_技術職員数C"
            Else
                szItemName = "jyakunenC"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            If IsNumeric(szItemData) = True Then
                iBA3 = CInt(szItemData)
            End If
            objSheet.Range("EE" & iIndex0).NumberFormatLocal = "@"
            objSheet.Cells(iIndex0, "EE") = szItemData
            objSheet.Range("EE" & iIndex0).Font.Underline = xlUnderlineStyleNone

            If ModMain.bgKani = True Then
                szItemName = "P4_JYAKUNENCA"
            Else
                szItemName = "jyakunenCA"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            ' Same derivation as row 30 but with count C over count A. For example, A=40 and C=7
            ' gives 175/10 = 17.5. A stored CA value is written unchanged.
            If szItemData.Length = 0 And iBA1 > 0 Then
                szItemData = Math.Floor(iBA3 / iBA1 * 1000) / 10
                szItemData = ModString.dispNumKeta(szItemData, 1)
            End If
            objSheet.Range("FL" & iIndex0).NumberFormatLocal = "@"
            objSheet.Cells(iIndex0, "FL") = szItemData
            objSheet.Range("FL" & iIndex0).Font.Underline = xlUnderlineStyleNone

            '-------------------------------------------------------------------------
            'ＣＰＤ
            iOffsetRow = 0
            ' The CPD values are not switched by bgKani; they are always read under these fixed
            ' names.
            iIndex0 = 38 + iOffsetRow
            szItemName = "CPDtani"
            szItemData = ModExcel.getItemData(data, szItemName)
            ' Commas are removed and the value is left-padded with spaces to the cell count, so
            ' the digits line up to the right. For example, "1,234" becomes "    1234" for the 8
            ' cells, and the leading spaces fill the unused cells. An empty item becomes all
            ' spaces and still overwrites the cells.
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(8, " ")
            Call SetStrColNum(objSheet, szItemData, "BQ", iIndex0, 8)

            szItemName = "CPDeng"
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(6, " ")
            Call SetStrColNum(objSheet, szItemData, "EG", iIndex0, 6)

            iIndex0 = 42 + iOffsetRow
            szItemName = "CPDginokoujyo"
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(6, " ")
            Call SetStrColNum(objSheet, szItemData, "BQ", iIndex0, 6)

            szItemName = "CPDginonum"
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(6, " ")
            Call SetStrColNum(objSheet, szItemData, "DO", iIndex0, 6)

            szItemName = "CPDkojyo"
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(6, " ")
            Call SetStrColNum(objSheet, szItemData, "FK", iIndex0, 6)

            iIndex0 = 45 + iOffsetRow
            szItemName = "woman"
            szItemData = ModExcel.getItemData(data, szItemName)
            ' Only the first character is written, so a value such as "1:あり" would leave just "1"
            ' in the cell.
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            objSheet.Cells(iIndex0, "BQ") = szItemData
            objSheet.Range("BQ" & iIndex0).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            iIndex0 = 48 + iOffsetRow
            szItemName = "jisedai"
            szItemData = ModExcel.getItemData(data, szItemName)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            objSheet.Cells(iIndex0, "BQ") = szItemData
            objSheet.Range("BQ" & iIndex0).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            iIndex0 = 51 + iOffsetRow
            szItemName = "seishonen"
            szItemData = ModExcel.getItemData(data, szItemName)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            objSheet.Cells(iIndex0, "BQ") = szItemData
            objSheet.Range("BQ" & iIndex0).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            iIndex0 = 54 + iOffsetRow
            szItemName = "ccus"
            szItemData = ModExcel.getItemData(data, szItemName)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            objSheet.Cells(iIndex0, "BQ") = szItemData
            objSheet.Range("BQ" & iIndex0).Font.Underline = xlUnderlineStyleNone
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            ' Row 60 carries the business-years digits in BQ, and on the same row the first-permit
            ' date (CT), the suspension period (DV) and its note (FC).
            iIndex0 = 60 + iOffsetRow
            If ModMain.bgKani = True Then
                szItemName = "P4_営業年数"
            Else
                szItemName = "eigyoNensu"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(3, " ")
            Call ModEtc.SetStrCol(objSheet, szItemData, "BQ", iIndex0, 0, 3, 4)

            ' When the prefecture in ModMain.szgTodo is one of these five, bUseIchi makes Add二重線
            ' treat each band as 1.5 row heights tall.
            Dim bUseIchi As Boolean = False
            Select Case ModMain.szgTodo
                Case "千葉県", "新潟県", "静岡県", "広島県", "沖縄県"
                    bUseIchi = True
                Case Else
            End Select

            szItemData = ModExcel.getItemData(data, "hatuKyoka")
            ' The validity check runs on the raw item before it is converted by getWareki. Only
            ' converted text longer than two characters is handled further.
            If ModExcel.isYukoDate(szItemData) = True Then
                szItemData = ModDateCommon.getWareki(szItemData, 1)
                If szItemData.Length > 2 Then
                    ' For "山形県" no lines are drawn and no prefix is removed, so the text is
                    ' written to CT with its prefix and only trimmed. Every other prefecture takes
                    ' Case Else.
                    Select Case ModMain.szgTodo
                        Case "山形県"
                        Case Else

                            ' Each prefix draws two of the three line pairs, at positions 0, 1 and
                            ' 2, and leaves one out: 0 for 昭和, 1 for 平成 and 2 for 令和. The prefix
                            ' is then removed so that only the rest of the text goes into CT.
                            Select Case szItemData.Substring(0, 2)
                                Case "昭和"
                                    Call Add二重線(objSheet, "CO" & iIndex0, "CS" & iIndex0, 1, bUseIchi)
                                    Call Add二重線(objSheet, "CO" & iIndex0, "CS" & iIndex0, 2, bUseIchi)
                                    szItemData = szItemData.Replace("昭和", "")
                                Case "平成"
                                    Call Add二重線(objSheet, "CO" & iIndex0, "CS" & iIndex0, 0, bUseIchi)
                                    Call Add二重線(objSheet, "CO" & iIndex0, "CS" & iIndex0, 2, bUseIchi)
                                    szItemData = szItemData.Replace("平成", "")
                                Case "令和"
                                    Call Add二重線(objSheet, "CO" & iIndex0, "CS" & iIndex0, 0, bUseIchi)
                                    Call Add二重線(objSheet, "CO" & iIndex0, "CS" & iIndex0, 1, bUseIchi)
                                    szItemData = szItemData.Replace("令和", "")
                                Case Else
                            End Select
                    End Select
                    szItemData = Trim(szItemData)
                    ' Only Case Else exists, so CT is written for every prefecture value. The same
                    ' holds for the other single-case Select blocks below.
                    Select Case ModMain.szgTodo
                        Case Else
                            objSheet.Cells(iIndex0, "CT") = szItemData
                    End Select
                End If
            End If

            szItemData = ModExcel.getItemData(data, "kyugyoNen")
            szItemData2 = ModExcel.getItemData(data, "kyugyoTuki")
            If szItemData.Length > 0 Or szItemData2.Length > 0 Then
                Select Case ModMain.szgTodo
                    Case Else
                        objSheet.Cells(iIndex0, "DV") = szItemData & "　年　" & szItemData2 & "　か月"
                End Select
            End If

            szItemData = ModExcel.getItemData(data, "kyugyoBiko")
            If szItemData.Length > 0 Then
                objSheet.Cells(iIndex0, "FC") = szItemData
            End If

            iIndex0 = 64 + iOffsetRow
            If ModMain.bgKani = True Then
                szItemName = "P4_民事再生法"
            Else
                szItemName = "minjiSaisei"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            ' Each of the three dates on row 64 goes into its own column (CT, EA, FH). Here
            ' getWareki runs before isYukoDate, so the check sees the converted text. Only the 平成
            ' and 令和 prefixes are removed; any other text is written as converted.
            szItemData = ModExcel.getItemData(data, "minjiSaisei1")
            szItemData = ModDateCommon.getWareki(szItemData, 1)
            If ModExcel.isYukoDate(szItemData) = True Then
                If szItemData.Length > 2 Then
                    Select Case szItemData.Substring(0, 2)
                        Case "平成"
                            szItemData = szItemData.Replace("平成", "")
                        Case "令和"
                            szItemData = szItemData.Replace("令和", "")
                        Case Else
                    End Select
                    szItemData = Trim(szItemData)
                    Select Case ModMain.szgTodo
                        Case Else
                            objSheet.Cells(iIndex0, "CT") = szItemData
                    End Select
                End If
            End If

            szItemData = ModExcel.getItemData(data, "minjiSaisei2")
            szItemData = ModDateCommon.getWareki(szItemData, 1)
            If ModExcel.isYukoDate(szItemData) = True Then
                If szItemData.Length > 2 Then
                    Select Case szItemData.Substring(0, 2)
                        Case "平成"
                            szItemData = szItemData.Replace("平成", "")
                        Case "令和"
                            szItemData = szItemData.Replace("令和", "")
                        Case Else
                    End Select
                    szItemData = Trim(szItemData)
                    Select Case ModMain.szgTodo
                        Case Else
                            objSheet.Cells(iIndex0, "EA") = szItemData
                    End Select
                End If
            End If

            szItemData = ModExcel.getItemData(data, "minjiSaisei3")
            szItemData = ModDateCommon.getWareki(szItemData, 1)
            If ModExcel.isYukoDate(szItemData) = True Then
                If szItemData.Length > 2 Then
                    Select Case szItemData.Substring(0, 2)
                        Case "平成"
                            szItemData = szItemData.Replace("平成", "")
                        Case "令和"
                            szItemData = szItemData.Replace("令和", "")
                        Case Else
                    End Select
                    szItemData = Trim(szItemData)
                    Select Case ModMain.szgTodo
                        Case Else
                            objSheet.Cells(iIndex0, "FH") = szItemData
                    End Select
                End If
            End If

            If ModMain.bgKani = True Then
                szItemName = "P4_防災協定有無"
            Else
                szItemName = "bosai"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 70 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            If ModMain.bgKani = True Then
                szItemName = "P4_営業停止"
            Else
                szItemName = "eigyoTeisi"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 76 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            If ModMain.bgKani = True Then
                szItemName = "P4_指示処分"
            Else
                szItemName = "sijiShobun"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 79 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getHokenResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            If ModMain.bgKani = True Then
                szItemName = "P4_監査受審状況"
            Else
                szItemName = "kansa"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            iIndex0 = 85 + iOffsetRow
            objSheet.Cells(iIndex0, "BQ") = ModEtc.getKansaResult(szItemData)
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            If ModMain.bgKani = True Then
                szItemName = "P4_一級経理事務士"
            Else
                szItemName = "konin"
            End If
            iIndex0 = 88 + iOffsetRow
            szItemData = ModExcel.getItemData(data, szItemName)
            ' The two counts on rows 88 and 91 are padded to 4 characters before
            ' ModEtc.SetStrColNinzu places them.
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(4, " ")
            Call ModEtc.SetStrColNinzu(objSheet, szItemData, "BQ", iIndex0)

            If ModMain.bgKani = True Then
                szItemName = "P4_二級経理事務士"
            Else
                szItemName = "nikyu"
            End If
            iIndex0 = 91 + iOffsetRow
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(4, " ")
            Call ModEtc.SetStrColNinzu(objSheet, szItemData, "BQ", iIndex0)

            iIndex0 = 98 + iOffsetRow
            If ModMain.bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuHekin"
            End If
            ' Row 98 has three 10-character amounts: BQ spread by SetStrColKingaku, and DS and FG
            ' placed by ModEtc.SetStrCol. When bgKani is True, all three read the same P4_研究開発費
            ' item.
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            Call SetStrColKingaku(objSheet, szItemData, "BQ", iIndex0)
            If ModMain.bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuKijyun"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            Call ModEtc.SetStrCol(objSheet, szItemData, "DS", iIndex0, 0, 10, 3)
            If ModMain.bgKani = True Then
                szItemName = "P4_研究開発費"
            Else
                szItemName = "kenkyuPre"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            Call ModEtc.SetStrCol(objSheet, szItemData, "FG", iIndex0, 0, 10, 3)

            iIndex0 = 105 + iOffsetRow
            If ModMain.bgKani = True Then
                szItemName = "P4_建設機械台数"
            Else
                szItemName = "kikai"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(3, " ")
            Call ModEtc.SetStrCol(objSheet, szItemData, "BQ", iIndex0, 0, 3, 4)

            ' Unlike the single-character rows 45 to 54, rows 111 to 117 only set the font size
            ' and leave the underline as it is.
            iIndex0 = 111 + iOffsetRow
            szItemName = "eco21"
            szItemData = ModExcel.getItemData(data, szItemName)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            objSheet.Cells(iIndex0, "BQ") = szItemData
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            iIndex0 = 114 + iOffsetRow
            If ModMain.bgKani = True Then
                szItemName = "P4_ISO9001"
            Else
                szItemName = "iso9001"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            objSheet.Cells(iIndex0, "BQ") = szItemData
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            iIndex0 = 117 + iOffsetRow
            If ModMain.bgKani = True Then
                szItemName = "P4_ISO14001"
            Else
                szItemName = "iso14001"
            End If
            szItemData = ModExcel.getItemData(data, szItemName)
            If szItemData.Length > 1 Then
                szItemData = szItemData.Substring(0, 1)
            End If
            objSheet.Cells(iIndex0, "BQ") = szItemData
            objSheet.Cells(iIndex0, "BQ").font.size = 11

            '-------------------------------------------------------------------------
            'その他
            If bVisible = True Then
                ' The sheet is activated before the window is made visible, so the user sees this
                ' sheet when Excel appears.
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Any exception inside the Try lands here, including a missing sheet and a COM error
            ' from Excel. The sheet may then be partly filled.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String, ByVal iIndex As Integer, Optional ByVal bNumRow3 As Boolean = False)
        Dim iLeft1 As Integer = 0
        Dim iTop1 As Integer = 0
        Dim iWidth1 As Integer = 0
        Dim iHeight1 As Integer = 0
        Dim x1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y1 As Integer = 0
        Dim y2 As Integer = 0

        iLeft1 = sheet.Range(szRange1).Left
        iTop1 = sheet.Range(szRange1).Top
        ' The width runs from the left edge of szRange1 to the right edge of szRange2, so both end
        ' cells are fully covered.
        iWidth1 = sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - iLeft1
        iHeight1 = sheet.Range(szRange1).Height    '1行の高さ

        If bNumRow3 = True Then
            iHeight1 = iHeight1 * 1.5
        End If

        x1 = iLeft1
        x2 = iLeft1 + iWidth1
        y1 = iTop1 + iHeight1 / 2 - 2
        y2 = iTop1 + iHeight1 / 2 + 2

        Select Case iIndex
            Case 1
                y1 = y1 + iHeight1 / 2
                y2 = y2 + iHeight1 / 2
            Case 2
                y1 = y1 + iHeight1
                y2 = y2 + iHeight1
            Case Else
        End Select

        ' Each call passes the same y twice, so both lines are horizontal.
        drawLineExe(sheet, x1, y1, x2, y1)
        drawLineExe(sheet, x1, y2, x2, y2)
    End Sub

    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        ' Shapes are created only when ModMain.bgPrintImage is True; otherwise nothing is drawn
        ' and the counter is left unchanged.
        If ModMain.bgPrintImage = True Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' The name uses the counter plus one, and the counter is incremented afterwards.
                ' For example, a counter of 4 names the shape KCSHAPE5 and leaves the counter at
                ' 5, so each new shape gets the next number in sequence.
                .Name = "KCSHAPE" & Trim(Str(ModMain.igKousinShpNum + 1))
                .Line.Visible = True
            End With
            ModMain.igKousinShpNum = ModMain.igKousinShpNum + 1
        End If
    End Sub

    ''' <summary>
    ''' Writes the first ten characters of szStr one per cell, starting at szCol and moving right by
    ''' the offsets that ModExcel.GetSzCol applies to idx. After the 1st, 4th and 7th characters the
    ''' step is 5 instead of 4. The offsets are therefore 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39,
    ''' which split a 10-digit amount into groups of 1, 3, 3 and 3.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szSetCol As String = ""
        Dim idx As Integer = 0

        ' An empty string writes nothing. Callers pad to 10 first, so this exit applies only to
        ' direct callers that pass empty text.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            idx = 0
            For i = 0 To 9
                If szStr.Length >= i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                szSetCol = ModExcel.GetSzCol(szCol, idx)
                .cells(iRow, szSetCol).Value = szChar
                .cells(iRow, szSetCol).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szSetCol).font.size = 11
                Select Case i
                    Case 0, 3, 6
                        idx = idx + 5
                    Case Else
                        idx = idx + 4
                End Select
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes iNum characters one per cell from szCol. The wider step of 5 comes after a character
    ''' when exactly 6, 3 or 9 characters remain after it, which opens a gap before each group of
    ''' three from the right. With iNum = 8 the offsets are 0, 4, 9, 13, 17, 22, 26 and 30. With
    ''' iNum = 6 they are 0, 4, 8, 13, 17 and 21.
    ''' </summary>
    Private Sub SetStrColNum(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long, ByVal iNum As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szSetCol As String = ""
        Dim idx As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            idx = 0
            For i = 0 To iNum - 1
                If szStr.Length >= i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                szSetCol = ModExcel.GetSzCol(szCol, idx)
                .cells(iRow, szSetCol).Value = szChar
                .cells(iRow, szSetCol).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szSetCol).font.size = 11
                ' The number of characters left after this one decides the step, so the grouping
                ' is counted from the right end whatever the width is.
                Select Case iNum - (i + 1)
                    Case 3, 6, 9
                        idx = idx + 5
                    Case Else
                        idx = idx + 4
                End Select
            Next
        End With
    End Sub

End Module
