' Fills an Excel machine-list form from key/value data in tempSjis.txt in the temp folder, one
' template sheet per 15 machines. The public entry point clears old added shapes, has 必要なシート数をコピー
' count the machines and clone the template, then walks the sheets in the order getSheetName
' numbers them, writing text cells and drawing rings over the owned/leased and renewal choices.
' The ring helpers share the global shape counter and the bgPrintImage switch through
' drawCircleExe. The year/month, date and amount helpers split strings into single characters, one
' character per spaced cell.
Imports System.Threading

Module ModKikaiFukui
    ''' <summary>
    ''' Name of the template sheet; getSheetName builds every copy's name from it.
    ''' </summary>
    Const szgSheetNameOrg As String = "様式"

    Public Sub FenvovexKikaiExOut福井(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFnameSjis As String

        ' Without the data file nothing is touched: the user gets a message and the workbook stays
        ' as it was.
        szFnameSjis = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis &= "tempSjis.txt"
        If Not IO.File.Exists(szFnameSjis) Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If


        Dim objSheet As Object = Nothing
        Dim szItem As String = ""
        Dim szItem2 As String = ""

        Dim iRow As Integer = 0
        Dim iSheetNo As Integer = 0
        Dim iKey As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim szSheetName As String = ""

        Try
            ' A missing template sheet or any Excel call that fails below lands in the Catch,
            ' including failures raised inside the copy helper.
            objSheet = objExcel.sheets(szgSheetNameOrg)

            'Add Shape を消す
            DeleteAddShape(objSheet)

            '様式をコピーして必要な分のシートを用意する
            必要なシート数をコピー(szFnameSjis, objExcel, objSheet, iSheetNum)

            ' Sheet 0 is the template itself; iSheetNo both picks the sheet name and offsets the
            ' data keys.
            szSheetName = szgSheetNameOrg
            iSheetNo = 0
            Do
                objSheet = objExcel.sheets(szSheetName)
                With objSheet
                    .Range("B7:I21").ShrinkToFit = True

                    '許可番号
                    szItem = getItemData(szFnameSjis, "KyokaNo")
                    If szItem.Length > 0 Then
                        .Cells(3, "I") = szItem
                    End If

                    '法人等の名称
                    szItem = getItemData(szFnameSjis, "corp")
                    If szItem.Length > 0 Then
                        .Cells(4, "I") = szItem
                    End If

                    ' Each sheet holds 15 rows, 7 to 21, so key = iSheetNo * 15 + row index: with
                    ' 40 machines, sheet 1 reads k15 to k29 and sheet 2 reads k30 to k44, where
                    ' the keys past k39 leave their rows blank.
                    iRow = 7
                    For iColNo As Integer = 0 To 14
                        iKey = iSheetNo * 15 + iColNo

                        '製造番号
                        szItem = "k" & iKey & "c1"
                        szItem = getItemData(szFnameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "C") = szItem
                        End If

                        '名称
                        szItem = "k" & iKey & "c6"
                        szItem = getItemData(szFnameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "D") = szItem
                        End If

                        '型式
                        szItem = "k" & iKey & "c7"
                        szItem = getItemData(szFnameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "E") = szItem
                        End If

                        '最大積載量
                        szItem = "k" & iKey & "c8"
                        szItem = getItemData(szFnameSjis, szItem)
                        If szItem.Length > 0 Then
                            .Cells(iRow, "F") = szItem
                        End If

                        '所有リース区分
                        szItem = "k" & iKey & "c15"
                        szItem = getItemData(szFnameSjis, szItem)
                        ' Ownership is shown as a ring inside column G rather than as text; any
                        ' other value draws nothing.
                        Select Case szItem
                            Case "所有"
                                drawCricleShoyu(objSheet, "G" & iRow, 0)
                            Case "リース"
                                drawCricleShoyu(objSheet, "G" & iRow, 1)
                        End Select

                        '設置場所
                        szItem = "k" & iKey & "c17"
                        szItem = getItemData(szFnameSjis, szItem)
                        szItem2 = "k" & iKey & "c18"
                        szItem2 = getItemData(szFnameSjis, szItem2)
                        ' A start with no end still gets the trailing separator; an end with no
                        ' start writes nothing.
                        If szItem.Length > 0 And szItem2.Length > 0 Then
                            .Cells(iRow, "H") = szItem & "　～　" & szItem2
                        ElseIf szItem.Length > 0 And szItem2.Length = 0 Then
                            .Cells(iRow, "H") = szItem & "　～　"
                        End If

                        '更新記録
                        szItem = "k" & iKey & "c19"
                        szItem = getItemData(szFnameSjis, szItem)
                        Select Case szItem
                            Case "有"
                                drawCricleKosinUmu(objSheet, "I" & iRow, 0)
                            Case "無"
                                drawCricleKosinUmu(objSheet, "I" & iRow, 1)
                        End Select

                        iRow += 1
                    Next iColNo
                End With

                iSheetNo += 1
                ' The template is filled once even when the count is 0, because the exit test
                ' comes after the first pass.
                If iSheetNo >= iSheetNum Then Exit Do
                szSheetName = getSheetName(iSheetNo)
            Loop

            ' objSheet is the last sheet filled at this point, so that is the one shown.
            If bVisible Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub
    ''' <summary>
    ''' Rings the renewal choice in the given cell: index 0 adds 27 points from the cell's left
    ''' edge, index 1 adds 59, and the ring is 15 by 15 points set 5 points down.
    ''' </summary>
    Private Sub drawCricleKosinUmu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 15
        Dim iHeight As Integer = 15

        x1 = CInt(sheet.Range(szRange).Left)
        y1 = CInt(sheet.Range(szRange).Top)
        Select Case iIndex
            Case 0
                x1 += 22 + 10 - 5
            Case 1
                x1 += 32 + 22 + 10 - 5
        End Select

        y1 += 10 - 5
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)
    End Sub
    ''' <summary>
    ''' Rings the owned or leased choice: index 0 adds 12 points, index 1 adds 42, and the ring is
    ''' 30 wide by 15 high, 5 points below the cell top.
    ''' </summary>
    Private Sub drawCricleShoyu(ByRef sheet As Object, ByVal szRange As String, ByVal iIndex As Integer)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim iWidth As Integer = 30
        Dim iHeight As Integer = 15

        x1 = CInt(sheet.Range(szRange).Left)
        y1 = CInt(sheet.Range(szRange).Top)
        Select Case iIndex
            Case 0
                x1 += 7 + 5
            Case 1
                x1 += 30 + 7 + 5
        End Select

        y1 += 10 - 5
        drawCircleExe(sheet, x1, y1, iWidth, iHeight)

    End Sub
    ''' <summary>
    ''' When bgPrintImage is off, no ring is drawn and the shape counter stays unchanged.
    ''' </summary>
    Private Sub drawCircleExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, _
        ByVal iWidth As Integer, ByVal iHeight As Integer)

        Dim shape As Object

        If bgPrintImage = False Then
            Exit Sub
        End If

        ' Full fill transparency keeps the printed choice readable under the ring.
        shape = sheet.Shapes.AddShape(msoShapeOval, x1, y1, iWidth, iHeight)
        shape.Line.ForeColor.RGB = RGB(0, 0, 0)
        shape.Fill.Transparency = 1

        ' Names follow the shared counter, so the first ring drawn while it is 0 is KCSHAPE1 and
        ' the next is KCSHAPE2.
        shape.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
        shape.Line.Visible = True
        shape = Nothing

        igKousinShpNum += 1
    End Sub

    ''' <summary>
    ''' Spreads up to 10 characters of an amount over cells 4 columns apart, starting at szCol, and
    ''' blanks the cells it runs past: "12345" fills the first five and clears the other five.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, _
        ByVal szCol As String, ByVal iRow As Long)

        Dim iLoop As Integer = 0
        Dim szS As String = ""
        Dim sz As String = ""
        Dim iColOffset As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iColOffset = 0
            For iLoop = 0 To 9
                If szStr.Length > iLoop Then
                    szS = szStr.Substring(iLoop, 1)
                Else
                    szS = ""
                End If
                sz = GetSzCol(szCol, iColOffset)
                .cells(iRow, sz).Value = szS
                iColOffset += 4
            Next
        End With
    End Sub
    ''' <summary>
    ''' Strips 平成, then takes the text before 年 as the year and the text up to 月 as the month, each
    ''' left-padded to 2 digits: "平成5年3月" gives "05" and "03".
    ''' </summary>
    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, _
        ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)

        Dim iLoop As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        ' InStr is 1-based while Substring is 0-based, so iLoop - 1 is the length before the
        ' marker and Substring(iLoop) starts just after it.
        iLoop = InStr(szStr, "年")
        If iLoop > 0 Then
            szYear = szStr.Substring(0, iLoop - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iLoop)
        End If
        iLoop = InStr(szStr, "月")
        If iLoop > 0 Then
            szMonth = szStr.Substring(0, iLoop - 1)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iLoop)
        End If

        ' Each part takes two cells 4 columns apart on one row; iRow2 = 0 skips the second-row
        ' pass.
        SetStrCol(sheet, szYear, szColYear, iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, szColMonth, iRow, 0, 2, 4)
    End Sub
    ''' <summary>
    ''' Writes a date as two-digit Japanese era year, month and day into the fixed columns ER, FC
    ''' and FN; input that fails isYukoDate leaves the cells untouched.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, _
        ByVal szCol As String, ByVal iRow As Long)

        Dim iLoop As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        If Not isYukoDate(szStr) Then
            Exit Sub
        End If

        ' Text that parses as a date is first rewritten in era form so the 年/月/日 split below can
        ' work; "令和3年4月1日" ends as "03", "04" and "01".
        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        iLoop = InStr(szStr, "年")
        If iLoop > 0 Then
            szYear = szStr.Substring(0, iLoop - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iLoop)
        End If
        iLoop = InStr(szStr, "月")
        If iLoop > 0 Then
            szMonth = szStr.Substring(0, iLoop - 1)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iLoop)
        End If
        iLoop = InStr(szStr, "日")
        If iLoop > 0 Then
            szDay = szStr.Substring(0, iLoop - 1)
            szDay = szDay.PadLeft(2, "0"c)
            szStr = szStr.Substring(iLoop)
        End If

        SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Writes the first iColNum characters of szStr into cells iColStep columns apart on row iRow1,
    ''' blanking any cells past the string's end, then, when iRow2 is not 0, the next iColNum
    ''' characters on row iRow2: "0304" with 2 per row gives "0","3" then "0","4".
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, _
        ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, _
        ByVal iColNum As Long, ByVal iColStep As Long)

        Dim iLoop As Long
        Dim szS As String
        Dim sz As String

        With sheet
            For iLoop = 1 To iColNum
                If Len(szStr) >= iLoop Then
                    szS = Mid(szStr, iLoop, 1)
                Else
                    szS = ""
                End If
                ' Trim turns the row number into text so it can be appended to the column letters
                ' as an A1 address.
                sz = GetSzCol(szCol, (iLoop - 1) * iColStep) & Trim(iRow1)
                .Range(sz).Value = szS
            Next

            If iRow2 = 0 Then
                Exit Sub
            End If

            For iLoop = 1 To iColNum
                If Len(szStr) >= iLoop + iColNum Then
                    szS = Mid(szStr, iLoop + iColNum, 1)
                Else
                    szS = ""
                End If
                sz = GetSzCol(szCol, (iLoop - 1) * iColStep) & Trim(iRow2)
                .Range(sz).Value = szS
            Next
        End With
    End Sub

    ''' <summary>
    ''' Counts the machines and clones the template so there is one sheet per 15, returning the
    ''' sheet count through iNumSheet.
    ''' </summary>
    Private Sub 必要なシート数をコピー( _
        ByVal szFnameSjis As String, _
        ByRef objExcel As Object, _
        ByRef sheet As Object, _
        ByRef iNumSheet As Integer)

        Dim iCount As Integer = 0
        Dim iLoop As Integer = 0
        Dim iSheetNum As Integer = 0
        Dim sz As String = ""
        Dim shsData As String = ""

        '読み込んでいるtxtに設定されている台数を数える
        iCount = 0
        ' Counting stops at the first missing kNc1 key, so machines after a gap are not counted.
        iCount = 0
        Do
            sz = "k" & iCount & "c1"
            If Not existItemData(szFnameSjis, sz) Then
                Exit Do
            End If
            iCount += 1
        Loop

        '必要なシート数を計算
        iSheetNum = CInt(iCount / 15)
        If iSheetNum * 15 < iCount Then
            iSheetNum += 1
        End If

        '必要なシート数分だけコピー
        For iLoop = 2 To iSheetNum
            sheet.Copy(after:=sheet)
            shsData = getSheetName(iLoop - 1)

            ' Waits 100 ms after the copy before looking the new sheet up by the name getSheetName
            ' gives it.
            Thread.Sleep(100)
            shsData = getSheetName(iLoop - 1)
            sheet = objExcel.sheets(shsData)
        Next
        iNumSheet = iSheetNum
    End Sub
    ''' <summary>
    ''' Sheet 0 is the template; sheet n is "様式 (n+1)", so 2 gives "様式 (3)".
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        getSheetName = ""

        If iSheetNo = 0 Then
            getSheetName = szgSheetNameOrg
        Else
            getSheetName = "様式 (" & Trim(iSheetNo + 1) & ")"
        End If
    End Function

End Module
