''' <summary>
''' Fills the machine/ISO appendix sheet of an already open workbook from key/value items in
''' tempSjis.txt under the temp folder, each read with getItemData. The public sub checks that the
''' file exists and removes added shapes. It then writes the license line, the address block and
''' three machine rows, and can make Excel visible. Only non-empty items are written, so template
''' cells keep their content when an item is missing. The private helpers write a string one
''' character per cell, with the cells a fixed number of columns apart.
''' </summary>
Module ModIsoFukuoka
    Private Const szgSheetNameOrg As String = "P69別表2（機械、ＩＳＯ）"

    ''' <summary>
    ''' 機械・ＩＳＯ一覧表をエクセルに出力
    ''' </summary>
    ''' <param name="objExcel">呼び出し元から機械・ＩＳＯエクセルを開いたオブジェクトを取得</param>
    ''' <param name="bVisible">エクセル画面表示可否</param>
    Public Sub FenvovexIsoExOut福岡(ByRef objExcel As Object, bVisible As Boolean)
        Dim szTmp As String = "" '' テンポラリ作業用
        Dim szHeaderFolder As String '' 経審データのフォルダ
        Dim szHeaderText As String '' 経審データのファイル

        szHeaderFolder = GetTmpFolder()
        AppendBackslash(szHeaderFolder)
        szHeaderText = szHeaderFolder + "tempSjis.txt"
        ' Without the data file nothing is written: the user gets a message and the workbook stays
        ' as the caller opened it.
        If System.IO.File.Exists(szHeaderText) = False Then
            MsgBox("ファイルがありません（" & szHeaderText & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet As Object = Nothing
        Dim szFileName As String = ""
        Dim iRow As Integer = 0
        Dim k As Integer = 0

        Dim szTokutei As String = ""
        Dim szKyokaNo As String = ""

        ' Any failure inside, such as an unknown sheet name or a COM error, reaches the single
        ' Catch; cells already written stay written and later steps are skipped.
        Try
            objSheet = objExcel.sheets(szgSheetNameOrg)
            '' オートシェイプを削除
            DeleteAddShape(objSheet)

            szTmp = getItemData(szHeaderText, "tokuHan")
            If szTmp.Length > 0 Then
                ' Any other value leaves szTokutei empty, so the license line then has an empty
                ' slot before the dash.
                Select Case szTmp
                    Case "一般" : szTokutei = "般"
                    Case "特定" : szTokutei = "特"
                    Case "両方" : szTokutei = "般・特"
                End Select
            End If

            szTmp = getItemData(szHeaderText, "kyokaNo1")
            If szTmp.Length > 0 Then
                szKyokaNo = szTmp
            End If

            objSheet = objExcel.sheets(szgSheetNameOrg)
            szTmp = getItemData(szHeaderText, "KyokaNo")
            If szTmp.Length > 0 Then
                '' 許可番号
                objSheet.Cells(10, "EP").value = "（　" & szTokutei & "　－　" & szKyokaNo & "　）第　" & szTmp & "　号"
            End If

            ' Rows 11 to 13 are merged from EP to HG before the address, trade name and
            ' representative are written, so each value fills one wide cell that starts at EP.
            objSheet.Range("EP11:HG11").MergeCells = True
            objSheet.Range("EP12:HG12").MergeCells = True
            objSheet.Range("EP13:HG13").MergeCells = True

            szTmp = getItemData(szHeaderText, "adr")
            If szTmp.Length > 0 Then
                '' 所在地
                objSheet.Cells(11, "EP").value = szTmp
            End If

            szTmp = getItemData(szHeaderText, "corp")
            If szTmp.Length > 0 Then
                '' 商号
                objSheet.Cells(12, "EP").value = szTmp
            End If

            szTmp = getItemData(szHeaderText, "daiName")
            If szTmp.Length > 0 Then
                '' 代表者
                objSheet.Cells(13, "EP").value = szTmp
            End If

            ' Machines 0, 1 and 2 go to rows 63, 65 and 67, using keys k0c3 to k2c7.
            iRow = 63
            ' Suffixes c3 to c7 map in order to columns X, BT, DG, EO and FQ; a missing item
            ' leaves that cell as it is rather than clearing it.
            For k = 0 To 2
                Dim szTmp1 = "k" & CStr(k) & "c3"
                Dim szTmp2 = "k" & CStr(k) & "c4"
                Dim szTmp3 = "k" & CStr(k) & "c5"
                Dim szTmp4 = "k" & CStr(k) & "c6"
                Dim szTmp5 = "k" & CStr(k) & "c7"
                szTmp = getItemData(szHeaderText, szTmp1)
                If szTmp.Length > 0 Then
                    '' 機械名称
                    objSheet.Cells(iRow, "X").value = szTmp
                End If
                szTmp = getItemData(szHeaderText, szTmp2)
                If szTmp.Length > 0 Then
                    '' 登録番号
                    objSheet.Cells(iRow, "BT").value = szTmp
                End If
                szTmp = getItemData(szHeaderText, szTmp3)
                If szTmp.Length > 0 Then
                    '' 台数
                    objSheet.Cells(iRow, "DG").value = szTmp
                End If
                szTmp = getItemData(szHeaderText, szTmp4)
                If szTmp.Length > 0 Then
                    '' 登録年月日
                    objSheet.Cells(iRow, "EO").value = szTmp
                End If
                szTmp = getItemData(szHeaderText, szTmp5)
                If szTmp.Length > 0 Then
                    '' 取得年月日
                    objSheet.Cells(iRow, "FQ").value = szTmp
                End If
                '次のデータ
                iRow = iRow + 2
            Next

            ' Visibility changes only on request; otherwise it stays as the caller set it.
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

        ' Empty input writes nothing and keeps the old cell content; any other input always writes
        ' all ten cells.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            j = 0
            ' Offsets 0, 4, …, 36 go to GetSzCol with szCol, one character per cell; positions
            ' past the end get "". Example: "12345" fills the first five cells and blanks the last
            ' five, with no right alignment.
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

        ' Only 平成 is stripped here. The text before 年 becomes the year and the text between 年 and
        ' 月 the month, each left-padded with "0" to two characters, so "平成3年4月" gives "03" and
        ' "04". A missing 年 or 月 leaves that part empty, and its cells are then blanked.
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
            ' Text that isYukoDate rejects returns here with no cells touched, unlike
            ' SetStrColYearMonth, which always writes.
            Exit Sub
        End If
        ' Text that IsDate accepts is replaced with getWarekiNoSpace's text for the parsed date.
        ' With both era names removed, the 年/月/日 split runs as in SetStrColYearMonth, so a year
        ' part "5" becomes "05".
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

        ' The three parts always go to the fixed columns ER, FC and FN on iRow, two cells each,
        ' four columns apart.
        Call SetStrCol(sheet, szYear, "ER", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szMonth, "FC", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szDay, "FN", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Characters 1 to iColNum go on row iRow1 at column offsets 0, iColStep, 2×iColStep and so on
    ''' from szCol. When iRow2 is not 0, characters iColNum+1 to 2×iColNum go on row iRow2 in the
    ''' same columns. Missing characters write "", and characters past 2×iColNum are dropped.
    ''' Example: "0612" with iColNum 2 and step 4 puts "0" and "6" on iRow1 and "1" and "2" on
    ''' iRow2.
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

    ''' <summary>
    ''' エクセルのシートインデックスからシート名に変換
    ''' </summary>
    Private Function getSheetName(ByVal iSheetNo As Integer) As String
        Dim szSheetName As String
        ' Index 0 gives the base name; any other index n adds " (n+1)" to the same text, so 1
        ' gives "P69別表2（機械、ＩＳＯ） (2)".
        If iSheetNo = 0 Then
            szSheetName = szgSheetNameOrg
        Else
            szSheetName = "P69別表2（機械、ＩＳＯ） (" _
                    & Trim(CStr(iSheetNo + 1)) & ")"
        End If
        Return szSheetName
    End Function

End Module
