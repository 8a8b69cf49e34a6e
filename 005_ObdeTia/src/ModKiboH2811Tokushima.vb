''' <summary>
''' Fills a construction-business management-analysis form sheet in Excel from key/value items held
''' in a Shift-JIS temp text file. The entry sub copies the template workbook to the destination
''' path, starts Excel through late-bound COM, opens the copy and hands it to the worker. The worker
''' picks the sheet by the prefecture in szgTodo, writes values one character per cell through the
''' SetStrCol family, and strikes out unchosen options with double lines via Add二重線 and drawLineExe.
''' Module globals szgSrcFullPath, szgDstFullPath, szgTodo, bgKani, bgPrintImage and the shape
''' counter igKousinShpNum are shared across these calls. Whether Excel stays open depends on the
''' worker having made it visible.
''' </summary>
Module ModKiboH2811Tokushima
    ' 経営状況分析希望者様式第二十五号の十一

    Sub FenvovexKeieiKiboH2811TokushimaExOutMain()

        ' The template at szgSrcFullPath must exist, because it is the only source for the copy;
        ' without it the run stops before the destination is touched.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", vbInformation)
            Exit Sub
        End If
        ' An existing output is deleted only after the user answers OK. Cancel leaves it
        ' untouched. A failed Delete, for example while the workbook is open in Excel, ends the
        ' run with a "close the file and retry" message.
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", vbOKCancel, "エクセル出力") = vbCancel Then
                Exit Sub
            Else
                Try
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("ファイルを上書きできませんでした。ファイルを閉じてから再度実行してください。", vbInformation, "エクセル出力")
                    Exit Sub
                End Try
            End If
        End If

        '空ファイルをコピー
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        ' Declared outside the Try so that the Catch can pass whatever instance was created to
        ' QuitExcel.
        Dim objExcel As Object = Nothing
        Try
            ' Late binding through CreateObject resolves members such as workbooks and visible
            ' only at run time. If Excel is missing, this line throws and the Catch below reports
            ' it.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            ' Passing True asks the worker to show Excel once filling succeeds. The worker catches
            ' its own errors, so a failed fill is seen here only as Excel still being hidden.
            FenvovexKeieiKiboH2811TokushimaExOut(objExcel, True)
            ' The worker makes Excel visible only when the sheet was filled.
            If objExcel.visible = False Then
                ' With alerts off, Quit closes without prompting to save, so the partly filled
                ' copy in memory is discarded silently. The file copied from the template stays on
                ' disk.
                objExcel.DisplayAlerts = False
                objExcel.Quit()
            End If

        Catch ex As Exception
            ' objExcel may still be Nothing here if CreateObject itself failed.
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try

    End Sub

    ''' <summary>
    ''' Expects objExcel to already hold an open workbook containing the target sheet. Every item is
    ''' read by key from tempSjis.txt through getItemData. Any exception inside is reported by a
    ''' message box and not rethrown, so Excel stays hidden and the caller's visibility check
    ''' decides what happens next.
    ''' </summary>
    Public Sub FenvovexKeieiKiboH2811TokushimaExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)

        ' データ入力
        ' 経営状況分析希望者様式第二十五号の十一

        Dim szFnameSjis As String = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis &= "tempSjis.txt"
        ' Returning here leaves Excel invisible, which the caller treats as a failed fill and
        ' quits Excel.
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", vbInformation, "エクセル出力")
            Exit Sub
        End If
        Dim sheet As Object = Nothing

        Dim szText As String = ""
        Dim iRow As Integer = 0   '行数（デフォルトは国交省：今見出し)

        Dim szItemName As String = ""

        ' Second output row for text that overflows the first row. SetStrCol receives it as iRow2,
        ' and 0 means there is no second row.
        Dim iGyo As Integer = 0

        ' Fukushima, Hyogo, Tokushima and Nagasaki use 経審申請書, Wakayama uses 申請書, Tottori uses
        ' 20001帳票, and any other value uses the default name. A workbook lacking the chosen sheet
        ' throws at the lookup and ends in the Catch.
        Dim szSheetName As String = "様式第二十五号の十一"
        Select Case szgTodo
            Case "福島県", "兵庫県", "徳島県", "長崎県"
                szSheetName = "経審申請書"
            Case "和歌山県"
                szSheetName = "申請書"
            Case "鳥取県"
                szSheetName = "20001帳票"
        End Select

        Try
            sheet = objExcel.sheets(szSheetName)

            'シェイプを削除　追加した図形を削除()
            DeleteAddShape(sheet)

            With sheet
                '年月日 西暦→和暦
                Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
                Dim j As New System.Globalization.JapaneseCalendar()
                ci.DateTimeFormat.Calendar = j
                Dim dt As Date = Now()

                ' Only Kanagawa removes its own pre-drawn strike connectors before new lines are
                ' added.
                Select Case szgTodo
                    Case "神奈川県"
                        Delete打消線神奈川(sheet)
                End Select

                '================================================================================
                szText = getItemData(szFnameSjis, "date")

                ' The date item is written as given into A9, with no reformatting.
                .Cells(9, "A") = szText

                ' Only the first character of sinseiKubun selects which rows get double strike
                ' lines. For example, "2" strikes BQ6:DT6, BQ7:DT7, A12:CQ12 and A13:CQ13. An
                ' empty value or any character other than 1 to 5 strikes nothing.
                szText = getItemData(szFnameSjis, "sinseiKubun")
                If szText.Length > 0 Then
                    Select Case szText.Substring(0, 1)
                        Case "1"
                            ' 変更　－－　更新・決算変更・その他（前決算期以後の工事施工金額と事業概要しか記載しない）
                            Add二重線(sheet, "BQ6", "DT6")
                            Add二重線(sheet, "A12", "CQ12")
                        Case "2"
                            ' 変更　－－　更新・決算変更（
                            Add二重線(sheet, "BQ6", "DT6")
                            Add二重線(sheet, "BQ7", "DT7")
                            Add二重線(sheet, "A12", "CQ12")
                            Add二重線(sheet, "A13", "CQ13")
                        Case "3"
                            ' 変更　－－　 10部門増・１０部門減・その他（P4〜11　前決算期以後の欄と　P4〜11　営業期間欄に記載する）
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "BQ6", "DT6")
                            Add二重線(sheet, "A11", "CQ10")
                            Add二重線(sheet, "A12", "CQ12")
                        Case "4"
                            ' 更新　－－　（P4〜11　営業期間欄に記載する）
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "A11", "CQ10")
                        Case "5"
                            ' 10部門増・１０部門減・その他（P4〜11　前決算期以後の欄と　P4〜11　営業期間欄に記載する）＋　更新・決算変更
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "BQ7", "DT7")
                            Add二重線(sheet, "A11", "CQ10")
                            Add二重線(sheet, "A13", "CQ13")
                    End Select
                End If


                ' Strikes the two authority rows among 20 to 22 that were not chosen, leaving one
                ' readable. 地方整備局長 keeps row 20, 北海道開発局長 keeps row 21 and 知事 keeps row 22. Any
                ' other value strikes nothing.
                szText = getItemData(szFnameSjis, "sinKubun")
                Select Case szText
                    Case "地方整備局長"
                        Add二重線(sheet, "P21", "AI21")
                        Add二重線(sheet, "P22", "AI22")
                    Case "北海道開発局長"
                        Add二重線(sheet, "P20", "AI20")
                        Add二重線(sheet, "P22", "AI22")
                    Case "知事"
                        Add二重線(sheet, "P20", "AI20")
                        Add二重線(sheet, "P21", "AI21")
                End Select

                szText = getItemData(szFnameSjis, "sinTiji")
                Select Case szgTodo
                    Case "静岡県"

                    Case Else
                        .Cells(22, "A") = szText & "　知事"
                End Select

                ' Shiga leaves the agent address and name cells DF17 and DF18 unwritten.
                Select Case szgTodo
                    Case "滋賀県"

                    Case Else
                        szText = getItemData(szFnameSjis, "dairiAdr")
                        .Cells(17, "DF") = szText
                        szText = getItemData(szFnameSjis, "dairiName")
                        .Cells(18, "DF") = szText
                End Select


                szText = getItemData(szFnameSjis, "sinAdr")
                .Cells(20, "DF") = szText
                szText = getItemData(szFnameSjis, "sinCorp")
                .Cells(21, "DF") = szText
                szText = getItemData(szFnameSjis, "sinDaiName")
                .Cells(22, "DF") = szText
                .Cells(22, "DF").HorizontalAlignment = xlLeft  '左揃え

                '================================================================================

                ' 許可番号
                szText = getItemData(szFnameSjis, "KNOcode0")
                ' The permit code is zero-padded to two digits, so "5" becomes "05". Its digits
                ' then go to BH32 and to the cell four columns to its right.
                szText = szText.PadLeft(2, "0")
                Call SetStrCol(sheet, szText, "BH", 32, 0, 2, 4)
                szText = getItemData(szFnameSjis, "KNOkubun0")
                ' Only the first two characters are compared. 国土 strikes row 33, which holds the
                ' governor text written next, and 知事 strikes row 32.
                Select Case getStrLeft(szText, 2)
                    Case "国土"
                        Add二重線(sheet, "BR33", "CG33")
                    Case "知事"
                        Add二重線(sheet, "BR32", "CG32")
                End Select
                szText = getItemData(szFnameSjis, "KNOtiji0")
                .Cells(33, "BQ") = szText & "知事"
                szText = getItemData(szFnameSjis, "KNOtoku0")
                ' 般 strikes CQ33:CS33 and 特 strikes CQ32:CS32. Any other value leaves both rows
                ' unstruck.
                Select Case szText
                    Case "般"
                        Add二重線(sheet, "CQ33", "CS33")
                    Case "特"
                        Add二重線(sheet, "CQ32", "CS32")
                End Select
                szText = getItemData(szFnameSjis, "KNOsen0")
                ' Padding to two characters keeps both Substring calls in range: "3" becomes "03",
                ' and even an empty value becomes "00". The rectangles must exist under these
                ' exact names in the template, or the fill ends in the Catch.
                szText = szText.PadLeft(2, "0")
                .Shapes("Rectangle 1").TextFrame.Characters.Text = szText.Substring(0, 1)
                .Shapes("Rectangle 2").TextFrame.Characters.Text = szText.Substring(1, 1)

                szText = getItemData(szFnameSjis, "KNOno0")
                ' Left-padding with spaces right-aligns the number across six cells. For example,
                ' "1234" becomes "  1234", leaving the first two cells from DH32 blank.
                szText = szText.PadLeft(6, " ")
                Call SetStrCol(sheet, szText, "DH", 32, 0, 6, 4)
                szText = getItemData(szFnameSjis, "KNOdate0")
                ' The permit date becomes two-digit era year, month and day in ER, FC and FN on
                ' row 32. A date that isYukoDate rejects leaves those cells as they are.
                Call SetStrColDate(sheet, szText, "ER", 32)

                ' The second permit block on rows 36 and 37 is filled only when bgKani is False.
                ' Unlike the first block, its code and designation digits are written only when
                ' present.
                If bgKani = False Then

                    szText = getItemData(szFnameSjis, "KNOcode1")
                    If szText.Length > 0 Then
                        szText = szText.PadLeft(2, "0")
                        Call SetStrCol(sheet, szText, "BH", 36, 0, 2, 4)
                    End If
                    szText = getItemData(szFnameSjis, "KNOkubun1")
                    Select Case getStrLeft(szText, 2)
                        Case "国土"
                            Add二重線(sheet, "BR37", "CG37")
                        Case "知事"
                            Add二重線(sheet, "BR36", "CG36")
                    End Select
                    szText = getItemData(szFnameSjis, "KNOtiji1")
                    .Cells(37, "BQ") = szText & "知事"
                    szText = getItemData(szFnameSjis, "KNOtoku1")
                    Select Case szText
                        Case "般"
                            Add二重線(sheet, "CQ37", "CS37")
                        Case "特"
                            Add二重線(sheet, "CQ36", "CS36")
                    End Select
                    szText = getItemData(szFnameSjis, "KNOsen1")
                    If szText.Length > 0 Then
                        szText = szText.PadLeft(2, "0")
                        Select Case szgTodo
                            Case Else
                                .Shapes("Rectangle 3").TextFrame.Characters.Text = szText.Substring(0, 1)
                                .Shapes("Rectangle 4").TextFrame.Characters.Text = szText.Substring(1, 1)
                        End Select
                    End If

                    szText = getItemData(szFnameSjis, "KNOno1")
                    szText = szText.PadLeft(6, " ")
                    Call SetStrCol(sheet, szText, "DH", 36, 0, 6, 4)
                    szText = getItemData(szFnameSjis, "KNOdate1")
                    Call SetStrColDate(sheet, szText, "ER", 36)
                End If

                ' 審査基準日
                szText = getItemData(szFnameSjis, "sinDate")
                ' The review base date is split into era year, month and day at BA, BL and BW on
                ' row 39.
                Call SetStrColDate審査基準日(sheet, szText, 39)

                ' sinseiKubun is read again; only its first character is written to AT42.
                szText = getItemData(szFnameSjis, "sinseiKubun")
                If szText.Length > 0 Then
                    .Cells(42, "AT") = szText.Substring(0, 1)
                End If


                szText = getItemData(szFnameSjis, "shoriKubun1")
                Call SetStrCol(sheet, szText, "AT", 45, 0, 2, 4)
                szText = getItemData(szFnameSjis, "shoriKubun2")
                Call SetStrCol(sheet, szText, "BE", 45, 0, 2, 4)

                szText = getItemData(szFnameSjis, "hojin")
                If szText.Length > 0 Then
                    .Cells(49, "AT") = szText.Substring(0, 1)
                End If
                ' Commas are removed and the amount is right-aligned to ten characters, so
                ' "12,345" becomes "     12345" before SetStrColKingaku places it from BO49.
                szText = getItemData(szFnameSjis, "sihonkin")
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                Call SetStrColKingaku(sheet, szText, "BO", 49)
                szText = getItemData(szFnameSjis, "hojinNo")
                Call SetStrCol(sheet, szText, "DS", 49, 0, 13, 4)

                ' 商号又は名称
                iRow = 52 'デフォルトは国土交通省様式　今見出し
                ' With iGyo 55, characters 1 to 20 go to row 52 and characters 21 to 40 go to row
                ' 55, at a seven-column step from AT. Anything beyond 40 characters is dropped.
                iGyo = 55

                szText = getItemData(szFnameSjis, "corpKana")
                ' In bgKani mode the kana is first passed through 商号フリガナを法人種別を取って取得. The corporate
                ' name below likewise goes through 商号を略称で取得.
                If bgKani Then
                    szText = 商号フリガナを法人種別を取って取得(szText)
                End If
                Call SetStrCol(sheet, szText, "AT", iRow, iGyo, 20, 7)
                iRow = 58 'デフォルトは国土交通省様式　今見出し
                iGyo = 61

                szText = getItemData(szFnameSjis, "corpName")
                If bgKani Then
                    szText = 商号を略称で取得(szText)
                End If
                Call SetStrCol(sheet, szText, "AT", iRow, iGyo, 20, 7)

                iRow = 64
                iGyo = 0

                ' 代表者フリガナ
                szText = getItemData(szFnameSjis, "daiKana")
                Call SetStrCol(sheet, szText, "AT", iRow, iGyo, 20, 7)
                iRow = 67
                iGyo = 0
                ' 代表者名
                szText = getItemData(szFnameSjis, "daiName")
                ' The representative's name gets only ten cells and no overflow row.
                Call SetStrCol(sheet, szText, "AT", iRow, iGyo, 10, 7)

                iRow = 70
                iGyo = 0
                ' 市区町村コード
                szText = getItemData(szFnameSjis, "sikucode")
                Call SetStrCol(sheet, szText, "AT", iRow, iGyo, 5, 4)

                iRow = 73
                iGyo = 76
                ' 本店所在地
                szText = getItemData(szFnameSjis, "adr")
                Call SetStrCol(sheet, szText, "AT", iRow, iGyo, 20, 7)

                iRow = 79
                iGyo = 0
                ' 本店郵便番号
                szText = getItemData(szFnameSjis, "yubin")
                ' The first three characters go to AT79. Substring(4) then skips the fourth
                ' character, so "770-0001" yields "770" and "0001". A value shorter than four
                ' characters leaves the second group blank.
                Call SetStrCol(sheet, szText, "AT", iRow, iGyo, 3, 4)
                If szText.Length >= 4 Then
                    szText = szText.Substring(4)
                Else
                    szText = ""
                End If
                Call SetStrCol(sheet, szText, "BH", iRow, iGyo, 4, 4)


                iRow = 79
                iGyo = 0
                ' 本店電話番号
                szText = getItemData(szFnameSjis, "tel")
                Call SetStrCol(sheet, szText, "DE", iRow, iGyo, 13, 4)

                ' 建設業
                Call 建設業ExOut(sheet, szFnameSjis, 0, 84)
                Call 建設業ExOut(sheet, szFnameSjis, 1, 87)
                ' 許可１許可２のシート上段の欄が起点
                Dim k = 0

                Select Case szgTodo
                    Case "広島県"
                        .cells(102, "DG").Value = szgCorp

                        k = 11
                    Case "三重県"
                        .cells(92, "DH").Value = szgCorp
                    Case Else

                End Select

                ' bgKani mode reads the P-prefixed keys in place of the regular ones. The same
                ' choice is repeated for each of the next three amounts.
                If bgKani Then
                    szItemName = "P3_自己資本額"
                Else
                    szItemName = "jikosihon"
                End If
                szText = getItemData(szFnameSjis, szItemName)
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                Call SetStrColKingaku(sheet, szText, "AT", 99 + k)

                ' 自己資本苗木販売業のときは表示しない 40 占有率７０％以上の時はデータがない場合がある
                szText = getItemData(szFnameSjis, "jikosihonHeikin")
                ' Only the first character is written. An empty item leaves CV untouched.
                If szText.Length > 0 Then
                    .cells(99 + k, "CV").Value = szText.Substring(0, 1)
                End If

                If bgKani Then
                    szItemName = "P1_自己資本当期"
                Else
                    szItemName = "jikosihonKijyun"
                End If
                szText = getItemData(szFnameSjis, szItemName)
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                ' Ten characters at a three-column step starting from ER. This step is narrower
                ' than the four-column step used by SetStrColKingaku.
                Call SetStrCol(sheet, szText, "ER", 99 + k, 0, 10, 3)

                If bgKani Then
                    szItemName = "P1_自己資本前期"
                Else
                    szItemName = "jikosihonPre"
                End If
                szText = getItemData(szFnameSjis, szItemName)
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                Call SetStrCol(sheet, szText, "ER", 103 + k, 0, 10, 3)

                If bgKani Then
                    szItemName = "P3_利益額"
                Else
                    szItemName = "rieki"
                End If
                szText = getItemData(szFnameSjis, szItemName)
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                Call SetStrColKingaku(sheet, szText, "AT", 109 + k)

                szText = getItemData(szFnameSjis, "eigyoRiekiToki")
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                ' For each item, the current-period value goes to column CQ and the
                ' previous-period value to column ER on the same row.
                Call SetStrCol(sheet, szText, "CQ", 116 + k, 0, 10, 3)
                szText = getItemData(szFnameSjis, "eigyoRiekiPre")
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                Call SetStrCol(sheet, szText, "ER", 116 + k, 0, 10, 3)

                szText = getItemData(szFnameSjis, "genkaToki")
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                Call SetStrCol(sheet, szText, "CQ", 120 + k, 0, 10, 3)
                szText = getItemData(szFnameSjis, "genkaPre")
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(10, " ")
                Call SetStrCol(sheet, szText, "ER", 120 + k, 0, 10, 3)

                szText = getItemData(szFnameSjis, "shokuin")
                szText = szText.Replace(",", "")
                szText = szText.PadLeft(6, " ")
                ' The staff count is space-padded to six characters and placed by SetStrColNinzu.
                Call SetStrColNinzu(sheet, szText, "AT", 127 + k)

                szText = getItemData(szFnameSjis, "bunsekiNo")
                szText = szText.Replace(",", "")
                ' The analysis-agency number is zero-padded, so "12" becomes "000012".
                szText = szText.PadLeft(6, "0")
                Call SetStrCol(sheet, szText, "AT", 133 + k, 0, 6, 4)
                szText = getItemData(szFnameSjis, "bunsekiName")
                ' Nara writes the name to CD132 with no merge and ignores k. Every other
                ' prefecture merges CG:GB over two rows first.
                Select Case szgTodo
                    Case "奈良県"
                        .cells(132, "CD").Value = szText
                    Case Else
                        .range("CG" & 133 + k & ":GB" & 134 + k).Merge()
                        .cells(133 + k, "CG").Value = szText
                End Select

                szText = getItemData(szFnameSjis, "tuchiNo")

                ' Tokushima puts the notice line on row 152 and every other prefecture on row 153,
                ' in both cases shifted by k.
                Select Case szgTodo
                    Case "徳島県" '徳島は措置通知がない
                        iRow = 152
                    Case Else
                        iRow = 153
                End Select
                ' 措置通知は　許可１許可２と併記 020180302
                If szText.Length > 0 Then
                    .cells(iRow + k, "A").Value = "第　" & szText & "　号"
                End If
                szText = getItemData(szFnameSjis, "tuchiDate")
                ' The notice date is written as given, but only when isYukoDate accepts it.
                If isYukoDate(szText) Then
                    .cells(iRow + k, "CP").Value = szText
                End If
                szText = getItemData(szFnameSjis, "saisin")
                ' Each text block is merged over rows 154 to 158. Its "<br>" markers become CRLF
                ' line breaks inside the merged cell.
                .range("A" & 154 + k & ":CO" & 158 + k).Merge()
                .cells(154 + k, "A").Value = szText.Replace("<br>", vbCrLf)
                .range("A" & 154 + k).HorizontalAlignment = xlCenter ' 中央寄せ
                szText = getItemData(szFnameSjis, "saisinRiyu")
                .range("CP" & 154 + k & ":GD" & 158 + k).Merge()
                .cells(154 + k, "CP").Value = szText.Replace("<br>", vbCrLf)
                .range("CP" & 154 + k).HorizontalAlignment = xlCenter '中央寄せ

                ' 20180304  PDF場合   Select Case szgTodo で

                Select Case szgTodo

                    ' This is the only branch, so every prefecture gets the contact fields on rows
                    ' 166 and 168, each in its own merged range.
                    Case Else

                        szText = getItemData(szFnameSjis, "tantoBusho")
                        .range("O" & 166 + k & ":BF" & 166 + k).Merge()
                        .cells(166 + k, "O").Value = szText
                        szText = getItemData(szFnameSjis, "tantoName")
                        .range("CC" & 166 + k & ":DQ" & 166 + k).Merge()
                        .cells(166 + k, "CC").Value = szText
                        szText = getItemData(szFnameSjis, "tantoTel")
                        .range("EN" & 166 + k & ":GC" & 166 + k).Merge()
                        .cells(166 + k, "EN").Value = szText
                        szText = getItemData(szFnameSjis, "tantoFax")
                        .range("Y" & 168 + k & ":BF" & 168 + k).Merge()
                        .cells(168 + k, "Y").Value = szText
                End Select

            End With

            ' Making Excel visible is also the success signal the caller checks; leaving it hidden
            ' makes the caller quit Excel without saving.
            If bVisible Then  ''非表示で使用する場合あり。その対応である。
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Only the message is shown and the exception is not rethrown, so a partial fill can
            ' remain in the sheet.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try
    End Sub

    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim szName As String
        For Each s As Object In sheet.Shapes
            szName = s.Name
            If szName = "Line 7" OrElse szName = "Line 8" OrElse szName = "Line 9" OrElse szName = "Line 10" Then
                s.Delete()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes ten named straight connectors from the sheet by exact name. Shapes with any other
    ''' name are kept.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        For Each s As Object In sheet.Shapes
            Dim szName As String = s.Name
            Select Case szName
                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 10", "直線コネクタ 20",
                     "直線コネクタ 11", "直線コネクタ 21", "直線コネクタ 14", "直線コネクタ 17", "直線コネクタ 16"
                    s.Delete()
            End Select

        Next
    End Sub

    ''' <summary>
    ''' Removes the connectors numbered 5 to 9 by exact name.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim szName As String
        For Each s As Object In sheet.Shapes
            szName = s.Name
            If szName = "直線コネクタ 5" OrElse szName = "直線コネクタ 6" OrElse szName = "直線コネクタ 7" OrElse szName = "直線コネクタ 8" OrElse szName = "直線コネクタ 9" Then
                s.Delete()
            End If
        Next
    End Sub
    ''' <summary>
    ''' For each col from 0 to 28, reads the item "r&lt;row&gt;c&lt;col&gt;" and writes its first
    ''' character into the column col*4 to the right of AT on exRow. Items that are empty leave
    ''' their cells untouched.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, ByVal szFnameSjis As String, ByVal row As Integer, ByVal exRow As Integer)
        Dim col As Integer = 0
        Dim szData As String = ""
        Dim szItem As String = ""
        Dim szCol As String = ""
        Dim szStartCol As String = "AT"

        With sheet
            For col = 0 To 28
                szItem = "r" & Trim(row) & "c" & Trim(col)
                szData = getItemData(szFnameSjis, szItem)
                szCol = GetSzCol(szStartCol, col * 4)
                If szData.Length > 0 Then
                    .cells(exRow, szCol).Value = szData.Substring(0, 1)
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' Writes six characters from iColAdd offsets 0, 4, 8, 13, 17 and 21. The extra column after
    ''' the third character leaves room for a separator. An empty string writes nothing at all.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)

        Dim i As Integer = 0
        Dim szPart As String = ""
        Dim szCol2 As String = ""
        Dim iColAdd As Integer = 0  ' 結果表示の為の、row加算数
        If szStr.Length = 0 Then

        Else

            With sheet
                ' 項目の欄のみ（２ｃｏｌ）先に出力する
                iColAdd = 0

                For i = 0 To 5
                    If szStr.Length >= i Then
                        szPart = szStr.Substring(i, 1)
                    Else
                        szPart = ""
                    End If
                    szCol2 = GetSzCol(szCol, iColAdd)

                    .cells(iRow, szCol2).Value = szPart
                    If i = 2 Then
                        iColAdd += 5
                    Else
                        iColAdd += 4
                    End If
                Next

            End With
        End If
    End Sub
    ''' <summary>
    ''' Writes ten characters. After characters 0, 3 and 6 the step is 5 instead of 4, giving
    ''' offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39. This matches digit groups of 1, 3, 3 and 3.
    ''' An empty string writes nothing.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)

        Dim i As Integer = 0
        Dim szPart As String = ""
        Dim szCol2 As String = ""
        Dim iColAdd As Integer = 0  ' 結果表示の為の、row加算数
        If szStr.Length = 0 Then

        Else

            With sheet
                ' 項目の欄のみ（２ｃｏｌ）先に出力する
                iColAdd = 0

                For i = 0 To 9
                    If szStr.Length >= i Then
                        szPart = szStr.Substring(i, 1)
                    Else
                        szPart = ""
                    End If
                    szCol2 = GetSzCol(szCol, iColAdd)

                    .cells(iRow, szCol2).Value = szPart
                    Select Case i
                        Case 0, 3, 6 ' 万単位とカンマ
                            iColAdd += 5
                        Case Else
                            iColAdd += 4
                    End Select
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Converts a date to era year, month and day and writes them at BA, BL and BW of iRow.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long)

        Dim spos As Integer = 0

        Dim StrNen As String = ""
        Dim StrGatu As String = ""

        If isYukoDate(szStr) = False Then
            ' 日付が無効なら何もしない。20180223
            Exit Sub
        End If


        'IsDate関数：引数として指定した値が、システムの日付型として解釈できる値かどうか（有効な日付値かどうか）を判断します。
        If IsDate(szStr) Then
            ' A parseable date becomes Japanese-era text, and the 平成 or 令和 prefix is then removed.
            ' InStr is 1-based, so Substring(0, spos - 1) takes the text before each marker and
            ' Substring(spos) takes the rest. For example, "令和3年4月1日" yields "03", "04" and "01".
            ' A missing marker leaves that part empty, and SetStrCol then blanks its cells.
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        ' 和暦↓
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")

        szStr = Trim(szStr)

        spos = InStr(szStr, "年")
        If spos > 0 Then
            StrNen = szStr.Substring(0, spos - 1)
            StrNen = Trim(StrNen)
            StrNen = StrNen.PadLeft(2, "0")
            szStr = szStr.Substring(spos)
        End If

        spos = InStr(szStr, "月")
        If spos > 0 Then
            StrGatu = szStr.Substring(0, spos - 1)
            StrGatu = StrGatu.PadLeft(2, "0")
            szStr = szStr.Substring(spos)
        End If
        Dim StrNiti As String = ""
        spos = InStr(szStr, "日")
        If spos > 0 Then
            StrNiti = szStr.Substring(0, spos - 1)
            StrNiti = StrNiti.PadLeft(2, "0")
            szStr = szStr.Substring(spos)
        End If
        Call SetStrCol(sheet, StrNen, "BA", iRow, 0, 2, 4)
        Call SetStrCol(sheet, StrGatu, "BL", iRow, 0, 2, 4)
        Call SetStrCol(sheet, StrNiti, "BW", iRow, 0, 2, 4)
    End Sub


    ''' <summary>
    ''' Uses the same parsing as SetStrColDate審査基準日, but writes to ER, FC and FN of iRow.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)

        Dim spos As Integer = 0

        Dim StrNen As String = ""
        Dim StrGatu As String = ""

        If isYukoDate(szStr) = False Then
            ' 日付が無効なら何もしない。20180223
            Exit Sub
        End If


        'IsDate関数：引数として指定した値が、システムの日付型として解釈できる値かどうか（有効な日付値かどうか）を判断します。
        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        ' 和暦↓
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")

        szStr = Trim(szStr)

        spos = InStr(szStr, "年")
        If spos > 0 Then
            StrNen = szStr.Substring(0, spos - 1)
            StrNen = Trim(StrNen)
            StrNen = StrNen.PadLeft(2, "0")
            szStr = szStr.Substring(spos)
        End If

        spos = InStr(szStr, "月")
        If spos > 0 Then
            StrGatu = szStr.Substring(0, spos - 1)
            StrGatu = StrGatu.PadLeft(2, "0")
            szStr = szStr.Substring(spos)
        End If
        Dim StrNiti As String = ""
        spos = InStr(szStr, "日")
        If spos > 0 Then
            StrNiti = szStr.Substring(0, spos - 1)
            StrNiti = StrNiti.PadLeft(2, "0")
            szStr = szStr.Substring(spos)
        End If
        Call SetStrCol(sheet, StrNen, "ER", iRow, 0, 2, 4)
        Call SetStrCol(sheet, StrGatu, "FC", iRow, 0, 2, 4)
        Call SetStrCol(sheet, StrNiti, "FN", iRow, 0, 2, 4)
    End Sub
    ''' <summary>
    ''' Mid is 1-based, so character i goes to the cell (i-1)*iColStep columns right of szCol on
    ''' iRow1; cells beyond the string's length are set to "". When iRow2 is non-zero, characters
    ''' iColNum+1 to 2*iColNum fill the same columns on iRow2. For example, "ABCDE" with iColNum 2
    ''' puts A and B on the first row and C and D on the second, and drops E.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)

        Dim i As Long = 0
        Dim szPart As String = ""
        Dim szCell As String = ""

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szPart = Mid(szStr, i, 1)
                Else
                    szPart = ""
                End If
                szCell = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szCell).Value = szPart
            Next

            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    ' iRow2 の行を出力（ふりがな行がある場合）
                    If Len(szStr) >= (i + iColNum) Then
                        szPart = Mid(szStr, (i + iColNum), 1)
                    Else
                        szPart = ""
                    End If
                    szCell = GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szCell).Value = szPart
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' The line spans from the left edge of szRange1 to the right edge of szRange2 and uses the
    ''' height of szRange1. Two lines are drawn 2 points above and below the vertical centre: a cell
    ''' with top 100 and height 20 gets lines at 108 and 112.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)
        Dim iLeft As Integer = 0
        Dim iTop As Integer = 0

        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0

        Dim xLeft As Integer = 0
        Dim yTop1 As Integer = 0
        Dim yTop2 As Integer = 0

        With sheet

            iLeft = .Range(szRange1).Left
            iTop = .Range(szRange1).Top


            iWidth = (.Range(szRange2).Left + .Range(szRange2).Width) - iLeft

            iHeight = .Range(szRange1).Height


        End With

        xLeft = iLeft
        Dim xRight As Integer = iLeft + iWidth
        yTop1 = CInt(iTop + iHeight / 2 - 2)
        yTop2 = CInt(iTop + iHeight / 2 + 2)

        drawLineExe(sheet, xLeft, yTop1, xRight, yTop1)
        drawLineExe(sheet, xLeft, yTop2, xRight, yTop2)

    End Sub


    ''' <summary>
    ''' Draws only when bgPrintImage is True; otherwise every Add二重線 call leaves the sheet
    ''' unchanged. Each line is named KCSHAPE plus the next counter value, with Trim removing Str's
    ''' leading space, so a counter of 4 gives "KCSHAPE5". The counter is then advanced so the names
    ''' stay distinct.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' 線を引く（プレビューもとの印刷用）
        If bgPrintImage = True Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum += 1
        End If
    End Sub

End Module
