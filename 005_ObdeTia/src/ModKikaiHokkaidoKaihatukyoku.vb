Option Strict Off
Option Explicit On

Module ModKikaiHokkaidoKaihatukyoku
	
	''' <summary>
	''' Template sheet name; every output sheet is this sheet or an Excel-made copy named from it by
	''' getSheetName.
	''' </summary>
	Const szgSheetNameOrg As String = "建設機械一覧表（例）"
	
	''' <summary>
	''' Reads key/value items from the temp Shift-JIS text file and fills one or more copies of the
	''' machine-list sheet, 15 machines per sheet, marking choices with ovals. Shows a message and
	''' returns early if the file is absent; any exception inside the Try ends the export with a
	''' generic message.
	''' </summary>
	Public Sub FenvovexKikaiExOut北海道開発局(ByRef objExcel As Object, ByVal bVisible As Boolean)
		Dim szFname As String
		Dim Sheet As Object
        Dim iSheetnum As Integer
        Dim i As Integer
        Dim iSheetNumCopedMax As Integer
        Dim szItem As String
        Dim iExRow As Integer
        Dim iKikaiNum As Integer
        Dim szSheetName As String
        Dim cultureInfo As System.Globalization.CultureInfo
        Dim d As Date
        Dim szKikaiShurui As String
        Dim szKikaiShustTOROKU As String
        Dim szKikaiShustGaikan As String

        szFname = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFname)
        szFname &= "tempSjis.txt"
        If System.IO.File.Exists(szFname) = False Then
            MsgBox("ファイルがありません（" & szFname & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        Sheet = Nothing
        iSheetnum = 0
        iKikaiNum = 0
        i = 0
        iSheetNumCopedMax = 0
        szItem = ""
        iExRow = 0
        szSheetName = ""
        szKikaiShurui = ""
        szKikaiShustTOROKU = ""
        szKikaiShustGaikan = ""

        ' A Japanese culture whose calendar is switched to the Japanese era calendar, so the "g"
        ' and "y" format specifiers below give the era name and the year within that era.
        cultureInfo = New System.Globalization.CultureInfo("ja-JP", False)
        cultureInfo.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
            Sheet = objExcel.sheets(szgSheetNameOrg)
            ' Runs on the template before it is copied, so every copy starts from the template in
            ' the state this call leaves it.
            ModExcel.DeleteAddShape(Sheet)
            必要なシート数をコピー(szFname, objExcel, Sheet, iSheetNumCopedMax)
            szSheetName = szgSheetNameOrg
            'データを書き込み。
            iSheetnum = 0
            ' One pass per sheet. With zero machines the count is 0, but the first pass still
            ' runs, so the template gets its header and empty rows before the exit check.
            While True
                Sheet = objExcel.sheets(szSheetName)
                With Sheet
                    'フォーマットが崩れるため。
                    .Range("B10:J38").ShrinkToFit = True
                    Dim szAdr As String = ""
                    Dim szCorp As String = ""
                    Dim szDaiName As String = ""
                    ' Address, company and representative are stacked in G2 with line breaks, and
                    ' only when a company value is present; the same header is written on every
                    ' sheet.
                    szAdr = ModExcel.getItemData(szFname, "adr")
                    szCorp = ModExcel.getItemData(szFname, "corp")
                    szDaiName = ModExcel.getItemData(szFname, "daiName")
                    If szCorp.Length > 0 Then
                        .Cells(2, "G") = szAdr & vbCrLf & szCorp & vbCrLf & szDaiName
                    End If

                    szItem = ModExcel.getItemData(szFname, "Kimatubi")
                    ' The reference date is written only if the text parses as a date; otherwise
                    ' B5 keeps the template content.
                    If szItem.Length > 0 AndAlso IsDate(szItem) = True Then
                        d = CDate(szItem)
                        .Cells(5, "B") = "審査基準日：　" & d.ToString("g y 年 M 月 d 日", cultureInfo)
                    End If

                    ' Each machine takes two rows, starting at row 10, so the 15 slots use rows
                    ' 10, 12, … 38 and their following rows.
                    iExRow = 10
                    For i = 0 To 14
                        ' Machine numbers run across sheets: for example sheet index 1, slot 3
                        ' gives machine 18, keys "k18c1" etc., and the number shown in column A is
                        ' 19.
                        iKikaiNum = iSheetnum * 15 + i
                        szItem = "k" & iKikaiNum & "c1"
                        szItem = ModExcel.getItemData(szFname, szItem)
                        szKikaiShurui = szItem
                        If szItem.Length > 0 Then
                            .Cells(iExRow, "A") = CStr(iKikaiNum + 1)
                            ' Each kind is circled in column B, which is split into three
                            ' horizontal thirds (first argument) and the machine's two rows
                            ' (second argument); unknown kinds get no circle.
                            Select Case szKikaiShurui
                                Case "ショベル系掘削機"
                                    AddCricleShurui(Sheet, iExRow, 0, 0)
                                Case "トラクターショベル"
                                    AddCricleShurui(Sheet, iExRow, 1, 0)
                                Case "ブルドーザー"
                                    AddCricleShurui(Sheet, iExRow, 2, 0)
                                Case "モーターグレーダー"
                                    AddCricleShurui(Sheet, iExRow, 0, 1)
                                Case "移動式クレーン"
                                    AddCricleShurui(Sheet, iExRow, 1, 1)
                                Case "大型ダンプ車"
                                    AddCricleShurui(Sheet, iExRow, 2, 1)
                            End Select
                        End If

                        szItem = "k" & iKikaiNum & "c6"
                        szItem = ModExcel.getItemData(szFname, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iExRow, "C") = szItem
                        End If
                        szItem = "k" & iKikaiNum & "c7"
                        szItem = ModExcel.getItemData(szFname, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iExRow, "D") = szItem
                        End If
                        szItem = "k" & iKikaiNum & "c8"
                        szItem = ModExcel.getItemData(szFname, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iExRow, "E") = szItem
                        End If
                        szItem = "k" & iKikaiNum & "c9"
                        szItem = ModExcel.getItemData(szFname, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iExRow, "F") = szItem
                        End If
                        szItem = "k" & iKikaiNum & "c17"
                        szKikaiShustTOROKU = ModExcel.getItemData(szFname, szItem)
                        szItem = "k" & iKikaiNum & "c18"
                        szKikaiShustGaikan = ModExcel.getItemData(szFname, szItem)
                        szItem = "k" & iKikaiNum & "c15"
                        szItem = ModExcel.getItemData(szFname, szItem)
                        Select Case szItem
                            Case "自社所有"
                                drawCricleShoyu(Sheet, "G" & iExRow)
                                If szKikaiShustTOROKU.Length > 0 Then
                                    .Cells(iExRow, "H") = szKikaiShustTOROKU
                                End If
                            Case "リース"
                                drawCricleShoyu(Sheet, "G" & iExRow + 1)
                                If szKikaiShustTOROKU.Length > 0 Then
                                    .Cells(iExRow + 1, "H") = szKikaiShustTOROKU
                                End If
                                If szKikaiShustGaikan.Length > 0 Then
                                    .Cells(iExRow + 1, "I") = szKikaiShustGaikan
                                End If
                        End Select
                        szItem = "k" & iKikaiNum & "c20"
                        szItem = ModExcel.getItemData(szFname, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iExRow, "J") = szItem
                        End If

                        ' Advances to the next machine's pair of rows; empty slots are still
                        ' skipped over, leaving blank rows.
                        iExRow = iExRow + 2
                    Next

                    iSheetnum = iSheetnum + 1
                    'iSheetNumCopedMax回やったらぬける。
                    If iSheetnum >= iSheetNumCopedMax Then Exit While
                    'シート名インクリメント。
                    szSheetName = getSheetName(iSheetnum)
                End With
            End While

            ' Activates the last sheet filled and shows Excel only when asked; otherwise the
            ' workbook stays hidden for the caller.
            If bVisible = True Then
                Sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' シェイプを追加
    ''' </summary>
    Private Sub AddCricleShurui(ByRef sheet As Object, ByVal iExRow As Integer, ByVal iLeftIndex As Integer, ByVal iTopIndex As Integer)
        ' Works out a one-third-wide box inside column B of the given row and draws an oval there.
        Dim cellWidth As Integer
        Dim cellHeight As Integer
        Dim iX1 As Integer
        Dim iY1 As Integer
        Dim szTarget As String

        szTarget = "B" & CStr(iExRow)
        iX1 = 0
        iY1 = 0
        cellWidth = 0
        cellHeight = 0
        With sheet
            ' Width / 3 is a Double stored in an Integer, so it is rounded. For example a 90-wide
            ' cell at Left 100 gives 30, and iLeftIndex 2 puts x at 100 + 60 + 5 = 165.
            cellWidth = .Range(szTarget).Width / 3
            cellHeight = .Range(szTarget).Height
            iX1 = .Range(szTarget).Left + iLeftIndex * cellWidth + 5
            ' iTopIndex 1 moves down by one row height, onto the machine's second row.
            iY1 = .Range(szTarget).Top + iTopIndex * cellHeight
        End With

        drawCircleExe(sheet, iX1, iY1, cellWidth, cellHeight)

    End Sub

    ''' <summary>
    ''' Draws a black-outlined oval at the given position and size. When bgPrintImage is False it
    ''' draws nothing, so every marking routine in this module becomes a no-op.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, _
                                 ByVal iWidth As Integer, ByVal iHeight As Integer)
        Dim shp As Object
        If bgPrintImage = False Then Exit Sub

        With sheet
            ' Full fill transparency keeps the cell text visible through it.
            shp = .Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
            shp.Line.ForeColor.RGB = RGB(0, 0, 0)
            shp.Fill.Transparency = 1
            ' Shapes are named from the shared counter igKousinShpNum, which is incremented after
            ' each shape, giving KCSHAPE1, KCSHAPE2 … across all calls that use the counter.
            shp.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            shp.Line.Visible = True
            shp = Nothing
            igKousinShpNum += 1
        End With

    End Sub

    ''' <summary>
    ''' Circles a whole single cell, given as an address such as "G12", by sizing the oval to that
    ''' cell's bounds.
    ''' </summary>
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String)
        Dim x1 As Integer
        Dim y1 As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer

        x1 = 0
        y1 = 0
        iWidth = 0
        iHeight = 0

        With sheet
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top
            iWidth = .range(szRange).width
            iHeight = .range(szRange).height
        End With

        drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub

    ''' <summary>
    ''' Spreads up to 10 characters of szStr one per cell along row iRow, starting at szCol and
    ''' moving 4 columns per character. Positions beyond the string length are set to "", so old
    ''' digits are cleared. An empty string returns at once and leaves the cells untouched.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i1 As Integer

        Dim j As Integer
        Dim szChar As String
        Dim szColWork As String

        i1 = 0
        szChar = ""
        szColWork = ""

        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            i1 = 0
            For j = 0 To 9
                If szStr.Length > j Then    'チェック計算上、範囲外参照エラーとなってしまう
                    szChar = szStr.Substring(j, 1)
                Else
                    szChar = ""
                End If
                szColWork = GetSzCol(szCol, i1)
                .cells(iRow, szColWork).Value = szChar
                i1 = i1 + 4
            Next
        End With

    End Sub

    ''' <summary>
    ''' Splits text like "平成30年4月" into year and month. It strips the era name and cuts at 年 and 月,
    ''' then writes each part as two characters into the given columns.
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim i1 As Integer

        Dim szYear As String
        Dim szMonth As String
        i1 = 0
        szYear = ""
        szMonth = ""

        szStr = Trim(szStr)

        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        i1 = InStr(szStr, "年")
        If i1 > 0 Then
            ' InStr is 1-based and Substring is 0-based, so length i1 - 1 stops just before 年, and
            ' Substring(i1) resumes just after it. For example "30年4月" gives year "30" and rest
            ' "4月".
            szYear = szStr.Substring(0, i1 - 1)
            szYear = Trim(szYear)
            szYear.PadLeft(2, "0")
            szStr = szStr.Substring(i1)
        End If
        i1 = InStr(szStr, "月")
        If i1 > 0 Then
            ' The month text is not trimmed, so a space before it stays part of the value written.
            szMonth = szStr.Substring(0, i1 - 1)
            szMonth.PadLeft(2, "0")
            szStr = szStr.Substring(i1)
        End If

        SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)

    End Sub

    ''' <summary>
    ''' Writes a date as era year, month and day in the fixed column groups ER, FC and FN. Input
    ''' failing isYukoDate is ignored. Input that parses as a date is first turned into era text by
    ''' getWarekiNoSpace, and text already in 年/月/日 form goes straight to the split.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i1 As Integer
        Dim szYear As String
        Dim szMonth As String
        Dim szDay As String

        i1 = 0
        szYear = ""
        szMonth = ""
        szDay = ""

        If isYukoDate(szStr) = False Then Exit Sub

        If IsDate(szStr) = True Then
            szStr = getWarekiNoSpace(CDate(szStr))

        End If

        szStr = Trim(szStr)

        ' Both era names are removed so only the number remains before 年. With no 年, 月 or 日
        ' marker, that part stays "" and its cells are cleared.
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        i1 = InStr(szStr, "年")
        If i1 > 0 Then
            szYear = szStr.Substring(0, i1 - 1)
            szYear = Trim(szYear)
            szYear.PadLeft(2, "0")
            szStr = szStr.Substring(i1)
        End If
        i1 = InStr(szStr, "月")
        If i1 > 0 Then
            szMonth = szStr.Substring(0, i1 - 1)
            szMonth.PadLeft(2, "0")
            szStr = szStr.Substring(i1)
        End If
        i1 = InStr(szStr, "日")
        If i1 > 0 Then
            szDay = szStr.Substring(0, i1 - 1)
            szDay.PadLeft(2, "0")
            szStr = szStr.Substring(i1)
        End If

        SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)

    End Sub

    ''' <summary>
    ''' 縦に一文字ずつ入れて行く関数。
    ''' </summary>
    ''' <param name="szStr">設定する文字列。</param>
    ''' <param name="szCol">設定する列記号。</param>
    ''' <param name="iRow1">設定する１行目のrow。</param>
    ''' <param name="iRow2">設定する２行目のrow。</param>
    ''' <param name="iColNum">文字数。</param>
    ''' <param name="iColStep">文字数ふんシフトする文字数。例）４つの場合、４</param>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        ' Writes one character per cell: characters 1..iColNum along row iRow1, and if iRow2 is
        ' non-zero, characters iColNum+1..2*iColNum along row iRow2. The column for character i is
        ' szCol offset by (i - 1) * iColStep.
        Dim szKA As String
        Dim i As Long
        Dim szTarget As String

        With sheet
            For i = 1 To iColNum
                ' Len and Mid are 1-based. Missing positions get "", so a short value such as "4"
                ' with iColNum 2 fills the first cell and blanks the second.
                If Len(szStr) >= i Then    'チェック計算上、範囲外参照エラーとなってしまう
                    szKA = Mid$(szStr, i, 1)
                Else
                    szKA = ""
                End If
                ' Trim turns the numeric row into text with no leading space, so the address is
                ' for example the column letters followed by "7".
                szTarget = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szTarget).Value = szKA
            Next

            ' Exit Sub leaves the whole method, so a zero second row skips the second pass.
            If iRow2 = 0 Then Exit Sub

            For i = 1 To iColNum
                If Len(szStr) >= i + iColNum Then    'チェック計算上、範囲外参照エラーとなってしまう
                    szKA = Mid(szStr, i + iColNum, 1)
                Else
                    szKA = ""
                End If
                szTarget = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                .Range(szTarget).Value = szKA
            Next
        End With

    End Sub

    ''' <summary>
    ''' 必要な回数だけシートをコピー。
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        ' Counts machines by probing "k0c1", "k1c1", … until the first key that does not exist.
        ' Machines after a gap in numbering are not counted and are not written.
        Dim i As Integer
        Dim j As Integer
        Dim szItem As String
        Dim iSheetNumCopedMax As Integer
        Dim szSheetName As String

        i = 0
        j = 0
        iSheetNumCopedMax = 0
        szItem = ""
        szSheetName = ""
        'ファイルから情報を読込み。
        i = 0
        Do
            szItem = "k" & i & "c1"
            If ModExcel.existItemData(szFnameSjis, szItem) = False Then
                Exit Do
            End If
            i += 1
        Loop
        '１シート１５機械なのでシート数を計算。
        iSheetNumCopedMax = CInt(i / 15)
        If iSheetNumCopedMax * 15 < i Then iSheetNumCopedMax += 1
        'シートをコピー。
        For j = 2 To iSheetNumCopedMax
            ' Each copy goes right after the sheet just made, and Excel names it with a " (n)"
            ' suffix. sheet is then pointed at the new copy, so copies stay in order and match
            ' getSheetName(j - 1), for example j = 2 gives "(2)".
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(j - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(j - 1)
            sheet = objExcel.sheets(szSheetName)
        Next j
        ' Returns the page count through the ByRef argument. sheet is also ByRef, so the caller's
        ' variable now refers to the last copy.
        iNumSheet = iSheetNumCopedMax
    End Sub
    ''' <summary>
    ''' Maps a 0-based page index to its sheet name: 0 is the template itself, and index n is the
    ''' template name with " (n+1)", matching Excel's naming of copies.
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        '２からの連番だけどsheet(1)からしかアクセスできない。
        Dim szAns As String
        If iSheetNo = 0 Then
            szAns = szgSheetNameOrg
        Else
            szAns = "建設機械一覧表（例） (" & Trim(iSheetNo + 1) & ")"
        End If
        getSheetName = szAns
    End Function
End Module
