''' <summary>
''' Fills the 経審申請書 sheet of an Excel workbook with values that it reads by key from a Shift_JIS
''' text file in the temp folder. FenvovexKeieiKiboExOutMain copies the template at szgSrcFullPath
''' to szgDstFullPath, opens the copy through late-bound Excel automation and hands the Excel object
''' to FenvovexKeieikiboExOut, which writes each item into the sheet. Most codes and amounts are
''' split into one character per cell by SetStrCol and its variants, which step across the form's
''' box columns. Choices on the form are marked by Add二重線, which draws two parallel lines across a
''' cell range. The globals szgTodo and bgKani choose the layout variant and the item keys, and
''' bgPrintImage and igKousinShpNum control and number the drawn lines, so all four must be set
''' before the entry point runs.
''' </summary>
Module ModKibo
    ''' <summary>
    ''' Stops with a message if the template is missing. If the output file already exists, it asks
    ''' before replacing it and stops if the user cancels or the delete fails. Each early exit
    ''' happens before Excel is started, so no Excel process is left behind on those paths.
    ''' </summary>
    Public Sub FenvovexKeieiKiboExOutMain()

        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", vbInformation)
            Exit Sub
        Else
            If System.IO.File.Exists(szgDstFullPath) = True Then
                If MsgBox("すでにファイルがあります。上書きしていいですか？", vbOKCancel, "エクセル出力") = vbCancel Then Exit Sub
                Try
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("ファイルを削除できませんでした。", vbInformation, "エクセル出力")
                    Exit Sub
                End Try
            End If

            ' The copy is made before Excel starts, so only the file at szgDstFullPath is opened
            ' and edited here, never the template.
            System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

            Try
                Dim objExcel As Object
                ' CreateObject starts a new Excel instance through late binding, so every Excel
                ' member in this module is resolved at run time. A missing installation or a bad
                ' member call surfaces as an exception, which the Catch below turns into a
                ' message.
                objExcel = CreateObject("Excel.Application")
                objExcel.workbooks().open(szgDstFullPath)

                ' Only 兵庫県 gets the extra ModHyosi step, which is given the same Excel object with
                ' False. Every other value of szgTodo goes straight to the application-form sheet.
                Select Case szgTodo
                    Case "兵庫県"
                        ModHyosi.FenvovexHyosiExOut(objExcel, False)

                End Select

                ' True is passed here, so this call is the one that activates the sheet and makes
                ' Excel visible at the end.
                Call FenvovexKeieikiboExOut(objExcel, True)

            Catch ex As Exception
                MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Writes every item of the form into the workbook that is already open in objExcel. Each value
    ''' comes from getItemData on the temp-folder file and is shaped first, for example by removing
    ''' commas, padding, or taking the first character. It is then placed either directly in a cell
    ''' or character by character through the SetStrCol family. Callers that pass False for bVisible
    ''' leave Excel hidden, so they must show it or quit it themselves.
    ''' </summary>
    Public Sub FenvovexKeieikiboExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFnameSjis As String
        ' The path is built from the temp folder plus tempSjis.txt. This file must already exist,
        ' and every later getItemData call reads its items from this same path.
        szFnameSjis = GetTmpFolder()
        Call AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "tempSjis.txt"

        'Shift_JISテキストが存在しない場合は終了 
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", vbInformation, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet As Object = Nothing
        Dim szData As String = ""
        Dim nCol01 As Integer = 0
        Dim nRow01 As Integer = 0
        Dim szItem As String = ""
        Dim nRowTuchi As Integer = 0

        Dim szSheetName As String
        szSheetName = "経審申請書"
        Try

            ' sheets() throws if the workbook has no sheet of this name, which sends control to
            ' the Catch block before anything is written.
            objSheet = objExcel.sheets(szSheetName)
            Call DeleteAddShape(objSheet)
            With objSheet
                Dim ginfo As New System.Globalization.CultureInfo("ja-JP", True)
                ginfo.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                Dim dateNow As Date = Now()
                '日付の入力
                Select Case szgTodo
                    ' Only the 佐賀県 template has its five named connector shapes removed; see
                    ' Delete打消線.
                    Case "佐賀県"
                        '打消線の削除
                        Call Delete打消線(objSheet)
                End Select

                '申請年月日
                szData = getItemData(szFnameSjis, "date")
                .Cells(9, "A") = szData
                ' The first character of sinseiKubun selects which pairs of lines are drawn over
                ' rows 5 to 7 and 10 to 13. An empty value, or a first character outside 1 to 5,
                ' draws nothing.
                szData = getItemData(szFnameSjis, "sinseiKubun")
                If szData.Length > 0 Then
                    Dim szTxt As String = szData.Substring(0, 1)
                    Select Case szTxt
                        Case "1"
                            Call Add二重線(objSheet, "BQ6", "DR6")
                            Call Add二重線(objSheet, "A12", "CF12")
                        Case "2"
                            Call Add二重線(objSheet, "BQ6", "DR6")
                            Call Add二重線(objSheet, "BQ7", "DR7")
                            Call Add二重線(objSheet, "A12", "CF12")
                            Call Add二重線(objSheet, "A13", "CF13")
                        Case "3"
                            Call Add二重線(objSheet, "BQ5", "DR5")
                            Call Add二重線(objSheet, "BQ6", "DR6")
                            Call Add二重線(objSheet, "A11", "CF10")
                            Call Add二重線(objSheet, "A12", "CF12")
                        Case "4"
                            Call Add二重線(objSheet, "BQ5", "DR5")
                            Call Add二重線(objSheet, "A11", "CF10")
                        Case "5"
                            Call Add二重線(objSheet, "BQ5", "DR5")
                            Call Add二重線(objSheet, "BQ7", "DR7")
                            Call Add二重線(objSheet, "A11", "CF10")
                            Call Add二重線(objSheet, "A13", "CF13")
                    End Select
                End If
                szData = getItemData(szFnameSjis, "sinKubun")
                ' sinKubun is compared as a whole string. Each match draws lines over two of rows
                ' 20 to 22 and leaves the third unmarked.
                Select Case szData
                    Case "地方整備局長"
                        Call Add二重線(objSheet, "P21", "AH21")
                        Call Add二重線(objSheet, "P22", "AH22")
                    Case "北海道開発局長"
                        Call Add二重線(objSheet, "P20", "AH20")
                        Call Add二重線(objSheet, "P22", "AH22")
                    Case "知事"
                        Call Add二重線(objSheet, "P20", "AH20")
                        Call Add二重線(objSheet, "P21", "AH21")
                End Select
                '申請者（あて先）
                szData = getItemData(szFnameSjis, "sinSei")
                '2017/9/24 パラメータチェック
                .Cells(20, "A") = szData & "地方整備局長"
                szData = getItemData(szFnameSjis, "sinTiji")
                '2017/9/24 パラメータチェック
                .Cells(22, "O") = szData & "知事"

                '申請者(本店所在地)
                szData = getItemData(szFnameSjis, "dairiAdr")
                .Cells(18, "DF") = szData
                '申請者(商号又は名称)
                szData = getItemData(szFnameSjis, "dairiName")
                .Cells(19, "DF") = szData

                '一般建設業
                szData = getItemData(szFnameSjis, "sinAdr")
                .Cells(20, "DF") = szData
                '特定建設業
                szData = getItemData(szFnameSjis, "sinAdr")
                .Cells(20, "DF") = szData
                szData = getItemData(szFnameSjis, "sinCorp")
                .Cells(21, "DF") = szData
                szData = getItemData(szFnameSjis, "sinDaiName")
                .Cells(22, "DF") = szData

                '建設業
                '知事　許可番号 KNOcode0 2-2　&　KNOkubun0　&　KNOtiji0
                szData = getItemData(szFnameSjis, "KNOcode0")
                ' Zero padding turns a one-digit code such as 7 into 07, so both boxes are filled.
                ' SetStrCol keeps only the first two characters of any longer code.
                szData = szData.PadLeft(2, "0")
                Call SetStrCol(objSheet, szData, "BH", 32, 0, 2, 4)
                szData = getItemData(szFnameSjis, "KNOkubun0")
                ' Only the first two characters are compared. Any value that starts with neither
                ' 国土 nor 知事 draws no lines.
                Select Case getStrLeft(szData, 2)
                    Case "国土"
                        Call Add二重線(objSheet, "BQ33", "CF33")
                    Case "知事"
                        Call Add二重線(objSheet, "BQ32", "CF32")
                End Select
                szData = getItemData(szFnameSjis, "KNOtiji0")
                .Cells(33, "BQ") = szData & "知事"

                '般特
                szData = getItemData(szFnameSjis, "KNOtoku0")
                Select Case szData
                    Case "般"
                        Call Add二重線(objSheet, "CP33", "CR33")
                    Case "特"
                        Call Add二重線(objSheet, "CP32", "CR32")
                End Select

                '建設業の種類 KNOsen0 2-1 ｜纏めて記入 能力向上対策のため
                szData = getItemData(szFnameSjis, "KNOsen0")
                ' Padding to two characters guarantees that Substring(1, 1) has a character to
                ' read. The two digits become the text of two rectangle shapes rather than cell
                ' values.
                szData = szData.PadLeft(2, "0")
                .Shapes("Rectangle 1").TextFrame.Characters.Text = szData.Substring(0, 1)
                .Shapes("Rectangle 2").TextFrame.Characters.Text = szData.Substring(1, 1)

                '許可年月日　法改正で削除されたので、採用しない
                szData = getItemData(szFnameSjis, "KNOno0")
                ' Space padding right-aligns the number in the six boxes, so 1234 becomes two
                ' blanks followed by 1234.
                szData = szData.PadLeft(6, " ")
                Call SetStrCol(objSheet, szData, "DH", 32, 0, 6, 4)

                szData = getItemData(szFnameSjis, "KNOdate0")
                ' SetStrColDate places the year, month and day of row 32 in columns ER, FC and FN.
                Call SetStrColDate(objSheet, szData, "ER", 32)

                '一般、特定建設業者の区別
                '個別業法は前回記載
                If bgKani = False Then
                    szData = getItemData(szFnameSjis, "KNOcode1")
                    szData = szData.PadLeft(2, "0")
                    Call SetStrCol(objSheet, szData, "BH", 36, 0, 2, 4)
                    szData = getItemData(szFnameSjis, "KNOkubun1")
                    Select Case getStrLeft(szData, 2)
                        Case "国土"
                            Call Add二重線(objSheet, "BQ37", "CF37")
                        Case "知事"
                            Call Add二重線(objSheet, "BQ36", "CF36")
                    End Select
                    szData = getItemData(szFnameSjis, "KNOtiji1")
                    .Cells(37, "BQ") = szData & "知事"

                    szData = getItemData(szFnameSjis, "KNOtoku1")
                    Select Case szData
                        Case "般"
                            Call Add二重線(objSheet, "CP37", "CR37")
                        Case "特"
                            Call Add二重線(objSheet, "CP36", "CR36")
                    End Select

                    '建設業の種類 KNOsen1
                    szData = getItemData(szFnameSjis, "KNOsen1")
                    szData = szData.PadLeft(2, "0")
                    .Shapes("Rectangle 3").TextFrame.Characters.Text = szData.Substring(0, 1)
                    .Shapes("Rectangle 4").TextFrame.Characters.Text = szData.Substring(1, 1)

                    '許可年月日 法改正で削除されたので、採用しない
                    szData = getItemData(szFnameSjis, "KNOno1")
                    szData = szData.PadLeft(6, " ")
                    Call SetStrCol(objSheet, szData, "DH", 36, 0, 6, 4)
                    szData = getItemData(szFnameSjis, "KNOdate1")
                    Call SetStrColDate(objSheet, szData, "ER", 36)
                End If

                '審査基準日
                szData = getItemData(szFnameSjis, "sinDate")
                ' The examination date uses its own routine, which writes to columns BA, BL and BW
                ' instead of ER, FC and FN.
                Call SetStrColDate審査基準日(objSheet, szData, 39)

                '申請区分　1-1
                szData = getItemData(szFnameSjis, "sinseiKubun")
                ' Left returns an empty string for an empty value, so the cell is cleared instead
                ' of raising an error, as Substring would.
                .Cells(42, "AT") = Left(szData, 1)

                '処理区分1
                szData = getItemData(szFnameSjis, "shoriKubun1")
                ' shoriKubun1 is not padded, so a one-character value fills the first box and
                ' blanks the second.
                Call SetStrCol(objSheet, szData, "AT", 45, 0, 2, 4)

                '処理区分2
                szData = getItemData(szFnameSjis, "shoriKubun2")
                Call SetStrCol(objSheet, szData, "BD", 45, 0, 2, 4)

                '④資本金額
                szData = getItemData(szFnameSjis, "sihonkin")
                ' Commas are removed and the amount is right-aligned in ten characters. For
                ' example, 12,345 becomes five spaces followed by 12345 before SetStrColKingaku
                ' spreads it over the amount boxes.
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                Call SetStrColKingaku(objSheet, szData, "AT", 48)

                '③法人の区分
                szData = getItemData(szFnameSjis, "hojin")
                .Cells(48, "EE") = Left(szData, 1)
                ' nCol01 holds the sheet row for the first line of boxes, and nRow01 holds the row
                ' for characters past the first line. A value of 0 in nRow01 means the item has
                ' only one line.
                nCol01 = 51
                nRow01 = 54
                '商号（フリガナ） corpKana 1-20
                szData = getItemData(szFnameSjis, "corpKana")
                If bgKani = True Then
                    szData = 商号フリガナを法人種別を取って取得(szData)
                End If
                ' Each row has twenty boxes seven columns apart. Characters 1 to 20 go to row 51
                ' and characters 21 to 40 go to row 54; anything past 40 is dropped.
                Call SetStrCol(objSheet, szData, "AT", nCol01, nRow01, 20, 7)
                nCol01 = 57
                nRow01 = 60
                '商号又は名称 全角10文字 corpName 2-20
                szData = getItemData(szFnameSjis, "corpName")
                If bgKani = True Then
                    szData = 商号を略称で取得(szData)
                End If
                Call SetStrCol(objSheet, szData, "AT", nCol01, nRow01, 20, 7)

                nCol01 = 63
                nRow01 = 0
                '代表者の役職氏名　全角10文字 daiKana 1-20
                szData = getItemData(szFnameSjis, "daiKana")
                Call SetStrCol(objSheet, szData, "AT", nCol01, nRow01, 20, 7)

                nCol01 = 66
                nRow01 = 0
                '代表者の役職氏名　全角10文字 daiName 20-20
                szData = getItemData(szFnameSjis, "daiName")
                ' Only ten boxes are used here with no second row, so daiName is cut at ten
                ' characters.
                Call SetStrCol(objSheet, szData, "AT", nCol01, nRow01, 10, 7)

                '本社地区コード 0-5
                nCol01 = 69   'sikucode
                nRow01 = 0
                '本社地区コード　5桁 nihonDaiCode 0-5
                szData = getItemData(szFnameSjis, "sikucode")
                Call SetStrCol(objSheet, szData, "AT", nCol01, nRow01, 5, 4)

                nCol01 = 72   '本店の所在地
                nRow01 = 75
                '本店の所在地1 adr 1-20
                szData = getItemData(szFnameSjis, "adr")
                Call SetStrCol(objSheet, szData, "AT", nCol01, nRow01, 20, 7)

                nCol01 = 78   '郵便番号
                nRow01 = 0
                '郵便番号上３桁
                szData = getItemData(szFnameSjis, "yubin")
                ' yubin is expected as three digits, a separator and four digits, so the later
                ' Mid(szData, 5) gives the last four, as in 123-4567 giving 4567. A value shorter
                ' than five characters leaves them blank.
                Call SetStrCol(objSheet, szData, "AT", nCol01, nRow01, 3, 4)

                '郵便番号下４桁
                szData = Mid(szData, 5)
                Call SetStrCol(objSheet, szData, "BH", nCol01, nRow01, 4, 4)

                nCol01 = 78   '電話番号
                nRow01 = 0
                '電話番号　13桁 
                szData = getItemData(szFnameSjis, "tel")
                ' The thirteen characters of tel, including any separators, each take one box four
                ' columns apart starting at DE78.
                Call SetStrCol(objSheet, szData, "DE", nCol01, nRow01, 13, 4)

                '建設業、建設生コンクリート
                建設業ExOut(objSheet, szFnameSjis, 0, 83)
                建設業ExOut(objSheet, szFnameSjis, 1, 86)

                '自己資本
                If bgKani = True Then
                    szItem = "P3_自己資本額"
                Else
                    szItem = "jikosihon"
                End If
                szData = getItemData(szFnameSjis, szItem)
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                Call SetStrColKingaku(objSheet, szData, "AT", 98)

                szData = getItemData(szFnameSjis, "jikosihonHeikin")
                ' The length check keeps Substring from throwing on an empty value. An empty value
                ' leaves CV98 as it is in the template.
                If szData.Length > 0 Then
                    .cells(98, "CV").Value = szData.Substring(0, 1)
                End If

                If bgKani = True Then
                    szItem = "P1_自己資本当期"
                Else
                    szItem = "jikosihonKijyun"
                End If
                szData = getItemData(szFnameSjis, szItem)
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                ' Unlike the AT amounts, these values go through plain SetStrCol with a step of
                ' three columns and no extra gap between digit groups.
                Call SetStrCol(objSheet, szData, "ER", 98, 0, 10, 3)

                '自己資本（前期）
                If bgKani = True Then
                    szItem = "P1_自己資本前期"
                Else
                    szItem = "jikosihonPre"
                End If
                szData = getItemData(szFnameSjis, szItem)
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szData, "ER", 102, 0, 10, 3)

                '利益額
                If bgKani = True Then
                    szItem = "P3_利益額"
                Else
                    szItem = "rieki"
                End If
                szData = getItemData(szFnameSjis, szItem)
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                Call SetStrColKingaku(objSheet, szData, "AT", 108)

                '営業利益（当期）
                szData = getItemData(szFnameSjis, "eigyoRiekiToki")
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szData, "CQ", 115, 0, 10, 3)

                '営業利益（前期）
                szData = getItemData(szFnameSjis, "eigyoRiekiPre")
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szData, "ER", 115, 0, 10, 3)

                '減価償却額（当期）
                szData = getItemData(szFnameSjis, "genkaToki")
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szData, "CQ", 119, 0, 10, 3)

                '減価償却額（前期）
                szData = getItemData(szFnameSjis, "genkaPre")
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szData, "ER", 119, 0, 10, 3)

                '職員数
                szData = getItemData(szFnameSjis, "shokuin")
                szData = szData.Replace(",", "")
                szData = szData.PadLeft(6, " ")
                ' The staff count is padded to six characters because SetStrColNinzu reads exactly
                ' six positions.
                Call SetStrColNinzu(objSheet, szData, "AT", 126)

                '分析番号
                szData = getItemData(szFnameSjis, "bunsekiNo")
                szData = szData.Replace(",", "")
                ' Zero padding turns 42 into 000042, so all six boxes hold a digit.
                szData = szData.PadLeft(6, "0")
                Call SetStrCol(objSheet, szData, "AT", 132, 0, 6, 4)

                '商号又は事務所名
                szData = getItemData(szFnameSjis, "bunsekiName")
                ' Only 香川県 puts the name at CC132 unmerged. Every other template first merges
                ' CG132:GB133, so the name spans the two-row box.
                Select Case szgTodo
                    Case "香川県"
                        .cells(132, "CC").Value = szData
                    Case Else
                        .range("CG132:GB133").Merge()
                        .cells(132, "CG").Value = szData
                End Select

                '通知番号 tuchiNo　152行 
                szData = getItemData(szFnameSjis, "tuchiNo")
                ' The notice number and the notice date share nRowTuchi, so both move together to
                ' row 152 for the four listed templates.
                Select Case szgTodo
                    Case "宮城県", "秋田県", "佐賀県", "国交省"
                        nRowTuchi = 152
                    Case Else
                        nRowTuchi = 151
                End Select
                ' An empty number writes nothing, which leaves whatever the template has in that
                ' cell.
                If szData.Length > 0 Then
                    .cells(nRowTuchi, "A").Value = "第　" & szData & "　号"
                End If

                '通知年月日 tuchiDate 152行 
                szData = getItemData(szFnameSjis, "tuchiDate")
                ' The notice date is written as text only when isYukoDate accepts it; otherwise
                ' the cell is left untouched.
                If isYukoDate(szData) = True Then
                    .cells(nRowTuchi, "CP").Value = szData
                End If

                '再審査
                szData = getItemData(szFnameSjis, "saisin")
                ' The <br> markers in the text file become line breaks in the merged block.
                .range("A153:CO157").Merge()
                .cells(153, "A").Value = szData.Replace("<br>", vbNewLine)
                .range("A153:CO157").HorizontalAlignment = xlCenter

                '再審査理由　”再審査”の記載内容と同じ saisinRiyu
                szData = getItemData(szFnameSjis, "saisinRiyu")
                ' The reason block uses the same <br> to line-break conversion as the block above
                ' it, merged over CP153:GD157.
                .range("CP153:GD157").Merge()
                .cells(153, "CP").Value = szData.Replace("<br>", vbNewLine)
                .range("CP153").HorizontalAlignment = xlCenter

                ' Each branch writes the contact department, name and telephone into the cells of
                ' that template, and every branch except 北海道 also writes the fax. Most branches
                ' merge each range before writing, so the value spans the box.
                Select Case szgTodo
                    Case "北海道"
                        '担当 課
                        szData = getItemData(szFnameSjis, "tantoBusho")
                        .cells(170, "M").Value = szData
                        '担当 氏名
                        szData = getItemData(szFnameSjis, "tantoName")
                        .cells(170, "CC").Value = szData
                        '担当 電話
                        szData = getItemData(szFnameSjis, "tantoTel")
                        .cells(170, "EN").Value = szData

                    Case "香川県"
                        '担当 課
                        szData = getItemData(szFnameSjis, "tantoBusho")
                        .cells(170, "M").Value = szData
                        '担当 氏名
                        szData = getItemData(szFnameSjis, "tantoName")
                        .cells(170, "BT").Value = szData

                        '担当 電話 tantoTel 行 EJ
                        szData = getItemData(szFnameSjis, "tantoTel")
                        .cells(170, "EJ").Value = szData

                        '担当 Fax
                        szData = getItemData(szFnameSjis, "tantoFax")
                        .cells(171, "M").Value = szData

                    Case "宮城県"
                        '担当 課
                        szData = getItemData(szFnameSjis, "tantoBusho")
                        .Range("O168:BF168").Merge()
                        .cells(168, "O").Value = szData

                        '担当 氏名
                        szData = getItemData(szFnameSjis, "tantoName")
                        .Range("CC168:DQ168").Merge()
                        .cells(168, "CC").Value = szData

                        '担当 電話
                        szData = getItemData(szFnameSjis, "tantoTel")
                        .Range("EN168:GC168").Merge()
                        .cells(168, "EN").Value = szData

                        '担当 Fax
                        szData = getItemData(szFnameSjis, "tantoFax")
                        .Range("V170:BF170").Merge()
                        .cells(170, "V").Value = szData
                        ' This removes the underline from the Fax cell.
                        .Range("V170").Font.Underline = xlUnderlineStyleNone

                    ' These three templates use the same layout one row lower than the default
                    ' branch.
                    Case "秋田県", "佐賀県", "国交省"
                        '担当 課
                        szData = getItemData(szFnameSjis, "tantoBusho")
                        .Range("O169:BF169").Merge()
                        .cells(169, "O").Value = szData
                        '担当 氏名
                        szData = getItemData(szFnameSjis, "tantoName")
                        .Range("CC169:DQ169").Merge()
                        .cells(169, "CC").Value = szData
                        '担当 電話
                        szData = getItemData(szFnameSjis, "tantoTel")
                        .Range("EN169:GC169").Merge()
                        .cells(169, "EN").Value = szData

                        '担当 Fax
                        szData = getItemData(szFnameSjis, "tantoFax")
                        .Range("V171:BF171").Merge()
                        .cells(171, "V").Value = szData

                    Case Else
                        '担当 課
                        szData = getItemData(szFnameSjis, "tantoBusho")
                        .Range("O167:BF167").Merge()
                        .cells(167, "O").Value = szData

                        '担当 氏名
                        szData = getItemData(szFnameSjis, "tantoName")
                        .Range("CC167:DQ167").Merge()
                        .cells(167, "CC").Value = szData

                        '担当 電話
                        szData = getItemData(szFnameSjis, "tantoTel")
                        .Range("EN167:GC167").Merge()
                        .cells(167, "EN").Value = szData

                        '担当 Fax
                        szData = getItemData(szFnameSjis, "tantoFax")
                        .Range("V169:BF169").Merge()
                        .cells(169, "V").Value = szData

                End Select

            End With

            ' Activating the sheet before Excel is shown makes the application-form sheet the one
            ' on screen.
            If bVisible = True Then
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            ' Any error raised while closing Excel is swallowed, so the message above is the only
            ' one the user sees.
            Try
                ' Excel is quit only while it is still hidden, so a window the user can already
                ' see is left open. Visible is passed through CBool because the late-bound
                ' property comes back as Object.
                If objExcel IsNot Nothing AndAlso CBool(objExcel.Visible) = False Then
                    ' Turning alerts off stops Quit from prompting to save the half-filled
                    ' workbook.
                    objExcel.DisplayAlerts = False
                    objExcel.Quit()
                    ' objExcel is ByRef, so this also clears the caller's variable.
                    objExcel = Nothing
                End If
            Catch
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the shapes whose names match the five listed connector names and leaves every other
    ''' shape in place. Names are compared exactly, so a template whose shapes are named differently
    ''' keeps them all.
    ''' </summary>
    Private Sub Delete打消線(ByRef sheet As Object)

        Dim shName As String

        For Each s As Object In sheet.Shapes
            shName = s.Name
            Select Case shName
                Case "直線コネクタ 6", "直線コネクタ 8", "直線コネクタ 10", "直線コネクタ 12", "直線コネクタ 13"
                    s.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads the items r{row}c0 to r{row}c27 and writes the first character of each non-empty one
    ''' into sheet row exRow. Writing starts at AT and steps four columns per item, for 28 boxes in
    ''' all. For example, row 1 reads keys r1c0 to r1c27.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, ByVal szFnameSjis As String, ByVal row As Integer, ByVal exRow As Integer)
        Dim ii As Integer = 0
        Dim szTgt As String = ""
        Dim szData As String = ""
        Dim szCol As String = ""
        Dim szColT As String = "AT"

        With sheet
            For ii = 0 To 27
                szTgt = "r" & Trim(row) & "c" & Trim(ii)
                szData = getItemData(szFnameSjis, szTgt)
                szCol = GetSzCol(szColT, ii * 4)
                ' An empty item leaves its cell as it is, instead of clearing it.
                If szData.Length > 0 Then
                    .cells(exRow, szCol).Value = szData.Substring(0, 1)

                End If
            Next

        End With
    End Sub
    ''' <summary>
    ''' Writes six characters into row iRow at column offsets 0, 4, 8, 13, 17 and 21 from szCol. The
    ''' extra column after the third box matches a three-and-three grouping of the digits. The
    ''' caller must pass at least six characters; FenvovexKeieikiboExOut pads to six.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, iRow As Long)

        Dim ii As Integer = 0
        Dim szTxt As String = ""
        Dim szColT As String = ""
        Dim nCol As Integer = 0

        ' An empty string writes no cells at all, so the template's boxes keep their content.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            nCol = 0
            For ii = 0 To 5

                If szStr.Length >= ii Then
                    szTxt = szStr.Substring(ii, 1)
                Else
                    szTxt = ""
                End If
                szColT = GetSzCol(szCol, nCol)
                .cells(iRow, szColT).Value = szTxt
                If ii = 2 Then
                    nCol = nCol + 5
                Else
                    nCol = nCol + 4
                End If
            Next
        End With

    End Sub
    ''' <summary>
    ''' Writes ten characters into row iRow at column offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39
    ''' from szCol. The extra column after positions 0, 3 and 6 splits the digits into groups of
    ''' one, three, three and three. The caller must pass at least ten characters, which the padding
    ''' in FenvovexKeieikiboExOut provides.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, iRow As Long)

        Dim ii As Integer = 0
        Dim szTxt As String = ""
        Dim szColT As String = ""
        Dim nCol As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            nCol = 0
            For ii = 0 To 9
                ' The check admits ii equal to the length, so this branch relies on the string
                ' having at least ten characters.
                If szStr.Length >= ii Then
                    szTxt = szStr.Substring(ii, 1)
                Else
                    szTxt = ""
                End If
                szColT = GetSzCol(szCol, nCol)
                .cells(iRow, szColT).Value = szTxt
                Select Case ii
                    Case 0, 3, 6
                        nCol = nCol + 5
                    Case Else
                        nCol = nCol + 4
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Splits a date into era year, month and day and writes each as two digits into columns BA, BL
    ''' and BW of row iRow. A string that isYukoDate rejects writes nothing.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, ByVal szStr As String, iRow As Long)

        Dim ii As Integer = 0
        Dim nenT As String = ""
        Dim gatsuT As String = ""
        Dim hiT As String = ""

        If isYukoDate(szStr) = False Then
            Exit Sub
        End If

        ' A string that IsDate can parse is first rewritten by getWarekiNoSpace, so the split
        ' below only depends on the 年, 月 and 日 markers.
        If IsDate(szStr) = True Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr) 'ルーチンではスペースなするため、最初の空を除く
        ' Removing the era names leaves only the year number. For example, 令和5年4月1日 becomes
        ' 5年4月1日.
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr) 'ルーチンではスペースなするため、最初の空を除く

        ' InStr is one-based, so Substring(0, ii - 1) takes the text before the marker and
        ' Substring(ii) takes the text after it. For 5年4月1日, the year is 5, padded to 05, and 4月1日
        ' remains.
        ii = InStr(szStr, "年")
        If ii > 0 Then
            nenT = szStr.Substring(0, ii - 1)
            nenT = Trim(nenT)
            '2017/11/10 申請書が正しければここは必要がないかも。 
            nenT = nenT.PadLeft(2, "0"c)
            szStr = szStr.Substring(ii)
        End If
        ii = InStr(szStr, "月")
        If ii > 0 Then
            gatsuT = szStr.Substring(0, ii - 1)
            '2017/11/10 申請書が正しければここは必要がないかも。 
            gatsuT = gatsuT.PadLeft(2, "0"c)
            szStr = szStr.Substring(ii)
        End If
        ' For the remaining 1日, the day becomes 01. A missing marker leaves its part empty, and
        ' SetStrCol then blanks both of its boxes.
        ii = InStr(szStr, "日")
        If ii > 0 Then
            hiT = szStr.Substring(0, ii - 1)
            '2017/11/10 申請書が正しければここは必要がないかも。 
            hiT = hiT.PadLeft(2, "0"c)
            szStr = szStr.Substring(ii)
        End If

        '年（平成　→　２）
        Call SetStrCol(sheet, nenT, "BA", iRow, 0, 2, 4)
        '月（４　→　0４）
        Call SetStrCol(sheet, gatsuT, "BL", iRow, 0, 2, 4)
        '日（１　→　0１）
        Call SetStrCol(sheet, hiT, "BW", iRow, 0, 2, 4)

    End Sub
    ''' <summary>
    ''' Works like SetStrColDate審査基準日, but writes the year, month and day into columns ER, FC and
    ''' FN.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, iRow As Long)

        Dim ii As Integer = 0
        Dim nenT As String = ""
        Dim gatsuT As String = ""
        Dim hiT As String = ""

        If isYukoDate(szStr) = False Then
            Exit Sub
        End If


        If IsDate(szStr) = True Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr) 'ルーチンではスペースなするため、最初の空を除く
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")

        szStr = Trim(szStr) 'ルーチンではスペースなするため、最初の空を除く

        ii = InStr(szStr, "年")
        If ii > 0 Then
            nenT = szStr.Substring(0, ii - 1)
            nenT = Trim(nenT)
            '2017/11/10 申請書が正しければここは必要がないかも。 
            nenT = nenT.PadLeft(2, "0"c)
            szStr = szStr.Substring(ii)
        End If
        ii = InStr(szStr, "月")
        If ii > 0 Then
            gatsuT = szStr.Substring(0, ii - 1)
            '2017/11/10 申請書が正しければここは必要がないかも。 
            gatsuT = gatsuT.PadLeft(2, "0"c)
            szStr = szStr.Substring(ii)
        End If
        ii = InStr(szStr, "日")
        If ii > 0 Then
            hiT = szStr.Substring(0, ii - 1)
            '2017/11/10 申請書が正しければここは必要がないかも。 
            hiT = hiT.PadLeft(2, "0"c)
            szStr = szStr.Substring(ii)
        End If

        '年（平成　→　２）EE32
        Call SetStrCol(sheet, nenT, "ER", iRow, 0, 2, 4)
        '月（４　→　0４）
        Call SetStrCol(sheet, gatsuT, "FC", iRow, 0, 2, 4)
        '日（１　→　0１）
        Call SetStrCol(sheet, hiT, "FN", iRow, 0, 2, 4)

    End Sub

    ''' <summary>
    ''' Writes szStr one character per cell, starting at szCol and stepping iColStep columns, across
    ''' iColNum cells of row iRow1. When iRow2 is not zero, characters iColNum+1 to 2×iColNum go to
    ''' the same columns of row iRow2. For example, "ABC" with iColNum 2 puts A and B on the first
    ''' row and C plus a blank on the second.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, _
                           ByVal szStr As String, _
                           ByVal szCol As String, _
                           ByVal iRow1 As Long, _
                           ByVal iRow2 As Long, _
                           ByVal iColNum As Long, _
                           ByVal iColStep As Long)
        Dim ii As Long
        Dim szTxt As String
        Dim szTgt As String
        With sheet
            For ii = 1 To iColNum
                ' Mid is one-based, matching ii. When szStr runs out, an empty string is written,
                ' so earlier content in the remaining boxes is cleared.
                If Len(szStr) >= ii Then
                    szTxt = Mid(szStr, ii, 1)
                Else
                    szTxt = ""
                End If
                szTgt = GetSzCol(szCol, (ii - 1) * iColStep) & Trim(iRow1)
                .Range(szTgt).Value = szTxt
            Next

            ' Characters past the first row are written only when a second row is given; otherwise
            ' they are dropped.
            If iRow2 <> 0 Then
                For ii = 1 To iColNum
                    If Len(szStr) >= ii + iColNum Then
                        szTxt = Mid(szStr, ii + iColNum, 1)
                    Else
                        szTxt = ""
                    End If
                    szTgt = GetSzCol(szCol, (ii - 1) * iColStep) & Trim(iRow2)
                    .Range(szTgt).Value = szTxt
                Next
            End If

        End With

    End Sub
    ''' <summary>
    ''' Draws two horizontal lines from the left edge of szRange1 to the right edge of szRange2,
    ''' using the height of szRange1. The lines sit 2 points above and 2 points below the vertical
    ''' middle of that range. For example, a top of 100 and a height of 12 give lines at 104 and
    ''' 108.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)
        Dim xx1 As Integer = 0
        Dim yy1 As Integer = 0
        Dim xx2 As Integer = 0
        Dim yy2 As Integer = 0
        Dim xx12 As Integer = 0
        Dim xx22 As Integer = 0
        Dim yy12 As Integer = 0
        Dim yy22 As Integer = 0

        With sheet
            xx1 = .Range(szRange1).Left
            yy1 = .Range(szRange1).Top
            ' xx2 is the width from the left of the first range to the right edge of the second,
            ' so xx1 + xx2 is that right edge.
            xx2 = .Range(szRange2).Left + .Range(szRange2).Width - xx1
            yy2 = .Range(szRange1).Height

        End With

        xx12 = xx1
        xx22 = xx1 + xx2
        yy12 = CInt(yy1 + yy2 / 2 - 2)
        yy22 = CInt(yy1 + yy2 / 2 + 2)

        Call drawLineExe(sheet, xx12, yy12, xx22, yy12)
        Call drawLineExe(sheet, xx12, yy22, xx22, yy22)

    End Sub
    ''' <summary>
    ''' Adds one black line shape and names it KCSHAPE followed by the next value of the global
    ''' counter igKousinShpNum.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)

        ' With bgPrintImage False, no lines are drawn anywhere in this module and the counter does
        ' not advance.
        If bgPrintImage = False Then
            Exit Sub
        Else

            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str puts a leading space before a positive number, and Trim removes it. For
                ' example, a counter of 4 gives the name KCSHAPE5.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1

        End If

    End Sub

End Module
