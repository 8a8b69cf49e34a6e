''' <summary>
''' Fills the "other review items" sheet of an already open Excel workbook from the key/value file
''' tempSjis.txt in the temp folder, then shows Excel if asked. The public routine reads each item
''' through getItemData, choosing the key names by the global bgKani flag, and writes the converted
''' results into fixed rows of column BR and the columns beside it. Dates are turned into Japanese
''' era text, and Add二重線 marks era cells with a pair of lines drawn by drawLineExe, which draws only
''' when bgPrintImage is set and names each shape from the shared igKousinShpNum counter. Any
''' failure after the file check ends the export with one generic message.
''' </summary>
Module ModEtcH27Hokkaido
    ''' <summary>
    ''' Name of the worksheet that FenvovexEtcExOutH27Hokkaido looks up in the workbook; if no sheet
    ''' has this name, the lookup throws and the Catch block reports it.
    ''' </summary>
    Dim szgSheetNameOrg As String = "その他の審査項目"


    Public Sub FenvovexEtcExOutH27Hokkaido(ByRef objExcel As Object, bVisible As Boolean)

        Dim szTmpFolder As String = GetTmpFolder()        '###2016追加


        AppendBackslash(szTmpFolder)

        Dim szDatFile As String = szTmpFolder + "tempSjis.txt"

        ' The data file is checked before Excel is touched, so a missing file exits with its own
        ' message and leaves the workbook unchanged.
        If System.IO.File.Exists(szDatFile) = False Then
            MsgBox("ファイルがありません（" + szDatFile + "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet = Nothing

        Dim szData As String = ""
        Dim szArea As String = ""
        Dim szItem As String = ""
        Dim iRow As Long = 0
        ' Stays 0 throughout this routine, so every row number below is the fixed template row
        ' written in it.
        Dim iRowOffset As Integer = 0

        ' Any exception from here on, such as a missing sheet or a COM error, is reported by the
        ' same message in the Catch block, and cells written before the failure stay as they are.
        Try

            objSheet = objExcel.sheets(szgSheetNameOrg)
 
            DeleteAddShape(objSheet)


            '経審の年月日表示をする　必ず↑の後
            Dim cultureJpJP As New System.Globalization.CultureInfo("ja-JP", True)
            cultureJpJP.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            Dim dateNow As DateTime = DateTime.Now
            '-----------------------------------------------------

            If bgKani = True Then
                szItem = "P4_雇用保険"
            Else
                szItem = "koyoHoken"
            End If

            szData = getItemData(szDatFile, szItem)
            iRow = 11 + iRowOffset

            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            If bgKani = True Then
                szItem = "P4_健康保険"
            Else
                szItem = "kenkoHoken"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 14 + iRowOffset
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            If bgKani = True Then
                szItem = "P4_厚生年金"
            Else
                szItem = "koseNenkin"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 17 + iRowOffset
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            'H28-1より追加 退職共済

            If bgKani = True Then
                szItem = "P4_退職金共済制度"
            Else
                szItem = "kentaikyo"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 20 + iRowOffset
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            'これは一時金のことかな

            If bgKani = True Then
                szItem = "P4_退職一時金制度"
            Else
                szItem = "taishokuichiji"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 23 + iRowOffset
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            If bgKani = True Then
                szItem = "P4_法定外労働災害補償制度"
            Else
                szItem = "houteigai"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 26 + iRowOffset
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            '営業年数
            iRow = 32 + iRowOffset
            If bgKani = True Then
                szItem = "P4_営業年数"
            Else
                szItem = "eigyoNensu"
            End If
            szData = getItemData(szDatFile, szItem)
            ' Commas are stripped and the value is left-padded to three characters, so a value
            ' such as "5" becomes "  5" and lines up with the right end of the cells SetStrCol
            ' fills.
            szData = szData.Replace(",", "")
            szData = szData.PadLeft(3, " ")
            SetStrCol(objSheet, szData, "BR", iRow, 0, 3, 4)


            '前他社の許可の通算年数　H29-1でなくなった
            '建退共加入対象現場数　H29-1でなくなった


            szData = getItemData(szDatFile, "hatuKyoka")
            ' Only a value that isYukoDate accepts is converted. Otherwise the era cells get no
            ' lines and CV is left untouched.
            If isYukoDate(szData) = True Then


                szData = getWareki(szData, 1)
                ' The first two characters of the getWareki result are checked as an era name. 昭和
                ' puts the lines on CR33:CU33; 平成 and 令和 both use CR32:CU32. For any other prefix
                ' no line is drawn and the text is written after trimming only.
                If szData.Length > 2 Then
                    Select Case szData.Substring(0, 2)
                        Case "昭和"
                            Add二重線(objSheet, "CR33", "CU33")
                            szData = szData.Replace("昭和", "")
                        Case "平成"
                            Add二重線(objSheet, "CR32", "CU32")
                            szData = szData.Replace("平成", "")
                        Case "令和"
                            Add二重線(objSheet, "CR32", "CU32")
                            szData = szData.Replace("令和", "")
                        Case Else
                    End Select
                    szData = Trim(szData)
                    objSheet.cells(iRow, "CV") = szData

                End If

            End If

            szData = getItemData(szDatFile, "kyugyoNen")
            szItem = getItemData(szDatFile, "kyugyoTuki")
            If szData.Length > 0 Or szItem.Length > 0 Then
                objSheet.Cells(iRow, "DT") = szData + "　年　" + szItem + "　か月"
            End If

            szData = getItemData(szDatFile, "kyugyoBiko")
            If szData.Length > 0 Then
                objSheet.Cells(iRow, "EV") = szData
            End If


            '民事再生法
            iRow = 36 + iRowOffset
            If bgKani = True Then
                szItem = "P4_民事再生法"
            Else
                szItem = "minjiSaisei"
            End If
            szData = getItemData(szDatFile, szItem)
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            ' Each of the three 民事再生法 dates follows the same era rule on its own column group: 平成
            ' puts the lines on row 37, 令和 on row 36. 昭和 is not matched here, so it gets no line
            ' and keeps its prefix.
            szData = getItemData(szDatFile, "minjiSaisei1")
            If isYukoDate(szData) = True Then
                szData = getWareki(szData, 1)


                If szData.Length > 2 Then
                    Select Case szData.Substring(0, 2)
                        Case "平成"
                            Add二重線(objSheet, "CR37", "CU37")
                            szData = szData.Replace("平成", "")
                        Case "令和"
                            Add二重線(objSheet, "CR36", "CU36")
                            szData = szData.Replace("令和", "")
                        Case Else
                    End Select
                    szData = Trim(szData)
                    objSheet.cells(iRow, "CV") = szData
                End If
            End If

            szData = getItemData(szDatFile, "minjiSaisei2")
            If isYukoDate(szData) = True Then


                szData = getWareki(szData, 1)
                If szData.Length > 2 Then
                    Select Case szData.Substring(0, 2)
                        Case "平成"
                            Add二重線(objSheet, "DT37", "DW37")
                            szData = szData.Replace("平成", "")
                        Case "令和"
                            Add二重線(objSheet, "DT36", "DW36")
                            szData = szData.Replace("令和", "")
                        Case Else
                    End Select
                    szData = Trim(szData)
                    objSheet.cells(iRow, "DX") = szData
                End If
            End If

            szData = getItemData(szDatFile, "minjiSaisei3")
            If isYukoDate(szData) = True Then


                szData = getWareki(szData, 1)
                If szData.Length > 2 Then
                    Select Case szData.Substring(0, 2)
                        Case "平成"
                            Add二重線(objSheet, "EV37", "EY37")
                            szData = szData.Replace("平成", "")
                        Case "令和"
                            Add二重線(objSheet, "EV36", "EY36")
                            szData = szData.Replace("令和", "")
                        Case Else
                    End Select
                    szData = Trim(szData)
                    objSheet.cells(iRow, "EZ") = szData
                End If
            End If


            If bgKani = True Then
                szItem = "P4_防災協定有無"
            Else
                szItem = "bosai"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 42 + iRowOffset
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            If bgKani = True Then
                szItem = "P4_営業停止"
            Else
                szItem = "eigyoTeisi"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 48 + iRowOffset
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            If bgKani = True Then
                szItem = "P4_指示処分"
            Else
                szItem = "sijiShobun"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 51 + iRowOffset
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            If bgKani = True Then
                szItem = "P4_監査受審状況"
            Else
                szItem = "kansa"
            End If
            szData = getItemData(szDatFile, szItem)
            iRow = 57 + iRowOffset
            ' This item goes through getKansaResult rather than getHokenResult, which every other
            ' yes/no item on the sheet uses.
            objSheet.Cells(iRow, "BR") = getKansaResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With


            '一級経理事務士
            If bgKani = True Then
                szItem = "P4_一級経理事務士"
            Else
                szItem = "konin"
            End If

            iRow = 60 + iRowOffset
            szData = getItemData(szDatFile, szItem)
            szData = szData.Replace(",", "")
            ' Padded to four characters before SetStrColNinzu spreads it over the count cells, for
            ' example "12" becomes "  12".
            szData = szData.PadLeft(4, " ")
            SetStrColNinzu(objSheet, szData, "BR", iRow)


            If bgKani = True Then
                szItem = "P4_二級経理事務士"
            Else
                szItem = "nikyu"
            End If
            iRow = 63 + iRowOffset
            szData = getItemData(szDatFile, szItem)
            szData = szData.Replace(",", "")
            szData = szData.PadLeft(4, " ")
            SetStrColNinzu(objSheet, szData, "BR", iRow)

            '----H28-3 研究開発関連を追加
            '研究開発費
            '研究開発比率
            '研究開発費2_前期
            iRow = 69 + iRowOffset
            If bgKani = True Then
                szItem = "P4_研究開発費"
            Else
                szItem = "kenkyuHekin"
            End If
            szData = getItemData(szDatFile, szItem)
            szData = szData.Replace(",", "")
            ' Padded to ten characters to match the ten digit positions that SetStrColKingaku
            ' fills, so a value like "1234567" is written as "   1234567".
            szData = szData.PadLeft(10, " ")
            SetStrColKingaku(objSheet, szData, "BR", iRow)

            If bgKani = True Then
                ' In the bgKani case, the same P4_研究開発費 key fills all three research cells (BR, DU
                ' and EX), while the other key set reads separate average, base and
                ' previous-period values.
                szItem = "P4_研究開発費"                'H29は合計を使う
            Else
                szItem = "kenkyuKijyun"
            End If
            szData = getItemData(szDatFile, szItem)
            szData = szData.Replace(",", "")
            szData = szData.PadLeft(10, " ")
            SetStrCol(objSheet, szData, "DU", iRow, 0, 10, 2)

            If bgKani = True Then
                szItem = "P4_研究開発費"
            Else
                szItem = "kenkyuPre"
            End If
            szData = getItemData(szDatFile, szItem)
            szData = szData.Replace(",", "")
            szData = szData.PadLeft(10, " ")
            SetStrCol(objSheet, szData, "EX", iRow, 0, 10, 2)


            '----------------------

            '建設機械　'R1追加
            iRow = 76 + iRowOffset
            If bgKani = True Then
                szItem = "P4_建設機械台数"
            Else
                szItem = "kikai"
            End If
            szData = getItemData(szDatFile, szItem)
            szData = szData.Replace(",", "")
            szData = szData.PadLeft(3, " ")
            SetStrCol(objSheet, szData, "BR", iRow, 0, 3, 4)

            'ISO9001   'H29に移行した。
            iRow = 82 + iRowOffset
            If bgKani = True Then
                szItem = "P4_ISO9001"
            Else
                szItem = "iso9001"
            End If

            szData = getItemData(szDatFile, szItem)
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            'ISO14001　H26-2に移行した
            iRow = 85 + iRowOffset

            If bgKani = True Then
                szItem = "P4_ISO14001"
            Else
                szItem = "iso14001"
            End If

            szData = getItemData(szDatFile, szItem)
            objSheet.Cells(iRow, "BR") = getHokenResult(szData)
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            iRow = 91 + iRowOffset
            Dim i技術者数A As Integer = 0
            Dim i技術者数B As Integer = 0
            Dim i技術者数C As Integer = 0
            If bgKani = True Then
                szItem = "P4_若年技術職員継続的育成"
            Else
                szItem = "jyakunenkeizoku"
            End If

            szData = getItemData(szDatFile, szItem)
            ' The underline is cleared and the font size is set after the value is written, so the
            ' template's formatting on these cells is overridden each time.
            objSheet.Cells(iRow, "BR") = getJyakunenResult(szData)
            ' This clears any underline the template cell carries.
            objSheet.Range("BR" & iRow).Font.Underline = xlUnderlineStyleNone
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            'H24-1　比較割合数値を追加
            If bgKani = True Then
                szItem = "P4_技術職員数A"
            Else
                szItem = "jyakunenA"
            End If
            szData = getItemData(szDatFile, szItem)
            ' Non-numeric or empty counts leave the variable at 0. The raw string is still written
            ' to the cell below.
            If IsNumeric(szData) = True Then
                i技術者数A = CInt(szData)
            End If
            ' The cell is set to text format ("@") before the value is assigned, so Excel keeps
            ' the string exactly as read instead of converting it to a number.
            objSheet.Range("CZ" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "CZ") = szData
            objSheet.Range("CZ" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani = True Then
                szItem = "P4_技術職員数B"
            Else
                szItem = "jyakunenB"
            End If
            szData = getItemData(szDatFile, szItem)
            If IsNumeric(szData) = True Then
                i技術者数B = CInt(szData)
            End If
            objSheet.Range("DZ" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "DZ") = szData
            objSheet.Range("DZ" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani = True Then
                szItem = "P4_JYAKUNENBA"
            Else
                szItem = "jyakunenBA"
            End If
            szData = getItemData(szDatFile, szItem)
            ' A ratio is computed only when the file gives none and A is above 0, which also
            ' prevents division by zero. For example, B=3 and A=7 gives 3/7*1000 = 428.57…,
            ' floored to 428, then /10 = 42.8, which is passed to dispNumKeta with 1.
            If szData.Length = 0 And i技術者数A > 0 Then
                szData = Math.Floor(i技術者数B / i技術者数A * 1000) / 10
                szData = dispNumKeta(szData, 1)
            End If
            objSheet.Range("EZ" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "EZ") = szData
            objSheet.Range("EZ" & iRow).Font.Underline = xlUnderlineStyleNone
            '新規若年　H25-2
            iRow = 95 + iRowOffset
            If bgKani = True Then
                szItem = "P4_新規若年技術職員育成"
            Else
                szItem = "jyakunensinki"
            End If
            szData = getItemData(szDatFile, szItem)
            objSheet.Cells(iRow, "BR") = getJyakunenResult(szData)
            objSheet.Range("BR" & iRow).Font.Underline = xlUnderlineStyleNone
            With objSheet.Cells(iRow, "BR").font
                .size = 11
            End With

            If bgKani = True Then
                szItem = "P4_技術職員数C"
            Else
                szItem = "jyakunenC"
            End If
            szData = getItemData(szDatFile, szItem)
            If IsNumeric(szData) = True Then
                i技術者数C = CInt(szData)
            End If
            objSheet.Range("DZ" & iRow).NumberFormatLocal = "@"
            objSheet.cells(iRow, "DZ") = szData
            objSheet.Range("DZ" & iRow).Font.Underline = xlUnderlineStyleNone

            If bgKani = True Then
                szItem = "P4_JYAKUNENCA"
            Else
                szItem = "jyakunenCA"
            End If


            szData = getItemData(szDatFile, szItem)
            ' Same fallback as the B/A ratio, with C as the numerator and A as the base. If A was
            ' missing or 0 and the file has no ratio, an empty string is written.
            If szData.Length = 0 And i技術者数A > 0 Then
                szData = Math.Floor(i技術者数C / i技術者数A * 1000) / 10
                szData = dispNumKeta(szData, 1)
            End If
            objSheet.Range("EZ" & iRow).NumberFormatLocal = "@"
            objSheet.Cells(iRow, "EZ") = szData
            objSheet.Range("EZ" & iRow).Font.Underline = xlUnderlineStyleNone

            ' The sheet is brought to the front and Excel is made visible only on request.
            ' Otherwise the workbook stays as the caller left it.
            If bVisible = True Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Writes a right-aligned amount one character per cell, starting at szCol and moving right
    ''' across the sheet's digit grid. An empty string returns at once and leaves the cells as they
    ''' are.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)

        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szCol2 As String = ""
        Dim iColOffset As Integer = 0


        If szStr.Length = 0 Then Exit Sub

        With sheet
            iColOffset = 0
            ' Handles ten positions, matching the ten-character padding done by the caller.
            ' Characters past the tenth are not written, and padding spaces are written into their
            ' cells like digits.
            For i = 0 To 9
                If szStr.Length >= i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                szCol2 = GetSzCol(szCol, iColOffset)

                .cells(iRow, szCol2).Value = szChar
                .cells(iRow, szCol2).Font.Underline = xlUnderlineStyleNone
                .Cells(iRow, szCol2).font.size = 11

                ' The step after positions 0, 3 and 6 is 5 columns and all others are 4, giving
                ' offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39. The wider steps fall where
                ' thousands separators go in a ten-digit number.
                Select Case i
                    Case 0, 3, 6
                        iColOffset = iColOffset + 5
                    Case Else
                        iColOffset = iColOffset + 4
                End Select

            Next
        End With

    End Sub

    ''' <summary>
    ''' Draws two short horizontal lines across a cell range: from the left edge of szRange1 to the
    ''' right edge of szRange2, 2 points above and 2 points below the middle of szRange1's height.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String)
        Dim iStartX As Integer = 0
        Dim iStartY As Integer = 0
        Dim iEndX As Integer = 0
        Dim iEndY As Integer = 0
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0

        With sheet

            iStartX = .Range(szRange1).Left()
            iStartY = .Range(szRange1).Top()

            ' iEndX holds the width of the span, not a coordinate. For example, szRange1 at Left
            ' 100 and szRange2 at Left 130 with Width 10 gives 140 - 100 = 40.
            iEndX = .Range(szRange2).Left() + .Range(szRange2).Width() - iStartX
            iEndY = .Range(szRange1).Height()

        End With

        x1 = iStartX
        x2 = iStartX + iEndX
        ' With Top 50 and Height 14 the lines sit at 50 + 7 - 2 = 55 and 50 + 7 + 2 = 59. The
        ' half-height is a Double, and assigning it to an Integer rounds it.
        y1 = iStartY + iEndY / 2 - 2
        y2 = iStartY + iEndY / 2 + 2

        ' Each call passes the same y for both ends, so both lines are horizontal.
        drawLineExe(sheet, x1, y1, x2, y1)
        drawLineExe(sheet, x1, y2, x2, y2)

    End Sub

    ''' <summary>
    ''' Adds a black line shape only when bgPrintImage is True. Otherwise the call does nothing and
    ''' the shape counter is not advanced.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        If bgPrintImage = True Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Shapes are named "KCSHAPE" plus the next counter value, for example "KCSHAPE1"
                ' when igKousinShpNum is 0. The counter is then advanced, so shapes drawn later in
                ' the same run get distinct names.
                .Name = "KCSHAPE" + Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub


End Module
