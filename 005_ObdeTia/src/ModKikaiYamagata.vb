''' <summary>
''' Fills a vehicle-list form on an open Excel workbook, reached through late-bound objects, from
''' key/value items that ModExcel.getItemData reads from tempSjis.txt in the temp folder. The public
''' entry point first writes the company, the representative and an era-formatted date into header
''' cells. It then walks fifteen item indices and writes each vehicle into a two-row block. It marks
''' ownership with an oval, via drawCricleShoyu and drawCircleExe, whose names come from the shared
''' counter igKousinShpNum. The other helpers spread strings one character per cell, split era dates
''' into two-digit parts, and count items to copy the template sheet.
''' </summary>
Module ModKikaiYamagata
    Const szgSheetNameOrg As String = "様式【一覧表】 "
    Public Sub FenvovexKikaiExOut山形(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' The trailing backslash is added before the file name is appended, so the path reads as
        ' the temp folder followed by tempSjis.txt.
        Dim szFnameSjis As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(szFnameSjis)

        szFnameSjis = szFnameSjis & "tempSjis.txt"

        'TMPファイルの存否確認
        If System.IO.File.Exists(szFnameSjis) = False Then
            ' Without the data file, nothing in the workbook is touched: the user is told which
            ' path was checked, and the sub returns.
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim workStr As String = ""
        Dim workstrNen As String = ""
        Dim iItemNo As Integer = 0
        Dim icount As Integer = 0
        Dim chousa As Integer = 0
        Dim szSheetName As String = ""

        Try
            ' If the workbook has no sheet of this name, the late-bound lookup throws and control
            ' goes to the Catch with its generic message.
            sheet = objExcel.sheets(szgSheetNameOrg)
            szSheetName = szgSheetNameOrg
            icount = 0

            ' icount stays 0, so iItemNo below runs 0 to 14 and only the first fifteen items reach
            ' this sheet.
            sheet = objExcel.sheets(szSheetName)

            'セルB10：AH39の範囲を設定する
            sheet.Range("B10:AH39").ShrinkToFit = True

            '事業所-----------------------------------------------------------------
            workStr = ModExcel.getItemData(szFnameSjis, "corp")
            ' Empty values leave the template's existing cell content alone instead of blanking
            ' it.
            If workStr.Length > 0 Then
                sheet.Cells(55, "AE") = workStr
            End If

            '代表者名-----------------------------------------------------------------
            workStr = ModExcel.getItemData(szFnameSjis, "daiName")
            If workStr.Length > 0 Then
                sheet.Cells(56, "AF") = workStr
            End If

            '作成年月-----------------------------------------------------------------
            workStr = ModExcel.getItemData(szFnameSjis, "Kimatubi")
            If workStr.Length > 0 Then
                ' JapaneseCalendar makes "gg" print the era name and "yy" the year within that
                ' era.
                Dim cu As New System.Globalization.CultureInfo("ja-JP", True)
                cu.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                ' The implicit String-to-Date conversion throws on text it cannot parse; the Catch
                ' then ends the whole output, and cells written so far stay filled.
                Dim dtt As Date = workStr
                workStr = dtt.ToString("ggyy年M月d日", cu)
                sheet.Cells(7, "AB") = workStr
            End If

            '車両No.---------------------------------------------------------------
            Dim row As Integer = 10
            ' Fifteen vehicles, two sheet rows each: rows 10 to 39, the same block that is set to
            ' shrink-to-fit.
            For iCount2 = 0 To 14
                ' Keys take the form "k{item}c{field}"; for example, item 3's mileage is looked up
                ' as "k3c6".
                iItemNo = icount * 15 + iCount2
                'ナンバー
                workStr = "k" & iItemNo & "c1"
                workStr = ModExcel.getItemData(szFnameSjis, workStr)
                If workStr.Length > 0 Then
                    sheet.Cells(row, "C") = workStr
                End If
                '走行距離
                workStr = "k" & iItemNo & "c6"
                workStr = ModExcel.getItemData(szFnameSjis, workStr)
                If workStr.Length > 0 Then
                    sheet.Cells(row, "I") = workStr
                End If
                '定員
                workStr = "k" & iItemNo & "c7"
                workStr = ModExcel.getItemData(szFnameSjis, workStr)
                If workStr.Length > 0 Then
                    sheet.Cells(row, "L") = workStr
                End If
                'リース料金
                workStr = "k" & iItemNo & "c9"
                workStr = ModExcel.getItemData(szFnameSjis, workStr)
                If workStr.Length > 0 Then
                    sheet.Cells(row, "R") = workStr
                End If
                '所有権
                workStr = "k" & iItemNo & "c15"
                workStr = ModExcel.getItemData(szFnameSjis, workStr)
                ' "所有" circles column V on the vehicle's first row and "リース" circles the row below
                ' it; any other value, including empty, draws nothing.
                Select Case workStr
                    Case "所有"
                        '◯を書くセルの範囲を設定（所有権）する　●なのか
                        Call drawCricleShoyu(sheet, "V" & row)

                    Case "リース"
                        '◯を書くセルの範囲を設定（リース）する　●なのか
                        Call drawCricleShoyu(sheet, "V" & row + 1)

                End Select
                '初年度登録年月
                workStr = "k" & iItemNo & "c17"
                workStr = ModExcel.getItemData(szFnameSjis, workStr)
                If workStr.Length > 0 Then
                    sheet.Cells(row, "X") = workStr
                End If
                '年　加入期間
                workstrNen = "k" & iItemNo & "c18"
                workstrNen = ModExcel.getItemData(szFnameSjis, workstrNen)
                If workstrNen.Length > 0 Then
                    ' The joining period goes on the second row of the block, under the
                    ' registration date, wrapped as "(～value)".
                    sheet.Cells(row + 1, "X") = "(～" & workstrNen & ")"
                End If
                '参照型式
                workStr = "k" & iItemNo & "c20"
                workStr = ModExcel.getItemData(szFnameSjis, workStr)
                If workStr.Length > 0 Then
                    sheet.Cells(row, "AH") = workStr
                End If
                ' Vehicle n starts at row 10 + 2n, so the last one (n = 14) uses rows 38 and 39.
                row = row + 2
            Next

            ' With bVisible false, Excel stays hidden and the caller still holds objExcel.
            If bVisible Then
                'エクセルシートをアクティブにする---------------------------------------------------------------
                sheet.activate()
                'エクセルを開く---------------------------------------------------------------
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' Any failure, not only a missing Excel, lands here; cells already written are not
            ' rolled back.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        ' The cell's Left and Top in points are stored as Integer, so fractional positions are
        ' rounded.
        x1 = sheet.Range(szRange).Left
        y1 = sheet.Range(szRange).Top

        Call drawCircleExe(sheet, x1, y1)
    End Sub
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer)

        If bgPrintImage Then
            ' An oval of 13 by 13 points, 14 points right of the cell's left edge.
            ' Nothing is drawn unless bgPrintImage is set.
            Dim shp As Object = sheet.Shapes.AddShape(msoShapeOval, x1 + 14, y1, 13, 13)
            shp.Line.ForeColor.RGB = RGB(0, 0, 0)
            shp.Fill.Transparency = 1     '透明
            ' Str puts a leading space before positive numbers and Trim removes it; with the
            ' counter at 4, the shape is named "KCSHAPE5" and the counter becomes 5.
            shp.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            shp.Line.Visible = True

            shp = Nothing
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub
    ''' <summary>
    ''' Writes the first ten characters of szStr one per cell along row iRow, four column steps
    ''' apart from szCol, using GetSzCol for each offset. Positions past the string's end get "",
    ''' which clears old digits; characters past the tenth are dropped, and an empty string returns
    ''' without clearing anything.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim workStr As String = ""
        Dim szCol2 As String = ""
        Dim jKeta As Integer = 0

        If szStr.Length = 0 Then Exit Sub
        With sheet
            jKeta = 0
            For i = 0 To 9
                If szStr.Length > i Then
                    workStr = szStr.Substring(i, 1)
                Else
                    workStr = ""
                End If
                szCol2 = GetSzCol(szCol, jKeta)
                .cells(iRow, szCol2).value = workStr
                jKeta = jKeta + 4
            Next
        End With
    End Sub
    ''' <summary>
    ''' Removes "平成", takes the text before 年 as the year and the text before 月 as the month, pads
    ''' each to two characters with "0", and writes each as two cells four columns apart. For
    ''' example, "平成 5年12月" gives "05" and "12".
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim inow As Integer = 0
        Dim szNen As String = ""
        Dim szTuki As String = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        inow = InStr(szStr, "年")
        If inow > 0 Then
            szNen = szStr.Substring(0, inow - 1)
            szNen = Trim(szNen)
            szNen = szNen.PadLeft(2, "0")
            ' InStr is 1-based, so its result used as a 0-based Substring start drops everything
            ' up to and including 年.
            szStr = szStr.Substring(inow)
        End If
        ' If 年 was missing, the year stays "" and the month is searched in the whole string.
        inow = InStr(szStr, "月")
        If inow > 0 Then
            szTuki = szStr.Substring(0, inow - 1)
            szTuki = szTuki.PadLeft(2, "0")
            szStr = szStr.Substring(inow)
        End If

        SetStrCol(sheet, szNen, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szTuki, szColMonth, iRow, 0, 2, 4)
    End Sub
    ''' <summary>
    ''' Writes a date as two-digit era year, month and day into fixed columns ER, FC and FN of iRow.
    ''' Input that isYukoDate rejects writes nothing.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim inow As Integer = 0
        Dim szNen As String = ""
        Dim szTuki As String = ""
        Dim szHi As String = ""

        If ModExcel.isYukoDate(szStr) = False Then
            'ダメだ
            Exit Sub
        End If
        If IsDate(szStr) Then
            ' Text that IsDate accepts is first rewritten as era text, so the 年/月/日 split below
            ' has markers to find.
            szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        inow = InStr(szStr, "年")
        If inow > 0 Then
            szNen = szStr.Substring(0, inow - 1)
            szNen = Trim(szNen)
            szNen = szNen.PadLeft(2, "0")
            szStr = szStr.Substring(inow)
        End If
        inow = InStr(szStr, "月")
        If inow > 0 Then
            szTuki = szStr.Substring(0, inow - 1)
            szTuki = szTuki.PadLeft(2, "0")
            szStr = szStr.Substring(inow)
        End If
        inow = InStr(szStr, "日")
        If inow > 0 Then
            szHi = szStr.Substring(0, inow - 1)
            szHi = szHi.PadLeft(2, "0")
            szStr = szStr.Substring(inow)
        End If

        SetStrCol(sheet, szNen, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szTuki, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szHi, "FN", iRow, 0, 2, 4)


    End Sub
    ''' <summary>
    ''' Character i of szStr goes to the column offset (i-1)*iColStep from szCol on row iRow1. When
    ''' iRow2 is non-zero, characters iColNum+1 onward go to the same columns on iRow2. For example,
    ''' "1234" with two columns, step 4 and rows 5 and 6 puts "1" and "2" on row 5 and "3" and "4"
    ''' on row 6; missing characters are written as "".
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long = 0
        Dim workStr As String = ""
        Dim szCellName As String = ""

        With sheet
            'ひとつめの行
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    workStr = Mid(szStr, i, 1)
                Else
                    workStr = ""
                End If
                szCellName = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szCellName).Value = workStr
            Next
            '二つめの行
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        workStr = Mid(szStr, i + iColNum, 1)
                    Else
                        workStr = ""
                    End If
                    szCellName = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szCellName).Value = workStr
                Next
            End If

        End With
    End Sub
    ''' <summary>
    ''' Counts items by probing "k0c1", "k1c1", … up to the first missing key, then makes enough
    ''' copies of the sheet that each holds fifteen items, and returns the sheet count in iNumSheet.
    ''' </summary>
    Private Sub 必要なシート数をコピー(ByVal szFnameSjis As String, ByRef objExcel As Object, ByRef sheet As Object, ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim iNumGyousya As Integer = 0
        Dim iNumItem As Integer = 0
        Dim workStr As String = ""
        Dim szSheetName As String = ""

        iNumGyousya = 0
        i = 0
        Do
            workStr = "k" & CStr(i) & "c1"
            If Not ModExcel.existItemData(szFnameSjis, workStr) Then
                iNumGyousya = i   '行数
                Exit Do
            End If
            i = i + 1
        Loop
        ' "/" gives a Double that is rounded to Integer, so 37 items gives 2.47 → 2, which the
        ' check below raises to 3, while 23 items gives 1.53 → 2, already enough. Zero items gives
        ' 0 sheets and no copies.
        iNumItem = iNumGyousya / 15   '行数が15で割り切れるのなら、それが必要なシート数だ

        '割り切れないときは＋１する
        If iNumItem * 15 < iNumGyousya Then
            iNumItem = iNumItem + 1
        End If

        For i = 2 To iNumItem   '15行超えたときのシートが、2枚目であるため、2からである
            ' Each pass copies the newest sheet after itself and then re-fetches the copy by name,
            ' so the next copy is made from it.
            sheet.Copy(after:=sheet)
            szSheetName = getSheetName(i - 1)

            System.Threading.Thread.Sleep(100)

            szSheetName = getSheetName(i - 1)
            sheet = objExcel.sheets(szSheetName)
        Next i

        iNumSheet = iNumItem


    End Sub
    ''' <summary>
    ''' Sheet 0 is the template name; sheet n ≥ 1 is the base text with "(n+1)", so 1 gives "...
    ''' (2)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
            Exit Function
        End If

        '１以降は
        getSheetName = "様式【一覧表】  (" & Trim(CStr(iSheetNo + 1)) & ")"
    End Function
End Module
