''' <summary>
''' Fills an Excel construction-machinery form (sheet 建設機械様式) from the key/value file tempSjis.txt
''' in the temp folder, 15 machines per sheet. The public entry point first counts the machine
''' entries and copies the template sheet as many times as needed. It then walks the sheets in
''' order, using getSheetName to match the names Excel gives the copies. On each sheet it writes the
''' header, then the text fields and the oval marks for 15 entries, which are drawn through
''' drawCircleExe and numbered by the shared counter igKousinShpNum. The remaining helpers split
''' year, month or day strings into one character per cell.
''' </summary>
Module ModKikaiKinkiChihouSeibikyoku

    Const szgSheetNameOrg = "建設機械様式"

    Public Sub FenvovexKikaiExOut近畿地方整備局(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFnameSjis As String
        ' Every value below is read by key from this one file through ModExcel.getItemData; if the
        ' file is missing the export stops before Excel is touched.
        szFnameSjis = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "tempSjis.txt"
        If Not System.IO.File.Exists(szFnameSjis) Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        Dim shtOrg As Object = Nothing
        Dim szItem As String = ""
        Dim szRowNow As Integer = 0
        Dim Kikaikosu As Integer = 0
        Dim el As Integer = 0
        Dim iNumSheet As Integer = 0
        Dim szSheetName As String = ""
        Dim szKikaiShurui As String = ""
        Dim szItemSookeiYear As String = ""
        Dim szItemSookeiMonth As String = ""
        Dim tmp_sheet As Object
        ' The Japanese calendar makes the "g" and "y" format specifiers below print the era name
        ' and the year within that era, not the Gregorian year.
        Dim CultJp As New System.Globalization.CultureInfo("ja-JP", False)
        CultJp.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
        Try
            ' The template is passed to ModExcel.DeleteAddShape before any copies are made, so
            ' each copy starts from the sheet as it is after that call.
            shtOrg = objExcel.sheets(szgSheetNameOrg)
            ModExcel.DeleteAddShape(shtOrg)

            必要なシート数をコピー(szFnameSjis, objExcel, shtOrg, iNumSheet)
            ' By this point the copy step has set iNumSheet to the number of sheets needed.
            ' Filling starts again from the template itself, which is sheet index 0.
            szSheetName = szgSheetNameOrg

            ' Kikaikosu is the sheet index here, not a machine count. The exit test comes after a
            ' sheet is filled, so the template is always filled, even when iNumSheet is 0 because
            ' no k0c1 key exists.
            Kikaikosu = 0
            While True
                shtOrg = objExcel.sheets(szSheetName)
                tmp_sheet = shtOrg
                ' Shrinks text to fit the cells of the entry area, which starts at row 10 and sits
                ' two rows per entry.
                tmp_sheet.Range("B10:J38").ShrinkToFit = True
                'All sheet
                Dim szItemAdr As String = ""
                Dim szItemCorp As String = ""
                Dim szItemDai As String = ""
                ' The header values are reread and rewritten on every sheet, so each copy carries
                ' the same header.
                szItemAdr = ModExcel.getItemData(szFnameSjis, "adr")
                szItemCorp = ModExcel.getItemData(szFnameSjis, "corp")
                szItemDai = ModExcel.getItemData(szFnameSjis, "daiName")
                ' H2 is written only when the corporation value is non-empty. Address, corporation
                ' and daiName then go on three lines of one cell.
                If szItemCorp.Length > 0 Then
                    tmp_sheet.Cells(2, "H") = szItemAdr & vbCrLf & szItemCorp & vbCrLf & szItemDai
                End If
                szItem = ModExcel.getItemData(szFnameSjis, "Kimatubi")
                If szItem.Length > 0 Then
                    ' A Kimatubi value that is not a parseable date is skipped silently and leaves
                    ' C5 as it was.
                    If IsDate(szItem) Then
                        Dim szKimatubi As Date = CDate(szItem)
                        tmp_sheet.Cells(5, "C") = "審査基準日：　" & szKimatubi.ToString("g y 年 M 月 d 日", CultJp)
                    End If
                End If

                ' Entries use two rows each, starting at row 10. el is the global machine index:
                ' on the second sheet (Kikaikosu 1) at j=3, el is 18, the keys are k18c1 and so
                ' on, A16 shows 19, and the entry row is 10+2*3=16.
                szRowNow = 10
                For j As Integer = 0 To 14
                    el = Kikaikosu * 15 + j
                    szItem = "k" & el & "c1"
                    szItem = ModExcel.getItemData(szFnameSjis, szItem)
                    szKikaiShurui = szItem
                    ' The sequence number is written only when the kind field c1 has a value. The
                    ' other columns are still filled from their own keys, even when c1 is empty.
                    If szItem.Length > 0 Then
                        tmp_sheet.Cells(szRowNow, "A") = CStr(el + 1)
                        ' Kinds map onto a grid inside column C: four choices in the upper band
                        ' (iTopIndex 0) and five in the lower band (iTopIndex 1). A kind not
                        ' listed gets no mark.
                        Select Case szKikaiShurui
                            Case "ショベル系掘削機"
                                AddCricleShurui(shtOrg, szRowNow, 0, 0)
                            Case "トラクターショベル"
                                AddCricleShurui(shtOrg, szRowNow, 1, 0)
                            Case "ブルドーザー"
                                AddCricleShurui(shtOrg, szRowNow, 2, 0)
                            Case "モーターグレーダー"
                                AddCricleShurui(shtOrg, szRowNow, 3, 0)
                            Case "移動式クレーン"
                                AddCricleShurui(shtOrg, szRowNow, 0, 1)
                            Case "ダンプ車"
                                AddCricleShurui(shtOrg, szRowNow, 1, 1)
                            Case "高所作業車"
                                AddCricleShurui(shtOrg, szRowNow, 2, 1)
                            Case "締固め用機械"
                                AddCricleShurui(shtOrg, szRowNow, 3, 1)
                            Case "解体用機械"
                                AddCricleShurui(shtOrg, szRowNow, 4, 1)
                        End Select
                    End If

                    ' Fields c6 to c9 go unchanged into columns D to G of the entry's first row.
                    ' Empty values leave the cell untouched.
                    szItem = "k" & el & "c6"
                    szItem = ModExcel.getItemData(szFnameSjis, szItem)
                    If szItem.Length > 0 Then
                        tmp_sheet.Cells(szRowNow, "D") = szItem
                    End If
                    szItem = "k" & el & "c7"
                    szItem = ModExcel.getItemData(szFnameSjis, szItem)
                    If szItem.Length > 0 Then
                        tmp_sheet.Cells(szRowNow, "E") = szItem
                    End If
                    szItem = "k" & el & "c8"
                    szItem = ModExcel.getItemData(szFnameSjis, szItem)
                    If szItem.Length > 0 Then
                        tmp_sheet.Cells(szRowNow, "F") = szItem
                    End If
                    szItem = "k" & el & "c9"
                    szItem = ModExcel.getItemData(szFnameSjis, szItem)
                    If szItem.Length > 0 Then
                        tmp_sheet.Cells(szRowNow, "G") = szItem
                    End If
                    ' Year (c17) and month (c18) are read before the ownership value because only
                    ' the matching ownership branch writes them.
                    szItem = "k" & el & "c17"
                    szItemSookeiYear = ModExcel.getItemData(szFnameSjis, szItem)
                    szItem = "k" & el & "c18"
                    szItemSookeiMonth = ModExcel.getItemData(szFnameSjis, szItem)
                    szItem = "k" & el & "c15"
                    szItem = ModExcel.getItemData(szFnameSjis, szItem)
                    ' Ownership picks one of the entry's two rows. 自社所有 circles H on the first row
                    ' and writes only the year. リース circles H on the second row and writes year
                    ' and month there. Any other value draws and writes nothing.
                    Select Case szItem
                        Case "自社所有"
                            drawCricleShoyu(shtOrg, "H" & CStr(szRowNow))
                            If szItemSookeiYear.Length > 0 Then
                                tmp_sheet.Cells(szRowNow, "I") = szItemSookeiYear
                            End If
                        Case "リース"
                            drawCricleShoyu(shtOrg, "H" & CStr(szRowNow + 1))
                            If szItemSookeiYear.Length > 0 Then
                                tmp_sheet.Cells(szRowNow + 1, "I") = szItemSookeiYear
                            End If
                            If szItemSookeiMonth.Length > 0 Then
                                tmp_sheet.Cells(szRowNow + 1, "J") = szItemSookeiMonth
                            End If
                    End Select
                    szItem = "k" & el & "c21"
                    szItem = ModExcel.getItemData(szFnameSjis, szItem)
                    If szItem.Length > 0 Then
                        tmp_sheet.Cells(szRowNow, "K") = szItem
                        tmp_sheet.Range("K" & szRowNow).HorizontalAlignment = xlCenter
                    End If

                    ' Fifteen entries at two rows each cover rows 10 to 39 of every sheet.
                    szRowNow = szRowNow + 2
                Next

                Kikaikosu = Kikaikosu + 1
                If Kikaikosu >= iNumSheet Then
                    Exit While
                End If
                ' The next sheet name follows Excel's copy naming, for example index 1 gives
                ' "建設機械様式 (2)".
                szSheetName = getSheetName(Kikaikosu)
            End While
            tmp_sheet = Nothing
            ' shtOrg still refers to the last sheet filled, so that sheet is the one activated
            ' when Excel is shown.
            If bVisible Then
                shtOrg.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Draws a kind mark inside column C of row iExRow. With a C width of 200, an upper-band mark
    ''' is 50 wide and index 2 starts 100 points in. A lower-band mark is 40 wide, index 4 starts
    ''' 160 points in, and it is shifted down by the row's own height.
    ''' </summary>
    Private Sub AddCricleShurui(ByRef sheet As Object, ByVal iExRow As Integer, ByVal iLeftIndex As Integer, ByVal iTopIndex As Integer)
        Dim szSheetPos As String = "C" & CStr(iExRow)
        Dim myTop As Integer = 0
        Dim myLeft As Integer = 0
        Dim myWidth As Integer = 0
        Dim myHeight As Integer = 0

        With sheet
            If iTopIndex = 0 Then
                myWidth = CInt(.Range(szSheetPos).Width / 4)
            Else
                myWidth = CInt(.Range(szSheetPos).Width / 5)
            End If
            myHeight = CInt(.Range(szSheetPos).Height)
            myLeft = CInt(.Range(szSheetPos).Left + iLeftIndex * myWidth)
            myTop = CInt(.Range(szSheetPos).Top + iTopIndex * myHeight)
        End With
        drawCircleExe(sheet, myLeft, myTop, myWidth, myHeight)
    End Sub

    ''' <summary>
    ''' Draws nothing unless the global bgPrintImage is set. Each oval has a black outline and a
    ''' fully transparent fill, and is named KCSHAPE plus the next value of igKousinShpNum, so
    ''' shapes get consecutive numbered names across all sheets.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        Dim shpToru As Object
        If bgPrintImage Then
            shpToru = sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
            shpToru.Line.ForeColor.RGB = RGB(0, 0, 0)
            shpToru.Fill.Transparency = 1
            shpToru.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            shpToru.Line.Visible = True
            shpToru = Nothing
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub
    ''' <summary>
    ''' Circles the whole cell given by an address string such as "H12". The Double positions are
    ''' converted implicitly to Integer.
    ''' </summary>
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String)
        Dim myPosX As Integer = 0
        Dim myPosY As Integer = 0
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0

        With sheet
            myPosX = .Range(szRange).Left
            myPosY = .Range(szRange).Top
            x1 = .range(szRange).width
            y1 = .range(szRange).height
        End With

        drawCircleExe(sheet, myPosX, myPosY, x1, y1)
    End Sub

    ''' <summary>
    ''' Writes up to ten characters of szStr, one per cell, every fourth column starting at szCol,
    ''' and blanks the positions beyond the string's length. An empty string returns at once, so
    ''' earlier cell values are not cleared.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim strNow As String = ""
        Dim szNowCol As String = ""
        Dim iCount As Integer = 0
        Const iColStep As Integer = 4
        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            iCount = 0
            For i = 0 To 9
                If szStr.Length > i Then
                    strNow = szStr.Substring(i, 1)
                Else
                    strNow = ""
                End If
                szNowCol = GetSzCol(szCol, iCount)
                .cells(iRow, szNowCol).Value = strNow
                iCount += iColStep
            Next
        End With
    End Sub

    ''' <summary>
    ''' Strips 平成, then splits at 年 and 月 and pads each part to two digits, so "平成 5年12月" gives year
    ''' "05" and month "12". A missing marker leaves that part empty, which blanks its cells.
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim intNow As Integer = 0
        Dim syYear As String = ""
        Dim szMonth As String = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        intNow = InStr(szStr, "年")
        If intNow > 0 Then
            syYear = szStr.Substring(0, intNow - 1)
            syYear = Trim(syYear)
            syYear = syYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(intNow)
        End If
        intNow = InStr(szStr, "月")
        If intNow > 0 Then
            szMonth = szStr.Substring(0, intNow - 1)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(intNow)
        End If
        SetStrCol(sheet, syYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)
    End Sub


    ''' <summary>
    ''' Accepts only values that pass isYukoDate. Parseable dates are first rewritten by
    ''' getWarekiNoSpace, and then 年, 月 and 日 are split as in SetStrColYearMonth. Year, month and
    ''' day always go to the fixed columns ER, FC and FN; for example "令和3年4月1日" writes 03, 04 and
    ''' 01.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim syYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""
        If Not isYukoDate(szStr) Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        i = InStr(szStr, "年")
        If i > 0 Then
            syYear = szStr.Substring(0, i - 1)
            syYear = Trim(syYear)
            syYear = syYear.PadLeft(2, "0"c)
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
        SetStrCol(sheet, syYear, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Each part is placed iColStep columns apart, starting at szCol, through ModExcel.GetSzCol. A
    ''' non-zero iRow2 takes characters iColNum+1 onward at the same columns, so "0512" with iColNum
    ''' 2 puts "05" on iRow1 and "12" on iRow2. Characters beyond 2*iColNum are dropped.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        '指定行の指定文字列を１文字づつ指定列数で横に並べる
        Dim strNow As String
        Dim iCount As Long
        Dim szNowCol As String

        With sheet
            For iCount = 1 To iColNum
                If Len(szStr) >= iCount Then
                    strNow = Mid(szStr, iCount, 1)
                Else
                    strNow = ""
                End If
                szNowCol = ModExcel.GetSzCol(szCol, (iCount - 1) * iColStep) & Trim(iRow1)
                .Range(szNowCol).Value = strNow
            Next

            If iRow2 Then
                For iCount = 1 To iColNum
                    If Len(szStr) >= iCount + iColNum Then
                        strNow = Mid(szStr, iCount + iColNum, 1)
                    Else
                        strNow = ""
                    End If
                    szNowCol = ModExcel.GetSzCol(szCol, (iCount - 1) * iColStep) & Trim(iRow2)
                    .Range(szNowCol).Value = strNow
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Counts entries as consecutive k{n}c1 keys from 0; the count stops at the first missing
    ''' index. The count is rounded up to whole sheets of 15, so 20 entries need 2 sheets. Each copy
    ''' is placed after the previous one and then looked up by name, which keeps the copies in index
    ''' order. The caller's sheet argument ends up as the last copy.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim iNo As Integer = 0
        Dim iCount As Integer = 0
        Dim Kikaikosu As Integer = 0
        Dim szKikaiKosu As String = ""
        Dim szSheetName As String = ""
        iNo = 0
        iNo = 0
        Do
            szKikaiKosu = "k" & iNo & "c1"
            If Not ModExcel.existItemData(szFnameSjis, szKikaiKosu) Then
                Exit Do
            End If
            iNo += 1
        Loop

        ' The result of / is a Double, and assigning it to an Integer rounds it. The check below
        ' then raises the result to the true ceiling: 22 gives 1.47, rounded to 1, then raised to
        ' 2, while 23 rounds straight to 2.
        Kikaikosu = iNo / 15
        If Kikaikosu * 15 < iNo Then
            Kikaikosu = Kikaikosu + 1
        End If
        For iCount = 2 To Kikaikosu
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(iCount - 1)
            Threading.Thread.Sleep(100)
            szSheetName = getSheetName(iCount - 1)
            sheet = objExcel.sheets(szSheetName)
        Next
        iNumSheet = Kikaikosu
        Return
    End Sub

    ''' <summary>
    ''' Index 0 is the template itself. Any other index n gives the name Excel assigns to the n-th
    ''' copy, "建設機械様式 (n+1)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            Return szgSheetNameOrg
        Else
            Return "建設機械様式" & " (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function

End Module
