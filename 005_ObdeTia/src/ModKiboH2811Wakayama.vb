''' <summary>
''' Copies a template workbook to the output path, opens the copy in Excel through late-bound
''' automation, and fills one application-form sheet. The data comes from a key/value text file in
''' the temp folder, read one key at a time with ModExcel.getItemData. Most values are written one
''' character per cell, across box columns a fixed step apart. Options that were not chosen are
''' struck through by drawing pairs of horizontal line shapes. Which sheet is used, which cells are
''' written and how rows shift all depend on the prefecture held in szgTodo and on the simplified
''' mode flag bgKani. The template must be copied and opened before the fill routine runs, because
''' that routine only works on an already open workbook object.
''' </summary>
Module ModKiboH2811Wakayama
    Public Sub FenvovexKeieiKiboH2811WakayamaExOutMain()
        ' Without the template, the routine stops before it deletes or creates anything.
        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' An existing output file is deleted only after the user confirms. The two-argument
        ' File.Copy below throws if the destination already exists.
        If System.IO.File.Exists(szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then Exit Sub
            Try
                System.IO.File.Delete(szgDstFullPath)
            Catch ex As Exception
                MsgBox("ファイルを削除できませんでした。", MsgBoxStyle.Information, "エクセル出力")
                Exit Sub
            End Try
        End If
        ' This copy sits outside the Try, so a copy failure goes to the caller instead of the
        ' message box below.
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
        Dim obj As Object = Nothing
        Try
            ' CreateObject fails when Excel automation is not registered, which sends control to
            ' the Catch.
            obj = CreateObject("Excel.Application")
            obj.workbooks.open(szgDstFullPath)
            ' Passing True makes the fill routine activate the sheet and show Excel itself. The
            ' assignment below then sets visibility again.
            FenvovexKeieiKiboH2811WakayamaExOut(obj, True)
            obj.visible = True
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            ' On failure, the Excel instance is quit so that no hidden process stays open. Errors
            ' from Quit itself are ignored.
            If obj IsNot Nothing Then
                Try
                    obj.quit()
                Catch
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Expects objExcel to already hold the open workbook that contains the target sheet. Errors
    ''' inside are reported by a message box and not raised, so cells written before a failure stay
    ''' written.
    ''' </summary>
    Public Sub FenvovexKeieiKiboH2811WakayamaExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim szFldrSjis As String = ModFolder.GetTmpFolder
        Dim szFnameSjis As String
        ModFolder.AppendBackslash(szFldrSjis)
        szFnameSjis = szFldrSjis & "tempSjis.txt"
        ' If the data file is missing, nothing is written and the workbook stays exactly as
        ' copied.
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" + szFnameSjis + "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        Dim sheet As Object = Nothing
        Dim szItemData As String = ""
        Dim iColNum As Integer = 0
        Dim iStep As Integer = 0
        Dim szStrItem As String = ""
        Dim iStart As Integer = 0
        ' This is the default sheet name, and some prefectures override it below. If the workbook
        ' has no sheet by the chosen name, sheets() throws and the Catch reports a general error.
        Dim szSheetName As String = "様式第二十五号の十一"
        Select Case szgTodo
            Case "福島県", "兵庫県"
                szSheetName = "経審申請書"
            Case "和歌山県"
                szSheetName = "申請書"
        End Select
        Try
            sheet = objExcel.sheets(szSheetName)
            ' Runs before any strike line is added in this routine.
            ModExcel.DeleteAddShape(sheet)
            With sheet
                Dim cultureJP As New System.Globalization.CultureInfo("ja-JP", True)
                cultureJP.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                Dim iTukihi As String = Now()
                Dim iR As Integer
                Select Case szgTodo
                    Case "神奈川県"
                        ' For this prefecture only, specific named connector shapes are removed
                        ' from the template before any lines are drawn.
                        Delete打消線神奈川(sheet)
                End Select
                szItemData = ModExcel.getItemData(szFnameSjis, "date")
                ' The date goes into B9 converted to Japanese era form by getWareki with mode 1.
                .Cells(9, "B") = getWareki(szItemData, 1)
                szItemData = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
                Dim szFirst1 As String
                ' The length check stops Substring from throwing on an empty value. The first
                ' digit picks which option rows get a double strike. For example, "2" strikes rows
                ' 6 and 7 in BQ:DT and rows 12 and 13 in A:CQ. Any other digit draws nothing.
                If szItemData.Length > 0 Then
                    szFirst1 = szItemData.Substring(0, 1)
                    Select Case szFirst1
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
                szItemData = ModExcel.getItemData(szFnameSjis, "sinKubun")
                Select Case szgTodo
                    Case Else
                        ' The outer Case Else applies to every prefecture. The chosen authority's
                        ' row stays unstruck and the other two are struck; for example, "知事"
                        ' strikes rows 20 and 21 and leaves row 22.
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
                szItemData = ModExcel.getItemData(szFnameSjis, "sinSei")
                Select Case szgTodo
                    Case Else
                        .Cells(20, "B") = szItemData + "地方整備局長"
                End Select

                szItemData = ModExcel.getItemData(szFnameSjis, "sinTiji")
                Select Case szgTodo
                    Case "静岡県"
                    Case Else
                        .Cells(22, "B") = szItemData + "　知事"
                End Select
                Select Case szgTodo
                    Case "滋賀県"
                    Case Else
                        szItemData = ModExcel.getItemData(szFnameSjis, "dairiAdr")
                        .Cells(17, "DG") = szItemData
                        szItemData = ModExcel.getItemData(szFnameSjis, "dairiName")
                        .Cells(18, "DG") = szItemData
                End Select
                szItemData = ModExcel.getItemData(szFnameSjis, "sinAdr")
                .Cells(17, "DG") = szItemData
                szItemData = ModExcel.getItemData(szFnameSjis, "sinCorp")
                .Cells(19, "DG") = szItemData
                szItemData = ModExcel.getItemData(szFnameSjis, "sinDaiName")
                .Cells(21, "DG") = szItemData
                ' Pads the code to two digits, so "5" becomes "05". The two digits go into BI32
                ' and into the cell four columns to its right.
                szItemData = ModExcel.getItemData(szFnameSjis, "KNOcode0")
                szItemData = szItemData.PadLeft(2, "0")
                SetStrCol(sheet, szItemData, "BI", 32, 0, 2, 4)
                szItemData = ModExcel.getItemData(szFnameSjis, "KNOkubun0")
                ' Only the first two characters decide the case. "国土" strikes row 33 and "知事"
                ' strikes row 32 in BR:CG, so the unchosen line is the one struck.
                Select Case getStrLeft(szItemData, 2)
                    Case "国土"
                        Add二重線(sheet, "BR33", "CG33")
                    Case "知事"
                        Add二重線(sheet, "BR32", "CG32")
                End Select
                szItemData = ModExcel.getItemData(szFnameSjis, "KNOtiji0")
                .Cells(33, "BR") = szItemData + "知事"
                szItemData = ModExcel.getItemData(szFnameSjis, "KNOtoku0")
                ' "般" strikes the row 33 option and "特" strikes the row 32 option in CQ:CS. Any
                ' other value draws nothing.
                Select Case szItemData
                    Case "般"
                        Add二重線(sheet, "CQ33", "CS33")
                    Case "特"
                        Add二重線(sheet, "CQ32", "CS32")
                End Select
                szItemData = ModExcel.getItemData(szFnameSjis, "KNOsen0")
                ' Padding guarantees the second Substring has a character: "3" gives "0" and "3",
                ' and an empty value gives "00". Only the first two characters reach the two text
                ' boxes.
                szItemData = szItemData.PadLeft(2, "0")
                .Shapes("Rectangle 1").TextFrame.Characters.Text = szItemData.Substring(0, 1)        '建設大臣
                .Shapes("Rectangle 2").TextFrame.Characters.Text = szItemData.Substring(1, 1)        '建設大臣
                szItemData = ModExcel.getItemData(szFnameSjis, "KNOno0")
                ' Space padding right-aligns the number in six boxes. For example, "1234" becomes
                ' "  1234", so the first two boxes are blank. Those cells are then set to font
                ' size 12.
                szItemData = szItemData.PadLeft(6, " ")
                SetStrColFontSize(sheet, szItemData, "DI", 32, 0, 6, 4)
                szItemData = ModExcel.getItemData(szFnameSjis, "KNOdate0")
                SetStrColDate(sheet, szItemData, "ES", 32)
                ' The second license block on rows 36 and 37 is filled only when not in simplified
                ' mode.
                If bgKani = False Then
                    szItemData = ModExcel.getItemData(szFnameSjis, "KNOcode1")
                    ' Unlike row 32, an empty code here leaves the boxes untouched instead of
                    ' writing "00".
                    If szItemData.Length > 0 Then
                        szItemData = szItemData.PadLeft(2, "0")
                        SetStrCol(sheet, szItemData, "BI", 36, 0, 2, 4)
                    End If
                    szItemData = ModExcel.getItemData(szFnameSjis, "KNOkubun1")
                    Select Case getStrLeft(szItemData, 2)
                        Case "国土"
                            Add二重線(sheet, "BR37", "CG37")
                        Case "知事"
                            Add二重線(sheet, "BR36", "CG36")
                    End Select
                    szItemData = ModExcel.getItemData(szFnameSjis, "KNOtiji1")
                    .Cells(37, "BR") = szItemData + "知事"
                    szItemData = ModExcel.getItemData(szFnameSjis, "KNOtoku1")
                    Select Case szItemData
                        Case "般"
                            Add二重線(sheet, "CQ37", "CS37")
                        Case "特"
                            Add二重線(sheet, "CQ36", "CS36")
                    End Select
                    szItemData = ModExcel.getItemData(szFnameSjis, "KNOsen1")
                    If szItemData.Length > 0 Then
                        szItemData = szItemData.PadLeft(2, "0")
                        Select Case szgTodo
                            Case Else
                                .Shapes("Rectangle 3").TextFrame.Characters.Text = szItemData.Substring(0, 1)        '建設大臣
                                .Shapes("Rectangle 4").TextFrame.Characters.Text = szItemData.Substring(1, 1)        '建設大臣
                        End Select
                    End If
                    szItemData = ModExcel.getItemData(szFnameSjis, "KNOno1")
                    szItemData = szItemData.PadLeft(6, " ")
                    SetStrColFontSize(sheet, szItemData, "DI", 36, 0, 6, 4)
                    szItemData = ModExcel.getItemData(szFnameSjis, "KNOdate1")
                    SetStrColDate(sheet, szItemData, "ES", 36)
                End If
                szItemData = ModExcel.getItemData(szFnameSjis, "sinDate")
                ' The review base date is split into era year, month and day boxes on row 39.
                SetStrColDate審査基準日(sheet, szItemData, 39)
                ' Only the first character is written; an empty value leaves the cell blank.
                szItemData = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
                .Cells(42, "AU") = Left(szItemData, 1)
                szItemData = ModExcel.getItemData(szFnameSjis, "shoriKubun1")
                SetStrCol(sheet, szItemData, "AU", 45, 0, 2, 4)
                szItemData = ModExcel.getItemData(szFnameSjis, "shoriKubun2")
                SetStrCol(sheet, szItemData, "BE", 45, 0, 2, 4)

                szItemData = ModExcel.getItemData(szFnameSjis, "hojin")
                .Cells(49, "AU") = Left(szItemData, 1)
                szItemData = ModExcel.getItemData(szFnameSjis, "sihonkin")
                ' Commas are removed and the value is padded to ten characters so the digits
                ' right-align in the grouped boxes. For example, "1,500" becomes six spaces
                ' followed by "1500".
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrColKingaku(sheet, szItemData, "BP", 49)
                szItemData = ModExcel.getItemData(szFnameSjis, "hojinNo")
                SetStrCol(sheet, szItemData, "DT", 49, 0, 13, 4)
                Dim istart2 As Integer = 0
                ' iStart and istart2 are the first and second rows of a box field. SetStrCol puts
                ' the first 20 characters on row 52 and characters 21 to 40 on row 55.
                iStart = 52 : istart2 = 55
                szItemData = ModExcel.getItemData(szFnameSjis, "corpKana")
                If bgKani = True Then
                    ' In simplified mode the kana trade name is stored with its corporate-type
                    ' part removed, and the full name below is replaced by its short form.
                    szItemData = 商号フリガナを法人種別を取って取得(szItemData)
                End If
                SetStrCol(sheet, szItemData, "AU", iStart, istart2, 20, 7)
                iStart = 58 : istart2 = 61
                szItemData = ModExcel.getItemData(szFnameSjis, "corpName")
                If bgKani = True Then
                    szItemData = 商号を略称で取得(szItemData)
                End If
                SetStrCol(sheet, szItemData, "AU", iStart, istart2, 20, 7)
                iStart = 64 : istart2 = 0
                szItemData = ModExcel.getItemData(szFnameSjis, "daiKana")
                SetStrCol(sheet, szItemData, "AU", iStart, istart2, 20, 7)
                iStart = 67 : istart2 = 0
                szItemData = ModExcel.getItemData(szFnameSjis, "daiName")
                ' The representative's name uses 10 boxes per row, where the kana above uses 20.
                SetStrCol(sheet, szItemData, "AU", iStart, istart2, 10, 7)
                iStart = 70 : istart2 = 0
                szItemData = ModExcel.getItemData(szFnameSjis, "sikucode")
                SetStrCol(sheet, szItemData, "AU", iStart, istart2, 5, 4)
                iStart = 73 : istart2 = 76
                szItemData = ModExcel.getItemData(szFnameSjis, "adr")
                SetStrCol(sheet, szItemData, "AU", iStart, istart2, 20, 7)
                iStart = 79 : istart2 = 0
                szItemData = ModExcel.getItemData(szFnameSjis, "yubin")
                SetStrCol(sheet, szItemData, "AU", iStart, istart2, 3, 4)
                ' The first three characters go to AU, and the rest from index 4 go to BI, so
                ' "123-4567" gives 123 and 4567. A value with nothing after index 3 leaves the BI boxes blank.
                If szItemData.Length >= 4 Then szItemData = szItemData.Substring(4) Else szItemData = ""
                SetStrCol(sheet, szItemData, "BI", iStart, istart2, 4, 4)
                ' The phone number shares row 79 with the postal code, starting at DF with 13
                ' boxes.
                iStart = 79 : istart2 = 0
                szItemData = ModExcel.getItemData(szFnameSjis, "tel")
                SetStrCol(sheet, szItemData, "DF", iStart, istart2, 13, 4)


                '建設業テキストファイル出力
                建設業ExOut(sheet, szFnameSjis, 0, 84)
                建設業ExOut(sheet, szFnameSjis, 1, 87)
                ' iShift moves the whole lower block down. For 広島県 it is 11, so the equity amount
                ' goes to row 110 instead of 99. The prefectures in the empty first case keep a
                ' shift of 0.
                Dim iShift As Integer = 0
                Select Case szgTodo
                    Case "静岡県", "奈良県", "山形県", "大阪府", "和歌山県", "千葉県", "滋賀県", "愛知県"
                    Case "広島県"
                        .cells(102, "DG").Value = szgCorp
                        iShift = 11
                    Case "三重県"
                        .cells(92, "DH").Value = szgCorp
                End Select
                ' The same fields are read under different keys in simplified mode. The same
                ' substitution repeats for the current and previous equity and for profit below.
                If bgKani = True Then
                    szStrItem = "P3_自己資本額"
                Else
                    szStrItem = "jikosihon"
                End If
                szItemData = ModExcel.getItemData(szFnameSjis, szStrItem)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrColKingaku(sheet, szItemData, "AU", 99 + iShift)
                szItemData = ModExcel.getItemData(szFnameSjis, "jikosihonHeikin")
                ' Only the first character of the averaging flag is written, and an empty value
                ' leaves CW untouched.
                If szItemData.Length > 0 Then
                    .cells(99 + iShift, "CW").Value = szItemData.Substring(0, 1)
                End If

                If bgKani = True Then
                    szStrItem = "P1_自己資本当期"
                Else
                    szStrItem = "jikosihonKijyun"
                End If
                szItemData = ModExcel.getItemData(szFnameSjis, szStrItem)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                ' Plain boxes three columns apart, unlike the grouped spacing of SetStrColKingaku.
                SetStrCol(sheet, szItemData, "ES", 99 + iShift, 0, 10, 3)
                If bgKani = True Then
                    szStrItem = "P1_自己資本前期"
                Else
                    szStrItem = "jikosihonPre"
                End If
                szItemData = ModExcel.getItemData(szFnameSjis, szStrItem)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrCol(sheet, szItemData, "ES", 103 + iShift, 0, 10, 3)
                If bgKani = True Then
                    szStrItem = "P3_利益額"
                Else
                    szStrItem = "rieki"
                End If
                szItemData = ModExcel.getItemData(szFnameSjis, szStrItem)
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrColKingaku(sheet, szItemData, "AU", 109 + iShift)
                szItemData = ModExcel.getItemData(szFnameSjis, "eigyoRiekiToki")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrCol(sheet, szItemData, "CR", 116 + iShift, 0, 10, 3)
                szItemData = ModExcel.getItemData(szFnameSjis, "eigyoRiekiPre")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrCol(sheet, szItemData, "ES", 116 + iShift, 0, 10, 3)
                szItemData = ModExcel.getItemData(szFnameSjis, "genkaToki")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrCol(sheet, szItemData, "CR", 120 + iShift, 0, 10, 3)
                szItemData = ModExcel.getItemData(szFnameSjis, "genkaPre")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(10, " ")
                SetStrCol(sheet, szItemData, "ES", 120 + iShift, 0, 10, 3)
                szItemData = ModExcel.getItemData(szFnameSjis, "shokuin")
                szItemData = szItemData.Replace(",", "")
                szItemData = szItemData.PadLeft(6, " ")
                ' The staff count is padded to six so it right-aligns in the six count boxes.
                SetStrColNinzu(sheet, szItemData, "AU", 127 + iShift)
                szItemData = ModExcel.getItemData(szFnameSjis, "bunsekiNo")
                szItemData = szItemData.Replace(",", "")
                ' The analysis number is zero-padded to six digits, so "42" becomes "000042".
                szItemData = szItemData.PadLeft(6, "0")
                SetStrCol(sheet, szItemData, "AU", 133 + iShift, 0, 6, 4)
                szItemData = ModExcel.getItemData(szFnameSjis, "bunsekiName")
                ' Two prefectures write the name into a single template cell with no shift
                ' applied. The others first merge CG:GB across two rows at the shifted position
                ' and then write into the merged cell.
                Select Case szgTodo
                    Case "奈良県"
                        .cells(132, "CD").Value = szItemData
                    Case "和歌山県"
                        .cells(133, "CD").Value = szItemData
                    Case Else
                        Call .range("CG" & 133 + iShift & ":" & "GB" & 134 + iShift).Merge
                        .cells(133 + iShift, "CG").Value = szItemData
                End Select
                szItemData = ModExcel.getItemData(szFnameSjis, "tuchiNo")
                Select Case szgTodo
                    Case Else
                        ' The notice row is 153 for every prefecture, plus the shift.
                        iR = 153
                End Select

                If szItemData.Length > 0 Then
                    .cells(iR + iShift, "B").Value = "第　" & szItemData & "　号"
                End If
                szItemData = ModExcel.getItemData(szFnameSjis, "tuchiDate")
                ' The date is written only when isDateEx accepts it, in the same era format as B9.
                If isDateEx(szItemData) = True Then
                    .cells(iR + iShift, "CQ").Value = getWareki(szItemData, 1)
                End If
                szItemData = ModExcel.getItemData(szFnameSjis, "saisin")
                ' Merges five rows and turns each "<br>" into CRLF so the multi-line text shows
                ' inside one merged cell.
                Call .range("B" & 155 + iShift & ":" & "CP" & 159 + iShift).Merge
                .cells(155 + iShift, "B").Value = szItemData.Replace("<br>", vbCrLf)
                .range("B" & 155 + iShift).HorizontalAlignment = xlCenter
                szItemData = ModExcel.getItemData(szFnameSjis, "saisinRiyu")
                Call .range("CQ" & 155 + iShift & ":" & "GE" & 159 + iShift).Merge
                .cells(155 + iShift, "CQ").Value = szItemData.Replace("<br>", vbCrLf)
                .range("CQ" & 155 + iShift).HorizontalAlignment = xlCenter
                ' Wakayama's template has fixed contact cells on rows 169 and 171 and is written
                ' without merging. Other templates get merged ranges on rows 170 and 172.
                Select Case szgTodo
                    Case "和歌山県"
                        szItemData = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                        .cells(169, "Q").Value = szItemData
                        szItemData = ModExcel.getItemData(szFnameSjis, "tantoName")
                        .cells(169, "CC").Value = szItemData
                        szItemData = ModExcel.getItemData(szFnameSjis, "tantoTel")
                        .cells(169, "EP").Value = szItemData
                        szItemData = ModExcel.getItemData(szFnameSjis, "tantoFax")
                        .cells(171, "Z").Value = szItemData
                    Case Else
                        szItemData = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                        Call .range("O170:BF170").Merge
                        .cells(170, "O").Value = szItemData
                        szItemData = ModExcel.getItemData(szFnameSjis, "tantoName")
                        Call .range("CC170:DQ170").Merge
                        .cells(170, "CC").Value = szItemData
                        szItemData = ModExcel.getItemData(szFnameSjis, "tantoTel")
                        Call .range("EN170:GC170").Merge
                        .cells(170, "EN").Value = szItemData
                        szItemData = ModExcel.getItemData(szFnameSjis, "tantoFax")
                        Call .range("Y172:BF172").Merge
                        .cells(172, "Y").Value = szItemData
                End Select
            End With
            ' The sheet is activated before Excel is shown, so the user lands on the filled form.
            If bVisible = True Then
                Call sheet.activate
                objExcel.visible = True
            End If
        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the listed line shapes, matched by exact name. A name that is not present is simply
    ''' not matched.
    ''' </summary>
    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim S As String
        For Each sh As Object In sheet.Shapes
            S = sh.Name
            Select Case S
                Case "Line 7", "Line 8", "Line 9", "Line 10"
                    sh.Delete()
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Removes this prefecture's fixed set of connector shapes by exact name, leaving all other
    ''' shapes in place.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        Dim S As String
        For Each sh As Object In sheet.Shapes
            S = sh.Name
            Select Case S
                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 10", "直線コネクタ 20", "直線コネクタ 11", "直線コネクタ 21", "直線コネクタ 14", "直線コネクタ 17", "直線コネクタ 16"
                    sh.Delete()
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Same pattern as the other shape removers, with a different list of connector names.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim S As String
        For Each sh As Object In sheet.Shapes
            S = sh.Name
            Select Case S
                Case "直線コネクタ 5", "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 9"
                    sh.Delete()
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Reads keys "r{row}c{col}" for col 0 to 28, which is 29 cells, and writes each first
    ''' character to row exRow. Cells start at AU and are four columns apart, so key "r1c2" lands
    ''' eight columns right of AU. An empty value leaves its cell untouched.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, ByVal szFnameSjis As String, ByVal row As Integer, ByVal exRow As Integer)
        Dim col As Integer
        Dim szItema As String = ""
        Dim sz As String = ""
        Dim szExcelCol As String = ""
        Dim c As String = "AU"

        col = 0
        With sheet
            For col = 0 To 28
                ' Trim turns the integers into text for the key name.
                sz = "r" & Trim(row) & "c" & Trim(col)
                szItema = ModExcel.getItemData(szFnameSjis, sz)
                szExcelCol = ModExcel.GetSzCol(c, col * 4)
                If szItema.Length > 0 Then
                    .cells(exRow, szExcelCol).Value = szItema.Substring(0, 1)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes six characters with an extra column of gap after the third box. Offsets from szCol
    ''' are 0, 4, 8, 13, 17 and 21. The caller pads the value to six characters. An empty string
    ''' writes nothing.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim k As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim iRc As Integer = 0
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iRc = 0
            For k = 0 To 5
                If szStr.Length >= k Then
                    s1 = szStr.Substring(k, 1)
                Else
                    s1 = ""
                End If
                s2 = ModExcel.GetSzCol(szCol, iRc)
                .cells(iRow, s2).Value = s1
                If k = 2 Then
                    iRc += 5
                Else
                    iRc += 4
                End If

            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes ten characters into boxes with wider gaps after positions 0, 3 and 6, matching a
    ''' 1-3-3-3 digit grouping. Offsets from szCol are 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39.
    ''' Callers pad the value to ten characters first.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim k As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim iRc As Integer = 0
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iRc = 0
            For k = 0 To 9
                If szStr.Length >= k Then
                    s1 = szStr.Substring(k, 1)
                Else
                    s1 = ""
                End If
                s2 = ModExcel.GetSzCol(szCol, iRc)
                .cells(iRow, s2).Value = s1
                Select Case k
                    Case 0, 3, 6
                        iRc += 5
                    Case Else
                        iRc += 4
                End Select

            Next
        End With
    End Sub
    ''' <summary>
    ''' Does nothing unless isYukoDate accepts the input. A value IsDate can parse is first turned
    ''' into era text by getWarekiNoSpace. The era names are then removed and the text is split on
    ''' 年, 月 and 日, with each part zero-padded to two. For example, a year part of 5 becomes "05".
    ''' The parts go into BB, BM and BX on the given row.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, ByVal szStr As String, ByVal iRow As Long)
        Dim k As Integer = 0
        Dim s0 As String = ""
        Dim s1 As String = ""
        Dim s2 As String = ""
        If isYukoDate(szStr) = False Then Exit Sub
        If IsDate(szStr) = True Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        ' InStr is 1-based, so Substring(0, k - 1) takes the text before the marker and
        ' Substring(k) the text after it. A missing marker leaves that part empty, which blanks
        ' its two boxes.
        k = InStr(szStr, "年")
        If k > 0 Then
            s0 = szStr.Substring(0, k - 1)
            s0 = Trim(s0)
            s0 = s0.PadLeft(2, "0")
            szStr = szStr.Substring(k)
        End If
        k = InStr(szStr, "月")
        If k > 0 Then
            s1 = szStr.Substring(0, k - 1)
            s1 = s1.PadLeft(2, "0")
            szStr = szStr.Substring(k)
        End If
        k = InStr(szStr, "日")
        If k > 0 Then
            s2 = szStr.Substring(0, k - 1)
            s2 = s2.PadLeft(2, "0")
            szStr = szStr.Substring(k)
        End If
        SetStrCol(sheet, s0, "BB", iRow, 0, 2, 4)
        SetStrCol(sheet, s1, "BM", iRow, 0, 2, 4)
        SetStrCol(sheet, s2, "BX", iRow, 0, 2, 4)
    End Sub
    ''' <summary>
    ''' Same parsing as the base-date routine. It writes year, month and day to ES, FD and FO on the
    ''' given row.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim k As Integer = 0
        Dim s0 As String = ""
        Dim s1 As String = ""
        Dim s2 As String = ""
        If isYukoDate(szStr) = False Then Exit Sub
        If IsDate(szStr) = True Then
            szStr = getWarekiNoSpace(CDate(szStr))
        End If
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        k = InStr(szStr, "年")
        If k > 0 Then
            s0 = szStr.Substring(0, k - 1)
            s0 = Trim(s0)
            s0 = s0.PadLeft(2, "0")
            szStr = szStr.Substring(k)
        End If
        k = InStr(szStr, "月")
        If k > 0 Then
            s1 = szStr.Substring(0, k - 1)
            s1 = s1.PadLeft(2, "0")
            szStr = szStr.Substring(k)
        End If
        k = InStr(szStr, "日")
        If k > 0 Then
            s2 = szStr.Substring(0, k - 1)
            s2 = s2.PadLeft(2, "0")
            szStr = szStr.Substring(k)
        End If
        SetStrCol(sheet, s0, "ES", iRow, 0, 2, 4)
        SetStrCol(sheet, s1, "FD", iRow, 0, 2, 4)
        SetStrCol(sheet, s2, "FO", iRow, 0, 2, 4)
    End Sub
    ''' <summary>
    ''' Writes the characters through SetStrCol and then sets font size 12 on exactly the same
    ''' cells, including the second row when iRow2 is not 0.
    ''' </summary>
    Private Sub SetStrColFontSize(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim m As Long
        Dim sz As String
        SetStrCol(sheet, szStr, szCol, iRow1, iRow2, iColNum, iColStep)
        With sheet
            For m = 1 To iColNum
                sz = ModExcel.GetSzCol(szCol, (m - 1) * iColStep) & Trim(iRow1)
                .Range(sz).font.size = 12
            Next
            If iRow2 <> 0 Then
                For m = 1 To iColNum
                    sz = ModExcel.GetSzCol(szCol, (m - 1) * iColStep) & Trim(iRow2)
                    .Range(sz).font.size = 12
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Writes one character per cell, with each cell (m - 1) * iColStep columns right of szCol. Mid
    ''' is 1-based. When iRow2 is not 0, characters iColNum+1 to 2*iColNum go on that row. Short
    ''' input blanks the remaining boxes, and characters past 2*iColNum are dropped. For example,
    ''' "ABCDE" with iColNum 2 gives "A" and "B" on row 1, "C" and "D" on row 2, and "E" is not
    ''' written.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow1 As Long, ByVal iRow2 As Long, ByVal iColNum As Long, ByVal iColStep As Long)
        Dim m As Long
        Dim s1 As String
        Dim s As String
        With sheet
            For m = 1 To iColNum
                If Len(szStr) >= m Then
                    s1 = Mid(szStr, m, 1)
                Else
                    s1 = ""
                End If
                s = ModExcel.GetSzCol(szCol, (m - 1) * iColStep) & Trim(iRow1)
                .Range(s).Value = s1
            Next
            If iRow2 <> 0 Then
                For m = 1 To iColNum
                    If Len(szStr) >= m + iColNum Then
                        s1 = Mid(szStr, m + iColNum, 1)
                    Else
                        s1 = ""
                    End If
                    s = ModExcel.GetSzCol(szCol, (m - 1) * iColStep) & Trim(iRow2)
                    .Range(s).Value = s1
                Next
            End If
        End With
    End Sub

    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String)
        Dim w As Integer = 0
        Dim h As Integer = 0
        Dim iWidth As Integer = 0
        Dim iHeight As Integer = 0
        Dim x1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y1 As Integer = 0
        Dim y2 As Integer = 0
        With sheet
            w = .Range(szRange1).Left
            h = .Range(szRange1).Top
            iWidth = .Range(szRange2).Left + .Range(szRange2).Width - w
            iHeight = .Range(szRange1).Height
        End With
        x1 = w
        x2 = w + iWidth
        y1 = h + (iHeight / 2) - 2
        y2 = h + (iHeight / 2) + 2
        Call drawLineExe(sheet, x1, y1, x2, y1)
        Call drawLineExe(sheet, x1, y2, x2, y2)
    End Sub
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' When bgPrintImage is False nothing is drawn, so every strike line in this module depends
        ' on that flag.
        If bgPrintImage = False Then Exit Sub

        Dim shLine As Object = sheet.Shapes.AddLine(x1, y1, x2, y2)
        shLine.Line.ForeColor.RGB = RGB(0, 0, 0)

        ' Names the shape "KCSHAPE" plus the next value of the global counter. Str puts a leading
        ' space before positive numbers, and Trim removes it.
        shLine.Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
        shLine.Line.Visible = True
        shLine = Nothing

        ' The counter is advanced only after a line is actually added, so each drawn shape gets a
        ' new number.
        igKousinShpNum = igKousinShpNum + 1

    End Sub

End Module
