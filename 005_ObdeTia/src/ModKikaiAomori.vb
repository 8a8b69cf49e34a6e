''' <summary>
''' Fills an open Excel workbook's construction-machinery holdings sheet from a temporary item file
''' read through ModExcel.getItemData, with 15 machines per sheet. The entry point first counts the
''' entries and copies the template sheet so that each group of 15 has its own sheet. It then walks
''' those sheets in order, using the names getSheetName produces, and writes text cells and draws
''' ownership circles. Circles go through drawCircleExe, which draws only when ModMain.bgPrintImage
''' is set and advances the shared counter ModMain.igKousinShpNum. The remaining helpers split era
''' dates or strings into one character per cell.
''' </summary>
Module ModKikaiAomori
    Private Const szgSheetNameOrg As String = "建設機械の保有状況表"

    ''' <summary>
    ''' Entry point; objExcel must already hold a workbook containing the template sheet. Any error
    ''' from Excel or the data file lands in the single Catch, which shows one generic message and
    ''' leaves the workbook partly filled.
    ''' </summary>
    Public Sub FenvovexKikaiExOut青森(ByRef objExcel As Object, ByVal bVisible As Boolean)

        Dim szFname As String
        szFname = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFname)
        szFname = szFname & "tempSjis.txt"

        'テンポラリーデータファイルの有無チェック
        If System.IO.File.Exists(szFname) = False Then
            MsgBox("ファイルがありません（" & szFname & "）", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szWork As String = ""
        Dim szWork2 As String = ""
        Dim irow As Integer = 0
        Dim iSheetList As Integer = 0
        Dim iSerial As Integer = 0
        Dim iNumSheet As Integer = 0
        Dim szSheetName As String = ""

        ' A ja-JP culture with the Japanese calendar makes the "g y" format print the era name and
        ' the year within that era instead of the Gregorian year.
        Dim oJc As New System.Globalization.CultureInfo("ja-JP", False)
        oJc.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try

            sheet = objExcel.sheets(szgSheetNameOrg)

            ' Shapes are cleared before the template is copied, so the copies start without
            ' circles from an earlier run.
            ModExcel.DeleteAddShape(sheet)

            必要なシート数をコピー(szFname, objExcel, sheet, iNumSheet)
            szSheetName = szgSheetNameOrg
            iSheetList = 0

            Do
                sheet = objExcel.sheets(szSheetName)
                sheet.Range("B6:I35").ShrinkToFit = True

                ' The same closing date goes into C3 of every sheet; a value that IsDate rejects
                ' leaves C3 as the template has it.
                szWork = ModExcel.getItemData(szFname, "Kimatubi")
                If szWork.Length > 0 Then
                    If IsDate(szWork) Then
                        Dim dt As Date = Now
                        dt = CType(szWork, Date)
                        sheet.Cells(3, "C") = (dt.ToString("g y 年 M 月 d 日", oJc))
                    End If
                End If

                ' Each machine takes two rows, so the 15 entries land on rows 6, 8, ... 34, all
                ' inside the B6:I35 range shrunk to fit above.
                irow = 6
                For i As Integer = 0 To 14
                    ' Item numbers continue across sheets: the second sheet (iSheetList 1) reads
                    ' k15 to k29.
                    iSerial = iSheetList * 15 + i

                    szWork = "k" & CType(iSerial, String) & "c1"
                    szWork = ModExcel.getItemData(szFname, szWork)
                    If szWork.Length > 0 Then
                        sheet.Cells(irow, "B") = szWork
                    End If

                    szWork = "k" & CType(iSerial, String) & "c8"
                    szWork = ModExcel.getItemData(szFname, szWork)
                    If szWork.Length > 0 Then
                        sheet.Cells(irow, "C") = szWork
                    End If

                    szWork = "k" & CType(iSerial, String) & "c9"
                    szWork = ModExcel.getItemData(szFname, szWork)
                    If szWork.Length > 0 Then
                        sheet.Cells(irow, "D") = szWork
                    End If

                    szWork = "k" & CType(iSerial, String) & "c15"
                    szWork = ModExcel.getItemData(szFname, szWork)
                    ' Ownership is shown by circling one of two printed choices in column E: owned
                    ' at the cell's top, lease 15 points lower; any other value draws nothing.
                    Select Case szWork
                        Case "所有"
                            drawCricleShoyu(sheet, "E" & CType(irow, String), 0)
                        Case "リース"
                            drawCricleShoyu(sheet, "E" & CType(irow, String), 1)
                    End Select

                    szWork = "k" & CType(iSerial, String) & "c17"
                    szWork = ModExcel.getItemData(szFname, szWork)
                    ' Unlike the other columns, F is written even when empty, so template text
                    ' there is overwritten with a blank.
                    sheet.Cells(irow, "F") = szWork

                    szWork2 = "k" & CType(iSerial, String) & "c18"
                    szWork2 = ModExcel.getItemData(szFname, szWork2)
                    If szWork2.Length > 0 Then
                        sheet.Cells(irow, "H") = szWork2
                    End If

                    szWork = "k" & CType(iSerial, String) & "c20"
                    szWork = ModExcel.getItemData(szFname, szWork)
                    If szWork.Length > 0 Then
                        sheet.Cells(irow, "I") = szWork
                    End If

                    irow = irow + 2
                Next

                iSheetList = iSheetList + 1

                ' iSheetList counts sheets already filled; after the last one the loop stops
                ' before asking for a sheet name that was never created.
                If iSheetList >= iNumSheet Then
                    Exit Do
                End If

                szSheetName = getSheetName(iSheetList)
            Loop

            ' sheet still refers to the last sheet filled, so that is the one brought to the
            ' front.
            If bVisible = True Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' iIndex 0 puts the 15-point circle at the cell's top, 1 puts it 15 points lower; x is shifted
    ''' 3 points right of the cell's left edge.
    ''' </summary>
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        Dim x As Integer = 0
        Dim y As Integer = 0

        x = sheet.Range(szRange).Left + 3
        y = sheet.Range(szRange).Top

        Select Case iIndex
        Case 0
            y = y
        Case 1
            y = y + 15
        End Select

        drawCircleExe(sheet, x, y, 15, 15)
    End Sub

    ''' <summary>丸を描く処理（共通処理）</summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        If ModMain.bgPrintImage = True Then
            With sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                .Fill.Transparency = 1
                .Name = "KCSHAPE" & Trim(Str(ModMain.igKousinShpNum + 1))
                .Line.Visible = True
            End With
            ModMain.igKousinShpNum = ModMain.igKousinShpNum + 1
        End If
    End Sub

    ''' <summary>
    ''' Writes the first 10 characters of szStr one per cell along row iRow, stepping 4 columns each
    ''' time from szCol, and blanks positions past the string's end; "123" fills three cells and
    ''' clears the other seven.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szColWk As String = ""
        Dim iColCount As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iColCount = 0
            For i = 0 To 9
                If szStr.Length > i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                szColWk = ModExcel.GetSzCol(szCol, iColCount)
                .cells(iRow, szColWk).Value = szChar

                iColCount = iColCount + 4
            Next
        End With
    End Sub

    ''' <summary>
    ''' Strips the era prefix, then takes the text before 年 and before 月 and pads each to two
    ''' digits: "平成 5年4月" gives "05" and "04". Without a 年 marker the year stays empty and its cells
    ''' are cleared.
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        i = InStr(szStr, "年")
        If i > 0 Then
            szYear = szStr.Substring(0, i - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, CType("0", Char))
            szStr = szStr.Substring(i)
        End If
        i = InStr(szStr, "月")
        If i > 0 Then
            szMonth = szStr.Substring(0, i - 1)
            szMonth = szMonth.PadLeft(2, CType("0", Char))
            szStr = szStr.Substring(i)
        End If

        SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Only values that ModExcel.isYukoDate accepts are written; otherwise the year, month and day
    ''' cells keep their old content.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        If ModExcel.isYukoDate(szStr) = True Then

            If IsDate(szStr) Then
                ' A value that parses as a date is first turned into era text, so Gregorian input
                ' ends up split the same way as text already in era form.
                szStr = ModDateCommon.getWarekiNoSpace(CType(szStr, Date))
            End If
            szStr = Trim(szStr)
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            i = InStr(szStr, "年")
            If i > 0 Then
                szYear = szStr.Substring(0, i - 1)
                szYear = Trim(szYear)
                szYear = szYear.PadLeft(2, CType("0", Char))
                szStr = szStr.Substring(i)
            End If
            i = InStr(szStr, "月")
            If i > 0 Then
                szMonth = szStr.Substring(0, i - 1)
                szMonth = szMonth.PadLeft(2, CType("0", Char))
                szStr = szStr.Substring(i)
            End If
            i = InStr(szStr, "日")
            If i > 0 Then
                szDay = szStr.Substring(0, i - 1)
                szDay = szDay.PadLeft(2, CType("0", Char))
                szStr = szStr.Substring(i)
            End If

            ' Year, month and day always go to fixed columns starting at ER, FC and FN, two cells
            ' each, 4 columns apart.
            SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
            SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
            SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)

        End If

    End Sub

    ''' <summary>
    ''' Characters 1..iColNum go to row iRow1 in the columns ModExcel.GetSzCol gives for offsets 0,
    ''' iColStep, 2*iColStep...; if iRow2 is nonzero, the next iColNum characters go to the same
    ''' columns on iRow2. Missing characters write blanks, so a short string clears the cells left
    ''' over.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim iCount As Long = 0
        Dim szWarekiChar As String = ""
        Dim szCell As String

        With sheet
            For iCount = 1 To iColNum
                If Len(szStr) >= iCount Then
                    szWarekiChar = Mid(szStr, CType(iCount, Integer), 1)
                Else
                    szWarekiChar = ""
                End If

                szCell = ModExcel.GetSzCol(szCol, (iCount - 1) * iColStep) & Trim(CType(iRow1, String))
                .Range(szCell).Value = szWarekiChar
            Next

            If iRow2 <> 0 Then
                For iCount = 1 To iColNum
                    If Len(szStr) >= iCount + iColNum Then
                        szWarekiChar = Mid(szStr, CType(iCount + iColNum, Integer), 1)
                    Else
                        szWarekiChar = ""
                    End If

                    szCell = ModExcel.GetSzCol(szCol, (iCount - 1) * iColStep) & Trim(CType(iRow2, String))
                    .Range(szCell).Value = szWarekiChar
                Next
            End If
        End With
    End Sub

    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim iCount As Integer = 0
        Dim szItemName As String = ""
        Dim szSheetName As String = ""

        '個数
        i = 0
        ' Counting stops at the first index with no kNc1 item, so entries after a gap are not
        ' counted or printed.
        Do
            szItemName = "k" & CType(i, String) & "c1"
            If ModExcel.existItemData(szFnameSjis, szItemName) = False Then
                Exit Do
            End If
            i = i + 1
        Loop
        ' Rounds the entry count up to whole sheets of 15: 20 entries gives 1 from the division,
        ' and because 15 < 20 it becomes 2; 23 entries already rounds to 2.
        iNumSheet = CType(i / 15, Integer)
        If iNumSheet * 15 < i Then
            iNumSheet = iNumSheet + 1
        End If

        For iCount = 2 To iNumSheet
            ' Each copy is placed after the current sheet and then becomes the current sheet, so
            ' the copies follow in order; the fill loop later looks them up by the names
            ' getSheetName returns.
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(iCount - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(iCount - 1)
            sheet = objExcel.sheets(szSheetName)
        Next

    End Sub

    ''' <summary>
    ''' Sheet 0 is the template itself; sheet n is the template name followed by " (n+1)", so index
    ''' 1 gives the name ending in " (2)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = "建設機械の保有状況表" & " (" & Trim(CType(iSheetNo + 1, String)) & ")"
        End If
    End Function

End Module
