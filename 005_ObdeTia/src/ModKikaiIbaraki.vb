' Fills the Excel construction-machinery form from the key/value data in tempSjis.txt in the temp
' folder. The entry routine takes the template sheet and clears its added shapes. It then counts
' the machine entries and copies the template so there is one sheet per 15 entries. Next it walks
' the sheets in order, writing the header fields and 15 detail rows on each, read from keys of the
' form k{n}c{m}, where n is the running entry number across all sheets. The copy step and the fill
' loop both get sheet names from getSheetName, so they must agree on it.
Imports System.IO

Module ModKikaiIbaraki

    ''' <summary>
    ''' Name of the template sheet; getSheetName also builds every copy's name from it, so changing
    ''' it affects both the first lookup and every later one.
    ''' </summary>
    Private Const szgSheetNameOrg As String = "建設機械様式"

    ''' <summary>
    ''' Needs a workbook already open in objExcel that holds the template sheet; any failure inside
    ''' the Try ends in one generic message box, and a partly filled workbook may remain.
    ''' </summary>
    Public Sub FenvovexKikaiExOut茨城(ByRef objExcel As Object, ByVal bVisible As Boolean)

        Dim szFnameSjis As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szFnameSjis)
        szFnameSjis += "tempSjis.txt"
        ' Without the data file there is nothing to read, so the routine returns before touching
        ' Excel.
        If File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szDat As String = ""
        Dim szWk As String = ""
        Dim iRow As Integer = 0
        Dim iMeisaiCnt As Integer = 0
        Dim iNum As Integer = 0
        Dim iNumSheet As Integer = 0                                                        'シート数
        Dim szSheetName As String = ""

        Dim dt As DateTime

        ' ja-JP with JapaneseCalendar makes "g" and "y" in the settlement-date format produce the
        ' era name and the year within the era.
        Dim objCI As New System.Globalization.CultureInfo("ja-JP", False)
        objCI.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar

        Try
            sheet = objExcel.sheets(szgSheetNameOrg)
            ' Shapes are cleared before the copy step, so every copy starts from the cleared
            ' template.
            ModExcel.DeleteAddShape(sheet)

            '--- 表紙 ----
            必要なシート数をコピー(szFnameSjis, objExcel, sheet, iNumSheet)
            ' After the copy step iNumSheet holds the page count, and filling restarts from the
            ' original template sheet as page 0.
            szSheetName = szgSheetNameOrg
            iMeisaiCnt = 0
            ' Each pass fills one sheet, with iMeisaiCnt as its zero-based page index; with no
            ' entries iNumSheet is 0, yet the header is still written once because the exit test
            ' comes after the fill.
            While True
                sheet = objExcel.sheets(szSheetName)
                With sheet
                    ' Rows 11 to 25 are the 15 detail rows; shrink-to-fit keeps long values inside
                    ' their cells.
                    .Range("C11:I25").ShrinkToFit = True

                    szDat = ModExcel.getItemData(szFnameSjis, "KyokaNo")
                    If szDat.Length > 0 Then
                        .Cells(4, "H") = "許　可　番　号 ：　　第　" & szDat
                    End If
                    '会社名、代表者名
                    szDat = ModExcel.getItemData(szFnameSjis, "corp")
                    If szDat.Length > 0 Then
                        .Cells(5, "H") = "商号又は名称 ：　　" & szDat
                    End If
                    szDat = ModExcel.getItemData(szFnameSjis, "Kimatubi")
                    If szDat.Length > 0 Then
                        ' A settlement day that is not a date is skipped, leaving H6 as in the
                        ' template.
                        If IsDate(szDat) Then
                            dt = CDate(szDat)
                            .Cells(6, "H") = "基 準 決 算 日 ：　　" & dt.ToString("g y 年 M 月 d 日", objCI)
                        End If
                    End If

                    iRow = 11
                    For j As Integer = 0 To 14
                        ' Entry number across pages: on the second page (iMeisaiCnt 1), row j = 3
                        ' reads entry 18, so its keys are k18c1, k18c6 and so on.
                        iNum = (iMeisaiCnt * 15) + j
                        szDat = "k" & CStr(iNum) & "c1"                                              '政令
                        szDat = ModExcel.getItemData(szFnameSjis, szDat)
                        If szDat.Length > 0 Then
                            .Cells(iRow, "C") = szDat
                        End If

                        szDat = "k" & CStr(iNum) & "c6"                                              '機械器具の種別
                        szDat = ModExcel.getItemData(szFnameSjis, szDat)
                        If szDat.Length > 0 Then
                            .Cells(iRow, "D") = szDat
                        End If

                        szDat = "k" & CStr(iNum) & "c7"                                              '機械器具の種類
                        szDat = ModExcel.getItemData(szFnameSjis, szDat)
                        If szDat.Length > 0 Then
                            .Cells(iRow, "E") = szDat
                        End If

                        szDat = "k" & CStr(iNum) & "c15"                                             '所有区分
                        szDat = ModExcel.getItemData(szFnameSjis, szDat)
                        ' Only the exact strings 所有 and リース fill column F; any other value leaves
                        ' F, G and H empty. Key c17 holds the registration year-month for owned
                        ' machines but the contract start for leased ones.
                        If szDat = "所有" Then
                            .Cells(iRow, "F") = "所　　有"
                            szDat = "k" & CStr(iNum) & "c17"                                         '所有区分の登録年月
                            szDat = ModExcel.getItemData(szFnameSjis, szDat)
                            If szDat.Length > 0 Then
                                .Cells(iRow, "G") = szDat
                            End If
                        ElseIf szDat = "リース" Then
                            .Cells(iRow, "F") = "リース"
                            szDat = "k" & CStr(iNum) & "c17"                                         '契約年月日
                            szDat = ModExcel.getItemData(szFnameSjis, szDat)
                            szWk = "k" & CStr(iNum) & "c18"                                          '契約期間の最終日
                            szWk = ModExcel.getItemData(szFnameSjis, szWk)
                            ' Written when either end of the lease period is known, so one side of
                            ' ～ may be blank.
                            If szDat.Length > 0 Or szWk.Length > 0 Then
                                .Cells(iRow, "H") = szDat & "　～　" & szWk
                            End If
                        End If

                        szDat = "k" & CStr(iNum) & "c20"                                             '決定基数
                        szDat = ModExcel.getItemData(szFnameSjis, szDat)
                        If szDat.Length > 0 Then
                            .Cells(iRow, "I") = szDat
                        End If

                        iRow += 1
                    Next
                    iMeisaiCnt += 1

                    ' Exits once the last page is filled, so no sheet is fetched for a page that
                    ' was never copied.
                    If iMeisaiCnt >= iNumSheet Then Exit While
                    szSheetName = getSheetName(iMeisaiCnt)
                End With 'sheet
            End While

            ' At this point sheet is the last page filled, so that page is the one activated.
            If bVisible = True Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。", vbOKOnly, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Places an oval at the top-left of the given range; Left and Top, in points, are converted to
    ''' whole numbers by CInt.
    ''' </summary>
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String)

        Dim iX As Integer = 0, iY As Integer = 0

        With sheet

            iX = CInt(.Range(szRange).Left)
            iY = CInt(.Range(szRange).Top)

        End With 'sheet
        drawCircleExe(sheet, iX, iY)

    End Sub

    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer)

        ' Ovals are drawn only while bgPrintImage is True; otherwise the counter is not advanced
        ' either.
        If bgPrintImage = True Then
            ' The oval is 13 points square, placed 14 points right of the cell's left edge.
            With sheet.Shapes.AddShape(msoShapeOval, x1 + 14, y1, 13, 13)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                .Fill.Transparency = 1                                              '0:塗りつぶし
                ' The name uses the next number after igKousinShpNum, and the counter is raised
                ' only after naming, so successive ovals get consecutive KCSHAPE numbers.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If

    End Sub


    ''' <summary>
    ''' Writes up to ten characters of szStr, one per cell on row iRow, in the columns GetSzCol
    ''' gives for offsets 0, 4, 8 up to 36 from szCol. Cells past the string's end get "", clearing
    ''' old digits, but an empty szStr returns before anything is cleared.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)

        Dim i As Integer = 0
        Dim szS As String = ""
        Dim szColImg As String = ""
        Dim iCnt As Integer = 0

        If szStr.Length = 0 Then Exit Sub

        With sheet
            iCnt = 0
            For i = 0 To 9
                If szStr.Length > i Then
                    szS = szStr.Substring(i, 1)
                Else
                    szS = ""
                End If

                szColImg = GetSzCol(szCol, iCnt)
                .cells(iRow, szColImg).Value = szS
                iCnt = iCnt + 4
            Next
        End With 'sheet
    End Sub

    ''' <summary>
    ''' Splits a "year 年 month 月" string into a two-digit year and month and writes each as two
    ''' single-character cells four columns apart. Example: "平成5年3月" gives year "05" and month "03".
    ''' Only 平成 is stripped; a missing 年 or 月 leaves that part empty, which clears its cells.
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)

        Dim i As Integer = 0
        Dim szBuf As String = ""
        Dim szBuf2 As String = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)
        i = InStr(szStr, "年")
        If i > 0 Then
            ' InStr is 1-based, so Substring(0, i - 1) takes the text before the marker and
            ' Substring(i) the text after it.
            szBuf = szStr.Substring(0, i - 1)
            szBuf = Trim(szBuf)
            szBuf = szBuf.PadLeft(2, "0"c)
            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "月")
        If i > 0 Then
            szBuf2 = szStr.Substring(0, i - 1)
            ' The month is padded but not trimmed, so a space before 月 is written as one of its
            ' two characters.
            szBuf2 = szBuf2.PadLeft(2, "0"c)
            szStr = szStr.Substring(i)
        End If

        SetStrCol(sheet, szBuf, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szBuf2, szColMonth, iRow, 0, 2, 4)

    End Sub

    ''' <summary>
    ''' For a value that passes isYukoDate, writes a two-digit era year, month and day into the
    ''' fixed column groups ER, FC and FN on iRow; other values write nothing and leave those cells
    ''' as they were. Real dates are first turned into an era string by getWarekiNoSpace, and both
    ''' 平成 and 令和 are stripped.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)

        Dim i As Integer = 0
        Dim szBuf As String = ""
        Dim szBuf2 As String = ""
        Dim szBuf3 As String = ""

        If isYukoDate(szStr) = True Then
            If IsDate(szStr) Then
                szStr = getWarekiNoSpace(CDate(szStr))
            End If

            szStr = Trim(szStr)
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)
            i = InStr(szStr, "年")
            If i > 0 Then
                szBuf = szStr.Substring(0, i - 1)
                szBuf = Trim(szBuf)
                szBuf = szBuf.PadLeft(2, "0"c)
                szStr = szStr.Substring(i)
            End If

            i = InStr(szStr, "月")
            If i > 0 Then
                szBuf2 = szStr.Substring(0, i - 1)
                szBuf2 = szBuf2.PadLeft(2, "0"c)
                szStr = szStr.Substring(i)
            End If

            i = InStr(szStr, "日")
            If i > 0 Then
                szBuf3 = szStr.Substring(0, i - 1)
                szBuf3 = szBuf3.PadLeft(2, "0"c)
                szStr = szStr.Substring(i)
            End If

            SetStrCol(sheet, szBuf, "ER", iRow, 0, 2, 4)
            SetStrCol(sheet, szBuf2, "FC", iRow, 0, 2, 4)
            SetStrCol(sheet, szBuf3, "FN", iRow, 0, 2, 4)
        End If
    End Sub

    ''' <summary>
    ''' Spreads szStr one character per cell: the first iColNum characters go on row iRow1 at
    ''' offsets 0, iColStep, 2·iColStep from szCol, and when iRow2 is not 0 the next iColNum
    ''' characters go on row iRow2 in the same columns. Example: "1234" with iColNum 2, step 4, rows
    ''' 10 and 11 puts 1 and 2 on row 10, then 3 and 4 on row 11. Missing characters are written as
    ''' "", clearing the cell.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, _
                            ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long = 0
        Dim szS As String = ""
        Dim szColImg As String = ""

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szS = Mid(szStr, CInt(i), 1)
                Else
                    szS = ""
                End If
                ' GetSzCol yields the column part, and the row number is appended to make an
                ' A1-style address.
                szColImg = GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow1))
                .Range(szColImg).Value = szS
            Next

            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= (i + iColNum) Then
                        szS = Mid(szStr, CInt(i + iColNum), 1)
                    Else
                        szS = ""
                    End If
                    szColImg = GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow2))
                    .Range(szColImg).Value = szS
                Next
            End If
        End With 'sheet
    End Sub

    ''' <summary>
    ''' Counts the entries, copies the template until there is one sheet per 15 entries, and returns
    ''' that page count in iNumSheet.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)

        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim iMeisaiCnt As Integer = 0
        Dim szMoji As String = ""
        Dim szNewSheetName As String = ""

        '必要なMeisaiの数を数える
        i = 0
        i = 0
        ' Counting stops at the first n without a k{n}c1 key, so entries after a gap are not
        ' counted.
        Do
            szMoji = "k" & CStr(i) & "c1"
            If existItemData(szFnameSjis, szMoji) = False Then Exit Do
            i += 1
        Loop

        ' CInt rounds to nearest, so the test adds a page only when rounding fell short: 23
        ' entries gives 1.53, rounded to 2, and 30 ≥ 23 keeps 2; 20 entries gives 1.33, rounded to
        ' 1, and 15 < 20 makes it 2; no entries gives 0 pages and no copies.
        j = CInt(i / 15)
        If j * 15 < i Then
            j += 1
        End If

        ' The template is page 1, so copying starts at 2; each copy is made after the sheet
        ' fetched last, then fetched by the name getSheetName predicts, and a mismatch throws into
        ' the caller's error message.
        For i = 2 To j
            sheet.Copy(after:=sheet)
            szNewSheetName = getSheetName(i - 1)
            System.Threading.Thread.Sleep(100)
            szNewSheetName = getSheetName(i - 1)
            sheet = objExcel.sheets(szNewSheetName)
        Next

        iNumSheet = j
    End Sub

    ''' <summary>
    ''' Page 0 is the template itself; page n is "建設機械様式 (n+1)", so page 1 is "建設機械様式 (2)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szName As String

        If iSheetNo = 0 Then
            szName = szgSheetNameOrg
        Else
            szName = "建設機械様式 (" & Trim(CStr(iSheetNo + 1)) & ")"
        End If
        Return szName

    End Function

End Module
