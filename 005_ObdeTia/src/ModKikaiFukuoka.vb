' Fills a template worksheet of an open Excel workbook with items read by key from a temporary
' text file, fifteen entries per sheet. The public routine first counts the numbered entries and
' has the template copied once for each further page of fifteen. It then walks the sheets by the
' names getSheetName predicts, writing the same header block on each and the entry rows below it.
' Ovals are drawn over option cells through drawCircleExe, which depends on the shared
' bgPrintImage flag and advances the shared igKousinShpNum counter to name each shape. Other
' helpers split amounts and dates into one character per cell across spaced columns.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module ModKikaiFukuoka
    ''' <summary>
    ''' Name of the template sheet; the copies are addressed as this name followed by " (2)", " (3)"
    ''' and so on, as built by getSheetName.
    ''' </summary>
    Private Const szgSheetNameOrg As String = "P69別表2（機械、ＩＳＯ）"

    ''' <summary>
    ''' objExcel must already hold a workbook that contains the template sheet; bVisible decides
    ''' whether Excel is shown on the last filled sheet at the end.
    ''' </summary>
    Public Sub FenvovexKikaiExOut福岡(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szTmpFolder As String
        Dim szFnameSjis As String

        szTmpFolder = GetTmpFolder()
        AppendBackslash(szTmpFolder)

        szFnameSjis = szTmpFolder & "tempSjis" & ".txt"
        ' Checked before Excel is touched, so a missing data file leaves the workbook unchanged.
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing

        Dim szItemName As String = ""
        Dim sz1 As String = ""

        Dim iRow As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim iKojinCount As Integer = 0
        Dim iCount As Integer = 0

        Dim szSheetName As String = ""

        Dim szItemData As String = ""
        Dim szgKyokaNo1 As String = ""
        Dim szTokuHan As String = ""

        Try
            sheet = objExcel.sheets(szgSheetNameOrg)
            Call DeleteAddShape(sheet)
            必要なシート数をコピー(szFnameSjis, objExcel, sheet, iCount)
            szSheetName = szgSheetNameOrg
            iSheetNum = 0
            ' An unrecognised or missing value leaves szTokuHan empty, and the number line below
            ' is still written with a blank in its place.
            szItemData = getItemData(szFnameSjis, "tokuHan")
            If szItemData.Length > 0 Then
                Select Case szItemData
                    Case "一般"
                        szTokuHan = "般"
                    Case "特定"
                        szTokuHan = "特"
                    Case "両方"
                        szTokuHan = "般・特"
                    Case Else
                        'nop
                End Select
            End If
            szItemData = getItemData(szFnameSjis, "kyokaNo1")
            If szItemData.Length > 0 Then
                szgKyokaNo1 = szItemData
            End If

            ' Header items are read again on every pass, so each sheet repeats the same header
            ' block. The body runs at least once, so the first sheet is filled even when iCount is
            ' zero.
            Do
                sheet = objExcel.sheets(szSheetName)

                szItemData = getItemData(szFnameSjis, "KyokaNo")
                If szItemData.Length > 0 Then
                    sheet.Cells(10, "EP") = "（　" & szTokuHan & "　－　" & szgKyokaNo1 & "　）第　" & szItemData & "　号"
                End If
                ' Rows 11 to 13 are merged from EP to HG before the address, corporation and name
                ' texts go into EP.
                sheet.Range("EP11:HG11").MergeCells = True
                sheet.Range("EP12:HG12").MergeCells = True
                sheet.Range("EP13:HG13").MergeCells = True

                szItemData = getItemData(szFnameSjis, "adr")
                If szItemData.Length > 0 Then
                    sheet.Cells(11, "EP") = szItemData
                End If
                szItemData = getItemData(szFnameSjis, "corp")
                If szItemData.Length > 0 Then
                    sheet.Cells(12, "EP") = szItemData
                End If
                szItemData = getItemData(szFnameSjis, "daiName")
                If szItemData.Length > 0 Then
                    sheet.Cells(13, "EP") = szItemData
                End If

                ' Each sheet holds fifteen entries on every second row from 20 to 48, and entry
                ' numbers continue across sheets: i = 3 on the second sheet reads items k18… into
                ' row 26.
                iRow = 20
                For i As Integer = 0 To 14
                    iKojinCount = iSheetNum * 15 + i

                    szItemName = "k" & iKojinCount & "c1"
                    szItemData = getItemData(szFnameSjis, szItemName)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "N") = szItemData
                    End If

                    szItemName = "k" & iKojinCount & "c6"
                    szItemData = getItemData(szFnameSjis, szItemName)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "AT") = szItemData
                    End If

                    szItemName = "k" & iKojinCount & "c7"
                    szItemData = getItemData(szFnameSjis, szItemName)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "BT") = szItemData
                    End If

                    szItemName = "k" & iKojinCount & "c15"
                    szItemData = getItemData(szFnameSjis, szItemName)
                    ' Item c15 is shown by an oval in column DI instead of text: the upper
                    ' position for 所有 and 23 points lower for リース. Any other value draws nothing.
                    Select Case szItemData
                        Case "所有"
                            Call drawCricleShoyu(sheet, "DI" & CStr(iRow), 0)
                        Case "リース"
                            Call drawCricleShoyu(sheet, "DI" & CStr(iRow), 1)
                        Case Else
                            'nop
                    End Select

                    szItemName = "k" & iKojinCount & "c17"
                    szItemData = getItemData(szFnameSjis, szItemName)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "DQ") = szItemData
                    End If
                    szItemName = "k" & iKojinCount & "c18"
                    szItemData = getItemData(szFnameSjis, szItemName)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "ES") = szItemData
                    End If
                    szItemName = "k" & iKojinCount & "c20"
                    szItemData = getItemData(szFnameSjis, szItemName)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "FQ") = szItemData
                    End If

                    iRow = iRow + 2
                Next

                iSheetNum = iSheetNum + 1
                ' iCount comes from the copy routine, so the next name from getSheetName should
                ' match a sheet it created.
                If iSheetNum >= iCount Then
                    Exit Do
                End If
                szSheetName = getSheetName(iSheetNum)
            Loop

            ' sheet still refers to the last filled sheet, so that sheet is the one activated.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Any failure during filling ends up here, and cells already written stay in place.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Places a 15 by 15 oval 5 points below the cell's top. It sits 27 points right of the left
    ''' edge for index 0 and 59 for index 1; any other index keeps the left edge.
    ''' </summary>
    Private Sub drawCricleKosinUmu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        Dim xx As Integer = 0
        Dim yy As Integer = 0

        xx = sheet.Range(szRange).Left
        yy = sheet.Range(szRange).Top

        Select Case iIndex
            Case 0
                xx = xx + 27
            Case 1
                xx = xx + 32 + 27

        End Select

        Call drawCircleExe(sheet, xx, yy + 5, 15, 15)
    End Sub

    ''' <summary>
    ''' Draws a 35 by 23 oval at the cell's top-left for index 0, and 23 points lower for index 1.
    ''' </summary>
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        Dim xx As Integer = 0
        Dim yy As Integer = 0

        xx = sheet.Range(szRange).Left
        yy = sheet.Range(szRange).Top

        Select Case iIndex
            Case 0
                xx = xx + 0
            Case 1
                xx = xx + 0
                yy = yy + 23
        End Select

        Call drawCircleExe(sheet, xx, yy, 35, 23)
    End Sub

    ''' <summary>
    ''' Does nothing unless bgPrintImage is set. Each shape is named KCSHAPE plus the shared counter
    ''' plus one, and the counter then advances, so names run KCSHAPE1, KCSHAPE2 and so on while
    ''' nothing else resets it.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        If bgPrintImage = False Then Exit Sub

        Dim shapeNew As Object

        ' Full fill transparency keeps the cell text under it readable.
        shapeNew = sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
        shapeNew.Line.ForeColor.RGB = VB.RGB(0, 0, 0)
        shapeNew.Fill.Transparency = 1
        shapeNew.Name = "KCSHAPE" & VB.Trim(Str(igKousinShpNum + 1))
        shapeNew.Line.Visible = True
        shapeNew = Nothing
        igKousinShpNum += 1
    End Sub

    ''' <summary>
    ''' Writes one character per cell into ten cells four columns apart, starting at szCol and
    ''' positioned by GetSzCol. Shorter strings blank the remaining cells, and characters past the
    ''' tenth are dropped. An empty string writes nothing and leaves earlier contents. Example:
    ''' "12345" fills the first five cells and clears the last five.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim sz As String = ""
        Dim szColFix As String = ""
        Dim iBumpu As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iBumpu = 0
            For i = 0 To 9
                If szStr.Length > i Then
                    sz = szStr.Substring(i, 1)
                Else
                    sz = ""
                End If
                szColFix = GetSzCol(szCol, iBumpu)
                .cells(iRow, szColFix).Value = sz
                iBumpu += 4
            Next
        End With
    End Sub

    ''' <summary>
    ''' Removes a 平成 era name and takes the text before 年 and before 月 as year and month, each
    ''' padded to two characters. Example: "平成 5年3月" gives "05" and "03", each written as two cells
    ''' four columns apart. A missing 年 or 月 leaves that part empty, which blanks its cells.
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""

        szStr = VB.Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = VB.Trim(szStr)

        i = InStr(szStr, "年")
        If i > 0 Then
            ' InStr is 1-based, so i - 1 is the number of characters before 年, and Substring(i)
            ' starts just after it.
            szYear = szStr.Substring(0, i - 1)
            szYear = VB.Trim(szYear)
            szYear = szYear.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "月")
        If i > 0 Then
            szMonth = szStr.Substring(0, i - 1)
            szMonth = szMonth.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        Call SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        Call SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Returns without writing for values isYukoDate rejects. A string that parses as a date is
    ''' first converted by getWarekiNoSpace. 平成 and 令和 are then removed and the parts are split as
    ''' in SetStrColYearMonth. Example: "令和3年4月1日" writes 03, 04 and 01 starting at columns ER, FC
    ''' and FN of iRow.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        If isYukoDate(szStr) = False Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        szStr = VB.Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = VB.Trim(szStr)

        i = InStr(szStr, "年")
        If i > 0 Then
            szYear = szStr.Substring(0, i - 1)
            szYear = VB.Trim(szYear)
            szYear = szYear.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "月")
        If i > 0 Then
            szMonth = szStr.Substring(0, i - 1)
            szMonth = szMonth.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "日")
        If i > 0 Then
            szDay = szStr.Substring(0, i - 1)
            szDay = szDay.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        Call SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Spreads the first iColNum characters of szStr over row iRow1, one cell every iColStep
    ''' columns from szCol. When iRow2 is nonzero, the next iColNum characters go onto row iRow2 in
    ''' the same columns. Positions past the end of the string are cleared. Example: "0304" with
    ''' iColNum 2 and iRow2 0 writes only 0 and 3.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, _
                            ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long = 0
        Dim sz As String = ""
        Dim szColRow As String = ""

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    sz = Mid(szStr, i, 1)
                Else
                    sz = ""
                End If
                ' The cell address joins the column letters from GetSzCol with the row number as
                ' text.
                szColRow = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szColRow).Value = sz
            Next i

            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        sz = Mid(szStr, i + iColNum, 1)
                    Else
                        sz = ""
                    End If
                    szColRow = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szColRow).Value = sz
                Next i
            End If
        End With
    End Sub

    ''' <summary>
    ''' Counts entries by probing k0c1, k1c1 and onward until the first one that is missing, so a
    ''' gap ends the count.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim iCountAll As Integer = 0
        Dim i As Integer = 0
        Dim iNumSheets As Integer = 0

        Dim szItemName As String = ""
        Dim szSheetName As String = ""

        iCountAll = 0

        iCountAll = 0
        Do
            szItemName = "k" & iCountAll & "c1"
            If Not existItemData(szFnameSjis, szItemName) Then
                Exit Do
            End If

            iCountAll = iCountAll + 1
        Loop

        ' Rounds the page count up. For 20 entries, CInt(1.33) is 1, and since 15 < 20 it becomes
        ' 2. For 23, CInt rounds 1.53 to 2 and no step up is needed. Zero entries give zero, and
        ' no copies are made.
        iNumSheets = CInt(iCountAll / 15)
        If iNumSheets * 15 < iCountAll Then
            iNumSheets = iNumSheets + 1
        End If

        For i = 2 To iNumSheets
            ' Each copy is placed after the sheet last fetched, and the new sheet is then looked
            ' up by the name getSheetName predicts, so the next copy follows it.
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(i - 1)
            System.Threading.Thread.Sleep(100)
            szSheetName = getSheetName(i - 1)
            sheet = objExcel.sheets(szSheetName)
        Next

        iNumSheet = iNumSheets
    End Sub

    ''' <summary>
    ''' Maps a zero-based sheet index to its name: 0 gives the template name, 1 the name with "
    ''' (2)", and 2 the name with " (3)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szName As String = ""

        If iSheetNo = 0 Then
            szName = szgSheetNameOrg
        Else
            szName = szgSheetNameOrg & " (" & VB.Trim(CStr(iSheetNo + 1)) & ")"
        End If

        getSheetName = szName
    End Function

End Module
