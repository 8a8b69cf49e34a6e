''' <summary>
''' Fills an Excel workbook's construction-machine list from key/value data stored in a temporary
''' text file. The list holds 15 items per sheet. The public entry point first checks that the file
''' exists. It then counts the items and copies the template sheet as often as needed through the
''' sheet-copy helper, and only then writes the data into each sheet in turn. Sheet names for copies
''' come from getSheetName, which must match the names the copy step looks up. The remaining private
''' helpers split strings or dates into one character per cell, or add numbered oval shapes.
''' </summary>
Module ModKikaiHokkaido
    Private Const szgSheetNameOrg As String = "建設機械一覧"

    '******************************************************************************
    '機能：実行
    '******************************************************************************
    '	入力   :   objExcel  Excel形式
    '          :   bVisible  表示／非表示
    '	出力   :   なし
    '	備考   :   なし
    '**********************************************{****************************
    Public Sub FenvovexKikaiExOut北海道(ByRef objExcel As Object, ByVal bVisible As Boolean)
        '値を取得
        Dim szFnameSjis As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFnameSjis)
        ' The data file is always the fixed name tempSjis.txt inside the temp folder, with a
        ' backslash ensured between folder and file name.
        szFnameSjis &= "tempSjis.txt"

        ' With no data file, the user is told and the workbook is left untouched.
        If IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim CopySheet As Object = Nothing
        Dim sheet As Object
        Dim szOut As String = ""
        Dim szItemDate As String = ""
        Dim iRow As Integer = 0
        Dim iSheet As Integer = 0
        Dim iItemNum As Integer = 0
        Dim iNumSheet As Integer = 0
        Dim sheetName As String = ""
        Dim cultureJp = New System.Globalization.CultureInfo("ja-JP", False)
        cultureJp.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar

        Try
            ' The template is fetched by its constant name before any copying, so the copy step
            ' duplicates the template after DeleteAddShape has run on it and before any cell is
            ' filled.
            CopySheet = objExcel.sheets(szgSheetNameOrg)
            DeleteAddShape(CopySheet)

            '必要なシート数をカウント
            必要なシート数をコピー(szFnameSjis, objExcel, CopySheet, iNumSheet)

            sheetName = szgSheetNameOrg
            iSheet = 0
            ' Each pass fills one sheet. The first pass uses the template and later passes use the
            ' copies named by getSheetName(iSheet).
            Do While (True)
                CopySheet = objExcel.sheets(sheetName)
                sheet = CopySheet

                ' Only columns B to G of the 15 data rows shrink to fit; H, J and K keep their
                ' template formatting.
                sheet.Range("B4:G18").ShrinkToFit = True

                ' Data rows run from row 4 to row 18, one per item.
                iRow = 4
                For iLine As Integer = 0 To 14
                    ' Items are numbered across sheets, so for example iSheet 1 and iLine 0 give
                    ' item 15 on row 4 of the second sheet.
                    iItemNum = (iSheet * 15) + iLine

                    ' Each field is read by a key of the form k<item>c<field>, for example k15c6
                    ' for item 15's column C value. An empty result leaves the template cell as it
                    ' was.
                    szOut = "k" & iItemNum & "c1"
                    szOut = getItemData(szFnameSjis, szOut)
                    If szOut.Length > 0 Then
                        sheet.Cells(iRow, "B") = szOut
                    End If

                    szOut = "k" & iItemNum & "c6"
                    szOut = getItemData(szFnameSjis, szOut)
                    If szOut.Length > 0 Then
                        sheet.Cells(iRow, "C") = szOut
                    End If

                    szOut = "k" & iItemNum & "c7"
                    szOut = getItemData(szFnameSjis, szOut)
                    If szOut.Length > 0 Then
                        sheet.Cells(iRow, "D") = szOut
                    End If

                    szOut = "k" & iItemNum & "c8"
                    szOut = getItemData(szFnameSjis, szOut)
                    If szOut.Length > 0 Then
                        sheet.Cells(iRow, "E") = szOut
                    End If

                    szOut = "k" & iItemNum & "c9"
                    szOut = getItemData(szFnameSjis, szOut)
                    If szOut.Length > 0 Then
                        sheet.Cells(iRow, "F") = szOut
                    End If

                    szOut = "k" & iItemNum & "c15"
                    szOut = getItemData(szFnameSjis, szOut)
                    If szOut.Length > 0 Then
                        sheet.Cells(iRow, "G") = szOut
                    End If

                    szOut = "k" & iItemNum & "c17"
                    szOut = getItemData(szFnameSjis, szOut)
                    ' Column H is written even when the lookup is empty, so an empty value clears
                    ' that cell.
                    sheet.Cells(iRow, "H") = szOut
                    szItemDate = "k" & iItemNum & "c18"
                    szItemDate = getItemData(szFnameSjis, szItemDate)
                    If szItemDate.Length > 0 Then
                        sheet.Cells(iRow, "J") = szItemDate
                    End If

                    szOut = "k" & iItemNum & "c20"
                    szOut = getItemData(szFnameSjis, szOut)
                    If szOut.Length > 0 Then
                        sheet.Cells(iRow, "K") = szOut
                    End If

                    iRow = iRow + 1
                Next iLine

                ' iNumSheet comes from the copy step and equals the number of sheets holding
                ' items.
                iSheet = iSheet + 1

                ' With no items iNumSheet is 0, yet the template sheet is still filled once before
                ' this exit.
                If iSheet >= iNumSheet Then
                    Exit Do
                Else
                    sheetName = getSheetName(iSheet)
                End If
            Loop
            ' After the loop CopySheet still refers to the last sheet filled, and that sheet is
            ' the one activated.
            sheet = Nothing

            If bVisible Then
                CopySheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' Any COM or lookup failure inside the block ends up here with a single generic
            ' message, so partial output may remain in the workbook.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    '******************************************************************************
    '機能：消耗欄の出力
    '******************************************************************************
    '	入力   :   ByRef sheet                     シートNo
    '          :   szRange                        セルレンジ
    '	出力   :   なし
    '	備考   :   なし
    '**********************************************{****************************
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0

        With sheet
            ' The cell range's left and top positions in points are stored as Integer, so
            ' fractional positions are converted to whole numbers before drawing.
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top
        End With

        drawCircleExe(sheet, x1, y1)
    End Sub


    '******************************************************************************
    '機能：消耗欄の出力
    '******************************************************************************
    '	入力   :   ByRef sheet                     シートNo
    '          :   x1                             左上座標
    '          :   y1                             左上座標
    '	出力   :   なし
    '	備考   :   なし
    '**********************************************{****************************
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer)
        Dim shapeObj As Object

        ' No shape is added and the counter does not move unless the shared bgPrintImage flag is
        ' set.
        If bgPrintImage Then
            ' The oval is 13 points across, placed 14 points right of the cell's left edge.
            shapeObj = sheet.Shapes.AddShape(msoShapeOval, x1 + 14, y1, 13, 13)
            shapeObj.Line.ForeColor.RGB = RGB(0, 0, 0)  'エリアの境界線の色：黒
            shapeObj.Fill.Transparency = 1  'エリアの背景：透明
            ' Str puts a leading space before a positive number and Trim removes it, so with
            ' igKousinShpNum at 4 the shape is named KCSHAPE5.
            shapeObj.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            shapeObj.Line.Visible = True

            shapeObj = Nothing
            ' The shared counter advances after each shape, so successive ovals get consecutive
            ' names.
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

    '******************************************************************************
    '機能：シートにデータをセットする
    '******************************************************************************
    '引数  :   ByRef sheet                     シートNo
    '          ：szStr                        出力文字列
    '          : ByVal szCol       Column項目
    '         :  ByVal iRow        Row項目
    '戻り値:   なし
    '機能  :   金額の出力をする。できるだけ右よせとする
    '******************************************************************************
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim iCnt As Integer = 0
        Dim oneChar As String = ""
        Dim oneCol As String = ""
        Dim ioffset As Integer = 0


        ' An empty string returns at once without clearing any cells, so earlier contents stay.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            ioffset = 0
            ' Exactly ten cells are written, each four columns apart from the one before. With
            ' "1234" the characters go to offsets 0, 4, 8 and 12 from szCol, offsets 16 to 36 are
            ' set to "", and characters past the tenth are dropped.
            For iCnt = 0 To 9
                If szStr.Length > iCnt Then
                    oneChar = szStr.Substring(iCnt, 1)
                Else
                    oneChar = ""
                End If

                oneCol = GetSzCol(szCol, ioffset)
                .cells(iRow, oneCol).Value = oneChar

                ioffset = ioffset + 4
            Next iCnt
        End With
    End Sub

    '******************************************************************************
    '機能：シートにデータをセットする
    '******************************************************************************
    '引数  :   ByRef sheet                     シートNo
    '          ：szStr                        出力文字列
    '          : ByVal szColYear       Column項目
    '          :  ByVal szColMonth       Column項目
    '         :  ByVal iRow        Row項目
    '戻り値:   なし
    '機能  :   年月を分割してセットする
    '******************************************************************************
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim iCnt As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""

        ' Only the 平成 era prefix is removed here, so other era names stay in front of the year
        ' digits.
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        '年を出力
        iCnt = InStr(szStr, "年")
        If iCnt > 0 Then
            ' InStr is 1-based, so Substring(0, iCnt - 1) takes the text before 年 and
            ' Substring(iCnt) takes the text after it. For example, "平成 5年12月" gives year "05"
            ' with "12月" left over.
            szYear = szStr.Substring(0, iCnt - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iCnt)
        End If

        '月を出力
        iCnt = InStr(szStr, "月")
        If iCnt > 0 Then
            szMonth = szStr.Substring(0, iCnt - 1)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iCnt)
        End If

        ' Year and month each fill two single-character cells four columns apart, on one row only.
        ' A part that was not found is written as empty strings, which clears its cells.
        SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)
    End Sub

    '******************************************************************************
    '機能：シートにデータをセットする（仮）
    '******************************************************************************
    '引数  :   ByRef sheet                     シートNo
    '          ：szStr                        出力文字列
    '          : ByVal szCol       Column項目
    '         :  ByVal iRow        Row項目
    '戻り値:   なし
    '機能  :   年月を分割してセットする
    '******************************************************************************
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim iCnt As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        ' Strings that fail isYukoDate leave the cells unchanged.
        If isYukoDate(szStr) = False Then
            Exit Sub
        End If

        ' A string .NET can parse as a date is first rewritten through getWarekiNoSpace, so the 年,
        ' 月 and 日 markers below can be found.
        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        szStr = Trim(szStr)
        ' Both 平成 and 令和 prefixes are stripped, leaving just the era year number in front of 年.
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        '年を出力
        iCnt = InStr(szStr, "年")
        If iCnt > 0 Then
            szYear = szStr.Substring(0, iCnt - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iCnt)
        End If

        '月を出力
        iCnt = InStr(szStr, "月")
        If iCnt > 0 Then
            szMonth = szStr.Substring(0, iCnt - 1)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iCnt)
        End If

        '日を出力
        iCnt = InStr(szStr, "日")
        If iCnt > 0 Then
            szDay = szStr.Substring(0, iCnt - 1)
            szDay = szDay.PadLeft(2, "0"c)
            szStr = szStr.Substring(iCnt)
        End If

        ' The output columns are fixed at ER, FC and FN. Each of year, month and day takes two
        ' cells four columns apart on row iRow.
        SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
    End Sub

    '******************************************************************************
    '機能：シートにデータをセットする
    '******************************************************************************
    '引数  :   ByRef sheet                     シートNo
    '          ：szStr                        出力文字列
    '           ： ByVal szCol       Column項目
    '        :        ByVal iRow1        Row項目
    '       :       ByVal iRow2        Row項目
    '        :   ByVal iColNum 　　文字列数
    '戻り値:   なし
    '機能  :  シートへの文字列のセット
    '******************************************************************************
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim j As Long = 0
        Dim szOneChar As String = ""
        Dim szInpPos As String = ""        '入力セル位置

        With sheet
            ' The first iColNum characters go to row iRow1, one per cell, with each cell iColStep
            ' columns to the right of the previous one. Positions beyond the string's length are
            ' written as "", so old contents are cleared.
            For j = 1 To iColNum
                If Len(szStr) >= j Then
                    szOneChar = Mid(szStr, j, 1)
                Else
                    szOneChar = ""
                End If
                ' The cell address is the column from ModExcel.GetSzCol for szCol plus the offset,
                ' followed by the row number; Trim removes any spaces from the number text.
                szInpPos = ModExcel.GetSzCol(szCol, ((j - 1) * iColStep)) + Trim(CStr(iRow1))
                .Range(szInpPos).Value = szOneChar
            Next j

            ' A second row is written only when iRow2 is non-zero. It receives characters
            ' iColNum+1 onward in the same columns. For example, "12345" with iColNum 3 puts 1, 2,
            ' 3 on the first row and 4, 5 and "" on the second.
            If iRow2 <> 0 Then
                For j = 1 To iColNum
                    If Len(szStr) >= (j + iColNum) Then
                        szOneChar = Mid(szStr, j + iColNum, 1)
                    Else
                        szOneChar = ""
                    End If
                    szInpPos = ModExcel.GetSzCol(szCol, ((j - 1) * iColStep)) + Trim(CStr(iRow2))
                    .Range(szInpPos).Value = szOneChar
                Next j
            End If
        End With
    End Sub

    '******************************************************************************
    '機能：必要なシート数をコピーする
    '******************************************************************************
    '引数  : szFnameSjis  ファイル名(sjis)
    '       : ByRef objExcel   Excelアプリケーション
    '       : ByRef sheet   Excelシート
    '       : ByRef iNumSheet   シート数
    '戻り値:   なし
    '機能  :   必要なシート数をコピーする
    '******************************************************************************
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim iItemNum As Integer = 0
        Dim iSheet As Integer = 0
        Dim iCopySheetNum As Integer = 0
        Dim szKey As String = ""
        Dim sheetName As String = ""

        iItemNum = 0
        iItemNum = 0
        ' Items are counted from k0c1 upward and counting stops at the first missing key. Items
        ' after a gap are not counted and so never get a sheet.
        Do While (True)
            szKey = "k" & iItemNum & "c1"
            If existItemData(szFnameSjis, szKey) = False Then
                Exit Do
            End If

            iItemNum = iItemNum + 1
        Loop
        ' CInt rounds to the nearest whole number, so the check below adds a sheet only when
        ' rounding went down. This gives a ceiling: 20 items give 1.33, rounded to 1, raised to 2;
        ' 23 items give 1.53, rounded to 2, and stay at 2. Zero items give zero sheets.
        iCopySheetNum = CInt(iItemNum / 15)
        If iCopySheetNum * 15 < iItemNum Then
            iCopySheetNum = iCopySheetNum + 1
        End If

        ' Sheets from number 2 onward are copies. With one sheet or fewer the loop does not run
        ' and only the template is used.
        For iSheet = 2 To iCopySheetNum Step 1
            ' Each copy is placed after the current sheet, and the current sheet then becomes that
            ' copy, so the copies follow the template in order.
            sheet.Copy(after:=sheet)
            sheetName = getSheetName(iSheet - 1)

            ' The code pauses 100 milliseconds before looking the new copy up by name.
            Threading.Thread.Sleep(100)
            sheetName = getSheetName(iSheet - 1)
            ' The lookup expects the copy to be named as getSheetName returns, for example 建設機械一覧
            ' (2) when iSheet is 2. Because sheet is ByRef, the caller's variable also ends on the
            ' last copy.
            sheet = objExcel.sheets(sheetName)

        Next iSheet

        ' The count returned includes the template, so the fill loop can stop when its sheet index
        ' reaches this value.
        iNumSheet = iCopySheetNum
    End Sub

    '******************************************************************************
    '機能：シート名を返す
    '******************************************************************************
    '	入力   :   iSheetNo    シートNo
    '	出力   :   なし
    '	備考   :   なし
    '**********************************************{****************************
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        ' Index 0 is the template sheet itself.
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            ' Other indexes are shifted by one, so index 1 gives 建设機械一覧 (2), matching the
            ' numbering used by the copy loop.
            getSheetName = "建設機械一覧 (" & Trim(CStr(iSheetNo + 1)) & ")"
        End If
    End Function
End Module
