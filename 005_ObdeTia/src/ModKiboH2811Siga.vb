''' <summary>
''' Fills the 様式第二十五号の十四 sheet of a copied Excel template with values read by key from a temporary
''' text file, then either shows Excel or closes it. The main entry checks that the source template
''' exists, confirms and deletes any existing destination file, copies the template, opens it
''' through late-bound COM automation and hands the application object to the filler. The filler
''' pulls each item with ModExcel.getItemData from tempSjis.txt in the temp folder. It writes most
''' values one character per cell through SetStrCol and its amount, head-count and date variants,
''' and strikes out unchosen options by drawing paired lines with Add二重線. Shared globals steer the
''' layout: szgTodo selects per-prefecture cells and offsets, bgKani switches item keys and skips
''' the second licence block, and bgPrintImage decides whether strike lines are drawn at all, each
''' drawn line taking its name from the igKousinShpNum counter.
''' </summary>
Module ModKiboH2811Siga

    Sub FenvovexKeieiKiboH2811SigaExOutMain()

        ' Without the template there is nothing to copy, so the routine stops before any file is
        ' touched.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", vbInformation)
            Exit Sub
        End If

        '上書きの場合は先に消す
        If System.IO.File.Exists(szgDstFullPath) Then
            ' Cancel leaves the existing output file exactly as it was.
            If MsgBox("すでにファイルがあります。上書きしていいですか？", vbOKCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                ' A failed delete, for example because the workbook is open elsewhere, ends the
                ' run here so the copy below is never attempted.
                MsgBox("ファイルを削除できませんでした。", vbInformation, "エクセル出力")
                Exit Sub
            End Try
        End If

        ' File.Copy with two arguments throws if the destination exists, which is why the old file
        ' is deleted first; this copy sits outside the Try below, so its failure is not reported
        ' by that message box.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Dim objExcel As Object = Nothing
        Try
            ' Late-bound automation: if Excel is not registered, CreateObject throws and the Catch
            ' shows the message with objExcel still Nothing.
            objExcel = CreateObject("Excel.Application")

            objExcel.workbooks.open(szgDstFullPath)
            ' With bVisible True a successful fill makes Excel visible and leaves it with the
            ' user; Excel is still hidden here only when the filler returned early or caught its
            ' own error, and in that case it is quit.
            Call FenvovexKeieiKiboH2811SigaExOut(objExcel, True)
            If objExcel.visible = False Then
                Call QuitExcel(objExcel)
            End If

        Catch ex As Exception
            ' Quit only an instance that was actually created; the copied file stays on disk
            ' either way.
            If objExcel IsNot Nothing Then
                Call QuitExcel(objExcel)
            End If
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Expects objExcel to already have the copied workbook open. Any exception is caught at the
    ''' end and shown as one message, so cells written before the failure keep their values and
    ''' Excel is not made visible.
    ''' </summary>
    Sub FenvovexKeieiKiboH2811SigaExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFnameSjisTmp As String = GetTmpFolder()
        Dim szItemName As String
        Dim szItemData As String

        AppendBackslash(szFnameSjisTmp)
        szFnameSjisTmp = szFnameSjisTmp & "tempSjis.txt"

        ' The data file is produced outside this routine; when it is absent nothing is written and
        ' Excel stays hidden, so the main routine then quits it.
        If System.IO.File.Exists(szFnameSjisTmp) = False Then
            MsgBox("ファイルがありません（" & szFnameSjisTmp & "）", vbInformation, "エクセル出力")
            Exit Sub
        End If

        Dim objSheet As Object = Nothing
        Dim szDate As String = ""
        Dim iRow1 As Integer = 0
        Dim iRow2 As Integer = 0
        Dim szStr As String = ""
        Dim iWork As Integer = 0
        ' The sheet is looked up by this exact name; a template without it makes objExcel.sheets
        ' throw straight into the Catch.
        Dim szSheetName As String = "様式第二十五号の十四"

        Try

            objSheet = objExcel.sheets(szSheetName)

            ' DeleteAddShape is run on the sheet before any new strike lines are added below.
            Call DeleteAddShape(objSheet)

            With objSheet

                Dim JpCal As System.Globalization.JapaneseCalendar
                Dim dtDate As Date
                Dim CurrentCultureInfo As Globalization.CultureInfo
                CurrentCultureInfo = New Globalization.CultureInfo("ja-JP", True)
                JpCal = New System.Globalization.JapaneseCalendar()
                CurrentCultureInfo.DateTimeFormat.Calendar = JpCal
                dtDate = Now

                ' The Kanagawa template carries preset connector lines that are removed by name
                ' before filling.
                Select Case szgTodo

                    Case "神奈川県"
                        Call Delete打消線神奈川(objSheet)
                End Select


                ' Every prefecture takes the Case Else branch, writing the date converted by
                ' ModDateCommon.getWareki (mode 1) into DZ6.
                szDate = ModExcel.getItemData(szFnameSjisTmp, "date")
                Select Case szgTodo
                    Case Else
                        .Cells(6, "DZ") = ModDateCommon.getWareki(szDate, 1)
                End Select

                ' The first character of sinseiKubun picks which rows get struck through; any code
                ' other than 1 to 5 strikes nothing. For example, "2" strikes BQ:DT on rows 6 and
                ' 7 and A:CQ on rows 12 and 13.
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sinseiKubun")
                If szItemData.Length > 0 Then
                    szStr = szItemData.Substring(0, 1)
                    Select Case szStr

                        Case "1"

                            Call Add二重線(objSheet, "BQ6", "DT6")
                            Call Add二重線(objSheet, "A12", "CQ12")

                        Case "2"

                            Call Add二重線(objSheet, "BQ6", "DT6")
                            Call Add二重線(objSheet, "BQ7", "DT7")
                            Call Add二重線(objSheet, "A12", "CQ12")
                            Call Add二重線(objSheet, "A13", "CQ13")

                        Case "3"

                            Call Add二重線(objSheet, "BQ5", "DT5")
                            Call Add二重線(objSheet, "BQ6", "DT6")
                            Call Add二重線(objSheet, "A11", "CQ10")
                            Call Add二重線(objSheet, "A12", "CQ12")

                        Case "4"

                            Call Add二重線(objSheet, "BQ5", "DT5")
                            Call Add二重線(objSheet, "A11", "CQ10")

                        Case "5"

                            Call Add二重線(objSheet, "BQ5", "DT5")
                            Call Add二重線(objSheet, "BQ7", "DT7")
                            Call Add二重線(objSheet, "A11", "CQ10")
                            Call Add二重線(objSheet, "A13", "CQ13")

                    End Select
                End If

                ' Exact match on the authority name: the two of rows 19 to 21 that do not match
                ' are struck, leaving the chosen one plain. For example, 知事 strikes rows 19 and 20
                ' and leaves row 21.
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sinKubun")
                Select Case szgTodo

                    Case Else
                        Select Case szItemData
                            Case "地方整備局長"
                                Call Add二重線(objSheet, "P20", "AI20")
                                Call Add二重線(objSheet, "P21", "AI21")
                            Case "北海道開発局長"
                                Call Add二重線(objSheet, "P19", "AI19")
                                Call Add二重線(objSheet, "P21", "AI21")
                            Case "知事"
                                Call Add二重線(objSheet, "P19", "AI19")
                                Call Add二重線(objSheet, "P20", "AI20")
                        End Select

                End Select

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sinTiji")
                Select Case szgTodo

                    Case Else
                        ' The prefecture name is followed by a full-width space and 知事.
                        .Cells(21, "B") = szItemData & "　知事"

                End Select


                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sinAdr")
                .Cells(20, "DG") = szItemData
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sinCorp")
                .Cells(21, "DG") = szItemData
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sinDaiName")
                .Cells(22, "DG") = szItemData
                ' The representative's name cell alone is forced to left alignment.
                .Cells(22, "DG").HorizontalAlignment = xlLeft  '左詰

                '建設業法登録 一　組
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOcode0")
                ' Padded to two digits, so "5" becomes "05"; each digit lands in its own cell,
                ' four columns apart, starting at BI on row 32.
                szItemData = szItemData.PadLeft(2, "0")
                Call SetStrCol(objSheet, szItemData, "BI", 32, 0, 2, 4)

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOkubun0")
                ' Only the first two characters are compared: 国土 strikes BR:CG on row 33 and 知事
                ' strikes row 32, so the line left unstruck names the chosen authority.
                szStr = getStrLeft(szItemData, 2)
                Select Case szStr
                    Case "国土"
                        Call Add二重線(objSheet, "BR33", "CG33")
                    Case "知事"
                        Call Add二重線(objSheet, "BR32", "CG32")
                End Select

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOtiji0")
                ' Written whatever the authority kind is, so for 国土 the prefecture text stays on
                ' the struck-through row 33.
                .Cells(33, "BR") = szItemData & "知事"
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOtoku0")
                ' 般 strikes the row-33 marker and 特 strikes the row-32 marker; any other value
                ' strikes neither.
                Select Case szItemData
                    Case "般"
                        Call Add二重線(objSheet, "CQ33", "CS33")
                    Case "特"
                        Call Add二重線(objSheet, "CQ32", "CS32")
                End Select
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOsen0")
                ' Padded to two characters so both Substring calls below have a character to take;
                ' an empty value becomes "00".
                szItemData = szItemData.PadLeft(2, "0")

                Select Case szgTodo

                    Case "愛知県"
                        .range("CV32") = szItemData.Substring(0, 1)
                        .range("CZ32") = szItemData.Substring(1, 1)

                    Case Else
                        ' These named text boxes must exist in the template, otherwise the Shapes
                        ' lookup throws into the Catch.
                        .Shapes("Rectangle 1").TextFrame.Characters.Text = szItemData.Substring(0, 1)
                        .Shapes("Rectangle 2").TextFrame.Characters.Text = szItemData.Substring(1, 1)

                End Select

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOno0")
                ' Left-padded with spaces to six, so a short number is right-aligned across the
                ' six cells from DI: "123" leaves three blank cells and then 1, 2 and 3.
                szItemData = szItemData.PadLeft(6, " ")
                Call SetStrCol(objSheet, szItemData, "DI", 32, 0, 6, 4)

                '有効期限2箇所
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOdate0")
                ' The expiry date is split into year, month and day and written to the ES, FD and
                ' FO column groups of row 32.
                Call SetStrColDate(objSheet, szItemData, "ES", 32)

                ' 簡易
                If bgKani = False Then
                    '建設業法登録 二　組
                    szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOcode1")
                    ' Unlike the first block, an empty code in this block leaves the row-36 cells
                    ' untouched instead of writing "00".
                    If szItemData.Length > 0 Then
                        szItemData = szItemData.PadLeft(2, "0")
                        Call SetStrCol(objSheet, szItemData, "BI", 36, 0, 2, 4)
                    End If

                    szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOkubun1")
                    szStr = getStrLeft(szItemData, 2)
                    Select Case szStr
                        Case "国土"
                            Call Add二重線(objSheet, "BR37", "CG37")
                        Case "知事"
                            Call Add二重線(objSheet, "BR36", "CG36")
                    End Select


                    szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOtiji1")
                    .Cells(37, "BR") = szItemData & "知事"
                    szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOtoku1")
                    Select Case szItemData
                        Case "般"
                            Call Add二重線(objSheet, "CQ37", "CS37")
                        Case "特"
                            Call Add二重線(objSheet, "CQ36", "CS36")
                    End Select
                    szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOsen1")
                    ' An empty value skips both the cells and the text boxes, so Rectangle 3 and 4
                    ' keep their template text.
                    If szItemData.Length > 0 Then
                        szItemData = szItemData.PadLeft(2, "0")
                        Select Case szgTodo
                            Case "愛知県"
                                .range("CV36") = szItemData.Substring(0, 1)
                                .range("CZ36") = szItemData.Substring(1, 1)
                            Case Else
                                .Shapes("Rectangle 3").TextFrame.Characters.Text = szItemData.Substring(0, 1)
                                .Shapes("Rectangle 4").TextFrame.Characters.Text = szItemData.Substring(1, 1)
                        End Select
                    End If
                    szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOno1")
                    szItemData = szItemData.PadLeft(6, " ")
                    ' Unlike the licence code, an empty number still goes through SetStrCol and
                    ' blanks all six cells.
                    Call SetStrCol(objSheet, szItemData, "DI", 36, 0, 6, 4)
                    '有効期限2箇所
                    szItemData = ModExcel.getItemData(szFnameSjisTmp, "KNOdate1")
                    Call SetStrColDate(objSheet, szItemData, "ES", 36)
                End If

                '審査基準日
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sinDate")
                ' The review base date is parsed the same way but written to the BB, BM and BX
                ' column groups.
                Call SetStrColDate審査基準日(objSheet, szItemData, 39)

                '新規　or 継続　or 更新
                'H23から更新無し
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sinseiKubun")
                If szItemData.Length > 0 Then
                    ' Only the first character of the application class goes into AU42.
                    .Cells(42, "AU") = szItemData.Substring(0, 1)
                End If
                '処理区分１ 新規 or 継続
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "shoriKubun1")
                ' Two characters, four columns apart, starting at AU45; an empty value blanks both
                ' cells.
                Call SetStrCol(objSheet, szItemData, "AU", 45, 0, 2, 4)
                '処理区分２ 知事準用
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "shoriKubun2")
                Call SetStrCol(objSheet, szItemData, "BE", 45, 0, 2, 4)

                '法人種別
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "hojin")
                If szItemData.Length > 0 Then
                    .Cells(49, "AU") = szItemData.Substring(0, 1)
                End If
                '資本金
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sihonkin")
                ' Commas are stripped and the value padded to ten, so "12,345" becomes five spaces
                ' followed by 12345 before being spread over the amount cells.
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                Call SetStrColKingaku(objSheet, szItemData, "BP", 49)
                '法人番号
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "hojinNo")
                ' Thirteen characters, one per cell every four columns from DT49.
                Call SetStrCol(objSheet, szItemData, "DT", 49, 0, 13, 4)

                'フリガナ
                iRow1 = 52
                iRow2 = 55
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "corpKana")
                ' For the simplified mode the reading is reduced by 商号フリガナを法人種別を取って取得 before it is
                ' written.
                If bgKani Then
                    szItemData = 商号フリガナを法人種別を取って取得(szItemData)
                End If
                ' Characters 1 to 20 go to row 52 and 21 to 40 to row 55 in the same columns; a
                ' 25-character reading puts 20 on row 52 and 5 on row 55, and anything past 40 is
                ' dropped.
                Call SetStrCol(objSheet, szItemData, "AU", iRow1, iRow2, 20, 7)
                '申請者
                iRow1 = 58
                iRow2 = 61
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "corpName")
                If bgKani Then
                    szItemData = 商号を略称で取得(szItemData)
                End If
                Call SetStrCol(objSheet, szItemData, "AU", iRow1, iRow2, 20, 7)

                'フリガナ
                iRow1 = 64
                ' A second row of 0 means no second line, so characters beyond the 20th are
                ' dropped.
                iRow2 = 0
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "daiKana")
                Call SetStrCol(objSheet, szItemData, "AU", iRow1, iRow2, 20, 7)
                '申請者
                iRow1 = 67
                iRow2 = 0
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "daiName")
                ' The representative's name takes only ten cells, each seven columns apart.
                Call SetStrCol(objSheet, szItemData, "AU", iRow1, iRow2, 10, 7)
                '区コード
                iRow1 = 70
                iRow2 = 0
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "sikucode")
                ' The area code takes five cells, four columns apart.
                Call SetStrCol(objSheet, szItemData, "AU", iRow1, iRow2, 5, 4)

                'フリガナ
                iRow1 = 73
                iRow2 = 76
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "adr")
                Call SetStrCol(objSheet, szItemData, "AU", iRow1, iRow2, 20, 7)
                '申請者
                iRow1 = 79
                iRow2 = 0
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "yubin")

                Call SetStrCol(objSheet, szItemData, "AU", iRow1, iRow2, 3, 4)
                ' The first three characters of the postcode go to AU. Everything after the fourth
                ' character goes to BI, which drops the fourth character; a value laid out as
                ' 123-4567 gives 123 and 4567. A value of four characters or fewer leaves BI
                ' blank.
                szItemData = If(szItemData.Length > 4, szItemData.Substring(4), "")
                Call SetStrCol(objSheet, szItemData, "BI", iRow1, iRow2, 4, 4)
                '電話
                iRow1 = 79
                iRow2 = 0
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "tel")
                ' The telephone number shares row 79 with the postcode but starts at DF and takes
                ' thirteen cells.
                Call SetStrCol(objSheet, szItemData, "DF", iRow1, iRow2, 13, 4)

                ' Licence marks are read by key r0c0..r0c28 for row 84 and r1c0..r1c28 for row 87.
                Call 建設業ExOut(objSheet, szFnameSjisTmp, 0, 84)   '84行目にstr表記
                Call 建設業ExOut(objSheet, szFnameSjisTmp, 1, 87)   '87行目にstr表記

                Dim iRowShift As Integer = 0

                'ここで行がバラバラの場合ファンクション分けを行う必要がある
                Select Case szgTodo
                    Case "広島県"
                        ' The corporation name from the global szgCorp goes to a fixed cell that
                        ' is not moved by iRowShift.
                        .cells(102, "DG").Value = szgCorp
                        ' Hiroshima's form has 11 extra rows, so every financial and notice row
                        ' from 99 to 159 below is shifted by iRowShift. The contact rows 170 and
                        ' 172, and the Aichi and Nara rows for bunsekiName, are not shifted.
                        iRowShift = 11
                    Case "三重県"
                        ' Mie places szgCorp at DH93 and keeps the default row positions, since
                        ' the shift stays 0.
                        .cells(93, "DH").Value = szgCorp
                End Select

                ' Simplified mode reads the financial values from differently named keys but
                ' writes them to the same cells.
                If bgKani Then
                    szItemName = "P3_自己資本額"
                Else
                    szItemName = "jikosihon"
                End If

                szItemData = ModExcel.getItemData(szFnameSjisTmp, szItemName)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                ' Ten characters go into the grouped amount layout starting at AU on row 99 plus
                ' the shift, which is row 110 for Hiroshima.
                Call SetStrColKingaku(objSheet, szItemData, "AU", 99 + iRowShift)

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "jikosihonHeikin")
                If szItemData.Length > 0 Then
                    ' Only the first character of the averaging flag is written.
                    .cells(99 + iRowShift, "CW").Value = szItemData.Substring(0, 1)
                End If


                If bgKani Then
                    szItemName = "P1_自己資本当期"
                Else
                    szItemName = "jikosihonKijyun"
                End If

                szItemData = ModExcel.getItemData(szFnameSjisTmp, szItemName)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                ' Comparison figures use plain SetStrCol with a three-column step, without the
                ' group gaps that SetStrColKingaku adds.
                Call SetStrCol(objSheet, szItemData, "ES", 99 + iRowShift, 0, 10, 3)

                If bgKani Then
                    szItemName = "P1_自己資本前期"
                Else
                    szItemName = "jikosihonPre"
                End If

                szItemData = ModExcel.getItemData(szFnameSjisTmp, szItemName)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szItemData, "ES", 103 + iRowShift, 0, 10, 3)

                If bgKani Then
                    szItemName = "P3_利益額"
                Else
                    szItemName = "rieki"
                End If

                szItemData = ModExcel.getItemData(szFnameSjisTmp, szItemName)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                Call SetStrColKingaku(objSheet, szItemData, "AU", 109 + iRowShift)
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "eigyoRiekiToki")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                ' The current-period value goes under CR and the previous period under ES on the
                ' same row.
                Call SetStrCol(objSheet, szItemData, "CR", 116 + iRowShift, 0, 10, 3)
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "eigyoRiekiPre")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szItemData, "ES", 116 + iRowShift, 0, 10, 3)
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "genkaToki")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szItemData, "CR", 120 + iRowShift, 0, 10, 3)
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "genkaPre")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                Call SetStrCol(objSheet, szItemData, "ES", 120 + iRowShift, 0, 10, 3)
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "shokuin")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(6, " ")
                ' Staff count is padded with spaces to six characters, which SetStrColNinzu
                ' spreads as two groups of three.
                Call SetStrColNinzu(objSheet, szItemData, "AU", 127 + iRowShift)

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "bunsekiNo")
                szItemData = szItemData.Replace(",", "")
                ' Zero-padded rather than space-padded, so "42" is written as 000042.
                szItemData = szItemData.PadLeft(6, "0")
                Call SetStrCol(objSheet, szItemData, "AU", 133 + iRowShift, 0, 6, 4)

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "bunsekiName")

                ' Aichi and Nara write the name to a single unmerged cell on fixed rows; every
                ' other prefecture first merges CG:GB across two shifted rows so the text has
                ' room.
                Select Case szgTodo

                    Case "愛知県"

                        .cells(133, "CD").Value = szItemData

                    Case "奈良県"

                        .cells(132, "CD").Value = szItemData

                    Case Else

                        .range("CG" & CStr(133 + iRowShift) & ":GB" & CStr(134 + iRowShift)).Merge()

                        .cells(133 + iRowShift, "CG").Value = szItemData


                End Select


                szItemData = ModExcel.getItemData(szFnameSjisTmp, "tuchiNo")
                Select Case szgTodo

                    Case Else
                        ' Every prefecture lands in Case Else, so the notice row is always 153
                        ' plus the shift.
                        iWork = 153                     'デフォルト

                End Select

                If szItemData.Length > 0 Then
                    ' The number is wrapped as 第 n 号 with full-width spaces, and only when
                    ' present.
                    .cells(iWork + iRowShift, "B").Value() = "第　" & szItemData & "　号"
                End If

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "tuchiDate")
                ' The notice date is written as read, and only when isYukoDate accepts it.
                If isYukoDate(szItemData) Then
                    .cells(iWork + iRowShift, "CQ").Value() = szItemData
                End If
                szItemData = ModExcel.getItemData(szFnameSjisTmp, "saisin")

                ' <br> markers from the data file become line breaks inside the merged block.
                .range("B" & CStr(155 + iRowShift) & ":CP" & CStr(159 + iRowShift)).Merge()
                .cells(155 + iRowShift, "B").Value = szItemData.Replace("<br>", vbNewLine)   '改行
                .range("B" & CStr(155 + iRowShift)).HorizontalAlignment = xlCenter '中央

                szItemData = ModExcel.getItemData(szFnameSjisTmp, "saisinRiyu")

                ' The reason text gets the same merged, centred treatment across CQ:GE.
                .range("CQ" & CStr(155 + iRowShift) & ":GE" & CStr(159 + iRowShift)).Merge()
                .cells(155 + iRowShift, "CQ").Value = szItemData.Replace("<br>", vbNewLine)   '改行
                .range("CQ" & CStr(155 + iRowShift)).HorizontalAlignment = xlCenter '中央

                ' Aichi's contact cells sit in different columns and are not merged; in every
                ' branch rows 170 and 172 stay fixed whatever iRowShift is.
                Select Case szgTodo

                    Case "愛知県"

                        '主たる担当部署
                        szItemData = ModExcel.getItemData(szFnameSjisTmp, "tantoBusho")
                        .cells(170, "L").Value = szItemData             '170行目
                        '氏名
                        szItemData = ModExcel.getItemData(szFnameSjisTmp, "tantoName")
                        .cells(170, "BV").Value = szItemData           '170行目
                        '連絡先電話番号
                        szItemData = ModExcel.getItemData(szFnameSjisTmp, "tantoTel")
                        .cells(170, "EL").Value = szItemData           '170行目
                        'FAX
                        szItemData = ModExcel.getItemData(szFnameSjisTmp, "tantoFax")
                        .cells(172, "W").Value = szItemData           '172行目

                    Case Else

                        '主たる担当部署
                        szItemData = ModExcel.getItemData(szFnameSjisTmp, "tantoBusho")
                        .range("O170:BF170").Merge()
                        .cells(170, "O").Value = szItemData             '170行目
                        '氏名
                        szItemData = ModExcel.getItemData(szFnameSjisTmp, "tantoName")
                        .range("CC170:DQ170").Merge()
                        .cells(170, "CC").Value = szItemData           '170行目
                        '連絡先電話番号
                        szItemData = ModExcel.getItemData(szFnameSjisTmp, "tantoTel")
                        .range("EN170:GC170").Merge()
                        .cells(170, "EN").Value = szItemData           '170行目
                        'FAX
                        szItemData = ModExcel.getItemData(szFnameSjisTmp, "tantoFax")
                        .range("Y172:BF172").Merge()
                        .cells(172, "Y").Value = szItemData           '172行目
                End Select


            End With

            If bVisible = True Then
                ' The filled sheet is activated before Excel is shown so it is the one the user
                ' sees.
                objSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' This is the same message the main routine shows; since Excel is still hidden at this
            ' point, the main routine then quits it.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the listed Line shapes by name; names not found on the sheet are simply skipped.
    ''' </summary>
    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim sName As String
        Dim obj As Object

        For Each obj In sheet.Shapes
            sName = obj.Name
            Select Case sName
                Case "Line 7", "Line 8", "Line 9", "Line 10"
                    obj.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Removes the listed connector lines from the Kanagawa template by exact shape name before any
    ''' new lines are drawn.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        For Each obj As Object In sheet.Shapes
            Dim sName As String
            sName = obj.Name
            Select Case sName

                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 10", "直線コネクタ 20", _
                     "直線コネクタ 11", "直線コネクタ 21", "直線コネクタ 14", "直線コネクタ 17", "直線コネクタ 16"
                    obj.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Same removal by name for the listed connectors of another template.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim sName As String
        Dim obj As Object

        For Each obj In sheet.Shapes
            sName = obj.Name
            Select Case sName
                Case "直線コネクタ 5", "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 9"
                    obj.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    '''   建設業法登録の行列出し
    ''' </summary>
    ''' <param name="sheet"></param>
    ''' <param name="szFnameSjis"></param>
    ''' <param name="row">0:知事許可、1：国土交通省大臣許可</param>
    ''' <param name="exRow">str表記する行</param>
    Private Sub 建設業ExOut(ByRef sheet As Object, _
                         ByVal szFnameSjis As String, _
                         ByVal row As Integer, _
                         ByVal exRow As Integer)
        Dim i As Integer = 0
        Dim szItemData As String = ""
        Dim szItemName As String = ""
        Dim szItemAlp As String = ""
        Dim szBfAlp As String = "AU"

        With sheet

            ' Twenty-nine keys per row, for example row 1 and i = 3 gives "r1c3"; the value goes
            ' to the column GetSzCol gives for AU with offset 12.
            For i = 0 To 28

                szItemName = "r" & Trim(row) & "c" & Trim(i)
                szItemData = ModExcel.getItemData(szFnameSjis, szItemName)
                szItemAlp = ModExcel.GetSzCol(szBfAlp, i * 4)

                ' Only the first character is written, and an empty value leaves the template cell
                ' as it is.
                If szItemData.Length > 0 Then
                    .cells(exRow, szItemAlp).Value = szItemData.Substring(0, 1)    ''1桁の場合
                End If
            Next

        End With

    End Sub

    '建設業の人数
    Private Sub SetStrColNinzu(ByRef sheet As Object, _
                          ByVal szStr As String, _
                          ByVal szCol As String, _
                          ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szNum As String = ""
        Dim szRange As String = ""
        Dim iNum As Integer = 0

        ' An empty string writes nothing, leaving the template cells as they are.
        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            iNum = 0
            ' Six characters go to offsets 0, 4, 8, 13, 17 and 21 from the start column; the
            ' five-column step after the third digit splits the count into two groups of three.
            For i = 0 To 5

                If szStr.Length >= i Then
                    szNum = szStr.Substring(i, 1)
                Else
                    szNum = ""
                End If
                szRange = ModExcel.GetSzCol(szCol, iNum)
                .cells(iRow, szRange).Value = szNum
                If i = 2 Then
                    iNum = iNum + 5
                Else
                    iNum = iNum + 4
                End If
            Next
        End With

    End Sub

    '帳票の項目が、資本金額と年間売上額、施工能力額の場合
    Private Sub SetStrColKingaku(ByRef sheet As Object, _
                          ByVal szStr As String, _
                          ByVal szCol As String, _
                          ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szNum As String = ""
        Dim szRange As String = ""
        Dim iNum As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If
        With sheet
            iNum = 0
            ' Ten characters go to offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39, with wider gaps
            ' after the first, fourth and seventh digit. For example, 1234567890 is laid out as 1
            ' | 234 | 567 | 890, matching thousands separators.
            For i = 0 To 9

                If szStr.Length >= i Then
                    szNum = szStr.Substring(i, 1)
                Else
                    szNum = ""
                End If
                szRange = ModExcel.GetSzCol(szCol, iNum)
                .cells(iRow, szRange).Value = szNum
                Select Case i
                    Case 0, 3, 6
                        iNum = iNum + 5
                    Case Else
                        iNum = iNum + 4
                End Select
            Next
        End With

    End Sub

    ''' <summary>
    ''' Writes a review base date as two-digit era year, month and day groups at BB, BM and BX on
    ''' the given row; a value that isYukoDate rejects writes nothing.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, _
                             ByVal szStr As String, _
                             ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szNen As String = ""
        Dim szGetsu As String = ""
        Dim szNichi As String = ""

        If isYukoDate(szStr) = False Then
            Exit Sub
        End If

        ' A value parseable as a date is first turned into era text without spaces; text already
        ' in era form passes through to the parsing below.
        If IsDate(szStr) = True Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr)
        ' Only these two era names are removed, so "令和5年4月1日" becomes "5年4月1日".
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        ' InStr is 1-based, so Substring(0, i - 1) takes the text before 年 and Substring(i)
        ' resumes after it. For "5年4月1日" the parts become "05", "04" and "01"; a missing marker
        ' leaves that part empty and its two cells blank.
        i = InStr(szStr, "年")
        If i > 0 Then
            szNen = szStr.Substring(0, i - 1)
            szNen = Trim(szNen)
            szNen = szNen.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If
        i = InStr(szStr, "月")
        If i > 0 Then
            szGetsu = szStr.Substring(0, i - 1)
            szGetsu = szGetsu.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If
        i = InStr(szStr, "日")
        If i > 0 Then
            szNichi = szStr.Substring(0, i - 1)
            szNichi = szNichi.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        Call SetStrCol(sheet, szNen, "BB", iRow, 0, 2, 4)       '今回はBB~
        Call SetStrCol(sheet, szGetsu, "BM", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szNichi, "BX", iRow, 0, 2, 4)
    End Sub

    Private Sub SetStrColDate(ByRef sheet As Object, _
                               ByVal szStr As String, _
                               ByVal szCol As String, _
                               ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szNen As String = ""
        Dim szGetsu As String = ""
        Dim szNichi As String = ""

        If isYukoDate(szStr) = False Then
            Exit Sub
        End If

        ' The same conversion and era stripping as the review-date routine; only the output
        ' columns differ.
        If IsDate(szStr) = True Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If

        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)

        i = InStr(szStr, "年")
        If i > 0 Then
            szNen = szStr.Substring(0, i - 1)
            szNen = Trim(szNen)
            szNen = szNen.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If
        i = InStr(szStr, "月")
        If i > 0 Then
            szGetsu = szStr.Substring(0, i - 1)
            szGetsu = szGetsu.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If
        i = InStr(szStr, "日")
        If i > 0 Then
            szNichi = szStr.Substring(0, i - 1)
            szNichi = szNichi.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        ' Output always goes to the ES, FD and FO column groups of the given row.
        Call SetStrCol(sheet, szNen, "ES", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szGetsu, "FD", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szNichi, "FO", iRow, 0, 2, 4)
    End Sub

    ''' <summary>
    ''' 指定した列から文字データを１データ分出力する。
    ''' </summary>
    ''' <param name="sheet">対象シート</param>
    ''' <param name="szStr">データ</param>
    ''' <param name="szCol">開始列</param>
    ''' <param name="iRow1">開始行１(0の場合上段なし)</param>
    ''' <param name="iRow2">開始行２(0の場合下段なし)</param>
    ''' <param name="iColNum">桁数</param>
    ''' <param name="iColStep">列の間隔</param>
    Private Sub SetStrCol(ByRef sheet As Object, _
                          ByVal szStr As String, _
                          ByVal szCol As String, _
                          ByVal iRow1 As Long, _
                          ByVal iRow2 As Long, _
                          ByVal iColNum As Long, _
                          ByVal iColStep As Long)
        Dim i As Long
        Dim szNum As String
        Dim szRange As String

        With sheet

            ' Mid is 1-based, so characters 1 to iColNum go to the first row, and cells past the
            ' end of the text are blanked. For example, "AB" with four cells at step 4 from AU
            ' puts A at offset 0, B at offset 4 and blanks offsets 8 and 12.
            For i = 1 To iColNum
                If Len(szStr) >= i Then
                    szNum = Mid(szStr, i, 1)
                Else
                    szNum = ""
                End If
                ' The row number is converted to text and appended to the column letters to build
                ' an address such as AU52.
                szRange = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
                .Range(szRange).Value = szNum
            Next

            ' A nonzero second row receives characters iColNum+1 to 2×iColNum in the same columns;
            ' text longer than twice iColNum is not written.
            If iRow2 Then
                For i = 1 To iColNum
                    If Len(szStr) >= i + iColNum Then
                        szNum = Mid(szStr, i + iColNum, 1)
                    Else
                        szNum = ""
                    End If
                    szRange = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
                    .Range(szRange).Value = szNum
                Next
            End If
        End With

    End Sub

    ''' <summary>
    ''' Draws two horizontal lines four points apart, centred on the height of the first cell, from
    ''' the left edge of szRange1 to the right edge of szRange2. For example, Left 100, Top 50 and
    ''' Height 12 with szRange2 at Left 300 and Width 20 give lines from x 100 to 320 at y 54 and
    ''' 58.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, _
                          ByVal szRange1 As String, _
                          ByVal szRange2 As String)
        Dim X1 As Integer = 0
        Dim Y1 As Integer = 0
        Dim W1 As Integer = 0
        Dim H1 As Integer = 0
        Dim drawStart As Integer = 0
        Dim drawEnd As Integer = 0
        Dim drawStartY As Integer = 0
        Dim drawEndY As Integer = 0

        With sheet
            X1 = .Range(szRange1).Left
            Y1 = .Range(szRange1).Top
            ' The width runs to the right edge of the second cell, so both end cells are fully
            ' covered.
            W1 = .Range(szRange2).Left + .Range(szRange2).Width - X1
            H1 = .Range(szRange1).Height
        End With

        drawStart = X1                                      '開始点
        drawEnd = X1 + W1                                   '終了点
        ' Only the first cell's top and height set the vertical position; the second cell's row
        ' has no effect on it.
        drawStartY = CInt((Y1 + (H1 / 2)) - 2)              '開始点y
        drawEndY = CInt((Y1 + (H1 / 2)) + 2)                '終了点y

        Call drawLineExe(sheet, drawStart, drawStartY, _
                                drawEnd, drawStartY)
        Call drawLineExe(sheet, drawStart, drawEndY, _
                                drawEnd, drawEndY)
    End Sub

    Private Sub drawLineExe(ByRef sheet As Object, _
                            ByVal x1 As Integer, _
                            ByVal y1 As Integer, _
                            ByVal x2 As Integer, _
                            ByVal y2 As Integer)
        ' When bgPrintImage is False nothing is drawn, so every strike-through in the form is left
        ' out.
        If bgPrintImage Then
            With sheet.Shapes
                With .AddLine(x1, y1, x2, y2)
                    .Line.ForeColor.RGB = RGB(0, 0, 0)
                    ' Str puts a leading space before positive numbers, which Trim removes; each
                    ' line gets the next number from the shared igKousinShpNum counter, giving
                    ' names such as KCSHAPE1 and KCSHAPE2.
                    .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                    .Line.Visible = True
                End With
                igKousinShpNum = igKousinShpNum + 1
            End With
        End If
    End Sub
End Module
