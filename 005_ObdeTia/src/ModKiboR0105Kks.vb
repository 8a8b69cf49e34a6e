' Copies an Excel template to a destination path and fills one sheet of the copy with values read
' by key from a temporary text file. FenvovexKeieiKiboR0105KksExOutMain checks the template,
' confirms any overwrite, copies the file, starts Excel through late-bound COM, opens the copy and
' hands it to FenvovexKeieiKiboR0105KksExOut. That routine picks the sheet and many cell positions
' from the global szgTodo, reads each item with GetItemData, and writes most values one character
' per cell through SetStrCol and its fixed-layout variants. Unchosen options are struck out with
' pairs of lines from Add二重線. Globals bgKani, bgPrintImage and igKousinShpNum also steer the
' output, and Excel is shown only after the whole sheet has been written.
Imports System.IO

Module ModKiboR0105Kks
    '   経営規模　R1.10　改正
    Public Sub FenvovexKeieiKiboR0105KksExOutMain()
        ' Entry point. The template at szgSrcFullPath must exist, because the form is always
        ' produced by copying it, never by building a workbook from scratch.
        If File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Return
        End If
        ' Only Cancel stops here; OK leads to deleting the old file. A delete that fails, for
        ' example because the file is open, ends the run with a message before anything is copied.
        If File.Exists(szgDstFullPath) = True Then
            Dim ans As MsgBoxResult = MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力")
            If ans = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Try
                    File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("ファイルを削除できませんでした。", MsgBoxStyle.Information, "エクセル出力")
                    Exit Sub
                End Try
            End If
        End If
        ' The two-argument File.Copy does not overwrite, so the deletion above has to come first.
        ' The copy sits outside the Try, so a failure here reaches the caller instead of the Excel
        ' error message.
        File.Copy(szgSrcFullPath, szgDstFullPath)
        Dim objExcel As [Object] = Nothing
        Try
            ' Late-bound COM. A missing Excel and any later failure end in the same message, and
            ' an Excel that was started is quit.
            objExcel = CreateObject("Excel.Application")
            ' The copy is opened, never the template, so the template stays unchanged for the next
            ' run.
            objExcel.workbooks.open(szgDstFullPath)
            Dim sTodo As String = szgTodo
            ' Passing True makes the fill activate the sheet and show Excel once every value has
            ' been written.
            FenvovexKeieiKiboR0105KksExOut(objExcel, True)
            ' An Excel that the fill did not show (no answers file) is quit.
            If objExcel IsNot Nothing AndAlso Not objExcel.visible Then QuitExcel(objExcel)
        Catch ex As Exception
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub
    ''' <summary>
    ''' Fills the named sheet of the workbook already open in objExcel. Every item comes from
    ''' tempSjis.txt in the temp folder through GetItemData, and every cell address depends on
    ''' szgTodo. Any COM or conversion error in the Try quits Excel and shows one generic message.
    ''' When bVisible is False the workbook stays hidden and is left for the caller.
    ''' </summary>
    Public Sub FenvovexKeieiKiboR0105KksExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' AppendBackslash changes szFNameSjis in place, so the file name can be appended straight
        ' after it.
        Dim szFNameSjis As String = GetTmpFolder()
        AppendBackslash(szFNameSjis)
        szFNameSjis &= "tempSjis.txt"

        ' Without the answers file the routine returns before touching Excel, which stays hidden;
        ' the Main routine then quits it.
        If File.Exists(szFNameSjis) = False Then
            MsgBox("ファイルがありません（" & szFNameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        Dim objSheet As Object = Nothing
        Dim szItemData As String = ""
        Dim lRow As Integer = 0
        Dim lCol As Integer = 0
        Dim szTmp As String = ""
        Dim lRow2 As Integer = 0
        ' This is the default sheet name. A szgTodo value that matches no Case below, for example
        ' 宮城県 or 神奈川県, keeps it.
        Dim szSheetName As String = "様式第二十五号の十一"

        '  基本設定
        Select Case szgTodo
            Case "近畿地方", "四国地方", "北海道", "青森県", "山形県", "福島県", "新潟県", "石川県", "静岡県", "徳島県", "長崎県", "沖縄県"
                szSheetName = "経審申請書"
            Case "中部地方"
                szSheetName = "経審申請書"
            Case "埼玉県", "山梨県", "愛知県", "和歌山県", "三重県", "岡山県", "山口県", "高知県", "福岡県", "佐賀県", "大分県"
                szSheetName = "様式第二十五号の十四"
            Case "千葉県", "群馬県", "広島県"
                szSheetName = "様式第二十五号の十一"
            Case "京都府"
                szSheetName = "経審申請書 （R5.1.1～）"
            Case "兵庫県"
                szSheetName = "申請書（様式第二十五号の十四）"
            Case "長野県", "九州地方"
                szSheetName = "申請書"
            Case "鳥取県"
                szSheetName = "20001帳票"
            Case "香川県"
                szSheetName = "経営規模等評価申請書・総合評定値請求書（様式第25号の14）"
            Case "鹿児島県"
                szSheetName = "経審申請書（新様式）"
            Case Else
        End Select

        Try
            ' A sheet name missing from the workbook raises here. That lands in the Catch below,
            ' so Excel is quit before anything is written.
            objSheet = objExcel.sheets(szSheetName)
            ' DeleteAddShape runs on every sheet except the 鹿児島県 one, and it runs before any new
            ' line is drawn.
            If szgTodo <> "鹿児島県" Then DeleteAddShape(objSheet)
            Dim sheet As Object = objSheet

            If szgTodo = "山形県" Then sheet.select()

            Dim dtimeNow As DateTime
            ' With the Japanese calendar set on this culture, the "yy" format gives the era year
            ' instead of the Gregorian year. For example, a date in 2023 formats as 05.
            Dim myCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", True)
            myCulture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            dtimeNow = Now
            If szgTodo = "神奈川県" Then
                Delete打消線神奈川(sheet)
            End If

            ' The application date goes in row 9. 愛知県 splits it into separate era-year, month and
            ' day cells, while every other layout writes one converted string to B9.
            szItemData = GetItemData(szFNameSjis, "date")
            '  建設の部
            If szgTodo = "愛知県" Then
                If IsDate(szItemData) = True Then
                    Dim dtime As Date = CDate(szItemData)
                    dtime = CDate(szItemData)
                    lRow = 9
                    sheet.Cells(lRow, "ED") = dtime.ToString("yy", myCulture)
                    sheet.Cells(lRow, "EO") = dtime.ToString("MM", myCulture)
                    sheet.Cells(lRow, "EZ") = dtime.ToString("dd", myCulture)
                End If
            Else
                If IsDate(szItemData) = True Then
                    ' Setting the text format "@" before writing keeps Excel from turning the
                    ' converted date string back into a date serial.
                    sheet.Range("B9").NumberFormatLocal = "@"
                    sheet.Cells(9, "B") = getWareki(szItemData, 1)
                End If
            End If
            If szgTodo <> "鹿児島県" Then
                ' The first character of sinseiKubun, 1 through 5, chooses which rows to strike on
                ' the sheet. Any other character, or an empty value, strikes nothing.
                szItemData = GetItemData(szFNameSjis, "sinseiKubun")
                If szItemData.Length > 0 Then
                    Select Case szItemData.Substring(0, 1)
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
            End If

            ' 地方整備局長 strikes rows 21 and 22, 北海道開発局長 strikes rows 20 and 22, and 知事 strikes rows
            ' 20 and 21. The unstruck row is the chosen one, and any other value strikes nothing.
            szItemData = GetItemData(szFNameSjis, "sinKubun")
            Select Case szgTodo
                Case "新潟県", "鹿児島県", "愛知県"
                Case Else
                    If szItemData <> "地方整備局長" Then
                        If szItemData = "北海道開発局長" Then
                            Add二重線(sheet, "P20", "AI20")
                            Add二重線(sheet, "P22", "AI22")
                        ElseIf szItemData = "知事" Then
                            Add二重線(sheet, "P20", "AI20")
                            Add二重線(sheet, "P21", "AI21")
                        End If
                    Else
                        Add二重線(sheet, "P21", "AI21")
                        Add二重線(sheet, "P22", "AI22")
                    End If
            End Select
            ' The bureau prefix goes before 地方整備局長. It is written in row 20 at column T for 静岡県
            ' and at column B otherwise, and 新潟県 and 愛知県 get nothing.
            szItemData = GetItemData(szFNameSjis, "sinSei")
            Select Case szgTodo
                Case "新潟県", "愛知県"
                Case "静岡県"
                    sheet.Cells(20, "T") = szItemData & "地方整備局長"
                Case Else
                    sheet.Cells(20, "B") = szItemData & "地方整備局長"
            End Select
            ' The prefecture name is joined to 知事 with a full-width space. 宮城県 writes it at A22,
            ' most layouts at B22, and 新潟県, 愛知県 and 静岡県 write nothing.
            szItemData = GetItemData(szFNameSjis, "sinTiji")
            Select Case szgTodo
                Case "新潟県", "愛知県"
                Case "宮城県"
                    sheet.Cells(22, "A") = szItemData & "　知事"
                Case "静岡県"
                Case Else
                    sheet.Cells(22, "B") = szItemData & "　知事"
            End Select
            ' This is the agent address and name. 三重県 uses rows 16 and 17, 滋賀県 writes neither, and
            ' all others use rows 17 and 18.
            Select Case szgTodo
                Case "滋賀県"
                Case "三重県"
                    szItemData = GetItemData(szFNameSjis, "dairiAdr")
                    sheet.Cells(16, "DG") = szItemData
                    szItemData = GetItemData(szFNameSjis, "dairiName")
                    sheet.Cells(17, "DG") = szItemData
                    sheet.Cells(17, "DG").HorizontalAlignment = xlLeft
                Case Else
                    szItemData = GetItemData(szFNameSjis, "dairiAdr")
                    sheet.Cells(17, "DG") = szItemData
                    szItemData = GetItemData(szFNameSjis, "dairiName")
                    sheet.Cells(18, "DG") = szItemData
            End Select
            Select Case szgTodo
                Case "広島県"
                    szItemData = GetItemData(szFNameSjis, "sinAdr")
                    sheet.Cells(19, "DG") = szItemData
                    szItemData = GetItemData(szFNameSjis, "sinCorp")
                    ' For 広島県 the company and representative names share one cell, split by a line
                    ' break, and the address moves up to row 19.
                    szItemData &= vbCrLf & GetItemData(szFNameSjis, "sinDaiName")
                    sheet.Cells(21, "DG") = szItemData
                Case Else
                    szItemData = GetItemData(szFNameSjis, "sinAdr")
                    sheet.Cells(20, "DG") = szItemData
                    szItemData = GetItemData(szFNameSjis, "sinCorp")
                    sheet.Cells(21, "DG") = szItemData
                    szItemData = GetItemData(szFNameSjis, "sinDaiName")
                    sheet.Cells(22, "DG") = szItemData
                    sheet.Cells(22, "DG").HorizontalAlignment = xlLeft
            End Select
            szItemData = GetItemData(szFNameSjis, "KNOcode0")
            ' The code is zero-padded to two characters, so "5" becomes "05" in two cells four
            ' columns apart. A longer value writes only its first two characters.
            szItemData = szItemData.PadLeft(2, "0")
            SetStrCol(sheet, szItemData, "BI", 32, 0, 2, 4)
            szItemData = GetItemData(szFNameSjis, "KNOkubun0")
            Select Case szgTodo
                Case "新潟県", "鹿児島県", "京都府"
                Case Else
                    szTmp = getStrLeft(szItemData, 2)
                    ' 国土(交通大臣) strikes row 33 and 知事 strikes row 32. Any other value strikes
                    ' neither.
                    If szTmp <> "国土" Then
                        If szTmp = "知事" Then
                            Add二重線(sheet, "BR32", "CG32")
                        End If
                    Else
                        Add二重線(sheet, "BR33", "CG33")
                    End If
            End Select
            ' This Select has only Case Else, so every layout gets the prefecture name plus 知事 in
            ' BR33.
            szItemData = GetItemData(szFNameSjis, "KNOtiji0")
            Select Case szgTodo
                Case Else
                    sheet.Cells(33, "BR") = szItemData & "知事"
            End Select
            szItemData = GetItemData(szFNameSjis, "KNOtoku0")
            Select Case szgTodo
                Case "新潟県", "鹿児島県", "京都府"
                Case Else
                    ' 般 strikes CQ33:CS33, 特 strikes CQ32:CS32, and any other value strikes
                    ' neither.
                    If szItemData <> "般" Then
                        If szItemData = "特" Then
                            Add二重線(sheet, "CQ32", "CS32")
                        End If
                    Else
                        Add二重線(sheet, "CQ33", "CS33")
                    End If
            End Select
            szItemData = GetItemData(szFNameSjis, "KNOsen0")
            ' The value is zero-padded so that both Substring calls below have two characters to
            ' read; an empty value becomes "00".
            szItemData = szItemData.PadLeft(2, "0")
            Select Case szgTodo
                Case "愛知県"
                    sheet.range("CV32") = szItemData.Substring(0, 1)
                    sheet.range("CZ32") = szItemData.Substring(1, 1)
                Case Else
                    ' Outside 愛知県 the two digits go into the text of the shapes named Rectangle 1
                    ' and Rectangle 2, so the template must contain shapes with those exact names.
                    sheet.Shapes("Rectangle 1").TextFrame.Characters.Text = szItemData.Substring(0, 1)
                    sheet.Shapes("Rectangle 2").TextFrame.Characters.Text = szItemData.Substring(1, 1)
            End Select
            szItemData = GetItemData(szFNameSjis, "KNOno0")
            ' The value is padded with spaces, not zeros, so a short number is right-aligned with
            ' blank cells in front of it. For example, "123" fills the last three of six cells.
            szItemData = szItemData.PadLeft(6, " ")
            SetStrCol(sheet, szItemData, "DI", 32, 0, 6, 4)
            szItemData = GetItemData(szFNameSjis, "KNOdate0")
            ' The permit date goes to row 32 as an era name plus two-digit year, month and day
            ' groups.
            SetStrColDate(sheet, szItemData, 32)

            ' The second permit block in rows 36 and 37 is written only when bgKani is False. Here
            ' the code and class digits are skipped when empty, instead of being padded to 00.
            If bgKani = False Then
                szItemData = GetItemData(szFNameSjis, "KNOcode1")
                If szItemData.Length > 0 Then
                    szItemData = szItemData.PadLeft(2, "0")
                    SetStrCol(sheet, szItemData, "BI", 36, 0, 2, 4)
                End If
                szItemData = GetItemData(szFNameSjis, "KNOkubun1")
                szTmp = getStrLeft(szItemData, 2)
                If szTmp <> "国土" Then
                    If szTmp = "知事" Then
                        Add二重線(sheet, "BR36", "CG36")
                    End If
                Else
                    Add二重線(sheet, "BR37", "CG37")
                End If
                szItemData = GetItemData(szFNameSjis, "KNOtiji1")
                sheet.Cells(37, "BR") = szItemData & "知事"
                szItemData = GetItemData(szFNameSjis, "KNOtoku1")
                If szItemData <> "般" Then
                    If szItemData = "特" Then
                        Add二重線(sheet, "CQ36", "CS36")
                    End If
                Else
                    Add二重線(sheet, "CQ37", "CS37")
                End If
                szItemData = GetItemData(szFNameSjis, "KNOsen1")
                If szItemData.Length > 0 Then
                    szItemData = szItemData.PadLeft(2, "0")
                    Select Case szgTodo
                        Case "愛知県"
                            sheet.range("CV36") = szItemData.Substring(0, 1)
                            sheet.range("CZ36") = szItemData.Substring(1, 1)
                        Case Else
                            sheet.Shapes("Rectangle 3").TextFrame.Characters.Text = szItemData.Substring(0, 1)
                            sheet.Shapes("Rectangle 4").TextFrame.Characters.Text = szItemData.Substring(1, 1)
                    End Select
                End If
                szItemData = GetItemData(szFNameSjis, "KNOno1")
                szItemData = szItemData.PadLeft(6, " ")
                SetStrCol(sheet, szItemData, "DI", 36, 0, 6, 4)
                szItemData = GetItemData(szFNameSjis, "KNOdate1")
                SetStrColDate(sheet, szItemData, 36)
            End If
            szItemData = GetItemData(szFNameSjis, "sinDate")
            ' The review base date uses the row-39 layout, with the era name in AU and the number
            ' groups from BB.
            SetStrColDate審査基準日(sheet, szItemData, 39)
            szItemData = GetItemData(szFNameSjis, "sinseiKubun")
            ' An empty value leaves the cell blank.
            sheet.Cells(42, "AU") = Left(szItemData, 1)
            ' Each of the two processing codes fills two cells stepped four columns apart in row
            ' 45.
            szItemData = GetItemData(szFNameSjis, "shoriKubun1")
            SetStrCol(sheet, szItemData, "AU", 45, 0, 2, 4)
            szItemData = GetItemData(szFNameSjis, "shoriKubun2")
            SetStrCol(sheet, szItemData, "BE", 45, 0, 2, 4)
            szItemData = GetItemData(szFNameSjis, "hojin")
            sheet.Cells(49, "AU") = Left(szItemData, 1)
            ' Commas are removed and the amount is right-aligned to 10 characters. For example,
            ' "1,234,567" becomes three spaces and then 1234567, and a longer amount keeps only
            ' its first 10 characters.
            szItemData = GetItemData(szFNameSjis, "sihonkin")
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            SetStrColKingaku(sheet, szItemData, "BP", 49)
            szItemData = GetItemData(szFNameSjis, "hojinNo")
            ' The merge is done before the 13 characters are spread from DT, so the write below
            ' lands in a cell that is already merged.
            sheet.range("FP49:FR50").Merge()
            SetStrCol(sheet, szItemData, "DT", 49, 0, 13, 4)

            ' lRow2 is passed as the second row: characters 1-20 go to row 52 and 21-40 to row 55.
            ' Anything past 40 is not written. A 0 means one row only.
            lRow = 52 : lRow2 = 55
            szItemData = GetItemData(szFNameSjis, "corpKana")
            ' In the bgKani mode the kana and company name are replaced by the helper's result
            ' before being split across rows.
            If bgKani = True Then szItemData = 商号フリガナを法人種別を取って取得(szItemData)
            SetStrCol(sheet, szItemData, "AU", lRow, lRow2, 20, 7)
            lRow = 58 : lRow2 = 61
            szItemData = GetItemData(szFNameSjis, "corpName")
            If bgKani = True Then szItemData = 商号を略称で取得(szItemData)
            SetStrCol(sheet, szItemData, "AU", lRow, lRow2, 20, 7)
            lRow = 64 : lRow2 = 0
            szItemData = GetItemData(szFNameSjis, "daiKana")
            SetStrCol(sheet, szItemData, "AU", lRow, lRow2, 20, 7)
            lRow = 67 : lRow2 = 0
            szItemData = GetItemData(szFNameSjis, "daiName")
            ' The representative name uses 10 cells instead of 20. A 0 for lRow2 limits it to one
            ' row, so characters past the tenth are dropped.
            SetStrCol(sheet, szItemData, "AU", lRow, lRow2, 10, 7)
            lRow = 70 : lRow2 = 0
            szItemData = GetItemData(szFNameSjis, "sikucode")
            SetStrCol(sheet, szItemData, "AU", lRow, lRow2, 5, 4)
            lRow = 73 : lRow2 = 76
            szItemData = GetItemData(szFNameSjis, "adr")
            SetStrCol(sheet, szItemData, "AU", lRow, lRow2, 20, 7)
            lRow = 79 : lRow2 = 0
            szItemData = GetItemData(szFNameSjis, "yubin")
            SetStrCol(sheet, szItemData, "AU", lRow, lRow2, 3, 4)
            ' Expects the postal code as 3 digits, a separator, then 4 digits. Characters from
            ' the fifth go to BI; a shorter value leaves BI blank.
            szItemData = Mid(szItemData, 5)
            SetStrCol(sheet, szItemData, "BI", lRow, lRow2, 4, 4)
            lRow = 79 : lRow2 = 0
            szItemData = GetItemData(szFNameSjis, "tel")
            ' Thirteen characters of the phone number, separators included, go one per cell from
            ' DF.
            SetStrCol(sheet, szItemData, "DF", lRow, lRow2, 13, 4)

            ' Item rows 0 and 1 of the trade table go to sheet rows 84 and 87.
            Call 建設業ExOut(sheet, szFNameSjis, 0, 84)
            Call 建設業ExOut(sheet, szFNameSjis, 1, 87)
            ' iRowShift moves the financial block from row 99 down to the management-advisor name:
            ' 青森県 moves it up one row and 広島県 moves it down ten. Each of 広島県 and 三重県 also writes
            ' szgCorp in a fixed cell.
            Dim iRowShift As Integer = 0
            Select Case szgTodo
                Case "青森県"
                    iRowShift = -1
                Case "広島県"
                    sheet.cells(101, "DN").Value = szgCorp
                    iRowShift = 10
                Case "三重県"
                    sheet.cells(93, "DH").Value = szgCorp
                Case Else
            End Select

            ' The bgKani mode reads the same figures under different item keys. The layout and
            ' cells stay the same.
            If bgKani Then
                szTmp = "P3_自己資本額"
            Else
                szTmp = "jikosihon"
            End If
            szItemData = GetItemData(szFNameSjis, szTmp)

            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            SetStrColKingaku(sheet, szItemData, "AU", 99 + iRowShift)
            szItemData = GetItemData(szFNameSjis, "jikosihonHeikin")
            If szItemData.Length > 0 Then
                ' Only the first character of the averaging flag is written. An empty value leaves
                ' CW untouched rather than clearing it.
                sheet.cells(99 + iRowShift, "CW").Value = (szItemData.Substring(0, 1))
            End If
            If bgKani Then
                szTmp = "P1_自己資本当期"
            Else
                szTmp = "jikosihonKijyun"
            End If
            szItemData = GetItemData(szFNameSjis, szTmp)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            ' This uses a plain layout with a three-column step and no group gaps, unlike
            ' SetStrColKingaku, which is used for amounts in the AU column.
            SetStrCol(sheet, szItemData, "ES", 99 + iRowShift, 0, 10, 3)
            If bgKani Then
                szTmp = "P1_自己資本前期"
            Else
                szTmp = "jikosihonPre"
            End If
            szItemData = GetItemData(szFNameSjis, szTmp)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            SetStrCol(sheet, szItemData, "ES", 103 + iRowShift, 0, 10, 3)
            If bgKani Then
                szTmp = "P3_利益額"
            Else
                szTmp = "rieki"
            End If
            szItemData = GetItemData(szFNameSjis, szTmp)
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            SetStrColKingaku(sheet, szItemData, "AU", 109 + iRowShift)
            szItemData = GetItemData(szFNameSjis, "eigyoRiekiToki")
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            SetStrCol(sheet, szItemData, "CR", 116 + iRowShift, 0, 10, 3)
            szItemData = GetItemData(szFNameSjis, "eigyoRiekiPre")
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            SetStrCol(sheet, szItemData, "ES", 116 + iRowShift, 0, 10, 3)
            szItemData = GetItemData(szFNameSjis, "genkaToki")
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            SetStrCol(sheet, szItemData, "CR", 120 + iRowShift, 0, 10, 3)
            szItemData = GetItemData(szFNameSjis, "genkaPre")
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(10, " ")
            SetStrCol(sheet, szItemData, "ES", 120 + iRowShift, 0, 10, 3)
            szItemData = GetItemData(szFNameSjis, "shokuin")
            szItemData = szItemData.Replace(",", "")
            szItemData = szItemData.PadLeft(6, " ")
            ' The staff count is right-aligned to six characters and laid out by SetStrColNinzu
            ' with one wider gap.
            SetStrColNinzu(sheet, szItemData, "AU", 127 + iRowShift)
            szItemData = GetItemData(szFNameSjis, "bunsekiNo")
            szItemData = szItemData.Replace(",", "")
            ' The number is padded with zeros, not spaces, so "42" becomes "000042".
            szItemData = szItemData.PadLeft(6, "0")
            SetStrCol(sheet, szItemData, "AU", 133 + iRowShift, 0, 6, 4)
            szItemData = GetItemData(szFNameSjis, "bunsekiName")
            ' 愛知県 and 奈良県 use fixed cells that ignore iRowShift. All other layouts merge two rows
            ' shifted by iRowShift before writing.
            Select Case szgTodo
                Case "愛知県"
                    sheet.cells(133, "CD").Value = szItemData
                Case "奈良県"
                    sheet.cells(132, "CD").Value = szItemData
                Case Else
                    sheet.range("CG" & (133 + iRowShift) & ":GB" & (134 + iRowShift)).Merge()
                    sheet.cells(133 + iRowShift, "CG").Value = szItemData
            End Select

            ' lRow is set to 153 here so that the notice-date branch below can reuse it together
            ' with iRowShift.
            lRow = 153
            szItemData = GetItemData(szFNameSjis, "tuchiNo")
            If szItemData.Length > 0 Then
                Select Case szgTodo
                    Case "愛知県"
                        sheet.cells(153, "AL").Value = szItemData
                    Case Else
                        ' The notice number is wrapped in 第 and 号 with full-width spaces. An empty
                        ' value writes nothing, so the template text stays.
                        sheet.cells(lRow + iRowShift, "B").Value = "第　" & szItemData & "　号"
                End Select
            End If
            szItemData = GetItemData(szFNameSjis, "tuchiDate")
            If IsDate(szItemData) = True Then
                Select Case szgTodo
                    Case "愛知県"
                        Dim dtime As Date = CDate(szItemData)
                        dtime = CDate(szItemData)
                        lRow = 153
                        sheet.Cells(lRow, "DY") = dtime.ToString("yy", myCulture)
                        sheet.Cells(lRow, "EJ") = dtime.ToString("MM", myCulture)
                        sheet.Cells(lRow, "EU") = dtime.ToString("dd", myCulture)
                    Case Else
                        ' For every layout except 愛知県 the notice date is written as one converted
                        ' string in column CQ.
                        sheet.cells(lRow + iRowShift, "CQ").Value = getWareki(szItemData, 1)
                End Select
            End If
            szItemData = GetItemData(szFNameSjis, "saisin")
            ' The literal <br> markers in the item become CRLF, and the merged five-row area shows
            ' them as separate lines.
            sheet.range("B" & (155 + iRowShift) & ":CP" & (159 + iRowShift)).Merge()
            sheet.cells(155 + iRowShift, "B").Value = szItemData.Replace("<br>", vbCrLf)
            sheet.range("B" & (155 + iRowShift)).HorizontalAlignment = xlCenter
            szItemData = GetItemData(szFNameSjis, "saisinRiyu")
            sheet.range("CQ" & (155 + iRowShift) & ":GE" & (159 + iRowShift)).Merge()
            sheet.cells(155 + iRowShift, "CQ").Value = szItemData.Replace("<br>", vbCrLf)
            sheet.range("CQ" & (155 + iRowShift)).HorizontalAlignment = xlCenter

            ' Contact details go to rows 176 and 178 for 広島県 and to rows 170 and 172 at shifted
            ' columns for 愛知県. Every other layout merges the target areas in rows 170 and 172
            ' before writing.
            Select Case szgTodo
                Case "広島県"
                    szItemData = GetItemData(szFNameSjis, "tantoBusho")
                    sheet.cells(176, "K").Value = szItemData
                    szItemData = GetItemData(szFNameSjis, "tantoName")
                    sheet.cells(176, "BU").Value = szItemData
                    szItemData = GetItemData(szFNameSjis, "tantoTel")
                    sheet.cells(176, "EK").Value = szItemData
                    szItemData = GetItemData(szFNameSjis, "tantoFax")
                    sheet.cells(178, "U").Value = (szItemData)
                Case "愛知県"
                    szItemData = GetItemData(szFNameSjis, "tantoBusho")
                    sheet.cells(170, "L").Value = szItemData
                    szItemData = GetItemData(szFNameSjis, "tantoName")
                    sheet.cells(170, "BV").Value = szItemData
                    szItemData = GetItemData(szFNameSjis, "tantoTel")
                    sheet.cells(170, "EL").Value = szItemData
                    szItemData = GetItemData(szFNameSjis, "tantoFax")
                    sheet.cells(172, "W").Value = (szItemData)
                Case Else
                    szItemData = GetItemData(szFNameSjis, "tantoBusho")
                    sheet.range("O170:BF170").Merge()
                    sheet.cells(170, "O").Value = (szItemData)
                    szItemData = GetItemData(szFNameSjis, "tantoName")
                    sheet.range("CC170:DQ170").Merge()
                    sheet.cells(170, "CC").Value = (szItemData)
                    szItemData = GetItemData(szFNameSjis, "tantoTel")
                    sheet.range("EN170:GC170").Merge()
                    sheet.cells(170, "EN").Value = (szItemData)
                    szItemData = GetItemData(szFNameSjis, "tantoFax")
                    sheet.range("Y172:BF172").Merge()
                    sheet.cells(172, "Y").Value = (szItemData)
            End Select

            ' This only drops the local reference. objSheet still refers to the same sheet below.
            sheet = Nothing
            ' Activating the sheet before making Excel visible means the user sees the filled
            ' sheet first.
            If bVisible Then
                objSheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' Every failure after the answers-file check ends here. Excel is quit and the workbook
            ' copy is left as it was on disk.
            QuitExcel(objExcel)
            Call MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub
    ''' <summary>
    ''' Deletes only the four shapes with these exact names and leaves every other shape on the
    ''' sheet.
    ''' </summary>
    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim szname As String
        For Each shape In sheet.Shapes
            szname = (shape.Name)
            If szname = "Line 7" Or szname = "Line 8" Or szname = "Line 9" Or szname = "Line 10" Then
                shape.Delete()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes the named connector lines from the 神奈川県 template before the fill draws its own
    ''' strike lines.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        Dim szname As String
        For Each shape In sheet.Shapes
            szname = (shape.Name)
            Select Case szname
                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 10", "直線コネクタ 20", "直線コネクタ 11", "直線コネクタ 21", "直線コネクタ 14", "直線コネクタ 17", "直線コネクタ 16"
                    shape.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Works like the routine above, with another set of connector names.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim szname As String
        For Each shape In sheet.Shapes
            szname = (shape.Name)
            Select Case szname
                Case "直線コネクタ 5", "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 9"
                    shape.Delete()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes the first character of each of 29 items, keys r{row}c0 through r{row}c28, into sheet
    ''' row exRow. Empty items leave their cells untouched.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, ByVal szFnameSjis As String, ByVal row As Integer, ByVal exRow As Integer)
        Dim col As Integer = 0
        Dim szItemData As String = ""
        Dim szItemName As String = ""
        Dim szCol As String = "AU"

        With sheet
            For col = 0 To 28
                ' Trim converts the integer to text without a leading space, so the keys come out
                ' like r0c5 or r1c28.
                szItemName = "r" & Trim(row) & "c" & Trim(col)
                szItemData = GetItemData(szFnameSjis, szItemName)
                ' Item column col goes col*4 columns past AU; for example, col 3 is offset 12.
                szCol = GetSzCol("AU", col * 4)
                If szItemData.Length > 0 Then
                    .cells(exRow, szCol).Value = (szItemData.Substring(0, 1))
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes six characters, one per cell, adding one extra column after the third. The offsets
    ''' from szCol are 0, 4, 8, 13, 17 and 21. It expects at least six characters, which its caller
    ''' guarantees with PadLeft(6).
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szRange As String = ""
        Dim iColAdd As Integer = 0
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iColAdd = 0
            For i = 0 To 5
                ' Index i is zero-based here, unlike the Mid-based loop in SetStrCol.
                If szStr.Length >= i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                szRange = GetSzCol(szCol, iColAdd)
                .cells(iRow, szRange).Value = (szChar)
                If i = 2 Then
                    iColAdd += 5
                Else
                    iColAdd += 4
                End If
            Next
        End With
    End Sub
    '  sirikujo 都道府県 10桁対応
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        ' Writes a 10-character right-aligned amount one character per cell. It expects at least
        ' 10 characters, and every caller in this module pads with PadLeft(10).
        Dim i As Integer = 0
        Dim szChar As String = ""
        Dim szRange As String = ""
        Dim iColAdd As Integer = 0
        If szStr.Length = 0 Then Exit Sub '空なのでもどる
        With sheet

            iColAdd = 0
            For i = 0 To 9
                If szStr.Length >= i Then
                    szChar = szStr.Substring(i, 1)
                Else
                    szChar = ""
                End If
                szRange = GetSzCol(szCol, iColAdd)
                .cells(iRow, szRange).Value = (szChar)
                ' After positions 0, 3 and 6 the step is five columns instead of four, which
                ' splits the digits into groups of 1, 3, 3 and 3. The offsets are 0, 5, 9, 13, 18,
                ' 22, 26, 31, 35 and 39.
                Select Case i
                    Case 0, 3, 6
                        iColAdd += 5
                    Case Else
                        iColAdd += 4
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Splits a date into an era name plus two-digit year, month and day groups in one row, with
    ''' the era at AU and the groups at BB, BM and BX. Dates that isYukoDate rejects write nothing.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        ' A value that parses as a date is first converted to its era string. Otherwise the text
        ' is used as given.
        If isYukoDate(szStr) Then
            If IsDate(szStr) Then
                szStr = getWarekiNoSpace(CDate(szStr))
            End If
            ' Fewer than two characters cannot hold an era name, so nothing is written.
            If szStr.Length < 2 Then Exit Sub

            Dim szRange As String = "AU" & Trim(iRow)
            ' The first two characters are taken as the era name, for example 令和, before the name
            ' is removed below.
            sheet.Range(szRange).Value = szStr.Substring(0, 2)
            szStr = Trim(szStr)
            ' Only these two era names are removed here, so a date in an earlier era keeps its
            ' name in front of the year.
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)
            ' InStr is one-based, so Substring(0, i - 1) takes the text before the marker and
            ' Substring(i) takes the rest. For example, 令和5年4月1日 gives 05, 04 and 01, and a
            ' missing marker leaves its group empty.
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
                szMonth = Trim(szMonth)
                szMonth = szMonth.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If
            i = InStr(szStr, "日")
            If i > 0 Then
                szDay = szStr.Substring(0, i - 1)
                szDay = Trim(szDay)
                szDay = szDay.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If
            ' Each group fills two cells four columns apart. An empty group writes blanks and
            ' clears the cells.
            SetStrCol(sheet, szYear, "BB", iRow, 0, 2, 4)
            SetStrCol(sheet, szMonth, "BM", iRow, 0, 2, 4)
            SetStrCol(sheet, szDay, "BX", iRow, 0, 2, 4)
        End If
    End Sub

    ''' <summary>
    ''' Works like the base-date routine, but the era goes to EL and the groups to ES, FD and FO.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szYear As String = ""
        Dim szMonth As String = ""
        Dim szDay As String = ""

        If isYukoDate(szStr) Then
            If IsDate(szStr) Then
                szStr = getWarekiNoSpace(CDate(szStr))
            End If
            If szStr.Length < 2 Then Exit Sub

            Dim szRange As String = "EL" & Trim(iRow)
            sheet.Range(szRange).Value = szStr.Substring(0, 2)
            szStr = Trim(szStr)
            ' Four era names are removed here, so older permit dates split correctly too.
            szStr = szStr.Replace("明治", "")
            szStr = szStr.Replace("昭和", "")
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
                szMonth = Trim(szMonth)
                szMonth = szMonth.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If
            i = InStr(szStr, "日")
            If i > 0 Then
                szDay = szStr.Substring(0, i - 1)
                szDay = Trim(szDay)
                szDay = szDay.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If
            SetStrCol(sheet, szYear, "ES", iRow, 0, 2, 4)
            SetStrCol(sheet, szMonth, "FD", iRow, 0, 2, 4)
            SetStrCol(sheet, szDay, "FO", iRow, 0, 2, 4)
        End If
    End Sub

    ''' <summary>
    ''' Spreads szStr one character per cell from szCol, stepping iColStep columns. Characters 1 to
    ''' iColNum go to row iRow1, and when iRow2 is not 0, characters iColNum+1 to 2*iColNum go to
    ''' iRow2. Positions past the end of the string are written as empty, clearing those cells.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long, Optional ByVal bMsg As Boolean = False)
        Dim ix As Long = 0
        Dim szMoji As String = ""
        Dim szRange As String = ""
        With sheet
            For ix = 1 To iColNum
                If Len(szStr) >= ix Then
                    szMoji = Mid(szStr, ix, 1)
                Else
                    szMoji = ""
                End If
                ' Character ix lands (ix - 1) * iColStep columns past szCol; for example, with a
                ' step of 4 the third character is at offset 8.
                szRange = GetSzCol(szCol, (ix - 1) * iColStep) & Trim(iRow1)
                ' When bMsg is set, every cell address is shown in a message box before it is
                ' written.
                If bMsg Then Call MsgBox("SetStrCol() szRange=" & szRange)
                .Range(szRange).Value = (szMoji)
            Next
            ' The second row reuses the same columns as the first row, starting iColNum characters
            ' further into the string.
            If iRow2 <> 0 Then
                For ix = 1 To iColNum
                    If Len(szStr) >= (ix + iColNum) Then
                        szMoji = Mid(szStr, ix + iColNum, 1)
                    Else
                        szMoji = ""
                    End If
                    szRange = GetSzCol(szCol, (ix - 1) * iColStep) & Trim(iRow2)
                    If bMsg Then Call MsgBox("SetStrCol() szRange=" & szRange)
                    .Range(szRange).Value = (szMoji)
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Draws two horizontal lines across the cells from szRange1 to szRange2, centred on the height
    ''' of the first cell. Two points either side of the middle give a double strike through an
    ''' option.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim h2 As Integer = 0 'Height
        Dim iStartX As Integer = 0
        Dim iEndX As Integer = 0
        Dim oy1 As Integer = 0
        Dim oy2 As Integer = 0

        With sheet
            x1 = .Range(szRange1).Left
            y1 = .Range(szRange1).Top
            ' Despite its name, x2 holds the width from the left edge of the first cell to the
            ' right edge of the second cell.
            x2 = .Range(szRange2).Left + .Range(szRange2).Width - x1
            h2 = .Range(szRange1).Height
        End With

        iStartX = x1
        iEndX = x1 + x2
        ' For example, a cell with top 100 and height 12 has its middle at 106, so the lines are
        ' drawn at 104 and 108. The Double results are rounded when they are stored in Integer.
        oy1 = y1 + h2 / 2 - 2
        oy2 = y1 + h2 / 2 + 2

        drawLineExe(sheet, iStartX, oy1, iEndX, oy1)
        drawLineExe(sheet, iStartX, oy2, iEndX, oy2)

    End Sub

    ''' <summary>
    ''' Adds one black line shape, but only when bgPrintImage is True. Otherwise the request is
    ''' ignored and nothing is drawn.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim shp As Object
        If bgPrintImage = True Then
            shp = sheet.Shapes.AddLine(x1, y1, x2, y2)
            With shp
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str gives a leading space for non-negative numbers and Trim removes it, so the
                ' names come out as KCSHAPE1, KCSHAPE2 and so on. The shared counter keeps names
                ' from repeating within a run.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum += 1
        End If
    End Sub

End Module
