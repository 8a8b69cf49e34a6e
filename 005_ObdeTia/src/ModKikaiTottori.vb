''' <summary>
''' Fills an Excel equipment-survey template sheet with data read from the text file tempSjis.txt in
''' the temp folder, fifteen records per sheet. The entry routine counts records by probing keys of
''' the form "k&lt;row&gt;c1", copies the template once for each extra page, then visits the pages
''' in order by name and writes eleven fields per record into columns B to L. getSheetName supplies
''' the page names for both the copying and the filling, so the two must agree. The oval-drawing and
''' per-character cell helpers rely on the shared bgPrintImage flag and the igKousinShpNum counter,
''' and the entry routine calls none of them.
''' </summary>
Module ModKikaiTottori
    ''' <summary>
    ''' Name of the template sheet, which is also page 0; getSheetName builds every other page name
    ''' from it.
    ''' </summary>
    Const szgSheetNameOrg As String = "機械設備等調書"

    ''' <summary>
    ''' objExcel is late-bound and must expose sheets and visible. If the template sheet is absent,
    ''' the lookup throws and only the generic error message appears.
    ''' </summary>
    Public Sub FenvovexKikaiExOut鳥取(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFName As String
        szFName = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szFName)
        szFName = szFName & "tempSjis.txt"
        ' A missing data file stops the routine before Excel is touched.
        If Not System.IO.File.Exists(szFName) Then
            MsgBox("ファイルがありません（" & szFName & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szItem As String
        Dim szItemData As String
        Dim iRow As Integer
        Dim iPageW As Integer
        Dim iItem As Integer
        Dim iNumSheet As Integer
        Dim szSheet As String
        Try
            sheet = objExcel.sheets(szgSheetNameOrg)
            ' This runs on the template before any copying, so whatever it changes on the sheet is
            ' carried into every copy.
            ModExcel.DeleteAddShape(sheet) '２００４／６／１５
            必要なシート数をコピー(szFName, objExcel, sheet, iNumSheet) 'テンプテートシートを例の数に応じてコピー
            szSheet = szgSheetNameOrg
            iPageW = 0
            ' The body runs at least once, so page 0 is visited even when no records were counted
            ' and iNumSheet is 0.
            Do
                sheet = objExcel.sheets(szSheet)
                sheet.Range("A7:L21").ShrinkToFit = True

                iRow = 7
                ' Page p holds records p*15 through p*15+14 in rows 7 to 21, the same block that
                ' gets ShrinkToFit. For example, page 2 covers records 30 to 44.
                For iItem = iPageW * 15 To iPageW * 15 + 14
                    szItem = "k" & iItem & "c1"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    ' An empty value skips the write, so the template's existing cell content
                    ' stays in place.
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "B") = szItemData
                    End If

                    szItem = "k" & iItem & "c6"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "C") = szItemData
                    End If
                    szItem = "k" & iItem & "c7"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "D") = szItemData
                    End If
                    szItem = "k" & iItem & "c8"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "E") = szItemData
                    End If
                    szItem = "k" & iItem & "c9"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "F") = szItemData
                    End If
                    szItem = "k" & iItem & "c10"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "G") = szItemData
                    End If
                    ' The source field numbers jump from c10 to c16, and later from c18 to c20.
                    ' Only the fields listed here reach the sheet.
                    szItem = "k" & iItem & "c16"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "H") = szItemData
                    End If

                    szItem = "k" & iItem & "c17"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "I") = szItemData
                    End If
                    szItem = "k" & iItem & "c18"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "J") = szItemData
                    End If
                    szItem = "k" & iItem & "c20"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "K") = szItemData
                    End If
                    szItem = "k" & iItem & "c21"
                    szItemData = ModExcel.getItemData(szFName, szItem)
                    If szItemData.Length > 0 Then
                        sheet.Cells(iRow, "L") = szItemData
                    End If
                    iRow = iRow + 1

                Next
                iPageW = iPageW + 1
                If iPageW >= iNumSheet Then
                    Exit Do
                End If
                ' Page 1 maps to "機械設備等調書 (2)", the name Excel gives the first copy of the
                ' template.
                szSheet = getSheetName(iPageW)
            Loop
            ' The sheet variable still holds the last page filled, so that page is the one shown.
            If bVisible = True Then
                sheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' Every failure gets this same message, and any pages already written stay as they
            ' are.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' The oval's x position is offset from the cell's left edge: index 0 adds 27 and index 1 adds
    ''' 59, while any other index adds nothing. For example, a cell at Left 100 with index 1 draws a
    ''' 15x15 oval at x 159, y Top+5.
    ''' </summary>
    Private Sub drawCricleKosinUmu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)

        '２００４／８／２７
        '更新有 更新無 無断増 誤操作の赤丸描画
        'szRangeは、セル位置（表示開始位置）
        Dim X1 As Integer
        Dim Y1 As Integer
        With sheet
            X1 = .Range(szRange).Left
            Y1 = .Range(szRange).Top
        End With

        Select Case iIndex
            Case 0
                X1 = X1 + 27
            Case 1
                X1 = X1 + 32 + 27
        End Select

        drawCircleExe(sheet, X1, Y1 + 5, 15, 15)
    End Sub

    ''' <summary>
    ''' Same scheme with a wider 30x15 oval: index 0 adds 12 to the cell's left edge and index 1
    ''' adds 42.
    ''' </summary>
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)

        '所有形態　の赤丸描画
        'szRangeは、セル位置（表示開始位置）
        Dim X1 As Integer
        Dim Y1 As Integer
        With sheet
            X1 = .Range(szRange).Left
            Y1 = .Range(szRange).Top
        End With

        Select Case iIndex
            Case 0
                X1 = X1 + 12
            Case 1
                X1 = X1 + 30 + 12
        End Select

        drawCircleExe(sheet, X1, Y1 + 5, 30, 15)
    End Sub

    ''' <summary>
    ''' Nothing is drawn unless bgPrintImage is set, and the shared counter advances only when a
    ''' shape is added.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        Dim obj As Object
        If bgPrintImage = True Then

            ' Transparency 1 leaves only its outline visible.
            obj = sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
            obj.Line.ForeColor.RGB = RGB(0, 0, 0)
            obj.Fill.Transparency = 1
            ' Str gives a leading space for positive numbers, which Trim removes. With the counter
            ' at 4, the shape is named "KCSHAPE5".
            obj.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            obj.Line.Visible = True
            obj = Nothing
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

    ''' <summary>
    ''' Characters 0 to 9 of szStr go, one per cell, into columns at offsets 0, 4, …, 36 from szCol.
    ''' Positions past the string's end are cleared, and characters after the tenth are dropped.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer
        Dim sz As String
        Dim sznCol As String
        Dim iIdx As Integer

        '金額右詰１～１０桁まで
        If szStr.Length = 0 Then Exit Sub

        With sheet
            iIdx = 0
            For i = 0 To 9
                If szStr.Length > i Then
                    sz = szStr.Substring(i, 1)
                Else
                    sz = ""
                End If
                sznCol = ModExcel.GetSzCol(szCol, iIdx)
                .cells(iRow, sznCol).Value = sz
                iIdx = iIdx + 4
            Next
        End With
    End Sub

    ''' <summary>
    ''' Era names are removed, then the text is split at 年 and 月. For example, "令和 5年12月" gives year
    ''' "05" and month "12", each written two characters wide with a column step of 4. If 年 is
    ''' absent, the year is left blank and the month is parsed from the whole string.
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim iIdx As Integer
        Dim szYear As String
        Dim szMonth As String

        szYear = ""
        szMonth = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        '年
        iIdx = InStr(szStr, "年")
        If iIdx > 0 Then
            ' InStr is 1-based, so iIdx-1 is the number of characters before 年, and
            ' Substring(iIdx) starts just after it.
            szYear = szStr.Substring(0, iIdx - 1)
            szYear = Trim(szYear)
            ' PadLeft never truncates. A three-digit value keeps all three characters, but
            ' SetStrCol writes only the first two.
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iIdx)
        End If

        '月
        iIdx = InStr(szStr, "月")
        If iIdx > 0 Then
            szMonth = szStr.Substring(0, iIdx - 1)
            szMonth = Trim(szMonth)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iIdx)
        End If

        SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Output happens only when isYukoDate accepts the string; otherwise no cell is written. Year,
    ''' month and day always go to columns ER, FC and FN, two characters each.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim iIdx As Integer
        Dim szYear As String
        Dim szMonth As String
        Dim szDay As String
        szYear = ""
        szMonth = ""
        szDay = ""

        If ModExcel.isYukoDate(szStr) = True Then
            If IsDate(szStr) Then
                szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
            End If
            '年
            szStr = Trim(szStr)
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            iIdx = InStr(szStr, "年")
            If iIdx > 0 Then
                szYear = szStr.Substring(0, iIdx - 1)
                szYear = Trim(szYear)
                szYear = szYear.PadLeft(2, "0"c)
                szStr = szStr.Substring(iIdx)
            End If

            '月
            iIdx = InStr(szStr, "月")
            If iIdx > 0 Then
                szMonth = szStr.Substring(0, iIdx - 1)
                szMonth = szMonth.PadLeft(2, "0"c)
                szStr = szStr.Substring(iIdx)
            End If

            '日
            iIdx = InStr(szStr, "日")
            If iIdx > 0 Then
                szDay = szStr.Substring(0, iIdx - 1)
                szDay = szDay.PadLeft(2, "0"c)
                szStr = szStr.Substring(iIdx)
            End If

            SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
            SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
            SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
        End If
    End Sub

    ''' <summary>
    ''' Characters 1 to iColNum go into row iRow1 at columns szCol + (i-1)*iColStep. When iRow2 is
    ''' nonzero, the next iColNum characters go into the same columns on iRow2. For example, "1234"
    ''' with iColNum 2 puts "1","2" on iRow1 and "3","4" on iRow2.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long
        Dim sz As String
        Dim sznCol As String

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    sz = Mid(szStr, i, 1)
                Else
                    sz = ""
                End If
                sznCol = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(sznCol).Value = sz
            Next
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= (i + iColNum) Then
                        sz = Mid(szStr, i + iColNum, 1)
                    Else
                        sz = ""
                    End If
                    sznCol = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(sznCol).Value = sz
                Next
            End If
        End With
    End Sub


    ''' <summary>
    ''' Records are counted as consecutive k&lt;n&gt;c1 keys from 0. The first missing key ends the
    ''' count, so any later records are ignored.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer
        Dim lRows As Integer
        Dim szItem As String
        Dim szSheet As String
        Dim iPage As Integer

        'エクセルにデータが何行あるか
        lRows = 0
        lRows = 0
        Do
            szItem = "k" & lRows & "c1"
            If Not ModExcel.existItemData(szFnameSjis, szItem) Then
                Exit Do
            End If
            lRows = lRows + 1
        Loop
        ' The division rounds to Integer and the check below raises the result when it falls
        ' short, giving a ceiling. For example, 20 records give 1.33, which rounds to 1, then
        ' rises to 2 pages. 28 records round to 2 and stay there. Zero records give 0 pages and no
        ' copies.
        iPage = lRows / 15
        If iPage * 15 < lRows Then
            iPage = iPage + 1
        End If
        ' Each copy is placed after the current sheet, and the copy then becomes the current
        ' sheet. The pages therefore line up in order, matching the names getSheetName returns.
        For i = 2 To iPage
            sheet.Copy(after:=sheet)
            szSheet = getSheetName(i - 1)
            Call System.Threading.Thread.Sleep(100)
            szSheet = getSheetName(i - 1)
            sheet = objExcel.sheets(szSheet)
        Next
        iNumSheet = iPage
    End Sub

    ''' <summary>
    ''' Number 0 is the template itself, and n maps to the suffix "(n+1)". For example, 2 gives
    ''' "機械設備等調書 (3)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szSheet As String
        If iSheetNo = 0 Then
            szSheet = szgSheetNameOrg
        Else
            szSheet = "機械設備等調書 (" & Trim(CStr(iSheetNo + 1)) & ")"
        End If
        getSheetName = szSheet
    End Function


End Module
