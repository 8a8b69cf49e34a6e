''' <summary>
''' Fills an Excel sheet template named Sheet1 from items in the temp file tempSjis.txt, with
''' fifteen records on each sheet. The public entry point first counts the records keyed k0c1, k1c1,
''' … and has 必要なシート数をコピー make enough copies of the template. It then visits the sheets in order by
''' the names getSheetName builds and writes each record's fields into rows 13 to 41. The helpers
''' split strings into one-character cells (SetStrCol and its callers). They also draw transparent
''' ovals when bgPrintImage is set, naming each one from the shared counter igKousinShpNum.
''' </summary>
Module ModKikaiKagoshima
    ' Excelシート名
    Const szgSheetNameOrg As String = "Sheet1"

    ''' <summary>
    ''' objExcel must expose sheets(name) and visible. Cells are written only for items that exist,
    ''' so a cell whose item is missing keeps the template's content.
    ''' </summary>
    Public Sub FenvovexKikaiExOut鹿児島(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' エクセルファイルを読み込む
        Dim szFnameSjis As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFnameSjis)
        szFnameSjis &= "tempSjis.txt"
        ' A missing temp file is reported before Excel is touched, and nothing is written.
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing


        Dim szStrData As String = ""
        Dim szStrData2 As String = ""

        Dim iRowNum As Integer = 0
        Dim iKijunRowNum As Integer = 0
        Dim iIndexSheet As Integer = 0
        Dim iIndexInSheet As Integer = 0
        Dim iNumSheet As Integer = 0

        Dim szSheetName As String = ""

        Try
            sheet = objExcel.sheets(szgSheetNameOrg)

            ' Runs on the template before any copy is made, so every copy is made from the sheet
            ' as this call leaves it.
            ModExcel.DeleteAddShape(sheet)

            '==============================================================================
            'エンドユーザーが決めたルール
            '必要なシート数をコピー
            必要なシート数をコピー(szFnameSjis, objExcel, sheet, iNumSheet)

            '==============================================================================
            szSheetName = szgSheetNameOrg
            ' Sheet index 0 is filled before the count is checked, so the original sheet is
            ' processed once even when no k0c1 record exists (iNumSheet = 0).
            iIndexSheet = 0
            Do While True
                sheet = objExcel.sheets(szSheetName)

                '--------------------------------------------------------------------------
                ' 必須項目 決算日
                Dim objJP As New System.Globalization.CultureInfo("ja-JP", True)
                ' With JapaneseCalendar set, "yy" in the format strings below yields the two-digit
                ' era year, not the Gregorian year.
                objJP.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                ' The settlement date is written to Z5 on every sheet, not just the first.
                szStrData = ModExcel.getItemData(szFnameSjis, "Kimatubi")
                If szStrData.Length > 0 Then
                    ' CDate throws on non-empty text that is not a date. There is no IsDate check
                    ' here, unlike for c17/c18, so the error goes to the outer Catch and its
                    ' generic message.
                    Dim dd As Date = CDate(szStrData)
                    sheet.Cells(5, "Z") = dd.ToString("yy年MM月dd日", objJP)
                End If

                '--------------------------------------------------------------------------
                iRowNum = 13
                For iIndexInSheet = 0 To 14
                    ' The global record number is used in the keys. For example, sheet 1, slot 3
                    ' gives record 18, so keys k18c1… go to row 13 + 2×3 = 19.
                    iKijunRowNum = iIndexSheet * 15 + iIndexInSheet

                    ' 番号
                    szStrData = "k" & iKijunRowNum & "c1"
                    szStrData = ModExcel.getItemData(szFnameSjis, szStrData)
                    If szStrData.Length > 0 Then
                        sheet.Cells(iRowNum, "M") = szStrData
                    End If

                    ' 資産の種類
                    szStrData = "k" & iKijunRowNum & "c6"
                    szStrData = ModExcel.getItemData(szFnameSjis, szStrData)
                    If szStrData.Length > 0 Then
                        sheet.Cells(iRowNum, "AO") = szStrData
                    End If

                    szStrData = "k" & iKijunRowNum & "c7"
                    szStrData = ModExcel.getItemData(szFnameSjis, szStrData)
                    If szStrData.Length > 0 Then
                        sheet.Cells(iRowNum, "BN") = szStrData
                    End If

                    szStrData = "k" & iKijunRowNum & "c8"
                    szStrData = ModExcel.getItemData(szFnameSjis, szStrData)
                    If szStrData.Length > 0 Then
                        sheet.Cells(iRowNum, "CS") = szStrData
                    End If

                    szStrData = "k" & iKijunRowNum & "c15"
                    szStrData = ModExcel.getItemData(szFnameSjis, szStrData)
                    If szStrData.Length > 0 Then
                        sheet.Cells(iRowNum, "DR") = szStrData
                    End If

                    ' Branches on the c15 text just read, which is empty when missing and then
                    ' matches neither case. 所有 writes c17 to EA; リース writes c17 to EA and c18 to
                    ' FA.
                    Select Case szStrData
                        Case "所有"
                            szStrData = "k" & iKijunRowNum & "c17"
                            szStrData = ModExcel.getItemData(szFnameSjis, szStrData)
                            If IsDate(szStrData) Then
                                Dim dd As Date = CDate(szStrData)
                                sheet.Cells(iRowNum, "EA") = dd.ToString("yy年MM月dd日", objJP)
                            End If

                        Case "リース"
                            szStrData = "k" & iKijunRowNum & "c17"
                            szStrData = ModExcel.getItemData(szFnameSjis, szStrData)
                            If IsDate(szStrData) Then
                                Dim dd As Date = CDate(szStrData)
                                sheet.Cells(iRowNum, "EA") = dd.ToString("yy年MM月dd日", objJP)
                            End If

                            szStrData2 = "k" & iKijunRowNum & "c18"
                            szStrData2 = ModExcel.getItemData(szFnameSjis, szStrData2)
                            If IsDate(szStrData2) Then
                                Dim dd As Date = CDate(szStrData2)
                                sheet.Cells(iRowNum, "FA") = dd.ToString("yy年MM月dd日", objJP)
                            End If

                    End Select

                    ' 期間利用の有無
                    szStrData = "k" & iKijunRowNum & "c20"
                    szStrData = ModExcel.getItemData(szFnameSjis, szStrData)
                    If szStrData.Length > 0 Then
                        sheet.Cells(iRowNum, "FV") = szStrData
                    End If


                    ' Records occupy every second row, 13, 15, … 41.
                    iRowNum = iRowNum + 2
                Next iIndexInSheet

                iIndexSheet = iIndexSheet + 1
                If iIndexSheet >= iNumSheet Then
                    Exit Do
                End If
                ' The next sheet is looked up by the name the copy step expects Excel to give it.
                ' For example, index 2 gives "Sheet1 (3)".
                szSheetName = getSheetName(iIndexSheet)
            Loop

            If bVisible Then
                ' sheet still refers to the last processed sheet, so that sheet becomes active.
                sheet.activate()
                objExcel.visible = True
            End If


        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。", _
                MsgBoxStyle.OkOnly)
        End Try


    End Sub

    'Excelに○を描画する
    'iIndex	設定場所
    Private Sub drawCricleKikai(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        ' スタート位置を計算
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        x1 = CInt(sheet.Range(szRange).Left)
        y1 = CInt(sheet.Range(szRange).Top)

        ' iIndex 0–5 picks a spot in a grid 3 wide and 2 high, with steps of 70 across and 11 down
        ' from the top-left of szRange. For example, 5 gives x+140 and y+11, plus 5 more at the
        ' draw call. Other values use the range corner.
        Select Case iIndex
            Case 0
                x1 = x1

            Case 1
                x1 = x1 + 70
            Case 2
                x1 = x1 + 70 * 2

            Case 3
                y1 = y1 + 11
                x1 = x1
            Case 4
                y1 = y1 + 11
                x1 = x1 + 70
            Case 5
                y1 = y1 + 11
                x1 = x1 + 70 * 2
        End Select

        drawCircleExe(sheet, x1, y1 + 5, 75, 20)
    End Sub

    Private Sub drawCricleKosinUmu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        ' スタート位置を計算
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        x1 = CInt(sheet.Range(szRange).Left)
        y1 = CInt(sheet.Range(szRange).Top)

        ' 0 gives x+27 and 1 gives x+44, one oval width further. Any other value uses the range's
        ' left edge.
        Select Case iIndex
            Case 0
                x1 = x1 + 27
            Case 1
                x1 = x1 + 27 + 17

        End Select

        drawCircleExe(sheet, x1, y1 + 10, 17, 17)
    End Sub

    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        ' スタート位置を計算
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        x1 = CInt(sheet.Range(szRange).Left)
        y1 = CInt(sheet.Range(szRange).Top)

        ' 0 gives x+17 and 1 gives x+49, one oval width of 32 further.
        Select Case iIndex
            Case 0
                x1 = x1 + 17
            Case 1
                x1 = x1 + 32 + 17
        End Select

        drawCircleExe(sheet, x1, y1 + 12, 32, 15)
    End Sub

    'Excel図形を描画する
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        ' When bgPrintImage is False nothing is drawn and the name counter does not advance.
        If (bgPrintImage = False) Then
            Exit Sub
        End If

        Dim newshp As Object = Nothing
        '楕円を描く
        newshp = sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
        With newshp
            '枠の色を変える
            .Line.ForeColor.RGB = RGB(0, 0, 0)

            '塗りつぶしを透過にする
            .Fill.Transparency = 1

            '楕円の名前を決定する
            .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))

            .Line.Visible = True
            '===============================================
            igKousinShpNum = igKousinShpNum + 1
        End With

    End Sub

    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, _
                              ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szColTaget As String = ""
        Dim iIndexCol As Integer = 0

        ' Empty input returns without clearing anything. Otherwise all ten cells are written.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iIndexCol = 0
            ' Ten cells, each 4 columns further via GetSzCol(szCol, offset). Characters past ten
            ' are dropped and missing ones are blanked. For example, "123" fills three cells and
            ' clears seven.
            For i = 0 To 9
                If szStr.Length > i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If

                szColTaget = GetSzCol(szCol, iIndexCol)
                .cells(iRow, szColTaget).value = szChar

                iIndexCol = iIndexCol + 4
            Next i
        End With
    End Sub


    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, _
                                 ByVal szColYear As String, ByVal szColMonth As String)
        Dim iIndexCol As Integer = 0

        Dim szBufYear As String = ""
        Dim szBufMonth As String = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        ' InStr is 1-based, so Substring(0, pos-1) is the text before 年 and Substring(pos) is what
        ' follows it. For example, "平成 5年12月" gives year "05" and month "12". Without 年 the year
        ' stays empty and the month search uses the whole string.
        iIndexCol = InStr(szStr, "年")
        If iIndexCol > 0 Then
            szBufYear = szStr.Substring(0, iIndexCol - 1)
            szBufYear = Trim(szBufYear)
            szBufYear = szBufYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iIndexCol)
        End If

        iIndexCol = InStr(szStr, "月")
        If iIndexCol > 0 Then
            szBufMonth = szStr.Substring(0, iIndexCol - 1)
            szBufMonth = szBufMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iIndexCol)
        End If

        ' Each two-digit part goes into two cells, 4 columns apart. Passing 0 as iRow2 skips
        ' SetStrCol's second-row pass.
        SetStrCol(sheet, szBufYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szBufMonth, szColMonth, iRow, 0, 2, 4)

    End Sub

    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, _
                              ByVal szCol As String, ByVal iRow As Long)
        Dim iIndexCol As Integer = 0

        Dim szBufYear As String = ""
        Dim szBufMonth As String = ""
        Dim szBufDay As String = ""

        ' A value that ModExcel.isYukoDate rejects leaves the cells unchanged.
        If ModExcel.isYukoDate(szStr) = False Then
            Exit Sub
        End If

        '=========================================
        If IsDate(szStr) = True Then
            szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
        End If
        '=========================================
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        ' Same split as SetStrColYearMonth with a day part added. For example, "令和3年4月1日" gives
        ' "03", "04" and "01".
        iIndexCol = InStr(szStr, "年")
        If iIndexCol > 0 Then
            szBufYear = szStr.Substring(0, iIndexCol - 1)
            szBufYear = Trim(szBufYear)
            szBufYear = szBufYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iIndexCol)
        End If

        iIndexCol = InStr(szStr, "月")
        If iIndexCol > 0 Then
            szBufMonth = szStr.Substring(0, iIndexCol - 1)
            szBufMonth = szBufMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iIndexCol)
        End If

        iIndexCol = InStr(szStr, "日")
        If iIndexCol > 0 Then
            szBufDay = szStr.Substring(0, iIndexCol - 1)
            szBufDay = szBufDay.PadLeft(2, "0"c)
            szStr = szStr.Substring(iIndexCol)
        End If

        ' The target columns are fixed here, whereas SetStrColYearMonth takes them from its
        ' caller.
        SetStrCol(sheet, szBufYear, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szBufMonth, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szBufDay, "FN", iRow, 0, 2, 4)

    End Sub


    ''' <summary>
    ''' Places szStr one character per cell. The first iColNum characters go on row iRow1 and the
    ''' next iColNum on row iRow2, at the same columns. For example, "0512" with iColNum 2 puts
    ''' "0","5" on iRow1 and "1","2" on iRow2. Positions with no character are blanked.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, _
                          ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, _
                          ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long = 0
        Dim szChar As String = ""
        Dim szColTaget As String = ""

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szChar = Mid(szStr, CInt(i), 1)
                Else
                    szChar = ""
                End If
                ' ◆最後の列
                szColTaget = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow1))
                .Range(szColTaget).Value = szChar
            Next i

            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szChar = Mid(szStr, CInt(i + iColNum), 1)
                    Else
                        szChar = ""
                    End If
                    ' ◆最後の列
                    szColTaget = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow2))
                    .Range(szColTaget).Value = szChar
                Next i
            End If
        End With
    End Sub

    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim iIndex As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim szData As String = ""
        Dim szSheetNamePrev As String = ""

        ' =========================================================================
        ' データがいくつあるか数え上げる
        i = 0
        ' Counting stops at the first missing k{i}c1 key, so records after a gap are not counted.
        Do While True
            szData = "k" & i & "c1"
            If ModExcel.existItemData(szFnameSjis, szData) = False Then
                Exit Do
            End If
            i = i + 1
        Loop

        ' Rounds up to whole sheets of 15. CInt rounds to the nearest value, so the check below
        ' adds a sheet only when it rounded down. For example, 20 gives 1.33, then 1, then 2
        ' sheets; 23 gives 1.53, then 2, and stays 2; 0 gives 0.
        iSheetNum = CInt(i / 15)
        If iSheetNum * 15 < i Then
            ' 端数がある場合
            iSheetNum = iSheetNum + 1
        End If

        ' =========================================================================
        For iIndex = 2 To iSheetNum
            ' The copy goes right after the current sheet. sheet then moves to the new copy, so
            ' the next copy follows it and the sheets stay in order.
            sheet.Copy(after:=sheet)
            szSheetNamePrev = getSheetName(iIndex - 1)
            ' Pauses 100 ms before the new copy is fetched by name.
            Threading.Thread.Sleep(100)
            szSheetNamePrev = getSheetName(iIndex - 1)
            sheet = objExcel.sheets(szSheetNamePrev)
        Next iIndex

        ' Returned through ByRef for the caller's loop bound.
        iNumSheet = iSheetNum
    End Sub

    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim sz As String
        ' Index 0 is the template. The others follow Excel's copy naming "Sheet1 (n+1)", for
        ' example 1 gives "Sheet1 (2)".
        If iSheetNo = 0 Then
            sz = szgSheetNameOrg
        Else
            sz = "Sheet1" & " (" & Trim(CStr(iSheetNo + 1)) & ")"
        End If
        Return sz
    End Function

End Module
