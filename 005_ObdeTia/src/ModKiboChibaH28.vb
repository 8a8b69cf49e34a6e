''' <summary>
''' Produces a filled-in Excel application form from a template workbook. The main routine copies
''' the template at szgSrcFullPath to szgDstFullPath, opens the copy in a late-bound Excel instance
''' and hands it to the fill routine. The fill routine picks the worksheet by the authority name in
''' szgTodo, reads each item by key from tempSjis.txt in the temp folder through getItemData, and
''' writes it into cells, mostly one character per cell through SetStrCol and its amount, head-count
''' and date variants. Choices to be struck out get double lines from Add二重線, which draws only when
''' bgPrintImage is set and numbers each shape through the shared counter igKousinShpNum. bgKani
''' switches the source keys for several items and skips the second permit line, and Excel stays
''' open only when the fill reaches its end.
''' </summary>
Module ModKiboChibaH28

    ''' <summary>
    ''' Entry point. It checks the files, makes a fresh copy of the template, and fills that copy,
    ''' so the template itself is never written to.
    ''' </summary>
    Public Sub FenvovexKeieiKiboChibaExOutMain()

        ' Without the template there is nothing to copy, so the routine stops before touching the
        ' destination.
        If Not System.IO.File.Exists(szgSrcFullPath) Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' An existing output file is replaced only after the user agrees. File.Copy below is
        ' called without overwrite, so the old file must be gone first.
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            ' A file that cannot be deleted (for example, one open in Excel) ends the run here
            ' instead of failing at the copy.
            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを削除できませんでした。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If
        ' The copy is the workbook that Excel opens and fills.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        'エクセルを開く
        Dim objExcel As Object = Nothing
        Try
            ' Late binding needs no Excel reference at build time. A missing Excel or a failed
            ' open lands in the Catch, which quits an Excel that was started.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            ' bVisible is True, so on success the fill activates the sheet and leaves Excel
            ' showing for the user.
            FenvovexKeieikiboChibaExOut(objExcel, True)
            ' An Excel that the fill did not show (no answers file) is quit.
            If objExcel IsNot Nothing AndAlso Not objExcel.visible Then QuitExcel(objExcel)

        Catch ex As Exception
            ' Any failure in starting Excel or opening the copy ends up here, and an Excel
            ' instance that was already created is quit so it does not stay hidden in the
            ' background.
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try

    End Sub

    ''' <summary>
    ''' Writes every form item onto one worksheet of the workbook already open in objExcel. Each
    ''' value comes from getItemData by key, is padded or split as the form needs, and is placed
    ''' cell by cell. When bVisible is True and no error occurs, the sheet is activated and Excel is
    ''' made visible. Errors inside are caught here, Excel is quit and a message is shown, so
    ''' callers never see an exception from this routine.
    ''' </summary>
    Public Sub FenvovexKeieikiboChibaExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)

        ' The answers file is tempSjis.txt in the temp folder. AppendBackslash makes sure the
        ' folder path ends with a separator before the name is added.
        Dim szFnameSjis As String = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "tempSjis.txt"

        ' Exiting here leaves Excel hidden, so the main routine's visibility check then quits it.
        If Not System.IO.File.Exists(szFnameSjis) Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing

        Dim szItemData As String = ""
        Dim iRow2 As Integer = 0
        Dim iRow As Integer = 0

        Dim code As String = ""
        Dim iRowExcel As Integer = 0

        ' Default sheet name. Any szgTodo value not listed below keeps it.
        Dim szSheetName As String = "様式第二十五号の十一"

        ' Only the worksheet name differs per authority here. The cell layout below is shared
        ' except where szgTodo is checked again.
        Select Case szgTodo
            Case "九州地方", "大分県"
                szSheetName = "申請書"
            Case "福井県"
                szSheetName = "★経審申請書"
            Case "京都府"
                szSheetName = "経審申請書（H28.6.1～10.31まで）"
            Case "大阪府"
                szSheetName = "経審申請書（新）"
            Case "栃木県"
                szSheetName = "経審申請書【改正】"
            Case "国交省", "四国地方", "福島県", "新潟県", "神奈川県", "長野県", "石川県", "香川県"
                szSheetName = "経審申請書"
            Case "鹿児島県"
                szSheetName = "経審申請書（280601新様式）"
        End Select

        Try
            ' A sheet name missing from the workbook throws, and the Catch at the end quits Excel.
            sheet = objExcel.sheets(szSheetName)
            ' Runs before any line is drawn, so it cannot remove lines that this fill adds later.
            DeleteAddShape(sheet)

            With sheet

                ' A ja-JP culture on the Japanese calendar, so the date formats below give the era
                ' year, not the Western year.
                Dim cul As New System.Globalization.CultureInfo("ja-JP", True)
                cul.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                Dim dateTimeNow As Date = Now()

                ' For these three authorities, named line shapes in the template are removed
                ' before the new strike lines are drawn.
                Select Case szgTodo
                    Case "千葉県"
                        Delete打消線千葉(sheet)
                    Case "神奈川県"
                        Delete打消線神奈川(sheet)
                    Case "佐賀県"
                        Delete打消線佐賀(sheet)
                End Select

                '基本情報
                szItemData = getItemData(szFnameSjis, "date")

                ' For 奈良県 the date is split into era year, month and day cells. A value that is
                ' not a date leaves those cells untouched. Every other authority gets the raw text
                ' in B9.
                Select Case szgTodo
                    Case "奈良県"
                        If IsDate(szItemData) Then
                            Dim d As DateTime = CType(szItemData, DateTime)
                            d = szItemData
                            Dim row As Integer = 9
                            ' With the Japanese calendar, "yy" gives the two-digit year within the
                            ' era. For example, 1 May 2019 gives "01".
                            .Cells(row, "EZ") = d.ToString("yy", cul)
                            .Cells(row, "FK") = d.ToString("MM", cul)
                            .Cells(row, "FV") = d.ToString("dd", cul)
                        End If
                    Case Else
                        .Cells(9, "B") = szItemData
                End Select

                '申請区分
                szItemData = getItemData(szFnameSjis, "sinseiKubun")
                Dim strWk As String = ""
                ' Only the first character of the application category counts. Values "1" to "5"
                ' each strike a fixed set of rows, while any other value or an empty string
                ' strikes nothing.
                If szItemData.Length > 0 Then
                    strWk = szItemData.Substring(0, 1)
                    Select Case strWk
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
                    End Select
                End If

                '申請(審査)区分
                szItemData = getItemData(szFnameSjis, "sinKubun")

                ' Strikes out the authority lines that do not apply. 愛知県 uses one row fewer than
                ' the other layouts, so only one line is struck there.
                Select Case szgTodo
                    Case "愛知県"
                        Select Case szItemData
                            Case "地方整備局長"
                                Add二重線(sheet, "P22", "AI22")
                            Case "知事"
                                Add二重線(sheet, "P21", "AI21")
                        End Select
                    Case Else
                        Select Case szItemData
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
                End Select

                ' The value is prefixed to the fixed text 地方整備局長. Its cell depends on the
                ' authority.
                szItemData = getItemData(szFnameSjis, "sinSei")
                Select Case szgTodo
                    Case "愛知県"
                        .Cells(21, "B") = szItemData & "地方整備局長"
                    Case "静岡県"
                        .Cells(20, "T") = szItemData & "地方整備局長"
                    Case Else
                        .Cells(20, "B") = szItemData & "地方整備局長"
                End Select
                ' The prefecture name goes before 知事 in B22, except on the 静岡県 form, where 知事 is
                ' already on the sheet.
                szItemData = getItemData(szFnameSjis, "sinTiji")
                Select Case szgTodo
                    Case "静岡県"
                        '静岡の場合はすでに知事が印字されている
                    Case Else
                        .Cells(22, "B") = szItemData & "　知事"
                End Select

                ' The agent's address and name sit two rows higher on the 三重県 form, where the name
                ' is also left-aligned.
                Select Case szgTodo
                    Case "三重県"
                        szItemData = getItemData(szFnameSjis, "dairiAdr")
                        .Cells(16, "DG") = szItemData
                        szItemData = getItemData(szFnameSjis, "dairiName")
                        .Cells(17, "DG") = szItemData
                        .Cells(17, "DG").HorizontalAlignment = xlLeft
                    Case Else
                        szItemData = getItemData(szFnameSjis, "dairiAdr")
                        .Cells(18, "DG") = szItemData
                        szItemData = getItemData(szFnameSjis, "dairiName")
                        .Cells(19, "DG") = szItemData
                End Select

                ' Applicant address, company name and representative go to rows 20, 21 and 22 in
                ' column DG.
                szItemData = getItemData(szFnameSjis, "sinAdr")
                .Cells(20, "DG") = szItemData
                szItemData = getItemData(szFnameSjis, "sinAdr")
                .Cells(20, "DG") = szItemData
                szItemData = getItemData(szFnameSjis, "sinCorp")
                .Cells(21, "DG") = szItemData
                szItemData = getItemData(szFnameSjis, "sinDaiName")
                .Cells(22, "DG") = szItemData
                .Cells(22, "DG").HorizontalAlignment = xlLeft

                ' The permit code is zero-padded to two characters and written one character per
                ' cell, four columns apart. For example, "5" becomes "05", so "0" goes in BI32 and
                ' "5" four columns to the right. An empty value is written as "00".
                szItemData = getItemData(szFnameSjis, "KNOcode0")
                szItemData = szItemData.PadLeft(2, "0"c)
                Call SetStrCol(sheet, szItemData, "BI", 32, 0, 2, 4)
                szItemData = getItemData(szFnameSjis, "KNOkubun0")
                ' Only the first two characters decide which line is struck. Anything other than
                ' 国土 or 知事 strikes nothing.
                Select Case getStrLeft(szItemData, 2)
                    Case "国土"
                        Add二重線(sheet, "BR33", "CG33")
                    Case "知事"
                        Add二重線(sheet, "BR32", "CG32")
                End Select
                szItemData = getItemData(szFnameSjis, "KNOtiji0")
                .Cells(33, "BR") = szItemData & "知事"
                szItemData = getItemData(szFnameSjis, "KNOtoku0")
                ' 般 strikes row 33 and 特 strikes row 32 of the general/special column. Other
                ' values strike neither.
                Select Case szItemData
                    Case "般"
                        Add二重線(sheet, "CQ33", "CS33")
                    Case "特"
                        Add二重線(sheet, "CQ32", "CS32")
                End Select
                ' Two characters are written, one to each box. 広島県 takes them in cells CW32 and
                ' DA32, while other forms put them in the text boxes "Rectangle 1" and "Rectangle
                ' 2". A sheet without those shapes throws into the Catch below.
                szItemData = getItemData(szFnameSjis, "KNOsen0")
                szItemData = szItemData.PadLeft(2, "0"c)
                Select Case szgTodo
                    Case "広島県"
                        .range("CW32") = szItemData.Substring(0, 1)
                        .range("DA32") = szItemData.Substring(1, 1)
                    Case Else
                        .Shapes("Rectangle 1").TextFrame.Characters.Text = szItemData.Substring(0, 1)
                        .Shapes("Rectangle 2").TextFrame.Characters.Text = szItemData.Substring(1, 1)
                End Select

                szItemData = getItemData(szFnameSjis, "KNOno0")
                ' Padding with spaces right-aligns the permit number in six cells. For example,
                ' "123" becomes "   123", so the digits land in the last three cells and the first
                ' three are blanked.
                szItemData = szItemData.PadLeft(6, " "c)
                Call SetStrCol(sheet, szItemData, "DI", 32, 0, 6, 4)
                szItemData = getItemData(szFnameSjis, "KNOdate0")
                ' The permit date goes to the era-year, month and day cells that start at column
                ' ES on row 32.
                Call SetStrColDate(sheet, szItemData, "ES", 32)


                ' The second permit line (rows 36 and 37) is written only outside bgKani mode.
                ' Unlike the first line, its code and section number are skipped when empty, so
                ' they are not turned into "00".
                If Not bgKani Then
                    szItemData = getItemData(szFnameSjis, "KNOcode1")
                    If szItemData.Length > 0 Then
                        szItemData = szItemData.PadLeft(2, "0"c)
                        Call SetStrCol(sheet, szItemData, "BI", 36, 0, 2, 4)
                    End If
                    szItemData = getItemData(szFnameSjis, "KNOkubun1")
                    Select Case getStrLeft(szItemData, 2)
                        Case "国土"
                            Add二重線(sheet, "BR37", "CG37")
                        Case "知事"
                            Add二重線(sheet, "BR36", "CG36")
                    End Select
                    szItemData = getItemData(szFnameSjis, "KNOtiji1")
                    .Cells(37, "BR") = szItemData & "知事"
                    szItemData = getItemData(szFnameSjis, "KNOtoku1")
                    Select Case szItemData
                        Case "般"
                            Add二重線(sheet, "CQ37", "CS37")
                        Case "特"
                            Add二重線(sheet, "CQ36", "CS36")
                    End Select
                    szItemData = getItemData(szFnameSjis, "KNOsen1")
                    If szItemData.Length > 0 Then
                        szItemData = szItemData.PadLeft(2, "0"c)
                        Select Case szgTodo
                            Case "広島県"
                                .range("CW36") = szItemData.Substring(0, 1)
                                .range("DA36") = szItemData.Substring(1, 1)
                            Case Else
                                .Shapes("Rectangle 3").TextFrame.Characters.Text = szItemData.Substring(0, 1)
                                .Shapes("Rectangle 4").TextFrame.Characters.Text = szItemData.Substring(1, 1)
                        End Select
                    End If
                    szItemData = getItemData(szFnameSjis, "KNOno1")
                    szItemData = szItemData.PadLeft(6, " "c)
                    Call SetStrCol(sheet, szItemData, "DI", 36, 0, 6, 4)
                    szItemData = getItemData(szFnameSjis, "KNOdate1")
                    Call SetStrColDate(sheet, szItemData, "ES", 36)
                End If

                ' The review base date uses its own columns BB, BM and BX on row 39.
                szItemData = getItemData(szFnameSjis, "sinDate")
                Call SetStrColDate審査基準日(sheet, szItemData, 39)

                szItemData = getItemData(szFnameSjis, "sinseiKubun")
                ' Only the first character goes into the cell. An empty value leaves it blank.
                .Cells(42, "AU") = Left(szItemData, 1)
                ' Each processing category fills two single-character cells, four columns apart,
                ' on row 45.
                szItemData = getItemData(szFnameSjis, "shoriKubun1")
                Call SetStrCol(sheet, szItemData, "AU", 45, 0, 2, 4)
                szItemData = getItemData(szFnameSjis, "shoriKubun2")
                Call SetStrCol(sheet, szItemData, "BE", 45, 0, 2, 4)


                ' The capital amount loses its commas and is right-aligned in ten characters, so
                ' each digit falls under its printed place value.
                szItemData = getItemData(szFnameSjis, "sihonkin")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                Call SetStrColKingaku(sheet, szItemData, "AU", 48)

                ' Only the first character of the corporation flag is written.
                szItemData = getItemData(szFnameSjis, "hojin")
                .Cells(48, "EF") = Left(szItemData, 1)
                iRow = 51
                ' The overflow row is passed in iRow2 and is three rows below. 商号 text past 20
                ' characters continues on row 54, and anything past 40 characters is dropped.
                iRow2 = iRow + 3
                ' In bgKani mode the kana is first passed through 商号フリガナを法人種別を取って取得, and the
                ' result is laid out in the same grid.
                szItemData = getItemData(szFnameSjis, "corpKana")
                If bgKani Then
                    szItemData = 商号フリガナを法人種別を取って取得(szItemData)
                End If
                ' Twenty cells, seven columns apart. Characters 1 to 20 go to row 51, and
                ' characters 21 to 40 to row 54 at the same columns.
                SetStrCol(sheet, szItemData, "AU", iRow, iRow2, 20, 7)
                iRow = 57
                iRow2 = iRow + 3
                szItemData = getItemData(szFnameSjis, "corpName")
                If bgKani Then
                    szItemData = 商号を略称で取得(szItemData)
                End If
                SetStrCol(sheet, szItemData, "AU", iRow, iRow2, 20, 7)

                ' An iRow2 of 0 means no overflow row, so characters after the twentieth are not
                ' written.
                iRow = 63
                iRow2 = 0
                szItemData = getItemData(szFnameSjis, "daiKana")
                SetStrCol(sheet, szItemData, "AU", iRow, iRow2, 20, 7)

                iRow = 66
                iRow2 = 0
                szItemData = getItemData(szFnameSjis, "daiName")
                ' The representative name has ten cells and no overflow row.
                SetStrCol(sheet, szItemData, "AU", iRow, iRow2, 10, 7)

                iRow = 69
                iRow2 = 0
                szItemData = getItemData(szFnameSjis, "sikucode")
                ' Five cells, four columns apart, on row 69.
                SetStrCol(sheet, szItemData, "AU", iRow, iRow2, 5, 4)

                ' The address uses row 72 and overflows onto row 75, holding 40 characters at
                ' most.
                iRow = 72
                iRow2 = iRow + 3
                szItemData = getItemData(szFnameSjis, "adr")
                SetStrCol(sheet, szItemData, "AU", iRow, iRow2, 20, 7)

                iRow = 78
                iRow2 = 0
                ' The first three characters of the postal code go to AU78.
                szItemData = getItemData(szFnameSjis, "yubin")
                SetStrCol(sheet, szItemData, "AU", iRow, iRow2, 3, 4)
                ' The first three characters already went to AU. This skips the fourth character,
                ' so a value in the form 123-4567 puts 4567 under BI. A value shorter than five
                ' characters leaves BI blank.
                szItemData = Mid(szItemData, 5)
                Call SetStrCol(sheet, szItemData, "BI", iRow, iRow2, 4, 4)

                iRow = 78
                iRow2 = 0
                szItemData = getItemData(szFnameSjis, "tel")
                ' The phone number fills up to 13 cells from DF78, one character per cell, and
                ' later characters are dropped.
                SetStrCol(sheet, szItemData, "DF", iRow, iRow2, 13, 4)

                '建設業
                '建設業(0)
                Call 建設業ExOut(sheet, szFnameSjis, 0, 83)
                '建設業(1)
                Call 建設業ExOut(sheet, szFnameSjis, 1, 86)

                ' iAdd shifts every later row on the 広島県 form down by 11, because that form adds
                ' the company name at DG102 above them. 三重県 writes the name at DH92 without any
                ' shift.
                Dim iAdd As Integer = 0
                Select Case szgTodo
                    Case "広島県"
                        '商号を入力する
                        .cells(102, "DG").Value = szgCorp
                        iAdd = 11
                    Case "三重県"
                        '商号を入力する
                        .cells(92, "DH").Value = szgCorp
                End Select

                '自己資本額
                If bgKani Then
                    ' In bgKani mode the financial figures come from differently named keys
                    ' (P1_/P3_). Their formatting is the same either way.
                    szItemData = getItemData(szFnameSjis, "P3_自己資本額")
                Else
                    szItemData = getItemData(szFnameSjis, "jikosihon")
                End If
                ' Commas are stripped and the value is padded to ten characters, so
                ' SetStrColKingaku can place each digit by its fixed position.
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                Call SetStrColKingaku(sheet, szItemData, "AU", 98 + iAdd)

                szItemData = getItemData(szFnameSjis, "jikosihonHeikin")
                ' Only the first character of the average flag is written, and an empty value
                ' leaves CW blank.
                If szItemData.Length > 0 Then
                    .cells(98 + iAdd, "CW").Value = szItemData.Substring(0, 1)
                End If


                If bgKani Then
                    szItemData = getItemData(szFnameSjis, "P1_自己資本当期")
                Else
                    szItemData = getItemData(szFnameSjis, "jikosihonKijyun")
                End If
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                ' Here the ten characters go into plain cells three columns apart with no extra
                ' gaps, unlike the amount boxes filled by SetStrColKingaku.
                Call SetStrCol(sheet, szItemData, "ES", 98 + iAdd, 0, 10, 3)

                If bgKani Then
                    szItemData = getItemData(szFnameSjis, "P1_自己資本前期")
                Else
                    szItemData = getItemData(szFnameSjis, "jikosihonPre")
                End If
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                ' The previous-period equity sits four rows below the current-period equity, in
                ' the same columns.
                Call SetStrCol(sheet, szItemData, "ES", 102 + iAdd, 0, 10, 3)

                If bgKani Then
                    szItemData = getItemData(szFnameSjis, "P3_利益額")
                Else
                    szItemData = getItemData(szFnameSjis, "rieki")
                End If
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                ' The profit amount uses the same ten-box amount layout as capital and equity.
                Call SetStrColKingaku(sheet, szItemData, "AU", 108 + iAdd)

                szItemData = getItemData(szFnameSjis, "eigyoRiekiToki")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                ' Current-period values start at column CR and previous-period values at column
                ' ES, on the same row.
                Call SetStrCol(sheet, szItemData, "CR", 115 + iAdd, 0, 10, 3)
                szItemData = getItemData(szFnameSjis, "eigyoRiekiPre")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                Call SetStrCol(sheet, szItemData, "ES", 115 + iAdd, 0, 10, 3)

                szItemData = getItemData(szFnameSjis, "genkaToki")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                Call SetStrCol(sheet, szItemData, "CR", 119 + iAdd, 0, 10, 3)
                szItemData = getItemData(szFnameSjis, "genkaPre")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " "c)
                Call SetStrCol(sheet, szItemData, "ES", 119 + iAdd, 0, 10, 3)

                ' The staff count is right-aligned in six characters. SetStrColNinzu leaves one
                ' extra column between the thousands and hundreds digits.
                szItemData = getItemData(szFnameSjis, "shokuin")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(6, " "c)
                Call SetStrColNinzu(sheet, szItemData, "AU", 126 + iAdd)

                szItemData = getItemData(szFnameSjis, "bunsekiNo")
                szItemData = szItemData.Replace(",", "")
                ' The analysis number is zero-padded to six digits, so "123" becomes "000123".
                szItemData = szItemData.PadLeft(6, "0"c)
                Call SetStrCol(sheet, szItemData, "AU", 132 + iAdd, 0, 6, 4)
                szItemData = getItemData(szFnameSjis, "bunsekiName")

                ' On the 奈良県 form the name goes straight into CD132. Other forms first merge CG:GB
                ' across two rows so a long name has room.
                Select Case szgTodo
                    Case "奈良県"
                        .cells(132, "CD").Value = szItemData
                    Case Else
                        '20190328　CGがマージセル数が３だが、２として設定されていたため、それを修正。つぎの行だけマージ
                        .range("CG" & 132 + iAdd & ":GB" & 133 + iAdd).Merge()
                        .cells(132 + iAdd, "CG").Value = szItemData
                End Select

                szItemData = getItemData(szFnameSjis, "tuchiNo")
                Select Case szgTodo
                    Case Else
                        iRow = 152
                        If szItemData.Length > 0 Then
                            .cells(iRow + iAdd, "B").Value = "第　" & szItemData & "　号"
                        End If
                End Select

                szItemData = getItemData(szFnameSjis, "tuchiDate")
                ' The date is written only when isYukoDate accepts it.
                If isYukoDate(szItemData) Then
                    .cells(152 + iAdd, "CQ").Value = szItemData
                End If

                szItemData = getItemData(szFnameSjis, "saisin")
                ' The five rows are merged into one block, so the text with its line breaks can
                ' show centered in a single cell.
                .range("B" & 154 + iAdd & ":CP" & 158 + iAdd).Merge()
                ' <br> in the source text becomes a real line break inside the cell.
                .cells(154 + iAdd, "B").Value = szItemData.Replace("<br>", vbCrLf)
                .range("B" & 154 + iAdd).HorizontalAlignment = xlCenter

                szItemData = getItemData(szFnameSjis, "saisinRiyu")
                .range("CQ" & 154 + iAdd & ":GE" & 158 + iAdd).Merge()
                .cells(154 + iAdd, "CQ").Value = szItemData.Replace("<br>", vbCrLf)
                .range("CQ" & 154 + iAdd).HorizontalAlignment = xlCenter

                ' These authorities use rows 169 and 171, shifted by iAdd. Each field's cells are
                ' merged before the value is written to the first cell.
                Select Case szgTodo
                    Case "国交省", "関東地方", "近畿地方", "四国地方", "九州地方", "福島県", _
                          "岩手県", "秋田県", "群馬県", "千葉県", _
                          "埼玉県", "栃木県", "東京都", "神奈川県", "山梨県", "新潟県", "岐阜県", _
                          "石川県", "福井県", "長野県", "静岡県", "愛知県", "京都府", "大阪府", _
                          "岡山県", "富山県", "滋賀県", "三重県", "広島県", "島根県", "山口県", _
                          "愛媛県", "香川県", "佐賀県", "鹿児島県", "宮崎県", "大分県"

                        szItemData = getItemData(szFnameSjis, "tantoBusho")
                        .range("O" & 169 + iAdd & ":BF" & 169 + iAdd).Merge()
                        .cells(169 + iAdd, "O").Value = szItemData

                        szItemData = getItemData(szFnameSjis, "tantoName")
                        .range("CC" & 169 + iAdd & ":DQ" & 169 + iAdd).Merge()
                        .cells(169 + iAdd, "CC").Value = szItemData

                        szItemData = getItemData(szFnameSjis, "tantoTel")
                        .range("EN" & 169 + iAdd & ":GC" & 169 + iAdd).Merge()
                        .cells(169 + iAdd, "EN").Value = szItemData

                        szItemData = getItemData(szFnameSjis, "tantoFax")
                        .range("V" & 171 + iAdd & ":BF" & 171 + iAdd).Merge()
                        .cells(171 + iAdd, "V").Value = szItemData

                    ' 奈良県 writes into fixed cells without merging and ignores iAdd.
                    Case "奈良県"
                        szItemData = getItemData(szFnameSjis, "tantoBusho")
                        .cells(168, "M").Value = szItemData
                        szItemData = getItemData(szFnameSjis, "tantoName")
                        .cells(168, "CC").Value = szItemData

                        szItemData = getItemData(szFnameSjis, "tantoTel")
                        .cells(168, "EN").Value = szItemData

                        szItemData = getItemData(szFnameSjis, "tantoFax")
                        .cells(171, "W").Value = szItemData

                    ' Any other authority uses rows 167 and 169 without iAdd.
                    Case Else
                        szItemData = getItemData(szFnameSjis, "tantoBusho")
                        .range("O167:BF167").Merge()
                        .cells(167, "O").Value = szItemData

                        szItemData = getItemData(szFnameSjis, "tantoName")
                        .range("CC167:DQ167").Merge()
                        .cells(167, "CC").Value = szItemData

                        szItemData = getItemData(szFnameSjis, "tantoTel")
                        .range("EN167:GC167").Merge()
                        .cells(167, "EN").Value = szItemData

                        szItemData = getItemData(szFnameSjis, "tantoFax")
                        .range("V169:BF169").Merge()
                        .cells(169, "V").Value = szItemData
                End Select

            End With

            ' Showing Excel only at the end means a failed fill is never left half-visible. The
            ' main routine relies on visibility to decide whether to quit.
            If bVisible Then
                sheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Any error while filling, including a missing sheet or shape, quits Excel and shows a
            ' generic message. Nothing is rethrown.
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the four line shapes with these exact names from the sheet. Shapes with other names
    ''' stay.
    ''' </summary>
    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim szName As String

        For Each objShape In sheet.Shapes
            szName = objShape.Name
            If szName = "Line 7" _
               OrElse szName = "Line 8" _
               OrElse szName = "Line 9" _
               OrElse szName = "Line 10" _
               Then
                objShape.Delete()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Deletes the five connector shapes with these exact names from the sheet. Shapes with other
    ''' names stay.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)

        Dim szName As String

        For Each objShape In sheet.Shapes
            szName = objShape.Name
            If szName = "直線コネクタ 6" _
               OrElse szName = "直線コネクタ 7" _
               OrElse szName = "直線コネクタ 9" _
               OrElse szName = "直線コネクタ 10" _
               OrElse szName = "直線コネクタ 14" _
               Then
                objShape.Delete()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Deletes the five connector shapes with these exact names from the sheet. Shapes with other
    ''' names stay.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim szName As String

        For Each objShape In sheet.Shapes
            szName = objShape.Name
            If szName = "直線コネクタ 5" _
               OrElse szName = "直線コネクタ 6" _
               OrElse szName = "直線コネクタ 7" _
               OrElse szName = "直線コネクタ 8" _
               OrElse szName = "直線コネクタ 9" _
               Then
                objShape.Delete()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies one row of the construction-type table into a worksheet row. The 29 items r{row}c0 to
    ''' r{row}c28 each contribute their first character to a cell four columns apart, starting at
    ''' AU.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, _
                          ByVal szFnameSjis As String, _
                          ByVal row As Integer, _
                          ByVal exRow As Integer)

        Dim iColumn As Integer = 0
        Dim szItemData As String = ""
        Dim szItem As String = ""
        Dim szExColumn As String = ""
        Dim szStart As String = "AU"

        With sheet
            For iColumn = 0 To 28
                ' Trim turns the numbers into their text form. For example, row 1 and column 3
                ' give the key "r1c3".
                szItem = "r" & Trim(row) & "c" & Trim(iColumn)
                szItemData = getItemData(szFnameSjis, szItem)
                ' The cell for item iColumn is offset iColumn*4 from AU, so item 3 lands at offset
                ' 12.
                szExColumn = GetSzCol(szStart, iColumn * 4)

                ' Empty items leave their cell as it is instead of blanking it.
                If szItemData.Length > 0 Then
                    .cells(exRow, szExColumn).Value = szItemData.Substring(0, 1)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes a six-character head count one character per cell across row iRow. The gap after the
    ''' third character is one column wider than the others, to line up with the form's boxes.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, _
      ByVal szStr As String, _
      ByVal szCol As String, _
      ByVal iRow As Long)

        Dim iCol As Integer = 0
        Dim szStrOne As String = ""
        Dim szSzColOut As String = ""
        Dim szColNum As Integer = 0

        ' Only a truly empty string is skipped. A space-padded value is written, blanks included.
        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            For iCol = 0 To 5
                If szStr.Length >= iCol Then
                    szStrOne = szStr.Substring(iCol, 1)
                Else
                    szStrOne = ""
                End If
                szSzColOut = GetSzCol(szCol, szColNum)
                .cells(iRow, szSzColOut).Value = szStrOne
                '千の位の次が百の位なので１つ多く
                If iCol = 2 Then
                    szColNum = szColNum + 5
                Else
                    szColNum = szColNum + 4
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Writes a ten-character amount one character per cell across row iRow. Some steps are one
    ''' column wider to match the form's digit-group boxes. Only the first ten characters are used.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, _
    ByVal szStr As String, _
    ByVal szCol As String, _
    ByVal iRow As Long)

        Dim iCol As Integer = 0
        Dim szStrOne As String = ""
        Dim szSzColOut As String = ""
        Dim szColNum As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If

        With sheet
            For iCol = 0 To 9
                If szStr.Length >= iCol Then
                    szStrOne = szStr.Substring(iCol, 1)
                Else
                    szStrOne = ""
                End If
                szSzColOut = GetSzCol(szCol, szColNum)
                .cells(iRow, szSzColOut).Value = szStrOne
                '億と千の位の次が百の位なので１つ多く
                Select Case iCol
                    Case 0, 3, 6
                        szColNum = szColNum + 5
                    Case Else
                        szColNum = szColNum + 4
                End Select
            Next
        End With

    End Sub

    ''' <summary>
    ''' Splits an era date into two-digit year, month and day and writes each into two
    ''' single-character cells on row iRow, at columns BB, BM and BX.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, _
                         ByVal szStr As String, _
                         ByVal iRow As Long)

        Dim iCol As Integer = 0
        Dim szYR As String = ""
        Dim szMO As String = ""
        Dim szDA As String = ""

        ' 未入力（和暦で" /  / "が入る）ならば何もせず
        If isYukoDate(szStr) Then
            ' A value that parses as a date is first turned into era text by getWarekiNoSpace.
            ' Other text is used as it is.
            If IsDate(szStr) Then
                szStr = getWarekiNoSpace(CDate(szStr))
            End If
            szStr = Trim(szStr)
            ' Only 平成 and 令和 are stripped, so any other era name stays in front of the year
            ' digits.
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            ' InStr is 1-based while Substring is 0-based, so Substring(0, iCol - 1) takes the
            ' text before the marker and Substring(iCol) the text after it. For example, "3年4月1日"
            ' gives year "03", month "04" and day "01". A missing marker leaves that part empty,
            ' and its cells are blanked.
            iCol = InStr(szStr, "年")
            If iCol > 0 Then
                szYR = szStr.Substring(0, iCol - 1)
                szYR = Trim(szYR)
                szYR = szYR.PadLeft(2, "0"c)
                szStr = szStr.Substring(iCol)
            End If

            iCol = InStr(szStr, "月")
            If iCol > 0 Then
                szMO = szStr.Substring(0, iCol - 1)
                szMO = szMO.PadLeft(2, "0"c)
                szStr = szStr.Substring(iCol)
            End If
            iCol = InStr(szStr, "日")
            If iCol > 0 Then
                szDA = szStr.Substring(0, iCol - 1)
                szDA = szDA.PadLeft(2, "0"c)
                szStr = szStr.Substring(iCol)
            End If


            ' Each part is two characters, four columns apart.
            SetStrCol(sheet, szYR, "BB", iRow, 0, 2, 4)
            SetStrCol(sheet, szMO, "BM", iRow, 0, 2, 4)
            SetStrCol(sheet, szDA, "BX", iRow, 0, 2, 4)
        End If
    End Sub

    ''' <summary>
    ''' The same parsing as SetStrColDate審査基準日, but the output goes to the permit-date columns ES,
    ''' FD and FO on row iRow.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, _
                                ByVal szStr As String, _
                                ByVal szCol As String, _
                                ByVal iRow As Long)

        Dim iCol As Integer = 0
        Dim szYR As String = ""
        Dim szMO As String = ""
        Dim szDA As String = ""

        ' 未入力（和暦で" /  / "が入る）ならば何もせず
        If isYukoDate(szStr) Then
            ' A parseable date becomes era text. Otherwise the text is expected to contain 年, 月
            ' and 日 already.
            If IsDate(szStr) Then
                szStr = getWarekiNoSpace(CDate(szStr))
            End If
            szStr = Trim(szStr)
            ' Only 平成 and 令和 are stripped, so any other era name stays in front of the year
            ' digits.
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            iCol = InStr(szStr, "年")
            If iCol > 0 Then
                szYR = szStr.Substring(0, iCol - 1)
                szYR = Trim(szYR)
                szYR = szYR.PadLeft(2, "0"c)
                szStr = szStr.Substring(iCol)
            End If

            iCol = InStr(szStr, "月")
            If iCol > 0 Then
                szMO = szStr.Substring(0, iCol - 1)
                szMO = szMO.PadLeft(2, "0"c)
                szStr = szStr.Substring(iCol)
            End If
            iCol = InStr(szStr, "日")
            If iCol > 0 Then
                szDA = szStr.Substring(0, iCol - 1)
                szDA = szDA.PadLeft(2, "0"c)
                szStr = szStr.Substring(iCol)
            End If


            ' Each part is two characters, four columns apart. An empty part blanks its two cells.
            SetStrCol(sheet, szYR, "ES", iRow, 0, 2, 4)
            SetStrCol(sheet, szMO, "FD", iRow, 0, 2, 4)
            SetStrCol(sheet, szDA, "FO", iRow, 0, 2, 4)
        End If

    End Sub

    ''' <summary>
    ''' Core grid writer. Character i (1-based) of szStr goes to the cell offset (i-1)*iColStep
    ''' columns from szCol on row iRow1. When iRow2 is not 0, characters iColNum+1 to 2*iColNum go
    ''' to the same columns on row iRow2. Positions beyond the string's length are written as empty
    ''' strings, which clears old cell content.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, _
                          ByVal szStr As String, _
                          ByVal szCol As String, _
                          ByVal iRow1 As Long, _
                          ByVal iRow2 As Long, _
                          ByVal iColNum As Long, _
                          ByVal iColStep As Long)

        Dim iCol As Long
        Dim szStrOne As String
        Dim szRange As String

        With sheet
            ' Mid is 1-based, so iCol counts from 1. For example, "ABC" with iColNum 2 and step 4
            ' puts "A" in szCol, "B" four columns right, and drops "C" when iRow2 is 0.
            For iCol = 1 To iColNum
                If Len(szStr) >= iCol Then
                    szStrOne = Mid(szStr, CInt(iCol), 1)
                Else
                    szStrOne = ""
                End If
                szRange = GetSzCol(szCol, (iCol - 1) * iColStep) & Trim(CStr(iRow1))
                .Range(szRange).Value = szStrOne
            Next

            ' A zero second row means no overflow. Characters after iColNum are then not written.
            If iRow2 = 0 Then
                Exit Sub
            End If

            ' The overflow row reuses the same columns, so the two rows line up cell for cell.
            For iCol = 1 To iColNum
                If Len(szStr) >= iCol + iColNum Then
                    szStrOne = Mid(szStr, CInt(iCol + iColNum), 1)
                Else
                    szStrOne = ""
                End If
                szRange = GetSzCol(szCol, (iCol - 1) * iColStep) & Trim(CStr(iRow2))
                .Range(szRange).Value = szStrOne
            Next
        End With

    End Sub

    ''' <summary>
    ''' Strikes through the span from the left edge of szRange1 to the right edge of szRange2 with
    ''' two parallel lines. The lines are 4 points apart and centered on szRange1's vertical middle.
    ''' All positions are in worksheet points.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)

        Dim iLeft1 As Integer = CInt(sheet.Range(szRange1).Left)
        Dim iTop1 As Integer = CInt(sheet.Range(szRange1).Top)
        ' The width runs to the right edge of the second range. The height comes from the first
        ' range only.
        Dim iWidth As Integer = CInt(sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - iLeft1)
        Dim iHeight As Integer = CInt(sheet.Range(szRange1).Height)

        Dim ix1 As Integer = iLeft1
        Dim ix2 As Integer = iLeft1 + iWidth
        ' For example, a cell with top 100 and height 12 has its middle at 106, giving lines at
        ' 104 and 108.
        Dim iy1 As Integer = CInt(iTop1 + (iHeight / 2) - 2)
        Dim iy2 As Integer = CInt(iTop1 + (iHeight / 2) + 2)

        drawLineExe(sheet, ix1, iy1, ix2, iy1)
        drawLineExe(sheet, ix1, iy2, ix2, iy2)

    End Sub

    ''' <summary>
    ''' Adds a black line shape when bgPrintImage is set and does nothing otherwise. Every call that
    ''' draws increments the shared counter igKousinShpNum.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, _
                         ByVal x1 As Integer, _
                         ByVal y1 As Integer, _
                         ByVal x2 As Integer, _
                         ByVal y2 As Integer)

        If bgPrintImage Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Names run KCSHAPE1, KCSHAPE2 and so on, continuing from the shared counter's
                ' value before the call, so shapes from separate calls get separate numbers.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If

    End Sub

End Module
