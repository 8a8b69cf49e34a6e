' Copies a template workbook to the output path, opens the copy in Excel through late-bound COM,
' and fills one sheet of it with values read by item name from a temporary text file. Which sheet
' is filled, and some cell positions, depend on the region name in szgTodo. Most values are split
' one character per cell at fixed rows and column steps. Options that do not apply are struck
' through with pairs of drawn lines. The entry routine must copy and open the workbook before the
' fill routine runs. The fill routine also reads the shared flags bgKani, szgCorp and ModMain's
' shape counter.
Option Strict Off
Option Explicit On

Module ModKiboR0501Kyoto
    ''' <summary>
    ''' Entry point: checks the template, gets the user's agreement before replacing an existing
    ''' output file, copies the template, starts Excel, runs the fill, and then quits Excel if the
    ''' fill left it hidden.
    ''' </summary>
    Public Sub FenvovexKeieiKiboR0501KyotoExOutMain()
        Dim objExcel As Object = Nothing

        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Answering OK deletes the old file first, because File.Copy without an overwrite flag
        ' would fail on an existing destination; if the delete fails, the user is told and nothing
        ' is copied.
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Try
                    System.IO.File.Delete(szgDstFullPath)
                Catch ex As Exception
                    MsgBox("ファイルを削除できませんでした。", MsgBoxStyle.Information, "エクセル出力")
                    Exit Sub
                End Try
            End If
        End If
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Try
            ' Excel is bound late through CreateObject, so every member call below is resolved at
            ' run time and a missing Excel install throws into the Catch.
            objExcel = CreateObject("Excel.Application")
            objExcel.workbooks.open(szgDstFullPath)
            Select Case szgTodo
                Case Else
                    Call FenvovexKeieiKiboR0501KyotoExOut(objExcel, True)
            End Select
            ' An Excel that the fill did not show (no answers file) is quit.
            If objExcel IsNot Nothing AndAlso Not objExcel.visible Then QuitExcel(objExcel)

        Catch ex As Exception
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the sheet from the temp item file. When bVisible is True, the sheet is activated and
    ''' Excel is shown at the end; otherwise Excel stays hidden for the caller to handle.
    ''' </summary>
    Public Sub FenvovexKeieiKiboR0501KyotoExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        ' The item file is expected in the temp folder, and AppendBackslash makes sure a separator
        ' comes before the file name; without the file, nothing is filled and Excel stays hidden.
        Dim szFnameSjis As String = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis + "tempSjis.txt"
        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" + szFnameSjis + "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim ExSheet As Object = Nothing
        Dim vData As String = ""
        Dim CrntRow As Integer = 0
        Dim CrntCol As Integer = 0
        Dim CrntItem As String = ""
        Dim iExRow As Integer = 0
        ' This sheet name is used for any region not named in the Select below.
        Dim sheet As String = "様式第二十五号の十一"

        Select Case szgTodo
            Case "近畿地方", "四国地方", "北海道", "青森県", "山形県", "福島県", "新潟県", "石川県", "徳島県", "長崎県", "沖縄県"
                sheet = "経審申請書"
            Case "中部地方"
                sheet = "経審申請書"
            Case "埼玉県", "山梨県", "愛知県", "和歌山県", "三重県", "岡山県", "広島県", "山口県", "高知県", "福岡県", "佐賀県", "大分県"
                sheet = "様式第二十五号の十四"
            Case "千葉県", "群馬県"
                sheet = "様式第二十五号の十一"
            Case "静岡県"
                sheet = "経審申請書（11月1日から）"
            Case "京都府"
                sheet = "経審申請書 （R5.1.1～）"
            Case "兵庫県"
                sheet = "申請書（様式第二十五号の十四）"
            Case "長野県", "九州地方"
                sheet = "申請書"
            Case "鳥取県"
                sheet = "20001帳票"
            Case "香川県"
                sheet = "経営規模等評価申請書・総合評定値請求書（様式第25号の14）"
            Case "鹿児島県"
                sheet = "経審申請書（新様式）"
            Case Else
        End Select
        Try
            ' If the workbook has no sheet of this name, the late-bound call throws and the Catch
            ' quits Excel and shows the error message.
            ExSheet = objExcel.sheets(sheet)

            ' The sheet's added shapes are cleared before new strike lines are drawn, except for
            ' 鹿児島県.
            Select Case szgTodo
                Case "鹿児島県"
                Case Else
                    Call ModExcel.DeleteAddShape(ExSheet)
            End Select

            Select Case szgTodo
                Case "山形県"
                    ExSheet.select()
            End Select


            ' With the Japanese calendar set on the culture, the "yy" format gives the two-digit
            ' era year instead of the Gregorian year. For example, 2023-04-01 formats as "05",
            ' "04", "01".
            Dim cultureInfoJp As New System.Globalization.CultureInfo("ja-JP", True)
            cultureInfoJp.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            Dim dt As DateTime = Now

            Select Case szgTodo
                Case "神奈川県"
                    Delete打消線神奈川(ExSheet)
            End Select

            Dim vDate As Date
            vData = ModExcel.getItemData(szFnameSjis, "date")
            Select Case szgTodo
                ' 愛知県 splits the date over three cells in row 9; every other region writes one
                ' era-date string in B9.
                Case "愛知県"
                    If IsDate(vData) Then
                        vDate = CType(vData, Date)
                        vDate = CType(vData, Date)
                        iExRow = 9
                        ExSheet.Cells(iExRow, "ED") = vDate.ToString("yy", cultureInfoJp)
                        ExSheet.Cells(iExRow, "EO") = vDate.ToString("MM", cultureInfoJp)
                        ExSheet.Cells(iExRow, "EZ") = vDate.ToString("dd", cultureInfoJp)
                    End If

                Case Else
                    If IsDate(vData) Then
                        ' The cell is set to text format first, so Excel stores the era string as
                        ' written and does not turn it back into a date.
                        ExSheet.Range("B9").NumberFormatLocal = "@"
                        ExSheet.Cells(9, "B") = getWareki(vData, 1)
                    End If
            End Select

            Select Case szgTodo
                Case "鹿児島県"
                    vData = ModExcel.getItemData(szFnameSjis, "sinKubun")
                    Select Case szgTodo
                        Case "新潟県", "鹿児島県", "愛知県"
                        Case Else
                            If vData = "地方整備局長" Then
                                Add二重線(ExSheet, "A21", "AJ21")
                                Add二重線(ExSheet, "A22", "AJ22")
                            ElseIf vData = "北海道開発局長" Then
                                Add二重線(ExSheet, "A20", "AJ20")
                                Add二重線(ExSheet, "A22", "AJ22")

                            ElseIf vData = "知事" Then
                                Add二重線(ExSheet, "A20", "AJ20")
                                Add二重線(ExSheet, "A21", "AJ21")
                            End If
                    End Select

            End Select

            '（両）地方整備局長
            vData = ModExcel.getItemData(szFnameSjis, "sinSei")
            ' The bureau name is written at T20 for 静岡県, at B20 for the others, and not at all for
            ' 新潟県 and 愛知県.
            Select Case szgTodo
                Case "新潟県", "愛知県"
                Case "静岡県"
                    ExSheet.Cells(20, "T") = vData + "地方整備局長"
                Case Else
                    ExSheet.Cells(20, "B") = vData + "地方整備局長"
            End Select

            '（両）都道府県名
            vData = ModExcel.getItemData(szFnameSjis, "sinTiji")
            ' The governor line goes to A22 for 宮城県, B22 for most regions, and is skipped for 新潟県,
            ' 愛知県 and 静岡県.
            Select Case szgTodo
                Case "新潟県", "愛知県"
                Case "宮城県"
                    ExSheet.Cells(22, "A") = vData + "　知事"

                Case "静岡県"
                Case Else
                    ExSheet.Cells(22, "B") = vData + "　知事"
            End Select

            ' 三重県 puts the agent's address and name one row higher (16 and 17) than the default
            ' rows 17 and 18; 滋賀県 writes neither.
            Select Case szgTodo
                Case "滋賀県"
                Case "三重県"
                    vData = ModExcel.getItemData(szFnameSjis, "dairiAdr")
                    ExSheet.Cells(16, "DG") = vData
                    vData = ModExcel.getItemData(szFnameSjis, "dairiName")
                    ExSheet.Cells(17, "DG") = vData
                    ExSheet.Cells(17, "DG").HorizontalAlignment = xlLeft '左寄せ
                Case Else
                    vData = ModExcel.getItemData(szFnameSjis, "dairiAdr")
                    ExSheet.Cells(17, "DG") = vData
                    vData = ModExcel.getItemData(szFnameSjis, "dairiName")
                    ExSheet.Cells(18, "DG") = vData
            End Select

            Select Case szgTodo
                Case Else
                    vData = ModExcel.getItemData(szFnameSjis, "sinAdr")
                    ExSheet.Cells(20, "DG") = vData
                    vData = ModExcel.getItemData(szFnameSjis, "sinCorp")
                    ExSheet.Cells(21, "DG") = vData
                    vData = ModExcel.getItemData(szFnameSjis, "sinDaiName")
                    ExSheet.Cells(22, "DG") = vData
                    ExSheet.Cells(22, "DG").HorizontalAlignment = xlLeft '左寄せ
            End Select
            'Ｄg(Generic)：３２　許可番号の頭２桁
            'E：Exist（許可：受け）1:今回の許可番号がある，0:なし
            'K：Kind(大臣:国交大臣・知事どちらか, 知事:知事のみ
            'N：kubun(更新:一般・特定

            '(3)一般建設業
            '（両）許可番号の頭２桁
            vData = ModExcel.getItemData(szFnameSjis, "KNOcode0")
            ' Left-padding with zeros keeps two cells filled: "5" becomes "05", giving "0" in BI32
            ' and "5" in the cell four columns right.
            vData = vData.PadLeft(2, "0")
            SetStrCol(ExSheet, vData, "BI", 32, 0, 2)

            '（両）国土交通大臣oo
            vData = ModExcel.getItemData(szFnameSjis, "KNOkubun0")
            ' The first two characters pick the licence kind, and a double line is drawn through
            ' the other kind's row: "国土" strikes row 33 and "知事" strikes row 32.
            Select Case szgTodo
                Case "新潟県", "鹿児島県", "京都府"
                Case Else
                    Select Case getStrLeft(vData, 2)
                        Case "国土"
                            Add二重線(ExSheet, "BR33", "CG33")

                        Case "知事"
                            Add二重線(ExSheet, "BR32", "CG32")
                    End Select
            End Select

            '（両）知事名
            vData = ModExcel.getItemData(szFnameSjis, "KNOtiji0")
            Select Case szgTodo
                Case Else
                    ExSheet.Cells(33, "BR") = vData + "知事"
            End Select

            '（両）特定一般タイプ
            vData = ModExcel.getItemData(szFnameSjis, "KNOtoku0")
            ' "般" strikes the row 33 box and "特" strikes the row 32 box; any other value draws
            ' nothing.
            Select Case szgTodo
                Case "新潟県", "鹿児島県", "京都府"
                Case Else
                    Select Case vData
                        Case "般"
                            Add二重線(ExSheet, "CQ33", "CS33")

                        Case "特"
                            Add二重線(ExSheet, "CQ32", "CS32")
                    End Select
            End Select

            '（両）許可業種の上２桁（最大20）
            vData = ModExcel.getItemData(szFnameSjis, "KNOsen0")
            vData = vData.PadLeft(2, "0")
            ' Only 愛知県 writes these two digits for the first licence row.
            Select Case szgTodo
                Case "愛知県"
                    ExSheet.range("CV32") = vData.Substring(0, 1)
                    ExSheet.range("CZ32") = vData.Substring(1, 1)

            End Select

            '（両）更新許可番号の頭２桁
            vData = ModExcel.getItemData(szFnameSjis, "KNOno0")
            ' Padding with spaces right-aligns the number in six cells: "1234" becomes "  1234",
            ' so the first two cells are blank.
            vData = vData.PadLeft(6, " ")
            SetStrCol(ExSheet, vData, "DI", 32, 0, 6)

            '（両）更新許可年月日 日付は、すでに(1)の時に、セットしてある。
            vData = ModExcel.getItemData(szFnameSjis, "KNOdate0")
            ' Writes the first licence date as era name plus two-digit year, month and day on row
            ' 32.
            SetStrColDate(ExSheet, vData, 32)

            '(4)一般建設業
            '（両）許可番号の頭２桁
            vData = ModExcel.getItemData(szFnameSjis, "KNOcode1")
            ' The second licence row is only filled for the code when a value exists, so an empty
            ' value leaves the template cells untouched.
            If vData.Length > 0 Then
                vData = vData.PadLeft(2, "0")
                SetStrCol(ExSheet, vData, "BI", 36, 0, 2)
            End If

            '（両）知事名
            vData = ModExcel.getItemData(szFnameSjis, "KNOtiji1")
            ' "知事" is appended even when the value is empty, so the cell then shows only "知事".
            Select Case szgTodo
                Case Else
                    ExSheet.Cells(37, "BR") = vData + "知事"
            End Select

            '（両）許可業種の上２桁（最大20）
            vData = ModExcel.getItemData(szFnameSjis, "KNOsen1")
            ' Outside 愛知県, the two digits go into the text of the shapes named "Rectangle 3" and
            ' "Rectangle 4"; a sheet without those shapes throws into the Catch.
            If vData.Length > 0 Then
                vData = vData.PadLeft(2, "0")
                Select Case szgTodo
                    Case "愛知県"
                        ExSheet.range("CV36") = vData.Substring(0, 1)
                        ExSheet.range("CZ36") = vData.Substring(1, 1)
                    Case Else
                        ExSheet.Shapes("Rectangle 3").TextFrame.Characters.Text = vData.Substring(0, 1)
                        ExSheet.Shapes("Rectangle 4").TextFrame.Characters.Text = vData.Substring(1, 1)
                End Select
            End If

            '（両）更新許可番号の頭２桁
            vData = ModExcel.getItemData(szFnameSjis, "KNOno1")
            ' Unlike the code above, this runs on empty input, so an empty value writes six blank
            ' cells.
            vData = vData.PadLeft(6, " ")
            SetStrCol(ExSheet, vData, "DI", 36, 0, 6)

            '（両）更新許可年月日 日付は、すでに(1)の時に、セットしてある。
            vData = ModExcel.getItemData(szFnameSjis, "KNOdate1")
            SetStrColDate(ExSheet, vData, 36)

            vData = ModExcel.getItemData(szFnameSjis, "sinDate") '経審を受けようとする日
            ' The date the review is sought is written on row 39, using the BB/BM/BX columns.
            SetStrColDate審査基準日(ExSheet, vData, 39)

            '（両）届出者（大臣・国交省・都道府県）
            vData = ModExcel.getItemData(szFnameSjis, "sinseiKubun")
            ' Only the first character is written. An empty value leaves the cell blank.
            ExSheet.Cells(42, "AU") = Left(vData, 1)

            '（両）処理区分 変更:2、新規:1
            vData = ModExcel.getItemData(szFnameSjis, "shoriKubun1")
            ' Two cells from AU45, four columns apart; a longer value is cut to its first two
            ' characters.
            SetStrCol(ExSheet, vData, "AU", 45, 0, 2)
            '（両）処理区分 訂正
            vData = ModExcel.getItemData(szFnameSjis, "shoriKubun2")
            SetStrCol(ExSheet, vData, "BE", 45, 0, 2)

            '（前）株式会社:0, （中）:1, （後）:2, （合）:3
            vData = ModExcel.getItemData(szFnameSjis, "hojin")
            ExSheet.Cells(49, "AU") = Left(vData, 1)

            '４）資本金額
            vData = ModExcel.getItemData(szFnameSjis, "sihonkin")
            'もしカンマがあったら、消す。
            vData = vData.Replace(",", "")
            ' The value is padded to 10 characters with spaces, like the other amounts.
            vData = vData.PadLeft(10, " ")
            '１行にひとつひとつ入れる。
            SetStrColKingaku(ExSheet, vData, "BP", 49)

            '法人番号 10/10 2018以降
            vData = ModExcel.getItemData(szFnameSjis, "hojinNo")
            ' The merge is done before the 13-digit number is written, starting at DT49 with a
            ' step of four columns.
            ExSheet.range("FP49:FR50").Merge()
            SetStrCol(ExSheet, vData, "DT", 49, 0, 13)

            CrntRow = 52
            Dim iKRow As Integer = 55
            'フリガナ 2行
            vData = ModExcel.getItemData(szFnameSjis, "corpKana")
            ' When bgKani is set, the corporate-type part is taken off the reading before it is
            ' written.
            If bgKani Then
                vData = ModString.商号フリガナを法人種別を取って取得(vData)
            End If
            ' Twenty characters go on row 52 and the next twenty on row 55, seven columns apart;
            ' characters past the fortieth are dropped.
            SetStrCol(ExSheet, vData, "AU", CrntRow, iKRow, 20, 7)

            CrntRow = 58
            iKRow = 61
            vData = ModExcel.getItemData(szFnameSjis, "corpName")
            If bgKani Then
                vData = ModString.商号を略称で取得(vData)
            End If
            SetStrCol(ExSheet, vData, "AU", CrntRow, iKRow, 20, 7)

            CrntRow = 64
            iKRow = 0
            'フリガナ
            vData = ModExcel.getItemData(szFnameSjis, "daiKana")
            SetStrCol(ExSheet, vData, "AU", CrntRow, iKRow, 20, 7)

            CrntRow = 67
            iKRow = 0
            vData = ModExcel.getItemData(szFnameSjis, "daiName")
            ' The name takes at most ten characters on a single row, so an eleventh character is
            ' dropped.
            SetStrCol(ExSheet, vData, "AU", CrntRow, iKRow, 10, 7)

            CrntRow = 70
            iKRow = 0
            vData = ModExcel.getItemData(szFnameSjis, "sikucode")
            SetStrCol(ExSheet, vData, "AU", CrntRow, iKRow, 5, 4)

            'アドレス
            CrntRow = 73
            iKRow = 76
            vData = ModExcel.getItemData(szFnameSjis, "adr")
            SetStrCol(ExSheet, vData, "AU", CrntRow, iKRow, 20, 7)

            CrntRow = 79
            iKRow = 0
            vData = ModExcel.getItemData(szFnameSjis, "yubin")
            SetStrCol(ExSheet, vData, "AU", CrntRow, iKRow, 3, 4)
            ' The first 3 characters go to AU, and the text after the fourth character goes to BI.
            ' For example, "123-4567" gives "123" and "4567". A value shorter than 5 characters
            ' leaves BI blank.
            vData = Mid(vData, 5)
            SetStrCol(ExSheet, vData, "BI", CrntRow, iKRow, 4, 4)

            CrntRow = 79
            iKRow = 0
            vData = ModExcel.getItemData(szFnameSjis, "tel")
            ' Up to 13 characters of the phone number go one per cell from DF79, four columns
            ' apart.
            SetStrCol(ExSheet, vData, "DF", CrntRow, iKRow, 13, 4)

            '建設業 (申請)
            建設業ExOut(ExSheet, szFnameSjis, 0, 84)
            建設業ExOut(ExSheet, szFnameSjis, 1, 87)

            ' A nonzero offset shifts every row written from here on; 青森県 uses -1, so for example
            ' the equity amount moves from row 99 to 98.
            Dim iAdd As Integer = 0

            Select Case szgTodo

                Case "青森県"
                    iAdd = -1
                Case "広島県"
                    '被合併企業が複数ある場合の、２件目以降をはみだし
                    ExSheet.cells(94, "DM").Value = szgCorp
                Case "三重県"
                    '被合併企業が複数ある場合の、２件目以降をはみだし
                    ExSheet.cells(93, "DH").Value = szgCorp
            End Select
            ' bgKani switches the item names to the P1_/P3_ keys; the cell positions stay the
            ' same.
            If bgKani Then
                CrntItem = "P3_自己資本額"
            Else
                CrntItem = "jikosihon"
            End If
            vData = ModExcel.getItemData(szFnameSjis, CrntItem)
            vData = vData.Replace(",", "")
            vData = vData.PadLeft(10, " ")
            ' The amount is right-aligned in ten characters, so its last digit always lands in the
            ' same cell whatever its length.
            SetStrColKingaku(ExSheet, vData, "AU", 99 + iAdd)
            vData = ModExcel.getItemData(szFnameSjis, "jikosihonHeikin")
            If vData.Length > 0 Then
                ' Only the first character of the average flag is written.
                ExSheet.cells(99 + iAdd, "CW").Value = vData.Substring(0, 1)
            End If

            If bgKani Then
                CrntItem = "P1_自己資本当期"
            Else
                CrntItem = "jikosihonKijyun"
            End If
            vData = ModExcel.getItemData(szFnameSjis, CrntItem)
            vData = vData.Replace(",", "")
            vData = vData.PadLeft(10, " ")
            ' These ten-character amounts use a plain three-column step with no gap for
            ' separators, unlike SetStrColKingaku.
            SetStrCol(ExSheet, vData, "ES", 99 + iAdd, 0, 10, 3)
            If bgKani Then
                CrntItem = "P1_自己資本前期"
            Else
                CrntItem = "jikosihonPre"
            End If
            vData = ModExcel.getItemData(szFnameSjis, CrntItem)
            vData = vData.Replace(",", "")
            vData = vData.PadLeft(10, " ")
            SetStrCol(ExSheet, vData, "ES", 103 + iAdd, 0, 10, 3)

            If bgKani Then
                CrntItem = "P3_利益額"
            Else
                CrntItem = "rieki"
            End If
            vData = ModExcel.getItemData(szFnameSjis, CrntItem)
            vData = vData.Replace(",", "")
            vData = vData.PadLeft(10, " ")
            SetStrColKingaku(ExSheet, vData, "AU", 109 + iAdd)

            vData = ModExcel.getItemData(szFnameSjis, "eigyoRiekiToki")
            vData = vData.Replace(",", "")
            vData = vData.PadLeft(10, " ")
            SetStrCol(ExSheet, vData, "CR", 116 + iAdd, 0, 10, 3)
            vData = ModExcel.getItemData(szFnameSjis, "eigyoRiekiPre")
            vData = vData.Replace(",", "")
            vData = vData.PadLeft(10, " ")
            SetStrCol(ExSheet, vData, "ES", 116 + iAdd, 0, 10, 3)

            vData = ModExcel.getItemData(szFnameSjis, "genkaToki")
            vData = vData.Replace(",", "")
            vData = vData.PadLeft(10, " ")
            SetStrCol(ExSheet, vData, "CR", 120 + iAdd, 0, 10, 3)
            vData = ModExcel.getItemData(szFnameSjis, "genkaPre")
            vData = vData.Replace(",", "")
            vData = vData.PadLeft(10, " ")
            SetStrCol(ExSheet, vData, "ES", 120 + iAdd, 0, 10, 3)

            '６）技術職員人数
            vData = ModExcel.getItemData(szFnameSjis, "shokuin")
            vData = vData.Replace(",", "")
            ' Right-aligned in six positions so that SetStrColNinzu can place the gap for the
            ' thousands separator.
            vData = vData.PadLeft(6, " ")
            '１行にひとつひとつ入れる。
            SetStrColNinzu(ExSheet, vData, "AU", 127 + iAdd)

            '（両）分析センターNo
            vData = ModExcel.getItemData(szFnameSjis, "bunsekiNo")
            vData = vData.Replace(",", "")
            ' The analysis-centre number is zero-padded, so "123" becomes "000123".
            vData = vData.PadLeft(6, "0")
            SetStrCol(ExSheet, vData, "AU", 133 + iAdd, 0, 6)

            '（両）分析センター名 なぜか行が違う
            vData = ModExcel.getItemData(szFnameSjis, "bunsekiName")
            ' 愛知県 and 奈良県 write the name at fixed cells without the iAdd shift; other regions
            ' merge CG:GB over two rows first.
            Select Case szgTodo
                Case "愛知県"
                    ExSheet.cells(133, "CD").Value = vData
                Case "奈良県"
                    ExSheet.cells(132, "CD").Value = vData
                Case Else
                    ExSheet.range("CG" & CStr(133 + iAdd) & ":GB" & CStr(134 + iAdd)).Merge()
                    ExSheet.cells(133 + iAdd, "CG").Value = vData
            End Select

            '（両）経登録者届日
            CrntRow = 153
            vData = ModExcel.getItemData(szFnameSjis, "tuchiNo")
            ' An empty notice number leaves the cell as the template has it.
            If vData.Length > 0 Then
                Select Case szgTodo
                    Case "愛知県"
                        ExSheet.cells(153, "AL").Value = vData
                    Case Else
                        ExSheet.cells(CrntRow + iAdd, "B").Value = "第　" + vData + "　号"
                End Select
            End If
            vData = ModExcel.getItemData(szFnameSjis, "tuchiDate")
            ' Only text that IsDate accepts is written; the 愛知県 branch splits it into era year,
            ' month and day cells like row 9.
            If IsDate(vData) Then
                Select Case szgTodo
                    Case "愛知県"
                        vDate = CType(vData, Date)
                        vDate = CType(vData, Date)
                        iExRow = 153
                        ExSheet.Cells(iExRow, "DY") = vDate.ToString("yy", cultureInfoJp)
                        ExSheet.Cells(iExRow, "EJ") = vDate.ToString("MM", cultureInfoJp)
                        ExSheet.Cells(iExRow, "EU") = vDate.ToString("dd", cultureInfoJp)

                    Case Else
                        ExSheet.cells(CrntRow + iAdd, "CQ").Value = getWareki(vData, 1)
                End Select
            End If

            vData = ModExcel.getItemData(szFnameSjis, "saisin")
            ' The block is merged and the "<br>" markers become line breaks, so multi-line text
            ' shows inside one centred cell.
            ExSheet.range("B" & CStr(155 + iAdd) & ":CP" & CStr(159 + iAdd)).Merge()
            ExSheet.cells(155 + iAdd, "B").Value = vData.Replace("<br>", vbCrLf)
            ExSheet.range("B" & CStr(155 + iAdd)).HorizontalAlignment = xlCenter  '中央揃え

            vData = ModExcel.getItemData(szFnameSjis, "saisinRiyu")
            ExSheet.range("CQ" & CStr(155 + iAdd) & ":GE" & CStr(159 + iAdd)).Merge()
            ExSheet.cells(155 + iAdd, "CQ").Value = vData.Replace("<br>", vbCrLf)
            ExSheet.range("CQ" & CStr(155 + iAdd)).HorizontalAlignment = xlCenter  '中央揃え

            Select Case szgTodo
                Case "愛知県"
                    vData = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    ExSheet.cells(170, "L").Value = vData
                    vData = ModExcel.getItemData(szFnameSjis, "tantoName")
                    ExSheet.cells(170, "BV").Value = vData
                    vData = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    ExSheet.cells(170, "EL").Value = vData
                    vData = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    ExSheet.cells(172, "W").Value = vData

                Case Else
                    vData = ModExcel.getItemData(szFnameSjis, "tantoBusho")
                    ' Outside 愛知県, each contact field is written into a merged range with its own
                    ' start column.
                    ExSheet.range("O170:BF170").Merge()
                    ExSheet.cells(170, "O").Value = vData
                    vData = ModExcel.getItemData(szFnameSjis, "tantoName")
                    ExSheet.range("CC170:DQ170").Merge()
                    ExSheet.cells(170, "CC").Value = vData
                    vData = ModExcel.getItemData(szFnameSjis, "tantoTel")
                    ExSheet.range("EN170:GC170").Merge()
                    ExSheet.cells(170, "EN").Value = vData
                    vData = ModExcel.getItemData(szFnameSjis, "tantoFax")
                    ExSheet.range("Y172:BF172").Merge()
                    ExSheet.cells(172, "Y").Value = vData
            End Select

            ' Only a shown Excel is left running. When bVisible is False, or the item file is
            ' missing, the window stays hidden.
            If bVisible Then
                ExSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Any failure while filling quits Excel here and shows the same message as the entry
            ' routine.
            QuitExcel(objExcel)
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    Private Sub Delete打消線千葉(ByRef sheet As Object)
        Dim strName As String
        For Each objShp In sheet.Shapes
            strName = objShp.Name
            If strName = "Line 7" Or strName = "Line 8" Or strName = "Line 9" Or strName = "Line 10" Then
                objShp.Delete()
            End If
        Next
    End Sub
    Private Sub Delete打消線神奈川(ByRef sheet As Object)
        Dim strName As String
        For Each objShp In sheet.Shapes
            strName = objShp.Name
            ' The listed connector names fall through to the delete; every other shape is skipped
            ' by Continue For.
            Select Case strName
                Case "直線コネクタ 6", "直線コネクタ 7", "直線コネクタ 8", "直線コネクタ 10"
                Case "直線コネクタ 20"
                Case "直線コネクタ 11", "直線コネクタ 21", "直線コネクタ 14", "直線コネクタ 17"
                Case "直線コネクタ 16"
                Case Else
                    Continue For
            End Select
            objShp.Delete()
        Next
    End Sub
    ''' <summary>
    ''' Deletes the connector shapes numbered 5 to 9 by exact name.
    ''' </summary>
    Private Sub Delete打消線佐賀(ByRef sheet As Object)
        Dim strName As String
        For Each objShp In sheet.Shapes
            strName = objShp.Name
            If strName = "直線コネクタ 5" Or strName = "直線コネクタ 6" Or strName = "直線コネクタ 7" Or strName = "直線コネクタ 8" Or strName = "直線コネクタ 9" Then
                objShp.Delete()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes one row of 29 marks. Item r{row}c{i} for i from 0 to 28 goes to the column 4*i to the
    ''' right of AU on exRow. Only the first character is written, and an empty item leaves its cell
    ''' unchanged.
    ''' </summary>
    Private Sub 建設業ExOut(ByRef sheet As Object, _
                                 ByVal szFnameSjis As String, _
                                 ByVal row As Integer, _
                                 ByVal exRow As Integer)
        Dim iCol As Integer = 0
        Dim vData As String = ""
        Dim CrntItem As String = ""
        Dim CrntCol As String = ""
        Dim szBaseCol As String = ""

        szBaseCol = "AU"

        With sheet
            For iCol = 0 To 28
                ' Trim removes the leading space that string conversion of a number can give, so
                ' row 0, column 5 is looked up as "r0c5".
                CrntItem = "r" & Trim(row) & "c" & Trim(iCol)
                vData = ModExcel.getItemData(szFnameSjis, CrntItem)
                CrntCol = ModExcel.GetSzCol(szBaseCol, iCol * 4)
                If vData.Length > 0 Then
                    .cells(exRow, CrntCol).Value = vData.Substring(0, 1)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes a six-character head count one character per cell. An extra column after the third
    ''' character leaves room for the thousands separator, so the offsets are 0, 4, 8, 13, 17, 21.
    ''' </summary>
    Private Sub SetStrColNinzu(ByRef sheet As Object, _
                           ByVal szStr As String, _
                           ByVal szCol As String, _
                           ByVal iRow As Long)
        Dim iChar As Integer = 0
        Dim szChar As String = ""
        Dim szCrntCol As String = ""
        Dim iColNum As Integer = 0
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iColNum = 0
            For iChar = 0 To 5
                If szStr.Length >= iChar Then
                    szChar = szStr.Substring(iChar, 1)
                Else
                    szChar = ""
                End If
                szCrntCol = ModExcel.GetSzCol(szCol, iColNum)
                .cells(iRow, szCrntCol).Value = szChar
                ' For example, "  9288" puts the blanks and "9" before the gap and "288" after it,
                ' so the cells read as 9,288.
                If iChar = 2 Then '３文字目は、強制的プラス 9288->9,288
                    iColNum = iColNum + 5
                Else
                    iColNum = iColNum + 4
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes a ten-character amount one character per cell. An extra column follows characters 0,
    ''' 3 and 6, so the ten cells match the grouping 1,234,567,890.
    ''' </summary>
    Private Sub SetStrColKingaku(ByRef sheet As Object, _
                           ByVal szStr As String, _
                           ByVal szCol As String, _
                           ByVal iRow As Long)
        Dim iChar As Integer = 0
        Dim szChar As String = ""
        Dim szCrntCol As String = ""
        Dim iColNum As Integer = 0
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iColNum = 0
            For iChar = 0 To 9
                If szStr.Length >= iChar Then
                    szChar = szStr.Substring(iChar, 1)
                Else
                    szChar = ""
                End If
                szCrntCol = ModExcel.GetSzCol(szCol, iColNum)
                .cells(iRow, szCrntCol).Value = szChar
                ' The offsets come to 0, 5, 9, 13, 18, 22, 26, 31, 35, 39. A padded "   1234567"
                ' therefore puts "1" at offset 13 and "7" at offset 39.
                Select Case iChar
                    Case 0, 3, 6
                        iColNum = iColNum + 5
                    Case Else
                        iColNum = iColNum + 4
                End Select
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes a review date as era name in AU and two-digit year, month and day at BB, BM and BX.
    ''' It does nothing when isYukoDate rejects the text, or when the converted text is shorter than
    ''' two characters.
    ''' </summary>
    Private Sub SetStrColDate審査基準日(ByRef sheet As Object, _
                                     ByVal szStr As String, _
                                     ByVal iRow As Long)
        Dim i As Integer = 0
        Dim strRow As String
        Dim strGengou As String = ""
        Dim strYear As String = ""
        Dim strMonth As String = ""
        Dim strDate As String = ""
        If ModExcel.isYukoDate(szStr) Then
            If IsDate(szStr) Then
                szStr = getWarekiNoSpace(CType(szStr, Date))
            End If
            If szStr.Length < 2 Then
                Exit Sub
            End If
            strRow = "AU" & Trim(CStr(iRow))
            ' The first two characters are taken as the era name, so the era string must start
            ' with it.
            sheet.Range(strRow).Value = szStr.Substring(0, 2)
            szStr = Trim(szStr)
            ' Only 平成 and 令和 are removed here; any other era name stays in front of the year text.
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            ' InStr is 1-based. Substring(0, i-1) takes the text before the marker, and
            ' Substring(i) keeps the text after it. For "5年4月1日", this gives year "05" and leaves
            ' "4月1日".
            i = InStr(szStr, "年")
            If i > 0 Then
                strYear = szStr.Substring(0, i - 1)
                strYear = Trim(strYear)
                strYear = strYear.PadLeft(2, "0")
                ' If a marker is missing, its part stays blank and the next search runs on the
                ' text that is left.
                szStr = szStr.Substring(i)
            End If

            i = InStr(szStr, "月")
            If i > 0 Then
                strMonth = szStr.Substring(0, i - 1)
                strMonth = Trim(strMonth)
                strMonth = strMonth.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If

            i = InStr(szStr, "日")
            If i > 0 Then
                strDate = szStr.Substring(0, i - 1)
                strDate = Trim(strDate)
                strDate = strDate.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If
            SetStrCol(sheet, strYear, "BB", iRow, 0, 2)
            SetStrCol(sheet, strMonth, "BM", iRow, 0, 2)
            SetStrCol(sheet, strDate, "BX", iRow, 0, 2)
        End If
    End Sub

    ''' <summary>
    ''' Same parsing as the review-date writer, but for licence dates: era name in EL, and year,
    ''' month and day at ES, FD and FO on the given row.
    ''' </summary>
    Private Sub SetStrColDate(ByRef sheet As Object, _
                                         ByVal szStr As String, _
                                         ByVal iRow As Long)
        Dim i As Integer = 0
        Dim strRow As String
        Dim strGengou As String = ""
        Dim strYear As String = ""
        Dim strMonth As String = ""
        Dim strDate As String = ""
        If ModExcel.isYukoDate(szStr) Then
            If IsDate(szStr) Then
                szStr = getWarekiNoSpace(CType(szStr, Date))
            End If
            If szStr.Length < 2 Then
                Exit Sub
            End If
            strRow = "EL" & Trim(CStr(iRow))
            '元号
            sheet.Range(strRow).Value = szStr.Substring(0, 2)
            szStr = Trim(szStr)
            ' Four era names are removed here, so older licence dates also leave only the year
            ' digits before "年".
            szStr = szStr.Replace("明治", "")
            szStr = szStr.Replace("昭和", "")
            szStr = szStr.Replace("平成", "")
            szStr = szStr.Replace("令和", "")
            szStr = Trim(szStr)

            i = InStr(szStr, "年")
            If i > 0 Then
                strYear = szStr.Substring(0, i - 1)
                strYear = Trim(strYear)
                strYear = strYear.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If

            i = InStr(szStr, "月")
            If i > 0 Then
                strMonth = szStr.Substring(0, i - 1)
                strMonth = Trim(strMonth)
                strMonth = strMonth.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If

            i = InStr(szStr, "日")
            If i > 0 Then
                strDate = szStr.Substring(0, i - 1)
                strDate = Trim(strDate)
                strDate = strDate.PadLeft(2, "0")
                szStr = szStr.Substring(i)
            End If
            SetStrCol(sheet, strYear, "ES", iRow, 0, 2)
            SetStrCol(sheet, strMonth, "FD", iRow, 0, 2)
            SetStrCol(sheet, strDate, "FO", iRow, 0, 2)
        End If
    End Sub
    ''' <summary>
    ''' Writes up to iColNum characters one per cell from szCol on iRow1, moving iColStep columns
    ''' each time. Cells past the end of the string are set blank, which clears the template. With
    ''' bMsg set, each address is shown in a message box.
    ''' </summary>
    Private Sub SetStrCol(ByRef sheet As Object, _
                      ByVal szStr As String, _
                      ByVal szCol As String, _
                      ByVal iRow1 As Long, _
                      ByVal iRow2 As Long, _
                      ByVal iColNum As Long, _
                      Optional ByVal iColStep As Long = 4, _
                      Optional ByVal bMsg As Boolean = False)
        Dim iCol As Long = 0
        Dim iChar As String = ""
        Dim szCrntCol As String = ""

        With sheet
            For iCol = 1 To iColNum
                ' Mid is 1-based, so character iCol goes to offset (iCol-1)*iColStep. With step 7,
                ' the third character lands 14 columns right of szCol.
                If Len(szStr) >= iCol Then
                    iChar = Mid(szStr, iCol, 1)
                Else
                    iChar = ""
                End If
                szCrntCol = ModExcel.GetSzCol(szCol, (iCol - 1) * iColStep) & Trim(CStr(iRow1))
                If bMsg Then
                    MsgBox("SetStrCol() szRange=" & szCrntCol)
                End If
                .Range(szCrntCol).Value = iChar
            Next
        End With

        ' A nonzero iRow2 puts characters iColNum+1 to 2*iColNum under the same columns on the
        ' second row. With iColNum 20, the 21st character goes under the first.
        If iRow2 <> 0 Then
            With sheet
                For iCol = 1 To iColNum
                    If Len(szStr) >= iCol + iColNum Then
                        iChar = Mid(szStr, iCol + iColNum, 1)
                    Else
                        iChar = ""
                    End If
                    szCrntCol = ModExcel.GetSzCol(szCol, (iCol - 1) * iColStep) & Trim(CStr(iRow2))
                    If bMsg Then
                        MsgBox("SetStrCol() szRange=" & szCrntCol)
                    End If
                    .Range(szCrntCol).Value = iChar
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Strikes through the cells from szRange1 to szRange2 with two horizontal lines, 2 points
    ''' above and 2 points below the vertical middle of szRange1.
    ''' </summary>
    Private Sub Add二重線(ByRef sheet As Object, _
                          ByVal szRange1 As String, _
                          ByVal szRange2 As String)
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0
        Dim x3 As Integer = 0
        Dim x4 As Integer = 0
        Dim y3 As Integer = 0
        Dim y4 As Integer = 0

        '始点と終点を出す。
        With sheet
            x1 = .Range(szRange1).Left
            y1 = .Range(szRange1).Top
            ' This is the width, from the left edge of the first cell to the right edge of the
            ' second cell.
            x2 = .Range(szRange2).Left + .Range(szRange2).Width - x1
            y2 = .Range(szRange1).Height
        End With

        x3 = x1
        x4 = x1 + x2
        ' For a cell with top 100 and height 20, the two lines are drawn at y 108 and 112.
        y3 = y1 + y2 / 2 - 2
        y4 = y1 + y2 / 2 + 2
        drawLineExe(sheet, x3, y3, x4, y3)
        drawLineExe(sheet, x3, y4, x4, y4)

    End Sub

    ''' <summary>
    ''' Lines are only added when ModMain.bgPrintImage is set; otherwise no strike-through is drawn.
    ''' </summary>
    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        If ModMain.bgPrintImage Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0) 'BLACK
                ' Each line gets the name KCSHAPE plus the next counter value, so with the counter
                ' at 4 the line is named "KCSHAPE5". The counter is then raised, which keeps the
                ' names unique.
                .Name = "KCSHAPE" & Trim(Str(ModMain.igKousinShpNum + 1)) 'アプデのため
                .Line.Visible = True
            End With
            ModMain.igKousinShpNum = ModMain.igKousinShpNum + 1 'アプデのため
        End If

    End Sub
End Module
