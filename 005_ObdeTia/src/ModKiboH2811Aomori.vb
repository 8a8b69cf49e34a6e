' Fills a copy of an Excel application form from a key-value answers file in the temp folder,
' driving Excel through late-bound COM calls. The entry routine checks that the template exists,
' asks before replacing any existing output, copies the template to the output path, opens that
' copy in a new Excel instance and passes the instance to the fill routine. The fill routine reads
' each item by key from tempSjis.txt. It writes each item either as one character per printed box,
' through SetStrCol and its money, head-count and date variants, or as pairs of horizontal lines
' that Add二重線 draws across cell spans chosen by the item's value. Shared globals steer the layout:
' szgTodo picks the sheet and some per-prefecture cells, bgKani switches to other item keys and
' skips the second license row, and bgPrintImage decides whether any lines are drawn.
Imports System.IO
Imports System.Globalization

Module ModKiboH2811Aomori
    ''' <summary>
    ''' Only the copy at szgDstFullPath is opened in Excel, never the template. On success the
    ''' filled workbook is left open and visible for the user.
    ''' </summary>
    Public Sub FenvovexKeieiKiboH2811AomoriExOutMain()
        'エクセルファイル存在チェック
        If File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        '出力先ファイル存在チェック
        If File.Exists(szgDstFullPath) Then
            ' Choosing Cancel keeps the existing output file and stops before Excel is started.
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                ' The old output is removed first because File.Copy with two arguments fails when
                ' the destination already exists.
                File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを削除できませんでした。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If

        '出力先ファイル生成
        File.Copy(szgSrcFullPath, szgDstFullPath)

        'エクセルを開く
        Dim objExcel As Object = Nothing
        Try

            'ブック作成
            objExcel = CreateObject("Excel.Application")
            ' The fill routine looks its sheet up through the application's sheets collection, so
            ' the copy must be open before it is called.
            objExcel.workbooks.open(szgDstFullPath)

            'データを埋める
            FenvovexKeieiKiboH2811AomoriExOut(objExcel, True)
            ' An Excel that the fill did not show (no answers file) is quit.
            If objExcel IsNot Nothing AndAlso Not objExcel.visible Then QuitExcel(objExcel)

        Catch ex As Exception
            ' Any failure while starting Excel or opening the copy ends here, and an Excel that
            ' was started is quit. The copied file stays in place.
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Writes every answer into the open workbook. With bVisible True, Excel is shown at the end
    ''' and left running for the user. With False, the caller keeps a hidden instance. Failures
    ''' after the answers file is found are caught here, so they do not reach the caller.
    ''' </summary>
    Public Sub FenvovexKeieiKiboH2811AomoriExOut(ByRef objExcel As Object, bVisible As Boolean)
        '変数宣言
        Dim szFnameSjis As String = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis += "tempSjis.txt"
        ' Without the answers file nothing is written and Excel stays hidden. The entry routine
        ' relies on that to quit the instance.
        If Not File.Exists(szFnameSjis) Then
            MsgBox("ファイルがありません（" + szFnameSjis + "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim szdata As String = ""
        Dim iYoRow As Integer = 0
        Dim iYoRow2 As Integer = 0
        Dim szItemName As String = ""
        Dim i As Integer = 0
        Dim szSheetName As String = "様式第二十五号の十一"

        ' Only 青森県 uses the 経審申請書 sheet, and every other szgTodo looks for the default sheet name.
        ' A sheet that is not found throws into the Catch below.
        Select Case szgTodo
            Case "青森県" : szSheetName = "経審申請書"
        End Select

        Try
            sheet = objExcel.sheets(szSheetName)

            ModExcel.DeleteAddShape(sheet)

            With sheet

                Dim cInfoCal As New CultureInfo("ja-JP", True)
                cInfoCal.DateTimeFormat.Calendar = New JapaneseCalendar()
                Dim dtToday As DateTime = Now

                '申請年月日
                szdata = ModExcel.getItemData(szFnameSjis, "date")
                Dim iRowShift As Integer
                .Cells(9, "B") = ModDateCommon.getWareki(szdata, 1)

                '申請区分
                szdata = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
                ' Only the first character selects the spans. Values 1 to 5 each draw a fixed set,
                ' and any other or empty value draws none. For a pair such as A11 and CQ10, the
                ' line still sits on row 11, because Add二重線 takes only the left edge and width of
                ' the second cell.
                If szdata.Length > 0 Then
                    Select Case szdata.Substring(0, 1)
                        Case "1"
                            Add二重線(sheet, "BQ6", "DT6")
                            Add二重線(sheet, "A12", "CQ12")
                        Case "2"
                            Add二重線(sheet, "BQ6", "DT6")
                            Add二重線(sheet, "BQ7", "DT7")
                            Add二重線(sheet, "A12", "CQ12")
                            Add二重線(sheet, "A13", "CQ13")
                        Case "3"
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "BQ6", "DT6")
                            Add二重線(sheet, "A11", "CQ10")
                            Add二重線(sheet, "A12", "CQ12")
                        Case "4"
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "A11", "CQ10")
                        Case "5"
                            Add二重線(sheet, "BQ5", "DT5")
                            Add二重線(sheet, "BQ7", "DT7")
                            Add二重線(sheet, "A11", "CQ10")
                            Add二重線(sheet, "A13", "CQ13")

                        Case Else
                    End Select
                End If

                '申請者（宛先）
                szdata = ModExcel.getItemData(szFnameSjis, "sinKubun")
                ' Lines go through the two rows among 20, 21 and 22 that do not belong to the
                ' named title. For example, 知事 marks rows 20 and 21. An unmatched value draws
                ' nothing.
                Select Case szgTodo
                    Case Else
                        Select Case szdata
                            Case "地方整備局長"
                                Add二重線(sheet, "P21", "AI21")
                                Add二重線(sheet, "P22", "AI22")
                                Exit Select
                            Case "北海道開発局長"
                                Add二重線(sheet, "P20", "AI20")
                                Add二重線(sheet, "P22", "AI22")
                                Exit Select
                            Case "知事"
                                Add二重線(sheet, "P20", "AI20")
                                Add二重線(sheet, "P21", "AI21")
                                Exit Select
                        End Select

                End Select

                '申請先知事
                szdata = ModExcel.getItemData(szFnameSjis, "sinTiji")
                ' For 静岡県, B22 is left as in the template. Every other prefecture writes the given
                ' name followed by 知事.
                Select Case szgTodo
                    Case "静岡県"
                    Case Else
                        .Cells(22, "B") = szdata + "　知事"
                End Select

                Select Case szgTodo
                    Case Else
                        '届出者
                        szdata = ModExcel.getItemData(szFnameSjis, "dairiAdr")
                        .Cells(17, "DG") = szdata

                        szdata = ModExcel.getItemData(szFnameSjis, "dairiName")
                        .Cells(18, "DG") = szdata

                        szdata = ModExcel.getItemData(szFnameSjis, "sinAdr")
                        .Cells(20, "DG") = szdata

                        szdata = ModExcel.getItemData(szFnameSjis, "sinCorp")
                        .Cells(21, "DG") = szdata

                        szdata = ModExcel.getItemData(szFnameSjis, "sinDaiName")
                        .Cells(22, "DG") = szdata
                        .Cells(22, "DG").HorizontalAlignment = xlLeft

                End Select

                '申請者（経____審査営業所コード）
                szdata = ModExcel.getItemData(szFnameSjis, "KNOcode0")
                ' Zero-padding to two characters makes a single-digit code fill both boxes. For
                ' example, "7" becomes "07", written to BI32 and to the box four columns to its
                ' right.
                szdata = szdata.PadLeft(2, "0")
                SetStrCol(sheet, szdata, "BI", 32, 0, 2, 4)

                '申請者（経____審査区分０行目）
                szdata = ModExcel.getItemData(szFnameSjis, "KNOkubun0")
                ' Only the first two characters are compared. 国土 draws across BR:CG on row 33 and
                ' 知事 on row 32; any other value draws nothing.
                Select Case ModString.getStrLeft(szdata, 2)
                    Case "国土"
                        Add二重線(sheet, "BR33", "CG33")
                        Exit Select
                    Case "知事"
                        Add二重線(sheet, "BR32", "CG32")
                        Exit Select
                End Select

                '申請者（経__知事６：審査行政庁０行目）
                szdata = ModExcel.getItemData(szFnameSjis, "KNOtiji0")
                .Cells(33, "BR") = szdata + "知事"

                '申請者（経____審査特記者０行目）
                szdata = ModExcel.getItemData(szFnameSjis, "KNOtoku0")
                ' 般 marks CQ:CS on row 33 and 特 marks it on row 32. Any other value leaves both
                ' rows unmarked.
                Select Case szdata
                    Case "般"
                        Add二重線(sheet, "CQ33", "CS33")
                        Exit Select
                    Case "特"
                        Add二重線(sheet, "CQ32", "CS32")
                        Exit Select
                End Select

                '申請者（経____審査統計区分０行目）
                szdata = ModExcel.getItemData(szFnameSjis, "KNOsen0")
                ' The two digits go into named text-box shapes rather than cells. For example, "5"
                ' becomes "05", giving "0" and "5", and a longer value shows only its first two
                ' characters. A missing shape throws into the Catch.
                szdata = szdata.PadLeft(2, "0")
                .Shapes("Rectangle 1").TextFrame.Characters.Text = szdata.Substring(0, 1)
                .Shapes("Rectangle 2").TextFrame.Characters.Text = szdata.Substring(1, 1)

                '申請者（経____審査認定書番号０行目）
                szdata = ModExcel.getItemData(szFnameSjis, "KNOno0")
                ' Space-padding right-aligns the number in six boxes at DI32. For example, "123"
                ' leaves the first three boxes blank.
                szdata = szdata.PadLeft(6, " ")
                SetStrCol(sheet, szdata, "DI", 32, 0, 6, 4)

                '申請者（経____審査有効期間満了日０行目）
                szdata = ModExcel.getItemData(szFnameSjis, "KNOdate0")
                ' Writes the era name and the two-digit year, month and day of the expiry date on
                ' row 32. A date that isYukoDate rejects writes nothing.
                SetStrColDate(sheet, szdata, "ES", 32)

                ' Simplified mode skips the whole second license row. Full mode fills rows 36 and
                ' 37 with the same layout as rows 32 and 33, but leaves the office code and
                ' statistics digits untouched when they are empty.
                If Not bgKani Then
                    '申請者（経____審査営業所コード１行目）
                    szdata = ModExcel.getItemData(szFnameSjis, "KNOcode1")
                    If szdata.Length > 0 Then
                        szdata = szdata.PadLeft(2, "0")
                        SetStrCol(sheet, szdata, "BI", 36, 0, 2, 4)
                    End If

                    '申請者（経____審査区分１行目）
                    szdata = ModExcel.getItemData(szFnameSjis, "KNOkubun1")
                    Select Case ModString.getStrLeft(szdata, 2)
                        Case "国土"
                            Add二重線(sheet, "BR37", "CG37")
                            Exit Select
                        Case "知事"
                            Add二重線(sheet, "BR36", "CG36")
                            Exit Select
                    End Select

                    '申請者（経__知事７：審査行政庁１行目）
                    szdata = ModExcel.getItemData(szFnameSjis, "KNOtiji1")
                    .Cells(37, "BR") = szdata + "知事"

                    '申請者（経____審査特記者１行目）
                    szdata = ModExcel.getItemData(szFnameSjis, "KNOtoku1")
                    Select Case szdata
                        Case "般"
                            Add二重線(sheet, "CQ37", "CS37")
                            Exit Select
                        Case "特"
                            Add二重線(sheet, "CQ36", "CS36")
                            Exit Select
                    End Select

                    '申請者（経____審査統計区分１行目）
                    szdata = ModExcel.getItemData(szFnameSjis, "KNOsen1")
                    If szdata.Length > 0 Then
                        szdata = szdata.PadLeft(2, "0")
                        Select Case szgTodo
                            Case Else
                                .Shapes("Rectangle 3").TextFrame.Characters.Text = szdata.Substring(0, 1)
                                .Shapes("Rectangle 4").TextFrame.Characters.Text = szdata.Substring(1, 1)
                        End Select
                    End If

                    '申請者（経____審査認定書番号１行目）
                    szdata = ModExcel.getItemData(szFnameSjis, "KNOno1")
                    szdata = szdata.PadLeft(6, " ")
                    SetStrCol(sheet, szdata, "DI", 36, 0, 6, 4)

                    '申請者（経____審査有効期間満了日１行目）
                    szdata = ModExcel.getItemData(szFnameSjis, "KNOdate1")
                    SetStrColDate(sheet, szdata, "ES", 36)
                End If

                '申請者（審__査基準事業年度終了の日）
                szdata = ModExcel.getItemData(szFnameSjis, "sinDate")
                SetStrColDate審査基準日(sheet, szdata, 39)

                '申請区分
                szdata = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
                ' An empty value leaves the cell blank.
                .Cells(42, "AU") = Left(szdata, 1)

                '処理区分１
                szdata = ModExcel.getItemData(szFnameSjis, "shoriKubun1")
                ' Each code gets two boxes, at AU45 and BE45. A one-character code blanks the
                ' second box, and characters beyond two are dropped.
                SetStrCol(sheet, szdata, "AU", 45, 0, 2, 4)

                '処理区分２
                szdata = ModExcel.getItemData(szFnameSjis, "shoriKubun2")
                SetStrCol(sheet, szdata, "BE", 45, 0, 2, 4)

                '法人の場合
                szdata = ModExcel.getItemData(szFnameSjis, "hojin")
                .Cells(49, "AU") = Left(szdata, 1)

                '資本金
                szdata = ModExcel.getItemData(szFnameSjis, "sihonkin")
                szdata = szdata.Replace(",", "")
                ' Pads with spaces, so the digits land in the last boxes. E.g. "1234567" leaves
                ' the first three boxes blank.
                szdata = szdata.PadLeft(10, " ")
                SetStrColKingaku(sheet, szdata, "BP", 49)

                '法人番号
                szdata = ModExcel.getItemData(szFnameSjis, "hojinNo")
                ' Thirteen boxes, one digit each. No padding is applied, so the number is
                ' left-aligned.
                SetStrCol(sheet, szdata, "DT", 49, 0, 13, 4)

                ' Two-row field: the first 20 characters go to row 52 and the next 20 to row 55,
                ' in boxes seven columns apart. Text beyond 40 characters is not shown.
                iYoRow = 52
                iYoRow2 = 55
                '商号又は名称（フリガナ）
                szdata = ModExcel.getItemData(szFnameSjis, "corpKana")

                If bgKani Then
                    szdata = ModString.商号フリガナを法人種別を取って取得(szdata)
                End If
                SetStrCol(sheet, szdata, "AU", iYoRow, iYoRow2, 20, 7)

                iYoRow = 58 : iYoRow2 = 61
                '商号又は名称（漢字）
                szdata = ModExcel.getItemData(szFnameSjis, "corpName")
                If bgKani Then
                    szdata = ModString.商号を略称で取得(szdata)
                End If

                SetStrCol(sheet, szdata, "AU", iYoRow, iYoRow2, 20, 7)

                iYoRow = 64
                iYoRow2 = 0
                '代表者氏名（フリガナ）
                szdata = ModExcel.getItemData(szFnameSjis, "daiKana")
                SetStrCol(sheet, szdata, "AU", iYoRow, iYoRow2, 20, 7)

                iYoRow = 67
                iYoRow2 = 0
                '代表者氏名（漢字）
                szdata = ModExcel.getItemData(szFnameSjis, "daiName")
                ' The kanji name gets only ten boxes, against twenty for its reading on row 64.
                SetStrCol(sheet, szdata, "AU", iYoRow, iYoRow2, 10, 7)

                iYoRow = 70
                iYoRow2 = 0
                '市区町村コード
                szdata = ModExcel.getItemData(szFnameSjis, "sikucode")
                SetStrCol(sheet, szdata, "AU", iYoRow, iYoRow2, 5, 4)

                iYoRow = 73 : iYoRow2 = 76
                '本店･主たる営業所又は主たる事務所の所在地
                szdata = ModExcel.getItemData(szFnameSjis, "adr")
                SetStrCol(sheet, szdata, "AU", iYoRow, iYoRow2, 20, 7)

                iYoRow = 79
                iYoRow2 = 0
                '郵便番号
                szdata = ModExcel.getItemData(szFnameSjis, "yubin")
                ' The first three characters fill the three postal boxes starting at AU79.
                SetStrCol(sheet, szdata, "AU", iYoRow, iYoRow2, 3, 4)
                ' Skips the first three digits and the separator, e.g. "123-4567" gives "4567".
                ' A value shorter than five characters leaves these boxes blank.
                szdata = Mid(szdata, 5)
                SetStrCol(sheet, szdata, "BI", iYoRow, iYoRow2, 4, 4)

                iYoRow = 79
                iYoRow2 = 0
                '電話番号
                szdata = ModExcel.getItemData(szFnameSjis, "tel")
                ' Shares row 79 with the postal code, using thirteen boxes from DF.
                SetStrCol(sheet, szdata, "DF", iYoRow, iYoRow2, 13, 4)

                '建設業
                建設業ExOut(sheet, szFnameSjis, 0, 84)

                '建築工事業
                建設業ExOut(sheet, szFnameSjis, 1, 87)

                ' iRowShift moves every field from the own-capital block onward down by that many
                ' rows. Only 広島県 shifts, by 11, so its own-capital amount lands on row 109 instead
                ' of 98.
                iRowShift = 0

                Select Case szgTodo
                    Case "広島県"
                        sheet.cells(102, "DG").Value = ModMain.szgCorp

                        iRowShift = 11
                        Exit Select
                    Case "三重県"
                        ' 三重県 writes the company name at DH92 without shifting the rows below.
                        sheet.cells(92, "DH").Value = ModMain.szgCorp
                        Exit Select
                End Select

                '自己資本額
                If bgKani Then
                    ' Simplified mode reads this figure from a different key. The cell layout
                    ' stays the same.
                    szItemName = "P3_自己資本額"
                Else
                    szItemName = "jikosihon"
                End If

                szdata = ModExcel.getItemData(szFnameSjis, szItemName)
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(10, " ")
                SetStrColKingaku(sheet, szdata, "AT", 98 + iRowShift)

                '自己資本額平均
                szdata = ModExcel.getItemData(szFnameSjis, "jikosihonHeikin")
                If szdata.Length > 0 Then
                    ' Only the first character is written, and an empty value leaves CV as in the
                    ' template.
                    sheet.cells(98 + iRowShift, "CV").Value = szdata.Substring(0, 1)
                End If

                '自己資本額決算期当期
                If bgKani Then
                    szItemName = "P1_自己資本当期"
                Else
                    szItemName = "jikosihonKijyun"
                End If
                szdata = ModExcel.getItemData(szFnameSjis, szItemName)
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(10, " ")
                ' Ten boxes, three columns apart, starting at ER. Unlike SetStrColKingaku, there
                ' are no wider gaps.
                SetStrCol(sheet, szdata, "ER", 98 + iRowShift, 0, 10, 3)

                '自己資本額決算期前期
                If bgKani Then
                    szItemName = "P1_自己資本前期"
                Else
                    szItemName = "jikosihonPre"
                End If

                szdata = ModExcel.getItemData(szFnameSjis, szItemName)
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(10, " ")
                SetStrCol(sheet, szdata, "ER", 102 + iRowShift, 0, 10, 3)

                '利益額
                If bgKani Then
                    szItemName = "P3_利益額"
                Else
                    szItemName = "rieki"
                End If
                szdata = ModExcel.getItemData(szFnameSjis, szItemName)
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(10, " ")
                SetStrColKingaku(sheet, szdata, "AT", 108 + iRowShift)

                '経常利益当期
                szdata = ModExcel.getItemData(szFnameSjis, "eigyoRiekiToki")
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(10, " ")
                SetStrCol(sheet, szdata, "CQ", 115 + iRowShift, 0, 10, 3)

                '経常利益前期
                szdata = ModExcel.getItemData(szFnameSjis, "eigyoRiekiPre")
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(10, " ")
                SetStrCol(sheet, szdata, "ER", 115 + iRowShift, 0, 10, 3)

                '減価償却額当期
                szdata = ModExcel.getItemData(szFnameSjis, "genkaToki")
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(10, " ")
                SetStrCol(sheet, szdata, "CQ", 119 + iRowShift, 0, 10, 3)

                '減価償却額前期
                szdata = ModExcel.getItemData(szFnameSjis, "genkaPre")
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(10, " ")
                SetStrCol(sheet, szdata, "ER", 119 + iRowShift, 0, 10, 3)

                '技術職員数
                szdata = ModExcel.getItemData(szFnameSjis, "shokuin")
                szdata = szdata.Replace(",", "")
                szdata = szdata.PadLeft(6, " ")
                SetStrColNinzu(sheet, szdata, "AT", 126 + iRowShift)

                '分析番号
                szdata = ModExcel.getItemData(szFnameSjis, "bunsekiNo")
                szdata = szdata.Replace(",", "")
                ' Zero-padded, unlike the amounts. For example, "42" is written as "000042".
                szdata = szdata.PadLeft(6, "0")
                SetStrCol(sheet, szdata, "AT", 132 + iRowShift, 0, 6, 4)

                '分析機関(発注機関)名(ここは２行)
                szdata = ModExcel.getItemData(szFnameSjis, "bunsekiName")
                Select Case szgTodo
                    Case Else
                        ' The name cell is merged across both rows before the name is written into
                        ' it.
                        .range("CG" + CStr(132 + iRowShift) + ":GB" + CStr(133 + iRowShift)).Merge()
                End Select
                .cells(132 + iRowShift, "CG").Value = szdata

                '通知番号
                szdata = ModExcel.getItemData(szFnameSjis, "tuchiNo")
                Select Case szgTodo
                    Case Else
                        ' i is set here and reused by the notice-date step below, so the date
                        ' lands on the same row 151 plus any shift.
                        i = 151
                        If szdata.Length > 0 Then
                            .cells(i + iRowShift, "A").Value = "第　" & szdata & "　号"
                        End If
                End Select

                '通知日付
                szdata = ModExcel.getItemData(szFnameSjis, "tuchiDate")

                ' An empty or invalid date leaves CP unchanged.
                If ModExcel.isYukoDate(szdata) Then
                    .cells(i + iRowShift, "CP").Value = ModDateCommon.getWareki(szdata, 1)
                End If

                '最新の審 ※審査時点の日付
                szdata = ModExcel.getItemData(szFnameSjis, "saisin")
                ' Each reason block is merged over five rows before it is written. <br> markers
                ' from the answers file become line breaks inside the merged cell.
                .range("A" + CStr(153 + iRowShift) + ":CO" + CStr(157 + iRowShift)).Merge()
                .cells(153 + iRowShift, "A").Value = szdata.Replace("<br>", vbNewLine)
                .range("A" + CStr(153 + iRowShift)).HorizontalAlignment = xlCenter

                '最新の審査欄参考日付
                szdata = ModExcel.getItemData(szFnameSjis, "saisinRiyu")
                .range("CP" + CStr(153 + iRowShift) + ":GD" + CStr(157 + iRowShift)).Merge()
                .cells(153 + iRowShift, "CP").Value = szdata.Replace("<br>", vbNewLine)
                .range("CP" + CStr(153 + iRowShift)).HorizontalAlignment = xlCenter

                ' The two branches differ only in the FAX cell: V174 for 青森県 and Y172 for everyone
                ' else.
                Select Case szgTodo
                    Case "青森県"

                        '担当者 所属部署
                        szdata = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                        .range("O170:BF170").Merge()
                        .cells(170, "O").Value = szdata

                        '担当者 氏名
                        szdata = ModExcel.getItemData(szFnameSjis, "tantoName")
                        .range("CC170:DQ170").Merge()
                        .cells(170, "CC").Value = szdata

                        '担当者 電話番号
                        szdata = ModExcel.getItemData(szFnameSjis, "tantoTel")
                        .range("EN170:GC170").Merge()
                        .cells(170, "EN").Value = szdata

                        '担当者 FAX
                        szdata = ModExcel.getItemData(szFnameSjis, "tantoFax")
                        .range("V174:BF174").Merge()
                        .cells(174, "V").Value = szdata

                    Case Else
                        '担当者 所属部署
                        szdata = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                        .range("O170:BF170").Merge()
                        .cells(170, "O").Value = szdata

                        '担当者 氏名
                        szdata = ModExcel.getItemData(szFnameSjis, "tantoName")
                        .range("CC170:DQ170").Merge()
                        .cells(170, "CC").Value = szdata

                        '担当者 電話番号
                        szdata = ModExcel.getItemData(szFnameSjis, "tantoTel")
                        .range("EN170:GC170").Merge()
                        .cells(170, "EN").Value = szdata

                        '担当者 FAX
                        szdata = ModExcel.getItemData(szFnameSjis, "tantoFax")
                        .range("Y172:BF172").Merge()
                        .cells(172, "Y").Value = szdata

                End Select

            End With

            ' Activating the sheet before showing Excel makes the filled form the one the user
            ' sees first.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Cells already written are not undone, and the copied output file stays on disk.
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the shapes with any of the four listed names and leaves all other shapes alone.
    ''' </summary>
    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim szShapeName As String = ""
        Dim obj As Object

        For Each obj In sheet.Shapes
            szShapeName = obj.Name
            If szShapeName = "Line 7" _
                OrElse szShapeName = "Line 8" _
                OrElse szShapeName = "Line 9" _
                OrElse szShapeName = "Line 10" _
                Then
                obj.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes the shapes with any of the five listed connector names and leaves all other shapes
    ''' alone.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        Dim szShapeName As String = ""
        Dim obj As Object

        For Each obj In sheet.Shapes
            szShapeName = obj.Name
            If szShapeName = "直線コネクタ 6" _
                OrElse szShapeName = "直線コネクタ 7" _
                OrElse szShapeName = "直線コネクタ 9" _
                OrElse szShapeName = "直線コネクタ 10" _
                OrElse szShapeName = "直線コネクタ 14" _
                Then
                obj.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes the shapes with any of the five listed connector names and leaves all other shapes
    ''' alone.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim szShapeName As String = ""
        Dim obj As Object

        For Each obj In sheet.Shapes
            szShapeName = obj.Name
            If szShapeName = "直線コネクタ 5" _
                OrElse szShapeName = "直線コネクタ 6" _
                OrElse szShapeName = "直線コネクタ 7" _
                OrElse szShapeName = "直線コネクタ 8" _
                OrElse szShapeName = "直線コネクタ 9" _
                Then
                obj.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills one row of 29 single-character boxes. The key r{row}c{n}, for n from 0 to 28, goes to
    ''' the cell n times four columns right of AU on exRow. For example, row 1 and n 3 read key r1c3
    ''' into AU plus 12 columns. Only the first character is written, and an empty answer leaves its
    ''' cell as in the template.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, ByVal szFnameSjis As String, ByVal row As Integer, ByVal exRow As Integer)
        Dim imoji As Integer = 0
        Dim szdata As String = ""
        Dim txtname As String = ""
        Dim szCol As String = ""
        Dim szStartCol As String = "AU"

        With sheet
            For imoji = 0 To 28

                '経事情
                txtname = "r" + Trim(CStr(row)) + "c" + Trim(CStr(imoji))
                szdata = ModExcel.getItemData(szFnameSjis, txtname)
                szCol = ModExcel.GetSzCol(szStartCol, imoji * 4)
                If szdata.Length > 0 Then
                    .cells(exRow, szCol).Value = szdata.Substring(0, 1)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Six boxes for a head count, with one extra column of gap after the third box. The offsets
    ''' from szCol are 0, 4, 8, 13, 17 and 21. The caller pads to six characters, so the count is
    ''' right-aligned.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szval As String = ""
        Dim szCol2 As String = ""
        Dim iStep As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iStep = 0
            For i = 0 To 6 - 1
                If szStr.Length >= i Then
                    szval = szStr.Substring(i, 1)
                Else
                    szval = ""
                End If
                szCol2 = ModExcel.GetSzCol(szCol, iStep)

                .cells(iRow, szCol2).Value = szval
                If i = 2 Then
                    iStep += 5
                Else
                    iStep += 4
                End If

            Next
        End With

    End Sub

    ''' <summary>
    ''' Ten boxes for an amount, with a five-column step instead of four after the first, fourth and
    ''' seventh box. The offsets are 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39. Callers pad to ten
    ''' characters, so the digits sit in the last boxes.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szval As String = ""
        Dim szCol2 As String = ""
        Dim iStep As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            iStep = 0
            For i = 0 To 10 - 1
                If szStr.Length >= i Then
                    szval = szStr.Substring(i, 1)
                Else
                    szval = ""
                End If
                szCol2 = ModExcel.GetSzCol(szCol, iStep)
                .cells(iRow, szCol2).Value = szval
                Select Case i
                    Case 0 : iStep += 5
                    Case 3 : iStep += 5
                    Case 6 : iStep += 5
                    Case Else : iStep += 4
                End Select
            Next
        End With

    End Sub

    ''' <summary>
    ''' Splits a date into two-digit year, month and day boxes at BB, BM and BX on the given row. A
    ''' value that IsDate accepts is first rewritten by getWarekiNoSpace. Only 平成 and 令和 are removed
    ''' here, so the year is whatever text remains before 年.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long)
        Dim iPosi As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        If ModExcel.isYukoDate(szStr) = False Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        '年月日で分ける
        iPosi = InStr(szStr, "年")
        If iPosi > 0 Then
            szYear = szStr.Substring(0, iPosi - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPosi)
        End If
        ' A missing marker leaves that part empty, and SetStrCol then blanks its two boxes.
        iPosi = InStr(szStr, "月")
        If iPosi > 0 Then
            szMonth = szStr.Substring(0, iPosi - 1)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPosi)
        End If
        iPosi = InStr(szStr, "日")
        If iPosi > 0 Then
            szDay = szStr.Substring(0, iPosi - 1)
            szDay = szDay.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPosi)
        End If

        SetStrCol(sheet, szYear, "BB", iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, "BM", iRow, 0, 2, 4)
        SetStrCol(sheet, szDay, "BX", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Uses the same split as the base-date routine, but for the expiry columns. The first two
    ''' characters, the era name, go to EL before any era is removed. Year, month and day then go to
    ''' ES, FD and FO. 明治 and 昭和 are removed as well. A value under two characters writes nothing.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim iPosi As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        If ModExcel.isYukoDate(szStr) = False Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
        End If
        If szStr.Length < 2 Then
            Exit Sub
        End If
        sheet.Range("EL" + Trim(CStr(iRow))).Value = szStr.Substring(0, 2)

        szStr = Trim(szStr)
        szStr = szStr.Replace("明治", "")
        szStr = szStr.Replace("昭和", "")
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        '年月日で分ける
        iPosi = InStr(szStr, "年")
        If iPosi > 0 Then
            szYear = szStr.Substring(0, iPosi - 1)
            szYear = Trim(szYear)
            szYear = szYear.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPosi)
        End If
        iPosi = InStr(szStr, "月")
        If iPosi > 0 Then
            szMonth = szStr.Substring(0, iPosi - 1)
            szMonth = szMonth.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPosi)
        End If
        iPosi = InStr(szStr, "日")
        If iPosi > 0 Then
            szDay = szStr.Substring(0, iPosi - 1)
            szDay = szDay.PadLeft(2, "0"c)
            szStr = szStr.Substring(iPosi)
        End If

        SetStrCol(sheet, szYear, "ES", iRow, 0, 2, 4)
        SetStrCol(sheet, szMonth, "FD", iRow, 0, 2, 4)
        SetStrCol(sheet, szDay, "FO", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' Lays a string out one character per box. Characters 1 to iColNum go to row iRow1, from szCol
    ''' onward, each box iColStep columns further right. When iRow2 is not zero, characters
    ''' iColNum+1 to 2*iColNum continue on iRow2 in the same columns. Boxes past the end of the
    ''' string are set empty, which clears any template text. For example, "ABC" with two boxes and
    ''' a second row gives A and B, then C and a blank.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)

        Dim i As Long = 0
        Dim szVal As String = ""

        Dim szCol2 As String = ""

        With sheet
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szVal = Mid(szStr, i, 1)
                Else
                    szVal = ""
                End If
                szCol2 = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow1))
                .Range(szCol2).Value = szVal
            Next

            If iRow2 <> 0 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szVal = Mid(szStr, i + iColNum, 1)
                    Else
                        szVal = ""
                    End If
                    szCol2 = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(CStr(iRow2))
                    .Range(szCol2).Value = szVal
                Next
            End If
        End With

    End Sub

    ''' <summary>
    ''' Draws two horizontal lines from the left edge of szRange1 to the right edge of szRange2, 4
    ''' points apart and centred on szRange1's height. Only the left and width of szRange2 are read,
    ''' so its row does not matter. For example, a top of 100 and a height of 12 give lines at 104
    ''' and 108.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim pointX As Integer = 0
        Dim pointY As Integer = 0
        Dim lineLeft As Integer = 0
        Dim lineRight As Integer = 0
        Dim lineTop As Integer = 0
        Dim lineBottom As Integer = 0

        With sheet
            x1 = .Range(szRange1).Left
            y1 = .Range(szRange1).Top
            pointX = .Range(szRange2).Left + .Range(szRange2).Width - x1
            pointY = .Range(szRange1).Height
        End With

        lineLeft = x1
        lineRight = x1 + pointX
        lineTop = CInt(y1 + (pointY / 2) - 2)
        lineBottom = CInt(y1 + (pointY / 2) + 2)
        drawLineExe(sheet, lineLeft, lineTop, lineRight, lineTop)
        drawLineExe(sheet, lineLeft, lineBottom, lineRight, lineBottom)
    End Sub

    ''' <summary>
    ''' Nothing is drawn unless bgPrintImage is set. Each line is named KCSHAPE plus the next
    ''' counter value, with Trim removing the leading space that Str adds. The shared igKousinShpNum
    ''' then advances, so successive lines get successive numbers.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim shape As Object

        If bgPrintImage = False Then
            Exit Sub
        End If

        shape = sheet.Shapes.AddLine(x1, y1, x2, y2)
        shape.Line.ForeColor.RGB = RGB(0, 0, 0)
        shape.Name = "KCSHAPE" + Trim(Str(igKousinShpNum + 1))
        shape.Line.Visible = True
        shape = Nothing

        igKousinShpNum += 1
    End Sub

End Module
