' Fills the other-review-items worksheet of an already open Excel workbook, or passes the whole
' job to a prefecture-specific routine and returns. FenvovexEtcExOutH27 first picks the sheet name
' from igSeibikyoku and szgTodo. It then reads each value by key from tempSjis.txt in the temp
' folder through getItemData and writes it to cells at set rows plus a per-prefecture offset,
' using the P4_ key set when bgKani is set. Dates become era text through getWareki; the era
' either goes into its own cell or is marked by double lines drawn by Add二重線 through drawLineExe.
' Amounts and counts are spread one character per cell by SetStrColKingaku and SetStrColNum, whose
' column gaps follow thousands grouping, and every drawn line advances the shared counter
' igKousinShpNum.
Imports System.Globalization
'**********************************************************************************
'*　　　　H27年度送信
'**********************************************************************************
Module ModEtcH27
    ''' <summary>
    ''' Module-level, and only some branches reassign it. Each call starts from this default, so a
    ''' bureau or prefecture with no matching case uses it.
    ''' </summary>
    Dim szgSheetNameOrg As String = "様式第二十五号の十一・別紙三"   'シートの指定

    '**********************************************************************************
    '*　機能：経審（NICE、その他）エクセル出力（H27年度送信用）
    '*　戻値：なし
    '*　引数：ByREF objExcel	: 取引先一覧表のシート
    '*　　　：bVisible		: True = 出力結果を表示する
    '**********************************************************************************
    Public Sub FenvovexEtcExOutH27(ByRef objExcel As Object, ByVal bVisible As Boolean)

        '改正対応-----------------------------------------------------------------------

        szgSheetNameOrg = "様式第二十五号の十一・別紙三"   'シートの指定
        ' The bureau code chooses between the regional table, the prefecture table and a single
        ' sheet name for SEIBIKYOKU_KKS. A code matching none of these keeps the default set just
        ' above.
        Select Case igSeibikyoku
            Case SEIBIKYOKU_KKS
                '北海道地方
                szgSheetNameOrg = "別紙三"   'シートの指定
            Case SEIBIKYOKU_CHIHO  '***東北地方 2020/11/24 -->
                ' Under a regional bureau szgTodo holds a region name rather than a prefecture; a
                ' region not listed here keeps the default sheet name.
                Select Case szgTodo
                    Case "関東地方"
                        szgSheetNameOrg = "様式第二十五号の十一・別紙三"   'シートの指定
                    Case "北海道地方", "四国地方", "近畿地方"
                        szgSheetNameOrg = "その他の審査項目"   'シートの指定
                    Case "中部地方"
                        szgSheetNameOrg = "別紙三　その他の審査項目"   'シートの指定
                    Case "中国地方"
                        szgSheetNameOrg = "改正後"   'シートの指定
                    Case "九州地方"
                        szgSheetNameOrg = "別紙3"   'シートの指定
                End Select
            ' Prefectures handed to their own routine return from there, and nothing below runs
            ' for them. Those that only set a sheet name fall through to the shared writing below.
            ' An unlisted one keeps the default sheet name set above.
            Case SEIBIKYOKU_TODO  '***関東地方 2021/04/06 -->
                Select Case szgTodo
                    Case "北海道"
                        Call ModEtcR0501Hokkaido.FenvovexEtcExOutR0501Hokkaido(objExcel, bVisible)
                        Exit Sub
                    Case "栃木県"
                        Call ModEtcH28Tochigi.FenvovexEtcExOutH28Tochigi(objExcel, bVisible)
                        Exit Sub
                    Case "長野県"
                        Call ModEtcNagano.FenvovexEtcExOutNagano(objExcel, bVisible)
                        Exit Sub
                    Case "徳島県"
                        Call ModEtcH28Tokushima.FenvovexEtcExOutH28Tokushima(objExcel, bVisible)
                        Exit Sub
                    Case "富山県"   'H31.4/1よりその他項目表
                        szgSheetNameOrg = "別紙三"   'シートの指定
                    Case "神奈川県"   'R2/4/1よりその他項目表
                        szgSheetNameOrg = "その他の審査項目（社会性等）"
                    Case "山形県"   'R3.4/1よりその他項目表
                        szgSheetNameOrg = "別紙三"   'シートの指定
                    Case "岩手県", "石川県"
                        szgSheetNameOrg = "その他の審査項目"   'シートの指定
                    Case "愛媛県"
                        szgSheetNameOrg = "改正後"   'シートの指定
                    Case "和歌山県"
                        Call ModEtcR0501Wakayama.FenvovexEtcExOutR0501Wakayama(objExcel, bVisible)
                        Exit Sub
                    Case "鳥取県"
                        szgSheetNameOrg = "20004帳票"   'シートの指定
                    Case "三重県"
                        Call ModEtcR0501Mie.FenvovexEtcExOutR0501Mie(objExcel, bVisible)
                        Exit Sub
                    Case "静岡県"
                        Call ModEtcR0501Sizuoka.FenvovexEtcExOutR0501Sizuoka(objExcel, bVisible)
                        Exit Sub
                    Case "広島県"
                        Call ModEtcR0501Hirosima.FenvovexEtcExOutR0501Hirosima(objExcel, bVisible)
                        Exit Sub
                    Case "茨城県"
                        Call ModEtcR0501Ibaraki.FenvovexEtcExOutR0501Ibaraki(objExcel, bVisible)
                        Exit Sub
                    Case "長崎県", "鹿児島県"
                        Call ModEtcR0501nagasaki.FenvovexEtcExOutR0501Nagasaki(objExcel, bVisible)
                        Exit Sub
                    ' All of these prefectures share one routine and so one output layout. Select
                    ' Case takes the first matching Case, so a name placed here and in an earlier
                    ' Case would only ever reach the earlier one.
                    Case "青森県", "秋田県", "宮城県", "福島県", "群馬県", "千葉県",
                    "東京都", "埼玉県", "山梨県", "新潟県", "愛知県", "福井県",
                    "岐阜県", "京都府", "大阪府", "兵庫県", "奈良県", "滋賀県",
                    "岡山県", "島根県", "高知県", "香川県", "宮崎県", "大分県"
                        Call ModEtcR0501.FenvovexEtcExOutR0501(objExcel, bVisible)
                        Exit Sub
                    Case "山口県"
                        Call ModEtcR0501Yamaguchi.FenvovexEtcExOutR0501Yamaguchi(objExcel, bVisible)
                        Exit Sub
                    Case "福岡県"
                        Call ModEtcR0501Fukuoka.FenvovexEtcExOutR0501Fukuoka(objExcel, bVisible)
                        Exit Sub
                    Case "佐賀県"
                        Call ModEtcR0501Saga.FenvovexEtcExOutR0501Saga(objExcel, bVisible)
                        Exit Sub
                    Case "沖縄県"
                        Call ModEtcR0501Okinawa.FenvovexEtcExOutR0501Okinawa(objExcel, bVisible)
                        Exit Sub
                End Select

            '***東北地方 <-- 2020/11/24
        End Select

        '一時ファイル設定
        Dim szSjisPath As String = GetTmpFolder()
        ' The result of this call is not assigned back, so it must add the separator to szSjisPath
        ' in place before the file name is joined on.
        AppendBackslash(szSjisPath)
        szSjisPath = szSjisPath & "tempSjis.txt"

        ' Every value written below comes from this file. When it is missing the routine stops
        ' before any sheet is looked up or changed.
        If System.IO.File.Exists(szSjisPath) = False Then
            MsgBox("ファイルがありません（" & szSjisPath & "）", MsgBoxStyle.Information, "エクセル出力")
            Exit Sub
        End If

        Dim wsSheet As Object = Nothing      'シートオブジェクト

        Dim szTmp As String = ""
        Dim szKyuTuki As String = ""
        Dim szKoumoku As String = ""

        Dim iRow As Long = 0
        Dim iAddRow As Integer = 0

        ' 静岡県 moves the first block of rows down by one and every other name starts with no
        ' offset. For example, the 雇用保険 mark goes to row 11, or to row 12 for 静岡県.
        Select Case szgTodo
            Case "静岡県"
                iAddRow = 1
        End Select

        Try
            ' Looking up a sheet name the workbook lacks raises an error that ends in the Catch
            ' below. The sheet names chosen above must therefore match the template exactly.
            wsSheet = objExcel.sheets(szgSheetNameOrg)
            Call DeleteAddShape(wsSheet)

            wsSheet.select()

            '年号　***和暦***対応　H16.10.20
            Dim info As New CultureInfo("ja-JP", True)
            info.DateTimeFormat.Calendar = New JapaneseCalendar()

            '日付が和暦  H16/10/20
            Dim sNow As DateTime = Now

            ''県別***
            Select Case szgTodo
                ' The company name goes to a different cell for each prefecture. For 静岡県 the
                ' target range is merged first, so the name spans EP7 to GM7; names not listed get
                ' no company name from this routine.
                Case "千葉県"
                    wsSheet.Cells(111, "EZ") = szgCorp
                Case "静岡県"
                    ' MERGE THE CELL ep7:gm7
                    wsSheet.Range("EP7:GM7").MergeCells = True
                    wsSheet.Cells(7, "EP") = szgCorp
                Case "三重県"
                    wsSheet.Cells(4, "DZ") = "申請者 " & szgCorp
                Case "広島県"
                    wsSheet.Cells(6, "EL") = szgCorp
                Case "長崎県"
                    wsSheet.Cells(6, "FA") = szgCorp
            End Select

            '返還経緯 コメント-----------------------------------------------------------------------


            '社会適法性---------------------------------------------------------------

            '★B61
            '雇用保険（有／無）
            If bgKani Then
                ' With bgKani set, each item is read under its P4_ key, otherwise under the short
                ' romanized key. The same pairing repeats for nearly every item below.
                szKoumoku = "P4_雇用保険"
            Else
                szKoumoku = "koyoHoken"
            End If
            ' getItemData is given the same temp file path on every read and returns the value
            ' stored under szKoumoku.
            szTmp = getItemData(szSjisPath, szKoumoku)

            ' The six yes/no items sit three rows apart, from row 11 to row 26 plus the offset.
            ' getHokenResult turns each raw value into the text written in BQ.
            iRow = 11 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            ' The size is set after the value for every mark, so each one shows at 11 points
            ' whatever the template cell uses.
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★B70
            '健康保険（有／無）
            If bgKani Then
                szKoumoku = "P4_健康保険"
            Else
                szKoumoku = "kenkoHoken"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            iRow = 14 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★B78
            '厚生年金（有／無）
            If bgKani Then
                szKoumoku = "P4_厚生年金"
            Else
                szKoumoku = "koseNenkin"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            iRow = 17 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★B87
            '退職金共済制度（有／無）
            If bgKani Then
                szKoumoku = "P4_退職金共済制度"
            Else
                szKoumoku = "kentaikyo"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            iRow = 20 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★B95
            '（新設）建設業退職金制度（有／無）
            If bgKani Then
                szKoumoku = "P4_退職一時金制度"
            Else
                szKoumoku = "taishokuichiji"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            iRow = 23 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★B103
            '（新設）法定外労働災害補償制度（有／無）
            If bgKani Then
                szKoumoku = "P4_法定外労働災害補償制度"
            Else
                szKoumoku = "houteigai"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            iRow = 26 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11


            ''営業年数

            iRow = 32 + iAddRow '年数を編集

            '○W12
            '営業年数（整数3桁以内）
            If bgKani Then
                szKoumoku = "P4_営業年数"
            Else
                szKoumoku = "eigyoNensu"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            '空白セット --> 20040611
            szTmp = szTmp.Replace(",", "")
            ' Commas are stripped and the figure is right-aligned to three characters before
            ' SetStrCol spreads it, so "12" becomes " 12" and a four-digit value passes through
            ' unpadded.
            szTmp = szTmp.PadLeft(3, " "c)
            Call SetStrCol(wsSheet, szTmp, "BQ", iRow, 0, 3, 4)


            '○DA12　DG12　日付入り
            iRow = 32 + iAddRow

            '年号入り
            Dim bNengou As Boolean = False
            ' bNengou is passed to Add二重線 as bNumRow3. For these four prefectures it makes the gap
            ' between the era positions half as large again.
            Select Case szgTodo
                Case "千葉県", "新潟県", "静岡県", "沖縄県"
                    '***年号入り
                    bNengou = True
            End Select

            '★CI88
            '開業年月
            szTmp = getItemData(szSjisPath, "hatuKyoka")
            ' The opening date is checked before conversion. An invalid or empty date leaves CT
            ' and the era marks untouched.
            If isYukoDate(szTmp) = True Then
                '***和暦***対応
                szTmp = getWareki(szTmp, 1)
                ' The converted text is expected to start with a two-character era name. The
                ' length guard keeps Substring(0, 2) from failing on shorter results.
                If szTmp.Length > 2 Then
                    '年号関連処理を追加  2002/07/19
                    Select Case szgTodo
                        Case "山形県"
                            'シートに年をセット
                            wsSheet.Range("CO32").value = szTmp.Substring(0, 2)
                            szTmp = szTmp.Substring(2)
                        Case "愛知県"
                            'シートに年をセット
                            Select Case szTmp.Substring(0, 2)
                                ' 愛知県 uses its own marking pattern: 昭和 gets a double line at
                                ' position 2, 平成 at position 0, and 令和 at both 0 and 2.
                                Case "昭和"
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 2, bNengou)
                                    szTmp = szTmp.Replace("昭和", "")
                                Case "平成"
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 0, bNengou)
                                    szTmp = szTmp.Replace("平成", "")
                                Case "令和"
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 0, bNengou)
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 2, bNengou)
                                    szTmp = szTmp.Replace("令和", "")
                            End Select
                        Case Else
                            ' By default the two positions other than the era's own are crossed
                            ' out: 昭和 keeps 0, 平成 keeps 1 and 令和 keeps 2. An era not listed here
                            ' gets no lines and stays inside the year text.
                            Select Case szTmp.Substring(0, 2)
                                Case "昭和"
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 1, bNengou)
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 2, bNengou)
                                    szTmp = szTmp.Replace("昭和", "")
                                Case "平成"
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 0, bNengou)
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 2, bNengou)
                                    szTmp = szTmp.Replace("平成", "")
                                Case "令和"
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 0, bNengou)
                                    Call Add二重線(wsSheet, "CO" & iRow, "CS" & iRow, 1, bNengou)
                                    szTmp = szTmp.Replace("令和", "")
                            End Select
                    End Select

                    ' Trim removes spaces left around the year once the era name has been cut
                    ' away, so CT receives just the year part.
                    szTmp = Trim(szTmp)
                    '年数
                    wsSheet.Cells(iRow, "CT") = szTmp
                End If
            End If

            '★CO89
            '休業年（数字4桁）
            '★CT89
            '休業月
            szTmp = getItemData(szSjisPath, "kyugyoNen")
            szKyuTuki = getItemData(szSjisPath, "kyugyoTuki")
            If szTmp.Length > 0 Or szKyuTuki.Length > 0 Then
                '***和暦***対応
                wsSheet.Cells(iRow, "DV") = szTmp + "　年　" + szKyuTuki + "　か月"
            End If

            '★FC89
            '休業理由
            szTmp = getItemData(szSjisPath, "kyugyoBiko")
            If szTmp.Length > 0 Then
                wsSheet.Cells(iRow, "FC") = szTmp
            End If

            '★B119
            '（新設）民事再生法（有／無）
            Select Case szgTodo
                ' The offset is recomputed here and applies from row 36 on: 沖縄県 moves down one row
                ' and 静岡県 two. For 沖縄県 the 民事再生法 mark lands in row 37 while the rows above were
                ' written with no shift; other names keep the offset set earlier.
                Case "沖縄県"
                    iAddRow = 1
                Case "静岡県"
                    iAddRow = 2
            End Select

            iRow = 36 + iAddRow
            If bgKani Then
                szKoumoku = "P4_民事再生法"
            Else
                szKoumoku = "minjiSaisei"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '民事再生法--申請
            szTmp = getItemData(szSjisPath, "minjiSaisei1")
            '***和暦***対応
            szTmp = getWareki(szTmp, 1)
            If isYukoDate(szTmp) = True Then
                If szTmp.Length > 2 Then
                    ' The era goes into its own cell, CO for this first date, and the remaining
                    ' year goes five columns to the right into CT. Only 平成 and 令和 are split off;
                    ' any other era stays inside the year text.
                    Select Case szTmp.Substring(0, 2)
                        Case "平成"
                            szTmp = szTmp.Replace("平成", "")
                            wsSheet.Cells(iRow, "CO") = "平成"
                        Case "令和"
                            szTmp = szTmp.Replace("令和", "")
                            wsSheet.Cells(iRow, "CO") = "令和"
                    End Select

                    szTmp = Trim(szTmp)
                    '年数
                    wsSheet.Cells(iRow, "CT") = szTmp
                End If
            End If

            '民事再生法--免責
            szTmp = getItemData(szSjisPath, "minjiSaisei2")
            '***和暦***対応
            szTmp = getWareki(szTmp, 1)
            If isYukoDate(szTmp) = True Then
                If szTmp.Length > 2 Then
                    ' Same layout as the first date, one block further right: the era goes in DV
                    ' and the year in EA.
                    Select Case szTmp.Substring(0, 2)
                        Case "平成"
                            szTmp = szTmp.Replace("平成", "")
                            wsSheet.Cells(iRow, "DV") = "平成"
                        Case "令和"
                            szTmp = szTmp.Replace("令和", "")
                            wsSheet.Cells(iRow, "DV") = "令和"
                    End Select

                    szTmp = Trim(szTmp)
                    '年数
                    wsSheet.Cells(iRow, "EA") = szTmp
                End If
            End If

            '民事再生法--閉鎖
            szTmp = getItemData(szSjisPath, "minjiSaisei3")
            '***和暦***対応
            szTmp = getWareki(szTmp, 1)
            If isYukoDate(szTmp) = True Then
                If szTmp.Length > 2 Then
                    ' Third date in the same pattern: the era goes in FC and the year in FH.
                    Select Case szTmp.Substring(0, 2)
                        Case "平成"
                            szTmp = szTmp.Replace("平成", "")
                            wsSheet.Cells(iRow, "FC") = "平成"
                        Case "令和"
                            szTmp = szTmp.Replace("令和", "")
                            wsSheet.Cells(iRow, "FC") = "令和"
                    End Select

                    szTmp = Trim(szTmp)
                    '年数
                    wsSheet.Cells(iRow, "FH") = szTmp
                End If
            End If

            '（新設）防災協定（有／無）
            If bgKani Then
                szKoumoku = "P4_防災協定有無"
            Else
                szKoumoku = "bosai"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            ' Rows 42, 48, 51 and 57 all carry the offset chosen for 沖縄県 and 静岡県 above.
            iRow = 42 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★B122
            '（新設）営業停止（有／無）
            If bgKani Then
                szKoumoku = "P4_営業停止"
            Else
                szKoumoku = "eigyoTeisi"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            iRow = 48 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★B125
            '（新設）指示処分（有／無）
            If bgKani Then
                szKoumoku = "P4_指示処分"
            Else
                szKoumoku = "sijiShobun"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            iRow = 51 + iAddRow
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★R128
            '（新設）監査受審状況
            If bgKani Then
                szKoumoku = "P4_監査受審状況"
            Else
                szKoumoku = "kansa"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            iRow = 57 + iAddRow
            ' The audit status goes through getKansaResult rather than the yes/no conversion used
            ' for the other marks.
            wsSheet.Cells(iRow, "BQ") = getKansaResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★AL136
            '（新設）一級経理事務士有資格者数（女：1人、男：2人）
            '★AL137
            '（新設）二級経理事務士有資格者数（女：1人、男：2人）
            '★AL138
            '（新設）経理（実務経験者）数
            If bgKani Then
                szKoumoku = "P4_一級経理事務士"
            Else
                szKoumoku = "konin"
            End If
            iRow = 60 + iAddRow
            szTmp = getItemData(szSjisPath, szKoumoku)
            '空白セット --> 20040611
            szTmp = szTmp.Replace(",", "")
            ' Each count is padded to four characters before SetStrColNinzu spreads it over the
            ' head-count cells.
            szTmp = szTmp.PadLeft(4, " "c)
            Call SetStrColNinzu(wsSheet, szTmp, "BQ", iRow)

            'H21.4.1変更  二級廃止
            If bgKani Then
                szKoumoku = "P4_二級経理事務士"
            Else
                szKoumoku = "nikyu"
            End If
            iRow = 63 + iAddRow
            szTmp = getItemData(szSjisPath, szKoumoku)
            '空白セット --> 20040611
            szTmp = szTmp.Replace(",", "")
            szTmp = szTmp.PadLeft(4, " "c)
            Call SetStrColNinzu(wsSheet, szTmp, "BQ", iRow)

            ' Research spending fills row 70 in three places: BQ through SetStrColKingaku, and DS
            ' and FG through SetStrCol. In bgKani mode all three read the same P4_研究開発費 key, so
            ' the three cells show the same figure.
            iRow = 70 + iAddRow
            '★M145
            '（新設）Ⅳ研究開発費合計
            If bgKani Then
                szKoumoku = "P4_研究開発費"
            Else
                szKoumoku = "kenkyuHekin"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            '空白セット --> 20040611
            szTmp = szTmp.Replace(",", "")
            ' The padding to exactly ten characters matters: SetStrColKingaku always reads ten
            ' positions.
            szTmp = szTmp.PadLeft(10, " "c)
            Call SetStrColKingaku(wsSheet, szTmp, "BQ", iRow)

            '★AO145
            '（新設）Ⅳ研究開発費基準該当額
            If bgKani Then
                szKoumoku = "P4_研究開発費"
            Else
                szKoumoku = "kenkyuKijyun"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            '空白セット --> 20040611
            szTmp = szTmp.Replace(",", "")
            szTmp = szTmp.PadLeft(10, " "c)
            Call SetStrCol(wsSheet, szTmp, "DS", iRow, 0, 10, 3)

            '新業法用
            '★FG154
            If bgKani Then
                szKoumoku = "P4_研究開発費"
            Else
                szKoumoku = "kenkyuPre"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            '空白セット --> 20040611
            szTmp = szTmp.Replace(",", "")
            szTmp = szTmp.PadLeft(10, " "c)
            Call SetStrCol(wsSheet, szTmp, "FG", iRow, 0, 10, 3)

            iRow = 77 + iAddRow
            '★AT162
            '（新設）Ⅵ建設機械台数
            If bgKani Then
                szKoumoku = "P4_建設機械台数"
            Else
                szKoumoku = "kikai"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            '空白セット --> 20040611
            szTmp = szTmp.Replace(",", "")
            ' The machine count is right-aligned to three places and written with the same
            ' SetStrCol arguments as the years of business.
            szTmp = szTmp.PadLeft(3, " "c)
            Call SetStrCol(wsSheet, szTmp, "BQ", iRow, 0, 3, 4)

            '★BE178
            iRow = 83 + iAddRow
            'ISO9001（有／無）
            If bgKani Then
                szKoumoku = "P4_ISO9001"
            Else
                szKoumoku = "iso9001"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            ' ISO9001 and ISO14001, at rows 83 and 86 plus the offset, use the same yes/no
            ' conversion as the insurance items.
            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★BE177
            iRow = 86 + iAddRow
            'ISO14001（有／無）
            If bgKani Then
                szKoumoku = "P4_ISO14001"
            Else
                szKoumoku = "iso14001"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            wsSheet.Cells(iRow, "BQ") = getHokenResult(szTmp)
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★BQ265
            iRow = 92 + iAddRow
            '(新設）19  若年技術職員継続的育成（有／無）
            If bgKani Then
                szKoumoku = "P4_若年技術職員継続的育成"
            Else
                szKoumoku = "jyakunenkeizoku"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)


            ' Both young-staff marks go through getJyakunenResult, and each one's underline is
            ' cleared along with setting the size.
            wsSheet.Cells(iRow, "BQ") = getJyakunenResult(szTmp)
            ' This clears any underline the template has on the cell.
            wsSheet.Range("BQ" & iRow).Font.Underline = xlUnderlineStyleNone  '下線設定
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '技術職員数　平均
            Dim iJyakunenA As Integer
            Dim iJyakunenB As Integer
            Dim iJyakunenC As Integer
            ' A, B and C stay 0 unless their text is numeric. An A of 0 later stops both
            ' percentages from being computed.
            iJyakunenA = 0
            iJyakunenB = 0
            iJyakunenC = 0

            '★CX98
            '技術職員数　A
            If bgKani Then
                szKoumoku = "P4_技術職員数A"
            Else
                szKoumoku = "jyakunenA"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            If IsNumeric(szTmp) = True Then
                ' CInt rounds numeric text with decimals to the nearest integer, ties to even. A
                ' value beyond the Integer range throws, and the Catch reports it.
                iJyakunenA = CInt(szTmp)
            End If

            ' The format is set to text before the value is written, so Excel keeps the string as
            ' read instead of converting it to a number.
            wsSheet.Range("CX" & iRow).NumberFormatLocal = "@" 'テキストにする
            wsSheet.Cells(iRow, "CX") = szTmp
            wsSheet.Range("CX" & iRow).Font.Underline = xlUnderlineStyleNone  '下線設定

            '★EE98
            '技術職員数　B
            If bgKani Then
                szKoumoku = "P4_技術職員数B"
            Else
                szKoumoku = "jyakunenB"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            If IsNumeric(szTmp) = True Then
                iJyakunenB = CInt(szTmp)
            End If

            wsSheet.Range("EE" & iRow).NumberFormatLocal = "@" 'テキストにする
            wsSheet.Cells(iRow, "EE") = szTmp
            wsSheet.Range("EE" & iRow).Font.Underline = xlUnderlineStyleNone  '下線設定

            '★HA98
            '高卒Ｂ3Aの5%）平均(4位以下)B.B./A(直近3期の各期）（小数点以下第2位、小数点以下第2位四捨五入）
            If bgKani Then
                szKoumoku = "P4_JYAKUNENBA"
            Else
                szKoumoku = "jyakunenBA"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            ' When no ratio is supplied it is computed as B over A in percent, truncated to one
            ' decimal. B = 2 and A = 30 give 0.0667 × 1000 = 66.7, floored to 66 and divided by 10
            ' to 6.6; the A > 0 test keeps the division off zero.
            If szTmp.Length = 0 And iJyakunenA > 0 Then
                '自動計算
                szTmp = Math.Floor((iJyakunenB / iJyakunenA) * 1000) / 10
                szTmp = dispNumKeta(szTmp, 1)
            End If

            ' FL receives the ratio as text, whether it was read from the file or computed.
            wsSheet.Range("FL" & iRow).NumberFormatLocal = "@" 'テキストにする
            wsSheet.Cells(iRow, "FL") = szTmp
            wsSheet.Range("FL" & iRow).Font.Underline = xlUnderlineStyleNone  '下線設定

            '★BQ271
            iRow = 96 + iAddRow
            '(新設）19  若年技術職員 新規育成（有／無）
            If bgKani Then
                szKoumoku = "P4_新規若年技術職員育成"
            Else
                szKoumoku = "jyakunensinki"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)

            wsSheet.Cells(iRow, "BQ") = getJyakunenResult(szTmp)
            wsSheet.Range("BQ" & iRow).Font.Underline = xlUnderlineStyleNone  '下線設定
            wsSheet.Cells(iRow, "BQ").font.size = 11

            '★BI271
            '技術職員数　C
            If bgKani Then
                szKoumoku = "P4_技術職員数C"
            Else
                szKoumoku = "jyakunenC"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            If IsNumeric(szTmp) = True Then
                iJyakunenC = CInt(szTmp)
            End If

            ' The C count uses column EE like B, but at row 96 rather than 92.
            wsSheet.Range("EE" & iRow).NumberFormatLocal = "@" 'テキストにする
            wsSheet.Cells(iRow, "EE") = szTmp
            wsSheet.Range("EE" & iRow).Font.Underline = xlUnderlineStyleNone  '下線設定

            '★HA271
            '高卒Ｂ3Aの5%）平均(4位以下)B.B./A(直近3期の各期）（小数点以下第2位、小数点以下第2位四捨五入）
            If bgKani Then
                szKoumoku = "P4_JYAKUNENCA"
            Else
                szKoumoku = "jyakunenCA"
            End If
            szTmp = getItemData(szSjisPath, szKoumoku)
            ' Same calculation with C over the same A: C = 1 and A = 4 give 0.25 × 1000 = 250,
            ' shown as 25. A zero C with a positive A yields 0.
            If szTmp.Length = 0 And iJyakunenA > 0 Then
                '自動計算
                szTmp = Math.Floor((iJyakunenC / iJyakunenA) * 1000) / 10
                szTmp = dispNumKeta(szTmp, 1)
            End If

            wsSheet.Range("FL" & iRow).NumberFormatLocal = "@" 'テキストにする
            wsSheet.Cells(iRow, "FL") = szTmp
            wsSheet.Range("FL" & iRow).Font.Underline = xlUnderlineStyleNone  '下線設定

            '★B337
            Select Case szgTodo
                ' The CPD block resets the offset to 0, so its rows 102 and 106 do not move for
                ' any prefecture. 愛知県 writes to AM, DM, CV and FK, the group below to AL, DH, CY
                ' and FL, and any other name writes no CPD values.
                Case "愛知県"
                    iAddRow = 0
                    iRow = 102 + iAddRow
                    '単位
                    szKoumoku = "CPDtani"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    ' The unit figure is eight places wide and every other CPD figure is six.
                    ' These keys are the same whatever bgKani is.
                    szTmp = szTmp.PadLeft(8, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "AM", iRow, 8)

                    iRow = 102 + iAddRow
                    szKoumoku = "CPDeng"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(6, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "DM", iRow, 6)

                    iRow = 106 + iAddRow
                    '下請点数　うち工学部門　国、県、独立行政法人
                    szKoumoku = "CPDginokoujyo"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(6, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "AM", iRow, 6)

                    iRow = 106 + iAddRow
                    '下請点数　うち工学部門　その他
                    szKoumoku = "CPDginonum"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(6, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "CV", iRow, 6)

                    iRow = 106 + iAddRow
                    '下請点数　その他の工事　国、県、独立行政法人
                    szKoumoku = "CPDkojyo"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(6, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "FK", iRow, 6)
                ' Same five values under the same keys as 愛知県, only placed in this template's
                ' columns.
                Case "近畿地方", "青森県", "宮城県", "福島県", "埼玉県", "茨城県",
                "千葉県", "神奈川県", "東京都", "群馬県", "山梨県", "岐阜県",
                "新潟県", "石川県", "三重県", "滋賀県", "京都府", "大阪府",
                "兵庫県", "和歌山県", "岡山県", "広島県", "香川県", "愛媛県",
                "奈良県", "高知県", "山口県", "福岡県", "長崎県", "大分県",
                "宮崎県", "鹿児島県"
                    iAddRow = 0
                    iRow = 102 + iAddRow
                    '単位
                    szKoumoku = "CPDtani"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(8, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "AL", iRow, 8)

                    iRow = 102 + iAddRow
                    szKoumoku = "CPDeng"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(6, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "DH", iRow, 6)

                    iRow = 106 + iAddRow
                    '下請点数　うち工学部門　国、県、独立行政法人
                    szKoumoku = "CPDginokoujyo"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(6, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "AL", iRow, 6)

                    iRow = 106 + iAddRow
                    '下請点数　うち工学部門　その他
                    szKoumoku = "CPDginonum"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(6, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "CY", iRow, 6)

                    iRow = 106 + iAddRow
                    '下請点数　その他の工事　国、県、独立行政法人
                    szKoumoku = "CPDkojyo"
                    szTmp = getItemData(szSjisPath, szKoumoku)
                    '空白セット --> 20040611
                    szTmp = szTmp.Replace(",", "")
                    szTmp = szTmp.PadLeft(6, " "c)
                    Call SetStrColNum(wsSheet, szTmp, "FL", iRow, 6)
            End Select

            ' The sheet is activated and Excel shown only after every write has succeeded. On an
            ' error the Catch runs instead and Excel is not made visible here.
            If bVisible = True Then
                Call wsSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As Exception
            ' Every failure inside the Try, including a missing sheet name or a failed conversion,
            ' ends here with one generic message and no further output.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

#Region "２重線表示処理の追加[Add二重線]"
    '***************************************************************************
    '機能： ２重線表示処理を追加する
    '戻り値： なし
    '引数：
    '　　　szRange1 　: １行目の範囲を設定（セルは領域の左上セル）
    '　　　szRange2 　: ２行目の範囲を設定（セルは領域の左上セル）
    '　　　iIndex     : 0,1,2...領域の開始セルからの行数
    '***************************************************************************
    Private Sub Add二重線(ByRef sheet As Object, ByVal szRange1 As String, ByVal szRange2 As String, ByVal iIndex As Integer, Optional ByVal bNumRow3 As Boolean = False)
        ' Draws a double strike, two horizontal lines, from the left of szRange1 to the right edge
        ' of szRange2 at one of three heights chosen by iIndex. bNumRow3 enlarges the step between
        ' those heights.
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim h1 As Integer = 0
        Dim linex1 As Integer = 0
        Dim linex2 As Integer = 0
        Dim liney1 As Integer = 0
        Dim liney2 As Integer = 0

        '開始
        x1 = CInt(sheet.Range(szRange1).Left)
        ' All values are sheet points: x1 and y1 are the top-left corner of szRange1, x2 the width
        ' from there to the right edge of szRange2, and h1 the height of szRange1.
        y1 = CInt(sheet.Range(szRange1).Top)
        x2 = CInt(sheet.Range(szRange2).Left + sheet.Range(szRange2).Width - x1)
        h1 = CInt(sheet.Range(szRange1).Height)

        If bNumRow3 = True Then
            ' The product is a Double that is rounded back into the Integer, ties to even. A
            ' 15-point row gives 22.5, stored as 22.
            h1 = h1 * 1.5
        End If

        '二重線設定   1行目の罫線
        linex1 = x1
        ' The two lines sit 4 points apart, centred half a height below the top. With y1 = 100 and
        ' h1 = 20 they fall at 108 and 112.
        linex2 = x1 + x2
        liney1 = y1 + h1 / 2 - 2
        liney2 = y1 + h1 / 2 + 2

        '行数
        Select Case iIndex
            ' Index 1 moves both lines down by half a height and index 2 by a full height, giving
            ' 118 and 122 or 128 and 132 in that example. Any other value keeps position 0.
            Case 1
                liney1 = liney1 + h1 / 2
                liney2 = liney2 + h1 / 2
            Case 2
                liney1 = liney1 + h1
                liney2 = liney2 + h1
        End Select

        ' Each call passes the same y for start and end, so both lines are horizontal.
        Call drawLineExe(sheet, linex1, liney1, linex2, liney1)
        Call drawLineExe(sheet, linex1, liney2, linex2, liney2)

    End Sub

    Private Sub drawLineExe(ByRef sheet As Object, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' A line is added only when bgPrintImage is set. Otherwise Add二重線 leaves the sheet
        ' unchanged and the counter does not advance.
        If bgPrintImage = True Then
            With sheet.Shapes.AddLine(x1, y1, x2, y2)
                .Line.ForeColor.RGB = RGB(0, 0, 0)
                ' Str puts a space before a positive number and Trim removes it, so the names run
                ' KCSHAPE1, KCSHAPE2 and so on from the shared counter.
                .Name = "KCSHAPE" & Trim(Str(igKousinShpNum + 1))
                .Line.Visible = True
            End With
            igKousinShpNum = igKousinShpNum + 1
        End If
    End Sub

#End Region

#Region "その他の関数[SetStrColKingaku]"
    '***************************************************************************
    '機能： その他関数[SetStrColKingaku]
    '戻り値： なし
    '引数：
    '***************************************************************************
    Private Sub SetStrColKingaku(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long)
        Dim i As Integer = 0
        Dim szTmp As String = ""
        Dim szTmpCol As String = ""
        Dim iAddCol As Integer = 0
        ' An empty string writes nothing. Callers pad to ten characters because the loop always
        ' reads ten.
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iAddCol = 0
            ' The ten characters go into cells 4 columns apart, with a 5-column step after
            ' characters 0, 3 and 6, where a ten-digit number takes thousands separators. The
            ' offsets are 0, 5, 9, 13, 18, 22, 26, 31, 35 and 39.
            For i = 0 To 9

                If szStr.Length >= i Then
                    szTmp = szStr.Substring(i, 1)
                Else
                    szTmp = ""
                End If

                ' GetSzCol turns the starting column and the running offset into the column letter
                ' for this character.
                szTmpCol = GetSzCol(szCol, iAddCol)
                .cells(iRow, szTmpCol).Value = szTmp
                ' Each character cell has its underline cleared and its size set to 11, so
                ' template formatting does not carry into the figures.
                .cells(iRow, szTmpCol).Font.Underline = xlUnderlineStyleNone  '下線設定
                .Cells(iRow, szTmpCol).font.size = 11

                Select Case i
                    Case 0, 3, 6
                        iAddCol = iAddCol + 5
                    Case Else
                        iAddCol = iAddCol + 4
                End Select

            Next i

        End With
    End Sub
#End Region

#Region "その他の関数[SetStrColNum]"
    '***************************************************************************
    '機能： その他関数[SetStrColNum]
    '戻り値： なし
    '引数：
    '***************************************************************************
    Private Sub SetStrColNum(ByRef sheet As Object, ByVal szStr As String, ByVal szCol As String, ByVal iRow As Long, ByVal iNum As Long)
        Dim i As Integer = 0
        Dim szTmp As String = ""
        Dim szTmpCol As String = ""
        Dim iAddCol As Integer = 0
        ' An empty string writes nothing. Callers pad the text to iNum characters, the count the
        ' loop reads.
        If szStr.Length = 0 Then Exit Sub
        With sheet
            iAddCol = 0
            For i = 0 To iNum - 1

                If szStr.Length >= i Then
                    szTmp = szStr.Substring(i, 1)
                Else
                    szTmp = ""
                End If

                szTmpCol = GetSzCol(szCol, iAddCol)
                .cells(iRow, szTmpCol).Value = szTmp
                .cells(iRow, szTmpCol).Font.Underline = xlUnderlineStyleNone  '下線設定
                .Cells(iRow, szTmpCol).font.size = 11

                ' The wider 5-column step follows a digit with 3, 6 or 9 digits after it, counting
                ' from the right. For iNum = 8 that is after the 2nd and 5th digits (12|345|678),
                ' and for iNum = 6 after the 3rd (123|456).
                Select Case iNum - (i + 1)
                    Case 3, 6, 9
                        iAddCol = iAddCol + 5
                    Case Else
                        iAddCol = iAddCol + 4
                End Select
            Next i
        End With
    End Sub
#End Region


End Module
