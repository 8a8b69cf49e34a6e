' Copies a template workbook to an output path, opens the copy in Excel through late-bound COM,
' and fills one application sheet with values read by key from a temporary text file through
' ModExcel.getItemData. The entry routine checks the template and handles an existing output file,
' then passes the Excel object to the sheet writer. The sheet writer picks the sheet name and many
' cell positions from szgTodo, and picks data keys and optional blocks from bgKani. Helper
' routines split strings into one character per cell across columns a fixed step apart, turn dates
' into era year, month and day digits, and draw double strike lines as two line shapes over a cell
' range. drawLineExe draws only while bgPrintImage is set and increments the shared counter
' igKousinShpNum once for each line it adds.
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports Ionic.Zip


Module ModKiboH2806

    ''' <summary>
    ''' Runs these steps in order: template check, overwrite prompt, delete, copy, start Excel, then
    ''' fill the sheet. Each early exit shows a message and leaves no new workbook open.
    ''' </summary>
    Public Sub FenvovexKeieiKibo2806ExOutMain()

        '経審データのエクセルファイルがない場合
        If File.Exists(szgSrcFullPath) = False Then
            ' Without the template there is nothing to copy, so the routine stops before touching
            ' the output path.
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        If File.Exists(szgDstFullPath) Then
            ' Choosing Cancel leaves the existing output file untouched and ends the routine.
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                ' File.Copy below is called without an overwrite flag, so the old file has to be
                ' gone first or the copy throws.
                File.Delete(szgDstFullPath)
            Catch ex As Exception
                ' A locked or read-only output file ends up here, and the routine stops without
                ' copying.
                MsgBox("ファイルを削除できませんでした。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If

        ' All writing goes into this copy, so the template file stays as it was.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Try 'エラー処理追加

            Dim objExcel
            ' objExcel has no declared type, so every member call on it is resolved at run time.
            ' If Excel cannot be created, the exception goes to the Catch below.
            objExcel = CreateObject("Excel.Application")
            ' The sheet writer looks up its target sheet by name among the sheets of this opened
            ' copy.
            objExcel.workbooks.open(szgDstFullPath)

            'NOTE : 兵庫県は評価できるので必ず表示
            Select Case szgTodo
                Case "兵庫県"
                    ' For 兵庫県 another routine is run first on the same Excel object with False.
                    ' The call after it passes True, and in the writer shown here True is what
                    ' activates the sheet and shows Excel.
                    FenvovexHyosiExOut(objExcel, False)
            End Select

            '経営規模 ExOut
            FenvovexKeieikibo2806ExOut(objExcel, True)

        Catch ex As Exception
            ' Errors from starting or opening Excel land here. The writer has its own Try, so most
            ' errors on the sheet are reported there instead.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub
        End Try

    End Sub


    '経営規模の評価
    '経営状況分析データをExcelに転記する
    Public Sub FenvovexKeieikibo2806ExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFnameSjis As String
        ' Builds the data file path as the temp folder plus a backslash plus tempSjis.txt. Every
        ' value written below is read by key from this one file.
        szFnameSjis = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis + "tempSjis.txt"

        If File.Exists(szFnameSjis) = False Then
            ' Returning here skips the visibility step at the end, so Excel is not shown by this
            ' routine when the data file is missing.
            MsgBox("ファイルがありません（" + szFnameSjis + "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szStr As String = ""
        Dim iRow1 As Integer = 0
        Dim iRow2 As Integer = 0
        Dim szStr2 As String = ""
        Dim iRow As Integer = 0
        Dim szSheetName As String
        ' Default sheet name. The Select below replaces it only for the listed szgTodo values, and
        ' any other value keeps the default.
        szSheetName = "経審申請書"   '2016/10/14

        Select Case szgTodo
            Case "中部地方"
                szSheetName = "経審申請書（新）"  '2014/02/10
            Case "宮城県"
                szSheetName = "経審申請書★" '2015/03/27
            Case "千葉県", "奈良県"
                szSheetName = "様式第二十五号の十一"
            Case "茨城県"
                szSheetName = "経審申請書(H28.6.1～)"
            Case "静岡県"
                szSheetName = "経審申請書(6月1日から)"
            Case "鳥取県"  '2016/10/14
                szSheetName = "20001帳票"  '2016/10/14
        End Select

        ' A failure anywhere in the fill, such as a missing sheet name, cell address or named
        ' shape, jumps to the Catch. Cells already written stay written.
        Try
            'Sheet名設定
            sheet = objExcel.sheets(szSheetName)

            '印刷シェイプ削除
            DeleteAddShape(sheet)
            '選択カーソルを消す
            sheet.select()

            '西暦表示デフォルトなのでデータ時間変更と西暦設定
            Dim objSeirekiDateTime As New System.Globalization.CultureInfo("ja-JP", True)
            Dim dtimeNow As Date

            objSeirekiDateTime.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            dtimeNow = Now()

            Select Case szgTodo
                Case "佐賀県"
                    ' For 佐賀県, five named connector shapes are removed from the template before
                    ' any new lines are drawn.
                    Delete打消線(sheet)

            End Select


            '申請日付
            szStr = ModExcel.getItemData(szFnameSjis, "date")

            '書式
            '(例) 平成23年12月31日
            sheet.Cells(9, "A") = szStr

            '経審申請区分(新規・継続)
            '1行目：新規
            '2行目：継続(取消予定)
            '3行目：継続(合併成立)
            '4行目：継続(分割成立)
            '5行目：継続(譲受の認可)
            szStr = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
            ' An empty sinseiKubun draws no strike lines. Otherwise only its first character, 1 to
            ' 5, is looked at, so "2 継続" acts the same as "2".
            If szStr.Length > 0 Then
                Select Case szgTodo
                    ' For 長崎県 the right-hand block sits in columns CD to ED instead of BQ to DR.
                    ' The left-hand ranges in columns A to CO are the same in both branches.
                    Case "長崎県"
                        Select Case szStr.Substring(0, 1)
                            Case "1" '新規
                                Add二重線(sheet, "CD6", "ED6")
                                Add二重線(sheet, "A12", "CO12")
                            ' Example: "2" draws strike lines over rows 6 and 7 on the right and
                            ' rows 12 and 13 on the left.
                            Case "2" '継続(取消予定)
                                Add二重線(sheet, "CD6", "ED6")
                                Add二重線(sheet, "CD7", "ED7")
                                Add二重線(sheet, "A12", "CO12")
                                Add二重線(sheet, "A13", "CO13")
                            Case "3" '継続(合併成立)
                                Add二重線(sheet, "CD5", "ED5")
                                Add二重線(sheet, "CD6", "ED6")
                                Add二重線(sheet, "A11", "CO10")
                                Add二重線(sheet, "A12", "CO12")
                            Case "4" '継続(分割成立)
                                Add二重線(sheet, "CD5", "ED5")
                                Add二重線(sheet, "A11", "CO10")
                            Case "5" '継続(譲受の認可)
                                Add二重線(sheet, "CD5", "ED5")
                                Add二重線(sheet, "CD7", "ED7")
                                Add二重線(sheet, "A11", "CO10")
                                Add二重線(sheet, "A13", "CO13")
                        End Select
                    Case Else
                        Select Case szStr.Substring(0, 1)
                            Case "1" '新規
                                Add二重線(sheet, "BQ6", "DR6")
                                Add二重線(sheet, "A12", "CO12")
                            Case "2" '継続(取消予定)
                                Add二重線(sheet, "BQ6", "DR6")
                                Add二重線(sheet, "BQ7", "DR7")
                                Add二重線(sheet, "A12", "CO12")
                                Add二重線(sheet, "A13", "CO13")
                            Case "3" '継続(合併成立)
                                Add二重線(sheet, "BQ5", "DR5")
                                Add二重線(sheet, "BQ6", "DR6")
                                Add二重線(sheet, "A11", "CO10")
                                Add二重線(sheet, "A12", "CO12")
                            Case "4" '継続(分割成立)
                                Add二重線(sheet, "BQ5", "DR5")
                                Add二重線(sheet, "A11", "CO10")
                            Case "5" '継続(譲受の認可)
                                Add二重線(sheet, "BQ5", "DR5")
                                Add二重線(sheet, "BQ7", "DR7")
                                Add二重線(sheet, "A11", "CO10")
                                Add二重線(sheet, "A13", "CO13")
                        End Select
                End Select
            End If

            '申請先
            szStr = ModExcel.getItemData(szFnameSjis, "sinKubun")
            ' sinKubun has to match one of the three strings exactly. Each match strikes the other
            ' two rows among 20 to 22, and any other value draws nothing.
            Select Case szStr
                Case "地方整備局長"
                    Add二重線(sheet, "P21", "AH21")
                    Add二重線(sheet, "P22", "AH22")
                Case "北海道開発局長"
                    Add二重線(sheet, "P20", "AH20")
                    Add二重線(sheet, "P22", "AH22")
                Case "知事"
                    Add二重線(sheet, "P20", "AH20")
                    Add二重線(sheet, "P21", "AH21")
            End Select

            '申請者
            szStr = ModExcel.getItemData(szFnameSjis, "sinSei")
            ' 静岡県 writes nothing here. 和歌山県 writes into column O instead of A, and every other
            ' value writes into A.
            Select Case szgTodo
                Case "静岡県"
                Case "和歌山県"
                    sheet.Cells(20, "O") = szStr + "地方整備局長"
                Case Else
                    sheet.Cells(20, "A") = szStr + "地方整備局長"
            End Select

            szStr = ModExcel.getItemData(szFnameSjis, "sinTiji")
            ' Same layout rule as above for the governor line, except that 長崎県 also uses column O.
            Select Case szgTodo
                Case "静岡県"
                Case "和歌山県", "長崎県"
                    sheet.Cells(22, "O") = szStr + "　知事"
                Case Else
                    sheet.Cells(22, "A") = szStr + "　知事"
            End Select

            '代理人住所
            szStr = ModExcel.getItemData(szFnameSjis, "dairiAdr")
            ' Agent address and name go into rows 18 and 19, starting at column DF.
            sheet.Cells(18, "DF") = szStr
            szStr = ModExcel.getItemData(szFnameSjis, "dairiName")
            sheet.Cells(19, "DF") = szStr

            '-----------------------------
            '申請者住所
            '-----------------------------
            szStr = ModExcel.getItemData(szFnameSjis, "sinAdr")
            sheet.Cells(20, "DF") = szStr

            szStr = ModExcel.getItemData(szFnameSjis, "sinAdr")
            sheet.Cells(20, "DF") = szStr

            szStr = ModExcel.getItemData(szFnameSjis, "sinCorp")
            sheet.Cells(21, "DF") = szStr

            '-----------------------------
            '申請者個人の場合申請者
            '-----------------------------
            szStr = ModExcel.getItemData(szFnameSjis, "sinDaiName")
            sheet.Cells(22, "DF") = szStr
            ' The name cell is set to left alignment after the value is written.
            sheet.Cells(22, "DF").HorizontalAlignment = xlLeft '左詰め

            szStr = ModExcel.getItemData(szFnameSjis, "KNOcode0")
            ' Pads with zeros to two characters, so "5" becomes "05". SetStrCol then puts one
            ' digit in BH32 and one in the cell 4 columns to the right.
            szStr = szStr.PadLeft(2, "0"c)
            SetStrCol(sheet, szStr, "BH", 32, 0, 2, 4)

            szStr = ModExcel.getItemData(szFnameSjis, "KNOkubun0")
            ' Only the first two characters of KNOkubun0 are compared. "国土" strikes row 33 and
            ' "知事" strikes row 32, and anything else draws nothing.
            Select Case ModString.getStrLeft(szStr, 2)
                Case "国土" 'ColとRow逆なので注意
                    Add二重線(sheet, "BQ33", "CF33")
                Case "知事"
                    Add二重線(sheet, "BQ32", "CF32")
            End Select

            szStr = ModExcel.getItemData(szFnameSjis, "KNOtiji0")
            ' The suffix 知事 is added even when KNOtiji0 is empty.
            sheet.Cells(33, "BQ") = szStr + "知事"

            szStr = ModExcel.getItemData(szFnameSjis, "KNOtoku0")
            ' "般" strikes the row 33 box and "特" strikes the row 32 box. Any other value draws
            ' nothing.
            Select Case szStr
                Case "般"
                    Add二重線(sheet, "CP33", "CR33")
                Case "特"
                    Add二重線(sheet, "CP32", "CR32")
            End Select

            szStr = ModExcel.getItemData(szFnameSjis, "KNOsen0")
            ' After zero padding there are always at least two characters, so both Substring calls
            ' below have something to take.
            szStr = szStr.PadLeft(2, "0"c)

            Select Case szgTodo
                Case "高知県"
                    ' For 高知県 the two digits go into cells CU32 and CY32.
                    sheet.Cells(32, "CU") = szStr.Substring(0, 1)
                    sheet.Cells(32, "CY") = szStr.Substring(1, 1)
                Case Else
                    'NOTE:横2列
                    sheet.Shapes("Rectangle 1").TextFrame.Characters.Text = szStr.Substring(0, 1)
                    sheet.Shapes("Rectangle 2").TextFrame.Characters.Text = szStr.Substring(1, 1)
            End Select

            szStr = ModExcel.getItemData(szFnameSjis, "KNOno0")
            ' Padding with spaces right-aligns the number in six boxes. "1234" becomes "  1234",
            ' so the first two cells are written blank.
            szStr = szStr.PadLeft(6, " "c)
            SetStrCol(sheet, szStr, "DH", 32, 0, 6, 4)

            szStr = ModExcel.getItemData(szFnameSjis, "KNOdate0")
            ' Writes the date as era year, month and day, two digits each, into columns ER, FC and
            ' FN of row 32.
            SetStrColDate(sheet, szStr, "ER", 32)

            ' The second permit row, rows 36 and 37, is filled only when bgKani is False. In kani
            ' mode that block stays as in the template.
            If bgKani = False Then

                szStr = ModExcel.getItemData(szFnameSjis, "KNOcode1")
                ' Unlike the row 32 code, the code and the 2-digit value below are written only
                ' when present. This stops an empty value from being padded to "00".
                If szStr.Length > 0 Then
                    szStr = szStr.PadLeft(2, "0"c)
                    SetStrCol(sheet, szStr, "BH", 36, 0, 2, 4)
                End If

                szStr = ModExcel.getItemData(szFnameSjis, "KNOkubun1")
                Select Case ModString.getStrLeft(szStr, 2)
                    Case "国土" 'ColとRow逆なので注意
                        Add二重線(sheet, "BQ37", "CF37")
                    Case "知事"
                        Add二重線(sheet, "BQ36", "CF36")
                End Select

                szStr = ModExcel.getItemData(szFnameSjis, "KNOtiji1")
                sheet.Cells(37, "BQ") = szStr + "知事"

                szStr = ModExcel.getItemData(szFnameSjis, "KNOtoku1")
                Select Case szStr
                    Case "般"
                        Add二重線(sheet, "CP37", "CR37")
                    Case "特"
                        Add二重線(sheet, "CP36", "CR36")
                End Select

                szStr = ModExcel.getItemData(szFnameSjis, "KNOsen1")
                If szStr.Length > 0 Then
                    szStr = szStr.PadLeft(2, "0"c)
                    Select Case szgTodo
                        Case "高知県"
                            sheet.Cells(36, "CU") = szStr.Substring(0, 1)
                            sheet.Cells(36, "CY") = szStr.Substring(1, 1)
                        Case Else
                            'NOTE:横2列
                            sheet.Shapes("Rectangle 3").TextFrame.Characters.Text = szStr.Substring(0, 1)
                            sheet.Shapes("Rectangle 4").TextFrame.Characters.Text = szStr.Substring(1, 1)
                    End Select
                End If

                szStr = ModExcel.getItemData(szFnameSjis, "KNOno1")
                szStr = szStr.PadLeft(6, " "c)
                SetStrCol(sheet, szStr, "DH", 36, 0, 6, 4)

                szStr = ModExcel.getItemData(szFnameSjis, "KNOdate1")
                SetStrColDate(sheet, szStr, "ER", 36)
            End If

            '(42,103)審査基準日
            szStr = ModExcel.getItemData(szFnameSjis, "sinDate")
            ' The inspection base date goes to row 39 in columns BA, BL and BW, using the same
            ' parsing as the permit dates.
            SetStrColDate審査基準日(sheet, szStr, 39)

            szStr = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
            ' An empty sinseiKubun leaves the cell as in the template, and so does hojin below.
            If szStr.Length > 0 Then
                ' Only the first character of sinseiKubun is copied into AT42.
                sheet.Cells(42, "AT") = szStr.Substring(0, 1)
            End If

            'NOTE : 名称のため
            szStr = ModExcel.getItemData(szFnameSjis, "shoriKubun1")
            ' These values are not padded, so a one-character value fills the first cell and
            ' blanks the second.
            SetStrCol(sheet, szStr, "AT", 45, 0, 2, 4)

            szStr = ModExcel.getItemData(szFnameSjis, "shoriKubun2")
            SetStrCol(sheet, szStr, "BD", 45, 0, 2, 4)

            '(47)資本の額または出資の額
            szStr = ModExcel.getItemData(szFnameSjis, "sihonkin")
            ' Removes commas, then right-pads to ten characters so the last digit lands in the
            ' last box. "1,234,567" becomes "   1234567".
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            SetStrColKingaku(sheet, szStr, "AT", 48)

            '(48)法人格の有無
            szStr = ModExcel.getItemData(szFnameSjis, "hojin")
            If szStr.Length > 0 Then
                ' Only the first character of hojin goes into EE48.
                sheet.Cells(48, "EE") = szStr.Substring(0, 1)
            End If

            ' With two rows, SetStrCol puts characters 1 to 20 on row 51 and characters 21 to 40
            ' on row 54. Anything past 40 characters is not written.
            iRow1 = 51
            iRow2 = 54


            '(49)商号又は名称
            szStr = ModExcel.getItemData(szFnameSjis, "corpKana")
            If bgKani = True Then
                ' In kani mode the kana name is passed through a helper before it is written.
                szStr = ModString.商号フリガナを法人種別を取って取得(szStr) '株式会社を消す
            End If
            SetStrCol(sheet, szStr, "AT", iRow1, iRow2, 20, 7)

            iRow1 = 57
            iRow2 = 60

            '(50)商号又は名称
            szStr = ModExcel.getItemData(szFnameSjis, "corpName")
            If bgKani = True Then
                ' In kani mode the company name is replaced by the helper's shortened form.
                szStr = ModString.商号を略称で取得(szStr) '略称化
            End If
            SetStrCol(sheet, szStr, "AT", iRow1, iRow2, 20, 7)

            iRow1 = 63
            ' A second row of 0 means a single row, so only the first 20 characters are written.
            iRow2 = 0

            '(51)代表者又は受任者の職氏名(フリガナ)
            szStr = ModExcel.getItemData(szFnameSjis, "daiKana")
            SetStrCol(sheet, szStr, "AT", iRow1, iRow2, 20, 7)

            iRow1 = 66
            iRow2 = 0

            '(52)代表者又は受任者の職氏名
            szStr = ModExcel.getItemData(szFnameSjis, "daiName")
            ' The representative's name gets only 10 boxes on row 66.
            SetStrCol(sheet, szStr, "AT", iRow1, iRow2, 10, 7)

            iRow1 = 69
            iRow2 = 0

            '(53)本店の所在地の市町村コード
            szStr = ModExcel.getItemData(szFnameSjis, "sikucode")
            ' The municipality code is written into five boxes from AT69, and any characters past
            ' five are dropped.
            SetStrCol(sheet, szStr, "AT", iRow1, iRow2, 5, 4)

            iRow1 = 72
            iRow2 = 75

            '(54)本店の所在地
            szStr = ModExcel.getItemData(szFnameSjis, "adr")
            SetStrCol(sheet, szStr, "AT", iRow1, iRow2, 20, 7)

            iRow1 = 78
            iRow2 = 0

            '(54)郵便番号
            szStr = ModExcel.getItemData(szFnameSjis, "yubin")
            ' The first three characters of the postal code go into AT78 and the next two boxes.
            SetStrCol(sheet, szStr, "AT", iRow1, iRow2, 3, 4)
            ' The value must look like "650-0011". The first 3 characters go to AT, and from index
            ' 4 on (past the separator) to BH. A value shorter than 5 characters leaves BH blank.
            szStr = Mid(szStr, 5)
            SetStrCol(sheet, szStr, "BH", iRow1, iRow2, 4, 4)

            '(56)電話番号
            iRow1 = 78
            iRow2 = 0
            ' Up to 13 characters of the phone number, hyphens included, go into boxes from DE78.
            szStr = ModExcel.getItemData(szFnameSjis, "tel")
            'NOTE 横1列
            SetStrCol(sheet, szStr, "DE", iRow1, iRow2, 13, 4)

            '建設業5業種（83,86）
            建設業ExOut(sheet, szFnameSjis, 0, 83)
            建設業ExOut(sheet, szFnameSjis, 1, 86)
            ' For 静岡県 the applicant company name is written again, into EJ91:GD92. The range is
            ' merged first so the text spans the whole area.
            Select Case szgTodo
                Case "静岡県"
                    szStr = ModExcel.getItemData(szFnameSjis, "sinCorp")
                    If szStr.Length > 0 Then
                        sheet.range("EJ91:GD92").Merge()
                        sheet.Cells(91, "EJ") = szStr
                    End If
            End Select

            ' Kani mode reads a different key for the same cells. The data file must hold the key
            ' set for the active mode, or an empty value is written.
            If bgKani Then
                szStr2 = "P3_自己資本額"
            Else
                szStr2 = "jikosihon"
            End If

            '(58)自己資本額
            szStr = ModExcel.getItemData(szFnameSjis, szStr2)
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            SetStrColKingaku(sheet, szStr, "AT", 98)
            szStr = ModExcel.getItemData(szFnameSjis, "jikosihonHeikin")
            If szStr.Length > 0 Then
                ' Only the first character of jikosihonHeikin goes into CV98.
                sheet.cells(98, "CV").Value = szStr.Substring(0, 1)
            End If

            If bgKani Then
                szStr2 = "P1_自己資本当期"
            Else
                szStr2 = "jikosihonKijyun"
            End If

            '(59)自己資本額当期
            szStr = ModExcel.getItemData(szFnameSjis, szStr2)
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            ' SetStrCol with step 3 spaces the ten characters evenly, 3 columns apart from ER98.
            ' SetStrColKingaku is not used here, so this field has no wider gaps.
            SetStrCol(sheet, szStr, "ER", 98, 0, 10, 3)

            If bgKani Then
                szStr2 = "P1_自己資本前期"
            Else
                szStr2 = "jikosihonPre"
            End If

            '(60)自己資本額前期
            szStr = ModExcel.getItemData(szFnameSjis, szStr2)
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            ' Previous-period equity uses the same ten-box layout four rows lower, from ER102.
            SetStrCol(sheet, szStr, "ER", 102, 0, 10, 3)

            If bgKani Then
                szStr2 = "P3_利益額"
            Else
                szStr2 = "rieki"
            End If

            '(62)利益額
            szStr = ModExcel.getItemData(szFnameSjis, szStr2)
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            ' The profit amount uses the grouped ten-box layout on row 108.
            SetStrColKingaku(sheet, szStr, "AT", 108)


            '(62)2：営業損益又は経常利益の額 (当期)
            szStr = ModExcel.getItemData(szFnameSjis, "eigyoRiekiToki")
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            ' The current period goes from CQ115 and the previous period from ER115, each as ten
            ' boxes 3 columns apart.
            SetStrCol(sheet, szStr, "CQ", 115, 0, 10, 3)

            '(62)2：営業損益又は経常利益の額 (前期)
            szStr = ModExcel.getItemData(szFnameSjis, "eigyoRiekiPre")
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            SetStrCol(sheet, szStr, "ER", 115, 0, 10, 3)

            '(63)3：減価償却額 (当期)
            szStr = ModExcel.getItemData(szFnameSjis, "genkaToki")
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            ' Depreciation follows the same current and previous column pair, on row 119.
            SetStrCol(sheet, szStr, "CQ", 119, 0, 10, 3)

            '(63)3：減価償却額 (前期)
            szStr = ModExcel.getItemData(szFnameSjis, "genkaPre")
            szStr = szStr.Replace(",", "")
            szStr = szStr.PadLeft(10, " "c)
            SetStrCol(sheet, szStr, "ER", 119, 0, 10, 3)

            '(77)技術職員数
            szStr = ModExcel.getItemData(szFnameSjis, "shokuin")
            szStr = szStr.Replace(",", "")
            ' Six characters right-aligned for SetStrColNinzu. "42" becomes "    42".
            szStr = szStr.PadLeft(6, " "c)
            SetStrColNinzu(sheet, szStr, "AT", 126)

            '(80)経営状況分析の分析機関番号
            szStr = ModExcel.getItemData(szFnameSjis, "bunsekiNo")
            szStr = szStr.Replace(",", "")
            ' The analysis body number is zero-padded to six. "123" becomes "000123".
            szStr = szStr.PadLeft(6, "0"c)
            SetStrCol(sheet, szStr, "AT", 132, 0, 6, 4)

            '(80)経営状況分析の分析機関名
            szStr = ModExcel.getItemData(szFnameSjis, "bunsekiName")
            ' 香川県 writes the name into CC132 without merging. Every other value first merges
            ' CG132:GB133 and writes into its top-left cell.
            Select Case szgTodo
                Case "香川県"
                    sheet.cells(132, "CC").Value = szStr
                Case Else
                    sheet.range("CG132:GB133").Merge()
                    sheet.cells(132, "CG").Value = szStr
            End Select

            '経審通知書番号
            'NOTE: 通知書番号3行の場所が異なる（2017/04/04）'
            '表題部だけ
            '中部1行目
            '山形2行目
            '岡山2行目
            '鳥取2行目

            szStr = ModExcel.getItemData(szFnameSjis, "tuchiNo")
            ' The notice number row is 152 for these four values and 151 for all others. The
            ' notice date below uses the same row.
            Select Case szgTodo '2017/04/04
                Case "中部地方", "山形県", "岡山県", "鳥取県" '2017/04/04
                    iRow = 152
                Case Else
                    iRow = 151
            End Select

            If szStr.Length > 0 Then
                sheet.cells(iRow, "A").Value = "第　" + szStr + "　号"
            End If

            '経審通知書日付
            szStr = ModExcel.getItemData(szFnameSjis, "tuchiDate")
            ' The date is copied as text only if ModExcel.isYukoDate accepts it. Otherwise the
            ' cell is not written.
            If ModExcel.isYukoDate(szStr) Then
                sheet.cells(iRow, "CP").Value = szStr
            End If

            szStr = ModExcel.getItemData(szFnameSjis, "saisin") '2017/04/04
            ' The range is merged before the value goes in, so text with several lines fills the
            ' five-row block.
            sheet.range("A153:CO157").Merge()
            ' "<br>" in the export marks line breaks.
            sheet.cells(153, "A").Value = szStr.Replace("<br>", vbCrLf)
            sheet.range("A153:CO157").HorizontalAlignment = xlCenter

            szStr = ModExcel.getItemData(szFnameSjis, "saisinRiyu") '2017/04/04
            sheet.range("CP153:GD157").Merge()
            sheet.cells(153, "CP").Value = szStr.Replace("<br>", vbCrLf)
            ' Only the top-left cell of the merged range is centred here. The left block above
            ' centres the whole range.
            sheet.range("CP153").HorizontalAlignment = xlCenter

            '審査機関決まって横に電話番号と担当者名'2014年度2013/08/09 2014年度
            Select Case szgTodo
                ' Each branch writes the department at column O, the person at CC and the phone at
                ' EN on one row, and most also write the fax at column V. The rows depend on
                ' szgTodo, and 北海道 writes no fax.
                Case "北海道"   '2016/1199
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.range("O170:BF170").Merge()
                    sheet.cells(170, "O").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.range("CC170:DQ170").Merge()
                    sheet.cells(170, "CC").Value = szStr

                    ''2019年度電話番号
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.range("EN170:GC170").Merge()
                    sheet.cells(170, "EN").Value = szStr

                ' 青森県 uses row 170 like 北海道, plus the fax at row 174.
                Case "青森県"
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.range("O170:BF170").Merge()
                    sheet.cells(170, "O").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.range("CC170:DQ170").Merge()
                    sheet.cells(170, "CC").Value = szStr

                    ''2019年度電話番号
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.range("EN170:GC170").Merge()
                    sheet.cells(170, "EN").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    sheet.range("V174:BF174").Merge()
                    sheet.cells(174, "V").Value = szStr
                Case "茨城県", "長崎県" '長崎県2016/10/14
                    ' 茨城県 and 長崎県 use row 170 and put the fax at row 172.
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.range("O170:BF170").Merge()
                    sheet.cells(170, "O").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.range("CC170:DQ170").Merge()
                    sheet.cells(170, "CC").Value = szStr

                    '2019年度電話番号
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.range("EN170:GC170").Merge()
                    sheet.cells(170, "EN").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    sheet.range("V172:BF172").Merge()
                    sheet.cells(172, "V").Value = szStr

                Case "宮城県", "高知県"
                    ' For 宮城県 and 高知県 the block moves up to row 168, with the fax at row 170.
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.range("O168:BF168").Merge()
                    sheet.cells(168, "O").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.range("CC168:DQ168").Merge()
                    sheet.cells(168, "CC").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.range("EN168:GC168").Merge()
                    sheet.cells(168, "EN").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    sheet.range("V170:BF170").Merge()
                    sheet.cells(170, "V").Value = szStr

                    ' This removes the template's underline on the fax cell.
                    sheet.Range("V170").Font.Underline = xlUnderlineStyleNone
                Case "中部地方", "山形県", "岡山県", "鳥取県"
                    ' These are the same four values that use row 152 for the notice number. Their
                    ' contact row is 169, with the fax at 171.
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.range("O169:BF169").Merge()
                    sheet.cells(169, "O").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.range("CC169:DQ169").Merge()
                    sheet.cells(169, "CC").Value = szStr

                    '2019年度電話番号
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.range("EN169:GC169").Merge()
                    sheet.cells(169, "EN").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    sheet.range("V171:BF171").Merge()
                    sheet.cells(171, "V").Value = szStr
                Case "静岡県"
                    ' 静岡県 matches the 青森県 layout, with the contact row at 170 and the fax at 174.
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.range("O170:BF170").Merge()
                    sheet.cells(170, "O").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.range("CC170:DQ170").Merge()
                    sheet.cells(170, "CC").Value = szStr

                    '2019年度電話番号
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.range("EN170:GC170").Merge()
                    sheet.cells(170, "EN").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    sheet.range("V174:BF174").Merge()
                    sheet.cells(174, "V").Value = szStr

                Case "徳島県"
                    ' 徳島県 uses row 165, with the fax at row 167.
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.range("O165:BF165").Merge()
                    sheet.cells(165, "O").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.range("CC165:DQ165").Merge()
                    sheet.cells(165, "CC").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.range("EN165:GC165").Merge()
                    sheet.cells(165, "EN").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    sheet.range("V167:BF167").Merge()
                    sheet.cells(167, "V").Value = szStr
                Case Else
                    ' Every other value uses row 167, with the fax at row 169.
                    szStr = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.range("O167:BF167").Merge()
                    sheet.cells(167, "O").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.range("CC167:DQ167").Merge()
                    sheet.cells(167, "CC").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.range("EN167:GC167").Merge()
                    sheet.cells(167, "EN").Value = szStr

                    szStr = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    sheet.range("V169:BF169").Merge()
                    sheet.cells(169, "V").Value = szStr
            End Select

            '表示
            If bVisible Then
                ' Activates the filled sheet so it is the one on screen when Excel appears. With
                ' bVisible False, the caller decides when to show Excel.
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' On failure with bVisible True, Excel is still made visible so the partly filled
            ' workbook can be seen.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            If bVisible Then
                objExcel.visible = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Goes through every shape on the sheet and deletes those whose name is one of the five listed
    ''' connector names. All other shapes are kept.
    ''' </summary>
    Private Sub Delete打消線(ByRef sheet)
        Dim tempname As String
        Dim tempshape As Object
        For Each tempshape In sheet.Shapes
            tempname = tempshape.Name
            If tempname = "直線コネクタ 6" OrElse tempname = "直線コネクタ 8" OrElse tempname = "直線コネクタ 10" OrElse tempname = "直線コネクタ 12" OrElse tempname = "直線コネクタ 13" Then
                tempshape.Delete()
            End If
        Next
    End Sub

    '建設業5業種用
    Private Sub 建設業ExOut(ByRef sheet As Object, szFnameSjis As String, ByVal row As Integer, exRow As Integer)
        ' Reads up to 29 values under keys "r" + row + "c" + col. For example, row 1 and col 3
        ' give "r1c3". The first character of each goes into exRow, 4 columns per step from AT.
        Dim col As Integer = 0
        Dim szStr As String = ""
        Dim szKey As String = ""
        Dim szColEx As String = ""
        Dim szColStart As String = "AT"

        For col = 0 To 28
            szKey = "r" + Trim(row) + "c" + Trim(col)
            szStr = ModExcel.getItemData(szFnameSjis, szKey)
            ' The column offset is 4 times col, so col 28 lands 112 columns right of AT.
            szColEx = GetSzCol(szColStart, (col * 4))
            ' Empty values are skipped, so those cells keep their template content.
            If szStr.Length > 0 Then
                sheet.cells(exRow, szColEx).Value = szStr.Substring(0, 1)
            End If
        Next col
    End Sub


    '人数を1桁ずつ転記
    Private Sub SetStrColNinzu(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        ' Writes six characters at column offsets 0, 4, 8, 13, 17 and 21 from szCol. The extra
        ' column after the third character comes from the step of 5 when i is 2. An empty string
        ' returns without writing.
        Dim i As Integer = 0
        Dim sz As String = ""
        Dim szWk As String = ""
        Dim iColAdd As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet

            iColAdd = 0
            For i = 0 To 5
                If szStr.Length >= i Then
                    sz = szStr.Substring(i, 1)
                Else
                    sz = ""
                End If
                'ColとRow逆なので注意
                szWk = GetSzCol(szCol, iColAdd)

                .Cells(iRow, szWk).Value = sz
                If i = 2 Then
                    iColAdd = iColAdd + 5
                Else
                    iColAdd = iColAdd + 4
                End If
            Next

        End With
    End Sub

    '金額を1桁ずつ転記
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        ' Writes ten characters at column offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39. The step
        ' of 5 after indexes 0, 3 and 6 splits the boxes into groups of 1, 3, 3 and 3 digits.
        ' Callers pad to ten so the digits line up on the right.
        Dim i As Integer = 0
        Dim sz As String = ""
        Dim szWk As String = ""
        Dim iColAdd As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet

            iColAdd = 0
            For i = 0 To 9
                If szStr.Length >= i Then
                    sz = szStr.Substring(i, 1)
                Else
                    sz = ""
                End If
                'ColとRow逆なので注意
                szWk = GetSzCol(szCol, iColAdd)

                .Cells(iRow, szWk).Value = sz
                'NOTE : #37に3桁ビックがある
                Select Case i
                    Case 0, 3, 6
                        iColAdd = iColAdd + 5
                    Case Else
                        iColAdd = iColAdd + 4
                End Select
            Next

        End With
    End Sub

    '日付が西暦の場合は和暦になおす 区切り文字なしの３項目として出力する 2016/12/28 'NOTE : #37
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long)
        ' Same parsing as SetStrColDate, but the output goes to fixed columns BA, BL and BW.
        Dim pos As Integer = 0
        Dim szNen As String = ""
        Dim szTuki As String = ""
        Dim szNichi As String = ""

        ' Nothing is written unless isYukoDate accepts the text. A value IsDate can parse is first
        ' turned into era text. Other text is parsed as it stands.
        If isYukoDate(szStr) Then
            If IsDate(szStr) Then
                szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
            End If

            szStr = Trim(szStr)
            ' Strips the era names 平成 and 令和 so the year part holds only its number.
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)
            ' InStr is 1-based, so pos - 1 characters come before 年, and Substring(pos) drops the
            ' marker. "5年4月1日" gives "05", then "04" and "01" the same way.
            pos = InStr(szStr, "年")
            If pos > 0 Then
                szNen = szStr.Substring(0, pos - 1)
                szNen = Trim(szNen)
                szNen = szNen.PadLeft(2, "0"c)
                szStr = szStr.Substring(pos)
            End If

            pos = InStr(szStr, "月")
            If pos > 0 Then
                szTuki = szStr.Substring(0, pos - 1)
                szTuki = szTuki.PadLeft(2, "0"c)
                szStr = szStr.Substring(pos)
            End If

            pos = InStr(szStr, "日")
            If pos > 0 Then
                szNichi = szStr.Substring(0, pos - 1)
                szNichi = szNichi.PadLeft(2, "0"c)
                szStr = szStr.Substring(pos)
            End If

            ' A part whose marker was not found stays empty, and SetStrCol then blanks both of its
            ' cells.
            SetStrCol(sheet, szNen, "BA", iRow, 0, 2, 4)
            SetStrCol(sheet, szTuki, "BL", iRow, 0, 2, 4)
            SetStrCol(sheet, szNichi, "BW", iRow, 0, 2, 4)
        End If
    End Sub


    '日付が西暦の場合は和暦になおす
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim pos As Integer = 0
        Dim szNen As String = ""
        Dim szTuki As String = ""
        Dim szNichi As String = ""

        ' Nothing is written unless isYukoDate accepts the text. A value IsDate can parse is first
        ' converted to era text by ModDateCommon.getWarekiNoSpace.
        If isYukoDate(szStr) Then
            If IsDate(szStr) Then
                szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
            End If

            szStr = Trim(szStr)
            ' Removing the era names leaves text such as "5年4月1日", which the three InStr steps
            ' split into year, month and day.
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)
            pos = InStr(szStr, "年")
            If pos > 0 Then
                szNen = szStr.Substring(0, pos - 1)
                szNen = Trim(szNen)
                szNen = szNen.PadLeft(2, "0"c)
                szStr = szStr.Substring(pos)
            End If

            pos = InStr(szStr, "月")
            If pos > 0 Then
                szTuki = szStr.Substring(0, pos - 1)
                szTuki = szTuki.PadLeft(2, "0"c)
                szStr = szStr.Substring(pos)
            End If

            pos = InStr(szStr, "日")
            If pos > 0 Then
                szNichi = szStr.Substring(0, pos - 1)
                szNichi = szNichi.PadLeft(2, "0"c)
                szStr = szStr.Substring(pos)
            End If

            ' The three two-digit parts go to columns ER, FC and FN of iRow.
            SetStrCol(sheet, szNen, "ER", iRow, 0, 2, 4)
            SetStrCol(sheet, szTuki, "FC", iRow, 0, 2, 4)
            SetStrCol(sheet, szNichi, "FN", iRow, 0, 2, 4)

        End If
    End Sub

    '新規に書き入れる場合の文字入れ
    'NOTE : GetSzColに座標ずれを入れる
    'NOTE：数字にエラーが出ていた場合を解消した 2014/01/28
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        ' Writes iColNum characters, one per cell, starting at szCol and moving iColStep columns
        ' each time. Positions past the end of szStr get an empty string, so old content is
        ' cleared. With iRow2 set, characters iColNum+1 to 2*iColNum continue on that row.
        Dim iColNo As Long
        Dim sz As String
        Dim szW As String
        With sheet

            For iColNo = 1 To iColNum
                ' Mid is 1-based. For "ABC" with iColNum 2, "A" and "B" are written and "C" is
                ' dropped unless a second row is given.
                If Len(szStr) >= iColNo Then
                    sz = Mid(szStr, iColNo, 1)
                Else
                    sz = ""
                End If
                ' The address is the column from GetSzCol plus the row number as text. Trim turns
                ' the Long into a string with no leading space.
                szW = GetSzCol(szCol, (iColNo - 1) * iColStep) + Trim(iRow1)
                .Range(szW).Value = sz
            Next iColNo

            'NOTE: 縦二列データ対応 2017/04/05
            If iRow2 <> 0 Then
                For iColNo = 1 To iColNum
                    If Len(szStr) >= iColNo + iColNum Then
                        sz = Mid(szStr, iColNo + iColNum, 1)
                    Else
                        sz = ""
                    End If
                    szW = GetSzCol(szCol, (iColNo - 1) * iColStep) + Trim(iRow2)
                    .Range(szW).Value = sz
                Next iColNo
            End If
        End With
    End Sub

    '二重線
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)
        Dim sheet2 As Object
        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer
        Dim xStart As Integer
        Dim xEnd As Integer
        Dim yTop As Integer
        Dim yBottom As Integer
        sheet2 = sheet

        'NOTE:基本の二重線がどこからどこの長さかをセット
        '元の長さに対してのどの位置に二重線を足すかの設定
        x1 = sheet2.Range(szRange1).Left
        y1 = sheet2.Range(szRange1).Top
        ' x2 is a width, not a position: the right edge of szRange2 minus the left edge of
        ' szRange1.
        x2 = sheet2.Range(szRange2).Left + sheet2.Range(szRange2).Width - x1
        y2 = sheet2.Range(szRange1).Height

        sheet2 = Nothing
        xStart = x1
        xEnd = x1 + x2
        ' CInt rounds the half-point centre to a whole point.
        yTop = CInt(y1 + y2 / 2 - 2)
        yBottom = CInt(y1 + y2 / 2 + 2)

        drawLineExe(sheet, xStart, yTop, xEnd, yTop)
        drawLineExe(sheet, xStart, yBottom, xEnd, yBottom)

    End Sub

    'sheet:対象のシート
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' Lines are added only while bgPrintImage is True. Otherwise Add二重線 leaves the sheet
        ' unchanged.
        If bgPrintImage Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str gives positive numbers a leading space, which Trim removes. With the counter
                ' at 4, the name is KCSHAPE5, and the counter then becomes 5, so each line drawn
                ' in a run gets a new name.
                .Name = "KCSHAPE" + Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub
End Module
