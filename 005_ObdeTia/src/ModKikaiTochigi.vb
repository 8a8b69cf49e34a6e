''' <summary>
''' Fills the 様式【一覧表】 worksheet of an Excel workbook, passed as a late-bound object, with key/value
''' data read through getItemData from tempSjis.txt in the temporary folder. FenvovexKikaiExOut栃木
''' first has 必要なシート数をコピー count the records keyed k0c1, k1c1, ... and copy the template so there is
''' one sheet per 15 records. It then walks the sheets in order, finding each copy by the name
''' getSheetName builds, and writes the header fields and fifteen two-row record slots on each
''' sheet. The copies must exist before the fill loop starts, because the loop only looks them up by
''' name. The remaining helpers write strings one character per cell or draw named oval shapes
''' numbered through the shared igKousinShpNum counter.
''' </summary>
Module ModKikaiTochigi
    ''' <summary>
    ''' Name of the template sheet. getSheetName writes the same text out literally to build the
    ''' copy names, so the two must be changed together.
    ''' </summary>
    Const szgSheetNameOrg As String = "様式【一覧表】"
    ''' <summary>
    ''' objExcel must expose a sheets collection holding the template. When bVisible is True, the
    ''' last sheet filled is activated and Excel is made visible; otherwise visibility is left to
    ''' the caller. Any exception inside the Try is shown in a message box and swallowed, so the
    ''' caller gets no sign of failure.
    ''' </summary>
    Public Sub FenvovexKikaiExOut栃木(ByRef objExcel As Object, bVisible As Boolean)
        Dim TmpFname As String
        Dim sheet As Object
        Dim FNameSjis As String
        Dim Adr As String
        Dim szItem As String
        Dim iRow As Integer
        Dim iCount As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iNumSheet As Integer

        Dim szItem2 As String
        Dim T22c6 As String

        'テンポラリフォルダ
        TmpFname = GetTmpFolder()
        AppendBackslash(TmpFname)
        TmpFname += "tempSjis.txt"

        ' Without the data file nothing is written and no sheets are copied; the caller only sees
        ' the message box.
        If System.IO.File.Exists(TmpFname) = False Then
            MsgBox("ファイルがありません（" & TmpFname & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        FNameSjis = TmpFname
        szItem = ""
        T22c6 = ""
        iRow = 0
        iCount = 0
        j = 0
        k = 0

        Dim szSheetName As String = ""


        Try
            ' Shapes are cleaned by DeleteAddShape before any copy is made, so every copy inherits
            ' the cleaned template.
            sheet = objExcel.sheets(szgSheetNameOrg)
            DeleteAddShape(sheet)

            必要なシート数をコピー(FNameSjis, objExcel, sheet, iNumSheet)
            ' iNumSheet now holds the number of sheets needed, which is 0 when there are no
            ' records. The Do loop still fills the template once in that case, because its exit
            ' test comes after the body.
            szSheetName = szgSheetNameOrg
            k = 0
            Do
                sheet = objExcel.sheets(szSheetName)
                With sheet
                    ' The header values are written again on every sheet, so each page carries the
                    ' same four items. An empty value leaves the template's cell untouched.
                    Adr = getItemData(FNameSjis, "adr")
                    If Adr.Length > 0 Then
                        .Cells(2, "AK") = Adr
                    End If
                    szItem = getItemData(FNameSjis, "corp")
                    If szItem.Length > 0 Then
                        .Cells(3, "AK") = szItem
                    End If
                    szItem = getItemData(FNameSjis, "daiName")
                    If szItem.Length > 0 Then
                        .Cells(4, "AK") = szItem
                    End If
                    szItem = getItemData(FNameSjis, "Kimatubi")
                    If szItem.Length > 0 Then
                        .Cells(6, "AK") = szItem
                    End If

                    ' Each sheet holds fifteen records of two rows each: slot j uses rows 9+2j and
                    ' 10+2j, so the last slot is rows 37–38. iCount is the record number across
                    ' all sheets; for example, sheet k=1, slot j=3 reads keys k18c1 through
                    ' k18c20.
                    iRow = 9 '先頭行
                    For j = 0 To 14
                        iCount = k * 15 + j
                        szItem = "k" & iCount & "c1"
                        szItem = getItemData(FNameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "C") = szItem
                        End If
                        szItem = "k" & iCount & "c2"
                        szItem = getItemData(FNameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "I") = szItem
                        End If
                        szItem = "k" & iCount & "c6"
                        szItem = getItemData(FNameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "O") = szItem
                        End If
                        szItem = "k" & iCount & "c7"
                        szItem = getItemData(FNameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "S") = szItem
                        End If
                        szItem = "k" & iCount & "c10"
                        szItem = getItemData(FNameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "W") = szItem
                        End If

                        szItem = "k" & iCount & "c15"
                        szItem = getItemData(FNameSjis, szItem)
                        ' c15 decides which of the slot's two rows gets the ○ in column AA. 所有
                        ' marks the first row and puts c17 in AE. リース marks the second row and
                        ' writes c17～c18 into AI only when both values are present. Any other
                        ' value, including empty, marks neither row.
                        Select Case szItem
                            Case "所有"
                                .Cells(iRow, "AA") = "○"
                                szItem = "k" & iCount & "c17"
                                szItem = getItemData(FNameSjis, szItem)
                                If szItem.Length > 0 Then
                                    .Cells(iRow, "AE") = szItem
                                End If


                            Case "リース"

                                .Cells(iRow + 1, "AA") = "○"
                                szItem = "k" & iCount & "c17"
                                szItem = getItemData(FNameSjis, szItem)
                                szItem2 = "k" & iCount & "c18"
                                szItem2 = getItemData(FNameSjis, szItem2)
                                If szItem.Length > 0 And szItem2.Length > 0 Then
                                    .Cells(iRow + 1, "AI") = szItem & "～" & szItem2
                                End If
                        End Select


                        szItem = "k" & iCount & "c20"
                        szItem = getItemData(FNameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "AU") = szItem
                        End If
                        iRow += 2
                    Next
                End With

                '取得し終わった.次の取得
                k = k + 1
                ' k counts the sheets already filled. Testing k >= iNumSheet, rather than
                ' equality, is what ends the loop after the first pass when iNumSheet is 0.
                If k >= iNumSheet Then
                    Exit Do
                Else

                    ' Each copy is found by the same name 必要なシート数をコピー used to locate it after
                    ' copying.
                    szSheetName = getSheetName(k)
                End If
            Loop

            If (bVisible = True) Then
                ' At this point sheet still refers to the last sheet filled, so that sheet is the
                ' one shown.
                sheet.activate()
                objExcel.visible = True

            End If


        Catch ex As Exception
            MsgBox("エクセル出力中にエラーが発生しました。" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "エクセル出力")
        End Try

    End Sub

    '**************************************************************************************
    '機能          :所有者なら丸をつける
    '
    '返り値        :なし
    '
    '機能説明      :
    '
    '備考          :
    '
    '**************************************************************************************
    Private Sub drawCricleShoyu(ByRef sheet As Object, szRange As String)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        With sheet

            '----------------------------
            '位置
            '----------------------------
            x1 = .Range(szRange).Left
            y1 = .Range(szRange).Top

        End With
        ' Only the top-left corner of szRange is used; the oval's size and offset are fixed in
        ' drawCircleExe.
        drawCircleExe(sheet, x1, y1)

    End Sub
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer)
        ' When bgPrintImage is False, nothing is drawn and the shape counter is not advanced.
        If bgPrintImage = False Then Exit Sub

        ' A 13-point circle drawn 14 points right of the cell's left edge.
        With sheet.Shapes.AddShape(msoShapeOval, x1 + 14, y1, 13, 13)
            .Line.ForeColor.RGB = RGB(0, 0, 0)
            .Fill.Transparency = 1
            ' Str of a positive number has a leading space, which Trim removes. With
            ' igKousinShpNum at 4, the shape is named KCSHAPE5 and the counter becomes 5, so names
            ' stay distinct while the counter only grows.
            .Name = "KCSHAPE" & Trim(Str((igKousinShpNum + 1)))
            .Line.Visible = True
        End With
        igKousinShpNum = igKousinShpNum + 1


    End Sub


    ''' <summary>
    ''' Writes the first ten characters of szStr one per cell on row iRow, passing offsets 0, 4,
    ''' ..., 36 from szCol to GetSzCol. Slots beyond the string's length are set empty, so "123"
    ''' fills three cells and clears seven. Characters past the tenth are dropped, and an empty
    ''' string returns at once without clearing anything.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim i As Integer = 0
        Dim c As String = ""
        Dim Col As String = ""
        Dim iColNum As Integer = 0

        If szStr.Length = 0 Then Exit Sub

        With sheet
            iColNum = 0
            For i = 0 To 9
                If szStr.Length > i Then

                    c = szStr.Substring(i, 1)
                Else
                    c = ""
                End If

                Col = GetSzCol(szCol, iColNum)
                .cells(iRow, Col).Value = c
                iColNum = iColNum + 4
            Next
        End With

    End Sub
    ''' <summary>
    ''' Removes 平成, splits the rest at 年 and 月, pads each part to two digits, and writes each part
    ''' two characters wide through SetStrCol on row iRow only. For example, "平成 5年12月" becomes year
    ''' "05" and month "12". A missing 年 or 月 leaves that part empty, which clears its cells.
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object,
                                   ByVal szStr As String,
                                   ByVal iRow As Long,
                                   ByVal szColYear As String,
                                   ByVal szColMonth As String)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        '年
        i = InStr(szStr, "年")
        If i > 0 Then
            ' InStr is 1-based, so Substring(0, i - 1) takes the text before 年 and Substring(i)
            ' the text after it.
            szYear = szStr.Substring(0, i - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        '月
        i = InStr(szStr, "月")
        If i > 0 Then
            szMonth = szStr.Substring(0, i - 1)
            szMonth = szMonth.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If


        SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)

    End Sub

    ''' <summary>
    ''' Runs only when isYukoDate accepts szStr. A value IsDate can parse is first rewritten by
    ''' getWarekiNoSpace; then 平成 and 令和 are removed, and year, month and day are split at 年, 月 and
    ''' 日 as in SetStrColYearMonth. The three parts go to columns ER, FC and FN of row iRow, two
    ''' characters each, four columns apart.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object,
                                   ByVal szStr As String,
                                   ByVal szCol As String,
                                   ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDate As String = ""
        If isYukoDate(szStr) Then
            If IsDate(szStr) Then
                szStr = getWarekiNoSpace(CDate(szStr))

            End If

            szStr = Trim(szStr)
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            '年
            i = InStr(szStr, "年")
            If i > 0 Then
                szYear = szStr.Substring(0, i - 1)
                szYear = Trim(szYear)
                szYear = szYear.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If

            '月
            i = InStr(szStr, "月")
            If i > 0 Then
                szMonth = szStr.Substring(0, i - 1)
                szMonth = szMonth.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If

            '日
            i = InStr(szStr, "日")
            If i > 0 Then
                szDate = szStr.Substring(0, i - 1)
                szDate = szDate.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If


            SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
            SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
            SetStrCol(sheet, szDate, "FN", iRow, 0, 2, 4)
        End If
    End Sub

    ''' <summary>
    ''' Writes the first iColNum characters of szStr on row iRow1, at column offsets 0, iColStep,
    ''' 2*iColStep, and so on. When iRow2 is non-zero, the next iColNum characters go to the same
    ''' columns on row iRow2. Missing characters clear their cells. For example, "0512" with iColNum
    ''' 2, iColStep 4 and iRow2 10 writes "0" and "5" on row iRow1 and "1" and "2" on row 10.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long = 0
        Dim c As String = ""
        Dim Col As String = ""

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    c = Mid(szStr, i, 1)
                Else
                    c = ""
                End If

                ' Trim(iRow1) turns the row number into text, so the column letters plus the row
                ' form an A1-style address for Range.
                Col = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(Col).Value = c
            Next

            If iRow2 <> 0 Then

                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        c = Mid(szStr, (i + iColNum), 1)
                    Else
                        c = ""
                    End If

                    Col = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(Col).Value = c
                Next
            End If

        End With

    End Sub


    ''' <summary>
    ''' Probes keys k0c1, k1c1, ... until existItemData reports one missing, so counting stops at
    ''' the first gap and any later records are not counted.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim szKey As String = ""
        Dim SheetName As String = ""

        j = 0
        k = 0
        Do
            szKey = "k" & j & "c1"
            If existItemData(szFnameSjis, szKey) = False Then
                Exit Do
            End If
            j += 1
        Loop
        ' Assigning j / 15 to an Integer rounds to the nearest value (ties to even) rather than
        ' truncating, so the test below adds one only when rounding fell short. For example, 22
        ' records give 1.47 → 1 → 2 sheets, 23 give 1.53 → 2 and stay at 2, and 0 records give 0.
        k = j / 15
        If (k * 15) < j Then
            k += 1
        End If

        ' Each copy is placed after the sheet just copied, and sheet then moves to the new copy,
        ' so the copies line up in order behind the template. Excel names them "様式【一覧表】 (2)",
        ' "(3)" and so on, which is the name getSheetName(j - 1) rebuilds to find each one.
        For j = 2 To k
            With sheet
                .Copy(after:=sheet)
            End With
            SheetName = getSheetName(j - 1)
            System.Threading.Thread.Sleep(100)
            SheetName = getSheetName(j - 1)
            sheet = objExcel.sheets(SheetName)
        Next j

        ' The ByRef sheet now refers to the last copy, or still to the template when k ≤ 1; the
        ' caller reassigns it before use.
        iNumSheet = k

    End Sub

    '**************************************************************************************
    '機能          :シート名を返す
    '
    '返り値        :なし
    '
    '機能説明      :
    '
    '備考          :
    '
    '**************************************************************************************
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szRetSheetName As String = ""

        ' Sheet 0 is the template itself; sheet n is its nth copy, named with n + 1 in
        ' parentheses, so 1 gives "様式【一覧表】 (2)".
        If iSheetNo = 0 Then
            szRetSheetName = szgSheetNameOrg
        Else
            szRetSheetName = "様式【一覧表】" & " (" & Trim(iSheetNo + 1) & ")"
        End If
        Return szRetSheetName
    End Function


End Module
