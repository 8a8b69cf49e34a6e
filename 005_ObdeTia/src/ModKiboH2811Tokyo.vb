''' <summary>
''' Copies a template workbook to a destination path, opens it in a late-bound Excel instance and
''' fills one application form sheet from keyed items read from a temporary text file named
''' tempSjis.txt. FenvovexKeieiKiboH2811TokyoExOutMain prepares the file and the Excel instance,
''' then calls FenvovexKeieiKiboH2811TokyoExOut, which expects the destination workbook to be
''' already open. The global szgTodo picks the sheet name and the cell positions that differ between
''' forms. Most values are written one character per box through SetStrCol and its variants. Options
''' that do not apply are struck through with pairs of drawn lines, named from the shared counter
''' igKousinShpNum.
''' </summary>
Module ModKiboH2811Tokyo
    Sub FenvovexKeieiKiboH2811TokyoExOutMain()
        '１件データを該当エクセルファイルの様式のシートに出力

        '元となるエクセルファイルの存在を確認
        If Not (System.IO.File.Exists(szgSrcFullPath)) Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The destination is replaced only after the user confirms with OK. Cancel leaves any
        ' existing file untouched and opens nothing. Any exception from the delete or the copy
        ' ends the run with a message, before Excel is started.
        Try
            If System.IO.File.Exists(szgDstFullPath) Then
                If (MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel) Then
                    Exit Sub
                Else
                    ' The two-argument File.Copy throws when the target exists, so the old file
                    ' has to be removed first.
                    System.IO.File.Delete(szgDstFullPath)
                End If
            End If
            System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)
        Catch ex As Exception
            MsgBox("ファイルを作成できませんでした。ファイルが開かれていないか確認してください。", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End Try

        ' Declared outside the Try so that the Catch can pass it to QuitExcel. It is still Nothing
        ' when CreateObject itself failed.
        Dim xlObj = Nothing
        Try

            ' Late-bound COM object: members are resolved at run time, so a misspelled member
            ' fails only when that line runs. Excel is left open for the user and is not saved
            ' here; when the transfer did not make it visible, it is quit without saving, as it
            ' is after an error.
            'Excelオブジェクト作成
            xlObj = CreateObject("Excel.Application")

            'エクセルファイルを開く。
            xlObj.workbooks.open(szgDstFullPath)

            'データ転送
            Call FenvovexKeieiKiboH2811TokyoExOut(xlObj, True)
            ' The transfer catches its own errors and only sets visible at its end. So a failed or
            ' aborted transfer arrives here with Excel hidden and takes this branch. DisplayAlerts
            ' is turned off so Quit raises no save prompt.
            If Not xlObj.visible Then
                xlObj.DisplayAlerts = False
                xlObj.Quit()
            End If


        Catch ex As Exception
            ' Reached mainly when CreateObject, workbooks.open or the visible check throws,
            ' because errors inside the transfer are caught there.
            QuitExcel(xlObj)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub
        End Try
    End Sub

#Region "出力"
    ''' <summary>
    ''' Fills the sheet from the temporary item file; objExcel must already hold the destination
    ''' workbook. A failure at any step jumps to the Catch, so cells written up to that point stay
    ''' in the workbook and the rest stay as in the template. bVisible decides whether the sheet is
    ''' activated and Excel shown at the end, which is what the caller checks afterward.
    ''' </summary>
    Sub FenvovexKeieiKiboH2811TokyoExOut(ByRef objExcel As Object, bVisible As Boolean)
        Dim szFnameSjis As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis + "tempSjis.txt"
        ' When the item file is missing, the method returns before touching the workbook and
        ' leaves Excel hidden, so the caller then quits it.
        If (Not (System.IO.File.Exists(szFnameSjis))) Then
            MsgBox("ファイルがありません（" & szFnameSjis & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If
        Dim xlSheet As Object = Nothing '保存中にエラーが出たときファイルを閉じられるようにローカルに保持
        Dim szWk As String = ""
        Dim iRow As Integer = 0
        Dim jRow As Integer = 0
        Dim szKey As String = ""
        Dim kRow As Integer = 0
        ' Any szgTodo not listed in the Select below keeps this default name, including 神奈川県 and
        ' 愛知県, which get their own handling later.
        Dim szSheetName As String = "様式第二十五号の十一"
        ' The value must equal the template's sheet name character for character;
        ' objExcel.sheets(szSheetName) fails on any mismatch. The 中部地方 name ends in a full-width space
        ' that has to stay.
        Select Case szgTodo
            Case "国交省", "近畿地方", "四国地方", "北海道", "山形県"
                szSheetName = "経審申請書"
            Case "福島県", "新潟県", "石川県", "長野県", "兵庫県"
                szSheetName = "経審申請書"
            Case "徳島県", "香川県", "長崎県"
                szSheetName = "経審申請書"
            Case "中部地方"
                szSheetName = "経審申請書（新）　"
            Case "宮城県"
                szSheetName = "経審申請書★"
            Case "茨城県"
                szSheetName = "経審申請書(H28.6.1～)"
            Case "静岡県"
                szSheetName = "経審申請書（11月1日から）"
            Case "京都府"
                szSheetName = "経審申請書（H28.11.1から）"
            Case "和歌山県", "九州地方", "大分県"
                szSheetName = "申請書"
            Case "鳥取県"
                szSheetName = "20001帳票"
            Case "鹿児島県"
                szSheetName = "経審申請書（新様式）"
        End Select
        'シートを選択して得る
        Try
            ' sheets() throws when no sheet has this exact name, so the Catch is reached and
            ' nothing is written.
            xlSheet = objExcel.sheets(szSheetName)

            ' Runs before any strike-out line is drawn by this method.
            DeleteAddShape(xlSheet)

            Dim sheet = xlSheet
            Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
            Dim c As Date = Now()
            Select Case szgTodo
                Case "神奈川県"
                    ' Removes this template's connector shapes by name before any value is
                    ' written.
                    Delete打消線神奈川(xlSheet)
                Case Else
            End Select
            '届出日
            szWk = ModExcel.getItemData(szFnameSjis, "date")
            Select Case szgTodo
                Case Else
                    ' The stored string goes into B9 as is, with no date parsing.
                    sheet.Cells(9, "B") = szWk
            End Select

            ' Only the first character counts. Values 1 to 5 strike the label rows that do not
            ' apply, and any other value strikes nothing. For example, "2" strikes BQ6 to DT6 and
            ' BQ7 to DT7, and A12 and A13 across to CQ. The length check keeps Substring from
            ' throwing on an empty item.
            szWk = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
            If szWk.Length > 0 Then
                Select Case szWk.Substring(0, 1)
                    Case "1"
                        Add二重線(xlSheet, "BQ6", "DT6")
                        Add二重線(xlSheet, "A12", "CQ12")
                    Case "2"
                        Add二重線(xlSheet, "BQ6", "DT6")
                        Add二重線(xlSheet, "BQ7", "DT7")
                        Add二重線(xlSheet, "A12", "CQ12")
                        Add二重線(xlSheet, "A13", "CQ13")
                    Case "3"
                        Add二重線(xlSheet, "BQ5", "DT5")
                        Add二重線(xlSheet, "BQ6", "DT6")
                        Add二重線(xlSheet, "A11", "CQ10")
                        Add二重線(xlSheet, "A12", "CQ12")
                    Case "4"
                        Add二重線(xlSheet, "BQ5", "DT5")
                        Add二重線(xlSheet, "A11", "CQ10")
                    Case "5"
                        Add二重線(xlSheet, "BQ5", "DT5")
                        Add二重線(xlSheet, "BQ7", "DT7")
                        Add二重線(xlSheet, "A11", "CQ10")
                        Add二重線(xlSheet, "A13", "CQ13")
                End Select
            End If
            '申請先
            szWk = ModExcel.getItemData(szFnameSjis, "sinKubun")
            Select Case szgTodo
                Case Else
                    ' The two authority rows that were not chosen are struck, which leaves the
                    ' chosen one readable. For example, 知事 strikes rows 20 and 21 and leaves row
                    ' 22. An unmatched value strikes nothing.
                    Select Case szWk
                        Case "地方整備局長"
                            Add二重線(xlSheet, "P21", "AI21")
                            Add二重線(xlSheet, "P22", "AI22")
                        Case "北海道開発局長"
                            Add二重線(xlSheet, "P20", "AI20")
                            Add二重線(xlSheet, "P22", "AI22")
                        Case "知事"
                            Add二重線(xlSheet, "P20", "AI20")
                            Add二重線(xlSheet, "P21", "AI21")
                    End Select
            End Select

            szWk = ModExcel.getItemData(szFnameSjis, "sinTiji")
            Select Case szgTodo
                Case "静岡県"
                Case Else
                    ' For 静岡県 the cell keeps its template content.
                    sheet.Cells(22, "B") = szWk & "　知事"
            End Select

            '申請者
            Select Case szgTodo
                ' 滋賀県 gets no agent lines. 三重県 places them one row higher, at 16 and 17, and
                ' left-aligns the name. All other forms use rows 17 and 18.
                Case "滋賀県"
                Case "三重県"
                    szWk = ModExcel.getItemData(szFnameSjis, "dairiAdr")
                    sheet.Cells(16, "DG") = szWk
                    szWk = ModExcel.getItemData(szFnameSjis, "dairiName")
                    sheet.Cells(17, "DG") = szWk
                    sheet.Cells(17, "DG").HorizontalAlignment = xlLeft
                Case Else
                    szWk = ModExcel.getItemData(szFnameSjis, "dairiAdr")
                    sheet.Cells(17, "DG") = szWk
                    szWk = ModExcel.getItemData(szFnameSjis, "dairiName")
                    sheet.Cells(18, "DG") = szWk
            End Select

            szWk = ModExcel.getItemData(szFnameSjis, "sinAdr")
            sheet.Cells(20, "DG") = szWk
            szWk = ModExcel.getItemData(szFnameSjis, "sinCorp")
            sheet.Cells(21, "DG") = szWk
            szWk = ModExcel.getItemData(szFnameSjis, "sinDaiName")
            sheet.Cells(22, "DG") = szWk
            sheet.Cells(22, "DG").HorizontalAlignment = xlLeft
            '経営事項
            szWk = ModExcel.getItemData(szFnameSjis, "KNOcode0")
            ' The permit code is zero-padded to two characters, so "5" becomes "05". SetStrCol
            ' writes "0" at BI and "5" at the column GetSzCol gives for offset 4 from BI, both on
            ' row 32.
            szWk = szWk.PadLeft(2, "0")
            Call SetStrCol(xlSheet, szWk, "BI", 32, 0, 2, 4)
            szWk = ModExcel.getItemData(szFnameSjis, "KNOkubun0")
            ' Only the first two characters are compared. 国土 strikes row 33, which holds the 知事
            ' name, and 知事 strikes row 32. So the row left unstruck marks the permitting
            ' authority.
            Select Case ModString.getStrLeft(szWk, 2)
                Case "国土"
                    Add二重線(xlSheet, "BR33", "CG33")
                Case "知事"
                    Add二重線(xlSheet, "BR32", "CG32")
            End Select
            szWk = ModExcel.getItemData(szFnameSjis, "KNOtiji0")
            ' Written whatever the authority. When 国土 was chosen, this text lies under the strike
            ' lines drawn just above.
            sheet.Cells(33, "BR") = szWk & "知事"
            szWk = ModExcel.getItemData(szFnameSjis, "KNOtoku0")
            ' 般 strikes row 33 and 特 strikes row 32, so the unstruck row is the chosen kind. Any
            ' other value strikes neither.
            Select Case szWk
                Case "般"
                    Add二重線(xlSheet, "CQ33", "CS33")
                Case "特"
                    Add二重線(xlSheet, "CQ32", "CS32")
            End Select
            szWk = ModExcel.getItemData(szFnameSjis, "KNOsen0")
            ' An empty item pads to "00" here, so the first slot always shows two digits. 愛知県
            ' writes them to cells CV32 and CZ32. Other forms set the text of template shapes
            ' named Rectangle 1 and 2, and a missing shape throws.
            szWk = szWk.PadLeft(2, "0")
            Select Case szgTodo
                Case "愛知県"
                    sheet.range("CV32") = szWk.Substring(0, 1)
                    sheet.range("CZ32") = szWk.Substring(1, 1)
                Case Else
                    sheet.Shapes("Rectangle 1").TextFrame.Characters.Text = szWk.Substring(0, 1)
                    sheet.Shapes("Rectangle 2").TextFrame.Characters.Text = szWk.Substring(1, 1)
            End Select
            szWk = ModExcel.getItemData(szFnameSjis, "KNOno0")
            ' Right-aligned in six boxes with spaces, so "123" fills only the last three boxes
            ' starting at DI.
            szWk = szWk.PadLeft( _
                6, " ")
            Call SetStrCol(xlSheet, szWk, "DI", 32, 0, 6, 4)
            szWk = ModExcel.getItemData(szFnameSjis, "KNOdate0")
            ' Writes era year, month and day on row 32.
            SetStrColDate(xlSheet, szWk, "ES", 32)
            ' The second permit block, rows 36 and 37, is filled only when bgKani is off. Unlike
            ' the first block, an empty code or an empty sen value is skipped instead of padded.
            If Not (bgKani) Then
                szWk = ModExcel.getItemData(szFnameSjis, "KNOcode1")
                If szWk.Length > 0 Then
                    szWk = szWk.PadLeft(2, "0")
                    Call SetStrCol(xlSheet, szWk, "BI", 36, 0, 2, 4)
                End If
                szWk = ModExcel.getItemData(szFnameSjis, "KNOkubun1")
                Select Case ModString.getStrLeft(szWk, 2)
                    Case "国土"
                        Add二重線(xlSheet, "BR37", "CG37")
                    Case "知事"
                        Add二重線(xlSheet, "BR36", "CG36")
                End Select
                szWk = ModExcel.getItemData(szFnameSjis, "KNOtiji1")
                sheet.Cells(37, "BR") = szWk & "知事"
                szWk = ModExcel.getItemData(szFnameSjis, "KNOtoku1")
                Select Case szWk
                    Case "般"
                        Add二重線(xlSheet, "CQ37", "CS37")
                    Case "特"
                        Add二重線(xlSheet, "CQ36", "CS36")
                End Select
                szWk = ModExcel.getItemData(szFnameSjis, "KNOsen1")
                If szWk.Length > 0 Then
                    szWk = szWk.PadLeft(2, "0")
                    Select Case szgTodo
                        Case "愛知県"
                            sheet.range("CV36") = szWk.Substring(0, 1)
                            sheet.range("CZ36") = szWk.Substring(1, 1)
                        Case Else
                            sheet.Shapes("Rectangle 3").TextFrame.Characters.Text = szWk.Substring(0, 1)
                            sheet.Shapes("Rectangle 4").TextFrame.Characters.Text = szWk.Substring(1, 1)
                    End Select
                End If
                szWk = ModExcel.getItemData(szFnameSjis, "KNOno1")
                szWk = szWk.PadLeft(6, " ")
                Call SetStrCol(xlSheet, szWk, "DI", 36, 0, 6, 4)
                szWk = ModExcel.getItemData(szFnameSjis, "KNOdate1")
                SetStrColDate(xlSheet, szWk, "ES", 36)
            End If
            szWk = ModExcel.getItemData(szFnameSjis, "sinDate")
            SetStrColDate審査基準日(xlSheet, szWk, 39)
            szWk = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
            ' Left returns "" for an empty item, so AU42 is then cleared rather than causing an
            ' error.
            sheet.Cells(42, "AU") = Left(szWk, 1)
            szWk = ModExcel.getItemData(szFnameSjis, "shoriKubun1")
            Call SetStrCol(xlSheet, szWk, "AU", 45, 0, 2, 4)
            szWk = ModExcel.getItemData(szFnameSjis, "shoriKubun2")
            Call SetStrCol(xlSheet, szWk, "BE", 45, 0, 2, 4)
            szWk = ModExcel.getItemData(szFnameSjis, "hojin")
            sheet.Cells(49, "AU") = Left(szWk, 1)
            szWk = ModExcel.getItemData(szFnameSjis, "sihonkin")
            ' Commas are stripped and the value is right-aligned in ten characters, so "1,000"
            ' becomes six spaces followed by 1000 and the digits land in the rightmost boxes.
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            Call SetStrColKingaku(xlSheet, szWk, "BP", 49)
            szWk = ModExcel.getItemData(szFnameSjis, "hojinNo")
            ' The merge happens before the thirteen characters of hojinNo are written from DT, one
            ' per box.
            Call sheet.range("FP49:FR50").Merge()
            Call SetStrCol(xlSheet, szWk, "DT", 49, 0, 13, 4)
            ' The pair gives a two-row field. SetStrCol puts characters 1 to 20 on row 52 and 21
            ' to 40 on row 55, seven columns apart. Anything past 40 characters is dropped.
            iRow = 52 : jRow = 55
            szWk = ModExcel.getItemData(szFnameSjis, "corpKana")
            If bgKani Then
                szWk = ModString.商号フリガナを法人種別を取って取得(szWk)
            End If
            SetStrCol(xlSheet, szWk, "AU", iRow, jRow, 20, 7)
            iRow = 58 : jRow = 61
            szWk = ModExcel.getItemData(szFnameSjis, "corpName")
            If bgKani Then
                szWk = ModString.商号を略称で取得(szWk)
            End If
            Call SetStrCol(xlSheet, szWk, "AU", iRow, jRow, 20, 7)
            Select Case szgTodo
                Case Else
                    ' A jRow of 0 limits a field to one row. iRow and jRow set at the end of this
                    ' branch carry into the next Select, so later rows depend on them.
                    iRow = 64 : jRow = 0
                    szWk = ModExcel.getItemData(szFnameSjis, "daiKana")
                    Call SetStrCol(xlSheet, szWk, "AU", iRow, jRow, 20, 7)
                    iRow = 67 : jRow = 0
            End Select
            Select Case szgTodo
                Case Else
                    szWk = ModExcel.getItemData(szFnameSjis, "daiName")
                    ' Up to ten characters of the representative name on row 67, seven columns
                    ' apart.
                    Call SetStrCol(xlSheet, szWk, "AU", iRow, jRow, 10, 7)
                    iRow = 70 : jRow = 0
            End Select
            szWk = ModExcel.getItemData(szFnameSjis, "sikucode")
            ' Five characters, four columns apart, on row 70.
            Call SetStrCol(xlSheet, szWk, "AU", iRow, jRow, 5, 4)
            iRow = 73 : jRow = 76
            szWk = ModExcel.getItemData(szFnameSjis, "adr")
            Call SetStrCol(xlSheet, szWk, "AU", iRow, jRow, 20, 7)
            iRow = 79 : jRow = 0
            '郵便番号
            szWk = ModExcel.getItemData(szFnameSjis, "yubin")
            ' The first three characters go to AU. Mid(szWk, 5) then skips the fourth character
            ' and sends the rest to BI, so "123-4567" gives 123 and 4567. A shorter value leaves
            ' the BI boxes blank.
            Call SetStrCol(xlSheet, szWk, "AU", iRow, jRow, 3, 4)
            szWk = Mid(szWk, 5)
            Call SetStrCol(xlSheet, szWk, "BI", iRow, jRow, 4, 4)
            iRow = 79 : jRow = 0
            '電話番号
            szWk = ModExcel.getItemData(szFnameSjis, "tel")
            ' Thirteen characters from DF, on the same row as the postal code.
            Call SetStrCol(xlSheet, szWk, "DF", iRow, jRow, 13, 4)
            建設業ExOut(xlSheet, szFnameSjis, 0, 84)
            建設業ExOut(xlSheet, szFnameSjis, 1, 87)
            ' ri shifts every financial row below. 広島県 moves them down 11 rows, so 自己資本 goes to
            ' row 110 instead of 99, and also writes szgCorp at DG102. 三重県 writes szgCorp at DH93
            ' with no shift.
            Dim ri As Integer = 0
            Select Case szgTodo
                Case "広島県"
                    sheet.cells(102, "DG").Value = szgCorp
                    ri = 11
                Case "三重県"
                    sheet.cells(93, "DH").Value = szgCorp
            End Select
            ' With bgKani set, the same file is read under different keys for the same boxes.
            If bgKani Then
                szKey = "P3_自己資本額"
            Else
                szKey = "jikosihon"
            End If
            szWk = ModExcel.getItemData(szFnameSjis, szKey)
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            ' SetStrColKingaku leaves extra gaps between digit groups.
            Call SetStrColKingaku(xlSheet, szWk, "AU", 99 + ri)
            szWk = ModExcel.getItemData(szFnameSjis, "jikosihonHeikin")
            ' Only the first character of the average flag is written.
            If szWk.Length > 0 Then
                sheet.cells(99 + ri, "CW").Value = szWk.Substring(0, 1)
            End If

            If bgKani Then
                szKey = "P1_自己資本当期"
            Else
                szKey = "jikosihonKijyun"
            End If
            szWk = ModExcel.getItemData(szFnameSjis, szKey)
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            ' Ten characters, three columns apart, on row 99+ri; the previous-period value follows
            ' four rows lower.
            Call SetStrCol(xlSheet, szWk, "ES", 99 + ri, 0, 10, 3)
            If bgKani Then
                szKey = "P1_自己資本前期"
            Else
                szKey = "jikosihonPre"
            End If
            szWk = ModExcel.getItemData(szFnameSjis, szKey)
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            Call SetStrCol(xlSheet, szWk, "ES", 103 + ri, 0, 10, 3)
            If bgKani Then
                szKey = "P3_利益額"
            Else
                szKey = "rieki"
            End If
            szWk = ModExcel.getItemData(szFnameSjis, szKey)
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            Call SetStrColKingaku(xlSheet, szWk, "AU", 109 + ri)
            szWk = ModExcel.getItemData(szFnameSjis, "eigyoRiekiToki")
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            Call SetStrCol(xlSheet, szWk, "CR", 116 + ri, 0, 10, 3)
            szWk = ModExcel.getItemData(szFnameSjis, "eigyoRiekiPre")
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            Call SetStrCol(xlSheet, szWk, "ES", 116 + ri, 0, 10, 3)

            szWk = ModExcel.getItemData(szFnameSjis, "genkaToki")
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            Call SetStrCol(xlSheet, szWk, "CR", 120 + ri, 0, 10, 3)
            szWk = ModExcel.getItemData(szFnameSjis, "genkaPre")
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(10, " ")
            Call SetStrCol(xlSheet, szWk, "ES", 120 + ri, 0, 10, 3)

            szWk = ModExcel.getItemData(szFnameSjis, "shokuin")
            szWk = szWk.Replace(",", "")
            szWk = szWk.PadLeft(6, " ")
            ' SetStrColNinzu puts a wider gap after the third box.
            Call SetStrColNinzu(xlSheet, szWk, "AU", 127 + ri)

            szWk = ModExcel.getItemData(szFnameSjis, "bunsekiNo")
            szWk = szWk.Replace(",", "")
            ' Zero-padded, so "12" becomes "000012" across six boxes.
            szWk = szWk.PadLeft(6, "0")
            Call SetStrCol(xlSheet, szWk, "AU", 133 + ri, 0, 6, 4)
            szWk = ModExcel.getItemData(szFnameSjis, "bunsekiName")
            ' 愛知県 and 奈良県 use fixed cells without ri, which is always 0 for them. Other forms
            ' merge CG to GB over two rows first and write into its top-left cell.
            Select Case szgTodo
                Case "愛知県"
                    sheet.cells(133, "CD").Value = szWk
                Case "奈良県"
                    sheet.cells(132, "CD").Value = szWk
                Case Else
                    Call sheet.range("CG" & CStr(133 + ri) & ":GB" & CStr(134 + ri)).Merge()
                    sheet.cells(133 + ri, "CG").Value = szWk
            End Select

            szWk = ModExcel.getItemData(szFnameSjis, "tuchiNo")
            Select Case szgTodo
                Case Else
                    ' Every form currently uses row 153.
                    kRow = 153
            End Select
            If szWk.Length > 0 Then
                ' Skipped when empty, so the template text stays.
                sheet.cells(kRow + ri, "B").Value = "第　" & szWk & "　号"
            End If
            szWk = ModExcel.getItemData(szFnameSjis, "tuchiDate")
            ' A date that isYukoDate rejects leaves the cell untouched. An accepted one is written
            ' as the raw string.
            If ModExcel.isYukoDate(szWk) Then
                sheet.cells(kRow + ri, "CQ").Value = szWk
            End If
            szWk = ModExcel.getItemData(szFnameSjis, "saisin")
            ' The merge comes before the write, so the value sits in the top-left cell of the
            ' merged block.
            Call sheet.range( _
                "B" & CStr(155 + ri) & _
                ":CP" & CStr(159 + ri)).Merge()
            sheet.cells(155 + ri, "B").Value = szWk.Replace("<br>", vbCrLf)
            ' The merged 5-row block holds multi-line text, with "<br>" turned into line breaks.
            sheet.range("B" & CStr(155 + ri)).HorizontalAlignment = xlCenter
            szWk = ModExcel.getItemData(szFnameSjis, "saisinRiyu")
            Call sheet.range( _
                "CQ" & CStr(155 + ri) & _
                ":GE" & CStr(159 + ri)).Merge()
            sheet.cells(155 + ri, "CQ").Value = szWk.Replace("<br>", vbCrLf)
            sheet.range("CQ" & CStr(155 + ri)).HorizontalAlignment = xlCenter
            ' 愛知県 writes the contact fields to single cells. Other forms merge each field's range
            ' first and write into its leftmost cell.
            Select Case szgTodo
                Case "愛知県"
                    szWk = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    sheet.cells(170, "L").Value = szWk
                    szWk = ModExcel.getItemData(szFnameSjis, "tantoName")
                    sheet.cells(170, "BV").Value = szWk
                    szWk = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    sheet.cells(170, "EL").Value = szWk
                    szWk = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    sheet.cells(172, "W").Value = szWk
                Case Else
                    szWk = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    Call sheet.range( _
                        "O170" & _
                        ":BF170").Merge()
                    sheet.cells(170, "O").Value = szWk
                    szWk = ModExcel.getItemData(szFnameSjis, "tantoName")
                    Call sheet.range( _
                        "CC170" & _
                        ":DQ170").Merge()
                    sheet.cells(170, "CC").Value = szWk
                    szWk = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    Call sheet.range( _
                        "EN170" & _
                        ":GC170").Merge()
                    sheet.cells(170, "EN").Value = szWk
                    szWk = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    Call sheet.range( _
                        "Y172" & _
                        ":BF172").Merge()
                    sheet.cells(172, "Y").Value = szWk
            End Select
            sheet = Nothing
            ' Activating first makes this form's sheet the one shown when Excel appears.
            If bVisible Then
                xlSheet.activate()
                objExcel.visible = True
            End If
        Catch ex As Exception
            ' Excel stays hidden on this path, so the caller's visibility check quits it without
            ' saving.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Deletes template shapes whose names exactly match the listed ones. Listed names not present
    ''' on the sheet are passed over.
    ''' </summary>
    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim shp As Object
        Dim sName As String
        For Each shp In sheet.Shapes
            sName = shp.Name
            Select Case sName
                Case "Line 7", "Line 8", "Line 9", "Line 10"
                    shp.Delete()
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Same name-based deletion as above, with the connector names of the 神奈川県 template. It runs
    ''' before any value is written.
    ''' </summary>
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        Dim shp As Object
        Dim sName As String
        For Each shp In sheet.Shapes
            sName = shp.Name
            Select Case sName
                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 10", "直線コネクタ 20", "直線コネクタ 11", "直線コネクタ 21", "直線コネクタ 14", "直線コネクタ 17", "直線コネクタ 16"
                    shp.Delete()
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Same name-based deletion, with another set of connector names.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim shp As Object
        Dim sName As String
        For Each shp In sheet.Shapes
            sName = shp.Name
            Select Case sName
                Case "直線コネクタ 5", "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 9"
                    shp.Delete()
            End Select
        Next

    End Sub
#Region "建設業の種類"
    ''' <summary>
    ''' For i from 0 to 28, reads the key r{row}c{i}, for example r1c5, and writes its first
    ''' character at row exRow. The column is the GetSzCol offset i*4 from AU. An empty item leaves
    ''' its cell as in the template, unlike SetStrCol, which writes blanks.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, szFnameSjis As String, row As Integer, exRow As Integer)
        Dim i As Integer = 0
        Dim szWk As String = ""
        Dim szFromKey As String = ""
        Dim szExcelCol As String = ""
        Dim szColBase As String = "AU"

        Dim xlSheet As Object = sheet
        For i = 0 To 28
            szFromKey = "r" & Trim(CStr(row)) & "c" & Trim(CStr(i))
            szWk = ModExcel.getItemData(szFnameSjis, szFromKey)
            szExcelCol = ModExcel.GetSzCol(szColBase, i * 4)
            If szWk.Length > 0 Then
                '種類
                xlSheet.cells(exRow, szExcelCol).Value = szWk.Substring(0, 1)
            End If
        Next
        xlSheet = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' Writes six characters on one row. Offsets from szCol are 0, 4, 8, 13, 17 and 21, so one
    ''' extra column follows the third box.
    ''' </summary>
    Private Sub SetStrColNinzu( _
    ByRef sheet As Object, _
    szStr As String, szCol As String, iRow As Long)
        Dim i As Integer = 0
        Dim szWk As String = ""
        Dim szExcelCol As String = ""
        Dim k As Integer = 0

        ' The callers here pad the value to six characters first, so a blank item arrives as
        ' spaces and overwrites the boxes. This exit is not reached from them.
        If szStr.Length = 0 Then Exit Sub

        With sheet
            k = 0
            For i = 0 To 5
                If szStr.Length >= i Then
                    szWk = szStr.Substring(i, 1)
                Else
                    szWk = ""
                End If
                szExcelCol = ModExcel.GetSzCol(szCol, k)
                .cells(iRow, szExcelCol).Value = szWk
                If i = 2 Then
                    k = k + 5
                Else
                    k = k + 4
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes ten characters on one row. Offsets are 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39, so one
    ''' extra column follows the first, fourth and seventh boxes. This splits a ten-digit amount in
    ''' thousands groups: 1, then 3, then 3, then 3.
    ''' </summary>
    Private Sub SetStrColKingaku( _
        ByRef sheet As Object, _
    szStr As String, szCol As String, _
        iRow As Long)
        '下の行は出力しない

        Dim i As Integer = 0
        Dim szWk As String = ""
        Dim szExcelCol As String = ""
        Dim k As Integer = 0

        If szStr.Length = 0 Then Exit Sub

        With sheet
            k = 0
            For i = 0 To 9

                If szStr.Length >= i Then
                    szWk = szStr.Substring(i, 1)
                Else
                    szWk = ""
                End If
                szExcelCol = ModExcel.GetSzCol(szCol, k)
                .cells(iRow, szExcelCol).Value = szWk
                Select Case i
                    Case 0, 3, 6
                        k = k + 5
                    Case Else
                        k = k + 4
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Accepts either a date Excel/VB can parse, converted to a 和暦 string, or a 和暦 string already.
    ''' The era name is removed and the text is split at 年, 月 and 日, so "12年3月4日" gives 12, 03 and
    ''' 04, written two boxes each at BB, BM and BX. A one-digit part is zero-filled to two boxes.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, szStr As String, iRow As Long)
        Dim iPos As Integer = 0
        Dim szWareki As String = ""
        Dim szTuki As String = ""
        Dim szHi As String = ""
        ' A value rejected by isYukoDate leaves all six boxes as they are.
        If Not (isYukoDate(szStr)) Then
            '何もしない。
            Exit Sub
        End If
        ' A parseable date is first turned into a 和暦 string, so both accepted forms reach the same
        ' splitting code.
        If IsDate(szStr) Then
            szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
        End If
        szStr = Trim(szStr)
        ' Only these two era names are removed. Any other era name stays in front of the year
        ' digits.
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        iPos = InStr(szStr, "年")
        If iPos > 0 Then
            ' InStr is 1-based. So Substring(0, iPos - 1) takes the text before 年, and
            ' Substring(iPos) keeps what follows it. When a marker is missing, that part stays
            ' empty and its boxes are written blank.
            szWareki = szStr.Substring(0, iPos - 1)
            szWareki = Trim(szWareki)
            szWareki = szWareki.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        iPos = InStr(szStr, "月")
        If iPos > 0 Then
            szTuki = szStr.Substring(0, iPos - 1)
            szTuki = szTuki.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        iPos = InStr(szStr, "日")
        If iPos > 0 Then
            szHi = szStr.Substring(0, iPos - 1)
            szHi = szHi.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        ' The year, month and day are written as two boxes each, four columns apart.
        Call SetStrCol(sheet, szWareki, "BB", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szTuki, "BM", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szHi, "BX", iRow, 0, 2, 4)
    End Sub
    ''' <summary>
    ''' Same parsing as SetStrColDate審査基準日, but it writes to columns ES, FD and FO on the given row.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, szStr As String, szCol As String, iRow As Long)
        Dim iPos As Integer = 0
        Dim szWareki As String = ""
        Dim szTuki As String = ""
        Dim szHi As String = ""
        If Not (isYukoDate(szStr)) Then
            '何もしない。
            Exit Sub
        End If
        If IsDate(szStr) Then
            szStr = ModDateCommon.getWarekiNoSpace(CDate(szStr))
        End If
        szStr = Trim(szStr)
        szStr = szStr.Replace("平成", "")
        szStr = szStr.Replace("令和", "")
        szStr = Trim(szStr)
        iPos = InStr(szStr, "年")
        If iPos > 0 Then
            szWareki = szStr.Substring(0, iPos - 1)
            szWareki = Trim(szWareki)
            szWareki = szWareki.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        iPos = InStr(szStr, "月")
        If iPos > 0 Then
            szTuki = szStr.Substring(0, iPos - 1)
            szTuki = szTuki.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        iPos = InStr(szStr, "日")
        If iPos > 0 Then
            szHi = szStr.Substring(0, iPos - 1)
            szHi = szHi.PadLeft(2, "0")
            szStr = szStr.Substring(iPos)
        End If
        Call SetStrCol(sheet, szWareki, "ES", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szTuki, "FD", iRow, 0, 2, 4)
        Call SetStrCol(sheet, szHi, "FO", iRow, 0, 2, 4)
    End Sub
    ''' <summary>
    ''' Character i, counted from 1, goes to the cell at offset (i-1)*iColStep from szCol on iRow1.
    ''' When iRow2 is non-zero, characters iColNum+1 to 2*iColNum go to the same columns on iRow2.
    ''' Boxes past the string's end are written as "", which clears template content. Characters
    ''' past 2*iColNum are dropped. For example, "ABC" with iColNum 2 gives A and B on the first
    ''' row, then C and a blank on the second.
    ''' </summary>
    Private Sub SetStrCol( _
    ByRef sheet As Object, _
    szStr As String, szCol As String, _
    iRow1 As Long, _
    iRow2 As Long, _
    iColNum As Long, _
    iColStep As Long)

        '文字列を１文字ずつ該当セルに入力
        'iRow2 = 0　指定された段のみの処理
        Dim i As Long
        Dim szWk As String
        Dim szRangeName As String


        For i = 1 To iColNum
            If Len(szStr) >= i Then
                szWk = Mid(szStr, i, 1)
            Else
                szWk = ""
            End If
            szRangeName = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow1)
            sheet.Range(szRangeName).Value = szWk
        Next
        ' A zero iRow2 skips the second row entirely.
        If iRow2 = 0 Then
            GoTo GOHOJINKAKE2
        End If
        For i = 1 To iColNum
            If Len(szStr) >= (i + iColNum) Then
                szWk = Mid(szStr, i + iColNum, 1)
            Else
                szWk = ""
            End If
            szRangeName = ModExcel.GetSzCol(szCol, (i - 1) * iColStep) & Trim(iRow2)
            sheet.Range(szRangeName).Value = szWk
        Next
GOHOJINKAKE2:
    End Sub
    ''' <summary>
    ''' Draws two horizontal lines from the left edge of szRange1 to the right edge of szRange2.
    ''' They sit 2 points above and below the vertical middle of szRange1. For example, Top 100 and
    ''' Height 20 give lines at y 108 and 112. y3 holds the height first and is then reused as the
    ''' lower line's y.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, szRange1 As String, szRange2 As String)
        Dim i1 As Integer = 0
        Dim j1 As Integer = 0
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0
        Dim x3 As Integer = 0
        Dim y3 As Integer = 0
        With sheet
            i1 = .Range(szRange1).Left
            j1 = .Range(szRange1).Top
            x2 = .Range(szRange2).Left + .Range(szRange2).Width - i1
            y3 = .Range(szRange1).Height
        End With
        x1 = i1
        x2 = i1 + x2
        ' The half height is a floating value, and it is rounded when stored in the Integer.
        y2 = j1 + y3 / 2 - 2
        y3 = j1 + y3 / 2 + 2
        Call drawLineExe(sheet, x1, y2, x2, y2)
        Call drawLineExe(sheet, x1, y3, x2, y3)
    End Sub
    ''' <summary>
    ''' Draws only when bgPrintImage is set; otherwise no strike-out lines appear on the sheet. Each
    ''' line is named KCSHAPE plus the counter plus one, so a counter of 4 gives KCSHAPE5. Trim
    ''' removes the leading space that Str gives positive numbers. The counter is then advanced, so
    ''' names stay distinct until it is reset.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        If bgPrintImage Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub
#End Region
End Module
