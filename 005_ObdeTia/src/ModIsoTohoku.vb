''' <summary>
''' Writes the review base date and three machine rows into sheet 別表2 of an already open workbook,
''' taking each value by key from tempSjis.txt in the temp folder through getItemData. The public
''' sub first checks that the file exists and removes added shapes. A culture with the Japanese
''' calendar, built before the Try, formats the date in era form. Only non-empty items are written.
''' The private helpers spread a string over cells one character at a time, with a fixed column
''' step.
''' </summary>
Module ModIsoTohoku
    Private Const szgSheetNameOrg As String = "別表2"

    ''' <summary>
    ''' 機械・ＩＳＯ一覧表をエクセルに出力
    ''' </summary>
    ''' <param name="objExcel">呼び出し元から機械・ＩＳＯエクセルを開いたオブジェクトを取得</param>
    ''' <param name="bVisible">エクセル画面表示可否</param>
    Public Sub FenvovexIsoExOut東北地方整備局(ByRef objExcel As Object, bVisible As Boolean)
        Dim szTmp As String = "" '' テンポラリ作業用
        Dim szHeaderFolder As String '' 経審データのフォルダ
        Dim szHeaderText As String '' 経審データのファイル

        szHeaderFolder = GetTmpFolder()
        AppendBackslash(szHeaderFolder)
        szHeaderText = szHeaderFolder + "tempSjis.txt"
        ' A missing data file ends the sub with a message before the workbook is touched.
        If System.IO.File.Exists(szHeaderText) = False Then
            MsgBox("ファイルがありません（" & szHeaderText & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet As Object = Nothing
        Dim szFileName As String = ""
        Dim iRow As Integer = 0
        Dim k As Integer = 0

        '和暦表示にするために必要
        Dim JpCulture As New System.Globalization.CultureInfo("ja-JP", True)
        ' With JapaneseCalendar set on this culture, the "gg" and "yy" format specifiers give the
        ' era name and the era year instead of Gregorian values.
        JpCulture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()

        Try
            objSheet = objExcel.sheets(szgSheetNameOrg)
            '' オートシェイプを削除
            DeleteAddShape(objSheet)

            objSheet = objExcel.sheets(szgSheetNameOrg)
            szTmp = getItemData(szHeaderText, "Kimatubi")
            If szTmp.Length > 0 Then
                ' CDate parses with the current culture; text it cannot parse throws, the Catch
                ' shows its message, and the machine rows below are not written.
                Dim FenvovexDate As Date = CDate(szTmp)
                ' yy is the two-digit era year, so era year 5 shows as "05" after the era name,
                ' followed by two-digit month and day.
                Dim JpDate = FenvovexDate.ToString("ggyy年MM月dd日", JpCulture)
                objSheet.Cells(5, "D").value = "審査基準日　：　" & JpDate
            End If

            ' Machines 0, 1 and 2 go to rows 67, 69 and 71, and empty items leave template cells as
            ' they are.
            iRow = 67
            ' Suffixes c3 to c7 go to columns W, BS, DF, EM and FO, with rows two apart; this
            ' layout differs from the Fukuoka module's.
            For k = 0 To 2
                Dim szTmp1 = "k" & CStr(k) & "c3"
                Dim szTmp2 = "k" & CStr(k) & "c4"
                Dim szTmp3 = "k" & CStr(k) & "c5"
                Dim szTmp4 = "k" & CStr(k) & "c6"
                Dim szTmp5 = "k" & CStr(k) & "c7"
                szTmp = getItemData(szHeaderText, szTmp1)
                If szTmp.Length > 0 Then
                    '' 機械名称
                    objSheet.Cells(iRow, "W").value = szTmp
                End If
                szTmp = getItemData(szHeaderText, szTmp2)
                If szTmp.Length > 0 Then
                    '' 登録番号
                    objSheet.Cells(iRow, "BS").value = szTmp
                End If
                szTmp = getItemData(szHeaderText, szTmp3)
                If szTmp.Length > 0 Then
                    '' 台数
                    objSheet.Cells(iRow, "DF").value = szTmp
                End If
                szTmp = getItemData(szHeaderText, szTmp4)
                If szTmp.Length > 0 Then
                    '' 登録年月日
                    objSheet.Cells(iRow, "EM").value = szTmp
                End If
                szTmp = getItemData(szHeaderText, szTmp5)
                If szTmp.Length > 0 Then
                    '' 取得年月日
                    objSheet.Cells(iRow, "FO").value = szTmp
                End If
                '次のデータ
                iRow = iRow + 2
            Next

            ' Visibility changes only when requested; otherwise it stays as the caller set it.
            If bVisible = True Then
                objSheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub


    ''' <summary>
    ''' 数値を設定
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim c As String = ""
        Dim cc As String = ""
        Dim j As Integer = 0

        ' An empty string returns before any write. Otherwise all ten cells at offsets 0 to 36 in
        ' steps of 4 are written, blank past the string's length.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            j = 0
            For i = 0 To 9
                If szStr.Length > i Then
                    c = szStr.Substring(i, 1)
                Else
                    c = ""
                End If
                cc = GetSzCol(szCol, j)
                .cells(iRow, cc).Value = c
                j = j + 4
            Next
        End With
    End Sub

    Private Sub SetStrColYearMonth(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long, ByVal szColYear As String, ByVal szColMonth As String)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""

        ' After 平成 is removed, the text before 年 and the text between 年 and 月 become the year and
        ' month, zero-padded to two characters; "平成3年4月" yields "03" and "04".
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = Trim(szStr)

        i = InStr(szStr, "年")
        If i > 0 Then
            szYear = szStr.Substring(0, i - 1)
            szYear = Trim(szYear)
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

    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        ' 許可年月日
        If isYukoDate(szStr) = False Then
            ' Text that isYukoDate rejects leaves the cells untouched.
            Exit Sub
        End If
        ' A parsable date is first turned into getWarekiNoSpace text, so both input forms go
        ' through the same 年/月/日 split below.
        If IsDate(szStr) = True Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        i = InStr(szStr, "年")
        If i > 0 Then
            szYear = szStr.Substring(0, i - 1)
            szYear = Trim(szYear)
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

        ' Year, month and day always land in columns ER, FC and FN on iRow, two cells each.
        Call SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Characters 1 to iColNum go to row iRow1 at column offsets 0, iColStep and so on, and a
    ''' non-zero iRow2 takes characters iColNum+1 to 2×iColNum in the same columns. Example: "0612"
    ''' with two columns and step 4 writes "0" and "6" on iRow1 and "1" and "2" on iRow2. Absent
    ''' characters write "".
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim i As Long = 0
        Dim c As String = ""
        Dim szAdr As String = ""

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    c = Mid(szStr, i, 1)
                Else
                    c = ""
                End If

                szAdr = GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow1))
                .Range(szAdr).Value = c
            Next
            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= (i + iColNum) Then
                        c = Mid(szStr, i + iColNum, 1)
                    Else
                        c = ""
                    End If

                    szAdr = GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow2))
                    .Range(szAdr).Value = c
                Next
            End If
        End With
    End Sub

End Module
