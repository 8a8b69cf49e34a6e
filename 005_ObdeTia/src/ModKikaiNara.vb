''' <summary>
''' Fills copies of the construction-machinery form sheet in an already open Excel workbook with
''' values read by key from a temporary text file. FenvovexKikaiExOut奈良 first counts the machine
''' entries and copies the template sheet until there is one sheet for every 15 entries. It then
''' walks the sheets in order, writing the header fields and 15 machine rows on each one. Choices
''' are marked by drawing ovals over the printed options, and every oval helper ends in
''' drawCircleExe, which numbers shapes with a counter held outside this module. The remaining
''' helpers split strings one character per cell across columns spaced a fixed step apart.
''' </summary>
Module ModKikaiNara

    ''' <summary>
    ''' Name of the template sheet; getSheetName builds every copy's name from it, so the two must
    ''' stay in step.
    ''' </summary>
    Private Const szgSheetNameOrg = "建設機械様式１"

    Public Sub FenvovexKikaiExOut奈良(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' Every getItemData and existItemData lookup in this module reads this one file by key.
        Dim szFnameSjis As String = GetTmpFolder
        AppendBackslash(szFnameSjis)
        szFnameSjis &= "tempSjis.txt"
        ' A missing file ends the export with a message before the workbook is touched.
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szItemData As String = ""
        Dim szItemData2 As String = ""
        Dim iRow As Integer = 0
        Dim i As Integer = 0
        Dim iTmpK As Integer = 0
        Dim iNumSheet As Integer = 0
        Dim szSheetName As String = ""
        Dim szRange As String = ""
        Try
            ' If the template sheet is absent, this throws and the Catch below reports it.
            sheet = objExcel.sheets(szgSheetNameOrg)
            ' This runs on the template before any copy is made, so every copy starts from its
            ' result.
            DeleteAddShape(sheet)
            必要なシート数をコピー(szFnameSjis, objExcel, sheet, iNumSheet)

            szSheetName = szgSheetNameOrg
            i = 0
            ' Each pass fills one sheet, with i as the sheet index and getSheetName(i) giving the
            ' next sheet's name. The exit test comes after the fill, so the template is filled
            ' even when no entries were counted and iNumSheet is 0.
            Do While True
                sheet = objExcel.sheets(szSheetName)
                With sheet
                    ' With JapaneseCalendar, the "yy" format below gives the two-digit era year,
                    ' not the Gregorian year.
                    Dim cjp As New System.Globalization.CultureInfo("ja-JP", True)
                    cjp.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                    Dim dtTmp As Date

                    .Range("C7:Y21").ShrinkToFit = True

                    '申請年月日
                    szItemData = getItemData(szFnameSjis, "Kimatubi")
                    If szItemData.Length > 0 Then
                        .Cells(1, "X") = szItemData
                    End If
                    '許可番号
                    szItemData = getItemData(szFnameSjis, "KyokaNo")
                    If szItemData.Length > 0 Then
                        .Cells(2, "X") = szItemData
                    End If
                    '法人名
                    szItemData = getItemData(szFnameSjis, "corp")
                    If szItemData.Length > 0 Then
                        .Cells(3, "X") = szItemData
                    End If

                    ' Each sheet holds rows 7 to 21, which is the range ShrinkToFit covers above.
                    iRow = 7
                    '15項目書く
                    For iTmp As Integer = 0 To 14
                        ' Maps the row to a global entry number: on the second sheet (i = 1), the
                        ' third row (iTmp = 2, row 9) reads keys k17c1, k17c6 and so on.
                        iTmpK = (i * 15) + iTmp
                        '機械の種類
                        szItemData = "k" & iTmpK & "c1"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        szRange = "B" & iRow
                        ' The six machine types are printed as two rows of three options in column
                        ' B. A value matching none of them draws nothing.
                        Select Case szItemData
                            Case "ショベル系掘削機"
                                drawCricleKikai(sheet, szRange, 0)
                            Case "トラクターショベル"
                                drawCricleKikai(sheet, szRange, 1)
                            Case "ブルドーザー"
                                drawCricleKikai(sheet, szRange, 2)
                            Case "モーターグレーダー"
                                drawCricleKikai(sheet, szRange, 3)
                            Case "移動式クレーン"
                                drawCricleKikai(sheet, szRange, 4)
                            Case "大型ダンプ車"
                                drawCricleKikai(sheet, szRange, 5)
                        End Select

                        '車名
                        szItemData = "k" & iTmpK & "c6"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        If szItemData.Length > 0 Then
                            .Cells(iRow, "C") = szItemData
                        End If

                        '型式
                        szItemData = "k" & iTmpK & "c7"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        If szItemData.Length > 0 Then
                            .Cells(iRow, "D") = szItemData
                        End If

                        '最大吊り上げ能力
                        szItemData = "k" & iTmpK & "c8"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        If szItemData.Length > 0 Then
                            .Cells(iRow, "E") = szItemData
                        End If

                        '許容最大荷重
                        szItemData = "k" & iTmpK & "c9"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        If szItemData.Length > 0 Then
                            .Cells(iRow, "F") = szItemData
                        End If

                        '所有権/リース権 
                        szItemData = "k" & iTmpK & "c15"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        ' Only the exact text 所有 or リース draws an oval. Any other value leaves the
                        ' ownership cell unmarked.
                        Select Case szItemData
                            Case "所有"
                                drawCricleShoyu(sheet, "G" & iRow, 0)
                            Case "リース"
                                drawCricleShoyu(sheet, "G" & iRow, 1)
                        End Select

                        '取得年月
                        szItemData = "k" & iTmpK & "c17"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        ' A value that IsDate rejects leaves I, K and M untouched. For a date in
                        ' era year 5, March 7, the cells get "05", "03" and "07".
                        If IsDate(szItemData) Then
                            dtTmp = CDate(szItemData)
                            .Cells(iRow, "I") = dtTmp.ToString("yy", cjp)
                            .Cells(iRow, "K") = dtTmp.ToString("MM", cjp)
                            .Cells(iRow, "M") = dtTmp.ToString("dd", cjp)
                        End If

                        '更新期間始
                        szItemData2 = "k" & iTmpK & "c18"
                        szItemData2 = getItemData(szFnameSjis, szItemData2)
                        If IsDate(szItemData2) Then
                            dtTmp = CDate(szItemData2)
                            .Cells(iRow, "Q") = dtTmp.ToString("yy", cjp)
                            .Cells(iRow, "S") = dtTmp.ToString("MM", cjp)
                            .Cells(iRow, "U") = dtTmp.ToString("dd", cjp)
                        End If

                        '更新費用 
                        szItemData = "k" & iTmpK & "c19"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        ' Only 有 or 無 marks the renewal-cost option; anything else draws nothing.
                        Select Case szItemData
                            Case "有"
                                drawCricleKosinUmu(sheet, "W" & iRow, 0)
                            Case "無"
                                drawCricleKosinUmu(sheet, "W" & iRow, 1)
                        End Select

                        '更新期間末
                        szItemData = "k" & iTmpK & "c20"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        If szItemData.Length > 0 Then
                            .Cells(iRow, "X") = szItemData
                        End If

                        '控除額/償却額
                        szItemData = "k" & iTmpK & "c21"
                        szItemData = getItemData(szFnameSjis, szItemData)
                        If szItemData.Length > 0 Then
                            .Cells(iRow, "Y") = szItemData
                        End If

                        iRow += 1
                    Next

                End With

                i += 1
                ' iNumSheet comes from the copy step and equals the number of sheets that exist
                ' for the data.
                If i >= iNumSheet Then Exit Do

                szSheetName = getSheetName(i)
            Loop

            ' By this point sheet refers to the last sheet filled, so that sheet is the one
            ' activated.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' Every failure lands here with the same message, including a missing template or a
            ' COM error. Cells already written before the failure stay in the workbook.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    '********************************************************************************
    'Procedure:drawCricle
    'Purpose:円を描画
    '********************************************************************************
    Private Sub drawCricleKikai(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        ' Finds the oval position for one of six machine-type options laid out as two rows of
        ' three, relative to the cell's top-left corner in points.
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0

        With sheet
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top
        End With

        ' Columns are 70 points apart and the second row is 11 points lower. Index 4 (移動式クレーン)
        ' gives left + 70 and top + 11, and the call below then adds 5 more.
        Select Case iIndex
            Case 0
                x1 = x1
            Case 1
                x1 = x1 + 70
            Case 2
                x1 = x1 + 70 + 70
            Case 3
                y1 = y1 + 11
                x1 = x1
            Case 4
                y1 = y1 + 11
                x1 = x1 + 70
            Case 5
                y1 = y1 + 11
                x1 = x1 + 70 + 70
        End Select
        ' Every machine-type oval is 75 by 20 points, placed 5 points below the computed top.
        drawCircleExe(sheet, x1, y1 + 5, 75, 20)

    End Sub

    '********************************************************************************
    'Procedure:drawCricle
    'Purpose:円を描画
    '********************************************************************************
    Private Sub drawCricleKosinUmu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0

        With sheet
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top
        End With

        ' The two renewal options sit 17 points apart, starting 27 points in: index 0 gives left +
        ' 27 and index 1 gives left + 44, each as a 17 by 17 oval.
        Select Case iIndex
            Case 0
                x1 = x1 + 27
            Case 1
                x1 = x1 + 27 + 17
        End Select

        drawCircleExe(sheet, x1, y1 + 10, 17, 17)
    End Sub


    '********************************************************************************
    'Procedure:drawCricle
    'Purpose:円を描画
    '********************************************************************************
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0

        With sheet
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top
        End With

        ' Index 0 gives left + 17 and index 1 gives left + 49, which is one 32-point oval width
        ' further along.
        Select Case iIndex
            Case 0
                x1 = x1 + 17
            Case 1
                x1 = x1 + 32 + 17
        End Select

        drawCircleExe(sheet, x1, y1 + 12, 32, 15)
    End Sub

    '********************************************************************************
    'Procedure:drawcircle
    'Purpose:円を描画
    '********************************************************************************
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, _
                          ByVal iWidth As Integer, ByVal iHeight As Integer)
        ' When bgPrintImage is off, nothing is drawn and the shape counter does not move.
        If bgPrintImage Then
            ' Full fill transparency keeps the printed choice visible under it.
            With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                .Fill.Transparency = 1
                ' Str puts a leading space before a positive number, and Trim removes it. Since
                ' the counter rises after each shape, successive ovals are named KCSHAPE1,
                ' KCSHAPE2 and so on across all sheets and calls.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum += 1
        End If
    End Sub

    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim wCol As String = ""
        Dim iTurn As Integer = 0

        If szStr.Length = 0 Then Exit Sub

        With sheet
            iTurn = 0
            ' Always writes ten cells, four columns apart from szCol. For "12345", offsets 0 to 16
            ' get the digits and offsets 20 to 36 are cleared to blank.
            For i = 0 To 9
                If szStr.Length > i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                wCol = GetSzCol(szCol, iTurn)

                .cells(iRow, wCol).Value = szChar
                iTurn += 4
            Next
        End With
    End Sub

    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim iPos As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""

        ' Example: "平成5年3月" becomes "5年3月". InStr is 1-based, so iPos - 1 counts the characters
        ' before 年, giving year "05". Substring(iPos) then skips past the marker, leaving "3月",
        ' which gives month "03".
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        iPos = InStr(szStr, "年") ' "年"の位置
        If iPos > 0 Then
            szYear = szStr.Substring(0, iPos - 1) ' 年より前
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPos)
        End If

        iPos = InStr(szStr, "月") ' "月"の位置
        If iPos > 0 Then
            szMonth = szStr.Substring(0, iPos - 1) ' 月より前
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPos)
        End If

        SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)
    End Sub

    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim iPos As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        ' Input that isYukoDate rejects leaves the date cells unchanged.
        If isYukoDate(szStr) = False Then Exit Sub

        ' A value that parses as a date is first rewritten by getWarekiNoSpace, and the era names
        ' are then stripped, so only the number-and-marker form is parsed below.
        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        ' Same splitting as SetStrColYearMonth, extended to 日: "5年12月1日" yields "05", "12" and
        ' "01". A missing marker leaves that part blank, which clears its cells.
        iPos = InStr(szStr, "年") ' "年"の位置
        If iPos > 0 Then
            szYear = szStr.Substring(0, iPos - 1) ' 年より前
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPos)
        End If

        iPos = InStr(szStr, "月") ' "月"の位置
        If iPos > 0 Then
            szMonth = szStr.Substring(0, iPos - 1) ' 月より前
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPos)
        End If

        iPos = InStr(szStr, "日") ' "日"の位置
        If iPos > 0 Then
            szDay = szStr.Substring(0, iPos - 1) ' 日より前
            szDay = szDay.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPos)
        End If

        ' The columns are fixed here, and only iRow varies between calls.
        SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
    End Sub


    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, _
                               ByVal iRow1 As Long, ByVal iRow2 As Long, _
                               ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long = 0
        Dim szChar As String = ""
        Dim szRange As String = ""

        With sheet
            ' Writes the first iColNum characters into columns stepping iColStep from szCol on row
            ' iRow1, blanking positions past the string's end. For "0512" with iColNum 2, step 4
            ' and iRow2 8, row iRow1 gets "0" and "5", and row 8 gets "1" and "2" in the same
            ' columns.
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szChar = Mid(szStr, i, 1)
                Else
                    szChar = ""
                End If
                szRange = GetSzCol$(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szRange).Value = szChar
            Next

            ' An iRow2 of 0 means single-row use, and the characters after the first iColNum are
            ' then ignored.
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szChar = Mid(szStr, i + iColNum, 1)
                    Else
                        szChar = ""
                    End If
                    szRange = GetSzCol$(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szRange).Value = szChar
                Next
            End If
        End With
    End Sub

    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim iTmpK As Integer = 0
        Dim iMaxNum As Integer = 0
        Dim szItemData As String = ""
        Dim szSheetName As String = ""

        '申請回数を数える 
        i = 0
        ' Counts entries by probing k0c1, k1c1 and so on. Counting stops at the first missing key,
        ' so entries after a gap are not counted.
        Do While True
            szItemData = "k" & i & "c1"
            If existItemData(szFnameSjis, szItemData) = False Then
                Exit Do
            End If
            i += 1
        Loop

        ' CInt rounds to nearest, so the test below turns this into a ceiling. For 16 entries,
        ' 16/15 rounds to 1 and is raised to 2; for 23 it rounds to 2 and stays; for 0 it is 0.
        iMaxNum = CInt(i / 15)
        If (iMaxNum * 15) < i Then
            iMaxNum += 1
        End If

        ' Each copy is placed after the current sheet and then looked up by the name getSheetName
        ' gives. The following copy is made from that one, so the copies are made in index order.
        ' With 0 or 1 sheets needed, no copy is made.
        For iTmpK = 2 To iMaxNum
            '2つめのシートをコピー
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(iTmpK - 1)
            ' The code waits 100 ms before the by-name lookup of the new copy.
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(iTmpK - 1)
            sheet = objExcel.sheets(szSheetName)
        Next
        iNumSheet = iMaxNum
    End Sub

    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szOut As String = ""

        ' Index 0 is the template itself. Index n maps to the template name with " (n+1)", so
        ' index 1 is "建設機械様式１ (2)".
        If iSheetNo = 0 Then
            szOut = szgSheetNameOrg
        Else
            szOut = "建設機械様式１ (" & Trim(iSheetNo + 1) & ")"
        End If

        Return szOut
    End Function

End Module
