''' <summary>
''' Fills a worksheet named 一覧 in an already open Excel workbook from key/value data stored in
''' tempSjis.txt in the temp folder. The main routine first checks that the file exists and clears
''' the sheet's shapes. It then counts the numbered items and copies the sheet so that each sheet
''' holds 15 items, and writes the header fields plus 15 table rows on every sheet in turn. The
''' copies are found again by name, so getSheetName must produce the names Excel gives to copied
''' sheets. The remaining helpers write strings one character per cell, split era dates into year,
''' month and day cells, and draw oval markers.
''' </summary>
Module ModKikaiHyogo

    ''' <summary>
    ''' Name of the template sheet; sheet index 0 maps to this name and the other indexes map to its
    ''' numbered copies.
    ''' </summary>
    Const szgSheetNameOrg As String = "一覧"

    ''' <summary>
    ''' Expects objExcel to hold a workbook that contains the 一覧 sheet; any exception raised while
    ''' filling is caught below and shown only as one generic message.
    ''' </summary>
    Public Sub FenvovexKikaiExOut兵庫(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFnameSjisIn As String
        Dim sheet As Object
        Dim szStr As String
        Dim szStrTmp As String
        Dim szDate0 As String
        Dim iRow As Integer
        Dim iCol As Integer
        Dim i As Integer
        Dim iTemp As Integer
        Dim iItemNo As Integer
        Dim iNumSheet As Integer
        Dim szSheetName As String        'エクセル sheet 名漢字

        szFnameSjisIn = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szFnameSjisIn)
        szFnameSjisIn = szFnameSjisIn + "tempSjis.txt"
        ' Exits before touching Excel when the data file is missing, so nothing is copied or
        ' cleared.
        If System.IO.File.Exists(szFnameSjisIn) = False Then
            MsgBox("ファイルがありません（" + szFnameSjisIn + "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        sheet = Nothing
        szStr = ""
        szDate0 = ""
        iRow = 0
        iCol = 0
        iItemNo = 0
        iTemp = 0
        szSheetName = ""

        Try
            'エクセルのシート
            sheet = objExcel.sheets(szgSheetNameOrg)

            ' A culture using the Japanese calendar makes the "ggg" and "y" format codes below
            ' print the era name and the year within that era instead of the Gregorian year.
            Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

            ' sheet の全 shape オブジェクトを消去
            ModExcel.DeleteAddShape(sheet)

            ' 必要なシートの数をコピー、iNumSheetにシートの数をセット
            必要なシート数をコピー(szFnameSjisIn, objExcel, sheet, iNumSheet)

            ' i is both the sheet index and the block number used to build item keys, so sheet i
            ' shows items i*15 through i*15+14.
            szSheetName = szgSheetNameOrg
            i = 0
            ' The exit test comes after the filling, so the first sheet's header is written even
            ' when no items exist and the count is 0.
            Do

                ' 1シートを指定
                sheet = objExcel.sheets(szSheetName)

                ' 全セル
                With sheet
                    .Range("B7:L21").ShrinkToFit = True
                End With

                '建設業許可番号
                szStr = getItemData(szFnameSjisIn, "KyokaNo")
                ' Each header value is written only when non-empty, leaving the template text in
                ' place otherwise; the header is repeated on every sheet.
                If szStr.Length > 0 Then
                    sheet.Cells(5, "M") = "建設業許可番号" + "　" + szStr
                End If

                '商号又は名称
                szStr = getItemData(szFnameSjisIn, "corp")
                If szStr.Length > 0 Then
                    sheet.Cells(6, "M") = "商号又は名称" + "　" + szStr
                    sheet.Cells(31, "M") = "商号又は名称" + "　" + szStr
                End If

                '代表者名
                szStr = getItemData(szFnameSjisIn, "daiName")
                If szStr.Length > 0 Then
                    sheet.Cells(32, "M") = "代表者名" + "　" + szStr
                End If

                '日付
                szStr = getItemData(szFnameSjisIn, "date")
                ' Only text that parses as a date is written, reformatted with the era calendar;
                ' anything else leaves C31 unchanged.
                If IsDate(szStr) Then
                    szStr = CDate(szStr).ToString("ggg y 年 M 月 d 日", ci)
                    sheet.Cells(31, "C") = szStr
                End If

                '施工調書
                iRow = 9
                ' Table rows run from 9 to 23; for example, on the second sheet (i = 1) the first
                ' row reads keys k15c1, k15c2 and so on.
                For iTemp = 0 To 14
                    iItemNo = i * 15 + iTemp

                    ' Key suffixes map to columns c1 to C, c2 to D, c3 to E, c4 to F, c5 to H, c6
                    ' to I, c7 to J, c8 to K and c15 to L, so column G is never written here.
                    szStr = "k" + CStr(iItemNo) + "c1"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "C") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c2"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "D") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c3"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "E") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c4"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "F") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c5"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "H") = szStr
                    End If

                    szStr = "k" + CStr(iItemNo) + "c6"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "I") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c7"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "J") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c8"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "K") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c15"
                    szStr = getItemData(szFnameSjisIn, szStr)

                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "L") = szStr
                    End If

                    Dim szLeft As String
                    Dim szRight As String
                    ' c17 and c18 form a range written as "left～right"; when only c18 has a value,
                    ' column M is left untouched.
                    szLeft = "k" + CStr(iItemNo) + "c17"
                    szLeft = getItemData(szFnameSjisIn, szLeft)
                    szRight = "k" + CStr(iItemNo) + "c18"
                    szRight = getItemData(szFnameSjisIn, szRight)
                    If (szLeft.Length > 0) And (szRight.Length > 0) Then
                        sheet.Cells(iRow, "M") = szLeft + "～" + szRight
                    ElseIf (szLeft.Length > 0) And (szRight.Length = 0) Then
                        sheet.Cells(iRow, "M") = szLeft
                    End If

                    ' c19, c20 and c21 go to columns N, O and P.
                    szStr = "k" + CStr(iItemNo) + "c19"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "N") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c20"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "O") = szStr
                    End If
                    szStr = "k" + CStr(iItemNo) + "c21"
                    szStr = getItemData(szFnameSjisIn, szStr)
                    If szStr.Length > 0 Then
                        sheet.Cells(iRow, "P") = szStr
                    End If

                    iRow += 1
                Next iTemp

                i += 1
                If i >= iNumSheet Then
                    Exit Do
                End If
                ' After the loop ends, sheet still refers to the last sheet filled, which is the
                ' one activated when bVisible is set.
                szSheetName = getSheetName(i)
            Loop

            ' Excel アプリケーションを表示
            If (bVisible = True) Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' The same text is shown for every exception, so the cause is not reported.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a 20 by 20 transparent oval with a black outline at (x1, y1) only when
    ''' ModMain.bgPrintImage is set. Each shape is named KCSHAPE plus the shared counter plus one,
    ''' and the counter is then incremented so that later shapes get new names.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer)
        Dim shp As Object

        If ModMain.bgPrintImage Then
            With sheet.Shapes
                shp = .AddShape(msoShapeOval, x1, y1, 20, 20)
                With shp
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    .Fill.Transparency = 1
                    .Name = "KCSHAPE" & Trim(Str(ModMain.igKousinShpNum + 1))
                    .Line.Visible = True
                End With
            End With
            ModMain.igKousinShpNum += 1
        End If
    End Sub

    ''' <summary>
    ''' Writes up to the first 10 characters of szStr one per cell, starting at szCol and moving 4
    ''' columns per character via GetSzCol. For "12345", the characters go to offsets 0, 4, 8, 12
    ''' and 16, and the cells at offsets 20 to 36 are cleared. An empty string exits without
    ''' clearing anything.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer
        Dim szStrTmp As String
        Dim szColDest As String
        Dim iStrLoc As Integer

        szStrTmp = ""
        szColDest = ""
        iStrLoc = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iStrLoc = 0
            For i = 0 To 9
                If szStr.Length > i Then
                    szStrTmp = szStr.Substring(i, 1)
                Else
                    szStrTmp = ""
                End If

                szColDest = GetSzCol(szCol, iStrLoc)
                .cells(iRow, szColDest).Value = szStrTmp

                iStrLoc += 4
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Strips 平成, takes the text before 年 as the year and the text between 年 and 月 as the month,
    ''' and left-pads each to 2 characters. For example, "平成5年3月" gives "05" and "03". Each part is
    ''' written as 2 cells 4 columns apart in row iRow, and a missing 年 or 月 leaves that part empty,
    ''' which clears its cells.
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim i As Integer
        Dim szStrTmp As String
        Dim szYear As String
        Dim szMonth As String
        Dim szColDest As String
        Dim iStrLoc As Integer

        szStrTmp = ""
        szYear = ""
        szMonth = ""
        szColDest = ""
        iStrLoc = 0

        szStr = Trim(szStr)

        'str様式変更対応
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        'strの先頭のn年n月は切り取り
        i = InStr(szStr, "年")
        If i > 0 Then
            szYear = szStr.Substring(0, i - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)

            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "月")
        If i > 0 Then
            szMonth = szStr.Substring(0, i - 1)
            szMonth = szMonth.PadLeft(2, "0"c)

            szStr = szStr.Substring(i)
        End If


        SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)

    End Sub

    ''' <summary>
    ''' Exits when isYukoDate rejects the text. A value that parses as a date is first converted to
    ''' era form by getWarekiNoSpace, both era names are stripped, and year, month and day are split
    ''' at 年, 月 and 日 and padded to 2 characters, so a day of 7 becomes "07". The parts are written
    ''' at the fixed columns ER, FC and FN.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer
        Dim szStrTmp As String
        Dim szYear As String
        Dim szMonth As String
        Dim szDay As String
        Dim szColDest As String
        Dim iStrLoc As Integer

        szStrTmp = ""
        szYear = ""
        szMonth = ""
        szDay = ""
        szColDest = ""
        iStrLoc = 0

        If ModExcel.isYukoDate(szStr) = False Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr)

        '平成令和を消去
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")

        szStr = Trim(szStr)

        'strの先頭のn年n月は切り取り
        i = InStr(szStr, "年")
        If i > 0 Then
            szYear = szStr.Substring(0, i - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)

            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "月")
        If i > 0 Then
            szMonth = szStr.Substring(0, i - 1)
            szMonth = szMonth.PadLeft(2, "0"c)

            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "日")
        If i > 0 Then
            szDay = szStr.Substring(0, i - 1)
            szDay = szDay.PadLeft(2, "0"c)

            szStr = szStr.Substring(i)
        End If

        SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)

    End Sub

    'iColNum: 指定カラム数
    'iColStep: カラムのステップ
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long
        Dim szStrTmp As String
        Dim szColDest As String

        With sheet
            For i = 1 To iColNum
                If (Len(szStr) >= i) Then
                    szStrTmp = Mid(szStr, i, 1)
                Else
                    szStrTmp = ""
                End If
                ' The address is the column letters from GetSzCol followed by the row number, so
                ' Range is used instead of Cells.
                szColDest = GetSzCol(szCol, (i - 1) * iColStep) + Trim(CStr(iRow1))
                .Range(szColDest).Value = szStrTmp
            Next i
        End With

        ' An iRow2 of 0 means a single row; otherwise characters iColNum+1 to 2*iColNum go into
        ' the same columns on row iRow2, and any text beyond that is dropped.
        If iRow2 = 0 Then
            Exit Sub
        Else
            With sheet
                For i = 1 To iColNum
                    If (Len(szStr) >= (i + iColNum)) Then
                        szStrTmp = Mid(szStr, i + iColNum, 1)
                    Else
                        szStrTmp = ""
                    End If
                    szColDest = GetSzCol(szCol, (i - 1) * iColStep) + Trim(CStr(iRow2))
                    .Range(szColDest).Value = szStrTmp
                Next i
            End With

        End If


    End Sub

    ''' <summary>
    ''' Places the oval at the top-left corner of the given range, subject to the same bgPrintImage
    ''' check in drawCircleExe.
    ''' </summary>
    Private Sub drawVE(ByRef sheet As Object, ByVal szRange As String)
        Dim x1 As Integer
        Dim y1 As Integer

        x1 = 0
        y1 = 0

        With sheet
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top
        End With

        drawCircleExe(sheet, x1, y1)
    End Sub

    ''指定ファイルを元に必要分エクセルシートをコピー
    ''iNumSheet  必要なシート数を返す
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object,
                            ByRef iNumSheet As Integer)
        ' Counts items by probing k0c1, k1c1 and so on until the first missing key, so a gap ends
        ' the count and any later items are ignored.
        Dim i As Integer
        Dim iSheetIdx As Integer
        Dim iSheetNum As Integer
        Dim szKey As String
        Dim szSheetNameSrc As String

        i = 0
        iSheetIdx = 0
        iSheetNum = 0
        szKey = ""
        szSheetNameSrc = ""

        i = 0
        Do

            szKey = "k" + CStr(i) + "c1"
            If existItemData(szFnameSjis, szKey) = False Then
                Exit Do
            End If
            i += 1
        Loop

        ' Rounds i/15 up: 16 items give CInt(1.07) = 1, then 15 < 16 raises it to 2. 23 items give
        ' CInt(1.53) = 2 with no change. 0 items give 0 sheets.
        iSheetNum = CInt(i / 15)
        If (iSheetNum * 15) < i Then
            iSheetNum += 1
        End If

        '２枚目のシートから必要シート枚数分コピー
        For iSheetIdx = 2 To iSheetNum

            ' Each copy is placed after the sheet just copied, and sheet is then moved to the new
            ' copy by name, so the copies appear in index order; all copies are taken before any
            ' data is written.
            sheet.Copy(after:=sheet)

            szSheetNameSrc = getSheetName(iSheetIdx - 1)
            ' Waits 100 ms after each copy before the new sheet is looked up by name.
            System.Threading.Thread.Sleep(100)

            szSheetNameSrc = getSheetName(iSheetIdx - 1)

            sheet = objExcel.sheets(szSheetNameSrc)
        Next iSheetIdx

        iNumSheet = iSheetNum
    End Sub

    ''' <summary>
    ''' Index 0 returns the template name and index n returns "一覧 (n+1)"; for example, 1 gives "一覧
    ''' (2)", which matches the default name Excel gives to a copied sheet.
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szret As String

        If iSheetNo = 0 Then
            szret = szgSheetNameOrg
        Else
            szret = "一覧 (" + Trim(CStr(iSheetNo + 1)) + ")"
        End If

        Return szret
    End Function

End Module
