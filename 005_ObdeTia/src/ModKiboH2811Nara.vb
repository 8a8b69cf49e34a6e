''' <summary>
''' Fills the sheet 様式第二十五号の十一 in a copy of an Excel template, using values read by key from
''' tempSjis.txt in the temp folder. FenvovexKeieiKiboH2811NaraExOutMain copies the template from
''' szgSrcFullPath to szgDstFullPath, starts Excel through late-bound COM, opens the copy and passes
''' the application to FenvovexKeieiKiboH2811NaraExOut. That routine reads each item with
''' getItemData. It writes the items through helpers that put one character per cell across evenly
''' spaced columns, or that strike printed options with pairs of thin lines. Shared variables steer
''' the output: szgTodo selects per-prefecture layouts, bgKani switches to alternate keys and skips
''' the second permit block, bgPrintImage decides whether lines are drawn, and igKousinShpNum
''' numbers every line added.
''' </summary>
Module ModKiboH2811Nara
    ''' <summary>
    ''' Stops without the template and asks before replacing an existing output file. Excel is
    ''' started only after the copy is made, so the workbook it opens is always a new copy of the
    ''' template.
    ''' </summary>
    Public Sub FenvovexKeieiKiboH2811NaraExOutMain()

        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = vbCancel Then

                Exit Sub
            Else
                Try
                    ' The old file is deleted first because File.Copy below is called without
                    ' overwrite. Any failure here ends the run with the generic message.
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
                    Exit Sub
                End Try
            End If

        End If

        ' The copy is outside the Try, so an exception from it goes to the caller instead of
        ' showing the message box.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Dim objExcel As Object = Nothing  'Excel決め打ち回避
        Try
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            ' Errors inside the fill routine are caught there, so control returns here and the
            ' partly filled workbook is still made visible. This Catch only sees failures from
            ' starting Excel, opening the file or setting visibility.
            FenvovexKeieiKiboH2811NaraExOut(objExcel, True)
            objExcel.visible = True
        Catch ex As Exception
            ' Quit is tried only when CreateObject returned an application.
            If objExcel IsNot Nothing Then objExcel.Quit()
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Writes every field in a fixed order to fixed cell positions of this layout. Later blocks add
    ''' i to their row, which shifts them down 11 rows for 広島県.
    ''' </summary>
    Public Sub FenvovexKeieiKiboH2811NaraExOut(ByRef objExcel As Object, bVisible As Boolean)
        Dim szFnameSjis As String
        ' Builds the path of the data file that every getItemData call below reads by key. If the
        ' file is missing, the fill stops with a message and the copied workbook keeps its
        ' template content.
        szFnameSjis = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "tempSjis.txt"

        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim sheet As Object = Nothing
        Dim str As String = ""
        Dim iRow1 As Integer = 0
        Dim iRow2 As Integer = 0
        Dim adds As String = ""
        Dim exRow As Integer = 0
        Dim sheetname As String = "様式第二十五号の十一"

        Try
            ' The sheet is looked up by name, so a workbook without this sheet throws and ends in
            ' the Catch at the bottom.
            sheet = objExcel.sheets(sheetname)

            ' This runs on the sheet before any Add二重線 call below adds new shapes.
            DeleteAddShape(sheet)

            Dim xlsWksheet As Object = sheet

            ' A Japanese culture with JapaneseCalendar makes the format ggyy年M月d日 print the era
            ' name and a two-digit era year. For example, 2020-07-12 becomes 令和02年7月12日.
            Dim culture As New System.Globalization.CultureInfo("ja-JP", True)
            culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            Dim date1 As Date = Now
            Dim i As Integer


            Select Case szgTodo
                Case "神奈川県"
                    ' For 神奈川県, fixed connector shapes in the template are removed before anything
                    ' is written.
                    Delete打消線神奈川(sheet)
            End Select

            str = getItemData(szFnameSjis, "date")
            Select Case szgTodo
                Case Else
                    ' A value that IsDate rejects leaves B9 as the template has it.
                    If IsDate(str) Then
                        date1 = CDate(str)
                        str = date1.ToString("ggyy年M月d日", culture)
                        xlsWksheet.Cells(9, "B") = str
                    End If
            End Select


            str = getItemData(szFnameSjis, "sinseiKubun")
            If str.Length() > 0 Then
                ' Only the first character selects the case. Each value 1 to 5 strikes its own set
                ' of rows, and any other character draws nothing. In cases 3 to 5 the second
                ' address is on row 10 and the first on row 11. This affects only the right edge,
                ' because Add二重線 takes top and height from the first range.
                Select Case str.Substring(0, 1)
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
            str = getItemData(szFnameSjis, "sinKubun")
            Select Case szgTodo
                Case Else
                    ' The value must match exactly. Each of the three names strikes the two rows
                    ' listed under it, and an unmatched value strikes none.
                    Select Case str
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
            str = getItemData(szFnameSjis, "sinTiji")
            ' For 静岡県, B22 keeps its template text. Elsewhere the value is written with 知事
            ' appended.
            Select Case szgTodo
                Case "静岡県"
                Case Else
                    xlsWksheet.Cells(22, "B") = str & "　知事"
            End Select
            ' Agent address and name go to DG17 and DG18, except for 滋賀県, where those cells are
            ' left alone.
            Select Case szgTodo
                Case "滋賀県"
                Case Else
                    'ここから消さない
                    str = getItemData(szFnameSjis, "dairiAdr")
                    xlsWksheet.Cells(17, "DG") = str
                    str = getItemData(szFnameSjis, "dairiName")
                    xlsWksheet.Cells(18, "DG") = str
            End Select
            str = getItemData(szFnameSjis, "sinAdr")
            xlsWksheet.Cells(20, "DG") = str
            str = getItemData(szFnameSjis, "sinCorp")
            xlsWksheet.Cells(21, "DG") = str
            str = getItemData(szFnameSjis, "sinDaiName")
            xlsWksheet.Cells(22, "DG") = str
            xlsWksheet.Cells(22, "DG").HorizontalAlignment = xlLeft

            str = getItemData(szFnameSjis, "KNOcode0")
            ' Zero padding to two keeps the digits right-aligned in the two boxes. For example, 5
            ' becomes 05, and 0 and 5 are written at offsets 0 and 4 from BI on row 32. A longer
            ' value keeps only its first two characters.
            str = str.PadLeft(2, "0")
            SetStrCol(sheet, str, "BI", 32, 0, 2, 4)
            str = getItemData(szFnameSjis, "KNOkubun0")
            ' Only the first two characters are compared. 国土 strikes BR:CG on row 33, 知事 strikes
            ' it on row 32, and any other value strikes nothing.
            Select Case getStrLeft(str, 2)
                Case "国土"
                    Add二重線(sheet, "BR33", "CG33")
                Case "知事"
                    Add二重線(sheet, "BR32", "CG32")
            End Select
            str = getItemData(szFnameSjis, "KNOtiji0")
            xlsWksheet.Cells(33, "BR") = str & "知事"
            str = getItemData(szFnameSjis, "KNOtoku0")
            ' An exact 般 or 特 picks which of the two CQ:CS rows is struck.
            Select Case str
                Case "般"
                    Add二重線(sheet, "CQ33", "CS33")
                Case "特"
                    Add二重線(sheet, "CQ32", "CS32")
            End Select
            str = getItemData(szFnameSjis, "KNOsen0")
            str = str.PadLeft(2, "0")
            ' The two characters go into two template text boxes, not cells. PadLeft keeps
            ' Substring(1, 1) valid even for an empty value, which then shows as 00.
            xlsWksheet.Shapes("Rectangle 1").TextFrame.Characters.Text = str.Substring(0, 1)
            xlsWksheet.Shapes("Rectangle 2").TextFrame.Characters.Text = str.Substring(1, 1)
            str = getItemData(szFnameSjis, "KNOno0")
            ' Space padding to six right-aligns the number in the six boxes; the spaces are
            ' written as cell values.
            str = str.PadLeft(6, " ")
            SetStrCol(sheet, str, "DI", 32, 0, 6, 4)
            str = getItemData(szFnameSjis, "KNOdate0")
            SetStrColDate(sheet, str, "ES", 32)

            ' The second permit block on rows 36 and 37 is filled only when bgKani is False. In
            ' this block, an empty code or KNOsen1 value leaves its boxes untouched instead of
            ' writing zeros.
            If bgKani = False Then
                str = getItemData(szFnameSjis, "KNOcode1")
                If str.Length > 0 Then
                    str = str.PadLeft(2, "0")
                    SetStrCol(sheet, str, "BI", 36, 0, 2, 4)
                End If
                str = getItemData(szFnameSjis, "KNOkubun1")
                Select Case getStrLeft(str, 2)
                    Case "国土"
                        Add二重線(sheet, "BR37", "CG37")
                    Case "知事"
                        Add二重線(sheet, "BR36", "CG36")
                End Select
                str = getItemData(szFnameSjis, "KNOtiji1")
                xlsWksheet.Cells(37, "BR") = str & "知事"
                str = getItemData(szFnameSjis, "KNOtoku1")
                Select Case str
                    Case "般"
                        Add二重線(sheet, "CQ37", "CS37")
                    Case "特"
                        Add二重線(sheet, "CQ36", "CS36")
                End Select
                str = getItemData(szFnameSjis, "KNOsen1")

                ' Without this check, PadLeft would turn an empty value into 00 in the text boxes.
                If str.Length > 0 Then
                    str = str.PadLeft(2, "0")

                    Select Case szgTodo
                        Case Else
                            xlsWksheet.Shapes("Rectangle 3").TextFrame.Characters.Text = str.Substring(0, 1)
                            xlsWksheet.Shapes("Rectangle 4").TextFrame.Characters.Text = str.Substring(1, 1)
                    End Select
                End If
                str = getItemData(szFnameSjis, "KNOno1")
                str = str.PadLeft(6, " ")
                SetStrCol(sheet, str, "DI", 36, 0, 6, 4)
                str = getItemData(szFnameSjis, "KNOdate1")
                SetStrColDate(sheet, str, "ES", 36)
            End If

            str = getItemData(szFnameSjis, "sinDate")     '20200712
            ' Writes the review base date as era year, month and day in two-box groups on row 39.
            SetStrColDate審査基準日(sheet, str, 39)

            str = getItemData(szFnameSjis, "sinseiKubun")
            If str.Length > 0 Then
                ' Only the first character of the same key that chose the strike-throughs above
                ' goes to AU42.
                xlsWksheet.Cells(42, "AU") = str.Substring(0, 1)
            End If
            str = getItemData(szFnameSjis, "shoriKubun1")
            ' These values are not padded, so a one-character value fills the left box and clears
            ' the right one.
            SetStrCol(sheet, str, "AU", 45, 0, 2, 4)
            str = getItemData(szFnameSjis, "shoriKubun2")
            SetStrCol(sheet, str, "BE", 45, 0, 2, 4)
            str = getItemData(szFnameSjis, "hojin")
            If str.Length > 0 Then
                xlsWksheet.Cells(49, "AU") = str.Substring(0, 1)
            End If



            str = getItemData(szFnameSjis, "sihonkin")
            str = str.Replace(",", "")
            ' Len of the ten underscores is 10, so the amount is right-aligned in ten characters.
            ' For example, 1,500 becomes six spaces followed by 1500.
            str = str.PadLeft(Len("__________"), " ") '資本金
            SetStrColKingaku(sheet, str, "BP", 49)

            str = getItemData(szFnameSjis, "hojinNo")
            SetStrCol(sheet, str, "DT", 49, 0, 13, 4)


            iRow1 = 52
            iRow2 = 55
            str = getItemData(szFnameSjis, "corpKana")
            If bgKani Then
                str = 商号フリガナを法人種別を取って取得(str)
            End If
            ' Twenty characters go to row 52 and the next twenty to row 55, with boxes 7 columns
            ' apart. Characters past forty are not written.
            SetStrCol(sheet, str, "AU", iRow1, iRow2, 20, 7)

            iRow1 = 58
            iRow2 = 61
            str = getItemData(szFnameSjis, "corpName")
            If bgKani Then
                str = 商号を略称で取得(str)
            End If
            SetStrCol(sheet, str, "AU", iRow1, iRow2, 20, 7)


            iRow1 = 64
            iRow2 = 0
            str = getItemData(szFnameSjis, "daiKana")
            SetStrCol(sheet, str, "AU", iRow1, iRow2, 20, 7)

            iRow1 = 67
            iRow2 = 0
            str = getItemData(szFnameSjis, "daiName")
            ' The representative name gets only ten boxes on a single row.
            SetStrCol(sheet, str, "AU", iRow1, iRow2, 10, 7)


            iRow1 = 70
            iRow2 = 0
            str = getItemData(szFnameSjis, "sikucode")
            SetStrCol(sheet, str, "AU", iRow1, iRow2, 5, 4)


            iRow1 = 73
            iRow2 = 76
            str = getItemData(szFnameSjis, "adr")
            SetStrCol(sheet, str, "AU", iRow1, iRow2, 20, 7)

            iRow1 = 79
            iRow2 = 0
            str = getItemData(szFnameSjis, "yubin")
            ' The first three characters fill AU79. Substring(4) then skips the character at index
            ' 3, so 123-4567 gives 123 here and 4567 starting at BI.
            SetStrCol(sheet, str, "AU", iRow1, iRow2, 3, 4)
            If str.Length > 4 Then
                str = str.Substring(4)
            Else
                str = ""
            End If
            SetStrCol(sheet, str, "BI", iRow1, iRow2, 4, 4)

            iRow1 = 79
            iRow2 = 0
            str = getItemData(szFnameSjis, "tel")
            SetStrCol(sheet, str, "DF", iRow1, iRow2, 13, 4)

            建設業ExOut(sheet, szFnameSjis, 0, 84)
            建設業ExOut(sheet, szFnameSjis, 1, 87)


            ' i is the row shift added by every block below that uses it. 広島県 moves those blocks
            ' down 11 rows and writes szgCorp at DG102. 三重県 writes szgCorp at DH92 without any
            ' shift.
            i = 0
            Select Case szgTodo
                Case "広島県"
                    xlsWksheet.cells(102, "DG").Value = szgCorp
                    i = 11
                Case "三重県"
                    xlsWksheet.cells(92, "DH").Value = szgCorp
                Case Else

            End Select

            ' When bgKani is True each financial amount is read from a different key, but it goes
            ' to the same cells.
            If bgKani Then
                adds = "P3_自己資本額"
            Else
                adds = "jikosihon"
            End If
            str = getItemData(szFnameSjis, adds)
            str = str.Replace(",", "")
            str = str.PadLeft(Len("__________"), " ") '資本金
            SetStrColKingaku(sheet, str, "AU", 99 + i)

            str = getItemData(szFnameSjis, "jikosihonHeikin")
            If str.Length > 0 Then
                ' Only the first character of the averaging value is written.
                xlsWksheet.cells(99 + i, "CW").Value = str.Substring(0, 1)
            End If

            If bgKani Then
                adds = "P1_自己資本当期"
            Else
                adds = "jikosihonKijyun"
            End If
            str = getItemData(szFnameSjis, adds)
            str = str.Replace(",", "")
            ' These amounts use ten plain boxes three columns apart, without the grouped spacing
            ' of SetStrColKingaku.
            str = str.PadLeft(10, " ") '資本金
            SetStrCol(sheet, str, "ES", 99 + i, 0, 10, 3)

            If bgKani Then
                adds = "P1_自己資本前期"
            Else
                adds = "jikosihonPre"
            End If
            str = getItemData(szFnameSjis, adds)
            str = str.Replace(",", "")
            str = str.PadLeft(10, " ") '資本金
            SetStrCol(sheet, str, "ES", 103 + i, 0, 10, 3)

            If bgKani Then
                adds = "P3_利益額"
            Else
                adds = "rieki"
            End If
            str = getItemData(szFnameSjis, adds)
            str = str.Replace(",", "")
            str = str.PadLeft(Len("__________"), " ") '利益額
            SetStrColKingaku(sheet, str, "AU", 109 + i)

            str = getItemData(szFnameSjis, "eigyoRiekiToki")
            str = str.Replace(",", "")
            str = str.PadLeft(10, " ") '利益額
            SetStrCol(sheet, str, "CR", 116 + i, 0, 10, 3)
            str = getItemData(szFnameSjis, "eigyoRiekiPre")
            str = str.Replace(",", "")
            str = str.PadLeft(10, " ") '利益額
            SetStrCol(sheet, str, "ES", 116 + i, 0, 10, 3)

            str = getItemData(szFnameSjis, "genkaToki")
            str = str.Replace(",", "")
            str = str.PadLeft(10, " ") '利益額
            SetStrCol(sheet, str, "CR", 120 + i, 0, 10, 3)
            str = getItemData(szFnameSjis, "genkaPre")
            str = str.Replace(",", "")
            str = str.PadLeft(10, " ") '利益額
            SetStrCol(sheet, str, "ES", 120 + i, 0, 10, 3)

            str = getItemData(szFnameSjis, "shokuin")
            str = str.Replace(",", "")
            str = str.PadLeft(6, " ") '職員数
            ' Padding to six gives SetStrColNinzu a character at each of the six indexes it reads.
            SetStrColNinzu(sheet, str, "AU", 127 + i)

            str = getItemData(szFnameSjis, "bunsekiNo")
            str = str.Replace(",", "")
            ' This number is padded with zeros, unlike the space padding used above, so 123 prints
            ' as 000123.
            str = str.PadLeft(6, "0")
            SetStrCol(sheet, str, "AU", 133 + i, 0, 6, 4)
            str = getItemData(szFnameSjis, "bunsekiName")

            Select Case szgTodo
                ' For 奈良県 the name goes to CD133 with no merge and no i shift. Other prefectures
                ' first merge CG:GB over two rows and write into the top-left cell.
                Case "奈良県"
                    xlsWksheet.cells(133, "CD").Value = str
                Case Else

                    xlsWksheet.range("CG" & 133 + i & ":" & "GB" & 134 + i).Merge
                    xlsWksheet.cells(133 + i, "CG").Value = str
            End Select

            str = getItemData(szFnameSjis, "tuchiNo")
            Select Case szgTodo
                Case Else
                    ' exRow is assigned only here and reused for the notice date below, so the
                    ' date write depends on this assignment running first.
                    exRow = 153
                    If str.Length > 0 Then
                        xlsWksheet.cells(exRow + i, "B").Value = "第　" & str & "　号"
                    End If
            End Select

            str = getItemData(szFnameSjis, "tuchiDate")
            ' The date text is written as read, not split into boxes, and only when isYukoDate
            ' accepts it.
            If isYukoDate(str) Then
                xlsWksheet.cells(exRow + i, "CQ").Value = str
            End If

            str = getItemData(szFnameSjis, "saisin")
            ' "<br>" in the data becomes a line break inside the merged five-row block.
            xlsWksheet.range("B" & (155 + i) & ":" & "CP" & (159 + i)).Merge
            xlsWksheet.cells(155 + i, "B").Value = str.Replace("<br>", vbCrLf)
            xlsWksheet.range("B" & (155 + i)).HorizontalAlignment = xlCenter

            str = getItemData(szFnameSjis, "saisinRiyu")
            xlsWksheet.range("CQ" & (155 + i) & ":" & "GE" & (159 + i)).Merge
            xlsWksheet.cells(155 + i, "CQ").Value = str.Replace("<br>", vbCrLf)
            xlsWksheet.range("CQ" & (155 + i)).HorizontalAlignment = xlCenter

            Select Case szgTodo
                Case Else
                    str = getItemData(szFnameSjis, "tantoBusho")
                    ' The contact fields are at fixed rows 170 and 172 and are not shifted by i.
                    xlsWksheet.range("O170:BF170").Merge
                    xlsWksheet.cells(170, "O").Value = str

                    str = getItemData(szFnameSjis, "tantoName")
                    xlsWksheet.range("CC170:DQ170").Merge
                    xlsWksheet.cells(170, "CC").Value = str

                    str = getItemData(szFnameSjis, "tantoTel")
                    xlsWksheet.range("EN170:GC170").Merge
                    xlsWksheet.cells(170, "EN").Value = str

                    str = getItemData(szFnameSjis, "tantoFax")
                    xlsWksheet.range("Y172:BF172").Merge
                    xlsWksheet.cells(172, "Y").Value = str
            End Select

            xlsWksheet = Nothing

            ' With False, the sheet is neither activated nor shown here.
            If bVisible Then
                Call sheet.activate
                objExcel.visible = True

            End If



        Catch ex As Exception
            ' Any failure stops the fill at that field and keeps the earlier writes. The exception
            ' is not passed on, so the main routine still shows the workbook.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the four line shapes whose names are listed, checking each shape on the sheet by
    ''' name.
    ''' </summary>
    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim szShapeName As String
        Dim shp As Object
        For Each shp In sheet.Shapes  '全シェイプ名を取得
            szShapeName = shp.Name
            Select Case szShapeName
                Case "Line 7", "Line 8", "Line 9", "Line 10"
                    shp.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Removes ten straight connectors, chosen by name, from the sheet; all other shapes stay.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        Dim szShapeName As String
        Dim shp As Object
        For Each shp In sheet.Shapes  '全シェイプ名を取得
            szShapeName = shp.Name
            Select Case szShapeName
                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8"
                    shp.Delete()
                Case "直線コネクタ 10", "直線コネクタ 20", "直線コネクタ 11", "直線コネクタ 21"
                    shp.Delete()
                Case "直線コネクタ 14", "直線コネクタ 17", "直線コネクタ 16"
                    shp.Delete()
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Removes five straight connectors chosen by name; all other shapes are left as they are.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim szShapeName As String
        Dim shp As Object
        For Each shp In sheet.Shapes  '全シェイプ名を取得
            szShapeName = shp.Name
            Select Case szShapeName
                Case "直線コネクタ 5", "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 9"
                    shp.Delete()
            End Select
        Next
    End Sub


    ''' <summary>
    ''' Writes up to 29 single characters for one data row. Key r{row}c{ii} maps to column offset
    ''' ii*4 from AU on exRow; for example, row 1 and ii 3 read r1c3 and write at offset 12. An
    ''' empty value leaves its cell untouched, and only the first character of a longer value is
    ''' used.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, szFnameSjis As String, row As Integer, exRow As Integer)
        Dim ii As Integer = 0
        Dim str As String = ""
        Dim adds As String = ""
        Dim szCol As String = ""
        Dim szStartCol As String
        szStartCol = "AU"
        Dim xlsWksheet As Object = sheet

        For ii = 0 To 28
            adds = "r" & Trim(row) & "c" & Trim(ii)
            str = getItemData(szFnameSjis, adds)
            szCol = GetSzCol(szStartCol, ii * 4)

            If str.Length > 0 Then
                xlsWksheet.cells(exRow, szCol).Value = str.Substring(0, 1)
            End If
        Next
        xlsWksheet = Nothing

    End Sub


    ''' <summary>
    ''' Places six characters at offsets 0, 4, 8, 13, 17 and 21 from szCol. The step after the third
    ''' box is 5 instead of 4, which splits the number 3+3. An empty string returns before any cell
    ''' is written. Callers pad to six, because Substring(i, 1) needs a character at each index 0 to
    ''' 5.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim i As Integer = 0
        Dim str As String = ""
        Dim adds As String = ""
        Dim szColAdd As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If
        Dim xlsWksheet As Object = sheet
        szColAdd = 0

        For i = 0 To 5
            If szStr.Length >= i Then
                str = szStr.Substring(i, 1)
            Else
                str = ""
            End If
            adds = GetSzCol(szCol, szColAdd)

            xlsWksheet.cells(iRow, adds).Value = str
            If i = 2 Then
                szColAdd = szColAdd + 5
            Else
                szColAdd = szColAdd + 4
            End If

        Next
        xlsWksheet = Nothing

    End Sub


    ''' <summary>
    ''' Places ten characters at offsets 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39 from szCol. The
    ''' wider step after indexes 0, 3 and 6 groups them 1+3+3+3. Empty input returns early and
    ''' leaves the boxes as they were. Callers pad to ten so every index holds a character.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim i As Integer = 0
        Dim str As String = ""
        Dim adds As String = ""
        Dim szColAdd As Integer = 0

        If szStr.Length = 0 Then
            Exit Sub
        End If
        Dim xlsWksheet As Object = sheet
        szColAdd = 0

        For i = 0 To 9
            If szStr.Length >= i Then
                str = szStr.Substring(i, 1)
            Else
                str = ""
            End If
            adds = GetSzCol(szCol, szColAdd)

            xlsWksheet.cells(iRow, adds).Value = str
            Select Case i
                Case 0, 3, 6
                    szColAdd = szColAdd + 5
                Case Else
                    szColAdd = szColAdd + 4
            End Select

        Next
        xlsWksheet = Nothing

    End Sub

    ''' <summary>
    ''' Splits a date at the 年, 月 and 日 markers into era year, month and day, and writes each as two
    ''' boxes at BB, BM and BX. A value that isYukoDate rejects is skipped. A value that IsDate
    ''' accepts is first turned into wareki text by getWarekiNoSpace.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, szStr As String, iRow As Long)
        Dim i As Integer = 0
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str3 As String = ""
        If isYukoDate(szStr) = False Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))     '20200709
        End If
        szStr = Trim(szStr)
        ' Only these two era names are removed before the split. For example, 令和2年7月12日 yields 02,
        ' 07 and 12.
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")

        szStr = Trim(szStr)
        ' InStr is 1-based, so Substring(0, i - 1) takes the text before the marker and
        ' Substring(i) the rest. A missing marker leaves that part empty, and its boxes are then
        ' cleared.
        i = InStr(szStr, "年")
        If i > 0 Then
            str1 = szStr.Substring(0, i - 1)
            str1 = Trim(str1)
            str1 = str1.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If
        i = InStr(szStr, "月")
        If i > 0 Then
            str2 = szStr.Substring(0, i - 1)
            str2 = str2.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "日")
        If i > 0 Then

            str3 = szStr.Substring(0, i - 1)
            str3 = str3.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        SetStrCol(sheet, str1, "BB", iRow, 0, 2, 4)
        SetStrCol(sheet, str2, "BM", iRow, 0, 2, 4)
        SetStrCol(sheet, str3, "BX", iRow, 0, 2, 4)


    End Sub

    ''' <summary>
    ''' Uses the same split as SetStrColDate審査基準日, but always writes the year, month and day pairs
    ''' at ES, FD and FO on the given row.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim i As Integer = 0
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str3 As String = ""

        If isYukoDate(szStr) = False Then
            Exit Sub
        End If

        If IsDate(szStr) Then
            szStr = getWarekiNoSpace(CDate(szStr))     '20200709
        End If
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        i = InStr(szStr, "年")
        If i > 0 Then
            str1 = szStr.Substring(0, i - 1)
            str1 = Trim(str1)
            str1 = str1.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If
        i = InStr(szStr, "月")
        If i > 0 Then
            str2 = szStr.Substring(0, i - 1)
            str2 = str2.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        i = InStr(szStr, "日")
        If i > 0 Then

            str3 = szStr.Substring(0, i - 1)
            str3 = str3.PadLeft(2, "0")
            szStr = szStr.Substring(i)
        End If

        SetStrCol(sheet, str1, "ES", iRow, 0, 2, 4)
        SetStrCol(sheet, str2, "FD", iRow, 0, 2, 4)
        SetStrCol(sheet, str3, "FO", iRow, 0, 2, 4)


    End Sub
    ''' <summary>
    ''' Writes szStr one character per cell. The first iColNum characters go to row iRow1 at column
    ''' offsets 0, iColStep, 2*iColStep and so on. When iRow2 is nonzero, the next iColNum
    ''' characters go to iRow2 in the same columns. Boxes past the end of the string are set to
    ''' empty, and characters beyond the boxes are dropped. For example, 25 characters with iColNum
    ''' 20 fill the first row and five boxes of the second, and blank its other fifteen.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, szStr As String, szCol As String, iRow1 As Long, iRow2 As Long, iColNum As Long, iColStep As Long)

        Dim ii As Long = 0
        Dim str As String = ""
        Dim adds As String = ""

        With sheet
            For ii = 1 To iColNum
                If Len(szStr) >= ii Then
                    str = Mid(szStr, ii, 1)
                Else
                    str = ""
                End If
                adds = GetSzCol(szCol, (ii - 1) * iColStep) & Trim(iRow1)
                .Range(adds).Value = str
            Next
            If iRow2 <> 0 Then
                For ii = 1 To iColNum
                    If Len(szStr) >= ii + iColNum Then
                        str = Mid(szStr, ii + iColNum, 1)
                    Else
                        str = ""
                    End If
                    adds = GetSzCol(szCol, (ii - 1) * iColStep) & Trim(iRow2)
                    .Range(adds).Value = str
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Strikes through a span with two horizontal lines. The left edge and top come from szRange1,
    ''' the right edge from szRange2's left plus width, and the height from szRange1 alone. The
    ''' lines sit 2 points above and below the middle, so top 100 and height 12 give lines at y 104
    ''' and 108.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim dX As Integer = 0
        Dim dY As Integer = 0
        Dim startX As Integer = 0
        Dim endX As Integer = 0
        Dim upY As Integer = 0
        Dim downY As Integer = 0

        With sheet
            x1 = .Range(szRange1).Left
            y1 = .Range(szRange1).Top
            dX = .Range(szRange2).Left + .Range(szRange2).Width - x1
            dY = .Range(szRange1).Height

        End With
        '真ん中
        startX = x1
        endX = x1 + dX
        upY = y1 + dY / 2 - 2
        downY = y1 + dY / 2 + 2

        drawLineExe(sheet, startX, upY, endX, upY)
        drawLineExe(sheet, startX, downY, endX, downY)

    End Sub
    ''' <summary>
    ''' Draws nothing when bgPrintImage is False. Each line is named KCSHAPE plus the next counter
    ''' value, and the counter is incremented afterwards; a counter of 4 gives KCSHAPE5 and leaves
    ''' 5.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)

        If bgPrintImage = False Then Exit Sub

        With sheet.Shapes.AddLine(x1, y1, x2, y2)
            .Line.ForeColor.RGB = RGB(0, 0, 0)
            ' Str puts a leading space before a positive number, and Trim removes it so the name
            ' has no gap.
            .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
            .Line.Visible = True
        End With
        igKousinShpNum = igKousinShpNum + 1
    End Sub

End Module
