' Fills the workbook's 別表2 form with machine entries read from a key/value temp file, fifteen
' machines per sheet. The copy routine counts the k{n}c1 keys and clones the template sheet once
' for each extra page. The entry routine then fetches each page by the name getSheetName gives it
' and writes text cells and ownership ovals. Every oval goes through drawCircleExe, which depends
' on the global bgPrintImage flag and the shared shape counter igKousinShpNum. The remaining
' helpers spread a string across cells one character each, stepping a fixed number of columns.
Option Strict Off
Option Explicit On


Module ModKikaiTohoku
    ' 東北地方整備局に出力

    Private Const szgSheetNameOrg As String = "別表2"

    ''' <summary>
    ''' Writes all machine pages and, when bVisible is True, shows Excel with the first page active;
    ''' objExcel must already hold a workbook containing the template sheet.
    ''' </summary>
    Public Sub FenvovexKikaiExOut東北地方整備局(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFname As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szFname)
        szFname = szFname & "tempSjis.txt"
        ' A missing temp file stops the routine before Excel is touched.
        If System.IO.File.Exists(szFname) = False Then
            MsgBox("ファイルがありません（" & szFname & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szData As String = ""
        Dim szData2 As String = ""
        Dim iRow As Integer = 0
        Dim iPageNo As Integer = 0
        Dim iShubetu As Integer = 0
        Dim iNum As Integer = 0
        Dim szsheetName As String = ""


        'カレンダーの設定
        Dim ExceljpCal As New System.Globalization.CultureInfo("ja-JP", True)
        ' With JapaneseCalendar, the "gg" and "yy" specifiers below produce the era name and the
        ' year within that era instead of a Western year.
        ExceljpCal.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar

        Try

            ' A missing template sheet, a failed copy or a bad date string raises an exception,
            ' which lands in the single Catch below and stops the whole export.
            sheet = objExcel.sheets(szgSheetNameOrg) ' 20070323
            Call ModExcel.DeleteAddShape(sheet)

            ' 必要なシート数をコピー
            Call 必要なシート数をコピー(szFname, objExcel, sheet, iNum)

            szsheetName = szgSheetNameOrg
            ' The copy routine replaces sheet through ByRef, so each page's sheet is fetched again
            ' by name before writing.
            For iPageNo = 0 To Math.Max(iNum, 1) - 1
            sheet = objExcel.sheets(getSheetName(iPageNo))

            With sheet
                ' 基準日をセット
                szData = ModExcel.getItemData(szFname, "Kimatubi")
                ' The same reference date goes on every page; an empty value leaves D5 as the
                ' template has it.
                If szData.Length > 0 Then
                    Dim datData As Date = CDate(szData)
                    Dim szDate As String = datData.ToString("ggyy年MM月dd日", ExceljpCal)
                    .Cells(5, "D") = "審査基準日　：　" & szDate
                End If

                iRow = 14
                ' Example: page 1, i = 3 gives machine 18, keys such as "k18c1", written on row 14
                ' + 3 × 2 = 20; each page uses rows 14, 16, … 42.
                For i As Integer = 0 To 14

                    ' iPageNo selects the page, so each sheet holds its own fifteen machines.
                    iShubetu = iPageNo * 15 + i
                    '名称
                    szData = "k" & iShubetu & "c1"
                    ' Empty values are skipped, so a cell keeps whatever the template holds there.
                    szData = ModExcel.getItemData(szFname, szData)
                    If szData.Length > 0 Then
                        .Cells(iRow, "K") = szData
                    End If

                    szData = "k" & iShubetu & "c6"
                    szData = ModExcel.getItemData(szFname, szData)
                    If szData.Length > 0 Then
                        .Cells(iRow, "AM") = szData
                    End If

                    szData = "k" & iShubetu & "c7"
                    szData = ModExcel.getItemData(szFname, szData)
                    If szData.Length > 0 Then
                        .Cells(iRow, "BL") = szData
                    End If

                    szData = "k" & iShubetu & "c8"
                    szData = ModExcel.getItemData(szFname, szData)
                    If szData.Length > 0 Then
                        .Cells(iRow, "CQ") = szData

                    End If
                    ' 所有区分
                    szData = "k" & iShubetu & "c15"
                    szData = ModExcel.getItemData(szFname, szData)
                    ' Any value other than these two draws no oval.
                    Select Case szData
                        Case "所有"
                            drawCricleShoyu(sheet, "DO" & iRow, 0)
                        Case "リース"
                            drawCricleShoyu(sheet, "DO" & iRow, 1)
                    End Select

                    ' 規格１
                    szData = "k" & iShubetu & "c17"
                    szData = ModExcel.getItemData(szFname, szData)
                    If szData.Length > 0 Then
                        .Cells(iRow, "DW") = szData
                    End If

                    ' 規格２
                    szData2 = "k" & iShubetu & "c18"
                    szData2 = ModExcel.getItemData(szFname, szData2)
                    If szData2.Length > 0 Then
                        .Cells(iRow, "EV") = szData2
                    End If


                    szData = "k" & iShubetu & "c20"
                    szData = ModExcel.getItemData(szFname, szData)
                    If szData.Length > 0 Then
                        .Cells(iRow, "FR") = szData
                    End If


                    iRow = iRow + 2
                Next
            End With
            Next
            ' Returns to the first page so the activation below shows the start of the form.
            sheet = objExcel.sheets(szsheetName)

            If bVisible = True Then
                Call sheet.activate
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Every failure inside the Try, not only a missing Excel, ends here with this one
            ' message.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try

    End Sub

    '--------------------------------------------------------------------------------------------------------
    ' 丸データをエクセルシートに出力する　20080317
    '   sheet    シート
    '   szRange  開始座標
    '   iIndex   帳票側の種別
    '--------------------------------------------------------------------------------------------------------
    Private Sub drawCricleKosinUmu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)

        Dim x1 As Integer = 0
        Dim y1 As Integer = 0

        'セルサイズ
        With sheet
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top
        End With

        'オフセット
        Select Case iIndex
            ' Offsets from the cell's top-left corner: 27 points right for index 0 and 59 for
            ' index 1, each 5 points down; other indexes get no horizontal offset.
            Case 0  '本体機械
                x1 = x1 + 27
            Case 1  'リース
                x1 = x1 + 32 + 27
        End Select

        ' Draws a 15 × 15 circle.
        Call drawCircleExe(sheet, x1, y1 + 5, 15, 15)

    End Sub


    '--------------------------------------------------------------------------------------------------------
    ' 丸データをエクセルシートに出力する　20080317
    '   sheet    シート
    '   szRange  開始座標
    '   iIndex   帳票側の種別
    '--------------------------------------------------------------------------------------------------------
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)

        Dim x1 As Integer = 0
        Dim y1 As Integer = 0

        'セルサイズ
        With sheet
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top
        End With

        'オフセット
        Select Case iIndex
            ' Index 0 draws at the cell corner; index 1 draws 23 points lower, one oval height
            ' down. Other indexes use the corner too.
            Case 0  '所有
                x1 = x1
            Case 1  'リース
                x1 = x1
                y1 = y1 + 23
        End Select

        ' Draws a 35 × 23 oval.
        Call drawCircleExe(sheet, x1, y1, 35, 23)

    End Sub

    ''' <summary>
    ''' Adds an oval only while the global bgPrintImage is True; otherwise the call does nothing and
    ''' the counter is left alone.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)

        'データを出力

        '楕円
        If bgPrintImage = True Then
            With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Full transparency leaves only the black outline, so the cell text underneath
                ' stays readable.
                .Fill.Transparency = 1
                ' Str puts a leading space before a positive number, which Trim removes; a counter
                ' of 4 gives "KCSHAPE5".
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            ' The counter is shared at module scope, so names keep rising across every page and
            ' call.
            igKousinShpNum = igKousinShpNum + 1
        End If

    End Sub

    ''' <summary>
    ''' Writes the first ten characters of szStr, one per cell, into columns 0, 4, 8, … 36 positions
    ''' from szCol as GetSzCol computes them; cells past the string's end are cleared.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim iStrCol As Integer = 0
        Dim szChar As String = ""
        Dim szSetCol As String = ""
        Dim iSetcolDiff As Integer = 0

        ' An empty string returns at once, so old contents in those ten cells stay.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iSetcolDiff = 0
            For iStrCol = 0 To 9
                If szStr.Length > iStrCol Then
                    szChar = szStr.Substring(iStrCol, 1)
                Else
                    szChar = ""
                End If
                szSetCol = ModExcel.GetSzCol(szCol, iSetcolDiff)
                .cells(iRow, szSetCol).Value = szChar
                iSetcolDiff = iSetcolDiff + 4
            Next
        End With
    End Sub

    ''' <summary>
    ''' Splits a "平成Y年M月" string into a two-character year and month and writes each to two cells,
    ''' four columns apart; "平成5年3月" gives "05" and "03".
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, _
                                    ByVal szStr As String, _
                                    ByVal iRow As Long, _
                                    ByVal szColYear As String, _
                                    ByVal szColMonth As String)
        Dim iStrCol As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        ' Without 年 the year stays empty and the whole string is left for the month search.
        iStrCol = InStr(szStr, "年")
        If iStrCol > 0 Then
            szYear = szStr.Substring(0, iStrCol - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iStrCol)
        End If
        iStrCol = InStr(szStr, "月")
        If iStrCol > 0 Then
            szMonth = szStr.Substring(0, iStrCol - 1)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iStrCol)
        End If

        ' Passing 0 as the second row writes a single row only.
        Call SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        Call SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)

    End Sub

    ''' <summary>
    ''' Writes a valid date's year, month and day as two characters each into the fixed column pairs
    ''' starting at ER, FC and FN.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, _
                                ByVal szStr As String, _
                                ByVal szCol As String, _
                                ByVal iRow As Long)
        Dim iStrCol As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        ' A value that isYukoDate rejects leaves all six cells untouched.
        If ModExcel.isYukoDate(szStr) = True Then

            ' 日付型にすべき値の場合は和暦文字列に変換（DBから取得出来る日付は西暦なので）
            If IsDate(szStr) = True Then
                ' Dates that parse are first rewritten in era form so the 年/月/日 splitting below
                ' finds its markers.
                szStr = getWarekiNoSpace(CDate(szStr))
            End If

            szStr = Trim(szStr)
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            iStrCol = InStr(szStr, "年")
            If iStrCol > 0 Then
                szYear = szStr.Substring(0, iStrCol - 1)
                szYear = Trim(szYear)
                szYear = szYear.PadLeft(2, "0"c)
                szStr = szStr.Substring(iStrCol)
            End If
            iStrCol = InStr(szStr, "月")
            If iStrCol > 0 Then
                szMonth = szStr.Substring(0, iStrCol - 1)
                szMonth = szMonth.PadLeft(2, "0"c)
                szStr = szStr.Substring(iStrCol)
            End If
            iStrCol = InStr(szStr, "日")
            If iStrCol > 0 Then
                szDay = szStr.Substring(0, iStrCol - 1)
                szDay = szDay.PadLeft(2, "0"c)
                szStr = szStr.Substring(iStrCol)
            End If

            Call SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
            Call SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
            Call SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
        End If

    End Sub

    ''' <summary>
    ''' Puts the first iColNum characters of szStr into row iRow1 at columns spaced iColStep apart,
    ''' and the next iColNum into row iRow2 when it is nonzero; with "12345", 2 and 4, row 1 gets
    ''' "1","2", row 2 gets "3","4", and "5" is dropped.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, _
                        ByVal szStr As String, _
                        ByVal szCol As String, _
                        ByVal iRow1 As Long, _
                        ByVal iRow2 As Long, _
                        ByVal iColNum As Long, _
                        ByVal iColStep As Long)
        Dim i As Long
        Dim szData As String
        Dim szRange As String

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szData = Mid(szStr, i, 1)
                Else
                    szData = ""
                End If
                ' Trim turns the row number into text, so the address becomes column letters plus
                ' the row, such as "ER20".
                szRange = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) + Trim(iRow1)
                .Range(szRange).Value = szData
            Next
            ' With Option Strict Off, a nonzero Long counts as True here.
            If iRow2 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szData = Mid(szStr, i + iColNum, 1)
                    Else
                        szData = ""
                    End If
                    szRange = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) + Trim(iRow2)
                    .Range(szRange).Value = szData
                Next
            End If

        End With

    End Sub

    ''' <summary>
    ''' Counts the machines, copies the template once for each page after the first, and returns the
    ''' page count through iNumSheet; sheet is replaced by the last copy.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim szData As String = ""
        Dim szData2 As String = ""

        '必要なシート数を数える
        For i = 0 To &H7FFFFFFF
            szData = "k" & i & "c1"
            If ModExcel.existItemData(szFnameSjis, szData) = False Then Exit For

        Next i
        ' The Double quotient is rounded into the Integer, and the check below raises it when too
        ' small, giving the ceiling: 20 machines give 1, then 2; 38 give 3 directly; 0 gives 0.
        k = i / 15
        If k * 15 < i Then
            k = k + 1
        End If

        '必要ページ数分
        For j = 2 To k

            ' Copies are taken before any data is written, so every page starts from the same
            ' empty template.
            sheet.Copy(after:=sheet)
            szData2 = getSheetName(j - 1)
            ' Waits briefly before looking the new sheet up by name.
            System.Threading.Thread.Sleep(100)

            szData2 = getSheetName(j - 1)
            ' The lookup relies on Excel naming the copy "別表2 (2)", "別表2 (3)" and so on, exactly
            ' as getSheetName builds the names.
            sheet = objExcel.sheets(szData2)

        Next

        ' The count is 0 when there are no machines; the caller still writes one page.
        iNumSheet = k

    End Sub

    '''--------------------------------------------------------------------------------
    ''' <summary>
    '''     複数の検査対象種別分の sheet を取得するのに使用する、
    '''     対象シートのバックテキスト(例：「別表2 (1)」)を得る
    ''' </summary>
    ''' <param name="iSheetNo">シート番号（0 オリジンの整数値）</param>
    ''' <returns>iSheetNo=0 は「別表2」を、iSheetNo>=1は
    ''' 「別表2 (?)」を返す（?は iSheetNo+1）</returns>
    '''--------------------------------------------------------------------------------
    Private Function getSheetName(ByVal iSheetNo As Integer) As String

        Dim szSheetName As String

        ' Page 0 is the template itself; page 2 gives "別表2 (3)".
        If iSheetNo = 0 Then
            szSheetName = szgSheetNameOrg
        Else
            szSheetName = szgSheetNameOrg & " (" & Trim(iSheetNo + 1) & ")"
        End If

        Return szSheetName

    End Function

End Module
